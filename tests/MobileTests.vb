Imports System.Net.Http
Imports Xunit

''' <summary>mobile/mob_app_rep_3.aspx: the faults of a technical report.</summary>
Public Class MobileTests

    ''' <summary>A report of company 1 on a work order (equipment of a family of p_intV_familia, or none) with its faults.</summary>
    Private Shared Function f_int_reporte(ByVal p_bol_equipo As Boolean, ByVal p_intV_familia() As Integer, ByVal ParamArray p_intV_fallas() As Integer) As Integer
        ' The family id is one above the largest in equ_familia_falla, so the faults linked below
        ' are its only rows there.
        Dim t_int_fam As Integer = f_obj_sql("select coalesce(max(id_familia),0)+1 from equ_familia_falla")
        For Each t_int_f In p_intV_familia
            f_obj_sql("insert into equ_familia_falla (id_familia,id_falla) values (@p0,@p1)", t_int_fam, t_int_f)
        Next
        ' With equipment, a catalogue entry of the family is created and the equipment points at
        ' it. Without equipment, 0 is used.
        Dim t_int_eq As Integer = If(p_bol_equipo, f_obj_sql("with c as (insert into ""cat_catalogo.equipo"" (id_familia) values (@p0) returning id) insert into equ_equipo (""id_catalogo.equipo"") select id from c returning id", t_int_fam), 0)
        ' The work order shares its id with its document: an id that neither table's sequence will give again.
        Dim t_int_ot As Integer = f_obj_sql("select greatest(setval('doc_documento_id_seq', g), setval('""doc_documento.ot_id_seq""', g)) from (select greatest(nextval('doc_documento_id_seq'), nextval('""doc_documento.ot_id_seq""')) g) x")
        ' The client and the prefix and number become the page's "OTM - 4521" and client labels.
        f_obj_sql("with t as (insert into ter_tercero (tercero) values ('Minera Andina') returning id) insert into doc_documento (id,prefijo,documento_numero,id_tercero_cliente) select @p0,'OTM',4521,id from t", t_int_ot)
        f_obj_sql("insert into ""doc_documento.ot"" (id,id_equipo) values (@p0,@p1)", t_int_ot, t_int_eq)
        Dim t_int_rep As Integer = f_obj_sql("insert into ort_reportetecnico (eid) values (1) returning id")
        f_obj_sql("insert into ort_programacion (eid,id_reportetecnico,""id_documento.ot"") values (1,@p0,@p1)", t_int_rep, t_int_ot)
        For Each t_int_f In p_intV_fallas
            ' Each initial fault gets an event and a trace row on the report, the work order and
            ' the equipment.
            f_obj_sql("with e as (insert into dis_evento (id_falla) values (@p0) returning id) insert into equ_trazabilidad (eid,id_reportetecnico,id_documento,id_equipo,id_evento) select 1,@p1,@p2,@p3,id from e", t_int_f, t_int_rep, t_int_ot, t_int_eq)
        Next
        Return t_int_rep
    End Function

    Private Shared Function f_str_fallas(ByVal p_int_rep As Integer, ByVal p_int_activo As Integer) As String
        ' Fault ids with the given active flag are sorted and comma-joined. The coalesce turns
        ' "none" into an empty string instead of null.
        Return f_obj_sql("select coalesce(string_agg(e.id_falla::text, ',' order by e.id_falla),'') from equ_trazabilidad t join dis_evento e on e.id=t.id_evento where t.id_reportetecnico=@p0 and t.active=@p1", p_int_rep, p_int_activo)
    End Function

    ''' <summary>The box labelled with the fault's name and " - " (the test faults have no code) in cblFallas; Nothing when not listed.</summary>
    Private Shared Function f_nod_falla(ByVal p_web As Web, ByVal p_int_falla As Integer) As HtmlAgilityPack.HtmlNode
        Dim t_str_falla As String = f_obj_sql("select falla from equ_falla where id=@p0", p_int_falla)
        Return p_web.f_nod_caja("cblFallas", t_str_falla & " - ")
    End Function

    Private Shared Sub s_marcar(ByVal p_web As Web, ByVal p_int_falla As Integer, ByVal p_bol As Boolean)
        Dim t_str As String = f_nod_falla(p_web, p_int_falla).GetAttributeValue("name", "")
        If p_bol Then p_web.s_poner(t_str, "on") Else p_web.s_quitar(t_str)
    End Sub

    Private Shared Sub s_aceptar(ByVal p_web As Web, ByVal p_str_destino As String)
        ' Accepting is expected to raise HttpRequestException, and its message has to name the
        ' page the app moves on to.
        Dim t_exc = Assert.Throws(Of HttpRequestException)(Function() p_web.f_str_clic("btnAceptar"))
        Assert.Contains("/mobile/" & p_str_destino, t_exc.Message)
    End Sub

    <Fact>
    Public Sub FallasDelReporte()
        Dim t_intV_f = {"Fuga de aceite", "Ruido", "Otra"}.Select(Function(f) CInt(f_obj_sql("insert into equ_falla (falla) values (@p0) returning id", f))).ToArray()
        ' The family holds faults 0 and 1, and the report starts with fault 0 saved.
        Dim t_int_rep As Integer = f_int_reporte(True, {t_intV_f(0), t_intV_f(1)}, t_intV_f(0))
        Dim t_web As New Web()
        t_web.f_str_abrir("mobile/mob_app_rep_3.aspx?r=" & t_int_rep)
        Assert.Equal("OTM - 4521", t_web.f_nod("lblOT").InnerText)
        Assert.Equal("Minera Andina", t_web.f_nod("lblCliente").InnerText)
        Assert.True(f_nod_falla(t_web, t_intV_f(0)).Attributes.Contains("checked"))
        Assert.False(f_nod_falla(t_web, t_intV_f(1)).Attributes.Contains("checked"))
        ' Fault 2 is outside the family, so it is not offered until every fault is listed.
        Assert.Null(f_nod_falla(t_web, t_intV_f(2)))
        ' Swap the ticks, then "all faults": saved, and every fault listed.
        s_marcar(t_web, t_intV_f(0), False)
        s_marcar(t_web, t_intV_f(1), True)
        t_web.s_poner("chb_fallas", "on")
        ' Raising the box's event saves the current ticks, so fault 1 becomes active and fault 0
        ' inactive, and then lists every fault.
        t_web.f_str_evento("chb_fallas")
        Assert.Equal(t_intV_f(1).ToString(), f_str_fallas(t_int_rep, 1))
        Assert.Equal(t_intV_f(0).ToString(), f_str_fallas(t_int_rep, 0))
        Assert.True(f_nod_falla(t_web, t_intV_f(1)).Attributes.Contains("checked"))
        ' Fault 2 can only be ticked because the list now shows every fault.
        s_marcar(t_web, t_intV_f(2), True)
        s_aceptar(t_web, "rep_5.aspx?r=" & t_int_rep)
        Assert.Equal(t_intV_f(1) & "," & t_intV_f(2), f_str_fallas(t_int_rep, 1))
    End Sub

    <Fact>
    Public Sub SinFallasDeFamiliaNiEquipo()
        Dim t_int_f As Integer = f_obj_sql("insert into equ_falla (falla) values ('Vibración') returning id")
        Dim t_int_rep As Integer = f_int_reporte(False, {})
        Dim t_web As New Web()
        t_web.f_str_abrir("mobile/mob_app_rep_3.aspx?r=" & t_int_rep)
        ' With no family faults, the page starts with the all-faults box ticked, so Vibración is
        ' listed.
        Assert.True(t_web.f_nod("chb_fallas").Attributes.Contains("checked"))
        s_marcar(t_web, t_int_f, True)
        s_aceptar(t_web, "rep_4.aspx?r=" & t_int_rep)
        Assert.Equal(t_int_f.ToString(), f_str_fallas(t_int_rep, 1))
        ' Without r there is no list and the OT label is empty.
        t_web.f_str_abrir("mobile/mob_app_rep_3.aspx")
        Assert.Null(t_web.f_nod("cblFallas"))
        Assert.Equal("", t_web.f_nod("lblOT").InnerText)
    End Sub

    <Fact>
    Public Sub GuardadoFallidoOSinProgramacion()
        Dim t_int_f As Integer = f_obj_sql("insert into equ_falla (falla) values ('Desgaste') returning id")
        Dim t_int_rep As Integer = f_int_reporte(True, {t_int_f})
        Dim t_web As New Web()
        t_web.f_str_abrir("mobile/mob_app_rep_3.aspx?r=" & t_int_rep)
        s_marcar(t_web, t_int_f, True)
        ' A save the table refuses: the page stays, showing the error.
        f_obj_sql("alter table equ_trazabilidad add constraint rechazo" & t_int_rep & " check (id_reportetecnico <> " & t_int_rep & ")")
        Try
            t_web.f_str_clic("btnAceptar")
            Assert.Contains("rechazo" & t_int_rep, t_web.f_nod("lbl_mensaje").InnerText)
        Finally
            f_obj_sql("alter table equ_trazabilidad drop constraint rechazo" & t_int_rep)
        End Try
        ' A report with no programming opens, and saving or listing every fault stores nothing.
        f_obj_sql("delete from ort_programacion where id_reportetecnico=@p0", t_int_rep)
        t_web.f_str_abrir("mobile/mob_app_rep_3.aspx?r=" & t_int_rep)
        t_web.s_poner("chb_fallas", "on")
        t_web.f_str_evento("chb_fallas")
        t_web.f_str_clic("btnAceptar")
        Assert.Equal("", f_str_fallas(t_int_rep, 1))
    End Sub
End Class
