Namespace samm_datos

    <Serializable()>
    Public Class cat_catalogo_equipo_pruebaCheckList
        Inherits entidad

        Public Sub New(ByVal p_int_usuario As Integer)
            MyBase.New("cat_catalogo.equipo_pruebachecklist", p_int_usuario)
        End Sub

        Public Sub New(ByVal p_obj_id As Object, ByVal p_int_usuario As Integer)
            MyBase.New("cat_catalogo.equipo_pruebachecklist", p_obj_id, p_int_usuario)
        End Sub

        Public Shared Function f_dttcat_catalogo_equipo_pruebaCheckListes(ByVal p_str_where As String, ByVal p_str_orden As String, ByVal p_str_campos As String, ByVal p_str_empresa As String) As DataTable
            Return f_dtt_consultar("v_cat_catalogo.equipo_pruebachecklist", p_str_where, p_str_orden, p_str_campos, p_str_empresa)
        End Function

    End Class

End Namespace
