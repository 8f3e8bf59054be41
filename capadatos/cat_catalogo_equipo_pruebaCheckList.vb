Namespace samm_datos

    ''' <summary>
    ''' Query-only class with no constructor, so no row of it is ever loaded or written here.
    ''' </summary>
    <Serializable()>
    Public Class cat_catalogo_equipo_pruebaCheckList

        Public Shared Function f_dttcat_catalogo_equipo_pruebaCheckListes(ByVal p_str_where As String, ByVal p_str_orden As String, ByVal p_str_campos As String, ByVal p_str_empresa As String) As DataTable
            ' Reads the view "v_cat_catalogo.equipo_pruebachecklist"; the where and order text go
            ' into the SQL as written, and only the company becomes a parameter.
            Return entidad.f_dtt_consultar("v_cat_catalogo.equipo_pruebachecklist", p_str_where, p_str_orden, p_str_campos, p_str_empresa)
        End Function

    End Class

End Namespace
