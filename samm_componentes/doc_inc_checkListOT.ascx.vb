Imports System.Data
Imports Microsoft.VisualBasic
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports samm_web

Partial Class controles_doc_inc_checkListOT
    Inherits Componente

    ''' <summary>
    ''' Cache of the attribute records (columns id and id_opcionatributo) for the work order, its
    ''' equipment and the check list being saved. It is a plain field, so it is empty at the start
    ''' of every request. f_str_guardarDato fills it at the first visible check-box list, and
    ''' s_guardarMultipleSeleccion reads it for that row and for every later multi-select row of the
    ''' same save.
    ''' </summary>
    Dim m_dtt_atributosEquipo As DataTable
    ''' <summary>
    ''' Equipment id of the work order being shown. It is kept in ViewState so it survives
    ''' postbacks. s_enlazar sets it, and it is then used as the equipment key when attributes are
    ''' loaded and saved and when suggested check lists are looked up.
    ''' </summary>
    Private Property m_int_idEquipo As Integer
        Get
            Return ViewState("m_int_idEquipo")
        End Get
        Set(value As Integer)
            ViewState("m_int_idEquipo") = value
        End Set
    End Property
    ''' <summary>
    ''' Option rows (id, opcionAtributo, id_atributo, orden) for the attributes shown in the grid.
    ''' They are kept in ViewState so row binding and later postbacks can fill drop-downs and
    ''' check-box lists without another query. The value stays Nothing until a selection has at
    ''' least one row with an attribute id above zero.
    ''' </summary>
    Private Property m_datt_Opciones As DataTable
        Get
            Return ViewState("m_datt_Opciones")
        End Get
        Set(value As DataTable)
            ViewState("m_datt_Opciones") = value
        End Set
    End Property
    ''' <summary>
    ''' Saves every row of the attribute grid for the check list selected in gri_check, then
    ''' rebuilds the grid so the stored values are shown again.
    ''' </summary>
    Protected Sub btiAceptar_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btiAceptar.Click
        Dim idcheck As Integer
        Dim msg As String = ""
        Dim dat_row As GridViewRow

        'Obtener los ids checks
        idcheck = Me.gri_check.a_int_valorSeleccionado
        ' The selected grid value is the id of the link between work order and check list. Loading
        ' it gives a_int_id_pruebaCheckList, the catalogue check-list id that every attribute
        ' record is keyed on.
        Dim oCheck As New capadatos.samm_datos.doc_documento_ot_pruebaCheckList(idcheck, 0)


        ' Each row returns its own insert or update message. The messages are joined in row order
        ' and appended after any text already in the label.
        For Each dat_row In dtlDatos.Rows
            msg += f_str_guardarDato(dat_row, oCheck.a_int_id_pruebaCheckList)
        Next
        lbl_mensaje.Text &= msg
        ' Rebinding after the save reloads the record ids into lblID. Without it, saving again
        ' would insert the new rows a second time instead of updating them.
        s_seleccionarListdeGrilla()

    End Sub

    ''' <summary>
    ''' Choosing a linked check list in the grid opens its attributes for editing.
    ''' </summary>
    Protected Sub gri_check_Seleccionar(ByVal sender As Object, ByVal e As System.EventArgs) Handles gri_check.Seleccionar
        s_seleccionarListdeGrilla()
    End Sub
    ''' <summary>
    ''' Builds the attribute editor for the check list selected in gri_check. It loads saved values
    ''' or the empty template, then the option lists, binds the grid, attaches the copy-date script,
    ''' sets the button permissions and print action, and lists linked technical reports. When
    ''' nothing is selected it hides the grid and its buttons instead.
    ''' </summary>
    Private Sub s_seleccionarListdeGrilla()
        Dim cntControl As samm_controles.controles_general_fechaAvanzada
        Dim idcheck As Integer
        Dim strGuiones As String = ""
        Dim ofs As New samm_logica.Seguridad

        ' Permissions for the current role are loaded first, because the enabling of the print and
        ' delete buttons below depends on them.
        ofs.s_setPermisos(CInt(web.f_str_rolActual))

        'Obtener los ids checks
        idcheck = Me.gri_check.a_int_valorSeleccionado

        If idcheck > 0 Then

            ' The copy-date picker and its checkbox are cleared on each selection, so a date
            ' chosen for another list is not offered again.
            FechaCopia.FechaSeleccionada = Nothing
            Me.chb_fechas.Checked = False

            Dim oCheck As New capadatos.samm_datos.doc_documento_ot_pruebaCheckList(idcheck, web.f_int_usuarioActual())


            ' Looks up the report definition with code formatos/pri_OT. Only when it exists does
            ' the print button get a popup action and a check-list report option stored in
            ' Session.
            Dim dtt_doc_reporte_tecnico As DataTable = capadatos.samm_datos.rep_reporte.f_dttrep_reportes("reporte_codigo='formatos/pri_OT'", "", "id", web.f_str_empresaActual("rep_reporte"))
            Dim dtt_opcionReportes As DataTable

            Dim dtt_doc_reporte_tecniatributos As DataTable

            Dim dat_row As GridViewRow
            Dim txt_fecha As TextBox

            dtlDatos.Visible = True

            ' Attribute rows already recorded for this check list, this equipment and this work
            ' order.
            dtt_doc_reporte_tecniatributos = samm_logica.Equipo.f_dtt_atributosCheckList(oCheck.a_int_id_pruebaCheckList, web.f_str_empresaActual("equ_equipoAtributo"), m_int_idEquipo, Me.a_int_idRegistro, 0, TriState.UseDefault)

            ' Only rows with id_reporte=0 are kept. If none remain, the check list is loaded again
            ' with equipment 0 and -1 arguments. This gives its attribute rows without the values
            ' of this work order, so every row binds with an empty lblID and saves as a new
            ' record.
            If (New DataView(dtt_doc_reporte_tecniatributos, "id_reporte=0", String.Empty, DataViewRowState.CurrentRows)).Count > 0 Then
                dtlDatos.DataSource = (New DataView(dtt_doc_reporte_tecniatributos, "id_reporte=0", String.Empty, DataViewRowState.CurrentRows)).ToTable
            Else
                dtlDatos.DataSource = samm_logica.Equipo.f_dtt_atributosCheckList(oCheck.a_int_id_pruebaCheckList, web.f_str_empresaActual("equ_equipoAtributo"), 0, -1, -1, TriState.UseDefault)
            End If

            ' Options are queried only when some row has id_atributo>0. Those ids are joined with
            ' commas into an IN filter, ordered by orden. If no row qualifies, m_datt_Opciones
            ' keeps whatever it held before.
            If (New DataView(dtlDatos.DataSource, "id_atributo>0", String.Empty, DataViewRowState.CurrentRows)).Count > 0 Then
                m_datt_Opciones = capadatos.samm_datos.equ_opcionAtributo.f_dttequ_opcionAtributos("id_atributo in (" & samcore.Miscelanea.f_str_campoToComas((New DataView(dtlDatos.DataSource, "id_atributo>0", String.Empty, DataViewRowState.CurrentRows)).ToTable, "id_atributo") & ")", "orden", "id,opcionAtributo,id_atributo,orden", web.f_str_empresaActual("opcionAtributo"))
            End If

            ' DataBind raises dtlDatos_ItemDataBound for each row, and that handler reads
            ' m_datt_Opciones, so the options must be loaded before this line.
            dtlDatos.DataBind()

            ' Collects each row's toma-dato text box id as a quoted JavaScript string with a
            ' leading comma, for example ",'a','b'". Title rows have no such control and are
            ' skipped.
            For Each dat_row In dtlDatos.Rows
                cntControl = CType(dat_row.FindControl("fecTomaDato"), samm_controles.controles_general_fechaAvanzada)
                If cntControl IsNot Nothing Then
                    txt_fecha = CType(cntControl.FindControl("txt_fecha"), TextBox)
                    txt_fecha.Attributes.Add("placeholder", web.f_str_textoDesdeArchivoRecurso("res_etiquetas_doc", "ph_fecha"))
                    strGuiones = strGuiones & "," & "'" & txt_fecha.ClientID & "'"
                End If
            Next

            'Funcionalidades
            bti_eliminar.Enabled = ofs.f_bln_tienePermiso("inc_checkListOT", "eliminar")
            ' Printing depends on the imprimir permission for work-order documents under the
            ' current role.
            btiImprimir.Enabled = ofs.f_bln_tienePermiso("doc_documento_ot", "imprimir")

            ' Visibility is set here, while the Enabled state comes from the permission checks
            ' above and from s_permiteEditar.
            btiImprimir.Visible = True
            btiAceptar.Visible = True
            bti_eliminar.Visible = True

            If dtt_doc_reporte_tecnico.Rows.Count > 0 Then
                ' The print button opens a popup for this work order and returns false, so the
                ' click causes no postback.
                btiImprimir.OnClientClick = "javascript: popup_ventanaNuevo('doc_documento_ot','imp',null,null,'&id=" & Me.a_int_idRegistro & "');return false;"

                ' The key is a fixed prefix plus the report id. The value is "|" followed by the
                ' option code, a dot and the option name. For example, report 12 with option code
                ' CL named Lista is stored under the key ending in _12 as "|CL.Lista".
                dtt_opcionReportes = capadatos.samm_datos.rep_opcionReporte.f_dttrep_opcionReportes("opcionReporte_codigo='CL' and id_reporte=" & dtt_doc_reporte_tecnico.Rows(0)("id"), "", "id, opcionReporte, opcionReporte_codigo,defecto", web.f_str_empresaActual("rep_opcionReporte"))
                If dtt_opcionReportes.Rows.Count > 0 Then
                    Session("samm_opcionReporte_" & dtt_doc_reporte_tecnico.Rows(0)("id")) = "|" & dtt_opcionReportes.Rows(0)("opcionReporte_codigo") & "." & dtt_opcionReportes.Rows(0)("opcionReporte")
                End If
            End If
            ' Refreshes the links to technical reports that also hold values for this work order.
            s_labelReportes()
        Else
            btiImprimir.Visible = False
            bti_eliminar.Visible = False
            dtlDatos.Visible = False
            btiAceptar.Visible = False
        End If
        ' Remove(0,1) drops the leading comma, so ",'a','b'" becomes "'a','b'" and is wrapped in
        ' brackets as a JavaScript array.
        If strGuiones <> "" Then
            strGuiones = strGuiones.Remove(0, 1)
            ' A click on the checkbox calls CopiarFechas with the checkbox id, the source date box
            ' and the array of row date boxes, so one date can be copied to every row on the
            ' client.
            Me.chb_fechas.Attributes("onclick") = "javascript:CopiarFechas('" & Me.chb_fechas.ClientID & "','" & Me.FechaCopia.FindControl("txt_fecha").ClientID & "',[" & strGuiones & "])"
        End If
        ' These become visible even when no list is selected and no script was attached.
        Me.chb_fechas.Visible = True
        Me.FechaCopia.Visible = True



    End Sub

    ''' <summary>
    ''' Links the check list chosen in drp_check to the current work order. An existing link is
    ''' reactivated instead of inserting a second one, and the whole control is then rebound.
    ''' </summary>
    Protected Sub drp_check_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles drp_check.SelectedIndexChanged
        Dim dtt_check As DataTable
        Dim oCheck As capadatos.samm_datos.doc_documento_ot_pruebaCheckList

        ' Value 0 is the prompt item inserted at the top of the list, so nothing is stored for it.
        If drp_check.SelectedValue > 0 Then
            'Buscar si ya existe la relacion entre orden de trabajo y preguntas
            dtt_check = capadatos.samm_datos.doc_documento_ot_pruebaCheckList.f_dttdoc_documento_ot_pruebaCheckListes("[id_documento.ot]=" & Me.a_int_idRegistro & " and id_pruebaCheckList=" & drp_check.SelectedValue, "", "id", web.f_str_empresaActual("doc_documento.ot"))
            If dtt_check.Rows.Count > 0 Then
                ' A link found here may have been deactivated by bti_eliminar. Reactivating it
                ' keeps the same link id that its earlier attribute records refer to.
                capadatos.samm_datos.doc_documento_ot_pruebaCheckList.f_strActivarXID(dtt_check.Rows(0)("id"), True, web.f_int_usuarioActual, Nothing)
            Else
                ' New link record for the current user, this work order and the chosen catalogue
                ' check list.
                oCheck = New capadatos.samm_datos.doc_documento_ot_pruebaCheckList(web.f_int_usuarioActual)
                oCheck.a_int_id_documento_ot = Me.a_int_idRegistro
                oCheck.a_int_id_pruebaCheckList = CInt(drp_check.SelectedValue)
                oCheck.f_strInsertar(web.f_str_licencia(True), web.f_str_empresaActual("doc_documento.ot"), Nothing)
            End If
        End If

        ' Permissions are re-evaluated, then s_enlazar reloads both lists. The chosen check list
        ' leaves drp_check, which excludes actively linked lists, and appears in gri_check.
        s_permiteEditar()
        s_enlazar(Me.a_int_idRegistro)

    End Sub

    ''' <summary>
    ''' Deactivates the selected link and the work-order attribute values recorded for it. The rows
    ''' are flagged inactive rather than removed, so choosing the same list again in drp_check
    ''' reactivates the link.
    ''' </summary>
    Protected Sub bti_eliminar_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles bti_eliminar.Click
        Dim usuario As Integer
        Dim oCheck As capadatos.samm_datos.doc_documento_ot_pruebaCheckList
        Dim dtt_atributoEquipo As DataTable
        Dim drw_atributoEquipo As DataRow

        ' Nothing happens unless a row is selected in the grid.
        If Me.gri_check.a_int_valorSeleccionado > 0 Then

            usuario = web.f_int_usuarioActual

            'Desactivar registros 
            oCheck = New capadatos.samm_datos.doc_documento_ot_pruebaCheckList(gri_check.a_int_valorSeleccionado, usuario)
            ' The string "0" is passed as the active flag to switch the link off.
            capadatos.samm_datos.doc_documento_ot_pruebaCheckList.f_strActivarXID(gri_check.a_int_valorSeleccionado, "0", usuario, Nothing)

            ' Only values with id_reporteTecnico=0 are switched off. Values that came from a
            ' technical report stay active.
            dtt_atributoEquipo = capadatos.samm_datos.equ_equipoAtributo.f_dttequ_equipoAtributos("id_pruebaCheckList=" & oCheck.a_int_id_pruebaCheckList & " and [id_documento.ot]=" & oCheck.a_int_id_documento_ot & " and id_reporteTecnico=0", "", "id", web.f_str_empresaActual("equ_equipoAtributo"))

            For Each drw_atributoEquipo In dtt_atributoEquipo.Rows
                capadatos.samm_datos.equ_equipoAtributo.f_strActivarXID(drw_atributoEquipo("id"), "0", usuario, Nothing)
            Next

            ' Rebinding clears the grid selection and hides the attribute editor.
            s_enlazar(Me.a_int_idRegistro)

        End If
    End Sub

    ''' <summary>
    ''' Loads the control for a work-order id. The base class stores the record id first. Then the
    ''' controls are reset, the equipment id is taken from the document, drp_check is filled, and
    ''' gri_check is bound to the active linked check lists. The attribute editor stays hidden until
    ''' a list is picked.
    ''' </summary>
    Public Overrides Sub s_enlazar(ByVal p_id As Integer)
        Dim dtt_doc_documento_ot_checks As DataTable
        Dim oDoc As capadatos.samm_datos.doc_documento_ot
        Dim oEquipo As capadatos.samm_datos.equ_equipo

        MyBase.s_enlazar(p_id)

        If Me.a_int_idRegistro > 0 Then
            ' The reset runs first so labels, selections and visibility left from a previous
            ' record are cleared.
            Call s_inicializarControles()

            oDoc = New capadatos.samm_datos.doc_documento_ot(Me.a_int_idRegistro, web.f_int_usuarioActual)
            ' Must be set before s_validarCheck, because the suggested lists are found through
            ' this equipment's catalogue entry.
            m_int_idEquipo = oDoc.a_int_id_equipo

            oEquipo = New capadatos.samm_datos.equ_equipo(oDoc.a_int_id_equipo, web.f_int_usuarioActual)

            'Saber si existen sugeridos
            s_validarCheck()
            ' -1 clears the grid selection, so no check list is open after rebinding.
            gri_check.a_int_indiceSeleccionado = -1


            ' Only active links are listed. Deactivated links are hidden here but are found again
            ' by drp_check_SelectedIndexChanged.
            dtt_doc_documento_ot_checks = capadatos.samm_datos.doc_documento_ot_pruebaCheckList.f_dttdoc_documento_ot_pruebaCheckListes("active=1 and [id_documento.ot]=" & Me.a_int_idRegistro, "", "id, id_pruebaCheckList,cat_pruebaCheckList_pruebaCheckList", web.f_str_empresaActual("doc_documento.ot"))
            gri_check.s_enlazar(dtt_doc_documento_ot_checks, False)

            btiAceptar.Visible = False
            btiImprimir.Visible = False
            bti_eliminar.Visible = False
            dtlDatos.Visible = False

        End If
    End Sub
    ''' <summary>
    ''' Returns the editor area to its empty state: it sets the copy-date label, clears the report
    ''' links, hides the date-copy controls and the grid, clears drp_check and applies the edit
    ''' permissions.
    ''' </summary>
    Public Sub s_inicializarControles()
        chb_fechas.Text = web.f_str_textoDesdeArchivoRecurso("res_etiquetas_doc", "fechaCopia")
        chb_fechas.CssClass = "lbl"

        Me.lbl_mensaje_id_reporte.Text = ""
        Me.chb_fechas.Visible = False
        Me.FechaCopia.Visible = False

        Me.drp_check.ClearSelection()

        dtlDatos.Visible = False
        s_permiteEditar()
    End Sub

    ''' <summary>
    ''' Synchronises one multi-select attribute with the stored records, one record per ticked
    ''' option. m_dtt_atributosEquipo must already be loaded by the caller, because existing records
    ''' are found in it by option id. Every record gets the same take date and description text.
    ''' </summary>
    Private Sub s_guardarMultipleSeleccion(ByVal p_chb As CheckBoxList, ByVal p_int_idAtributo As Integer, ByVal p_dat_fechaTomaDato As DateTime, ByVal p_int_check As Integer, ByVal p_str_text As String)

        Dim arrSIN As New ArrayList
        Dim dtv_conEliminados As New DataView(m_dtt_atributosEquipo)
        Dim idEquipoAtributo As Integer

        For Each dtlOpcion As ListItem In p_chb.Items

            ' The filter uses the option id alone. The cached rows are already limited to this
            ' work order, equipment and check list.
            dtv_conEliminados.RowFilter = "id_opcionatributo=" & dtlOpcion.Value

            If dtlOpcion.Selected Then
                ' A ticked option with no existing record becomes a new record holding the
                ' attribute, equipment, option, date, work order, check list and description.
                If dtv_conEliminados.Count = 0 Then
                    Dim oEquipoAtributo As New capadatos.samm_datos.equ_equipoAtributo(0, web.f_int_usuarioActual)
                    oEquipoAtributo.a_int_id_atributo = p_int_idAtributo
                    oEquipoAtributo.a_int_id_equipo = m_int_idEquipo
                    oEquipoAtributo.a_int_id_opcionAtributo = CInt(dtlOpcion.Value)
                    oEquipoAtributo.a_dat_fecha_ff = p_dat_fechaTomaDato
                    oEquipoAtributo.a_int_id_documento_ot = a_int_idRegistro
                    oEquipoAtributo.a_int_id_pruebaCheckList = p_int_check
                    oEquipoAtributo.a_str_equipoAtributo = p_str_text
                    lbl_mensaje.Text &= oEquipoAtributo.f_strInsertar(web.f_str_licencia(True), web.f_str_empresaActual("equ_equipo"), Nothing)
                Else
                    ' A ticked option that already has a record is updated with the new date and
                    ' text and set active again.
                    Dim oEquipoAtributo As New capadatos.samm_datos.equ_equipoAtributo(CInt(dtv_conEliminados(0)("id")), web.f_int_usuarioActual)
                    oEquipoAtributo.a_dat_fecha_ff = p_dat_fechaTomaDato
                    oEquipoAtributo.a_str_equipoAtributo = p_str_text
                    oEquipoAtributo.a_bol_active = True
                    lbl_mensaje.Text &= oEquipoAtributo.f_strActualizar(Nothing)
                End If
            Else
                ' Unticked options that have a record are collected here and switched off after
                ' the loop. Unticked options without a record need no action.
                If dtv_conEliminados.Count > 0 Then
                    arrSIN.Add(dtv_conEliminados(0)("id"))
                End If
            End If
        Next

        ' The messages from these deactivations, like those from inserts and updates above, go
        ' straight to lbl_mensaje and are not returned to f_str_guardarDato.
        For Each idEquipoAtributo In arrSIN
            Dim oEquipoAtributo As New capadatos.samm_datos.equ_equipoAtributo(idEquipoAtributo, web.f_int_usuarioActual)
            oEquipoAtributo.a_bol_active = False
            lbl_mensaje.Text &= oEquipoAtributo.f_strActivar(Nothing)
        Next

    End Sub
    ''' <summary>
    ''' Runs for each row during DataBind. A row with no section becomes a full-width title with
    ''' every input hidden. Any other row shows only the input that matches its attribute type and
    ''' fills it from the stored value.
    ''' </summary>
    Protected Sub dtlDatos_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewRowEventArgs) Handles dtlDatos.RowDataBound
        Dim dtlValorTexto As TextBox
        Dim dtlOpcion As DropDownList
        Dim dtlMultipleValores As CheckBoxList
        Dim valorMultiple As String()
        Dim hipArchivo As HyperLink
        Dim lblIdAtributo As Label
        Dim txtValorNumerico As TextBox
        Dim extValorNumerico As AjaxControlToolkit.FilteredTextBoxExtender
        Dim dtlDescripcionLista As TextBox
        Dim rfvTexto As RequiredFieldValidator
        Dim tdIzq As HtmlControls.HtmlTableCell
        Dim tdDer As HtmlControls.HtmlTableCell
        Dim lbl_atributo As Label
        Dim trSeccion As HtmlControls.HtmlTableRow
        Dim fecValor As samm_controles.controles_general_fechaAvanzada
        Dim fecTomaDato As samm_controles.controles_general_fechaAvanzada
        Dim tdfotos As HtmlControls.HtmlTableCell
        Dim strValor As String
        Dim strDescripcion As String

        Dim dtt_archivos As DataTable
        Dim dtt_reporteTecnico As DataTable
        Dim oReporteTecnico As capadatos.samm_datos.doc_documento_ot
        Dim f_str_direccion As String

        If e.Row.RowType = DataControlRowType.DataRow Then
            lblIdAtributo = CType(e.Row.FindControl("lblIdAtributo"), Label)
            lbl_atributo = CType(e.Row.FindControl("lbl_atributo"), Label)

            'buscar el label del id
            CType(e.Row.FindControl("lblID"), TextBox).ReadOnly = True
            ' The DBNull test compares the type name. For template rows with no saved record,
            ' lblID stays empty, which f_str_guardarDato reads as a new record.
            If e.Row.DataItem("id").GetType.ToString.ToLower <> "system.dbnull" Then
                CType(e.Row.FindControl("lblID"), TextBox).Text = e.Row.DataItem("id")
            End If


            ' A null section id marks the row as a title rather than an attribute.
            If e.Row.DataItem("cat_atributo_id_seccionAtributo").GetType.ToString = "System.DBNull" Then
                'Es un titulo
                hipArchivo = CType(e.Row.FindControl("archivo_link"), HyperLink)
                rfvTexto = CType(e.Row.FindControl("rfv_texto"), RequiredFieldValidator)
                dtlValorTexto = CType(e.Row.FindControl("txtValor"), TextBox)
                dtlDescripcionLista = CType(e.Row.FindControl("txtDescList"), TextBox)
                dtlOpcion = CType(e.Row.FindControl("drpValor"), DropDownList)
                dtlMultipleValores = CType(e.Row.FindControl("chbValores"), CheckBoxList)
                txtValorNumerico = CType(e.Row.FindControl("txtValorNumerico"), TextBox)
                fecValor = CType(e.Row.FindControl("fecValor"), samm_controles.controles_general_fechaAvanzada)
                fecTomaDato = CType(e.Row.FindControl("fecTomaDato"), samm_controles.controles_general_fechaAvanzada)
                trSeccion = CType(e.Row.FindControl("trSeccion"), HtmlControls.HtmlTableRow)
                tdIzq = CType(e.Row.FindControl("tdIzq"), HtmlControls.HtmlTableCell)
                tdDer = CType(e.Row.FindControl("tdDer"), HtmlControls.HtmlTableCell)
                lblIdAtributo = CType(e.Row.FindControl("lblIdAtributo"), Label)
                lbl_atributo = CType(e.Row.FindControl("lbl_atributo"), Label)
                tdfotos = CType(e.Row.FindControl("td_tomaDato"), HtmlControls.HtmlTableCell)

                dtlValorTexto.Visible = False
                dtlDescripcionLista.Visible = False
                dtlOpcion.Visible = False
                dtlMultipleValores.Visible = False
                txtValorNumerico.Visible = False
                fecValor.Visible = False
                ' With the right cell hidden and a span of 2, the title fills the whole row.
                tdIzq.ColSpan = 2
                trSeccion.Visible = True
                tdIzq.Visible = True
                tdDer.Visible = False
                ' An empty lblIdAtributo is how f_str_guardarDato recognises a title row and skips
                ' it.
                lblIdAtributo.Text = ""
                tdfotos.Visible = False

            Else
                lblIdAtributo.Text = e.Row.DataItem("id_atributo")
                lbl_atributo.Style("font-weight") = "normal"

                lbl_atributo = CType(e.Row.FindControl("lbl_atributo"), Label)
                trSeccion = CType(e.Row.FindControl("trSeccion"), HtmlControls.HtmlTableRow)
                fecTomaDato = CType(e.Row.FindControl("fecTomaDato"), samm_controles.controles_general_fechaAvanzada)

                ' A null value becomes an empty string, so the type branches below can work with
                ' text.
                strValor = IIf(e.Row.DataItem("valor").GetType.ToString.ToLower = "system.dbnull", "", e.Row.DataItem("valor"))

                lbl_atributo.Style("font-weight") = "normal"

                trSeccion.Visible = False

                ' The stored date is compared with a string literal, which is converted under the
                ' current culture. A date at or before the placeholder that f_str_guardarDato
                ' stores for "no date" leaves the picker empty.
                If e.Row.DataItem("fechaToma").GetType.ToString <> "System.DBNull" Then
                    If e.Row.DataItem("fechaToma") > "01/01/1900" Then
                        fecTomaDato.FechaSeleccionada = e.Row.DataItem("fechaToma")
                    End If
                End If

                ' The attribute type code decides which input is shown and how the stored value is
                ' read.
                Select Case CInt(e.Row.DataItem("cat_atributo_id_tipoAtributo"))
                    Case 3 ' Fecha
                        fecValor = CType(e.Row.FindControl("fecValor"), samm_controles.controles_general_fechaAvanzada)
                        fecValor.Visible = True
                        ' A property passed ByRef is copied back after the call, so text that
                        ' cannot be parsed leaves the picker set to Date.MinValue.
                        Date.TryParse(strValor, fecValor.FechaSeleccionada)
                    Case 4, 9, 10
                        ' Opciones y booleano
                        dtlDescripcionLista = CType(e.Row.FindControl("txtDescList"), TextBox)
                        dtlDescripcionLista.Visible = True
                        dtlDescripcionLista.Attributes.Add("placeholder", web.f_str_textoDesdeArchivoRecurso("res_etiquetas_doc", "ph_detalle"))

                        dtlOpcion = CType(e.Row.FindControl("drpValor"), DropDownList)
                        dtlOpcion.Visible = True

                        ' Options have to be bound before SelectedValue is set. A stored option of
                        ' 0 selects the prompt item.
                        s_bindControl(e.Row.DataItem("id_atributo"), dtlOpcion)

                        dtlOpcion.SelectedValue = e.Row.DataItem("id_opcionatributo")

                        dtlDescripcionLista.Text = strValor

                    Case 5 ' Seleccion multiple
                        dtlDescripcionLista = CType(e.Row.FindControl("txtDescList"), TextBox)
                        dtlDescripcionLista.Visible = True
                        dtlDescripcionLista.Attributes.Add("placeholder", web.f_str_textoDesdeArchivoRecurso("res_etiquetas_doc", "ph_detalle"))

                        strDescripcion = strValor

                        ' The stored multi-select value holds the selected option ids joined by
                        ' "||", optionally followed by parts separated by "&", where the third
                        ' part is the description. For example, "5||7&a&nota" shows "nota".
                        ' Without a separator, the whole value is used as the description.
                        If strDescripcion <> "" Then
                            If strDescripcion.Contains("&") Then
                                strDescripcion = strDescripcion.Split("&")(2)
                            Else
                                If strDescripcion.Contains("|") Then
                                    strDescripcion = strDescripcion.Split("|")(2)
                                End If
                            End If
                        End If

                        dtlMultipleValores = CType(e.Row.FindControl("chbValores"), CheckBoxList)

                        dtlDescripcionLista.Text = strDescripcion
                        dtlMultipleValores.Visible = True

                        ' Keeps only the ids part. With the example above, "5||7" splits on "||"
                        ' into 5 and 7, and those options are ticked.
                        strValor = strValor.Split("&")(0)

                        s_bindControl(e.Row.DataItem("id_atributo"), dtlMultipleValores)

                        valorMultiple = Split(strValor, "||", -1, CompareMethod.Text)

                        For i As Integer = 0 To valorMultiple.Length() - 1
                            ' Ids with no matching option in the list are ignored.
                            If (dtlMultipleValores.Items.FindByValue(valorMultiple(i))) IsNot Nothing Then
                                dtlMultipleValores.Items.FindByValue(valorMultiple(i)).Selected = True
                            End If
                        Next

                    Case 2 ' Numerico
                        extValorNumerico = CType(e.Row.FindControl("ftbValorNumerico"), AjaxControlToolkit.FilteredTextBoxExtender)
                        ' The extender is given the culture's currency decimal separator as a
                        ' valid character, so a decimal point can be typed.
                        extValorNumerico.ValidChars = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.CurrencyDecimalSeparator

                        txtValorNumerico = CType(e.Row.FindControl("txtValorNumerico"), TextBox)
                        txtValorNumerico.Visible = True
                        ' Both comma and dot are replaced with the current separator. Under a
                        ' comma culture, "3.5" is shown as "3,5", and "1.234,5" is shown as
                        ' "1,234,5".
                        txtValorNumerico.Text = strValor.Replace(",", System.Globalization.CultureInfo.CurrentCulture.NumberFormat.CurrencyDecimalSeparator).Replace(".", System.Globalization.CultureInfo.CurrentCulture.NumberFormat.CurrencyDecimalSeparator)

                    Case 1 ' texto corto
                        dtlValorTexto = CType(e.Row.FindControl("txtValor"), TextBox)
                        dtlValorTexto.Visible = True
                        dtlValorTexto.Text = strValor
                    Case 8 'etiqueta nombre
                        dtlValorTexto = CType(e.Row.FindControl("txtValor"), TextBox)
                        dtlValorTexto.Visible = True
                        ' Shown greyed out and read-only. The box is still visible, so
                        ' f_str_guardarDato saves its text.
                        dtlValorTexto.Style("background") = "rgb(200,200,200)"
                        dtlValorTexto.Enabled = False
                        dtlValorTexto.ReadOnly = True
                        dtlValorTexto.Text = strValor
                    Case 7, 11
                        ' Archivo
                        hipArchivo = CType(e.Row.FindControl("archivo_link"), HyperLink)

                        ' The work order is loaded only for its id, which is used in the query
                        ' below.
                        oReporteTecnico = New capadatos.samm_datos.doc_documento_ot(Me.a_int_idRegistro, web.f_int_usuarioActual())

                        ' Takes the first record of this attribute on this work order. If it came
                        ' from a technical report (id_reporteTecnico>0), the first file in that
                        ' report's folder is linked. Otherwise the link stays hidden.
                        dtt_reporteTecnico = capadatos.samm_datos.equ_equipoAtributo.f_dttequ_equipoAtributos(" [id_documento.ot] = " & oReporteTecnico.a_int_id & " and id_atributo = " & e.Row.DataItem("id_atributo") & " ", "", "", web.f_str_empresaActual("equ_equipoAtributo"))
                        If dtt_reporteTecnico.Rows.Count > 0 Then

                            If dtt_reporteTecnico.Rows(0)("id_reporteTecnico") > 0 Then
                                f_str_direccion = "../../archivos/ort_reporteTecnico/" & dtt_reporteTecnico.Rows(0)("id_reporteTecnico")
                                dtt_archivos = web.f_dtt_archivosXcarpeta(f_str_direccion)
                                If dtt_archivos.Rows.Count > 0 Then
                                    hipArchivo.Visible = True
                                    hipArchivo.Text = dtt_archivos.Rows(0)("archivo")
                                    hipArchivo.NavigateUrl = dtt_archivos.Rows(0)("link")
                                End If
                            End If

                        End If
                    ' Multi-line text uses the same box as short text, switched to multi-line
                    ' mode.
                    Case 6 ' texto multilinea
                        dtlValorTexto = CType(e.Row.FindControl("txtValor"), TextBox)
                        dtlValorTexto.Visible = True
                        dtlValorTexto.TextMode = TextBoxMode.MultiLine
                        dtlValorTexto.CssClass = "txt_largo"
                        dtlValorTexto.Text = strValor
                End Select
            End If

        End If

    End Sub

    ''' <summary>
    ''' Fills a drop-down with one attribute's options sorted by orden, with a prompt item of value
    ''' "0" at the top. When m_datt_Opciones is Nothing the list is left untouched.
    ''' </summary>
    Public Sub s_bindControl(ByVal p_id_atributo As Integer, ByVal p_drp As DropDownList)
        Dim dtvOpcions As DataView

        If m_datt_Opciones IsNot Nothing Then
            dtvOpcions = New DataView(m_datt_Opciones)

            dtvOpcions.RowFilter = "id_atributo=" & p_id_atributo
            dtvOpcions.Sort = "orden"

            p_drp.DataSource = dtvOpcions.ToTable
            p_drp.DataTextField = "opcionatributo"
            p_drp.DataValueField = "id"
            p_drp.DataBind()
            p_drp.Items.Insert(0, New ListItem(Resources.res_controles.seleccioneLista, "0"))
        End If

    End Sub
    ''' <summary>
    ''' Same as the drop-down version but without a prompt item, since a check-box list with nothing
    ''' ticked already means no option.
    ''' </summary>
    Public Sub s_bindControl(ByVal p_id_atributo As Integer, ByVal p_chb As CheckBoxList)
        Dim dtvOpcions As DataView

        If m_datt_Opciones IsNot Nothing Then
            dtvOpcions = New DataView(m_datt_Opciones)
            dtvOpcions.RowFilter = "id_atributo=" & p_id_atributo
            dtvOpcions.Sort = "orden"
            p_chb.DataSource = dtvOpcions.ToTable
            p_chb.DataValueField = "id"
            p_chb.DataTextField = "opcionatributo"
            p_chb.DataBind()
        End If
    End Sub
    ''' <summary>
    ''' Saves one grid row into an attribute record and returns the insert or update message. Title
    ''' rows return an empty string. Multi-select rows also return an empty string, because
    ''' s_guardarMultipleSeleccion writes its messages to lbl_mensaje itself.
    ''' </summary>
    Public Function f_str_guardarDato(ByVal p_fila As GridViewRow, ByVal p_int_check As Integer) As String
        Dim dtlValorTexto As TextBox
        Dim dtlDescripcionLista As TextBox
        Dim dtlOpcion As DropDownList
        Dim dtlMultipleValores As CheckBoxList
        Dim txtValorNumerico As TextBox
        Dim tdSeccion As HtmlControls.HtmlTableCell
        Dim lblIdAtributo As Label
        Dim fecValor As samm_controles.controles_general_fechaAvanzada
        Dim fecTomaDato As samm_controles.controles_general_fechaAvanzada

        Dim oEquipoAtributo As capadatos.samm_datos.equ_equipoAtributo
        Dim str_return As String

        'Obtener los controles para guardar
        dtlValorTexto = CType(p_fila.FindControl("txtValor"), TextBox)
        dtlDescripcionLista = CType(p_fila.FindControl("txtDescList"), TextBox)
        dtlOpcion = CType(p_fila.FindControl("drpValor"), DropDownList)
        dtlMultipleValores = CType(p_fila.FindControl("chbValores"), CheckBoxList)
        txtValorNumerico = CType(p_fila.FindControl("txtValorNumerico"), TextBox)
        tdSeccion = CType(p_fila.FindControl("tdSeccion"), HtmlControls.HtmlTableCell)
        lblIdAtributo = CType(p_fila.FindControl("lblIdAtributo"), Label)
        fecValor = CType(p_fila.FindControl("fecValor"), samm_controles.controles_general_fechaAvanzada)
        fecTomaDato = CType(p_fila.FindControl("fecTomaDato"), samm_controles.controles_general_fechaAvanzada)

        str_return = ""

        ' Title rows have an empty lblIdAtributo and are not saved.
        If lblIdAtributo.Text <> "" Then
            ' An empty take date is replaced with a placeholder date before it is copied into
            ' a_dat_fecha_ff, so the stored date always has a value. The end of the method clears
            ' it again so the screen still shows an empty picker.
            If fecTomaDato.FechaSeleccionada <= CDate("01/01/1900") Then
                fecTomaDato.FechaSeleccionada = "01/01/1900"
            End If

            ' Obtener el uso del atributo por tareas en la OT
            If CType(p_fila.FindControl("lblID"), TextBox).Text <> "" Then
                oEquipoAtributo = New capadatos.samm_datos.equ_equipoAtributo(CType(p_fila.FindControl("lblID"), TextBox).Text, web.f_int_usuarioActual)
            Else
                oEquipoAtributo = New capadatos.samm_datos.equ_equipoAtributo(web.f_int_usuarioActual)
            End If
            oEquipoAtributo.a_int_id_atributo = CInt(lblIdAtributo.Text)
            oEquipoAtributo.a_int_id_equipo = m_int_idEquipo
            oEquipoAtributo.a_int_id_documento_ot = Me.a_int_idRegistro
            oEquipoAtributo.a_int_id_pruebaCheckList = p_int_check
            oEquipoAtributo.a_dat_fecha_ff = fecTomaDato.FechaSeleccionada


            ' Visibility, set during binding, shows which input belongs to the row's type. For
            ' types 4, 9 and 10 both the description box and the drop-down are visible: the text
            ' comes from the description and the option from the drop-down.
            If dtlValorTexto.Visible Then
                oEquipoAtributo.a_str_equipoAtributo = dtlValorTexto.Text
            End If
            If dtlDescripcionLista.Visible Then
                oEquipoAtributo.a_str_equipoAtributo = dtlDescripcionLista.Text
            End If

            If dtlOpcion.Visible Then
                ' A non-numeric selection is stored as option 0.
                oEquipoAtributo.a_int_id_opcionAtributo = CInt(IIf(IsNumeric(dtlOpcion.SelectedValue), dtlOpcion.SelectedValue, 0))
            End If
            If txtValorNumerico.Visible Then
                oEquipoAtributo.a_str_equipoAtributo = txtValorNumerico.Text
            End If
            If fecValor.Visible Then
                ' The date is assigned to a string property through implicit conversion, so it is
                ' formatted with the current culture.
                oEquipoAtributo.a_str_equipoAtributo = fecValor.FechaSeleccionada
            End If

            If dtlMultipleValores.Visible Then

                ' Loaded at the first multi-select row of a request and reused for every later
                ' one. The filter covers all attributes of this check list, not only the current
                ' one.
                If m_dtt_atributosEquipo Is Nothing Then
                    m_dtt_atributosEquipo = capadatos.samm_datos.equ_equipoAtributo.f_dttequ_equipoAtributos("[id_documento.ot]=" & Me.a_int_idRegistro & " and id_equipo=" & m_int_idEquipo & " and id_pruebaCheckList=" & p_int_check, "", "id,id_opcionatributo", web.f_str_empresaActual("equ_equipo"))
                End If

                s_guardarMultipleSeleccion(dtlMultipleValores, CInt(lblIdAtributo.Text), fecTomaDato.FechaSeleccionada, p_int_check, dtlDescripcionLista.Text)

            Else
                ' An id of 0 means the object was created new rather than loaded, so it is
                ' inserted. Otherwise it is updated.
                If oEquipoAtributo.a_int_id = 0 Then
                    str_return = oEquipoAtributo.f_strInsertar(web.f_str_licencia(True), web.f_str_empresaActual("equ_equipoAtributo"), Nothing)
                Else
                    str_return = oEquipoAtributo.f_strActualizar(Nothing)
                End If
            End If

            ' Puts the placeholder back to an empty picker after saving, so the screen matches
            ' what the user entered.
            If fecTomaDato.FechaSeleccionada <= CDate("01/01/1900") Then
                fecTomaDato.FechaSeleccionada = Nothing
            End If
        End If

        Return str_return

    End Function

    ''' <summary>
    ''' Returns every active catalogue check list not yet actively linked to this work order. Lists
    ''' suggested by the equipment's catalogue entry get the localised "sugerido" text added to
    ''' their name.
    ''' </summary>
    Private Function f_dtt_checkTodos() As DataTable
        Dim dtt_allCheck As DataTable
        Dim dtt_sugeridos As DataTable
        Dim oEquipoCat As capadatos.samm_datos.equ_equipo

        dtt_allCheck = capadatos.samm_datos.cat_pruebaCheckList.f_dttcat_pruebaCheckListes("active=1 and id not in(select id_pruebaCheckList from [doc_documento.ot_pruebaCheckList] where active=1 and [id_documento.ot]=" & Me.a_int_idRegistro & ")", "", "id,pruebaCheckList as lista", web.f_str_empresaActual("cat_pruebaCheckList"))

        oEquipoCat = New capadatos.samm_datos.equ_equipo(Me.m_int_idEquipo, web.f_int_usuarioActual)

        dtt_sugeridos = capadatos.samm_datos.cat_catalogo_equipo_pruebaCheckList.f_dttcat_catalogo_equipo_pruebaCheckListes("active=1 and [id_catalogo.equipo]=" & oEquipoCat.a_int_id_catalogo_equipo, "", "id_pruebaCheckList as id_lista", web.f_str_empresaActual("equ_equipo"))

        ' Every suggestion is compared with every list. A list suggested twice gets the mark
        ' twice.
        For Each drw_sugerido As DataRow In dtt_sugeridos.Rows
            For Each drw_todos As DataRow In dtt_allCheck.Rows
                If drw_todos("id") = drw_sugerido("id_lista") Then
                    drw_todos("lista") &= " (" & web.f_str_textoDesdeArchivoRecurso("res_controles", "sugerido") & ") "
                End If
            Next
        Next

        Return dtt_allCheck
    End Function
    ''' <summary>
    ''' Returns the lists suggested for the equipment's catalogue entry that are not yet actively
    ''' linked to this work order. The columns are renamed id and lista so drp_check binds them the
    ''' same way as f_dtt_checkTodos.
    ''' </summary>
    Private Function f_dtt_checkSugeridos() As DataTable
        Dim oEquipo As capadatos.samm_datos.equ_equipo
        Dim dtt_Sugeridos As DataTable

        oEquipo = New capadatos.samm_datos.equ_equipo(Me.m_int_idEquipo, web.f_int_usuarioActual)
        dtt_Sugeridos = capadatos.samm_datos.cat_catalogo_equipo_pruebaCheckList.f_dttcat_catalogo_equipo_pruebaCheckListes("id_pruebaCheckList not in(select id_pruebaCheckList from [doc_documento.ot_pruebaCheckList] where active=1 and [id_documento.ot]=" & Me.a_int_idRegistro & ") and active=1 and [id_catalogo.equipo]=" & oEquipo.a_int_id_catalogo_equipo, "", "id_pruebaCheckList as id,cat_pruebaCheckList_pruebaCheckList as lista", web.f_str_empresaActual("cat_catalogo.equipo"))

        Return dtt_Sugeridos
    End Function
    ''' <summary>
    ''' Picks the starting mode of drp_check. Suggested lists are shown when at least one is still
    ''' unlinked; otherwise all lists are shown.
    ''' </summary>
    Private Sub s_validarCheck()
        chb_mostrarSugeridos.Text = web.f_str_textoDesdeArchivoRecurso("res_controles", "soloSugeridos")

        Dim dtt_sugeridos As DataTable

        dtt_sugeridos = f_dtt_checkSugeridos()


        If dtt_sugeridos.Rows.Count = 0 Then
            s_mostrarTodos()
        Else
            s_mostrarSugeridos()
        End If
    End Sub
    ''' <summary>
    ''' Fills drp_check with all lists, inserts the prompt with value "0" at the top and selects it,
    ''' so no list is linked until the user picks one.
    ''' </summary>
    Private Sub s_mostrarTodos()
        chb_mostrarSugeridos.Checked = False

        Me.drp_check.ClearSelection()

        drp_check.DataSource = f_dtt_checkTodos()

        drp_check.DataBind()

        Me.drp_check.Items.Insert(0, New ListItem(Resources.res_controles.seleccione, "0"))

        Me.drp_check.SelectedValue = "0"

    End Sub
    ''' <summary>
    ''' Same as s_mostrarTodos, but only with the suggested lists, and the checkbox is ticked to
    ''' match.
    ''' </summary>
    Private Sub s_mostrarSugeridos()
        chb_mostrarSugeridos.Checked = True

        Me.drp_check.ClearSelection()

        drp_check.DataSource = f_dtt_checkSugeridos()
        drp_check.DataBind()

        Me.drp_check.Items.Insert(0, New ListItem(Resources.res_controles.seleccione, "0"))

        Me.drp_check.SelectedValue = "0"
    End Sub
    Protected Sub chb_mostrarSugeridos_CheckedChanged(sender As Object, e As EventArgs) Handles chb_mostrarSugeridos.CheckedChanged
        If chb_mostrarSugeridos.Checked Then
            s_mostrarSugeridos()
        Else
            s_mostrarTodos()
        End If
    End Sub
    ''' <summary>
    ''' Whether the document can be edited is decided by f_bln_puedeEditar. The delete button is
    ''' enabled only when the current role's profile has an active grant for the active
    ''' eliminarCheckList functionality.
    ''' </summary>
    Protected Sub s_permiteEditar()
        Dim puedeEditar As Boolean
        puedeEditar = samm_logica.Documento.f_bln_puedeEditar(Me.a_int_idRegistro)

        'Permiso fucionalidad
        bti_eliminar.Enabled = capadatos.samm_datos.seg_perfil_funcionalidad.f_dttseg_perfil_funcionalidades("id_funcionalidad=(select id from gui_funcionalidad where nombreControl='eliminarCheckList' and active = 1) and active=1 and id_perfil=" & web.f_str_rolActual, "", "", web.f_str_empresaActual).Rows.Count > 0

        btiAceptar.Enabled = puedeEditar
        chb_mostrarSugeridos.Enabled = puedeEditar
        Me.drp_check.Enabled = puedeEditar

    End Sub
    ''' <summary>
    ''' Adds one "filled in report" line with a link for each distinct technical report id that
    ''' holds values for this work order.
    ''' </summary>
    Private Sub s_labelReportes()
        Dim dtt_atriEquipo As DataTable
        Dim int_ReporteTecnico As Integer

        dtt_atriEquipo = capadatos.samm_datos.equ_equipoAtributo.f_dttequ_equipoAtributos("[id_documento.ot]=" & Me.a_int_idRegistro, "id_reporteTecnico", "distinct id_reporteTecnico", web.f_str_empresaActual("equ_equipoAtributo"))
        Me.lbl_mensaje_id_reporte.Text = ""
        int_ReporteTecnico = 0

        For i As Integer = 0 To dtt_atriEquipo.Rows.Count - 1
            ' int_ReporteTecnico stays 0, so this check only skips the row with id 0, the values
            ' entered on the work order itself. For distinct ids 0, 14 and 20 the label gets two
            ' links, to reports 14 and 20.
            If int_ReporteTecnico <> dtt_atriEquipo.Rows(i)("id_reporteTecnico") Then
                Me.lbl_mensaje_id_reporte.Text &= "<br/>" & web.f_str_textoDesdeArchivoRecurso("res_mensajes", "inc_checklistOt_llenaEnReporte") & "&nbsp;<a target='_new' href='../../forms/ort/ort_reporteTecnico.aspx?n=8&id=" & dtt_atriEquipo.Rows(i)("id_reporteTecnico").ToString & "'>[ -> ]</a>"
            End If
        Next

    End Sub


End Class
