Namespace samm_datos

    ''' <summary>
    ''' Holds one shared query that sends the caller's where, order, field and company strings to
    ''' entidad.f_dtt_consultar, naming the source "equ_opcionatributo".
    ''' </summary>
    <Serializable()>
    Public Class equ_opcionAtributo

        Public Shared Function f_dttequ_opcionAtributos(ByVal p_str_where As String, ByVal p_str_orden As String, ByVal p_str_campos As String, ByVal p_str_empresa As String) As DataTable
            Return entidad.f_dtt_consultar("equ_opcionatributo", p_str_where, p_str_orden, p_str_campos, p_str_empresa)
        End Function

    End Class

End Namespace
