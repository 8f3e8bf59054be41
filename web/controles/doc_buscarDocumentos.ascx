<%@ Control Language="C#" AutoEventWireup="false" Inherits="samm_componentes.controles_doc_buscarDocumentos" %>
<%@ Register Src="~/controles/busquedaAvanzada.ascx" TagName="busquedaAvanzada" TagPrefix="uc" %>
<%@ Register Src="~/controles/general_fechaAvanzada.ascx" TagName="fechaAvanzada" TagPrefix="uc" %>
<script runat="server">
    // Relative links (hyp_OT's "../../forms/doc/...") are written from the control's own folder, controles/doc/.
    public override string TemplateSourceDirectory { get { return VirtualPathUtility.ToAbsolute("~/controles/doc"); } }
</script>
<script type="text/javascript">
function deshabilitarBoton(t, b) { var o = document.getElementById(b); if (o) o.disabled = true; }
function s_checkTodo(c, n) { var t = c; while (t.tagName != 'TABLE') t = t.parentNode;
  var l = t.getElementsByTagName('input'); for (var i = 0; i < l.length; i++) if (l[i].type == 'checkbox') l[i].checked = c.checked; }
</script>
<table>
<tr><td><asp:Label ID="lbl_subtipo_documento" runat="server" /></td>
 <td><uc:busquedaAvanzada ID="bus_subtipo_documento" runat="server" a_str_tabla="doc_subtipoDocumento" a_str_campo="subtipodocumento" />
  <asp:HyperLink ID="hyp_OT" runat="server" /> <asp:Label ID="lbl_cerrarCotizacion" runat="server" /></td></tr>
<tr><td><asp:Label ID="lbl_estados" runat="server" /></td>
 <td><uc:busquedaAvanzada ID="bus_estados" runat="server" a_str_tabla="doc_estadoTipoDocumento" a_str_campo="estadotipodocumento" /></td></tr>
<tr><td><asp:Label ID="lbl_id_tercero_cliente" runat="server" /></td>
 <td><uc:busquedaAvanzada ID="bus_tercero_cliente" runat="server" a_str_tabla="ter_tercero" a_str_campo="tercero" /></td></tr>
<tr><td><asp:Label ID="lbl_id_tercero_sucursal" runat="server" Visible="false" /></td>
 <td><uc:busquedaAvanzada ID="bus_tercero_sucursal" runat="server" Visible="false" a_str_tabla="ter_sucursal" a_str_campo="sucursal" /></td></tr>
<tr><td><asp:Label ID="lbl_fecha_fh" runat="server" /></td>
 <td><asp:Label ID="lbl_fecha_fh_busDesde" runat="server" /> <uc:fechaAvanzada ID="fec_fecha_fh" runat="server" />
  <asp:Label ID="lbl_fecha_fh_busA" runat="server" /> <uc:fechaAvanzada ID="fec_fecha_fh_bus" runat="server" /></td></tr>
<tr><td><asp:Label ID="lbl_fechaSugerida_fh" runat="server" /></td>
 <td><asp:Label ID="lbl_fechaSugerida_fh_busDesde" runat="server" /> <uc:fechaAvanzada ID="fec_fechaSugerida_fh" runat="server" />
  <asp:Label ID="lbl_fechaSugerida_fh_busA" runat="server" /> <uc:fechaAvanzada ID="fec_fechaSugerida_fh_bus" runat="server" /></td></tr>
<tr><td><samm:BotonImagen ID="bti_aceptar" runat="server" AlternateText="Aceptar" /></td>
 <td><asp:CheckBox ID="chb_seleccionarTODO" runat="server" /> <asp:DropDownList ID="drpnum" runat="server" AutoPostBack="true" />
  <asp:Label ID="lbl_numeroREG" runat="server" /></td></tr>
</table>
<asp:GridView ID="grd_ot" runat="server" AutoGenerateColumns="false" AllowPaging="true" PageSize="10">
 <Columns>
  <asp:TemplateField>
   <HeaderTemplate><asp:CheckBox ID="chb_seleccionar" runat="server" /></HeaderTemplate>
   <ItemTemplate><asp:CheckBox ID="chb_seleccionar" runat="server" /><asp:Label ID="lbl_id" runat="server" Text='<%# Eval("id") %>' /></ItemTemplate>
  </asp:TemplateField>
  <asp:BoundField DataField="prefijo" HeaderText="Prefijo" />
  <asp:BoundField DataField="documento_numero" HeaderText="Número" />
  <asp:BoundField DataField="fecha_fh" HeaderText="Fecha" DataFormatString="{0:d}" />
  <asp:BoundField DataField="id_tipoDocumento" HeaderText="Tipo" />
  <asp:BoundField DataField="documento" HeaderText="Documento" />
 </Columns>
</asp:GridView>
<samm:BotonImagen ID="bti_siguiente" runat="server" AlternateText="Siguiente" />
