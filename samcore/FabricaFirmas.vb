Imports System.IO
Imports System.Web

Namespace samcore

    Public Class FabricaFirmas

        ''' <summary>The signer of that kind: "01" stores the signature as a file among the record's attachments.</summary>
        Public Shared Function f_obj_obtenerFirma(ByVal p_str_tipo As String, ByVal p_int_usuario As Integer) As interfaces.IFirmas
            If p_str_tipo = "01" Then Return New FirmaArchivo()
            Return Nothing
        End Function

    End Class

    ''' <summary>
    ''' Writes the signature's bytes to archivos/&lt;table&gt;/&lt;id&gt;/firma_&lt;time&gt;.png under the web
    ''' application's root (the current directory outside it).
    ''' </summary>
    Public Class FirmaArchivo
        Implements interfaces.IFirmas

        Public Function f_str_firmarObjeto(ByVal p_int_id As Integer, ByVal p_str_tabla As String, ByVal p_str_archivo As String, ByVal p_byV_firma As Byte(), ByVal p_bol_reemplazar As Boolean, ByVal p_str_descripcion As String, ByVal p_str_extension As String) As String Implements interfaces.IFirmas.f_str_firmarObjeto
            Try
                Dim t_str_carpeta As String = Path.Combine(If(HttpRuntime.AppDomainAppId Is Nothing, Environment.CurrentDirectory, HttpRuntime.AppDomainAppPath), "archivos", Path.GetFileName(p_str_tabla), p_int_id.ToString())
                Directory.CreateDirectory(t_str_carpeta)
                Dim t_str_archivo As String = Path.Combine(t_str_carpeta, "firma_" & Now.ToString("yyyyMMddHHmmssfff") & ".png")
                File.WriteAllBytes(t_str_archivo, p_byV_firma)
                Return ""
            Catch ex As Exception
                Return ex.Message
            End Try
        End Function

    End Class

End Namespace
