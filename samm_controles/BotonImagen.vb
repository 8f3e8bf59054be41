Namespace controles

    ''' <summary>The application's image button.</summary>
    Public Class BotonImagen
        Inherits ImageButton
    End Class

End Namespace
