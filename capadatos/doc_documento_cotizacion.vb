Namespace samm_datos

    ''' <summary>
    ''' Query-only class over the view "v_doc_documento.cotizacion".
    ''' </summary>
    <Serializable()>
    Public Class doc_documento_cotizacion

        Public Shared Function f_dttdoc_documento_cotizaciones(ByVal p_str_where As String, ByVal p_str_orden As String, ByVal p_str_campos As String, ByVal p_str_empresa As String) As DataTable
            ' The quoted name keeps the dot as part of one identifier, so this is not a
            ' schema-qualified view.
            Return entidad.f_dtt_consultar("v_doc_documento.cotizacion", p_str_where, p_str_orden, p_str_campos, p_str_empresa)
        End Function

    End Class

End Namespace
