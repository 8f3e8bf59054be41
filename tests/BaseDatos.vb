Imports capadatos.samm_datos

' The test classes share one database and pick new ids as max + 1, so they run one at a time.
<Assembly: Xunit.CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>Points the data layer at the test database that run.sh starts (SAMM_CONEXION).</summary>
Public Module BaseDatos
    Public Sub s_conectar()
        conexion.a_str_cadena = Environment.GetEnvironmentVariable("SAMM_CONEXION")
    End Sub

    ''' <summary>Runs SQL against the test database and returns the first value.</summary>
    Public Function f_obj_sql(ByVal p_str_sql As String, ByVal ParamArray p_obj_valores() As Object) As Object
        s_conectar()
        Return conexion.f_obj_ejecutar(p_str_sql, Nothing, p_obj_valores)
    End Function
End Module
