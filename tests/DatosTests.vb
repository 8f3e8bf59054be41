Imports capadatos.samm_datos
Imports Xunit

Public Class DatosTests
    <Fact>
    Public Sub ActualizarYDesactivar()
        ' Each test sets the connection string itself before using the data classes.
        s_conectar()
        Dim t_obj As New equ_equipoAtributo(1)
        t_obj.a_int_id_documento_ot = 41
        t_obj.a_str_equipoAtributo = "a"
        ' An empty string means the insert succeeded. The new a_int_id is used to reload the row.
        Assert.Equal("", t_obj.f_strInsertar("lic", "1", Nothing))
        ' Reloads by the id as text, then later as an integer; both read the stored row.
        t_obj = New equ_equipoAtributo(t_obj.a_int_id.ToString(), 1)
        t_obj.a_str_equipoAtributo = "b"
        Assert.Equal("", t_obj.f_strActualizar(Nothing))
        t_obj = New equ_equipoAtributo(t_obj.a_int_id, 1)
        ' The update kept the work order id while changing the value to "b".
        Assert.Equal(41, t_obj.a_int_id_documento_ot)
        Assert.Equal("b", t_obj.a_str_equipoAtributo)
        t_obj.a_bol_active = False
        ' Stores the object's active flag, here False.
        Assert.Equal("", t_obj.f_strActivar(Nothing))
        Assert.False(New equ_equipoAtributo(t_obj.a_int_id, 1).a_bol_active)
        ' Reactivates by id for user 2. The check confirms both active=1 and the user were
        ' written.
        Assert.Equal("", equ_equipoAtributo.f_strActivarXID(t_obj.a_int_id, True, 2, Nothing))
        Assert.Equal(1, f_obj_sql("select active from equ_equipoatributo where id=@p0 and id_usuario=2", t_obj.a_int_id))
    End Sub

    <Fact>
    Public Sub ConsultarConFiltros()
        s_conectar()
        f_obj_sql("insert into cat_pruebachecklist (id, eid, pruebachecklist) values (901, 1, 'Motor')")
        ' Three links for work order 77, two with eid 1 and one with eid 2. The query below
        ' expects two rows.
        For Each t_int_eid As Integer In {1, 1, 2}
            Dim t_obj As New doc_documento_ot_pruebaCheckList(1)
            t_obj.a_int_id_documento_ot = 77
            t_obj.a_int_id_pruebaCheckList = 901
            t_obj.f_strInsertar("lic", t_int_eid.ToString(), Nothing)
        Next
        ' Columns may name a joined catalog field such as cat_pruebaCheckList_pruebaCheckList.
        ' Sorting by id desc puts the newer link first, as checked next.
        Dim t_dtt = doc_documento_ot_pruebaCheckList.f_dttdoc_documento_ot_pruebaCheckListes("active=1 and [id_documento.ot]=77", "id desc", "id, id_pruebaCheckList,cat_pruebaCheckList_pruebaCheckList", "01")
        Assert.Equal(2, t_dtt.Rows.Count)
        Assert.True(CInt(t_dtt.Rows(0)("id")) > CInt(t_dtt.Rows(1)("id")))
        Assert.Equal("Motor", t_dtt.Rows(0)("cat_pruebaCheckList_pruebaCheckList"))
        f_obj_sql("insert into ort_programacion (eid, id_reportetecnico, id_tipoprogramacion, fechacreacion, ""id_documento.ot"") values (1, 55, 6, now(), 8), (1, 55, 6, now() - interval '1 day', 9)")
        ' "top 1" with fechacreacion desc keeps only the newest programming, whose work order is 8
        ' rather than the older one's 9.
        t_dtt = ort_programacion.f_dttort_programaciones("id_reporteTecnico=55 and id_tipoprogramacion=6", "fechacreacion desc", "top 1 [id_documento.ot]", "1")
        Assert.Equal(1, t_dtt.Rows.Count)
        Assert.Equal(8, t_dtt.Rows(0)("id_documento.ot"))
    End Sub

    <Fact>
    Public Sub EtiquetasDeColumnas()
        s_conectar()
        ' "1=2" returns no rows, only columns. A name repeated in another case gets suffix 1, and
        ' an alias becomes the column name.
        Dim t_dtt = doc_itemDocumento.f_dttdoc_itemDocumentos("1=2", "", "costoEjecutado,COSTOejecutado, cat_catalogo_codigoInventario codigo", "")
        Assert.Equal({"costoEjecutado", "COSTOejecutado1", "codigo"}, t_dtt.Columns.Cast(Of DataColumn).Select(Function(c) c.ColumnName).ToArray())
    End Sub

    <Fact>
    Public Sub ErrorDevuelveMensaje()
        s_conectar()
        ' A non-numeric eid makes the insert fail. The error text is returned instead of an empty
        ' string.
        Assert.NotEqual("", New equ_equipoAtributo(1).f_strInsertar("lic", "x"))
    End Sub
End Class
