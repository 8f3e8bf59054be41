<%@ Control Language="C#" AutoEventWireup="false" Inherits="samm_componentes.controles_doc_inc_detalle" %>
<%@ Register TagPrefix="samm" TagName="adjunto" Src="~/controles/adjunto.ascx" %>
<script type="text/javascript">
function s_mostrarBocadillo(e, html) { var b = document.getElementById('bocadillo'); b.innerHTML = html; b.style.left = e.pageX + 'px'; b.style.top = e.pageY + 'px'; b.style.display = 'block'; }
function ocultar_bocadillo() { document.getElementById('bocadillo').style.display = 'none'; }
</script>
<div id="bocadillo" style="display:none;position:absolute;background:#ffffe0;border:1px solid #999;padding:4px"></div>
<asp:CheckBoxList ID="chbValores" runat="server" RepeatDirection="Horizontal" RepeatColumns="7" />
<samm:BotonImagen ID="bti_aceptar" runat="server" AlternateText="Aceptar" />
<asp:GridView ID="grd_items" runat="server" AutoGenerateColumns="false" ShowFooter="true">
  <Columns>
    <asp:BoundField DataField="cat_catalogo_codigoInventario" HeaderText="<%$ Resources:res_campoGrilla, cat_reemplazo_cat_catalogo_repuesto_1_codigoInventario %>" />
    <asp:BoundField DataField="cat_catalogo_catalogo_codigo" HeaderText="<%$ Resources:res_campoGrilla, cat_catalogo_catalogo_codigo %>" />
    <asp:TemplateField HeaderText="<%$ Resources:res_campoGrilla, doc_itemdocumento_itemdocumento %>">
      <ItemTemplate><asp:Label ID="lbl_item" runat="server" Text='<%# Eval("itemDocumento") %>' /></ItemTemplate>
    </asp:TemplateField>
    <asp:BoundField DataField="doc_incoterm_incoterm" HeaderText="<%$ Resources:res_metadata, doc_incoterm_incoterm %>" />
    <asp:BoundField DataField="cantidadPlaneado" HeaderText="<%$ Resources:res_campoGrilla, doc_itemdocumento_cantidadplaneado %>" />
    <asp:BoundField DataField="cantidadEjecutado" HeaderText="<%$ Resources:res_campoGrilla, doc_itemdocumento_cantidadejecutado %>" />
    <asp:TemplateField HeaderText="<%$ Resources:res_campoGrilla, doc_itemdocumento_totalplaneado %>">
      <ItemTemplate><%# Eval("totalPlaneado") %></ItemTemplate>
      <FooterTemplate><asp:Label ID="lbl_TOTTotalPlaneado" runat="server" /></FooterTemplate>
    </asp:TemplateField>
    <asp:TemplateField HeaderText="<%$ Resources:res_campoGrilla, doc_itemdocumento_totalejecutado %>">
      <ItemTemplate><%# Eval("totalEjecutado") %></ItemTemplate>
      <FooterTemplate><asp:Label ID="lbl_TOTTotalEjecutado" runat="server" /></FooterTemplate>
    </asp:TemplateField>
    <asp:TemplateField HeaderText="<%$ Resources:res_campoGrilla, doc_itemdocumento_costoplaneado %>">
      <ItemTemplate><%# Eval("costoPlaneado") %></ItemTemplate>
      <FooterTemplate><asp:Label ID="lbl_TOTcostoPlaneado" runat="server" /></FooterTemplate>
    </asp:TemplateField>
    <asp:TemplateField HeaderText="<%$ Resources:res_campoGrilla, doc_itemdocumento_costoejecutado %>">
      <ItemTemplate><%# Eval("costoEjecutado") %></ItemTemplate>
      <FooterTemplate><asp:Label ID="lbl_TOTcostoEjecutado" runat="server" /></FooterTemplate>
    </asp:TemplateField>
    <asp:TemplateField HeaderText="<%$ Resources:res_campoGrilla, doc_itemdocumento_ivaplaneado %>">
      <ItemTemplate><%# Eval("IVAplaneado") %></ItemTemplate>
      <FooterTemplate><asp:Label ID="lbl_TOTIvaPlaneado" runat="server" /></FooterTemplate>
    </asp:TemplateField>
    <asp:BoundField DataField="ivaEjecutado" HeaderText="<%$ Resources:res_campoGrilla, doc_itemdocumento_ivaejecutado %>" />
    <asp:BoundField DataField="SUBTOTALplaneado" HeaderText="<%$ Resources:res_campoGrilla, doc_itemdocumento_subtotalplaneado %>" />
    <asp:BoundField DataField="subtotalEjecutado" HeaderText="<%$ Resources:res_campoGrilla, doc_itemdocumento_subtotalejecutado %>" />
    <asp:BoundField DataField="dtoplaneado" HeaderText="<%$ Resources:res_campoGrilla, doc_documento_descuentoplaneado %>" />
    <asp:BoundField DataField="dtoEjecutado" HeaderText="<%$ Resources:res_campoGrilla, doc_documento_descuentoejecutado %>" />
    <asp:BoundField DataField="VALORUNITARIOplaneado" HeaderText="<%$ Resources:res_campoGrilla, dis_evento_catalogo_valorunitario %>" />
    <asp:BoundField DataField="cantAuxiliar" HeaderText="<%$ Resources:res_campoGrilla, doc_itemdocumento_cantAuxiliar %>" />
    <asp:BoundField DataField="esOk" HeaderText="<%$ Resources:res_campoGrilla, doc_itemdocumento_esurgente %>" />
    <asp:TemplateField>
      <ItemTemplate><asp:Label ID="lbl_id" runat="server" Text='<%# Eval("id") %>' style="display:none" /><samm:adjunto ID="adjuntos" runat="server" /></ItemTemplate>
    </asp:TemplateField>
    <asp:TemplateField>
      <ItemTemplate><asp:Label ID="lbl_documentoOrigen" runat="server" Text="[+]" style="cursor:pointer" /><asp:Label ID="lbl_uso_datos" runat="server" /></ItemTemplate>
    </asp:TemplateField>
  </Columns>
</asp:GridView>
