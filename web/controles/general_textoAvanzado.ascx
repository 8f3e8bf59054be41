<%@ Control Language="C#" AutoEventWireup="false" Inherits="samm_controles.controles_general_textoAvanzado" %>
<asp:TextBox ID="txt_texto" runat="server" TextMode="MultiLine" CssClass="txt_largo" />
