Imports System.Web.UI

Namespace samm_controles

    ''' <summary>Links to the attachments of a record: the files of archivos/str_tabla/int_id_documento (s_enlazar gets the id of the document holding it).</summary>
    Partial Public Class adjunto
        Inherits UserControl

        Protected WithEvents rpt_archivos As Repeater
        Public str_nombre_tabla As String
        Public str_tabla As String
        Public int_id_documento As Integer

        Public Sub s_enlazar(ByVal p_int_id As Integer)
            rpt_archivos.DataSource = f_dtt_archivosXcarpeta("archivos/" & str_tabla & "/" & int_id_documento)
            rpt_archivos.DataBind()
        End Sub
    End Class

End Namespace
