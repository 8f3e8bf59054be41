Public Class Aplicacion

    ''' <summary>Whether the table's rows are kept per company (gen_tabla.multiempresa).</summary>
    Public Shared Function f_bol_tablaMultiempresa(ByVal p_str_tabla As String) As Boolean
        Return CInt(conexion.f_obj_ejecutar("select coalesce(max(multiempresa),0) from gen_tabla where active=1 and lower(tabla)=lower(@p0)", Nothing, p_str_tabla)) = 1
    End Function

End Class
