<%@ Control Language="C#" AutoEventWireup="false" Inherits="samm_controles.adjunto" %>
<asp:Repeater ID="rpt_archivos" runat="server"><ItemTemplate><a href='<%# Eval("link") %>' target="_blank"><%# Eval("archivo") %></a> </ItemTemplate></asp:Repeater>
