' Lets the user attach a checklist to the work document found for a technical report, fill in each
' checklist attribute in a grid and store the answers as equipment-attribute records tied to that
' document, its equipment, the report and the checklist. Binding starts in s_enlazar, which fills
' the checklist dropdown, lists the checklists linked to the document and calls
' s_enlazarAtributos; that method either reloads the checklist already answered for the report or
' shows a blank grid. dtlDatos_ItemDataBound shows one editor per attribute type, and at save time
' f_str_guardarDato reads whichever editor is visible, so the two methods must agree on the
' Visible flags. The document, equipment and checklist ids live in ViewState across postbacks,
' while m_dtt_atributosEquipo lasts only for the current request.
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports samm_web

Partial Class controles_doc_inc_checkListOT_reporte
    Inherits samm_web.Componente


#Region "Propiedades"

    ''' <summary>
    ''' Derived in a chain: report id, then document id, then the document's equipment. The id is
    ''' read once and cached in ViewState. When no document is found it returns 0 without caching,
    ''' so a later call tries again.
    ''' </summary>
    Private ReadOnly Property m_int_idEquipo() As Integer
        Get
            If Me.ViewState("m_int_idEquipo") Is Nothing Then
                If m_int_idDocumento = 0 Then
                    Return 0
                End If
                Me.ViewState("m_int_idEquipo") = (New capadatos.samm_datos.doc_documento_ot(m_int_idDocumento, -1)).a_int_id_equipo
            End If
            Return Me.ViewState("m_int_idEquipo")
        End Get

    End Property

    ''' <summary>
    ''' Picks the newest programming row for this report with id_tipoprogramacion 6, sorted by
    ''' fechacreacion descending and limited to top 1, and reads its document column. When no row
    ''' matches, ViewState stays Nothing and the Integer getter returns 0. The query then runs again
    ''' on the next access.
    ''' </summary>
    Private ReadOnly Property m_int_idDocumento() As Integer
        Get
            If Me.ViewState("m_int_idDocumento") Is Nothing Then
                If a_int_idRegistro = 0 Then
                    Return 0
                End If

                Dim dtt As DataTable = capadatos.samm_datos.ort_programacion.f_dttort_programaciones("id_reporteTecnico=" & a_int_idRegistro & " and id_tipoprogramacion=" & 6, "fechacreacion desc", "top 1 [id_documento.ot]", web.f_str_empresaActual("ort_reporteTecnico"))

                If dtt.Rows.Count > 0 Then
                    Me.ViewState("m_int_idDocumento") = dtt.Rows(0).Item(0)
                End If
            End If
            Return Me.ViewState("m_int_idDocumento")
        End Get

    End Property

    ''' <summary>
    ''' Checklist id that survives postbacks; it reads as 0 until s_enlazarAtributos sets it from
    ''' stored attributes. The delete handler and s_seleccionarListdeGrilla depend on it.
    ''' </summary>
    Private Property m_int_idCheck() As Integer
        Get
            Return ViewState("m_int_idCheck")
        End Get
        Set(ByVal value As Integer)
            Me.ViewState("m_int_idCheck") = value
        End Set
    End Property

#End Region

#Region "Eventos de los controles"

    ''' <summary>
    ''' Saving happens in three steps. The checklist chosen in the dropdown is first linked to the
    ''' document, then every grid row is saved with that checklist id, and finally the grid is
    ''' rebound. The rebind lets the stored values, and any checklist they now point to, drive what
    ''' is shown.
    ''' </summary>
    Protected Sub btiAceptar_Click(sender As Object, e As ImageClickEventArgs) Handles btiAceptar.Click
        Dim _str_guardar As String = ""

        ' The placeholder item has value "0", so no link is made in that case, but the rows are
        ' still passed to f_str_guardarDato with 0.
        Dim _int_idCheck As Integer = drp_check.SelectedValue
        If _int_idCheck > 0 Then s_asignarListaOT()
        For Each fila As GridViewRow In dtlDatos.Rows
            _str_guardar += f_str_guardarDato(fila, _int_idCheck)
        Next
        ' Appends rather than replaces, so a message that s_asignarListaOT put in the label
        ' earlier in this click stays visible.
        lbl_mensaje.Text += _str_guardar
        s_enlazarAtributos()

    End Sub

    ''' <summary>
    ''' Binds the grid with the chosen checklist's attributes for this equipment, document and
    ''' report, clears the copy date and shows the Accept and print buttons. When the id is 0 or
    ''' less it hides all three action buttons instead. The data query reads m_int_idCheck, and the
    ''' caller here passes that same value.
    ''' </summary>
    Private Sub s_seleccionarListdeGrilla(t_idCheck As Integer)
        Dim _fec As samm_controles.controles_general_fechaAvanzada
        Dim _seguridad As New samm_logica.Seguridad
        _seguridad.s_setPermisos(web.f_str_rolActual())
        If t_idCheck > 0 Then

            FechaCopia.FechaSeleccionada = Nothing
            chb_fechas.Checked = False
            Dim _dtt As DataTable = samm_logica.Equipo.f_dtt_atributosCheckList(m_int_idCheck, web.f_str_empresaActual("cat_atributo"), m_int_idEquipo, m_int_idDocumento, a_int_idRegistro, TriState.UseDefault)
            ' f_str_guardarDato looks up each row's stored record id through DataKeys to choose
            ' between update and insert, so the key name must stay "id".
            dtlDatos.DataKeyNames = New String() {"id"}
            dtlDatos.DataSource = _dtt
            dtlDatos.DataBind()
            Dim _txt_fecha As TextBox
            For Each fila As GridViewRow In dtlDatos.Rows
                ' Rows whose template has no take-date control are skipped. The placeholder goes
                ' on the inner textbox that the date control exposes as txt_fecha.
                _fec = CType(fila.FindControl("fecTomaDato"), samm_controles.controles_general_fechaAvanzada)
                If _fec IsNot Nothing Then
                    _txt_fecha = CType(_fec.FindControl("txt_fecha"), TextBox)
                    _txt_fecha.Attributes.Add("placeholder", web.f_str_textoDesdeArchivoRecurso("res_etiquetas_doc", "ph_fecha"))
                End If
            Next
            btiAceptar.Visible = True
            s_estableceImpresion()
        Else
            btiImprimir.Visible = False
            bti_eliminar.Visible = False
            btiAceptar.Visible = False
        End If

    End Sub
    ''' <summary>
    ''' Looks up the report by its code and, when it exists, wires the print button. The button is
    ''' enabled only with the "imprimir" permission on doc_documento_ot. The report's option with
    ''' code 'CL' is put in Session under a key built from the report id. For example, report id 12
    ''' with an option named X stores "|CL.X" under "samm_opcionReporte_12".
    ''' </summary>
    Private Sub s_estableceImpresion()
        Dim _dtt_opciones, _dtt_reporte As DataTable
        Dim _seguridad As New samm_logica.Seguridad
        _seguridad.s_setPermisos(web.f_str_rolActual())
        _dtt_reporte = capadatos.samm_datos.rep_reporte.f_dttrep_reportes("reporte_codigo='" & "formatos/pri_OT" & "'", "", "id", web.f_str_empresaActual("rep_reporte"))
        If _dtt_reporte.Rows.Count > 0 Then
            btiImprimir.Enabled = _seguridad.f_bln_tienePermiso("doc_documento_ot", "imprimir")
            ' The trailing "return false" keeps the image button from posting back, so only the
            ' client popup runs, with the document id passed in the query string.
            btiImprimir.OnClientClick = "javascript: popup_ventanaNuevo('doc_documento_ot','imp',null,null,'&id=" & m_int_idDocumento & "');return false;"
            _dtt_opciones = capadatos.samm_datos.rep_opcionReporte.f_dttrep_opcionReportes("opcionReporte_codigo='CL' and id_reporte=" & _dtt_reporte.Rows(0).Item("id"), "", "id, opcionReporte, opcionReporte_codigo,defecto", web.f_str_empresaActual("rep_opcionReporte"))
            If _dtt_opciones.Rows.Count > 0 Then
                Session.Item("samm_opcionReporte_" & _dtt_reporte.Rows(0).Item("id")) = "|" & _dtt_opciones.Rows(0).Item("opcionReporte_codigo") & "." & _dtt_opciones.Rows(0).Item("opcionReporte")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Only a real checklist triggers a rebind. If the report already has stored checklist
    ''' attributes, s_enlazarAtributos reselects that checklist rather than the one just picked.
    ''' </summary>
    Protected Sub drp_check_SelectedIndexChanged(sender As Object, e As EventArgs) Handles drp_check.SelectedIndexChanged
        If drp_check.SelectedValue > 0 Then
            s_enlazarAtributos()
        End If

    End Sub
    ''' <summary>
    ''' Keeps one link row per document and checklist. An existing row, even an inactive one, is
    ''' reactivated with True. Otherwise a new row is inserted, and any insert message replaces the
    ''' label text.
    ''' </summary>
    Private Sub s_asignarListaOT()
        Dim _mensaje As String
        Dim _dtt = capadatos.samm_datos.doc_documento_ot_pruebaCheckList.f_dttdoc_documento_ot_pruebaCheckListes("[id_documento.ot]=" & m_int_idDocumento & " and id_pruebaCheckList=" & drp_check.SelectedValue, "", "id", web.f_str_empresaActual("doc_documento.ot"))
        If _dtt.Rows.Count > 0 Then
            capadatos.samm_datos.doc_documento_ot_pruebaCheckList.f_strActivarXID(_dtt.Rows(0).Item("id"), True, web.f_int_usuarioActual(), Nothing)
        Else
            Dim _objeto As New capadatos.samm_datos.doc_documento_ot_pruebaCheckList(web.f_int_usuarioActual())
            _mensaje = ""
            _objeto.a_int_id_documento_ot = m_int_idDocumento
            _objeto.a_int_id_pruebaCheckList = drp_check.SelectedValue
            _mensaje = _objeto.f_strInsertar(web.f_str_licencia(True), web.f_str_empresaActual("doc_documento.ot"), Nothing)
            If _mensaje <> "" Then

                lbl_mensaje.Text = _mensaje
            End If
        End If
    End Sub

    ''' <summary>
    ''' The value selected in gri_check is a link-row id, and the row is loaded only to learn its
    ''' document. The link and the equipment attributes that match m_int_idCheck and that document
    ''' are all marked inactive with "0" through f_strActivarXID rather than removed. The whole
    ''' control is then rebound.
    ''' </summary>
    Protected Sub bti_eliminar_Click(sender As Object, e As ImageClickEventArgs) Handles bti_eliminar.Click
        If gri_check.a_int_valorSeleccionado > 0 Then
            Dim _int_idUsuario As Integer = web.f_int_usuarioActual()
            Dim _objeto As New capadatos.samm_datos.doc_documento_ot_pruebaCheckList(gri_check.a_int_valorSeleccionado, _int_idUsuario)

            capadatos.samm_datos.doc_documento_ot_pruebaCheckList.f_strActivarXID(gri_check.a_int_valorSeleccionado, "0", _int_idUsuario, Nothing)
            Dim _dtt As DataTable = capadatos.samm_datos.equ_equipoAtributo.f_dttequ_equipoAtributos("id_pruebaCheckList=" & m_int_idCheck & " and [id_documento.ot]=" & _objeto.a_int_id_documento_ot, "", "id", web.f_str_empresaActual("equ_equipoAtributo"))
            For Each fila As DataRow In _dtt.Rows
                capadatos.samm_datos.equ_equipoAtributo.f_strActivarXID(fila("id"), "0", _int_idUsuario, Nothing)
            Next
            s_enlazar(a_int_idRegistro)
        End If
    End Sub

