Public Class Miscelanea

    ''' <summary>n non-breaking spaces, as HTML.</summary>
    Public Shared Function f_str_espacios(ByVal p_int_cantidad As Integer) As String
        Return String.Concat(Enumerable.Repeat("&nbsp;", p_int_cantidad))
    End Function

    ''' <summary>The column's values joined by the separator, e.g. "3,5,8".</summary>
    Public Shared Function f_str_campoToComas(ByVal p_dtt_datos As DataTable, ByVal p_str_columna As String, ByVal p_str_separador As String) As String
        Return String.Join(p_str_separador, p_dtt_datos.Rows.Cast(Of DataRow).Select(Function(r) r(p_str_columna).ToString()))
    End Function

End Class
