<%@ Control Language="C#" AutoEventWireup="false" Inherits="samm_controles.controles_grilla" %>
<asp:GridView ID="grd_datos" runat="server" AutoGenerateSelectButton="true" SelectedRowStyle-Font-Bold="true" />
