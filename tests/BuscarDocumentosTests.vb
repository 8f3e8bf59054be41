Imports Xunit

''' <summary>
''' controles_doc_buscarDocumentos through ejemplo.aspx. Subtype 801 (requests): Pedido 1..12 open,
''' 13 closed, 14 cancelled, one a day from 2024-01-01; 1..3 of client 801 (branches: 1,2 Norte, 3 Sur).
''' Subtype 802 (entries): Ingreso 1 open, 2 in review (a second state that may close), 3 closed. 803: type 60, whose states have no move to CER.
''' 804: a work-order subtype.
''' </summary>
Public Class BuscarDocumentosTests

    ''' <summary>
    ''' Seeds the shared data once for the class. Types 60 and 5 get new states, and REV of type 5
    ''' is given CER as a next state. Each document takes the first state with its code. Numbers up
    ''' to 3 go to client 801, the rest to 802, one day apart. Request branches follow the number:
    ''' below 3 Norte, 3 Sur, the rest Centro of client 802.
    ''' </summary>
    Shared Sub New()
        f_obj_sql("insert into doc_estadotipodocumento (id_tipodocumento,estadotipodocumento,estadotipodocumento_codigo,eid) values (60,'Abierto','ABI',1),(60,'Cerrado','CER',1),(5,'Revisión','REV',1);" &
            "insert into doc_estadotipodocumento_subtipodocumento (eid,id_estadotipodocumento,id_estadotipodocumento_siguiente) select 1,r.id,c.id from doc_estadotipodocumento r, doc_estadotipodocumento c where r.estadotipodocumento_codigo='REV' and r.id_tipodocumento=5 and c.id_tipodocumento=5 and c.estadotipodocumento_codigo='CER';" &
            "insert into doc_subtipodocumento (id,eid,subtipodocumento,prefijo,id_tipodocumento) values (801,1,'Pedido','PB',1),(802,1,'Ingreso','IB',5),(803,1,'Sin cierre','SC',60),(804,1,'OT','OT',2);" &
            "insert into ter_tercero (id,eid,tercero) values (801,1,'Cliente Uno'),(802,1,'Cliente Dos');" &
            "insert into ter_sucursal (id,eid,sucursal,id_tercero) values (801,1,'Norte',801),(802,1,'Sur',801),(803,1,'Centro',802);" &
            "insert into doc_documento (eid,documento,documento_numero,id_tipodocumento,id_subtipodocumento,id_estadotipodocumento,id_tercero_cliente,fecha_fh)" &
            " select 1,p||' '||n,n,t,s,(select id from doc_estadotipodocumento where id_tipodocumento=t and estadotipodocumento_codigo=c order by id limit 1),case when n<=3 then 801 else 802 end,'2024-01-01'::timestamp+(n-1)*interval '1 day'" &
            " from (select n,'Pedido' p,1 t,801 s,case n when 13 then 'CER' when 14 then 'CAN' else 'ABI' end c from generate_series(1,14) n" &
            " union all select n,'Ingreso',5,802,case n when 3 then 'CER' when 2 then 'REV' else 'ABI' end from generate_series(1,3) n union all select 1,'Otro',60,803,'ABI' union all select 1,'OT',2,804,'ABI') x;" &
            "insert into ""doc_documento.solicitud"" (id,eid,""documento.solicitud"",id_sucursal) select id,1,documento,case when documento_numero<3 then 801 when documento_numero=3 then 802 else 803 end from doc_documento where id_subtipodocumento=801")
    End Sub

    ''' <summary>
    ''' A fresh page per call. Firing the subtype list's change event fills the grid for that
    ''' subtype before any filter is set.
    ''' </summary>
    Private Shared Function f_web(ByVal p_int_subtipo As Integer) As Web
        Dim t_web As New Web()
        t_web.f_str_abrir("ejemplo.aspx?control=doc_buscarDocumentos&id=0")
        t_web.s_poner("bus_subtipo_documento$drp_lista", p_int_subtipo)
        t_web.f_str_evento("bus_subtipo_documento$drp_lista")
        Return t_web
    End Function

    ''' <summary>The document column of the grid's data rows (pager rows left out).</summary>
    Private Shared Function f_lst_documentos(ByVal p_web As Web) As String()
        ' Data rows have six cells, with the document in the sixth. Rows of any other length, such
        ' as the pager, are dropped.
        Return p_web.f_lst_filas("grd_ot").Where(Function(f) f.Length = 6).Select(Function(f) f(5)).ToArray()
    End Function

    <Fact>
    Public Sub FiltraPorSubtipoYFechas()
        Dim t_web As Web = f_web(801)
        ' Closed 13 and cancelled 14 are left out of the twelve counted. The next assert shows
        ' only ten on the first page.
        Assert.Equal("Número de resultados:12", t_web.f_nod("lbl_numeroREG").InnerText)
        Assert.Equal(Enumerable.Range(1, 10).Select(Function(n) "Pedido " & n), f_lst_documentos(t_web))
        ' Dates are day/month/year. Pedido n falls on day n of the series, so days three to five
        ' give Pedido 3, 4 and 5.
        t_web.s_poner("fec_fecha_fh$txt_fecha", "03/01/2024")
        t_web.s_poner("fec_fecha_fh_bus$txt_fecha", "05/01/2024")
        t_web.f_str_clic("bti_aceptar")
        Assert.Equal({"Pedido 3", "Pedido 4", "Pedido 5"}, f_lst_documentos(t_web))
        ' Closed Ingreso 3 drops out, while Ingreso 2, in review, is still listed.
        Assert.Equal({"Ingreso 1", "Ingreso 2"}, f_lst_documentos(f_web(802)))
        ' Choosing one of the states lists only its documents.
        t_web = f_web(802)
        ' f_obj_sql returns the id of the REV state of type 5, used as the list's value.
        t_web.s_poner("bus_estados$drp_lista", f_obj_sql("select id from doc_estadotipodocumento where estadotipodocumento_codigo='REV' and id_tipodocumento=5"))
        t_web.f_str_clic("bti_aceptar")
        Assert.Equal({"Ingreso 2"}, f_lst_documentos(t_web))
        ' No closable state: nothing listed. A work order lists nothing and shows its link.
        Assert.Equal("Número de resultados:0", f_web(803).f_nod("lbl_numeroREG").InnerText)
        t_web = f_web(804)
        Assert.Empty(f_lst_documentos(t_web))
        Assert.NotNull(t_web.f_nod("hyp_OT"))
    End Sub

    <Fact>
    Public Sub FiltraPorSucursalDelCliente()
        Dim t_web As Web = f_web(801)
        t_web.s_poner("bus_tercero_cliente$drp_lista", "801")
        t_web.f_str_evento("bus_tercero_cliente$drp_lista")
        ' After the client postback, only client 801's two branches follow the placeholder. Client
        ' 802's Centro is not offered.
        Assert.Equal({"Seleccione", "Norte", "Sur"}, t_web.f_nod("bus_tercero_sucursal_drp_lista").Descendants("option").Select(Function(o) o.InnerText))
        t_web.s_poner("bus_tercero_sucursal$drp_lista", "801")
        t_web.f_str_clic("bti_aceptar")
        ' Norte (801) holds the requests numbered below 3.
        Assert.Equal({"Pedido 1", "Pedido 2"}, f_lst_documentos(t_web))
    End Sub

    <Fact>
    Public Sub SiguienteEnviaMarcasDeDosPaginas()
        ' Ids of Pedido 2 and 11, ascending and comma-joined. These are the two rows ticked on
        ' different pages below.
        Dim t_str_ids As String = f_obj_sql("select string_agg(id::text, ',' order by id) from doc_documento where id_subtipodocumento=801 and documento_numero in (2,11)")
        Dim t_str_cerrado As String = f_obj_sql("select min(id) from doc_estadotipodocumento where id_tipodocumento=1 and estadotipodocumento_codigo='CER'").ToString()
        Dim t_web As Web = f_web(801)
        ' ctl03 is the second data row of page one, Pedido 2. After Page$2, ctl02 is the first row
        ' there, Pedido 11.
        t_web.s_poner("grd_ot$ctl03$chb_seleccionar", "on")
        t_web.f_str_evento("ctl$grd_ot", "Page$2")
        Assert.Equal({"Pedido 11", "Pedido 12"}, f_lst_documentos(t_web))
        t_web.s_poner("grd_ot$ctl02$chb_seleccionar", "on")
        t_web.f_str_evento("ctl$grd_ot", "Page$1")
        ' Back on page one the earlier tick is rendered checked again, so marks survive paging.
        Assert.Contains("checked", t_web.f_nod("grd_ot_ctl03_chb_seleccionar_1").OuterHtml)
        ' All on one page: both ticks shown and sent.
        t_web.s_poner("drpnum", "50")
        ' Fifty rows per page puts all twelve listed requests on one page.
        t_web.f_str_evento("drpnum")
        t_web.f_str_clic("bti_siguiente")
        ' The sent text holds the ticked ids, then "|" and the id of the requests' CER state.
        Assert.Equal("seleccionar: siguiente " & t_str_ids & "|" & t_str_cerrado & "; ", t_web.f_nod("lbl_eventos").InnerText)
        t_web.s_poner("chb_seleccionarTODO", "on")
        t_web.f_str_clic("bti_siguiente")
        ' With select-all, the part before "|" holds twelve comma-separated ids, one per listed
        ' request.
        Assert.Equal(12, t_web.f_nod("lbl_eventos").InnerText.Split("|"c)(0).Split(","c).Length)
    End Sub
End Class
