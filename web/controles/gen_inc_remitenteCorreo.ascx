<%@ Control Language="C#" AutoEventWireup="false" Inherits="samm_componentes.controles_gen_inc_remitenteCorreo" %>
<%@ Register TagPrefix="cc" Namespace="controles" Assembly="samm_controles" %>
<table>
  <tr><td><asp:Label ID="lbl_correoServidor" runat="server" CssClass="lbl" /></td>
    <td><asp:TextBox ID="txt_correoServidor" runat="server" />
      <asp:RequiredFieldValidator ID="rfv_correoServidor" runat="server" ControlToValidate="txt_correoServidor" ValidationGroup="remitente" Text="*" /></td></tr>
  <tr><td><asp:Label ID="lbl_correoRemitente" runat="server" CssClass="lbl" /></td>
    <td><asp:TextBox ID="txt_correoRemitente" runat="server" />
      <asp:RequiredFieldValidator ID="rfv_correoRemitente" runat="server" ControlToValidate="txt_correoRemitente" ValidationGroup="remitente" Text="*" /></td></tr>
  <tr><td><asp:Label ID="lbl_correoPuerto" runat="server" CssClass="lbl" /></td>
    <td><asp:TextBox ID="txt_correoPuerto" runat="server" />
      <asp:RequiredFieldValidator ID="rfv_correoPuerto" runat="server" ControlToValidate="txt_correoPuerto" ValidationGroup="remitente" Text="*" /></td></tr>
  <tr><td><asp:Label ID="lbl_correoCredenciales" runat="server" CssClass="lbl" /></td>
    <td><asp:TextBox ID="txt_correoCredenciales" runat="server" /></td></tr>
  <tr><td><asp:Label ID="lbl_correoCertificado" runat="server" CssClass="lbl" /></td>
    <td><asp:RadioButtonList ID="rbl_correoCertificado" runat="server" RepeatDirection="Horizontal">
        <asp:ListItem Value="1" Text="Sí" /><asp:ListItem Value="0" Text="No" /></asp:RadioButtonList>
      <asp:RequiredFieldValidator ID="rfv_correoCertificado" runat="server" ControlToValidate="rbl_correoCertificado" ValidationGroup="remitente" Text="*" /></td></tr>
  <tr><td><asp:Label ID="lbl_correoEsGSuite" runat="server" CssClass="lbl" /></td>
    <td><asp:RadioButtonList ID="rbl_correoEsGSuite" runat="server" RepeatDirection="Horizontal">
        <asp:ListItem Value="1" Text="Sí" /><asp:ListItem Value="0" Text="No" /></asp:RadioButtonList>
      <asp:RequiredFieldValidator ID="rfv_correroEsGSuite" runat="server" ControlToValidate="rbl_correoEsGSuite" ValidationGroup="remitente" Text="*" /></td></tr>
  <tr><td><asp:Label ID="lbl_correoCuentaCertificado" runat="server" CssClass="lbl" /></td>
    <td><asp:TextBox ID="txt_correoCuentaCertificado" runat="server" /></td></tr>
  <tr><td><asp:Label ID="lbl_correoArchivoCertificado" runat="server" CssClass="lbl" /></td>
    <td><asp:TextBox ID="txt_correoArchivoCertificado" runat="server" /></td></tr>
</table>
<cc:BotonImagen ID="btn_guardar" runat="server" AlternateText="Guardar" ValidationGroup="remitente" />
<cc:BotonImagen ID="imb_eliminarRemitente" runat="server" AlternateText="Eliminar" CausesValidation="false" />
<cc:BotonImagen ID="imb_archivosRemitente" runat="server" AlternateText="Archivos" CausesValidation="false" />
<asp:Label ID="lblMensaje" runat="server" CssClass="lbl" ForeColor="Red" />
