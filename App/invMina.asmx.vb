' Exposes a SOAP method that passes references and templates to chaneme.f_dtt_datos and returns
' its table.
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Web

<System.Web.Services.WebService(Namespace:="http://tempuri.org/")>
<System.Web.Services.WebServiceBinding(ConformsTo:=WsiProfiles.BasicProfile1_1)>
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Public Class invMina
    Inherits System.Web.Services.WebService

    <WebMethod()>
    Public Function f_dtt_datos( _
            ByVal p_str_referencia() As String, _
            ByVal p_str_plantillas As String) As DataTable
        Dim dtt_disponibilidad As DataTable

        Dim chl_chaneme As interfaces.IDAE.interfaces.ASW.chaneme = New interfaces.IDAE.interfaces.ASW.chaneme()
        ' The callee takes templates first and references second, the reverse of this method's
        ' parameter order.
        dtt_disponibilidad = chl_chaneme.f_dtt_datos(p_str_plantillas, p_str_referencia)

        ' XML serialization of a returned DataTable needs a non-empty table name.
        dtt_disponibilidad.TableName = "inventario"

        Return dtt_disponibilidad
    End Function
End Class
