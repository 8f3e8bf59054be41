<%@ Control Language="C#" AutoEventWireup="false" Inherits="samm_componentes.controles_gen_inc_fallasConfiguradas" %>
<asp:GridView ID="grd_fallas" runat="server" />
