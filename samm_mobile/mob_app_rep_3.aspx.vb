Imports System.Data
Imports samm_web
Imports capadatos.samm_datos
Imports System.Web.HttpContext
Partial Public Class mob_app_rep_3
    Inherits FormularioMobile
    
    ''' <summary>
    ''' Only the first GET loads anything, and only when the "r" query value is numeric. On
    ''' postbacks the labels and the fault list are restored by the page's own state rather than
    ''' rebuilt here.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If Not IsPostBack Then
            s_inicializarControles()
            If Request.QueryString("r") <> "" AndAlso IsNumeric(Request.QueryString("r")) Then
                s_cargarcontroles()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Each label text comes from the "res_etiquetas_mobile" resource file. The OT and client
    ''' captions get a trailing colon.
    ''' </summary>
    Private Sub s_inicializarControles()
        HyperLink2.Text = web.f_str_textoDesdeArchivoRecurso("res_etiquetas_mobile", "lnk_menu")
        HyperLink1.Text = web.f_str_textoDesdeArchivoRecurso("res_etiquetas_mobile", "lnk_volver")
        lbl_paso3.Text = web.f_str_textoDesdeArchivoRecurso("res_etiquetas_mobile", "txt_paso3")
        lbl_otT.Text = web.f_str_textoDesdeArchivoRecurso("res_etiquetas_mobile", "ot_Abreviado") & ":"
        lbl_clienteT.Text = web.f_str_textoDesdeArchivoRecurso("res_etiquetas_mobile", "ter_tercero_tercero_cliente") & ":"
    End Sub

    ''' <summary>
    ''' Integer.TryParse leaves 0 when "r" is missing or not numeric, so the filters built from this
    ''' value become "id_reporteTecnico=0" instead of failing.
    ''' </summary>
    Private Function f_int_reporteActual() As Integer
        Dim int_reporte As Integer = 0
        Integer.TryParse(Request.QueryString("r"), int_reporte)
        Return int_reporte
    End Function

    ''' <summary>
    ''' Only the first scheduling row for the report is used. If the report has none, the method
    ''' exits early, so the OT label, client label, back link and fault list all stay unset.
    ''' </summary>
    Public Sub s_cargarcontroles()
        Dim r As New ort_reporteTecnico(CInt(Request.QueryString("r")), -1)
        Dim dtt_programacion As DataTable = ort_programacion.f_dttort_programaciones("id_reporteTecnico=" & r.a_int_id, "", "", web.f_str_empresaActual())
        If dtt_programacion.Rows.Count = 0 Then Exit Sub
        Dim doc_ot As New doc_documento_ot(dtt_programacion.Rows(0)("id_documento.ot"), -1)
        lblOT.Text = doc_ot.a_str_prefijo & " - " & doc_ot.a_int_documento_numero
        lblCliente.Text = New ter_tercero(doc_ot.a_int_id_tercero_cliente, -1).a_str_tercero
        ' The back link carries the same report id to the previous step.
        HyperLink1.NavigateUrl = "rep_2.aspx?r=" & Request.QueryString("r")
        s_enlazarFallas()
    End Sub
    ''' <summary>
    ''' Resolves the report's OT, then its equipment, then the catalog family, and loads the fault
    ''' list for that family. It then ticks the faults already stored for the report.
    ''' </summary>
    Public Sub s_enlazarFallas()
        Dim r As New ort_reporteTecnico(CInt(Request.QueryString("r")), -1)
        Dim dtt_programacion As DataTable = ort_programacion.f_dttort_programaciones("id_reporteTecnico=" & r.a_int_id, "", "", web.f_str_empresaActual())
        Dim doc_ot As New doc_documento_ot(dtt_programacion.Rows(0)("id_documento.ot"), -1)
        Dim equipo As New equ_equipo(doc_ot.a_int_id_equipo, -1)
        ' The value 1 selects the initial loading path in s_cargarfallas, which may fall back to
        ' all faults and sets chb_fallas to match.
        s_cargarfallas(1, (New cat_catalogo_equipo(equipo.a_int_id_catalogo_equipo, -1)).a_int_id_familia, False)
        s_marcarFallasReporte()
    End Sub
    Public Sub s_marcarFallasReporte()
        ' Only active trace rows with a positive fault id count as stored faults. A stored fault
        ' that is not in the current list is skipped by the FindByValue check, for example when
        ' the list is filtered to the family.
        Dim dtt_Fallas As DataTable = equ_trazabilidad.f_dttequ_trazabilidades("id_reporteTecnico=" & f_int_reporteActual() & " and active=1 and dis_evento_id_falla>0", "", "dis_evento_id_falla as id_falla", web.f_str_empresaActual("ort_reporteTecnico_falla"))
        For Each fila As DataRow In dtt_Fallas.Rows
            If cblFallas.Items.FindByValue(fila("id_falla")) IsNot Nothing Then
                cblFallas.Items.FindByValue(fila("id_falla")).Selected = True
            End If
        Next
    End Sub
    Public Sub s_guardarFallas(ByVal p_bol_redireccionar As Boolean)

        Dim dtt_programacion As DataTable = ort_programacion.f_dttort_programaciones("id_reportetecnico=" & f_int_reporteActual(), "", "id", web.f_str_empresaActual)
        Dim prog As ort_programacion = Nothing
        Dim dtt_trazabilidad As DataTable = Nothing
        Dim doc_ot As doc_documento_ot = Nothing
        Dim str_mensaje As String = ""
        If dtt_programacion.Rows.Count > 0 Then
            prog = New ort_programacion(CInt(dtt_programacion.Rows(0)("id")), web.f_int_usuarioActual)
        End If
        ' Without a scheduling row, nothing is saved and lbl_mensaje is left unchanged.
        If prog Is Nothing Then Exit Sub
        doc_ot = New doc_documento_ot(prog.a_int_id_documento_ot, web.f_int_usuarioActual)
        ' The trace rows are narrowed to this report, the OT document and the OT's equipment. They
        ' are passed with the ticked fault ids to samm_logica.Reporte.f_str_guardarFallas, whose
        ' returned text is shown; an empty text is treated as success.
        dtt_trazabilidad = equ_trazabilidad.f_dttequ_trazabilidades(" id_reporteTecnico=" & f_int_reporteActual() & " and id_documento= " & prog.a_int_id_documento_ot & " and id_equipo=" & doc_ot.a_int_id_equipo, "", "id,id_evento ", web.f_str_empresaActual)
        str_mensaje = samm_logica.Reporte.f_str_guardarFallas(f_intV_listaFallas(), prog, dtt_trazabilidad)
        lbl_mensaje.Text = str_mensaje
        ' Redirection happens only when the caller asks for it and the save returned no message.
        ' The checkbox handler passes False so the user stays on the page.
        If p_bol_redireccionar AndAlso str_mensaje = "" Then
            Dim r As New ort_reporteTecnico(CInt(Request.QueryString("r")), -1)
            Dim dtt_programacionReporte As DataTable = ort_programacion.f_dttort_programaciones("id_reporteTecnico=" & r.a_int_id, "", "", web.f_str_empresaActual())
            Dim equipo As New equ_equipo(doc_ot.a_int_id_equipo, -1)
            ' An equipment id above 0 sends the user to rep_5; otherwise they go to rep_4.
            If equipo.a_int_id > 0 Then
                Response.Redirect("rep_5.aspx?r=" & Request.QueryString("r"))
            Else
                Response.Redirect("rep_4.aspx?r=" & Request.QueryString("r"))
            End If
        End If

    End Sub
    ''' <summary>
    ''' ArrayList.ToArray(GetType(Integer)) produces a typed array. For example, ticked items with
    ''' values 3 and 7 give {3, 7}, and no ticked items give an empty array.
    ''' </summary>
    Public Function f_intV_listaFallas() As Integer()
        Dim lista As New ArrayList
        For Each liste As ListItem In cblFallas.Items
            If liste.Selected Then
                lista.Add(CInt(liste.Value))
            End If
        Next
        Return CType(lista.ToArray(GetType(Integer)), Integer())
    End Function

    Protected Sub btnAceptar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAceptar.Click
        s_guardarFallas(True)
    End Sub

    ''' <summary>
    ''' The current ticks are saved first, because rebinding the list replaces its items and drops
    ''' their selection. The ticks are then restored from the stored trace rows.
    ''' </summary>
    Protected Sub chb_fallas_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chb_fallas.CheckedChanged
        s_guardarFallas(False)
        Dim r As New ort_reporteTecnico(CInt(Request.QueryString("r")), -1)
        Dim dtt_programacion As DataTable = ort_programacion.f_dttort_programaciones("id_reporteTecnico=" & r.a_int_id, "", "", web.f_str_empresaActual())
        If dtt_programacion.Rows.Count = 0 Then Exit Sub
        Dim doc_ot As New doc_documento_ot(dtt_programacion.Rows(0)("id_documento.ot"), -1)
        Dim equipo As New equ_equipo(doc_ot.a_int_id_equipo, -1)
        ' The value 0 skips the initial path, so the checkbox alone chooses between all faults and
        ' the family's faults.
        s_cargarfallas(0, (New cat_catalogo_equipo(equipo.a_int_id_catalogo_equipo, -1)).a_int_id_familia, chb_fallas.Checked)
        s_marcarFallasReporte()
    End Sub

    ''' <summary>
    ''' With p_int_inicial = 1, the family's active faults are loaded. If the family has none, all
    ''' faults are loaded and chb_fallas is checked. Any other value uses p_bol_total to choose
    ''' between the two lists. Each option's text is the fault name joined to its fault type with "
    ''' - ".
    ''' </summary>
    Private Sub s_cargarfallas(ByVal p_int_inicial As Integer, ByVal p_int_familia As Integer, Optional ByVal p_bol_total As Boolean = False)
        If (p_int_inicial = 1) Then
            With cblFallas
                Dim dtt_fallas As DataTable = equ_falla.f_dttequ_fallas("id in (select id_falla from equ_familia_falla where active = 1 and  id_familia=" & p_int_familia & ")", "", "id,falla + ' - ' +equ_tipofalla_tipofalla as Falla", web.f_str_empresaActual("equ_falla"))
                If (dtt_fallas.Rows.Count > 0) Then
                    .DataSource = dtt_fallas
                    chb_fallas.Checked = False
                Else
                    dtt_fallas = equ_falla.f_dttequ_fallas("", "", "id,falla + ' - ' +equ_tipofalla_tipofalla as Falla", web.f_str_empresaActual("equ_falla"))
                    .DataSource = dtt_fallas
                    chb_fallas.Checked = True
                End If

                ' The text and value field names are set only on the initial path, and the later
                ' rebinds reuse them.
                .DataTextField = "falla"
                .DataValueField = "id"
                .DataBind()
            End With

        Else
            If (p_bol_total) Then
                cblFallas.DataSource = equ_falla.f_dttequ_fallas("", "", "id,falla + ' - ' +equ_tipofalla_tipofalla as Falla", web.f_str_empresaActual("equ_falla"))
            Else
                cblFallas.DataSource = equ_falla.f_dttequ_fallas("id in (select id_falla from equ_familia_falla where active = 1 and  id_familia=" & p_int_familia.ToString() & ")", "", "id,falla + ' - ' +equ_tipofalla_tipofalla as Falla", web.f_str_empresaActual("equ_falla"))
            End If
        End If
        cblFallas.DataBind()
    End Sub
End Class
