Namespace interfaces

    ''' <summary>Stores a signature for a record of a table; "" or the error.</summary>
    Public Interface IFirmas
        Function f_str_firmarObjeto(ByVal p_int_id As Integer, ByVal p_str_tabla As String, ByVal p_str_archivo As String, ByVal p_byV_firma As Byte(), ByVal p_bol_reemplazar As Boolean, ByVal p_str_descripcion As String, ByVal p_str_extension As String) As String
    End Interface

End Namespace
