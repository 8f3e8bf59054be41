Option Strict On
Option Explicit On


Partial Public Class controles_doc_buscarDocumentos

    '''<summary>
    '''Control lbl_subtipo_documento.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents lbl_subtipo_documento As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Control bus_subtipo_documento.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents bus_subtipo_documento As Global.samm_controles.controles_busquedaAvanzada

    '''<summary>
    '''Control hyp_OT.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents hyp_OT As Global.System.Web.UI.WebControls.HyperLink

    '''<summary>
    '''Control lbl_cerrarCotizacion.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents lbl_cerrarCotizacion As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Control lbl_id_tercero_cliente.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents lbl_id_tercero_cliente As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Control bus_tercero_cliente.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents bus_tercero_cliente As Global.samm_controles.controles_busquedaAvanzada

    '''<summary>
    '''Control lbl_id_tercero_sucursal.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents lbl_id_tercero_sucursal As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Control bus_tercero_sucursal.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents bus_tercero_sucursal As Global.samm_controles.controles_busquedaAvanzada

    '''<summary>
    '''Control lbl_fecha_fh.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents lbl_fecha_fh As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Control lbl_fecha_fh_busDesde.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents lbl_fecha_fh_busDesde As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Control lbl_fecha_fh_busA.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents lbl_fecha_fh_busA As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Control fec_fecha_fh.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents fec_fecha_fh As Global.samm_controles.controles_general_fechaAvanzada

    '''<summary>
    '''Control fec_fecha_fh_bus.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents fec_fecha_fh_bus As Global.samm_controles.controles_general_fechaAvanzada

    '''<summary>
    '''Control lbl_fechaSugerida_fh.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents lbl_fechaSugerida_fh As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Control lbl_fechaSugerida_fh_busDesde.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents lbl_fechaSugerida_fh_busDesde As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Control lbl_fechaSugerida_fh_busA.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents lbl_fechaSugerida_fh_busA As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Control fec_fechaSugerida_fh.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents fec_fechaSugerida_fh As Global.samm_controles.controles_general_fechaAvanzada

    '''<summary>
    '''Control fec_fechaSugerida_fh_bus.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents fec_fechaSugerida_fh_bus As Global.samm_controles.controles_general_fechaAvanzada

    '''<summary>
    '''Control lbl_estados.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents lbl_estados As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Control bus_estados.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents bus_estados As Global.samm_controles.controles_busquedaAvanzada

    '''<summary>
    '''Control bti_aceptar.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents bti_aceptar As Global.controles.BotonImagen

    '''<summary>
    '''Control bti_siguiente.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents bti_siguiente As Global.controles.BotonImagen

    '''<summary>
    '''Control chb_seleccionarTODO.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents chb_seleccionarTODO As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''Control drpnum.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents drpnum As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''Control lbl_numeroREG.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents lbl_numeroREG As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Control grd_ot.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents grd_ot As Global.System.Web.UI.WebControls.GridView
End Class
