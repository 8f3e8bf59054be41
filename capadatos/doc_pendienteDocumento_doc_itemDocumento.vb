Namespace samm_datos

    ''' <summary>
    ''' Query-only class over the view v_doc_pendientedocumento_doc_itemdocumento.
    ''' </summary>
    <Serializable()>
    Public Class doc_pendienteDocumento_doc_itemDocumento

        Public Shared Function f_dttdoc_pendienteDocumento_doc_itemDocumentos(ByVal p_str_where As String, ByVal p_str_orden As String, ByVal p_str_campos As String, ByVal p_str_empresa As String) As DataTable
            ' Returns an empty table, not Nothing, when no row matches.
            Return entidad.f_dtt_consultar("v_doc_pendientedocumento_doc_itemdocumento", p_str_where, p_str_orden, p_str_campos, p_str_empresa)
        End Function

    End Class

End Namespace
