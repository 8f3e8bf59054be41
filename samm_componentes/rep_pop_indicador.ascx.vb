' Shows a popup form that either edits a report indicator record or asks to confirm its removal,
' depending on a pipe-separated parameter of the form mode|recordId|reportId.
' s_establecerParametro parses that parameter, resets the form and then either fills the fields or
' switches to the confirmation view. The same save button then calls s_guardar or s_eliminar. On
' success, each raises OnAceptar with the command name "campoReporte", so the host can react. The
' parameter lives both in the popup object and in ViewState, and Page_Load rebuilds the form from
' it on a postback.
Imports capadatos.samm_datos
Imports samm_web
Imports System.Web.UI.WebControls


Partial Class controles_rep_pop_indicador
    Inherits Componente

#Region "propiedades"
    ''' <summary>
    ''' Kept in ViewState so the last parameter survives postbacks; Page_Load treats an empty value
    ''' as the signal to reinitialise.
    ''' </summary>
    Public Property a_str_parametro() As String
        Get
            Return ViewState("a_str_parametro")
        End Get
        Set(ByVal Value As String)
            ViewState("a_str_parametro") = Value
        End Set
    End Property
#End Region

#Region "metodos de Componente"
    ''' <summary>
    ''' The controls are reset before the mode branch, because the delete view hides fields that a
    ''' later edit call must show again.
    ''' </summary>
    Public Overrides Sub s_establecerParametro(ByVal p_str As String)
        a_obj_pop.a_str_parametro = p_str
        s_inicializarControles()
        ' The second field is the record id; 0 means a new record. For example, "n|0|7" creates a
        ' record for report 7.
        a_int_idRegistro = CInt(p_str.Split("|")(1))
        a_str_parametro = p_str
        ' Only "n" selects the editable form; any other first field, such as in "x|12|7", shows
        ' the delete confirmation.
        If p_str.Split("|")(0) = "n" Then
            s_enlazarCampos(p_str)
        Else
            s_enlazarEliminar()
        End If
    End Sub
#End Region

