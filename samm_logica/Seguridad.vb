''' <summary>
''' The functionalities (gui_funcionalidad: nombreControl, accion, id_tipoDocumento) granted to a
''' role through seg_perfil_funcionalidad.
''' </summary>
Public Class Seguridad

    ''' <summary>
    ''' Control name under which item-document column permissions are kept; the lookup pairs it with
    ''' a document type id.
    ''' </summary>
    Private Const STR_CONTROL_ITEMDOCUMENTO As String = "doc_itemDocumento"
    ''' <summary>
    ''' Starts as an empty table, so every check made before s_setPermisos finds no rows and returns
    ''' False.
    ''' </summary>
    Private m_dtt_permisos As New DataTable

    Public Sub s_setPermisos(ByVal p_str_rol As String)
        ' Replaces the whole cache. The role is compared as text with id_perfil. A null type
        ' becomes 0, so the CInt in the lookup never meets a null.
        m_dtt_permisos = conexion.f_dtt_consultar("select f.nombrecontrol, f.accion, coalesce(f.id_tipodocumento,0) as id_tipodocumento from seg_perfil_funcionalidad p join gui_funcionalidad f on f.id=p.id_funcionalidad" &
            " where p.active=1 and f.active=1 and p.id_perfil::text=@p0", "", p_str_rol)
    End Sub

    Public Function f_bln_tienePermiso(ByVal p_str_control As String, ByVal p_str_accion As String) As Boolean
        ' Type 0 means the document type is ignored, so any granted row with this control and
        ' action is enough.
        Return f_bol_buscar(p_str_control, p_str_accion, 0)
    End Function

    ''' <summary>Whether the role may see a column group ("verValores", "verCosto") of the items of that document type.</summary>
    Public Function f_bol_tienePermisoItemDocumento(ByVal p_enu_tipo As enu_tipoDocumento, ByVal p_str_permiso As String) As Boolean
        ' The enum value is the doc_tipoDocumento id, so only rows granted for that exact type
        ' count.
        Return f_bol_buscar(STR_CONTROL_ITEMDOCUMENTO, p_str_permiso, CInt(p_enu_tipo))
    End Function

    Private Function f_bol_buscar(ByVal p_str_control As String, ByVal p_str_accion As String, ByVal p_int_tipo As Integer) As Boolean
        For Each t_dtr As DataRow In m_dtt_permisos.Rows
            ' Control and action match without regard to case. With a type asked, e.g.
            ' (doc_itemDocumento, verCosto, 2), a row of type 2 grants and a row of type 0 does
            ' not.
            If String.Equals(t_dtr("nombrecontrol").ToString(), p_str_control, StringComparison.OrdinalIgnoreCase) AndAlso
                String.Equals(t_dtr("accion").ToString(), p_str_accion, StringComparison.OrdinalIgnoreCase) AndAlso
                (p_int_tipo = 0 OrElse CInt(t_dtr("id_tipodocumento")) = p_int_tipo) Then Return True
        Next
        Return False
    End Function

End Class
