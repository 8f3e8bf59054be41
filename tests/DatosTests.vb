Imports capadatos.samm_datos
Imports Xunit

Public Class DatosTests
    <Fact>
    Public Sub InsertarYCargar()
        s_conectar()
        Dim t_obj As New gen_moneda(1)
        t_obj.a_str_abreviatura = "USD"
        Assert.Equal("", t_obj.f_strInsertar("lic", "1"))
        Assert.Equal("USD", New gen_moneda(t_obj.a_int_id, 1).a_str_abreviatura)
    End Sub
End Class
