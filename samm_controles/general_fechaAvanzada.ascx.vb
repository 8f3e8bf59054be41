Imports System.Web.UI

Namespace samm_controles

    ''' <summary>A date typed in txt_fecha; an empty or unreadable text reads as Nothing, and Nothing or Date.MinValue shows empty.</summary>
    Partial Public Class controles_general_fechaAvanzada
        Inherits UserControl

        Protected WithEvents txt_fecha As TextBox

        Public Property FechaSeleccionada() As Object
            Get
                Dim t_dat_fecha As Date
                If Date.TryParse(txt_fecha.Text, t_dat_fecha) Then Return t_dat_fecha
                Return Nothing
            End Get
            Set(ByVal value As Object)
                txt_fecha.Text = If(value = Nothing, "", CDate(value).ToShortDateString())
            End Set
        End Property

        Public ReadOnly Property Texto() As String
            Get
                Return txt_fecha.Text
            End Get
        End Property
    End Class

End Namespace
