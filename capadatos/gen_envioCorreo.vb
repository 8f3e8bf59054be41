Namespace samm_datos

    ''' <summary>
    ''' Entity for "gen_enviocorreo" on entidad that exposes only the id_remitentecorreo column as
    ''' an Integer, plus a shared query over the same table.
    ''' </summary>
    <Serializable()>
    Public Class gen_envioCorreo
        Inherits entidad

        ''' <summary>
        ''' This is the only constructor, so an id object is always passed to the base.
        ''' </summary>
        Public Sub New(ByVal p_obj_id As Object, ByVal p_int_usuario As Integer)
            MyBase.New("gen_enviocorreo", p_obj_id, p_int_usuario)
        End Sub

        Public Property a_int_id_remitenteCorreo As Integer
            Get
                Return f_int_valor("id_remitentecorreo")
            End Get
            Set(value As Integer)
                ' The Integer is written through the general s_valor, while reads use f_int_valor.
                s_valor("id_remitentecorreo", value)
            End Set
        End Property

        Public Shared Function f_dttgen_envioCorreos(ByVal p_str_where As String, ByVal p_str_orden As String, ByVal p_str_campos As String, ByVal p_str_empresa As String) As DataTable
            Return f_dtt_consultar("gen_enviocorreo", p_str_where, p_str_orden, p_str_campos, p_str_empresa)
        End Function

    End Class

End Namespace
