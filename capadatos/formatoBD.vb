Namespace samm_datos

    Public Class formatoBD

        ''' <summary>The date and time as a SQL literal, e.g. '2024-03-01 14:05:00'.</summary>
        Public Shared Function f_str_fechaBD_hora(ByVal p_dat_fecha As Date) As String
            Return "'" & p_dat_fecha.ToString("yyyy-MM-dd HH:mm:ss", Globalization.CultureInfo.InvariantCulture) & "'"
        End Function

    End Class

End Namespace
