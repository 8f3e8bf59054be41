Imports System.IO
Imports samm_logica
Imports Xunit

Public Class LogicaTests

    Private Shared Function f_int(ByVal p_str_sql As String, ByVal ParamArray p_obj() As Object) As Integer
        ' " returning id" is appended to every statement, so only inserts can go through this
        ' helper. The parameters are forwarded as they are.
        Return CInt(f_obj_sql(p_str_sql & " returning id", p_obj))
    End Function

    <Fact>
    Public Sub ListaDeChequeo()
        ' Builds a checklist with a section Motor that holds a text attribute (type 1) and a
        ' type-5 attribute, plus a type-4 attribute with no section.
        Dim t_int_lista = f_int("insert into cat_pruebachecklist (pruebachecklist) values ('L')")
        Dim t_int_sec = f_int("insert into cat_seccionatributo (seccionatributo) values ('Motor')")
        Dim t_int_texto = f_int("insert into cat_atributo (atributo,id_tipoatributo,id_seccionatributo) values ('Aceite',1,@p0)", t_int_sec)
        Dim t_int_multi = f_int("insert into cat_atributo (atributo,id_tipoatributo,id_seccionatributo) values ('Fugas',5,@p0)", t_int_sec)
        Dim t_int_opcion = f_int("insert into cat_atributo (atributo,id_tipoatributo) values ('Estado',4)")
        ' Each pair is an attribute and its order in the list: Estado 1, Aceite 2, Fugas 3.
        For Each t_par In {({t_int_opcion, 1}), ({t_int_texto, 2}), ({t_int_multi, 3})}
            f_int("insert into cat_pruebachecklist_atributo (id_pruebachecklist,id_atributo,orden) values (@p0,@p1,@p2)", t_int_lista, t_par(0), t_par(1))
        Next
        ' Saved answers are for equipment 7 on work-order document 8. The parameters are list,
        ' attribute, text, option id and active.
        Dim t_str_valor = "insert into equ_equipoatributo (id_pruebachecklist,id_equipo,""id_documento.ot"",id_atributo,equipoatributo,id_opcionatributo,active) values (@p0,7,8,@p1,@p2,@p3,@p4)"
        Dim t_int_id = f_int(t_str_valor, t_int_lista, t_int_texto, "bien", 0, 1)
        ' Fugas gets two active answers with options 11 and 12 and an inactive one with option 13.
        ' Only the active ones reach the expected "11||12&&goteo": option ids joined by "||", then
        ' "&&" and the text.
        f_int(t_str_valor, t_int_lista, t_int_multi, "goteo", 11, 1)
        f_int(t_str_valor, t_int_lista, t_int_multi, "goteo", 12, 1)
        f_int(t_str_valor, t_int_lista, t_int_multi, "", 13, 0)
        Dim t_dtt = Equipo.f_dtt_atributosCheckList(t_int_lista, "", 7, 8, 0, TriState.UseDefault)
        ' Estado comes first because of its order 1. Motor is a heading row added before the
        ' attributes of its section.
        Assert.Equal({"Estado", "Motor", "Aceite", "Fugas"}, t_dtt.Rows.Cast(Of DataRow).Select(Function(r) r("atributo").ToString()))
        ' Estado has no saved answer, so it has a null id, an empty value and option 0.
        Assert.True(IsDBNull(t_dtt.Rows(0)("id")) AndAlso t_dtt.Rows(0)("valor") = "" AndAlso t_dtt.Rows(0)("id_opcionatributo") = 0)
        ' The heading row has neither a section nor an attribute id.
        Assert.True(IsDBNull(t_dtt.Rows(1)("cat_atributo_id_seccionAtributo")) AndAlso IsDBNull(t_dtt.Rows(1)("id_atributo")))
        Assert.Equal(t_int_id, t_dtt.Rows(2)("id"))
        Assert.Equal("bien", t_dtt.Rows(2)("valor"))
        Assert.Equal("11||12&&goteo", t_dtt.Rows(3)("valor"))
        ' The row filter on id_reporte=0 counts all four rows.
        Assert.Equal(4, New DataView(t_dtt, "id_reporte=0", "", DataViewRowState.CurrentRows).Count)
        ' With equipment 0 and the -1 arguments no saved answer matches, so every row is empty.
        t_dtt = Equipo.f_dtt_atributosCheckList(t_int_lista, "", 0, -1, -1, TriState.UseDefault)
        Assert.Equal(4, t_dtt.Select("id is null and valor=''").Length)
    End Sub

    <Fact>
    Public Sub GuardarFallas()
        Dim t_int_rep = f_int("insert into ort_reportetecnico default values")
        ' The work order carries equipment 5, and its programming for the report carries user 7.
        Dim t_int_prog = f_int("insert into ort_programacion (id_reportetecnico,""id_documento.ot"",id_usuario) values (@p0,@p1,7)", t_int_rep, f_int("insert into ""doc_documento.ot"" (id_equipo) values (5)"))
        Dim t_intV_f = Enumerable.Range(0, 4).Select(Function(i) f_int("insert into equ_falla (falla) values ('f')")).ToArray()
        ' Events are made for faults 0 and 1 as active and for fault 2 as inactive. Fault 3 gets
        ' none. The insert takes the report as @p2, the event as @p0 and the flag as @p1.
        For Each t_par In {({t_intV_f(0), 1}), ({t_intV_f(1), 1}), ({t_intV_f(2), 0})}
            f_int("insert into equ_trazabilidad (id_reportetecnico,id_evento,active) values (@p2,@p0,@p1)", f_int("insert into dis_evento (id_falla) values (@p0)", t_par(0)), t_par(1), t_int_rep)
        Next
        ' The report's current rows are handed to the save as its starting state.
        Dim t_dtt = capadatos.samm_datos.conexion.f_dtt_consultar("select id,id_evento from equ_trazabilidad where id_reportetecnico=@p0", "", t_int_rep)
        ' Faults 0, 2 and 3 are chosen. An empty string means the save reported no error.
        Assert.Equal("", Reporte.f_str_guardarFallas({t_intV_f(0), t_intV_f(2), t_intV_f(3)}, New capadatos.samm_datos.ort_programacion(t_int_prog, 1), t_dtt))
        Dim t_str_sql = "select string_agg(dis_evento_id_falla||':'||active||':'||id_equipo, ',' order by dis_evento_id_falla) from v_equ_trazabilidad where id_reportetecnico=@p0"
        ' Fault 0 stays active, and fault 1, not chosen, is deactivated. Fault 2 is reactivated.
        ' Fault 3 gets a new row with equipment 5 from the work order, while the pre-existing rows
        ' show equipment 0.
        Assert.Equal(String.Format("{0}:1:0,{1}:0:0,{2}:1:0,{3}:1:5", t_intV_f.Cast(Of Object).ToArray()), f_obj_sql(t_str_sql, t_int_rep))
        ' The new event and row carry the acting user, not the programming's.
        Assert.Equal("1|1", f_obj_sql("select t.id_usuario||'|'||e.id_usuario from equ_trazabilidad t join dis_evento e on e.id=t.id_evento where t.id_reportetecnico=@p0 and e.id_falla=@p1", t_int_rep, t_intV_f(3)))
    End Sub

    <Fact>
    Public Sub Permisos()
        ' One grant is a control action with no document type, and the other is verCosto for item
        ' documents of type 4. Both go to profile 901.
        For Each t_str_f In {"('inc_checkListOT','eliminar',null)", "('doc_itemDocumento','verCosto',4)"}
            f_int("insert into seg_perfil_funcionalidad (id_perfil,id_funcionalidad) values (901,@p0)", f_int("insert into gui_funcionalidad (nombrecontrol,accion,id_tipodocumento) values " & t_str_f))
        Next
        Dim t_obj As New Seguridad
        t_obj.s_setPermisos(901)
        Assert.True(t_obj.f_bln_tienePermiso("inc_checkListOT", "eliminar"))
        Assert.False(t_obj.f_bln_tienePermiso("doc_documento_ot", "imprimir"))
        Assert.True(t_obj.f_bol_tienePermisoItemDocumento(enu_tipoDocumento.cotizacion, "verCosto"))
        Assert.False(t_obj.f_bol_tienePermisoItemDocumento(enu_tipoDocumento.cotizacion, "verValores"))
        Assert.False(t_obj.f_bol_tienePermisoItemDocumento(enu_tipoDocumento.solicitud, "verCosto"))
        ' After reloading for profile 902, which has no grants, the earlier grant is no longer
        ' reported.
        t_obj.s_setPermisos("902")
        Assert.False(t_obj.f_bln_tienePermiso("inc_checkListOT", "eliminar"))
    End Sub

    <Fact>
    Public Sub EstadosParaCerrar()
        Dim t_int_tipo = f_int("insert into doc_tipodocumento (tipodocumento) values ('T')")
        ' The four states are created for the new type under company 1.
        Dim t_intV_e = {"ABI", "REV", "EJE", "CER"}.Select(Function(c) f_int("insert into doc_estadotipodocumento (estadotipodocumento_codigo,id_tipodocumento,eid) values (@p0,@p1,1)", c, t_int_tipo)).ToArray()
        ' The transitions are ABI to CER, REV to CER and EJE to ABI.
        For Each t_par In {({0, 3}), ({1, 3}), ({2, 0})}
            f_int("insert into doc_estadotipodocumento_subtipodocumento (id_estadotipodocumento,id_estadotipodocumento_siguiente,eid) values (@p0,@p1,1)", t_intV_e(t_par(0)), t_intV_e(t_par(1)))
        Next
        Assert.Equal(t_intV_e(3), Documento.f_int_estadoDocumento("CER", t_int_tipo, "1"))
        ' The states exist only for company 1, so looking them up for "2" gives 0.
        Assert.Equal(0, Documento.f_int_estadoDocumento("CER", t_int_tipo, "2"))
        ' Only ABI and REV lead to CER. EJE, which leads to ABI, is not offered.
        Assert.Equal(t_intV_e(0) & "," & t_intV_e(1), Miscelanea.f_str_campoToComas(Documento.f_dtt_estadosDisponiblesParaCerrar(t_intV_e(3), 1, "1"), "id", ","))
        Assert.True(Documento.f_bln_puedeEditar(f_int("insert into doc_documento (id_estadotipodocumento) values (@p0)", t_intV_e(0))))
        ' A document already in CER can no longer be edited.
        Assert.False(Documento.f_bln_puedeEditar(f_int("insert into doc_documento (id_estadotipodocumento) values (@p0)", t_intV_e(3))))
    End Sub

    <Fact>
    Public Sub FirmaEnArchivo()
        Dim t_str_carpeta = Path.Combine(Environment.CurrentDirectory, "archivos", "ort_reportetecnico", "904")
        ' The folder is removed first so that Single() below sees only the file written by this
        ' call.
        If Directory.Exists(t_str_carpeta) Then Directory.Delete(t_str_carpeta, True)
        ' Signing object 904 of ort_reportetecnico with the bytes 1, 2, 3 returns an empty string
        ' on success.
        Assert.Equal("", samcore.FabricaFirmas.f_obj_obtenerFirma("01", 1).f_str_firmarObjeto(904, "ort_reportetecnico", "", {1, 2, 3}, False, "", ""))
        ' The one file in the folder holds exactly the bytes passed in.
        Assert.Equal({CByte(1), CByte(2), CByte(3)}, File.ReadAllBytes(Directory.GetFiles(t_str_carpeta).Single()))
    End Sub

End Class
