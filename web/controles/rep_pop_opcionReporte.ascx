<%@ Control Language="C#" AutoEventWireup="false" Inherits="samm_componentes.controles_rep_pop_opcionReporte" %>
<%@ Register TagPrefix="cc" Namespace="controles" Assembly="samm_controles" %>
<table>
  <tr><td><asp:Label ID="lbl_opcionReporte" runat="server" CssClass="lbl" Text="res_etiquetas_rep,opcionReporte" /></td>
    <td><asp:TextBox ID="txt_opcionReporte" runat="server" />
      <asp:RequiredFieldValidator ID="rfv_reporte" runat="server" ControlToValidate="txt_opcionReporte" ValidationGroup="opcionReporte" Text="*" /></td></tr>
  <tr><td><asp:Label ID="lbl_opcionCodigo" runat="server" CssClass="lbl" Text="res_etiquetas_rep,opcionReporte_codigo" /></td>
    <td><asp:TextBox ID="txt_opcionCodigo" runat="server" />
      <asp:RequiredFieldValidator ID="rfv_codigo" runat="server" ControlToValidate="txt_opcionCodigo" ValidationGroup="opcionReporte" Text="*" /></td></tr>
  <tr><td><asp:Label ID="lbl_defecto" runat="server" CssClass="lbl" Text="res_etiquetas_rep,defecto" /></td>
    <td><asp:RadioButtonList ID="rbl_defecto" runat="server" RepeatDirection="Horizontal">
        <asp:ListItem Value="1" Text="res_etiquetas_rep,si" /><asp:ListItem Value="0" Text="res_etiquetas_rep,no" /></asp:RadioButtonList>
      <asp:RequiredFieldValidator ID="rfv_defecto" runat="server" ControlToValidate="rbl_defecto" ValidationGroup="opcionReporte" Text="*" /></td></tr>
</table>
<asp:Label ID="lbl_mensaje" runat="server" CssClass="lbl" ForeColor="Red" />
<cc:BotonImagen ID="bti_guardar" runat="server" AlternateText="Aceptar" ValidationGroup="opcionReporte" />
