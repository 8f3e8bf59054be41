Imports System.IO
Imports System.Net.Http
Imports System.Text
Imports System.Xml.Linq
Imports Xunit

''' <summary>firma.asmx and invMina.asmx through SOAP on the running application.</summary>
Public Class ServiciosTests
    Private Shared ReadOnly m_cli As New HttpClient()

    ''' <summary>
    ''' Wraps the raw, unescaped XML in p_str_cuerpo as the children of a method element in
    ''' namespace p_str_ns inside a SOAP 1.1 envelope, then posts it and parses the reply. A
    ''' non-success status throws, and .Result blocks until the reply arrives.
    ''' </summary>
    Private Shared Function f_xdoc_soap(ByVal p_str_ruta As String, ByVal p_str_ns As String, ByVal p_str_metodo As String, ByVal p_str_cuerpo As String) As XDocument
        Dim t_msg As New HttpRequestMessage(HttpMethod.Post, Web.a_str_base & p_str_ruta) With {.Content = New StringContent(
            "<?xml version=""1.0"" encoding=""utf-8""?><soap:Envelope xmlns:soap=""http://schemas.xmlsoap.org/soap/envelope/""><soap:Body><" & p_str_metodo &
            " xmlns=""" & p_str_ns & """>" & p_str_cuerpo & "</" & p_str_metodo & "></soap:Body></soap:Envelope>", Encoding.UTF8, "text/xml")}
        ' The SOAPAction value is the namespace followed directly by the method name, in quotes,
        ' so the namespace must end where the method name begins.
        t_msg.Headers.Add("SOAPAction", """" & p_str_ns & p_str_metodo & """")
        Return XDocument.Parse(m_cli.SendAsync(t_msg).Result.EnsureSuccessStatusCode().Content.ReadAsStringAsync().Result)
    End Function

    <Fact>
    Public Sub FirmaDeDosRegistros()
        Dim t_str_sitio As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "site", "archivos", "ort_reportetecnico")
        ' The two passes differ only in the last byte, so each new record's file has its own
        ' content.
        For Each t_int_byte As Integer In {7, 9}
            Dim t_int_id As Integer = f_obj_sql("insert into ort_reportetecnico (eid) values (1) returning id")
            Dim t_byV As Byte() = {137, 80, 78, 71, CByte(t_int_byte)}
            ' The site keeps attachments across rebuilds, the database starts afresh: an old folder of this id goes.
            If Directory.Exists(Path.Combine(t_str_sitio, t_int_id.ToString())) Then Directory.Delete(Path.Combine(t_str_sitio, t_int_id.ToString()), True)
            ' The attachment bytes travel Base64-encoded, and the new record's id ties the
            ' signature to that row.
            Dim t_xdoc = f_xdoc_soap("firma.asmx", "http://samm.com/", "f_str_firmarObjeto", "<p_by_adjuntos>" & Convert.ToBase64String(t_byV) &
                "</p_by_adjuntos><p_str_tabla>ort_reportetecnico</p_str_tabla><p_int_idObjeto>" & t_int_id & "</p_int_idObjeto><p_int_usuario>1</p_int_usuario>")
            ' An empty result string is what the test counts as success.
            Assert.Equal("", t_xdoc.Descendants(XName.Get("f_str_firmarObjetoResult", "http://samm.com/")).Single().Value)
            ' The record's attachment folder lists the file, served at its link.
            Dim t_str_archivo As String = Path.GetFileName(Directory.GetFiles(Path.Combine(t_str_sitio, t_int_id.ToString())).Single())
            ' The bytes downloaded from the site must equal the bytes uploaded.
            Assert.Equal(t_byV, m_cli.GetByteArrayAsync(Web.a_str_base & "archivos/ort_reportetecnico/" & t_int_id & "/" & t_str_archivo).Result)
        Next
    End Sub

    <Fact>
    Public Sub Disponibilidad()
        Dim t_xdoc = f_xdoc_soap("invMina.asmx", "http://tempuri.org/", "f_dtt_datos",
            "<p_str_referencia><string>R-200</string><string>NO-EXISTE</string><string>R-100</string></p_str_referencia><p_str_plantillas>MINA</p_str_plantillas>")
        ' The comparison is order-sensitive, so R-100 must come before R-200 even though the
        ' request lists R-200 first. NO-EXISTE must give no inventario element, and the names are
        ' matched without a namespace.
        Assert.Equal({"R-100 12", "R-200 4"}, t_xdoc.Descendants("inventario").Select(Function(f) f.Element("referencia").Value & " " & f.Element("disponible").Value))
    End Sub
End Class
