Public Class Equipo

    ''' <summary>The campaign's equipment (id, equipo), only those not yet attended when p_bol_pendientes; p_str_filtro: more conditions on e (equ_equipo) or c (equ_campana_equipo).</summary>
    Public Shared Function f_dtt_equiposCampana(ByVal p_int_idCampana As Integer, ByVal p_bol_pendientes As Boolean, ByVal p_str_empresa As String, ByVal p_str_filtro As String) As DataTable
        Dim t_lst_valores As New List(Of Object) From {p_int_idCampana, If(p_bol_pendientes, 0, 1)}
        Return conexion.f_dtt_consultar("select e.id, e.equipo from equ_campana_equipo c join equ_equipo e on e.id=c.id_equipo where c.active=1 and e.active=1 and c.id_campana=@p0 and c.atendido<=@p1" &
            conexion.f_str_filtroEmpresa("c", p_str_empresa, t_lst_valores) & If(String.IsNullOrEmpty(p_str_filtro), "", " and (" & p_str_filtro & ")") & " order by e.equipo", "", t_lst_valores.ToArray())
    End Function

    ''' <summary>
    ''' The checklist's attributes (cat_pruebaCheckList_atributo, by orden), each section's name row
    ''' (null cat_atributo_id_seccionAtributo) before its first attribute, and for each attribute
    ''' what is stored in equ_equipoAtributo for that equipment, work order and technical report
    ''' (0 = entered on the work order; -1 = none, the blank list): id (null when nothing is
    ''' stored), valor ("" then; for multiple choice the option ids joined by "||", "&amp;&amp;" and the
    ''' detail), id_opcionatributo (0 then), fechaToma; id_reporte is the report asked for.
    ''' </summary>
    Public Shared Function f_dtt_atributosCheckList(ByVal p_int_idCheck As Integer, ByVal p_str_empresa As String, ByVal p_int_idEquipo As Integer, ByVal p_int_idDocumento As Integer, ByVal p_int_idReporte As Integer, ByVal p_tri_opcion As TriState) As DataTable
        Dim t_lst_valores As New List(Of Object) From {p_int_idCheck, p_int_idEquipo, p_int_idDocumento, p_int_idReporte}
        Return conexion.f_dtt_consultar("with a as (select l.orden, t.id as id_atributo, t.atributo, t.id_tipoatributo, t.id_seccionatributo," &
            " min(l.orden) over (partition by coalesce(t.id_seccionatributo,-t.id)) as orden_seccion" &
            " from cat_pruebachecklist_atributo l join cat_atributo t on t.id=l.id_atributo where l.active=1 and t.active=1 and l.id_pruebachecklist=@p0" &
            conexion.f_str_filtroEmpresa("t", p_str_empresa, t_lst_valores) & ")" &
            " select id, id_atributo, atributo, ""cat_atributo_id_seccionAtributo"", ""cat_atributo_id_tipoAtributo"", valor, ""fechaToma"", id_opcionatributo, id_reporte from (" &
            "select min(e.id) as id, a.id_atributo, a.atributo, coalesce(a.id_seccionatributo,0) as ""cat_atributo_id_seccionAtributo"", a.id_tipoatributo as ""cat_atributo_id_tipoAtributo""," &
            " case when count(e.id)=0 then '' when a.id_tipoatributo=5 then string_agg(e.id_opcionatributo::text,'||' order by e.id)||'&&'||coalesce(max(e.equipoatributo),'') else coalesce(max(e.equipoatributo),'') end as valor," &
            " max(e.fecha_ff) as ""fechaToma"", coalesce(max(e.id_opcionatributo),0) as id_opcionatributo, @p3 as id_reporte, a.orden_seccion, 1 as fila, a.orden" &
            " from a left join equ_equipoatributo e on e.id_atributo=a.id_atributo and e.active=1 and e.id_pruebachecklist=@p0 and e.id_equipo=@p1 and e.""id_documento.ot""=@p2 and coalesce(e.id_reportetecnico,0)=@p3" &
            " group by a.id_atributo, a.atributo, a.id_seccionatributo, a.id_tipoatributo, a.orden_seccion, a.orden" &
            " union all select distinct null::integer, null::integer, s.seccionatributo, null::integer, null::integer, '', null::timestamp, 0, @p3, a.orden_seccion, 0, 0" &
            " from a join cat_seccionatributo s on s.id=a.id_seccionatributo) x" &
            " order by orden_seccion, fila, orden", "", t_lst_valores.ToArray())
    End Function

End Class
