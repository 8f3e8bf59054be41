<%@ Control Language="C#" AutoEventWireup="false" Inherits="samm_controles.controles_general_fechaAvanzada" %>
<asp:TextBox ID="txt_fecha" runat="server" Columns="10" />
