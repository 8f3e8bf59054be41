<%@ Control Language="C#" AutoEventWireup="false" Inherits="samm_controles.controles_grilla" %>
<asp:GridView ID="grd_datos" runat="server" SelectedRowStyle-Font-Bold="true">
    <Columns><asp:CommandField ShowSelectButton="true" SelectText="Seleccionar" /></Columns>
</asp:GridView>
