Namespace samm_datos

    ''' <summary>
    ''' Row of the quoted table "cat_catalogo.equipo"; the dot sits inside the quotes, so it is part
    ''' of the table name and not a schema.
    ''' </summary>
    <Serializable()>
    Public Class cat_catalogo_equipo
        Inherits entidad

        Public Sub New(ByVal p_obj_id As Object, ByVal p_int_usuario As Integer)
            MyBase.New("cat_catalogo.equipo", p_obj_id, p_int_usuario)
        End Sub

        Public ReadOnly Property a_int_id_familia As Integer
            Get
                ' Reads 0 when the row was not found or its id_familia is null.
                Return f_int_valor("id_familia")
            End Get
        End Property

    End Class

End Namespace
