Namespace samm_datos

    ''' <summary>
    ''' Document item row, loaded by id from the table doc_itemdocumento. It has no typed properties
    ''' here.
    ''' </summary>
    <Serializable()>
    Public Class doc_itemDocumento
        Inherits entidad

        Public Sub New(ByVal p_obj_id As Object, ByVal p_int_usuario As Integer)
            MyBase.New("doc_itemdocumento", p_obj_id, p_int_usuario)
        End Sub

        ''' <summary>
        ''' Queries the view v_doc_itemdocumento rather than the table the constructor loads, so
        ''' joined columns can be selected.
        ''' </summary>
        Public Shared Function f_dttdoc_itemDocumentos(ByVal p_str_where As String, ByVal p_str_orden As String, ByVal p_str_campos As String, ByVal p_str_empresa As String) As DataTable
            Return f_dtt_consultar("v_doc_itemdocumento", p_str_where, p_str_orden, p_str_campos, p_str_empresa)
        End Function

    End Class

End Namespace
