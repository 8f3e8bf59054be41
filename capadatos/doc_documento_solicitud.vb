Namespace samm_datos

    ''' <summary>
    ''' Query-only class over the view "v_doc_documento.solicitud".
    ''' </summary>
    <Serializable()>
    Public Class doc_documento_solicitud

        Public Shared Function f_dttdoc_documento_solicitudes(ByVal p_str_where As String, ByVal p_str_orden As String, ByVal p_str_campos As String, ByVal p_str_empresa As String) As DataTable
            ' p_str_campos also sets the result's column spelling, with aliases where they are
            ' given.
            Return entidad.f_dtt_consultar("v_doc_documento.solicitud", p_str_where, p_str_orden, p_str_campos, p_str_empresa)
        End Function

    End Class

End Namespace
