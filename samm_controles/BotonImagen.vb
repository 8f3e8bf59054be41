Namespace controles

    ''' <summary>The application's image button.</summary>
    Public Class BotonImagen
        Inherits ImageButton

        ''' <summary>As the browser's client validation does: no Click while the validators of its group fail.</summary>
        Protected Overrides Sub RaisePostBackEvent(ByVal eventArgument As String)
            If CausesValidation Then
                Page.Validate(ValidationGroup)
                If Not Page.IsValid Then Return
            End If
            MyBase.RaisePostBackEvent(eventArgument)
        End Sub
    End Class

End Namespace
