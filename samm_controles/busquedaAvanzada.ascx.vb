Imports System.Web.UI
Imports capadatos.samm_datos

Namespace samm_controles

    ''' <summary>
    ''' A search box and a list of the rows of the table its markup names (a_str_tabla, shown by
    ''' a_str_campo) that contain the text typed, filtered by a_str_filtros and the company;
    ''' choosing one raises seleccionar.
    ''' </summary>
    Partial Public Class controles_busquedaAvanzada
        Inherits UserControl

        Protected WithEvents txt_busqueda As TextBox
        Protected WithEvents drp_lista As DropDownList
        Protected WithEvents rfv_lista As RequiredFieldValidator

        Public Event seleccionar As EventHandler

        Public Property a_str_tabla As String
        Public Property a_str_campo As String

        Public Property a_str_filtros() As String
            Get
                Return ViewState("a_str_filtros")
            End Get
            Set(ByVal value As String)
                ViewState("a_str_filtros") = value
            End Set
        End Property

        Public WriteOnly Property a_bln_obligatorio() As Boolean
            Set(ByVal value As Boolean)
                rfv_lista.Enabled = value
            End Set
        End Property

        Public ReadOnly Property ValorSeleccionado() As Integer
            Get
                Return CInt(Val(drp_lista.SelectedValue))
            End Get
        End Property

        ''' <summary>Rebinds the list and keeps the chosen row when it is still listed.</summary>
        Public Sub s_enlazar()
            Dim t_str_valor As String = drp_lista.SelectedValue
            Dim t_lst_valores As New List(Of Object) From {"%" & txt_busqueda.Text & "%"}
            Dim t_str_sql As String = "select id, " & a_str_campo & " as texto from " & a_str_tabla & " where active=1 and cast(" & a_str_campo & " as text) ilike @p0"
            If a_str_filtros <> "" Then t_str_sql &= " and (" & a_str_filtros & ")"
            t_str_sql &= conexion.f_str_filtroEmpresa("", f_str_empresaActual(a_str_tabla), t_lst_valores)
            drp_lista.DataSource = conexion.f_dtt_consultar(t_str_sql & " order by 2", "", t_lst_valores.ToArray())
            drp_lista.DataBind()
            drp_lista.Items.Insert(0, New ListItem(Resources.res_controles.seleccione, "0"))
            If drp_lista.Items.FindByValue(t_str_valor) IsNot Nothing Then drp_lista.SelectedValue = t_str_valor
        End Sub

        ''' <summary>Lists its rows when first shown, unless its page has already bound it.</summary>
        Protected Sub Page_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
            If Not IsPostBack AndAlso drp_lista.Items.Count = 0 Then s_enlazar()
        End Sub

        Protected Sub txt_busqueda_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles txt_busqueda.TextChanged
            s_enlazar()
        End Sub

        Protected Sub drp_lista_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles drp_lista.SelectedIndexChanged
            RaiseEvent seleccionar(Me, e)
        End Sub
    End Class

End Namespace
