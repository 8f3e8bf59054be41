Namespace samm_datos

    ''' <summary>
    ''' Entity for "ort_programacion" that exposes a single read-only Integer, plus a shared query
    ''' over the same table.
    ''' </summary>
    <Serializable()>
    Public Class ort_programacion
        Inherits entidad

        Public Sub New(ByVal p_obj_id As Object, ByVal p_int_usuario As Integer)
            MyBase.New("ort_programacion", p_obj_id, p_int_usuario)
        End Sub

        ''' <summary>
        ''' There is no setter, so this class cannot change the value. The key "id_documento.ot" is
        ''' passed to f_int_valor exactly as written, dot included.
        ''' </summary>
        Public ReadOnly Property a_int_id_documento_ot As Integer
            Get
                Return f_int_valor("id_documento.ot")
            End Get
        End Property

        Public Shared Function f_dttort_programaciones(ByVal p_str_where As String, ByVal p_str_orden As String, ByVal p_str_campos As String, ByVal p_str_empresa As String) As DataTable
            Return f_dtt_consultar("ort_programacion", p_str_where, p_str_orden, p_str_campos, p_str_empresa)
        End Function

    End Class

End Namespace
