Imports Xunit

''' <summary>forms/gen/maestros.aspx: the field choices of company 1.</summary>
Public Class MaestrosTests

    ''' <summary>The labels of a list's boxes that are ticked (or, with False, not ticked).</summary>
    Private Shared Function f_str_marcados(ByVal p_web As Web, ByVal p_str_lista As String, Optional ByVal p_bol_marcado As Boolean = True) As String
        ' NextSibling is the label that follows each box, so the result is the label text,
        ' comma-joined in page order.
        Return String.Join(",", f_lst_cajas(p_web, p_str_lista).Where(Function(n) n.Attributes.Contains("checked") = p_bol_marcado).Select(Function(n) n.NextSibling.InnerText))
    End Function

    Private Shared Function f_lst_cajas(ByVal p_web As Web, ByVal p_str_lista As String) As IEnumerable(Of HtmlAgilityPack.HtmlNode)
        ' Every input under the list's element counts as a box of that list.
        Return p_web.f_nod(p_str_lista).Descendants("input")
    End Function

    Private Shared Function f_str_caja(ByVal p_web As Web, ByVal p_str_lista As String, ByVal p_str_etiqueta As String) As String
        ' The box's name is what s_poner and s_quitar post under.
        Return p_web.f_nod_caja(p_str_lista, p_str_etiqueta).GetAttributeValue("name", "")
    End Function

    Private Shared Function f_str_guardado() As String
        ' Rows are ordered by config name, so the expected strings list their keys alphabetically.
        Return f_obj_sql("select string_agg(config || '=' || valor, '|' order by config) from gen_config where modulo='param' and eid=1 and active=1")
    End Function

    <Fact>
    Public Sub GuardarParametros()
        ' Removing every param row gives the "no stored rows" case.
        f_obj_sql("delete from gen_config where modulo='param'")
        f_obj_sql("insert into cat_tipocatalogo (tipocatalogo) values ('Equipo'), ('Repuesto')")
        ' Ids of every catalogue type, including ones from earlier runs, are what CamposEquipos
        ' and CamposOT are expected to hold.
        Dim t_str_tipos As String = f_obj_sql("select string_agg(id::text, ',') from cat_tipocatalogo")
        ' The default OC order is fixed and not ascending. The solicitud default lists positions 0
        ' to 17.
        Dim t_str_oc As String = "1,0,4,8,5,7,3,6,2,9,10", t_str_sol As String = String.Join(",", Enumerable.Range(0, 18))
        Dim t_web As New Web()
        ' No stored rows: every box ticked but the fields to hide; saving inserts six rows, one of them a field to hide.
        t_web.f_str_abrir("forms/gen/maestros.aspx")
        Assert.Equal("Equipo,Repuesto", f_str_marcados(t_web, "chb_camposEquipos"))
        Assert.Equal("", f_str_marcados(t_web, "chb_camposSolFormn"))
        t_web.s_poner(f_str_caja(t_web, "chb_camposSolFormn", "Fecha límite"), "on")
        t_web.f_str_clic("btn_guardarParametros")
        Dim t_str_esperado As String = "CamposALQ=0,1,2,3,4,5,6,7|CamposEquipos=" & t_str_tipos & "|CamposOC=" & t_str_oc & "|CamposOT=" & t_str_tipos & "|CamposSolicitud=" & t_str_sol
        Assert.Equal(t_str_esperado & "|OcultarCamposSolicitud=3", f_str_guardado())
        ' Stored rows: their ticks shown; saving updates each, the fields to hide among them.
        t_web.f_str_abrir("forms/gen/maestros.aspx")
        Assert.Equal("", f_str_marcados(t_web, "chb_camposOC", False))
        Assert.Equal("Fecha límite", f_str_marcados(t_web, "chb_camposSolFormn"))
        t_web.s_quitar(f_str_caja(t_web, "chb_camposOC", "Fecha de pago"))
        t_web.s_poner(f_str_caja(t_web, "chb_camposSolFormn", "Cliente"), "on")
        t_web.f_str_clic("btn_guardarParametros")
        t_web.f_str_abrir("forms/gen/maestros.aspx")
        Assert.Equal("Fecha de pago", f_str_marcados(t_web, "chb_camposOC", False))
        Assert.Equal("Fecha límite,Cliente", f_str_marcados(t_web, "chb_camposSolFormn"))
        ' Unticking Fecha de pago drops position 4 from CamposOC ("4,8" becomes "8"). Ticking
        ' Cliente adds position 5 to the fields to hide.
        Assert.Equal(t_str_esperado.Replace("4,8", "8") & "|OcultarCamposSolicitud=3,5", f_str_guardado())
    End Sub
End Class
