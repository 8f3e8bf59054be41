Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.ComponentModel
Imports samcore
Imports interfaces

<System.Web.Services.WebService(Namespace:="http://samm.com/", Description:="firma", Name:="samcore")> _
<System.Web.Services.WebServiceBinding(ConformsTo:=WsiProfiles.BasicProfile1_1)> _
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Public Class firma
    Inherits System.Web.Services.WebService

    ''' <summary>
    ''' Set anew by each call to f_str_firmarObjeto before it is used, so it holds nothing between
    ''' calls.
    ''' </summary>
    Dim t_obj_firmas As IFirmas

    <WebMethod()> _
    Public Function f_str_firmarObjeto(ByVal p_by_adjuntos As Byte(), ByVal p_str_tabla As String, ByVal p_int_idObjeto As Integer, ByVal p_int_usuario As String) As String
        Dim t_str_msj As String = ""
        ' CInt throws if the user text is not numeric: "12" becomes 12, but "abc" fails before
        ' anything is signed.
        t_obj_firmas = FabricaFirmas.f_obj_obtenerFirma("01", CInt(p_int_usuario))
        ' The attachment bytes, table and id pass straight through, and the returned message
        ' becomes the web method's result.
        t_str_msj = t_obj_firmas.f_str_firmarObjeto(p_int_idObjeto, p_str_tabla, "", p_by_adjuntos, False, "", "")
        Return t_str_msj
    End Function


End Class
