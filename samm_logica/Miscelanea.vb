Public Class Miscelanea

    ''' <summary>n non-breaking spaces, as HTML.</summary>
    Public Shared Function f_str_espacios(ByVal p_int_cantidad As Integer) As String
        Return String.Concat(Enumerable.Repeat("&nbsp;", p_int_cantidad))
    End Function

    ''' <summary>The column's values joined by the separator, e.g. "3,5,8".</summary>
    Public Shared Function f_str_campoToComas(ByVal p_dtt_datos As DataTable, ByVal p_str_columna As String, ByVal p_str_separador As String) As String
        Return String.Join(p_str_separador, p_dtt_datos.Rows.Cast(Of DataRow).Select(Function(r) r(p_str_columna).ToString()))
    End Function

    ''' <summary>" and alias.eid=@pN" with the company added to the values; "" for no company.</summary>
    Friend Shared Function f_str_filtroEmpresa(ByVal p_str_alias As String, ByVal p_str_empresa As String, ByVal p_lst_valores As List(Of Object)) As String
        If String.IsNullOrEmpty(p_str_empresa) Then Return ""
        p_lst_valores.Add(CInt(p_str_empresa))
        Return " and " & p_str_alias & ".eid=@p" & (p_lst_valores.Count - 1)
    End Function

End Class