#Region "metodos dela pagina"

    ''' <summary>
    ''' A non-empty string returned by the data layer is shown as the error, and the host is
    ''' notified only when it comes back empty.
    ''' </summary>
    Private Sub s_guardar()
        lbl_mensaje.Text = ""
        Dim m_rep_indicador As rep_indicador = Nothing
        'si es nuevo objeto registro
        If a_int_idRegistro = 0 Then
            m_rep_indicador = New rep_indicador(f_int_usuarioActual)
        Else
            m_rep_indicador = New rep_indicador(a_int_idRegistro, f_int_usuarioActual)
        End If

        With m_rep_indicador
            .a_str_indicador = txt_indicador.Text
            .a_str_indicador_codigo = txt_indicadorcodigo.Text
            .a_str_titulo = Txt_titulo.Text
            .a_str_descripcion = txt_descripcion.Text
            .a_str_cabecera = Txt_cabecera.Text
            ' The report id is taken from the third field of the popup parameter, not from the
            ' record.
            .a_int_id_reporte = a_obj_pop.a_str_parametro.Split("|")(2)

            If a_int_idRegistro = 0 Then
                lbl_mensaje.Text = .f_strInsertar(f_str_licencia(True), f_str_empresaActual, Nothing)
            Else
                lbl_mensaje.Text = .f_strActualizar(Nothing)
            End If
        End With

        ' An empty message after insert or update means success, so the popup closes through the
        ' base class with the argument "aceptarConfirmar".
        If lbl_mensaje.Text = "" Then
            MyBase.OnAceptar(Me, New CommandEventArgs("campoReporte", "aceptarConfirmar"))
        End If
    End Sub

    ''' <summary>
    ''' Removal only marks the record inactive through f_strActivar, using the id stored by
    ''' s_establecerParametro.
    ''' </summary>
    Private Sub s_eliminar()
        lbl_mensaje.Text = ""
        Dim m_rep_indicador As rep_indicador = New rep_indicador(a_int_idRegistro, f_int_usuarioActual)

        With m_rep_indicador
            .a_bol_active = False
            lbl_mensaje.Text = .f_strActivar(Nothing)

        End With

        If lbl_mensaje.Text = "" Then
            MyBase.OnAceptar(Me, New CommandEventArgs("campoReporte", "eliminar"))
        End If
    End Sub

    ''' <summary>
    ''' Hides every input and its label and shows the confirmation text from the message resource
    ''' instead.
    ''' </summary>
    Private Sub s_enlazarEliminar()
        lbl_mensaje.Text = f_str_textoDesdeArchivoRecurso("res_mensajes", "confirmarEliminacion")
        lbl_descripcion.Visible = False
        lbl_indicadorcodigo.Visible = False
        lbl_indicador.Visible = False
        txt_indicador.Visible = False
        txt_indicadorcodigo.Visible = False
        txt_descripcion.Visible = False
        Txt_titulo.Visible = False
        Lbl_titulo.Visible = False
        Txt_cabecera.Visible = False
        Lbl_cabecera.Visible = False
        ' Turns off validation so that validators on the hidden fields cannot block the
        ' confirmation click.
        bti_guardar.CausesValidation = False
    End Sub

    ''' <summary>
    ''' Loads the record by the id in the parameter, passing -1 as the user, and copies its values
    ''' into the text boxes.
    ''' </summary>
    Private Sub s_enlazarCampos(ByVal p_str As String)
        Dim m_rep_indicador As New rep_indicador(CInt(p_str.Split("|")(1)), -1)

        With m_rep_indicador
            txt_indicador.Text = .a_str_indicador
            txt_indicadorcodigo.Text = .a_str_indicador_codigo
            txt_descripcion.Text = .a_str_descripcion
            Txt_titulo.Text = .a_str_titulo
            Txt_cabecera.Text = .a_str_cabecera

        End With
    End Sub

    Private Sub s_inicializarControles()
        ' A label whose text holds "file,key" is replaced by that resource entry. Once replaced,
        ' the text normally has no comma, so later calls leave it unchanged.
        If lbl_indicador.Text.Contains(",") Then
            lbl_indicador.Text = f_str_textoDesdeArchivoRecurso(lbl_indicador.Text.Split(",")(0), lbl_indicador.Text.Split(",")(1))
        End If

        If lbl_indicadorcodigo.Text.Contains(",") Then
            lbl_indicadorcodigo.Text = f_str_textoDesdeArchivoRecurso(lbl_indicadorcodigo.Text.Split(",")(0), lbl_indicadorcodigo.Text.Split(",")(1))
        End If

        If lbl_descripcion.Text.Contains(",") Then
            lbl_descripcion.Text = f_str_textoDesdeArchivoRecurso(lbl_descripcion.Text.Split(",")(0), lbl_descripcion.Text.Split(",")(1))
        End If

        If Lbl_titulo.Text.Contains(",") Then
            Lbl_titulo.Text = f_str_textoDesdeArchivoRecurso(Lbl_titulo.Text.Split(",")(0), Lbl_titulo.Text.Split(",")(1))
        End If

        If Lbl_cabecera.Text.Contains(",") Then
            Lbl_cabecera.Text = f_str_textoDesdeArchivoRecurso(Lbl_cabecera.Text.Split(",")(0), Lbl_cabecera.Text.Split(",")(1))
        End If


        ' Restores visibility and validation that s_enlazarEliminar may have turned off on an
        ' earlier call.
        lbl_descripcion.Visible = True
        lbl_indicadorcodigo.Visible = True
        lbl_indicador.Visible = True
        Lbl_titulo.Visible = True
        Lbl_cabecera.Visible = True
        txt_indicador.Visible = True
        txt_indicadorcodigo.Visible = True
        txt_descripcion.Visible = True
        Txt_titulo.Visible = True
        Txt_cabecera.Visible = True

        bti_guardar.CausesValidation = True
        lbl_mensaje.Text = ""
    End Sub
#End Region


#Region "metodos de los controles"

    ''' <summary>
    ''' The mode is read again from the popup parameter, so the button saves in edit mode and
    ''' deactivates otherwise.
    ''' </summary>
    Protected Sub bti_guardar_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles bti_guardar.Click
        If a_obj_pop.a_str_parametro.Split("|")(0) = "n" Then
            s_guardar()
        Else
            s_eliminar()
        End If
    End Sub

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Load runs before the button's click handler, so on a postback with no stored parameter
        ' the form is rebuilt first and a_int_idRegistro is set before saving.
        If Page.IsPostBack Then
            If a_str_parametro = "" Then
                s_establecerParametro(a_obj_pop.a_str_parametro)
            End If
        End If
    End Sub
#End Region
End Class
