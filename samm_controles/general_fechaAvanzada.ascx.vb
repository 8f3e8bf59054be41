Imports System.Web.UI

Namespace samm_controles

    ''' <summary>A date typed in txt_fecha; an empty or unreadable text reads as Nothing.</summary>
    Partial Public Class controles_general_fechaAvanzada
        Inherits UserControl

        Protected WithEvents txt_fecha As TextBox

        Public Property FechaSeleccionada() As Date
            Get
                Dim t_dat_fecha As Date
                Date.TryParse(txt_fecha.Text, t_dat_fecha)
                Return t_dat_fecha
            End Get
            Set(ByVal value As Date)
                txt_fecha.Text = If(value = Nothing, "", value.ToShortDateString())
            End Set
        End Property

        Public ReadOnly Property Texto() As String
            Get
                Return txt_fecha.Text
            End Get
        End Property
    End Class

End Namespace
