Imports HtmlAgilityPack
Imports Xunit

''' <summary>doc_inc_detalle through ejemplo.aspx: a quotation (type 4) in EUR with items in two levels.</summary>
Public Class DetalleTests

    ''' <summary>
    ''' Inserts one item of a document with quantity fixed at 3 and the given planned total. The
    ''' third argument links the item under another item of the same tree, and the fourth links it
    ''' to an item of another document. Zero in either means no link: Sello, which is nested under
    ''' Bomba, is listed indented, and Bomba, which points at the SOL item, gets the "Doc Padre"
    ''' link.
    ''' </summary>
    Private Shared Function f_int_item(ByVal p_int_doc As Integer, ByVal p_str_item As String, ByVal p_int_superior As Integer, ByVal p_int_padre As Integer, ByVal p_dbl_total As Double) As Integer
        Return f_obj_sql("insert into doc_itemdocumento (eid, id_documento, itemdocumento, id_itemdocumento_superior, id_itemdocumento_padre, cantidadplaneado, totalplaneado) values (1, @p0, @p1, @p2, @p3, 3, @p4) returning id", p_int_doc, p_str_item, p_int_superior, p_int_padre, p_dbl_total)
    End Function

    ''' <summary>
    ''' Each call adds its own EUR currency row and a subtype for the prefix, then a document
    ''' numbered 12, which is why the links read "SOL - 12" and "REQ - 12". The 1234.5 planned total
    ''' is what the grid's fourth row shows as EUR1.235, not the 1184.25 that the item totals add up
    ''' to.
    ''' </summary>
    Private Shared Function f_int_documento(ByVal p_str_prefijo As String, ByVal p_int_tipo As Integer) As Integer
        Dim t_int_moneda As Integer = f_obj_sql("insert into gen_moneda (eid, abreviatura) values (1, 'EUR') returning id")
        Dim t_int_subtipo As Integer = f_obj_sql("insert into doc_subtipodocumento (eid, prefijo, id_tipodocumento) values (1, @p0, @p1) returning id", p_str_prefijo, p_int_tipo)
        Return f_obj_sql("insert into doc_documento (eid, prefijo, documento_numero, id_tipodocumento, id_subtipodocumento, id_moneda, totalplaneado, costoplaneado) values (1, @p0, 12, @p1, @p2, @p3, 1234.5, 800) returning id", p_str_prefijo, p_int_tipo, t_int_subtipo, t_int_moneda)
    End Function

    Private Shared Function f_int_cotizacion() As Integer
        ' The decimals setting is only inserted when no row for it exists, so repeated runs add no
        ' duplicate. Its value of 2 is why the quantity 3 renders as "3,00".
        f_obj_sql("insert into gen_config (eid, config, modulo, valor) select 1, 'f_int_NumeroDecimales', 'general', '2' where not exists (select 1 from gen_config where config = 'f_int_NumeroDecimales')")
        Dim t_int_doc As Integer = f_int_documento("COT", 4)
        ' The origin item lives in a type-1 document with prefix SOL. Bomba names it as its
        ' parent, so Bomba's origin label links to solicitud.aspx.
        Dim t_int_origen As Integer = f_int_item(f_int_documento("SOL", 1), "Origen", 0, 0, 0)
        Dim t_int_bomba As Integer = f_int_item(t_int_doc, "Bomba", 0, t_int_origen, 1000)
        ' Servicio has neither link, so its origin label carries empty "Doc Padre" and "Sugerido
        ' de" parts.
        f_int_item(t_int_doc, "Servicio", 0, 0, 34)
        ' Sello is inserted after Servicio but is listed right after Bomba. The grid follows the
        ' tree of superior items, not insert order.
        Dim t_int_sello As Integer = f_int_item(t_int_doc, "Sello", t_int_bomba, 0, 150.25)
        ' A single statement adds a pending entry on a new type-3 REQ document and ties Sello to
        ' it through the returned id. That tie is what fills Sello's "Sugerido de" link to
        ' requisicion.aspx.
        f_obj_sql("with p as (insert into doc_pendientedocumento (eid, id_documento) values (1, @p0) returning id) insert into doc_pendientedocumento_doc_itemdocumento (eid, id_pendientedocumento, id_itemdocumento) select 1, id, @p1 from p", f_int_documento("REQ", 3), t_int_sello)
        Return t_int_doc
    End Function

    Private Shared Function f_str_cabeceras(ByVal p_web As Web) As String
        ' Header cells are decoded and trimmed before joining with "|", so empty headers show up
        ' as empty segments such as the trailing "||".
        Return String.Join("|", p_web.f_nod("grd_items").Descendants("th").Select(Function(c) HtmlEntity.DeEntitize(c.InnerText).Trim()))
    End Function

    Private Shared Function f_lst_spans(ByVal p_web As Web, ByVal p_str_id As String) As List(Of HtmlNode)
        ' Generated row ids embed the control id between underscores, so this picks every row's
        ' span of one label, in page order.
        Return p_web.a_doc.DocumentNode.Descendants("span").Where(Function(n) n.Id.Contains("_" & p_str_id & "_")).ToList()
    End Function

    <Fact>
    Public Sub ArbolFormatoTotalesYEnlaces()
        ' With no saved column choice the default columns show, and the column indexes 4 and 6
        ' asserted below rely on that.
        f_obj_sql("delete from gen_preferencia where preferencia = 'p_det_columnas_ejemplo'")
        Dim t_web As New Web()
        t_web.f_str_abrir("ejemplo.aspx?control=doc_inc_detalle&id=" & f_int_cotizacion())
        Dim t_lst_filas As List(Of String()) = t_web.f_lst_filas("grd_items")
        Assert.Equal({"Bomba", "&nbsp;&nbsp;&nbsp;Sello", "Servicio"}, f_lst_spans(t_web, "lbl_item").Select(Function(n) n.InnerHtml))
        ' Column 4 of the first row is the quantity with a decimal comma and two places. Column 6
        ' is the planned total of 1000, shown with the currency, a thousands dot and no decimals.
        Assert.Equal({"3,00", "EUR1.000"}, {t_lst_filas(0)(4), t_lst_filas(0)(6)})
        Assert.Equal("EUR1.235", t_lst_filas(3)(6))
        ' The origin text is read from each label's onclick, with entities decoded so that the
        ' regexes below see plain quotes and tags.
        Dim t_lst_origen As List(Of String) = f_lst_spans(t_web, "lbl_documentoOrigen").Select(Function(n) HtmlEntity.DeEntitize(n.GetAttributeValue("onclick", ""))).ToList()
        ' Document ids are generated, so they are matched with \d+, and "?" is escaped for the
        ' regex.
        Assert.Matches("Doc Padre:<a href=""../../forms/doc/solicitud.aspx\?id=\d+"" target=""_blank"">SOL - 12</a><br /> <br> Sugerido de:  '", t_lst_origen(0))
        Assert.Matches("Doc Padre: <br> Sugerido de: <a href=""../../forms/doc/requisicion.aspx\?id=\d+"" target=""_blank"">REQ - 12</a>", t_lst_origen(1))
        Assert.EndsWith("Sugerido de:  ')", t_lst_origen(2))
    End Sub

    <Fact>
    Public Sub ColumnasElegidasYPermisoDeCosto()
        ' The same document is reopened three times, so the saved choice applies to the same grid
        ' each time.
        Dim t_int_doc As Integer = f_int_cotizacion()
        Dim t_web As New Web()
        t_web.f_str_abrir("ejemplo.aspx?control=doc_inc_detalle&id=" & t_int_doc)
        For Each t_str_etiqueta As String In {"Ítem", "Total planeado"}
            ' Ticking a box means posting "on" under that box's name, which is looked up through
            ' its label.
            t_web.s_poner(t_web.f_nod_caja("chbValores", t_str_etiqueta).GetAttributeValue("name", ""), "on")
        Next
        t_web.f_str_clic("bti_aceptar")
        Assert.StartsWith("Ítem|Total planeado||", f_str_cabeceras(t_web))
        ' The choice is stored for user 1 as the chooser positions of the ticked boxes: Ítem is 2
        ' and Total planeado is 6.
        Assert.Equal("2,6", f_obj_sql("select valor from gen_preferencia where preferencia = 'p_det_columnas_ejemplo' and id_usuario = 1"))
        ' A new Web instance shows that the columns come back from the stored preference, not from
        ' the earlier page's state.
        t_web = New Web()
        t_web.f_str_abrir("ejemplo.aspx?control=doc_inc_detalle&id=" & t_int_doc)
        Assert.Equal("Ítem|Total planeado||", f_str_cabeceras(t_web))
        Assert.True(t_web.f_nod_caja("chbValores", "Total planeado").Attributes.Contains("checked"))
        ' While the cost permission is on, the container of Total ejecutado stays visible.
        Assert.Equal("display:block", t_web.f_nod_caja("chbValores", "Total ejecutado").ParentNode.GetAttributeValue("style", ""))
        ' A single chosen column is kept too.
        t_web.s_quitar(t_web.f_nod_caja("chbValores", "Total planeado").GetAttributeValue("name", ""))
        t_web.f_str_clic("bti_aceptar")
        t_web.f_str_abrir("ejemplo.aspx?control=doc_inc_detalle&id=" & t_int_doc)
        Assert.Equal("Ítem||", f_str_cabeceras(t_web))
        ' Without verCosto for quotations the chooser hides the items at positions 6 and 7.
        Const STR_PERMISO As String = "update seg_perfil_funcionalidad set active = @p0 where id_perfil = 1 and id_funcionalidad in (select id from gui_funcionalidad where accion = 'verCosto' and id_tipodocumento = 4)"
        ' The update switches the verCosto grant off for profile 1 on quotations. The Finally
        ' block turns it back on even when an assertion fails, so later tests keep the permission.
        f_obj_sql(STR_PERMISO, 0)
        Try
            t_web.f_str_abrir("ejemplo.aspx?control=doc_inc_detalle&id=" & t_int_doc)
            Assert.Equal("display:none", t_web.f_nod_caja("chbValores", "Total planeado").ParentNode.GetAttributeValue("style", ""))
            Assert.Equal("display:none", t_web.f_nod_caja("chbValores", "Total ejecutado").ParentNode.GetAttributeValue("style", ""))
            ' Its columns (7 and 8) stay hidden with no saved choice, with a hidden item ticked and with none ticked.
            f_obj_sql("delete from gen_preferencia where preferencia = 'p_det_columnas_ejemplo'")
            t_web.f_str_abrir("ejemplo.aspx?control=doc_inc_detalle&id=" & t_int_doc)
            ' Alternation in the regex means neither header may appear.
            Assert.DoesNotMatch("Total ejecutado|Costo planeado", f_str_cabeceras(t_web))
            Dim t_str_caja As String = t_web.f_nod_caja("chbValores", "Total ejecutado").GetAttributeValue("name", "")
            For Each t_bol_marcada As Boolean In {True, False}
                ' The first pass ticks the hidden Total ejecutado box and the second unticks it.
                ' Both saves must leave the hidden columns out.
                If t_bol_marcada Then t_web.s_poner(t_str_caja, "on") Else t_web.s_quitar(t_str_caja)
                t_web.f_str_clic("bti_aceptar")
                Assert.DoesNotMatch("Total ejecutado|Costo planeado", f_str_cabeceras(t_web))
            Next
        Finally
            f_obj_sql(STR_PERMISO, 1)
            ' Removing the preference leaves the default column set for later runs.
            f_obj_sql("delete from gen_preferencia where preferencia = 'p_det_columnas_ejemplo'")
        End Try
    End Sub
End Class
