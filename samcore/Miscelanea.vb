Namespace samcore

    ''' <summary>
    ''' Delegates to samm_logica.Miscelanea.f_str_campoToComas with the separator fixed, so callers
    ''' pass only the table and column.
    ''' </summary>
    Public Class Miscelanea

        ''' <summary>The column's values joined by ",".</summary>
        Public Shared Function f_str_campoToComas(ByVal p_dtt_datos As DataTable, ByVal p_str_columna As String) As String
            Return samm_logica.Miscelanea.f_str_campoToComas(p_dtt_datos, p_str_columna, ",")
        End Function

    End Class

End Namespace
