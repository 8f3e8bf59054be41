namespace samm_web {

    public partial class forms_gen_maestros {
        protected global::System.Web.UI.WebControls.CheckBoxList chb_camposEquipos;
        protected global::System.Web.UI.WebControls.Label lbl_diasAlarmaContratos;
        protected global::System.Web.UI.WebControls.CheckBoxList chb_camposOT;
        protected global::System.Web.UI.WebControls.CheckBoxList chb_camposSolicitud;
        protected global::System.Web.UI.WebControls.CheckBoxList chb_camposSolFormn;
        protected global::System.Web.UI.WebControls.CheckBoxList chb_camposOC;
        protected global::System.Web.UI.WebControls.CheckBoxList chb_camposALQ;
        protected global::System.Web.UI.WebControls.ImageButton btn_guardarParametros;
    }
}
