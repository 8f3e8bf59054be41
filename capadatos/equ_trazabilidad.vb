Namespace samm_datos

    <Serializable()>
    Public Class equ_trazabilidad
        Inherits entidad

        Public Sub New(ByVal p_int_usuario As Integer)
            MyBase.New("equ_trazabilidad", p_int_usuario)
        End Sub

        Public Sub New(ByVal p_obj_id As Object, ByVal p_int_usuario As Integer)
            MyBase.New("equ_trazabilidad", p_obj_id, p_int_usuario)
        End Sub

        Public Shared Function f_dttequ_trazabilidades(ByVal p_str_where As String, ByVal p_str_orden As String, ByVal p_str_campos As String, ByVal p_str_empresa As String) As DataTable
            Return f_dtt_consultar("v_equ_trazabilidad", p_str_where, p_str_orden, p_str_campos, p_str_empresa)
        End Function

    End Class

End Namespace
