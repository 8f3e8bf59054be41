Imports System.Web.UI

Namespace samm_controles

    ''' <summary>A long text box.</summary>
    Partial Public Class controles_general_textoAvanzado
        Inherits UserControl

        Protected WithEvents txt_texto As TextBox

        ''' <summary>
        ''' Reads and writes the box's text as it stands, with no trimming or conversion, so an
        ''' empty box returns an empty string.
        ''' </summary>
        Public Property Texto() As String
            Get
                Return txt_texto.Text
            End Get
            Set(ByVal value As String)
                txt_texto.Text = value
            End Set
        End Property
    End Class

End Namespace
