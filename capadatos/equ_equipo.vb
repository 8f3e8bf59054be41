Namespace samm_datos

    ''' <summary>
    ''' Equipment row, read-only here, linked to its catalog entry.
    ''' </summary>
    <Serializable()>
    Public Class equ_equipo
        Inherits entidad

        Public Sub New(ByVal p_obj_id As Object, ByVal p_int_usuario As Integer)
            MyBase.New("equ_equipo", p_obj_id, p_int_usuario)
        End Sub

        Public ReadOnly Property a_int_id_catalogo_equipo As Integer
            Get
                ' The column name keeps the dot inside its quotes; it reads 0 when the row was not
                ' found.
                Return f_int_valor("id_catalogo.equipo")
            End Get
        End Property

    End Class

End Namespace
