Imports Xunit

''' <summary>The user controls through ejemplo.aspx on the running application.</summary>
Public Class ControlesTests

    <Fact>
    Public Sub PendientesCampana()
        ' returning id gives the new campaign's id.
        Dim t_int_campana As Integer = f_obj_sql("insert into equ_campana (campana, eid) values ('Campaña', 1) returning id")
        ' Two equipments of company 1 and one of company 2 join the campaign. The grid is expected
        ' to show only company 1's, by name.
        For Each t_obj As Object() In {New Object() {"Motor M", 1}, New Object() {"Bomba B", 1}, New Object() {"Grúa de otra empresa", 2}}
            ' One statement inserts the equipment and its campaign link, passing the new id
            ' through the CTE.
            f_obj_sql("with e as (insert into equ_equipo (equipo, eid) values (@p1, @p2) returning id) insert into equ_campana_equipo (id_campana, id_equipo, eid) select @p0, id, @p2 from e", t_int_campana, t_obj(0), t_obj(1))
        Next
        Dim t_web As New Web()
        t_web.f_str_abrir("ejemplo.aspx?control=equ_inc_pendientesCampana&id=" & t_int_campana)
        ' Bomba comes before Motor. Each row shows the select link and the name, with the id not
        ' rendered as a cell.
        Assert.Equal({"Seleccionar|Bomba B", "Seleccionar|Motor M"}, t_web.f_lst_filas("grd_datos").Select(Function(f) String.Join("|", f)))
        ' A postback (selecting a row) keeps the rows and the hidden id column.
        t_web.f_str_evento("grd_datos", "Select$1")
        Assert.Equal({"Seleccionar|Bomba B", "Seleccionar|Motor M"}, t_web.f_lst_filas("grd_datos").Select(Function(f) String.Join("|", f)))
        ' A negative campaign id matches no campaign, so the grid is empty.
        t_web.f_str_abrir("ejemplo.aspx?control=equ_inc_pendientesCampana&id=-5")
        Assert.Empty(t_web.f_lst_filas("grd_datos"))
    End Sub

    <Fact>
    Public Sub FallasConfiguradas()
        ' A family number not yet used, so only the two faults inserted here belong to it.
        Dim t_int_familia As Integer = f_obj_sql("select coalesce(max(id_familia), 0) + 1 from equ_familia_falla")
        For Each t_obj As Object() In {New Object() {"Fuga", "F1", "Cambiar sello"}, New Object() {"Atasco", "F2", "Limpiar"}}
            f_obj_sql("with f as (insert into equ_falla (falla, falla_codigo, procedimiento) values (@p1, @p2, @p3) returning id) insert into equ_familia_falla (id_familia, id_falla) select @p0, id from f", t_int_familia, t_obj(0), t_obj(1), t_obj(2))
        Next
        Dim t_web As New Web()
        t_web.f_str_abrir("ejemplo.aspx?control=gen_inc_fallasConfiguradas&id=" & t_int_familia)
        ' Rows come sorted by fault name, Atasco first.
        Assert.Equal({"Atasco|F2|Limpiar", "Fuga|F1|Cambiar sello"}, t_web.f_lst_filas("grd_fallas").Select(Function(f) String.Join("|", f)))
        Assert.Equal({"Falla", "Código de la falla", "Procedimiento"}, t_web.f_nod("grd_fallas").Descendants("th").Select(Function(c) c.InnerText))
        ' The next family number has no faults yet.
        t_web.f_str_abrir("ejemplo.aspx?control=gen_inc_fallasConfiguradas&id=" & (t_int_familia + 1))
        Assert.Empty(t_web.f_lst_filas("grd_fallas"))
    End Sub
End Class
