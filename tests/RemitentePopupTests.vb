Imports Xunit

''' <summary>The mail sender of a dispatch and the report option / indicator popups, through ejemplo.aspx.</summary>
Public Class RemitentePopupTests

    Private Shared Function f_str_valor(ByVal p_web As Web, ByVal p_str_id As String) As String
        ' This is the value attribute of the input, which is what the form posts.
        Return p_web.f_nod(p_str_id).GetAttributeValue("value", "")
    End Function

    <Fact>
    Public Sub RemitenteCorreo()
        ' The sender is stored with certificado 1 and esgsuite 0, plus credentials that the form
        ' never posts.
        Dim t_int_rem As Integer = f_obj_sql("insert into gen_remitentecorreo (remitentecorreo, servidor, puerto, certificado, esgsuite, credenciales, eid) values ('a@x.co', 'smtp.x.co', '25', 1, 0, 'mtto:Cl4ve!', 1) returning id")
        Dim t_int_env As Integer = f_obj_sql("insert into gen_enviocorreo (id_remitentecorreo, eid) values (@p0, 1) returning id", t_int_rem)
        Dim t_int_env2 As Integer = f_obj_sql("insert into gen_enviocorreo (eid) values (1) returning id")
        ' The row count proves later that editing the linked sender inserts no new one.
        Dim t_lng_filas As Long = f_obj_sql("select count(*) from gen_remitentecorreo")
        Dim t_web As New Web()
        t_web.f_str_abrir("ejemplo.aspx?control=gen_inc_remitenteCorreo&id=" & t_int_env)
        Assert.Equal("smtp.x.co", f_str_valor(t_web, "txt_correoServidor"))
        ' Certificado 1 is expected to show as the first radio option ticked.
        Assert.Equal("checked", t_web.f_nod("rbl_correoCertificado_0").GetAttributeValue("checked", ""))
        ' A linked sender is updated in place and keeps its credentials.
        t_web.s_poner("txt_correoServidor", "smtp.y.co")
        t_web.f_str_clic("btn_guardar")
        ' The server changes while the credentials keep their stored value.
        Assert.Equal("smtp.y.co|mtto:Cl4ve!", f_obj_sql("select servidor || '|' || credenciales from gen_remitentecorreo where id=@p0", t_int_rem))
        Assert.Equal(t_lng_filas, f_obj_sql("select count(*) from gen_remitentecorreo"))
        t_web.f_str_clic("imb_archivosRemitente")
        ' The files button writes a popup call for gen_remitenteCorreo with this sender's id.
        Assert.Contains("popup_ventanaNuevo('-','' ,'' ,'' ,'&t=arc&tab=gen_remitenteCorreo&id=" & t_int_rem & "');", t_web.a_str_html)
        ' Delete deactivates the sender and unlinks it; the empty form shows.
        t_web.f_str_clic("imb_eliminarRemitente")
        ' Both tables are filtered to one row each, so the result joins the sender's active flag
        ' with the dispatch's link.
        Assert.Equal("0|0", f_obj_sql("select r.active || '|' || e.id_remitentecorreo from gen_remitentecorreo r, gen_enviocorreo e where r.id=@p0 and e.id=@p1", t_int_rem, t_int_env))
        Assert.Equal("", f_str_valor(t_web, "txt_correoServidor"))
        Assert.Null(t_web.f_nod("imb_eliminarRemitente"))
        ' A dispatch with no sender: an empty server is rejected, then a new sender is inserted and linked.
        t_web.f_str_abrir("ejemplo.aspx?control=gen_inc_remitenteCorreo&id=" & t_int_env2)
        ' Every field but the server is filled in, so only the required-server validator can fail.
        For Each t_par As String() In {({"txt_correoRemitente", "b@x.co"}), ({"txt_correoPuerto", "587"}), ({"rbl_correoCertificado", "0"}), ({"rbl_correoEsGSuite", "1"})}
            t_web.s_poner(t_par(0), t_par(1))
        Next
        t_web.f_str_clic("btn_guardar")
        Assert.Contains("*", t_web.f_nod("rfv_correoServidor").InnerText)
        ' The rejected save leaves the dispatch unlinked, that is 0.
        Assert.Equal(0, f_obj_sql("select id_remitentecorreo from gen_enviocorreo where id=@p0", t_int_env2))
        t_web.s_poner("txt_correoServidor", "smtp.z.co")
        t_web.f_str_clic("btn_guardar")
        ' The posted "0" and "1" are stored as certificado 0 and esgsuite 1.
        Assert.Equal("smtp.z.co|b@x.co|0|1", f_obj_sql("select servidor || '|' || remitentecorreo || '|' || certificado || '|' || esgsuite from gen_remitentecorreo r join gen_enviocorreo e on e.id_remitentecorreo=r.id where e.id=@p0", t_int_env2))
        Assert.NotNull(t_web.f_nod("imb_eliminarRemitente"))
        ' A failing save shows its message and keeps what was typed.
        f_obj_sql("alter table gen_remitentecorreo add constraint prueba_puerto check (puerto <> '1') not valid")
        Try
            t_web.s_poner("txt_correoPuerto", "1")
            t_web.s_poner("txt_correoServidor", "smtp.w.co")
            t_web.f_str_clic("btn_guardar")
        Finally
            f_obj_sql("alter table gen_remitentecorreo drop constraint prueba_puerto")
        End Try
        Assert.Contains("prueba_puerto", t_web.f_nod("lblMensaje").InnerText)
        Assert.Equal("smtp.w.co", f_str_valor(t_web, "txt_correoServidor"))
    End Sub

    ''' <summary>Creates under report 7, edits, rejects an empty required field, shows a failure, deactivates.</summary>
    Private Shared Sub s_popup(ByVal p_str_control As String, ByVal p_str_tabla As String, ByVal p_str_campo As String, ByVal p_str_texto As String, ByVal p_str_codigo As String)
        Dim t_web As New Web()
        ' The count before the run lets the test check that exactly two rows are added and that
        ' edits add none.
        Dim t_int_antes As Long = f_obj_sql("select count(*) from " & p_str_tabla)
        For t_int_i As Integer = 1 To 2
            ' "n|0|7" opens the popup for a new row, id 0, under report 7.
            t_web.f_str_abrir("ejemplo.aspx?control=" & p_str_control & "&p=n|0|7")
            t_web.s_poner(p_str_texto, "Nuevo " & t_int_i)
            t_web.s_poner(p_str_codigo, "C" & t_int_i)
            t_web.f_str_clic("bti_guardar")
            Assert.Contains("Aceptar: campoReporte aceptarConfirmar", t_web.f_nod("lbl_eventos").InnerText)
        Next
        ' The second row's id is reused for the edit and delete steps.
        Dim t_int_id As Integer = f_obj_sql("select max(id) from " & p_str_tabla & " where id_reporte=7 and " & p_str_campo & "='Nuevo 2'")
        Assert.Equal(t_int_antes + 2, f_obj_sql("select count(*) from " & p_str_tabla))
        t_web.f_str_abrir("ejemplo.aspx?control=" & p_str_control & "&p=n|" & t_int_id & "|7")
        Assert.Equal("Nuevo 2", f_str_valor(t_web, p_str_texto))
        t_web.s_poner(p_str_texto, "")
        t_web.f_str_clic("bti_guardar")
        Assert.Contains(">*</span>", t_web.a_str_html)
        ' A save stopped by the validator raises no accept event.
        Assert.Equal("", t_web.f_nod("lbl_eventos").InnerText)
        ' The temporary check refuses the text "Falla" in this table's text column.
        f_obj_sql("alter table " & p_str_tabla & " add constraint prueba_codigo check (" & p_str_campo & " <> 'Falla') not valid")
        Try
            t_web.s_poner(p_str_texto, "Falla")
            t_web.f_str_clic("bti_guardar")
        Finally
            f_obj_sql("alter table " & p_str_tabla & " drop constraint prueba_codigo")
        End Try
        Assert.Contains("prueba_codigo", t_web.f_nod("lbl_mensaje").InnerText)
        Assert.Equal("", t_web.f_nod("lbl_eventos").InnerText)
        ' The parameter survived those postbacks: this one updates the same row.
        t_web.s_poner(p_str_texto, "Editado")
        t_web.f_str_clic("bti_guardar")
        ' The row keeps report 7 while its text changes.
        Assert.Equal("Editado|7", f_obj_sql("select " & p_str_campo & " || '|' || id_reporte from " & p_str_tabla & " where id=@p0", t_int_id))
        Assert.Equal(t_int_antes + 2, f_obj_sql("select count(*) from " & p_str_tabla))
        ' In "e" mode saving raises the eliminar event and only deactivates the row, so its text
        ' stays.
        t_web.f_str_abrir("ejemplo.aspx?control=" & p_str_control & "&p=e|" & t_int_id & "|7")
        t_web.f_str_clic("bti_guardar")
        Assert.Contains("Aceptar: campoReporte eliminar", t_web.f_nod("lbl_eventos").InnerText)
        Assert.Equal("0|Editado", f_obj_sql("select active || '|' || " & p_str_campo & " from " & p_str_tabla & " where id=@p0", t_int_id))
    End Sub

    <Fact>
    Public Sub OpcionReporte()
        ' The popup, its table, its text column and the ids of its text and code boxes are passed
        ' in.
        s_popup("rep_pop_opcionReporte", "rep_opcionreporte", "opcionreporte", "txt_opcionReporte", "txt_opcionCodigo")
    End Sub

    <Fact>
    Public Sub Indicador()
        s_popup("rep_pop_indicador", "rep_indicador", "indicador", "txt_indicador", "txt_indicadorcodigo")
    End Sub
End Class
