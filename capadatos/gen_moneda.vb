Namespace samm_datos

    ''' <summary>
    ''' Entity for "gen_moneda" with one read-write string column, "abreviatura". It has no shared
    ''' query and only the constructor that takes an id.
    ''' </summary>
    <Serializable()>
    Public Class gen_moneda
        Inherits entidad

        Public Sub New(ByVal p_obj_id As Object, ByVal p_int_usuario As Integer)
            MyBase.New("gen_moneda", p_obj_id, p_int_usuario)
        End Sub

        Public Property a_str_abreviatura As String
            Get
                Return f_str_valor("abreviatura")
            End Get
            Set(value As String)
                s_valor("abreviatura", value)
            End Set
        End Property

    End Class

End Namespace
