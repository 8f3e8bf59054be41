Namespace samm_datos

    ''' <summary>
    ''' Only a shared lookup: the four caller strings go straight to entidad.f_dtt_consultar with
    ''' "v_equ_trazabilidad", and its DataTable is returned as is.
    ''' </summary>
    <Serializable()>
    Public Class equ_trazabilidad

        Public Shared Function f_dttequ_trazabilidades(ByVal p_str_where As String, ByVal p_str_orden As String, ByVal p_str_campos As String, ByVal p_str_empresa As String) As DataTable
            Return entidad.f_dtt_consultar("v_equ_trazabilidad", p_str_where, p_str_orden, p_str_campos, p_str_empresa)
        End Function

    End Class

End Namespace
