Namespace samm_datos

    ''' <summary>
    ''' Document type row; only its code is read here.
    ''' </summary>
    <Serializable()>
    Public Class doc_tipoDocumento
        Inherits entidad

        Public Sub New(ByVal p_obj_id As Object, ByVal p_int_usuario As Integer)
            MyBase.New("doc_tipodocumento", p_obj_id, p_int_usuario)
        End Sub

        Public ReadOnly Property a_str_tipoDocumento_codigo As String
            Get
                ' Reads "" when the row is missing or the code is null.
                Return f_str_valor("tipodocumento_codigo")
            End Get
        End Property

    End Class

End Namespace
