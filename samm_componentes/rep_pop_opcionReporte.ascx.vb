' Shows a popup form that edits a report option or confirms its removal, driven by a parameter of
' the form mode|recordId|reportId. s_establecerParametro stores that parameter in the popup object
' and in ViewState, resets labels and visibility, then either loads the record into the fields or
' shows the confirmation text. The save button reads the mode from ViewState and calls s_guardar
' or s_eliminar, and each notifies the host through OnAceptar only when the data layer returns an
' empty message.
Imports capadatos.samm_datos
Imports samm_web
Imports capadatos
Imports System.Data.Common
Imports System.Web.UI.WebControls

Partial Class controles_rep_pop_opcionReporte
    Inherits Componente

#Region "propiedades"
    ''' <summary>
    ''' An empty value on postback makes Page_Load rebuild the form from the popup parameter.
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
    ''' The id in the second field drives both the load and the later choice between insert (0) and
    ''' update.
    ''' </summary>
    Public Overrides Sub s_establecerParametro(ByVal p_str As String)
        a_obj_pop.a_str_parametro = p_str
        s_inicializarControles()
        a_int_idRegistro = CInt(p_str.Split("|")(1))
        a_str_parametro = p_str
        If p_str.Split("|")(0) = "n" Then
            s_enlazarCampos(p_str)
        Else
            s_enlazarEliminar()
        End If
    End Sub
#End Region

    ''' <summary>
    ''' Hides the inputs, including the default choice list, and disables validation so the delete
    ''' confirmation can post back.
    ''' </summary>
    Private Sub s_enlazarEliminar()
        lbl_mensaje.Text = f_str_textoDesdeArchivoRecurso("res_mensajes", "confirmarEliminacion")
        lbl_opcionReporte.Visible = False
        lbl_opcionCodigo.Visible = False
        lbl_defecto.Visible = False
        rbl_defecto.Visible = False
        txt_opcionReporte.Visible = False
        txt_opcionCodigo.Visible = False
        bti_guardar.CausesValidation = False
    End Sub


    ''' <summary>
    ''' The record's boolean default flag is shown in the radio list as "1" for true and "0" for
    ''' false.
    ''' </summary>
    Private Sub s_enlazarCampos(ByVal p_str As String)
        Dim m_rep_opcionReporte As New rep_opcionReporte(CInt(p_str.Split("|")(1)), f_int_usuarioActual)

        With m_rep_opcionReporte
            txt_opcionReporte.Text = .a_str_opcionReporte
            txt_opcionCodigo.Text = .a_str_opcionReporte_codigo
            rbl_defecto.SelectedValue = CStr(IIf(.a_bol_defecto, 1, 0))
        End With
    End Sub

    ''' <summary>
    ''' Any caption written as "file,key" is replaced by that resource text. Labels without a comma
    ''' are left as they are.
    ''' </summary>
    Private Sub s_inicializarControles()
        If lbl_opcionReporte.Text.Contains(",") Then
            lbl_opcionReporte.Text = f_str_textoDesdeArchivoRecurso(lbl_opcionReporte.Text.Split(",")(0), lbl_opcionReporte.Text.Split(",")(1))
        End If

        If lbl_opcionCodigo.Text.Contains(",") Then
            lbl_opcionCodigo.Text = f_str_textoDesdeArchivoRecurso(lbl_opcionCodigo.Text.Split(",")(0), lbl_opcionCodigo.Text.Split(",")(1))
        End If

        If lbl_defecto.Text.Contains(",") Then
            lbl_defecto.Text = f_str_textoDesdeArchivoRecurso(lbl_defecto.Text.Split(",")(0), lbl_defecto.Text.Split(",")(1))
        End If

        lbl_mensaje.Text = ""
        With rbl_defecto
            ' Only the first item is checked, and then both items are translated; the list must
            ' hold at least two items.
            If .Items(0).Text.Contains(",") Then
                .Items(0).Text = f_str_textoDesdeArchivoRecurso(.Items(0).Text.Split(",")(0), .Items(0).Text.Split(",")(1))
                .Items(1).Text = f_str_textoDesdeArchivoRecurso(.Items(1).Text.Split(",")(0), .Items(1).Text.Split(",")(1))
            End If
        End With



        ' Makes everything visible again in case a previous delete view hid it.
        lbl_opcionReporte.Visible = True
        lbl_opcionCodigo.Visible = True
        lbl_defecto.Visible = True
        rbl_defecto.Visible = True
        txt_opcionReporte.Visible = True
        txt_opcionCodigo.Visible = True
        bti_guardar.CausesValidation = True
    End Sub

#Region "metodos dela pagina"
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If Page.IsPostBack Then
            ' Rebuilds the state before the click handler runs if ViewState lost the parameter.
            If a_str_parametro = "" Then
                s_establecerParametro(a_obj_pop.a_str_parametro)
            End If
        End If
    End Sub

    ''' <summary>
    ''' An id of 0 creates a new option for the report in the third parameter field; any other id
    ''' updates that record.
    ''' </summary>
    Private Sub s_guardar()
        lbl_mensaje.Text = ""
        Dim m_rep_opcionReporte As rep_opcionReporte = Nothing
        'si es nuevo objeto registro
        If a_int_idRegistro = 0 Then
            m_rep_opcionReporte = New rep_opcionReporte(f_int_usuarioActual)
        Else
            m_rep_opcionReporte = New rep_opcionReporte(a_int_idRegistro, f_int_usuarioActual)
        End If

        With m_rep_opcionReporte
            ' The selected value "1" becomes true, and any other numeric value becomes false.
            .a_bol_defecto = (CDbl(rbl_defecto.SelectedValue) = 1)
            .a_str_opcionReporte = txt_opcionReporte.Text
            .a_str_opcionReporte_codigo = txt_opcionCodigo.Text
            .a_int_id_reporte = CInt(a_obj_pop.a_str_parametro.Split("|")(2))
            If a_int_idRegistro = 0 Then
                lbl_mensaje.Text = .f_strInsertar(f_str_licencia(True), f_str_empresaActual, Nothing)
            Else
                lbl_mensaje.Text = .f_strActualizar(Nothing)
            End If
        End With

        ' Success is signalled by an empty message, which closes the popup with
        ' "aceptarConfirmar".
        If lbl_mensaje.Text = "" Then
            MyBase.OnAceptar(Me, New CommandEventArgs("campoReporte", "aceptarConfirmar"))
        End If
    End Sub

    ''' <summary>
    ''' Deletion sets the record inactive and reports any error text in the message label.
    ''' </summary>
    Private Sub s_eliminar()
        lbl_mensaje.Text = ""
        Dim m_rep_opcionReporte As rep_opcionReporte = New rep_opcionReporte(a_int_idRegistro, f_int_usuarioActual)

        With m_rep_opcionReporte
            .a_bol_active = False
            lbl_mensaje.Text = .f_strActivar(Nothing)

        End With

        If lbl_mensaje.Text = "" Then
            MyBase.OnAceptar(Me, New CommandEventArgs("campoReporte", "eliminar"))
        End If
    End Sub


    Protected Sub bti_guardar_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles bti_guardar.Click
        ' Unlike the indicator form, the mode here comes from the ViewState copy of the parameter.
        If a_str_parametro.Split("|")(0) = "n" Then
            s_guardar()
        Else
            s_eliminar()
        End If
    End Sub
#End Region
End Class
