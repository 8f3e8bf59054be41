Public Class Reporte

    ''' <summary>
    ''' Makes the report's faults (equ_trazabilidad rows of p_dtt_trazabilidad, each through its
    ''' dis_evento's id_falla) equal the chosen ones: a chosen fault without a row gets a new event
    ''' and row for the programming's report, work order and equipment, stored with its acting user;
    ''' a row of a fault not chosen is deactivated; the rest are kept (reactivated if needed). "" or
    ''' the errors.
    ''' </summary>
    Public Shared Function f_str_guardarFallas(ByVal p_intV_fallas() As Integer, ByVal p_obj_programacion As capadatos.samm_datos.ort_programacion, ByVal p_dtt_trazabilidad As DataTable) As String
        Dim t_str_mensaje As String = ""
        Dim t_lst_pendientes As New List(Of Integer)(p_intV_fallas)
        Dim t_intV_ids() As Integer = p_dtt_trazabilidad.Rows.Cast(Of DataRow).Select(Function(r) CInt(r("id"))).ToArray()
        Dim t_dtt_actuales As DataTable = conexion.f_dtt_consultar("select t.id, t.active, e.id_falla from equ_trazabilidad t join dis_evento e on e.id=t.id_evento where t.id=any(@p0) order by t.active desc, t.id", "", t_intV_ids)
        For Each t_dtr As DataRow In t_dtt_actuales.Rows
            Dim t_int_activo As Integer = If(t_lst_pendientes.Remove(CInt(t_dtr("id_falla"))), 1, 0)
            If t_int_activo <> CInt(t_dtr("active")) Then t_str_mensaje &= f_str_ejecutar("update equ_trazabilidad set active=@p1 where id=@p0", t_dtr("id"), t_int_activo)
        Next
        For Each t_int_falla As Integer In t_lst_pendientes.Distinct()
            t_str_mensaje &= f_str_ejecutar("with ev as (insert into dis_evento (id_falla, eid, licencia, id_usuario) select @p0, eid, licencia, @p2 from ort_programacion where id=@p1 returning id)" &
                " insert into equ_trazabilidad (id_evento, id_reportetecnico, id_documento, id_equipo, eid, licencia, id_usuario)" &
                " select ev.id, p.id_reportetecnico, p.""id_documento.ot"", o.id_equipo, p.eid, p.licencia, @p2 from ev, ort_programacion p left join ""doc_documento.ot"" o on o.id=p.""id_documento.ot"" where p.id=@p1",
                t_int_falla, p_obj_programacion.a_int_id, p_obj_programacion.a_int_usuario)
        Next
        Return t_str_mensaje
    End Function

    Private Shared Function f_str_ejecutar(ByVal p_str_sql As String, ByVal ParamArray p_objV_valores() As Object) As String
        Try
            conexion.f_obj_ejecutar(p_str_sql, Nothing, p_objV_valores)
            Return ""
        Catch ex As Exception
            Return ex.Message
        End Try
    End Function

End Class
