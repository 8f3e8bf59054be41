Namespace samm_datos

    ''' <summary>
    ''' Entity for "ter_tercero" that exposes only the "tercero" column, read-only, so this class
    ''' can read that value but not set it.
    ''' </summary>
    <Serializable()>
    Public Class ter_tercero
        Inherits entidad

        Public Sub New(ByVal p_obj_id As Object, ByVal p_int_usuario As Integer)
            MyBase.New("ter_tercero", p_obj_id, p_int_usuario)
        End Sub

        Public ReadOnly Property a_str_tercero As String
            Get
                Return f_str_valor("tercero")
            End Get
        End Property

    End Class

End Namespace
