<%@ Page Language="C#" AutoEventWireup="false" Inherits="samm_web.forms_gen_maestros" %>
<!DOCTYPE html>
<html>
<head runat="server"><title>SAMM - Parámetros</title></head>
<body>
<form id="form1" runat="server">
  <h3>Equipos</h3><asp:CheckBoxList ID="chb_camposEquipos" runat="server" RepeatColumns="3" RepeatDirection="Horizontal" />
  <h3>Órdenes de trabajo</h3><asp:Label ID="lbl_diasAlarmaContratos" runat="server" Text="Días de alarma de contratos" /><asp:CheckBoxList ID="chb_camposOT" runat="server" RepeatColumns="3" RepeatDirection="Horizontal" />
  <h3>Solicitudes</h3><asp:CheckBoxList ID="chb_camposSolicitud" runat="server" RepeatColumns="3" RepeatDirection="Horizontal" />
  <h3>Ocultar en solicitudes</h3><asp:CheckBoxList ID="chb_camposSolFormn" runat="server" RepeatColumns="3" RepeatDirection="Horizontal" />
  <h3>Órdenes de compra</h3><asp:CheckBoxList ID="chb_camposOC" runat="server" RepeatColumns="3" RepeatDirection="Horizontal" />
  <h3>Alquileres</h3><asp:CheckBoxList ID="chb_camposALQ" runat="server" RepeatColumns="3" RepeatDirection="Horizontal" />
  <asp:ImageButton ID="btn_guardarParametros" runat="server" ImageUrl="~/imagenes/guardar.png" AlternateText="Guardar" OnClick="btn_guardarParametros_Click" />
</form>
</body>
</html>
