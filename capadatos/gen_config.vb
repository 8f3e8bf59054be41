Namespace samm_datos

    ''' <summary>
    ''' Row object for "gen_config" built on entidad. The constructors bind the table name and user,
    ''' and each property reads and writes one column through the base class's f_str_valor and
    ''' s_valor. The shared function queries the same table for many rows as a DataTable.
    ''' </summary>
    <Serializable()>
    Public Class gen_config
        Inherits entidad

        ''' <summary>
        ''' Takes no id, unlike the two-argument overload, which also passes p_obj_id to the base.
        ''' </summary>
        Public Sub New(ByVal p_int_usuario As Integer)
            MyBase.New("gen_config", p_int_usuario)
        End Sub

        Public Sub New(ByVal p_obj_id As Object, ByVal p_int_usuario As Integer)
            MyBase.New("gen_config", p_obj_id, p_int_usuario)
        End Sub

        Public Property a_str_valor As String
            Get
                Return f_str_valor("valor")
            End Get
            Set(value As String)
                s_valor("valor", value)
            End Set
        End Property

        Public Property a_str_config As String
            Get
                Return f_str_valor("config")
            End Get
            Set(value As String)
                s_valor("config", value)
            End Set
        End Property

        Public Property a_str_modulo As String
            Get
                Return f_str_valor("modulo")
            End Get
            Set(value As String)
                s_valor("modulo", value)
            End Set
        End Property

        ''' <summary>
        ''' Called unqualified because this class inherits entidad.
        ''' </summary>
        Public Shared Function f_dttgen_configes(ByVal p_str_where As String, ByVal p_str_orden As String, ByVal p_str_campos As String, ByVal p_str_empresa As String) As DataTable
            Return f_dtt_consultar("gen_config", p_str_where, p_str_orden, p_str_campos, p_str_empresa)
        End Function

    End Class

End Namespace
