<%@ Control Language="C#" AutoEventWireup="false" Inherits="samm_componentes.controles_equ_inc_pendientesCampana" %>
<%@ Register TagPrefix="uc" TagName="grilla" Src="~/controles/grilla.ascx" %>
<uc:grilla ID="griEquipos" runat="server" />
