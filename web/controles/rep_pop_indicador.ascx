<%@ Control Language="C#" AutoEventWireup="false" Inherits="samm_componentes.controles_rep_pop_indicador" %>
<%@ Register TagPrefix="cc" Namespace="controles" Assembly="samm_controles" %>
<table>
  <tr><td><asp:Label ID="lbl_indicador" runat="server" CssClass="lbl" Text="res_etiquetas_rep,indicador" /></td>
    <td><asp:TextBox ID="txt_indicador" runat="server" />
      <asp:RequiredFieldValidator ID="rfv_indicador" runat="server" ControlToValidate="txt_indicador" ValidationGroup="indicador" Text="*" /></td></tr>
  <tr><td><asp:Label ID="lbl_indicadorcodigo" runat="server" CssClass="lbl" Text="res_etiquetas_rep,indicador_codigo" /></td>
    <td><asp:TextBox ID="txt_indicadorcodigo" runat="server" /></td></tr>
  <tr><td><asp:Label ID="Lbl_titulo" runat="server" CssClass="lbl" Text="res_etiquetas_rep,titulo" /></td>
    <td><asp:TextBox ID="Txt_titulo" runat="server" /></td></tr>
  <tr><td><asp:Label ID="lbl_descripcion" runat="server" CssClass="lbl" Text="res_etiquetas_rep,descripcion" /></td>
    <td><asp:TextBox ID="txt_descripcion" runat="server" TextMode="MultiLine" /></td></tr>
  <tr><td><asp:Label ID="Lbl_cabecera" runat="server" CssClass="lbl" Text="res_etiquetas_rep,cabecera" /></td>
    <td><asp:TextBox ID="Txt_cabecera" runat="server" /></td></tr>
</table>
<asp:Label ID="lbl_mensaje" runat="server" CssClass="lbl" ForeColor="Red" />
<cc:BotonImagen ID="bti_guardar" runat="server" AlternateText="Aceptar" ValidationGroup="indicador" />
