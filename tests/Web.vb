Imports System.Net
Imports System.Net.Http
Imports System.Text
Imports HtmlAgilityPack

''' <summary>
''' A browser for tests against the running application (run.sh starts it on SAMM_PORT). It keeps
''' cookies and posts a page's form back as a browser does: the hidden fields (__VIEWSTATE,
''' __EVENTVALIDATION...) and the current values of the inputs are kept, s_poner/s_quitar change
''' them, f_str_clic clicks a button or image button (name.x/name.y), f_str_evento raises an
''' autopostback or a link's __doPostBack. Names may be given whole ("ctl$txt_x") or by their last
''' part ("txt_x"); ids likewise ("ctl_grd" or "grd").
''' </summary>
Public Class Web
    Private ReadOnly m_cli As New HttpClient(New HttpClientHandler With {.CookieContainer = New CookieContainer()})
    Private ReadOnly m_dic_campos As New Dictionary(Of String, String)
    Private m_uri As Uri
    Public a_str_html As String
    Public a_doc As HtmlDocument

    Public Shared ReadOnly a_str_base As String = "http://127.0.0.1:" & If(Environment.GetEnvironmentVariable("SAMM_PORT"), "8080") & "/"

    ''' <summary>GETs a page (path relative to the application) and reads its form.</summary>
    Public Function f_str_abrir(ByVal p_str_ruta As String) As String
        Return f_str_leer(m_cli.GetAsync(New Uri(New Uri(a_str_base), p_str_ruta)).Result)
    End Function

    Public Sub s_poner(ByVal p_str_nombre As String, ByVal p_str_valor As String)
        m_dic_campos(f_str_nombre(p_str_nombre)) = p_str_valor
    End Sub

    ''' <summary>Unchecks a check box (or leaves out any field).</summary>
    Public Sub s_quitar(ByVal p_str_nombre As String)
        m_dic_campos.Remove(f_str_nombre(p_str_nombre))
    End Sub

    Public Function f_str_clic(ByVal p_str_nombre As String) As String
        Dim t_nod As HtmlNode = f_nod_campo(p_str_nombre)
        Dim t_str_nombre As String = t_nod.GetAttributeValue("name", "")
        If t_nod.GetAttributeValue("type", "") = "image" Then Return f_str_enviar({t_str_nombre & ".x", "1", t_str_nombre & ".y", "1"})
        Return f_str_enviar({t_str_nombre, HtmlEntity.DeEntitize(t_nod.GetAttributeValue("value", ""))})
    End Function

    Public Function f_str_evento(ByVal p_str_destino As String, Optional ByVal p_str_argumento As String = "") As String
        Dim t_nod As HtmlNode = f_nod_campo(p_str_destino, False)
        Return f_str_enviar({"__EVENTTARGET", If(t_nod Is Nothing, p_str_destino, t_nod.GetAttributeValue("name", "")), "__EVENTARGUMENT", p_str_argumento})
    End Function

    ''' <summary>The element with that id (or whose id ends with "_" and it); Nothing when none.</summary>
    Public Function f_nod(ByVal p_str_id As String) As HtmlNode
        Return a_doc.DocumentNode.Descendants().FirstOrDefault(Function(n) n.Id = p_str_id OrElse n.Id.EndsWith("_" & p_str_id))
    End Function

    ''' <summary>The box of a check box list whose label reads p_str_etiqueta; Nothing when none.</summary>
    Public Function f_nod_caja(ByVal p_str_lista As String, ByVal p_str_etiqueta As String) As HtmlNode
        Return f_nod(p_str_lista)?.Descendants("input").FirstOrDefault(Function(n) n.NextSibling.InnerText = p_str_etiqueta)
    End Function

    ''' <summary>The cell texts of a table's data rows (none when the table is not shown).</summary>
    Public Function f_lst_filas(ByVal p_str_id As String) As List(Of String())
        Dim t_nod As HtmlNode = f_nod(p_str_id)
        If t_nod Is Nothing Then Return New List(Of String())
        Return t_nod.Descendants("tr").Where(Function(r) r.Elements("td").Any()).Select(Function(r) r.Elements("td").Select(Function(c) HtmlEntity.DeEntitize(c.InnerText).Trim()).ToArray()).ToList()
    End Function

    Private Function f_nod_campo(ByVal p_str_nombre As String, Optional ByVal p_bol_obligatorio As Boolean = True) As HtmlNode
        Dim t_nod As HtmlNode = a_doc.DocumentNode.Descendants().FirstOrDefault(Function(n) n.GetAttributeValue("name", "") = p_str_nombre OrElse n.GetAttributeValue("name", "").EndsWith("$" & p_str_nombre))
        If t_nod Is Nothing AndAlso p_bol_obligatorio Then Throw New ArgumentException("No field " & p_str_nombre)
        Return t_nod
    End Function

    Private Function f_str_nombre(ByVal p_str_nombre As String) As String
        Return f_nod_campo(p_str_nombre).GetAttributeValue("name", "")
    End Function

    Private Function f_str_enviar(ByVal p_str_extra() As String) As String
        Dim t_dic As New Dictionary(Of String, String)(m_dic_campos)
        For t_int_i As Integer = 0 To p_str_extra.Length - 1 Step 2
            t_dic(p_str_extra(t_int_i)) = p_str_extra(t_int_i + 1)
        Next
        Dim t_str_cuerpo As String = String.Join("&", t_dic.Select(Function(c) WebUtility.UrlEncode(c.Key) & "=" & WebUtility.UrlEncode(c.Value)))
        Dim t_str_accion As String = HtmlEntity.DeEntitize(a_doc.DocumentNode.Descendants("form").First().GetAttributeValue("action", ""))
        Return f_str_leer(m_cli.PostAsync(New Uri(m_uri, t_str_accion), New StringContent(t_str_cuerpo, Encoding.UTF8, "application/x-www-form-urlencoded")).Result)
    End Function

    Private Function f_str_leer(ByVal p_rsp As HttpResponseMessage) As String
        m_uri = p_rsp.RequestMessage.RequestUri
        a_str_html = p_rsp.Content.ReadAsStringAsync().Result
        If Not p_rsp.IsSuccessStatusCode Then Throw New HttpRequestException(CInt(p_rsp.StatusCode) & " " & m_uri.ToString() & vbLf & a_str_html)
        a_doc = New HtmlDocument()
        a_doc.LoadHtml(a_str_html)
        m_dic_campos.Clear()
        For Each t_nod As HtmlNode In a_doc.DocumentNode.Descendants().Where(Function(n) n.Name = "input" OrElse n.Name = "select" OrElse n.Name = "textarea")
            Dim t_str_nombre As String = t_nod.GetAttributeValue("name", "")
            Dim t_str_tipo As String = t_nod.GetAttributeValue("type", "text").ToLowerInvariant()
            If t_str_nombre = "" OrElse t_nod.Attributes.Contains("disabled") Then Continue For
            If t_nod.Name = "select" Then
                Dim t_lst_opciones As List(Of HtmlNode) = t_nod.Descendants("option").ToList()
                Dim t_opc As HtmlNode = If(t_lst_opciones.FirstOrDefault(Function(o) o.Attributes.Contains("selected")), t_lst_opciones.FirstOrDefault())
                If t_opc IsNot Nothing Then m_dic_campos(t_str_nombre) = HtmlEntity.DeEntitize(t_opc.GetAttributeValue("value", ""))
            ElseIf t_nod.Name = "textarea" Then
                m_dic_campos(t_str_nombre) = HtmlEntity.DeEntitize(t_nod.InnerText)
            ElseIf {"checkbox", "radio"}.Contains(t_str_tipo) Then
                If t_nod.Attributes.Contains("checked") Then m_dic_campos(t_str_nombre) = HtmlEntity.DeEntitize(t_nod.GetAttributeValue("value", "on"))
            ElseIf Not {"submit", "image", "button", "reset", "file"}.Contains(t_str_tipo) Then
                m_dic_campos(t_str_nombre) = HtmlEntity.DeEntitize(t_nod.GetAttributeValue("value", ""))
            End If
        Next
        Return a_str_html
    End Function
End Class