#End Region

#Region "Métodos Públicos"
    ''' <summary>
    ''' The order matters. Controls are reset and the dropdown is filled before s_enlazarAtributos
    ''' runs, because that method looks up and selects items in the freshly loaded dropdown. Nothing
    ''' is bound while a_int_idRegistro is 0 or less.
    ''' </summary>
    Public Overrides Sub s_enlazar(p_id As Integer)
        MyBase.s_enlazar(p_id)
        If a_int_idRegistro > 0 Then
            s_inicializarControles()
            s_enlazarListas()
            ' gri_check lists only the active checklist links of the current document.
            gri_check.s_enlazar(capadatos.samm_datos.doc_documento_ot_pruebaCheckList.f_dttdoc_documento_ot_pruebaCheckListes("active=1 and [id_documento.ot]=" & m_int_idDocumento, "", "id, id_pruebaCheckList,cat_pruebaCheckList_pruebaCheckList", web.f_str_empresaActual("doc_documento.ot")), False)
            s_enlazarAtributos()
        End If
    End Sub
    ''' <summary>
    ''' Hides the copy-date checkbox and picker and clears the dropdown selection. Accept is enabled
    ''' only when samm_logica.Documento.f_bln_puedeEditar allows editing the document.
    ''' </summary>
    Public Sub s_inicializarControles()
        chb_mostrarSugeridos.Text = web.f_str_textoDesdeArchivoRecurso("res_controles", "soloSugeridos")
        chb_fechas.Text = web.f_str_textoDesdeArchivoRecurso("res_etiquetas_doc", "fechaCopia")
        chb_fechas.CssClass = "lbl"
        chb_fechas.Visible = False
        FechaCopia.Visible = False

        drp_check.ClearSelection()
        btiAceptar.Enabled = samm_logica.Documento.f_bln_puedeEditar(m_int_idDocumento)
    End Sub

    ''' <summary>
    ''' Looks for attributes already stored for this report with a checklist id above 0 and takes
    ''' the checklist of the first row. If that checklist is missing from the current list, for
    ''' example when only suggested lists 3 and 5 are shown and the stored one is 7, an item "#Modif
    ''' " plus its name with value 7 is appended so it can be selected. Without stored rows, the
    ''' selected checklist is bound with 0 and -1 in place of the equipment, document and report
    ''' ids.
    ''' </summary>
    Private Sub s_enlazarAtributos()
        Dim _dtt = capadatos.samm_datos.equ_equipoAtributo.f_dttequ_equipoAtributos(" id_reporteTecnico =" & a_int_idRegistro & " and id_pruebachecklist>0", "", "  [id_documento.ot], id_pruebaCheckList", web.f_str_empresaActual())
        If _dtt.Rows.Count > 0 Then
            m_int_idCheck = _dtt.Rows(0).Item("id_pruebaCheckList")
            If drp_check.Items.FindByValue(m_int_idCheck) Is Nothing Then
                drp_check.Items.Add(New ListItem("#Modif " & (New capadatos.samm_datos.cat_pruebaCheckList(m_int_idCheck, -1)).a_str_pruebaCheckList, m_int_idCheck))
            End If
            drp_check.SelectedValue = m_int_idCheck


            s_seleccionarListdeGrilla(m_int_idCheck)
            Exit Sub
        Else
            If drp_check.SelectedValue > 0 Then
                Dim _dtt2 = samm_logica.Equipo.f_dtt_atributosCheckList(drp_check.SelectedValue, web.f_str_empresaActual("cat_atributo"), 0, -1, -1, TriState.UseDefault)
                dtlDatos.DataKeyNames = New String() {"id"}
                dtlDatos.DataSource = _dtt2
                dtlDatos.DataBind()
            Else
                dtlDatos.DataSource = Nothing
                dtlDatos.DataBind()
            End If
        End If

    End Sub


    ''' <summary>
    ''' Each option of a multi-select attribute has its own stored row, matched through
    ''' id_opcionatributo in m_dtt_atributosEquipo. The caller must load that table first. The take
    ''' date and the detail text are written to every checked option's row. Rows to deactivate are
    ''' collected in _lista and handled after all options have been examined.
    ''' </summary>
    Private Sub s_guardarMultipleSeleccion(p_chb As CheckBoxList,
                                             p_int_idAtributo As Integer,
                                             p_dat_fechaTomaDato As Date,
                                            p_int_check As Integer,
                                           p_str_text As String)

        Dim _dtv As New DataView(m_dtt_atributosEquipo)
        Dim _lista As New ArrayList
        Dim _objeto As capadatos.samm_datos.equ_equipoAtributo

        For Each fila As ListItem In p_chb.Items
            _dtv.RowFilter = "id_opcionatributo=" & fila.Value

            ' Checked with no stored row inserts a new row. Checked with a stored row updates its
            ' date and text and makes it active again. Unchecked with a stored row deactivates it after the loop. Unchecked
            ' with none does nothing.
            If fila.Selected Then
                If _dtv.Count = 0 Then
                    _objeto = New capadatos.samm_datos.equ_equipoAtributo(0, web.f_int_usuarioActual())
                    _objeto.a_int_id_atributo = p_int_idAtributo
                    _objeto.a_int_id_equipo = m_int_idEquipo
                    _objeto.a_int_id_opcionAtributo = fila.Value
                    _objeto.a_dat_fecha_ff = p_dat_fechaTomaDato
                    _objeto.a_int_id_documento_ot = m_int_idDocumento
                    _objeto.a_int_id_pruebaCheckList = p_int_check
                    _objeto.a_int_id_reporteTecnico = a_int_idRegistro
                    _objeto.a_str_equipoAtributo = p_str_text
                    lbl_mensaje.Text += _objeto.f_strInsertar(web.f_str_licencia(True), web.f_str_empresaActual("equ_equipo"), Nothing)

                Else
                    _objeto = New capadatos.samm_datos.equ_equipoAtributo(_dtv.Item(0).Item("id"), web.f_int_usuarioActual())
                    _objeto.a_dat_fecha_ff = p_dat_fechaTomaDato
                    _objeto.a_str_equipoAtributo = p_str_text
                    _objeto.a_bol_active = True
                    lbl_mensaje.Text += _objeto.f_strActualizar(Nothing)
                End If
            Else
                If _dtv.Count > 0 Then
                    _lista.Add(_dtv.Item(0).Item("id"))
                End If
            End If

        Next
        For Each _int_valorBorrar As Integer In _lista
            _objeto = New capadatos.samm_datos.equ_equipoAtributo(_int_valorBorrar, web.f_int_usuarioActual())
            _objeto.a_bol_active = False
            lbl_mensaje.Text += _objeto.f_strActivar(Nothing)
        Next

    End Sub
    ''' <summary>
    ''' For each data row, decides whether it is a section header or an attribute and shows the
    ''' single editor that suits the attribute type. It fills that editor from the stored value, and
    ''' a DBNull value becomes an empty string.
    ''' </summary>
    Protected Sub dtlDatos_ItemDataBound(sender As Object, e As GridViewRowEventArgs) Handles dtlDatos.RowDataBound
        Dim _drp As DropDownList
        Dim _txt As TextBox

        Dim _txt_descList As TextBox
        Dim fec As samm_controles.controles_general_fechaAvanzada
        Dim fecTomado As samm_controles.controles_general_fechaAvanzada

        Dim _txt_largo As samm_controles.controles_general_textoAvanzado
        Dim _lbl_idAtributo As Label
        Dim _lbl_atributo As Label
        Dim _chb As CheckBoxList
        Dim _txtNumerico As TextBox

        If e.Row.RowType = DataControlRowType.DataRow Then
            Dim dataItem = e.Row.DataItem
            ' DBNull is detected by its type name. valorRecuperado then holds "" so the editors
            ' below get an empty value instead of failing on DBNull.
            Dim ocultar As Boolean = dataItem("valor").GetType().ToString().ToLower() = "system.dbnull"
            Dim valorRecuperado As String = IIf(ocultar, "", e.Row.DataItem("valor"))

            Dim rfvTexto As RequiredFieldValidator = CType(e.Row.FindControl("rfv_texto"), RequiredFieldValidator)
            _txt = CType(e.Row.FindControl("txtValor"), TextBox)
            _txt_descList = CType(e.Row.FindControl("txtDescList"), TextBox)
            _drp = CType(e.Row.FindControl("drpValor"), DropDownList)
            _chb = CType(e.Row.FindControl("chbValores"), CheckBoxList)
            _txtNumerico = CType(e.Row.FindControl("txtValorNumerico"), TextBox)
            fec = CType(e.Row.FindControl("fecValor"), samm_controles.controles_general_fechaAvanzada)
            fecTomado = CType(e.Row.FindControl("fecTomaDato"), samm_controles.controles_general_fechaAvanzada)


            Dim _row_seccion As System.Web.UI.HtmlControls.HtmlTableRow = CType(e.Row.FindControl("trSeccion"), System.Web.UI.HtmlControls.HtmlTableRow)
            Dim _td_nombreSeccionIzq As System.Web.UI.HtmlControls.HtmlTableCell = CType(e.Row.FindControl("tdIzq"), System.Web.UI.HtmlControls.HtmlTableCell)
            Dim _td_nombreSeccionDer As System.Web.UI.HtmlControls.HtmlTableCell = CType(e.Row.FindControl("tdDer"), System.Web.UI.HtmlControls.HtmlTableCell)
            _lbl_idAtributo = CType(e.Row.FindControl("lblIdAtributo"), Label)
            _lbl_atributo = CType(e.Row.FindControl("lbl_atributo"), Label)
            Dim _td_tomaDato As System.Web.UI.HtmlControls.HtmlTableCell = CType(e.Row.FindControl("td_tomaDato"), System.Web.UI.HtmlControls.HtmlTableCell)

            _txt_largo = CType(e.Row.FindControl("txt_largo"), samm_controles.controles_general_textoAvanzado)

            ' Rows not yet stored have a DBNull id and leave lblID empty.
            If e.Row.DataItem("id").GetType().ToString().ToLower() <> "system.dbnull" Then
                CType(e.Row.FindControl("lblID"), TextBox).Text = e.Row.DataItem("id")
            End If
            ' A row with no section id is a section heading. It spans both cells, shows no editor
            ' and hides its take-date cell.
            If e.Row.DataItem("cat_atributo_id_seccionAtributo").GetType().ToString() = "System.DBNull" Then
                'ES UNA SECCION
                _txt.Visible = False
                _txt_descList.Visible = False
                _txt_largo.Visible = False
                _drp.Visible = False
                _chb.Visible = False
                _txtNumerico.Visible = False
                fec.Visible = False

                _td_nombreSeccionIzq.ColSpan = 2
                _row_seccion.Visible = True
                _td_nombreSeccionIzq.Visible = True
                _td_nombreSeccionDer.Visible = False
                ' An empty attribute id marks the row as a section, and f_str_guardarDato skips
                ' rows with an empty lblIdAtributo.
                _lbl_idAtributo.Text = ""
                _td_tomaDato.Visible = False


            Else
                _lbl_idAtributo.Text = e.Row.DataItem("id_atributo")
                _lbl_atributo.Style("font-weight") = "normal"
                _row_seccion.Visible = False

                If e.Row.DataItem("fechaToma").GetType().ToString() <> "System.DBNull" Then
                    ' f_str_guardarDato stores 01/01/1900 when no take date is chosen, so only
                    ' later dates are shown. The string is converted to a Date for the comparison.
                    If e.Row.DataItem("fechaToma") > "01/01/1900" Then
                        fecTomado.FechaSeleccionada = e.Row.DataItem("fechaToma")
                    End If

                End If
                ' The Visible flags set in each case are read again by f_str_guardarDato to decide
                ' which value to store. A new type code must set them here in a way the save
                ' method understands.
                Select Case e.Row.DataItem("cat_atributo_id_tipoAtributo")
                    Case 3 'fecha
                        _txt_descList.Visible = False
                        _txt.Visible = False
                        _txt_largo.Visible = False
                        _drp.Visible = False
                        _chb.Visible = False
                        _txtNumerico.Visible = False
                        fec.Visible = True
                        ' FechaSeleccionada is passed ByRef to TryParse, so the parsed date is
                        ' copied back into the control, and the If body is empty because only that
                        ' side effect is used. On failure TryParse yields Date.MinValue, which is
                        ' also copied back.
                        If Date.TryParse(valorRecuperado, fec.FechaSeleccionada) Then

                        End If


                    Case 4, 9, 10 'tabla_equipo
                        _txt_descList.Visible = True
                        _txt_descList.Attributes.Add("placeholder", web.f_str_textoDesdeArchivoRecurso("res_etiquetas_doc", "ph_detalle"))
                        _txt_largo.Visible = False
                        _drp.Visible = True
                        _chb.Visible = False
                        _txtNumerico.Visible = False
                        fec.Visible = False
                        _txt.Visible = False

                        ' The options must be bound before SelectedValue is set. The dropdown
                        ' holds the stored option, and the free text goes into the detail box.
                        s_bindControl(e.Row.DataItem("id_atributo"), _drp)
                        _drp.SelectedValue = e.Row.DataItem("id_opcionatributo")
                        _txt_descList.Text = valorRecuperado
                    Case 5 'tabla_general
                        _txt_descList.Visible = True
                        _txt_descList.Attributes.Add("placeholder", web.f_str_textoDesdeArchivoRecurso("res_etiquetas_doc", "ph_detalle"))
                        _txt.Visible = False
                        _txt_largo.Visible = False
                        _drp.Visible = False
                        _chb.Visible = True
                        _txtNumerico.Visible = False
                        fec.Visible = False
                        ' The stored value is read as option ids joined by "||", optionally
                        ' followed by "&&" and detail text. For example, "4||9&&leak noted" puts
                        ' "leak noted" in the detail box. Split on "&" then leaves "4||9", which
                        ' checks options 4 and 9.
                        If valorRecuperado.Contains("&&") Then
                            _txt_descList.Text = Split(valorRecuperado, "&&", , CompareMethod.Text)(1)
                        End If
                        valorRecuperado = valorRecuperado.Split("&")(0)
                        s_bindControl(e.Row.DataItem("id_atributo"), _chb)
                        Dim aValores As String() = Split(valorRecuperado, "||", , CompareMethod.Text)

                        For it = 0 To aValores.Length - 1
                            If Not _chb.Items.FindByValue(aValores(it)) Is Nothing Then
                                _chb.Items.FindByValue(aValores(it)).Selected = True

                            End If
                        Next
                    Case 2 'Numero
                        ' The extender's ValidChars is set to the culture's decimal separator.
                        ' Both "," and "." in the stored value become that separator, so with a
                        ' "." culture "12,5" is shown as "12.5".
                        Dim ftbValor As AjaxControlToolkit.FilteredTextBoxExtender = CType(e.Row.FindControl("ftbValorNumerico"), AjaxControlToolkit.FilteredTextBoxExtender)

                        ftbValor.ValidChars = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.CurrencyDecimalSeparator
                        _txt.Visible = False
                        _txt_descList.Visible = False
                        _drp.Visible = False
                        _chb.Visible = False
                        _txt_largo.Visible = False
                        _txtNumerico.Visible = True
                        fec.Visible = False
                        _txtNumerico.Text = valorRecuperado.Replace(",", System.Globalization.CultureInfo.CurrentCulture.NumberFormat.CurrencyDecimalSeparator).Replace(".", System.Globalization.CultureInfo.CurrentCulture.NumberFormat.CurrencyDecimalSeparator)

                    Case 1 'Texto
                        _txt_largo.Visible = False
                        _txt.Visible = True
                        _txt_descList.Visible = False
                        _drp.Visible = False
                        _chb.Visible = False
                        _txtNumerico.Visible = False
                        fec.Visible = False
                        _txt.Text = valorRecuperado
                    ' The value is shown greyed and read-only. Its required validator is turned
                    ' off because the user never types it.
                    Case 8 'numeroAutoincrementable
                        _txt_largo.Visible = False
                        _txt.Visible = True
                        _txt.Style("background") = "rgb(200,200,200)"

                        _txt.Enabled = False
                        rfvTexto.Enabled = False
                        _txt.ReadOnly = True
                        _txt_descList.Visible = False
                        _drp.Visible = False
                        _chb.Visible = False
                        _txtNumerico.Visible = False
                        fec.Visible = False

                        _txt.Text = valorRecuperado
                    ' No editor is shown. On save only the ids and take date are assigned, and no
                    ' value field is set from an editor.
                    Case 7, 11 'archivo y multimedia
                        _txt_largo.Visible = False
                        _txt.Visible = False
                        _txt_descList.Visible = False
                        _drp.Visible = False
                        _chb.Visible = False
                        _txtNumerico.Visible = False
                        fec.Visible = False
                    ' The long-text control carries the value. The plain textbox stays hidden even
                    ' though it is switched to multiline here.
                    Case 6 'Largo
                        _txt_largo.Visible = True
                        _txt.Visible = False
                        _txt_descList.Visible = False
                        _txt.TextMode = TextBoxMode.MultiLine
                        _txt.CssClass = "txt_largo"
                        _drp.Visible = False
                        _chb.Visible = False
                        _txtNumerico.Visible = False
                        fec.Visible = False
                        _txt_largo.Texto = valorRecuperado
                    ' Unknown type codes fall back to the long-text editor.
                    Case Else
                        _txt.Visible = False
                        _txt_largo.Visible = True
                        _chb.Visible = False
                        _txt.Visible = False
                        _drp.Visible = False
                        _chb.Visible = False
                        _txtNumerico.Visible = False
                        fec.Visible = False

                End Select


            End If
        End If
    End Sub
    ''' <summary>
    ''' Options are bound in "orden" order with a "0" placeholder at index 0. f_str_guardarDato
    ''' turns a non-numeric selection into 0.
    ''' </summary>
    Public Sub s_bindControl(p_id_atributo As Integer, ByVal p_drp As DropDownList)
        p_drp.DataSource = capadatos.samm_datos.equ_opcionAtributo.f_dttequ_opcionAtributos("id_atributo=" & p_id_atributo, "orden", "id,opcionAtributo", web.f_str_empresaActual("opcionAtributo"))
        p_drp.DataTextField = "opcionatributo"
        p_drp.DataValueField = "id"


        p_drp.DataBind()
        p_drp.Items.Insert(0, New ListItem(Resources.res_controles.seleccioneLista, "0"))
    End Sub
    ''' <summary>
    ''' Unlike the dropdown overload, no placeholder item is added, because every item here is a
    ''' selectable option.
    ''' </summary>
    Public Sub s_bindControl(p_id_atributo As Integer, ByVal p_chb As CheckBoxList)
        p_chb.DataSource = capadatos.samm_datos.equ_opcionAtributo.f_dttequ_opcionAtributos("id_atributo=" & p_id_atributo, "orden", "id,opcionAtributo", web.f_str_empresaActual("opcionAtributo"))
        p_chb.DataValueField = "id"
        p_chb.DataTextField = "opcionatributo"
        p_chb.DataBind()
    End Sub


    ''' <summary>
    ''' Builds one equipment-attribute record from a grid row and inserts or updates it, returning
    ''' the data layer's message for the caller to append. Section rows, which have an empty
    ''' attribute id, are skipped and return "". Multi-select rows are handed to
    ''' s_guardarMultipleSeleccion, which writes its messages to the label itself and also leaves
    ''' the return value empty.
    ''' </summary>
    Public Function f_str_guardarDato(p_fila As GridViewRow, p_int_check As Integer) As String

        Dim _txt = CType(p_fila.FindControl("txtValor"), TextBox)

        Dim _txt_descList = CType(p_fila.FindControl("txtDescList"), TextBox)

        Dim _txt_largo = CType(p_fila.FindControl("txt_largo"), samm_controles.controles_general_textoAvanzado)

        Dim _drp = CType(p_fila.FindControl("drpValor"), DropDownList)
        Dim _chb As CheckBoxList = CType(p_fila.FindControl("chbValores"), CheckBoxList)

        Dim _txtNumero As TextBox = CType(p_fila.FindControl("txtValorNumerico"), TextBox)

        Dim lbl_idAtributo = CType(p_fila.FindControl("lblIdAtributo"), Label)

        Dim fec As samm_controles.controles_general_fechaAvanzada = CType(p_fila.FindControl("fecValor"), samm_controles.controles_general_fechaAvanzada)
        Dim fecTomaDato As samm_controles.controles_general_fechaAvanzada = CType(p_fila.FindControl("fecTomaDato"), samm_controles.controles_general_fechaAvanzada)

        Dim _objeto As capadatos.samm_datos.equ_equipoAtributo


        Dim _strMensaje As String = ""
        If lbl_idAtributo.Text <> "" Then


            ' With no date chosen, the picker's value is at or below the sentinel, so the record
            ' is stored with 01/01/1900. dtlDatos_ItemDataBound hides that date again when the row
            ' is reloaded.
            If fecTomaDato.FechaSeleccionada <= CDate("01/01/1900") Then
                fecTomaDato.FechaSeleccionada = CDate("01/01/1900")
            End If


            Dim _obj_idRegistroFila As Object = Nothing
            ' Keeps the DataKeys index in range. A row with no key, a DBNull key or an empty key
            ' is treated as a new record.
            If p_fila.RowIndex >= 0 AndAlso p_fila.RowIndex < dtlDatos.DataKeys.Count Then
                _obj_idRegistroFila = dtlDatos.DataKeys(p_fila.RowIndex).Value
            End If

            If _obj_idRegistroFila IsNot Nothing AndAlso Not IsDBNull(_obj_idRegistroFila) AndAlso CStr(_obj_idRegistroFila) <> "" Then
                _objeto = New capadatos.samm_datos.equ_equipoAtributo(CStr(_obj_idRegistroFila), web.f_int_usuarioActual())
            Else
                _objeto = New capadatos.samm_datos.equ_equipoAtributo(web.f_int_usuarioActual())
            End If


            _objeto.a_int_id_atributo = lbl_idAtributo.Text
            _objeto.a_int_id_equipo = m_int_idEquipo
            _objeto.a_int_id_documento_ot = m_int_idDocumento
            _objeto.a_int_id_reporteTecnico = a_int_idRegistro
            _objeto.a_int_id_pruebaCheckList = p_int_check
            _objeto.a_dat_fecha_ff = fecTomaDato.FechaSeleccionada
            ' These checks run in order and a later visible editor overwrites an earlier one. For
            ' types 4, 9 and 10 the dropdown supplies the option id and the detail box supplies
            ' the text.
            If _txt.Visible Then
                _objeto.a_str_equipoAtributo = _txt.Text
            End If

            If _txt_descList.Visible Then
                _objeto.a_str_equipoAtributo = _txt_descList.Text
            End If
            If _txt_largo.Visible Then
                _objeto.a_str_equipoAtributo = _txt_largo.Texto
            End If

            If _drp.Visible Then
                _objeto.a_int_id_opcionAtributo = IIf(IsNumeric(_drp.SelectedValue), _drp.SelectedValue, 0)
            End If

            If _txtNumero.Visible Then
                _objeto.a_str_equipoAtributo = _txtNumero.Text
            End If
            If fec.Visible Then
                _objeto.a_str_equipoAtributo = fec.FechaSeleccionada
            End If
            If _chb.Visible Then


                ' Loaded once per request for the first multi-select row and reused by later rows.
                ' The filter uses report, equipment and checklist and does not test active, so
                ' inactive rows are found and can be reactivated.
                If m_dtt_atributosEquipo Is Nothing Then
                    m_dtt_atributosEquipo = capadatos.samm_datos.equ_equipoAtributo.f_dttequ_equipoAtributos("id_reporteTecnico=" & a_int_idRegistro & " and id_equipo=" & m_int_idEquipo & " and id_pruebaCheckList=" & p_int_check, "", "id,id_opcionatributo", web.f_str_empresaActual("equ_equipo"))

                End If

                s_guardarMultipleSeleccion(_chb, lbl_idAtributo.Text, fecTomaDato.FechaSeleccionada, p_int_check, _txt_descList.Text)

            Else
                ' A record built without a stored key has id 0 and is inserted. A record loaded by
                ' its key is updated.
                If _objeto.a_int_id = 0 Then
                    _strMensaje = _objeto.f_strInsertar(web.f_str_licencia(True), web.f_str_empresaActual("equ_equipoAtributo"), Nothing)
                Else
                    _strMensaje = _objeto.f_strActualizar(Nothing)
                End If
            End If

            ' Resets the picker after saving so the sentinel date is not shown to the user.
            If fecTomaDato.FechaSeleccionada <= CDate("01/01/1900") Then
                fecTomaDato.FechaSeleccionada = Nothing
            End If
        End If

        Return _strMensaje

    End Function

    ''' <summary>
    ''' Returns every checklist, and appends the resource text "sugerido" in parentheses to the name
    ''' of each one linked to the equipment's catalog. For example, with lists 1 "A" and 2 "B" and
    ''' only 2 suggested, list 2 is shown as "B (…) " with the resource text inside the parentheses.
    ''' </summary>
    Private Function f_dtt_checkTodos() As DataTable

        Dim _dttTodos As DataTable = capadatos.samm_datos.cat_pruebaCheckList.f_dttcat_pruebaCheckListes("", "", "id,pruebaCheckList as lista", web.f_str_empresaActual("cat_pruebaCheckList"))
        Dim _dttSugeridos As DataTable = capadatos.samm_datos.cat_catalogo_equipo_pruebaCheckList.f_dttcat_catalogo_equipo_pruebaCheckListes("active=1 and [id_catalogo.equipo]=" & New capadatos.samm_datos.equ_equipo(m_int_idEquipo, web.f_int_usuarioActual()).a_int_id_catalogo_equipo, "", "id_pruebaCheckList as id_lista", web.f_str_empresaActual("equ_equipo"))
        For Each fila_sugerida As DataRow In _dttSugeridos.Rows
            For Each fila_check As DataRow In _dttTodos.Rows
                If fila_check("id") = fila_sugerida("id_lista") Then
                    fila_check("lista") &= " (" & web.f_str_textoDesdeArchivoRecurso("res_controles", "sugerido") & ") "
                End If
            Next
        Next
        Return _dttTodos

    End Function
    ''' <summary>
    ''' Returns the active checklists linked to the equipment's catalog. The columns are aliased to
    ''' id and lista so the dropdown binds the same way for this source and for f_dtt_checkTodos.
    ''' </summary>
    Private Function f_dtt_checkSugeridos() As DataTable

        Dim _dtt As DataTable = capadatos.samm_datos.cat_catalogo_equipo_pruebaCheckList.f_dttcat_catalogo_equipo_pruebaCheckListes("active=1 and [id_catalogo.equipo]=" & New capadatos.samm_datos.equ_equipo(m_int_idEquipo, web.f_int_usuarioActual()).a_int_id_catalogo_equipo, "", "id_pruebaCheckList as id,cat_pruebaCheckList_pruebaCheckList as lista", web.f_str_empresaActual("cat_catalogo.equipo"))
        Return _dtt

    End Function
    ''' <summary>
    ''' Shows suggested checklists when the equipment's catalog has any and falls back to the full
    ''' list otherwise. The chosen mode is reflected in chb_mostrarSugeridos.
    ''' </summary>
    Private Sub s_enlazarListas()
        Dim _dtt As DataTable = f_dtt_checkSugeridos()
        If _dtt.Rows.Count = 0 Then
            s_mostrarTodos()
        Else
            s_mostrarSugeridos()
        End If
    End Sub
    ''' <summary>
    ''' Rebinding clears the earlier items. The "0" placeholder is then inserted and selected so no
    ''' checklist is preselected.
    ''' </summary>
    Private Sub s_mostrarTodos()
        chb_mostrarSugeridos.Checked = False
        drp_check.ClearSelection()

        drp_check.DataSource = f_dtt_checkTodos()
        drp_check.DataBind()
        drp_check.Items.Insert(0, New ListItem(Resources.res_controles.seleccione, "0"))
        drp_check.SelectedValue = "0"
    End Sub
    ''' <summary>
    ''' Same reset as s_mostrarTodos, but only with the catalog's suggested checklists.
    ''' </summary>
    Private Sub s_mostrarSugeridos()
        chb_mostrarSugeridos.Checked = True
        drp_check.ClearSelection()

        drp_check.DataSource = f_dtt_checkSugeridos()
        drp_check.DataBind()
        drp_check.Items.Insert(0, New ListItem(Resources.res_controles.seleccione, "0"))
        drp_check.SelectedValue = "0"
    End Sub
    ''' <summary>
    ''' Toggling the checkbox reloads the dropdown and resets the selection to the placeholder. The
    ''' grid is not rebound here.
    ''' </summary>
    Protected Sub chb_mostrarSugeridos_CheckedChanged(sender As Object, e As EventArgs) Handles chb_mostrarSugeridos.CheckedChanged
        If chb_mostrarSugeridos.Checked Then
            s_mostrarSugeridos()
        Else
            s_mostrarTodos()
        End If
    End Sub

#End Region


#Region "Atributos Privados"

    ''' <summary>
    ''' Stored option rows for multi-select attributes. It is a plain field, so it starts as Nothing
    ''' on each request until f_str_guardarDato fills it.
    ''' </summary>
    Private m_dtt_atributosEquipo As DataTable


#End Region



End Class
