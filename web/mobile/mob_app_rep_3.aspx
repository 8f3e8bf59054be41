<%@ Page Language="C#" AutoEventWireup="false" Inherits="samm_mobile.mob_app_rep_3" %>
<!DOCTYPE html>
<html>
<head runat="server"><title>SAMM</title><meta name="viewport" content="width=device-width" /></head>
<body>
<form id="form1" runat="server">
  <asp:HyperLink ID="HyperLink2" runat="server" />
  <asp:HyperLink ID="HyperLink1" runat="server" />
  <h3><asp:Label ID="lbl_paso3" runat="server" /></h3>
  <div><asp:Label ID="lbl_otT" runat="server" /> <asp:Label ID="lblOT" runat="server" /></div>
  <div><asp:Label ID="lbl_clienteT" runat="server" /> <asp:Label ID="lblCliente" runat="server" /></div>
  <asp:CheckBox ID="chb_fallas" runat="server" AutoPostBack="true" Text="Todas las fallas" />
  <asp:CheckBoxList ID="cblFallas" runat="server" />
  <asp:Button ID="btnAceptar" runat="server" Text="Aceptar" />
  <asp:Label ID="lbl_mensaje" runat="server" />
</form>
</body>
</html>
