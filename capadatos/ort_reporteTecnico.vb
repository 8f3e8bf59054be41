Namespace samm_datos

    ''' <summary>
    ''' Binds "ort_reportetecnico" to entidad through one constructor taking an id and a user, and
    ''' adds no members.
    ''' </summary>
    <Serializable()>
    Public Class ort_reporteTecnico
        Inherits entidad

        Public Sub New(ByVal p_obj_id As Object, ByVal p_int_usuario As Integer)
            MyBase.New("ort_reportetecnico", p_obj_id, p_int_usuario)
        End Sub

    End Class

End Namespace
