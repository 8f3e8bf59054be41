' Edits the mail sender attached to one mail-sending record, whose id arrives through s_enlazar
' and is kept in a_int_idRegistro. s_inicializar reads that record's id_remitenteCorreo into view
' state, which every button handler then relies on: 0 means no sender is linked, so saving inserts
' a new sender and links it, while a positive id means saving updates the linked sender in place.
' Deleting deactivates the sender and resets the link to 0. Errors from the data objects come back
' as strings and are shown through s_manejarMensajeError.
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports samm_logica.Aplicacion
Imports capadatos.samm_datos
Imports samm_web

Public Class controles_gen_inc_remitenteCorreo
    Inherits Componente

    Protected WithEvents imb_eliminarRemitente As Global.controles.BotonImagen
    Protected WithEvents imb_archivosRemitente As Global.controles.BotonImagen
    Protected WithEvents lbl_correoServidor As Global.System.Web.UI.WebControls.Label
    Protected WithEvents txt_correoServidor As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents rfv_correoServidor As Global.System.Web.UI.WebControls.RequiredFieldValidator
    Protected WithEvents lbl_correoRemitente As Global.System.Web.UI.WebControls.Label
    Protected WithEvents txt_correoRemitente As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents rfv_correoRemitente As Global.System.Web.UI.WebControls.RequiredFieldValidator
    Protected WithEvents lbl_correoCertificado As Global.System.Web.UI.WebControls.Label
    Protected WithEvents rbl_correoCertificado As Global.System.Web.UI.WebControls.RadioButtonList
    Protected WithEvents rfv_correoCertificado As Global.System.Web.UI.WebControls.RequiredFieldValidator
    Protected WithEvents lbl_correoPuerto As Global.System.Web.UI.WebControls.Label
    Protected WithEvents txt_correoPuerto As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents rfv_correoPuerto As Global.System.Web.UI.WebControls.RequiredFieldValidator
    Protected WithEvents lbl_correoCredenciales As Global.System.Web.UI.WebControls.Label
    Protected WithEvents txt_correoCredenciales As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents lbl_correoEsGSuite As Global.System.Web.UI.WebControls.Label
    Protected WithEvents rbl_correoEsGSuite As Global.System.Web.UI.WebControls.RadioButtonList
    Protected WithEvents rfv_correroEsGSuite As Global.System.Web.UI.WebControls.RequiredFieldValidator
    Protected WithEvents lbl_correoCuentaCertificado As Global.System.Web.UI.WebControls.Label
    Protected WithEvents txt_correoCuentaCertificado As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents lbl_correoArchivoCertificado As Global.System.Web.UI.WebControls.Label
    Protected WithEvents txt_correoArchivoCertificado As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents btn_guardar As Global.controles.BotonImagen
    Protected WithEvents lblMensaje As Global.System.Web.UI.WebControls.Label

    ''' <summary>
    ''' Kept in ViewState so the linked sender id survives postbacks. Before anything is stored, the
    ''' lookup yields Nothing, which VB converts to 0 for an Integer, so an unset id reads as "no
    ''' sender linked".
    ''' </summary>
    Public Property a_int_idRemitenteCorreo As Integer
        Get
            Return ViewState("a_int_idRemitenteCorreo")
        End Get
        Set(value As Integer)
            ViewState("a_int_idRemitenteCorreo") = value
        End Set
    End Property

    ''' <summary>
    ''' Both branches build a gen_remitenteCorreo from the form fields. Only the insert branch links
    ''' the new sender to the record and reloads the form.
    ''' </summary>
    Protected Sub btn_guardar_Click(sender As Object, e As ImageClickEventArgs) Handles btn_guardar.Click
        Dim l_obj_remitente As gen_remitenteCorreo
        Dim l_obj_envioCorreo As gen_envioCorreo
        Dim l_str_error As String = String.Empty

        If a_int_idRemitenteCorreo = 0 Then ' INSERTAR
            l_obj_remitente = New gen_remitenteCorreo(web.f_int_usuarioActual)
        Else ' ACTUALIZAR
            l_obj_remitente = New gen_remitenteCorreo(Me.a_int_idRemitenteCorreo, web.f_int_usuarioActual)
        End If

        l_obj_remitente.a_str_credenciales = txt_correoCredenciales.Text
        l_obj_remitente.a_str_puerto = txt_correoPuerto.Text
        l_obj_remitente.a_str_remitenteCorreo = txt_correoRemitente.Text
        l_obj_remitente.a_str_servidor = txt_correoServidor.Text
        ' The radio lists carry the values 1 and 0 (see s_inicializar), which VB converts to True
        ' and False for these Boolean properties.
        l_obj_remitente.a_bol_certificado = rbl_correoCertificado.SelectedValue
        l_obj_remitente.a_bol_esGSuite = rbl_correoEsGSuite.SelectedValue
        l_obj_remitente.a_str_cuentaCertificado = txt_correoCuentaCertificado.Text
        l_obj_remitente.a_str_archivoCertificado = txt_correoArchivoCertificado.Text

        If a_int_idRemitenteCorreo = 0 Then
            l_str_error = l_obj_remitente.f_strInsertar(web.f_str_licencia, web.f_str_empresaActual)
            ' The link is written only when the insert reported no error and produced a positive
            ' id. If the insert fails, the record keeps its old link, here 0.
            If String.IsNullOrEmpty(l_str_error) AndAlso l_obj_remitente.a_int_id > 0 Then
                ' Points the mail-sending record at the newly created sender. s_inicializar then
                ' reads the id back, so the next save of the form updates instead of inserting
                ' again.
                l_obj_envioCorreo = New gen_envioCorreo(Me.a_int_idRegistro, web.f_int_usuarioActual)
                l_obj_envioCorreo.a_int_id_remitenteCorreo = l_obj_remitente.a_int_id

                l_str_error = l_obj_envioCorreo.f_strActualizar
                If String.IsNullOrEmpty(l_str_error) Then
                    s_inicializar()
                End If
            End If
        Else
            ' An update leaves the link unchanged and does not reload the form, so the fields keep
            ' what the user typed.
            l_str_error = l_obj_remitente.f_strActualizar
        End If

        ' On success this does nothing. After an insert or delete, s_inicializar has already
        ' cleared the label; after an update, any earlier text stays.
        s_manejarMensajeError(l_str_error)
    End Sub

    ''' <summary>
    ''' Deletion is a deactivation followed by unlinking. The unlink runs only if deactivation
    ''' succeeded, so a failure leaves the record still pointing at the still-active sender.
    ''' </summary>
    Protected Sub imb_eliminarRemitente_Click(sender As Object, e As ImageClickEventArgs) Handles imb_eliminarRemitente.Click
        Dim l_str_error As String = String.Empty
        Dim l_obj_remitente As gen_remitenteCorreo
        Dim l_obj_envio As gen_envioCorreo

        l_obj_remitente = New gen_remitenteCorreo(Me.a_int_idRemitenteCorreo, web.f_int_usuarioActual)
        l_obj_remitente.a_bol_active = False
        l_str_error = l_obj_remitente.f_strActivar

        If String.IsNullOrEmpty(l_str_error) Then
            l_obj_envio = New gen_envioCorreo(Me.a_int_idRegistro, web.f_int_usuarioActual)
            ' Setting the link to 0 makes s_inicializar take the empty-form branch, which clears
            ' the fields and hides both sender buttons.
            l_obj_envio.a_int_id_remitenteCorreo = 0

            l_str_error = l_obj_envio.f_strActualizar()
            If String.IsNullOrEmpty(l_str_error) Then
                s_inicializar()
            End If
        End If

        s_manejarMensajeError(l_str_error)
    End Sub

    ''' <summary>
    ''' Opens the file-attachment popup for the current sender. For example, sender 7 produces
    ''' '&amp;t=arc&amp;tab=gen_remitenteCorreo&amp;id=7' as the last argument of
    ''' popup_ventanaNuevo.
    ''' </summary>
    Protected Sub imb_archivosRemitente_Click(sender As Object, e As ImageClickEventArgs) Handles imb_archivosRemitente.Click
        Dim l_str_tabla As String = "gen_remitenteCorreo"
        Dim l_str_script As String = "popup_ventanaNuevo('-','' ,'' ,'' ,'&t=arc&tab={0}&id={1}');"

        ' The script is registered as a startup script, so it runs in the browser after this
        ' postback finishes rendering.
        ScriptManager.RegisterStartupScript(Page, GetType(Page), "", String.Format(l_str_script, l_str_tabla, Me.a_int_idRemitenteCorreo), True)
    End Sub

    ''' <summary>
    ''' The caller passes the mail-sending record id. Labels and tooltips come from the
    ''' res_etiquetas_gen resource, and s_inicializar then loads the linked sender.
    ''' </summary>
    Public Overrides Sub s_enlazar(ByVal p_id As Integer)
        ' Must be set before s_inicializar, which queries by this id.
        Me.a_int_idRegistro = p_id

        lbl_correoServidor.Text = web.f_str_textoDesdeArchivoRecurso("res_etiquetas_gen", "correoServidor")
        lbl_correoRemitente.Text = web.f_str_textoDesdeArchivoRecurso("res_etiquetas_gen", "correoRemitente")
        lbl_correoCertificado.Text = web.f_str_textoDesdeArchivoRecurso("res_etiquetas_gen", "correoCertificado")
        lbl_correoPuerto.Text = web.f_str_textoDesdeArchivoRecurso("res_etiquetas_gen", "correoPuerto")
        lbl_correoCredenciales.Text = web.f_str_textoDesdeArchivoRecurso("res_etiquetas_gen", "correoCredenciales")
        lbl_correoEsGSuite.Text = web.f_str_textoDesdeArchivoRecurso("res_etiquetas_gen", "correoEsGSuite")
        lbl_correoCuentaCertificado.Text = web.f_str_textoDesdeArchivoRecurso("res_etiquetas_gen", "correoCuentaCertificado")
        lbl_correoArchivoCertificado.Text = web.f_str_textoDesdeArchivoRecurso("res_etiquetas_gen", "correoArchivoCertificado")

        imb_archivosRemitente.ToolTip = web.f_str_textoDesdeArchivoRecurso("res_etiquetas_gen", "correoCargarArchivosToolTip")
        imb_eliminarRemitente.ToolTip = web.f_str_textoDesdeArchivoRecurso("res_etiquetas_gen", "correoEliminarToolTip")

        txt_correoArchivoCertificado.ToolTip = web.f_str_textoDesdeArchivoRecurso("res_etiquetas_gen", "correoArchivoCertificadoToolTip")

        s_inicializar()
    End Sub

    ''' <summary>
    ''' Reloads the form from the database. It is also called after a successful insert or delete so
    ''' that the view state id and the visible buttons match the stored link.
    ''' </summary>
    Sub s_inicializar()
        Dim l_dtt_datos As DataTable

        ' Selects only id_remitenteCorreo of the record whose id is a_int_idRegistro, filtered to
        ' the current company.
        l_dtt_datos = gen_envioCorreo.f_dttgen_envioCorreos("id = " & Me.a_int_idRegistro, "", "id_remitenteCorreo", web.f_str_empresaActual)
        ' Reads the first row, so the record must exist for the current company. A 0 here means no
        ' sender is linked.
        Me.a_int_idRemitenteCorreo = l_dtt_datos.Rows(0)("id_remitenteCorreo")

        If a_int_idRemitenteCorreo > 0 Then
            Dim l_obj_remitente As New gen_remitenteCorreo(Me.a_int_idRemitenteCorreo, web.f_int_usuarioActual)

            txt_correoCredenciales.Text = l_obj_remitente.a_str_credenciales
            txt_correoPuerto.Text = l_obj_remitente.a_str_puerto
            txt_correoRemitente.Text = l_obj_remitente.a_str_remitenteCorreo
            txt_correoServidor.Text = l_obj_remitente.a_str_servidor
            ' Maps the stored Booleans back to the list values 1 and 0 that the save handler
            ' converts.
            rbl_correoCertificado.SelectedValue = IIf(l_obj_remitente.a_bol_certificado, 1, 0)
            rbl_correoEsGSuite.SelectedValue = IIf(l_obj_remitente.a_bol_esGSuite, 1, 0)
            txt_correoCuentaCertificado.Text = l_obj_remitente.a_str_cuentaCertificado
            txt_correoArchivoCertificado.Text = l_obj_remitente.a_str_archivoCertificado

            imb_eliminarRemitente.Visible = True
            imb_archivosRemitente.Visible = True
        Else
            ' With no linked sender, the form is emptied and the delete and files buttons are
            ' hidden, since neither has a sender id to act on.
            s_limpiarCampos()
        End If

        ' Clears any earlier message. After an insert or delete, this runs before
        ' s_manejarMensajeError, which leaves the label empty on success.
        lblMensaje.Text = String.Empty
    End Sub

    ''' <summary>
    ''' Writes the message only when there is one, so a successful call never overwrites the label.
    ''' </summary>
    Sub s_manejarMensajeError(ByVal p_str_mensaje As String)
        If Not String.IsNullOrEmpty(p_str_mensaje) Then
            lblMensaje.Text = p_str_mensaje
        End If
    End Sub

    Sub s_limpiarCampos()
        txt_correoCredenciales.Text = String.Empty
        txt_correoPuerto.Text = String.Empty
        txt_correoRemitente.Text = String.Empty
        txt_correoServidor.Text = String.Empty
        ' Assigning Nothing leaves neither radio option selected. The required validators then
        ' keep the user from saving until one is chosen.
        rbl_correoCertificado.SelectedValue = Nothing
        rbl_correoEsGSuite.SelectedValue = Nothing
        txt_correoCuentaCertificado.Text = String.Empty
        txt_correoArchivoCertificado.Text = String.Empty

        imb_eliminarRemitente.Visible = False
        imb_archivosRemitente.Visible = False
    End Sub
End Class
