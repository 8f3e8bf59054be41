Imports Xunit

''' <summary>The two checklist controls through the example page: 001 on a work order, 006 on a technical report.</summary>
Public Class CheckListTests

    ' A work order, equipment, report and suggested list, all with id p: section "Motor" holding text (p+1),
    ' number (p+2), option (p+4; options p+1, p+2) and multiple options (p+5; options p+3, p+4); long text (p+6); date (p+7).
    Private Shared Sub s_datos(ByVal p As Integer)
        ' All ids come from p, so each test owns its own range. Attribute order equals the
        ' attribute id, so rows follow ids. The type-6 programming ties report p to work order p.
        f_obj_sql("insert into ""cat_catalogo.equipo""(id,eid) values (@p0,1); insert into equ_equipo(id,eid,""id_catalogo.equipo"") values (@p0,1,@p0);" &
            "insert into doc_documento(id,eid,id_tipodocumento) values (@p0,1,2); insert into ""doc_documento.ot""(id,eid,id_equipo) values (@p0,1,@p0);" &
            "insert into cat_pruebachecklist(id,eid,pruebachecklist) values (@p0,1,'Lista'||@p0); insert into ""cat_catalogo.equipo_pruebachecklist""(eid,""id_catalogo.equipo"",id_pruebachecklist) values (1,@p0,@p0);" &
            "insert into cat_seccionatributo(id,eid,seccionatributo) values (@p0,1,'Motor'); insert into cat_atributo(id,eid,atributo,id_tipoatributo,id_seccionatributo) values" &
            " (@p0+1,1,'Texto',1,@p0),(@p0+2,1,'Numero',2,@p0),(@p0+4,1,'Estado',4,@p0),(@p0+5,1,'Fallas',5,@p0),(@p0+6,1,'Notas',6,null),(@p0+7,1,'Revisado',3,null);" &
            "insert into cat_pruebachecklist_atributo(eid,id_pruebachecklist,id_atributo,orden) select 1,@p0,id,id from cat_atributo where id between @p0+1 and @p0+7;" &
            "insert into equ_opcionatributo(id,eid,opcionatributo,id_atributo,orden) values (@p0+1,1,'Bueno',@p0+4,1),(@p0+2,1,'Malo',@p0+4,2),(@p0+3,1,'Ruido',@p0+5,1),(@p0+4,1,'Fuga',@p0+5,2);" &
            "insert into ort_reportetecnico(id,eid) values (@p0,1); insert into ort_programacion(eid,id_reportetecnico,id_tipoprogramacion,""id_documento.ot"") values (1,@p0,6,@p0)", p)
    End Sub

    ''' <summary>
    ''' Unwraps the first value of a query as an integer for count and active checks.
    ''' </summary>
    Private Shared Function f_int(ByVal p_str_sql As String, ByVal ParamArray p_obj() As Object) As Integer
        Return CInt(f_obj_sql(p_str_sql, p_obj))
    End Function

    ' Fills every type but the date, ticks both options, saves; then shows them again unticks the second option and ticks it again.
    Private Shared Sub s_llenarYGuardar(ByVal w As Web, ByVal p As Integer, ByVal p_str_largo As String)
        ' Prefix of the checklist rows' fields. Each ctl0n holds one attribute's controls.
        Dim f = "ctl$dtlDatos$ctl0"
        ' Option p+2 is 'Malo', and the number uses a decimal comma. Text, number, option detail,
        ' both multiple options with a detail, and the long text are set; the date is left empty.
        s_clic(w, "btiAceptar", f & "2$txtValor=Hola", f & "3$txtValorNumerico=3,5", f & "4$drpValor=" & (p + 2), f & "4$txtDescList=ajustar",
                   f & "5$chbValores$0=on", f & "5$chbValores$1=on", f & "5$txtDescList=leve", f & "6$" & p_str_largo & "=larga", f & "2$fecTomaDato$txt_fecha=01/02/2024")
        ' Six active matches: Hola, 3,5, ajustar on the option row, leve on each of the two
        ' multiple-option rows, and larga.
        Assert.Equal(6, f_int("select count(*) from equ_equipoatributo where active=1 and ""id_documento.ot""=@p0 and coalesce(equipoatributo,'') in ('Hola','3,5','ajustar','leve','larga')", p))
        ' After saving, the page renders the stored values again, including the section name row.
        For Each t_str In {"value=""Hola""", "value=""3,5""", "selected=""selected"" value=""" & (p + 2), "value=""leve""", ">" & vbCrLf & "larga</textarea>", "Motor"}
            Assert.Contains(t_str, w.a_str_html)
        Next
        ' The second multiple option (p+4) is shown ticked after the reload.
        Assert.Matches("name=""ctl\$dtlDatos\$ctl05\$chbValores\$1"" checked=""checked""", w.a_str_html)
        ' Unticking sets that option's row to active 0. Ticking again sets the same row back to 1,
        ' so the single-value query still finds one row.
        s_clic(w, "btiAceptar", f & "5$chbValores$1=")
        Assert.Equal(0, f_int("select active from equ_equipoatributo where id_opcionatributo=@p0 and id_atributo=@p1", p + 4, p + 5))
        s_clic(w, "btiAceptar", f & "5$chbValores$1=on")
        Assert.Equal(1, f_int("select active from equ_equipoatributo where id_opcionatributo=@p0 and id_atributo=@p1", p + 4, p + 5))
        ' The empty date stays empty through the three saves.
        Assert.Equal("", f_obj_sql("select string_agg(coalesce(equipoatributo,''),',') from equ_equipoatributo where id_atributo=@p0", p + 7))
        ' A value the table refuses: the error is shown.
        f_obj_sql("alter table equ_equipoatributo add constraint rechazo" & p & " check (equipoatributo <> 'Rechazo" & p & "')")
        ' The constraint is named per p so it refuses only this test's value. Finally drops it
        ' even when the assert fails, so later saves are not refused.
        Try
            s_clic(w, "btiAceptar", f & "2$txtValor=Rechazo" & p)
            ' The shown message carries the database error, which names the constraint.
            Assert.Contains("rechazo" & p, w.f_nod("lbl_mensaje").InnerText)
        Finally
            f_obj_sql("alter table equ_equipoatributo drop constraint rechazo" & p)
        End Try
    End Sub

    <Fact>
    Public Sub OrdenDeTrabajo()
        Const p = 710000
        s_datos(p)
        ' A value stored under report p, while the work order's own values carry report 0. The
        ' last count looks only at those.
        f_obj_sql("insert into equ_equipoatributo(eid,id_atributo,id_equipo,""id_documento.ot"",id_pruebachecklist,id_reportetecnico) values (1,@p0+1,@p0,@p0,@p0,@p0)", p)
        ' Two file rows (p+8, p+9) filled on reports p, whose folder holds a photo, and p+1, whose folder is missing.
        f_obj_sql("insert into cat_atributo(id,eid,atributo,id_tipoatributo) values (@p0+8,1,'Foto',7),(@p0+9,1,'Plano',7);" &
            "insert into cat_pruebachecklist_atributo(eid,id_pruebachecklist,id_atributo,orden) values (1,@p0,@p0+8,@p0+8),(1,@p0,@p0+9,@p0+9);" &
            "insert into equ_equipoatributo(eid,id_atributo,""id_documento.ot"",id_reportetecnico) values (1,@p0+8,@p0,@p0),(1,@p0+9,@p0,@p0+1)", p)
        ' Upload folder of the site, three levels above the test output. Files in a report's id
        ' folder are linked on the page.
        Dim t_str_carpeta As String = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "site", "archivos", "ort_reporteTecnico")
        IO.Directory.CreateDirectory(IO.Path.Combine(t_str_carpeta, p.ToString()))
        IO.File.WriteAllBytes(IO.Path.Combine(t_str_carpeta, p.ToString(), "motor.png"), {1})
        ' Report p+1's folder must not exist, so its file row has nothing to link.
        If IO.Directory.Exists(IO.Path.Combine(t_str_carpeta, (p + 1).ToString())) Then IO.Directory.Delete(IO.Path.Combine(t_str_carpeta, (p + 1).ToString()), True)
        Dim w = f_web("doc_inc_checkListOT&id=" & p)
        Assert.Contains("Lista" & p & "</option>", w.a_str_html)
        w.s_poner("drp_check", p)
        w.f_str_evento("drp_check")
        ' Choosing the list creates an active link between work order and list. Its id is kept to
        ' check the delete at the end.
        Dim t_int_enlace = f_int("select id from ""doc_documento.ot_pruebachecklist"" where active=1 and ""id_documento.ot""=@p0", p)
        w.f_str_evento("ctl$gri_check$grd_datos", "Select$0")
        ' Quotes appear HTML-encoded in the rendered script call.
        Assert.Contains("popup_ventanaNuevo(&#39;doc_documento_ot&#39;,&#39;imp&#39;,null,null,&#39;&amp;id=" & p, w.a_str_html)
        Assert.Contains("ort_reporteTecnico.aspx?n=8&id=" & p & "'", w.a_str_html)
        ' Only the photo in report p's folder is linked.
        Assert.Matches("href=""/archivos/ort_reporteTecnico/" & p & "/motor.png""[^>]*>motor.png</a>", w.a_str_html)
        s_llenarYGuardar(w, p, "txtValor")
        ' Deleting deactivates the link and every value stored on the work order itself.
        s_clic(w, "bti_eliminar")
        Assert.Equal(0, f_int("select active from ""doc_documento.ot_pruebachecklist"" where id=@p0", t_int_enlace))
        Assert.Equal(0, f_int("select count(*) from equ_equipoatributo where active=1 and ""id_documento.ot""=@p0 and id_reportetecnico=0", p))
    End Sub

    <Fact>
    Public Sub ReporteTecnico()
        Const p = 720000
        s_datos(p)
        ' With the equipment's suggested list unlinked, every list is offered and none is suggested.
        f_obj_sql("update ""cat_catalogo.equipo_pruebachecklist"" set active=0 where id_pruebachecklist=@p0", p)
        Dim w = f_web("doc_inc_checkListOT_reporte&id=" & p)
        Assert.False(w.f_nod("chb_mostrarSugeridos").Attributes.Contains("checked"))
        Assert.Contains(">Lista" & p & "</option>", w.a_str_html)
        w.s_poner("drp_check", p)
        w.f_str_evento("drp_check")
        ' The chosen list is linked to the work order when the report's values are saved.
        Const STR_ENLACES As String = "select count(*) from ""doc_documento.ot_pruebachecklist"" where active=1 and ""id_documento.ot""=@p0 and id_pruebachecklist=@p0"
        Assert.Equal(0, f_int(STR_ENLACES, p))
        ' On the report page the long text is a separate control with its own field name.
        s_llenarYGuardar(w, p, "txt_largo$txt_texto")
        Assert.Equal(1, f_int(STR_ENLACES, p))
        ' Seven rows for report p: the six filled values plus the empty date's row.
        Assert.Equal(7, f_int("select count(*) from equ_equipoatributo where id_reportetecnico=@p0", p))
        w = f_web("doc_inc_checkListOT_reporte&id=" & p)
        w.f_str_evento("ctl$gri_check$grd_datos", "Select$0")
        s_clic(w, "bti_eliminar")
        ' The sum is zero only if every value of the report and every link of the work order is
        ' inactive.
        Assert.Equal(0, f_int("select count(*) from equ_equipoatributo where active=1 and id_reportetecnico=@p0", p) + f_int("select count(*) from ""doc_documento.ot_pruebachecklist"" where active=1 and ""id_documento.ot""=@p0", p))
    End Sub

    <Fact>
    Public Sub DocumentoCerradoNoSeEdita()
        Const p = 730000
        s_datos(p)
        ' Closes work order p and links a list to it, so the grid has a row to select.
        f_obj_sql("update doc_documento set id_estadotipodocumento=(select min(id) from doc_estadotipodocumento where estadotipodocumento_codigo='CER' and id_tipodocumento=2) where id=@p0;" &
                  "insert into ""doc_documento.ot_pruebachecklist""(""id_documento.ot"",id_pruebachecklist) values (@p0,@p0)", p)
        Dim w = f_web("doc_inc_checkListOT&id=" & p)
        w.f_str_evento("ctl$gri_check$grd_datos", "Select$0")
        ' The browser can neither choose a list nor save: both are rendered disabled, here and on a report with no work order.
        f_obj_sql("insert into ort_reportetecnico(id,eid) values (@p0+1,1)", p)
        For Each t_str_html In {w.a_str_html, f_web("doc_inc_checkListOT_reporte&id=" & p).a_str_html, f_web("doc_inc_checkListOT_reporte&id=" & (p + 1)).a_str_html}
            Assert.Matches("<input type=""image"" name=""ctl\$btiAceptar""[^>]*disabled=""disabled""", t_str_html)
        Next
        ' The list selector is checked only on the work order page.
        Assert.Matches("<select name=""ctl\$drp_check""[^>]*disabled=""disabled""", w.a_str_html)
    End Sub

    ''' <summary>Opens the control on the example page.</summary>
    Private Shared Function f_web(ByVal p_str_control As String) As Web
        f_web = New Web()
        f_web.f_str_abrir("ejemplo.aspx?control=" & p_str_control)
    End Function

    ''' <summary>Sets the fields "name=value" ("name=" unticks) and clicks the button.</summary>
    Private Shared Sub s_clic(ByVal w As Web, ByVal p_str_boton As String, ByVal ParamArray p_str_campos() As String)
        For Each t_str In p_str_campos
            ' Splits at the first "=", so a value may itself hold "=". An empty value unticks the
            ' field instead of setting it.
            Dim t_int = t_str.IndexOf("="c)
            If t_str.EndsWith("=") Then w.s_quitar(t_str.Remove(t_int)) Else w.s_poner(t_str.Remove(t_int), t_str.Substring(t_int + 1))
        Next
        w.f_str_clic(p_str_boton)
    End Sub

End Class
