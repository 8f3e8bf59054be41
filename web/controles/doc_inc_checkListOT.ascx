<%@ Control Language="C#" AutoEventWireup="false" Inherits="samm_componentes.controles_doc_inc_checkListOT" %>
<%@ Register TagPrefix="uc" TagName="grilla" Src="~/controles/grilla.ascx" %>
<%@ Register TagPrefix="uc" TagName="fecha" Src="~/controles/general_fechaAvanzada.ascx" %>
<%@ Register TagPrefix="cc" Namespace="controles" Assembly="samm_controles" %>
<%@ Register TagPrefix="ajax" Namespace="AjaxControlToolkit" Assembly="stubs" %>
<script type="text/javascript">
function CopiarFechas(chk, txt, ids) {
  if (!document.getElementById(chk).checked) return;
  var v = document.getElementById(txt).value;
  for (var i = 0; i < ids.length; i++) { var t = document.getElementById(ids[i]); if (t) t.value = v; }
}
</script>
<script runat="server">
    // Mono writes the writer's indentation into a textarea's text (long text values); render without it.
    class EscritorSinSangria : HtmlTextWriter { public EscritorSinSangria(System.IO.TextWriter w) : base(w) { } protected override void OutputTabs() { } }
    protected override void Render(HtmlTextWriter w) { base.Render(new EscritorSinSangria(w.InnerWriter)); }
</script>
<table>
  <tr><td><asp:Label ID="lbl_check" runat="server" CssClass="lbl" /></td>
    <td><asp:DropDownList ID="drp_check" runat="server" AutoPostBack="true" DataTextField="lista" DataValueField="id" />
      <asp:CheckBox ID="chb_mostrarSugeridos" runat="server" AutoPostBack="true" CssClass="lbl" /></td></tr>
  <tr><td colspan="2"><uc:grilla ID="gri_check" runat="server" /></td></tr>
  <tr><td colspan="2">
    <cc:BotonImagen ID="bti_eliminar" runat="server" AlternateText="Eliminar" CausesValidation="false" />
    <cc:BotonImagen ID="btiImprimir" runat="server" AlternateText="Imprimir" CausesValidation="false" />
    <asp:CheckBox ID="chb_fechas" runat="server" /> <uc:fecha ID="FechaCopia" runat="server" /></td></tr>
</table>
<asp:GridView ID="dtlDatos" runat="server" ClientIDMode="AutoID" AutoGenerateColumns="false" ShowHeader="false" GridLines="None">
  <Columns><asp:TemplateField><ItemTemplate>
    <table width="100%">
      <tr id="trSeccion" runat="server" visible="false"><td id="tdSeccion" runat="server" colspan="3"><hr /></td></tr>
      <tr>
        <td id="tdIzq" runat="server" style="font-weight:bold;width:35%">
          <asp:TextBox ID="lblID" runat="server" style="display:none" />
          <asp:Label ID="lblIdAtributo" runat="server" Visible="false" />
          <asp:Label ID="lbl_atributo" runat="server" Text='<%# Eval("atributo") %>' /></td>
        <td id="tdDer" runat="server">
          <asp:TextBox ID="txtValor" runat="server" Visible="false" />
          <asp:RequiredFieldValidator ID="rfv_texto" runat="server" ControlToValidate="txtValor" Text="*" Enabled="false" />
          <asp:DropDownList ID="drpValor" runat="server" Visible="false" />
          <asp:CheckBoxList ID="chbValores" runat="server" Visible="false" RepeatDirection="Horizontal" />
          <asp:TextBox ID="txtDescList" runat="server" Visible="false" />
          <asp:TextBox ID="txtValorNumerico" runat="server" Visible="false" />
          <ajax:FilteredTextBoxExtender ID="ftbValorNumerico" runat="server" TargetControlID="txtValorNumerico" FilterType="Numbers, Custom" />
          <uc:fecha ID="fecValor" runat="server" Visible="false" />
          <asp:HyperLink ID="archivo_link" runat="server" Visible="false" Target="_blank" /></td>
        <td id="td_tomaDato" runat="server"><uc:fecha ID="fecTomaDato" runat="server" /></td>
      </tr>
    </table>
  </ItemTemplate></asp:TemplateField></Columns>
</asp:GridView>
<cc:BotonImagen ID="btiAceptar" runat="server" AlternateText="Aceptar" />
<asp:Label ID="lbl_mensaje" runat="server" />
<asp:Label ID="lbl_mensaje_id_reporte" runat="server" />
