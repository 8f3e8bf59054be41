/*
 * Fills the parameter checkbox lists and, on the first request only, checks them from the
 * company's saved configuration, so postbacks keep the user's checks for saving.
 */
namespace samm_web {

    public partial class forms_gen_maestros {

        protected override void OnLoad(System.EventArgs e) {
            base.OnLoad(e);
            if (!IsPostBack)
                s_enlazarParametros();
        }

        /// <summary>Fills each list once (only while it is empty): text "tt", value "id".</summary>
        private void s_inicializarControlesParametros() {
            s_llenarCBLconTipoCatalogo(ref chb_camposEquipos);
            s_llenarCBLconTipoCatalogo(ref chb_camposOT);
            s_llenarCBL(chb_camposSolicitud, f_dtt_SOLN());
            // Shares the f_dtt_SOLN ids with chb_camposSolicitud, so one id names the same field
            // in both the show list and the hide list.
            s_llenarCBL(chb_camposSolFormn, f_dtt_SOLN());
            s_llenarCBL(chb_camposOC, f_dtt_OC());
            s_llenarCBL(chb_camposALQ, f_dtt_ALQ());
        }

        private void s_llenarCBL(System.Web.UI.WebControls.CheckBoxList p_cbl, System.Data.DataTable p_dtt) {
            // Returning early keeps the items restored from view state, so each list is bound only
            // once.
            if (p_cbl.Items.Count > 0) return;
            p_cbl.DataTextField = "tt";
            p_cbl.DataValueField = "id";
            p_cbl.DataSource = p_dtt;
            p_cbl.DataBind();
        }
    }
}
