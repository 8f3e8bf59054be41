<%@ Control Language="C#" AutoEventWireup="false" Inherits="samm_controles.controles_busquedaAvanzada" %>
<asp:TextBox ID="txt_busqueda" runat="server" AutoPostBack="true" />
<asp:DropDownList ID="drp_lista" runat="server" AutoPostBack="true" DataTextField="texto" DataValueField="id" />
<asp:RequiredFieldValidator ID="rfv_lista" runat="server" ControlToValidate="drp_lista" InitialValue="0" Enabled="false" Text="*" />
