/*
 * Stores and edits per-company "param" settings that choose which fields are ticked in several
 * checkbox lists on a settings form. Three builder methods return two-column id/tt tables whose
 * label text comes from the res_metadata resource file. s_enlazarParametros reads the company's
 * stored gen_config rows and ticks the matching checkboxes. btn_guardarParametros_Click writes the
 * ticked values back as comma-separated strings, either updating each existing param row or
 * inserting six new rows through s_insertarConfig when none exist. Smaller helpers join or apply
 * such strings and fill a checkbox list from catalog types.
 */
using Microsoft.VisualBasic.CompilerServices;

namespace samm_web {
    
    
    public partial class forms_gen_maestros : FormularioASPX, System.Web.SessionState.IRequiresSessionState {

        /// <summary>
        /// Builds the id/tt option table for the OC field list, with both columns typed as string.
        /// Row order here is the display order, not the id order: the ids run 1, 0, 4, 8, 5, 7, 3,
        /// 6, 2, 9, 10. The ids are what gets stored, so reordering rows is harmless but changing
        /// an id breaks values already saved in the CamposOC config.
        /// </summary>
        public System.Data.DataTable f_dtt_OC() {
            System.Data.DataTable tb;
            tb = new System.Data.DataTable();
            tb.Columns.Add("id", typeof(string));
            tb.Columns.Add("tt", typeof(string));
            // Arguments go label first, id second, matching s_agregarATabla's (table, tt, id)
            // parameter order rather than the column order.
            s_agregarATabla(ref tb, web.f_str_textoDesdeArchivoRecurso("res_metadata", "equ_equipo_id_tercero_comprador"), "1");
            s_agregarATabla(ref tb, web.f_str_textoDesdeArchivoRecurso("res_metadata", "doc_documento_fechasugerida_fh"), "0");
            s_agregarATabla(ref tb, web.f_str_textoDesdeArchivoRecurso("res_metadata", "doc_documento_ordencompra_fechapago_ff"), "4");
            s_agregarATabla(ref tb, web.f_str_textoDesdeArchivoRecurso("res_metadata", "cat_listaprecio_porcentajedescuento"), "8");
            s_agregarATabla(ref tb, web.f_str_textoDesdeArchivoRecurso("res_metadata", "doc_documento_ordencompra_id_formapago"), "5");
            s_agregarATabla(ref tb, web.f_str_textoDesdeArchivoRecurso("res_metadata", "doc_documento_iva"), "7");
            s_agregarATabla(ref tb, web.f_str_textoDesdeArchivoRecurso("res_metadata", "dis_evento_catalogo_observaciones"), "3");
            s_agregarATabla(ref tb, web.f_str_textoDesdeArchivoRecurso("res_metadata", "doc_documento_subtotal"), "6");
            s_agregarATabla(ref tb, web.f_str_textoDesdeArchivoRecurso("res_metadata", "doc_documento_ordenCompra_id_sucursal"), "2");
            s_agregarATabla(ref tb, web.f_str_textoDesdeArchivoRecurso("res_metadata", "doc_documento_total"), "9");
            s_agregarATabla(ref tb, web.f_str_textoDesdeArchivoRecurso("res_metadata", "doc_documento_documento_codigo"), "10");
            return tb;
        }

        /// <summary>
        /// Builds the SOLN option table: eighteen rows whose ids run 0 to 17 in row order, each
        /// labelled from res_metadata. Saved CamposSolicitud values are matched against these id
        /// strings, so an id can't be renumbered without breaking stored settings.
        /// </summary>
        public System.Data.DataTable f_dtt_SOLN() {
            System.Data.DataTable tb;
            tb = new System.Data.DataTable();
            tb.Columns.Add("id", typeof(string));
            tb.Columns.Add("tt", typeof(string));
            s_agregarATabla(ref tb, web.f_str_textoDesdeArchivoRecurso("res_metadata", "doc_documento_documento_codigo"), "0");
            s_agregarATabla(ref tb, web.f_str_textoDesdeArchivoRecurso("res_metadata", "doc_documento_fecha_fh"), "1");
            s_agregarATabla(ref tb, web.f_str_textoDesdeArchivoRecurso("res_metadata", "doc_documento_id_prioridaddocumento"), "2");
            s_agregarATabla(ref tb, web.f_str_textoDesdeArchivoRecurso("res_metadata", "doc_documento_fechalimite_fh"), "3");
            s_agregarATabla(ref tb, web.f_str_textoDesdeArchivoRecurso("res_metadata", "doc_documento_fechasugerida_fh"), "4");
            s_agregarATabla(ref tb, web.f_str_textoDesdeArchivoRecurso("res_metadata", "doc_documento_id_tercero_cliente"), "5");
            s_agregarATabla(ref tb, web.f_str_textoDesdeArchivoRecurso("res_metadata", "doc_documento_solicitud_id_sucursal"), "6");
            s_agregarATabla(ref tb, web.f_str_textoDesdeArchivoRecurso("res_metadata", "doc_documento_solicitud_id_zona"), "7");
            s_agregarATabla(ref tb, web.f_str_textoDesdeArchivoRecurso("res_metadata", "doc_documento_contacto_id_contacto"), "8");
            s_agregarATabla(ref tb, web.f_str_textoDesdeArchivoRecurso("res_metadata", "doc_documento_solicitud_solicitante"), "9");
            s_agregarATabla(ref tb, web.f_str_textoDesdeArchivoRecurso("res_metadata", "doc_documento_contacto_cargo"), "10");
            s_agregarATabla(ref tb, web.f_str_textoDesdeArchivoRecurso("res_metadata", "doc_documento_solicitud_direccion"), "11");
            s_agregarATabla(ref tb, web.f_str_textoDesdeArchivoRecurso("res_metadata", "doc_documento_solicitud_telefono"), "12");
            s_agregarATabla(ref tb, web.f_str_textoDesdeArchivoRecurso("res_metadata", "doc_documento_solicitud_fax"), "13");
            s_agregarATabla(ref tb, web.f_str_textoDesdeArchivoRecurso("res_metadata", "doc_documento_solicitud_email"), "14");
            s_agregarATabla(ref tb, web.f_str_textoDesdeArchivoRecurso("res_metadata", "doc_documento_solicitud_id_departamentosolicitud"), "15");
            s_agregarATabla(ref tb, web.f_str_textoDesdeArchivoRecurso("res_metadata", "doc_documento_solicitud_id_mediosolicitud"), "16");
            s_agregarATabla(ref tb, web.f_str_textoDesdeArchivoRecurso("res_metadata", "doc_documento_id_tercero_proveedor"), "17");
            return tb;
        }

        /// <summary>
        /// Builds the ALQ option table: eight rows with ids 0 to 7 in row order. The last label is
        /// read from a gas_gasto key, not an equ_alquiler one.
        /// </summary>
        public System.Data.DataTable f_dtt_ALQ() {
            System.Data.DataTable tb;
            tb = new System.Data.DataTable();
            tb.Columns.Add("id", typeof(string));
            tb.Columns.Add("tt", typeof(string));
            s_agregarATabla(ref tb, web.f_str_textoDesdeArchivoRecurso("res_metadata", "doc_documento_alquiler_prioridad"), "0");
            s_agregarATabla(ref tb, web.f_str_textoDesdeArchivoRecurso("res_metadata", "equ_alquiler_fechalimite_fh"), "1");
            s_agregarATabla(ref tb, web.f_str_textoDesdeArchivoRecurso("res_metadata", "equ_alquiler_alquiler_codigo"), "2");
            s_agregarATabla(ref tb, web.f_str_textoDesdeArchivoRecurso("res_metadata", "equ_alquiler_fechacompromiso_ff"), "3");
            s_agregarATabla(ref tb, web.f_str_textoDesdeArchivoRecurso("res_metadata", "equ_alquiler_fechafin_ff"), "4");
            s_agregarATabla(ref tb, web.f_str_textoDesdeArchivoRecurso("res_metadata", "equ_alquiler_tipofactura"), "5");
            s_agregarATabla(ref tb, web.f_str_textoDesdeArchivoRecurso("res_metadata", "equ_alquiler_observaciones"), "6");
            s_agregarATabla(ref tb, web.f_str_textoDesdeArchivoRecurso("res_metadata", "gas_gasto_id_usuario_asignado"), "7");
            return tb;
        }

        /// <summary>
        /// Appends one row to a table that must already have string columns named "id" and "tt";
        /// NewRow throws otherwise. Duplicate ids are not checked, so a repeated id would give two
        /// rows with the same value.
        /// </summary>
        private void s_agregarATabla(ref System.Data.DataTable p_dtt, string p_str_tt, string p_str_id) {
            System.Data.DataRow dr;
            dr = p_dtt.NewRow();
            dr["id"] = p_str_id;
            dr["tt"] = p_str_tt;
            p_dtt.Rows.Add(dr);
        }

        /// <summary>
        /// Loads the stored param settings for the current company into the checkbox lists. This
        /// method only ticks items and never unticks them, so any boxes left ticked by
        /// s_inicializarControlesParametros stay ticked.
        /// </summary>
        private void s_enlazarParametros() {
            System.Data.DataTable dtt;
            string valor;
            string descripcion;
            
            // Runs before the query so the lists exist when the loop below tries to match item
            // values against them.
            s_inicializarControlesParametros();

            // Filters on modulo 'param' and on the current company id added into the filter text,
            // sorts by eid, and returns only the config, valor and descripcion columns.
            dtt = capadatos.samm_datos.gen_config.f_dttgen_configes("modulo = 'param' and eid=" + web.f_str_empresaActual() + "", "eid", "config, valor, descripcion", web.f_str_empresaActual());
            // No stored rows means the company has never saved. All five field lists start fully
            // ticked, while chb_camposSolFormn (the hidden-fields list) is left as it is.
            if (dtt.Rows.Count == 0)
            {
                foreach (System.Web.UI.WebControls.ListItem item in this.chb_camposEquipos.Items)
                    item.Selected = true;
                foreach (System.Web.UI.WebControls.ListItem item in this.chb_camposOT.Items)
                    item.Selected = true;
                foreach (System.Web.UI.WebControls.ListItem item in this.chb_camposSolicitud.Items)
                    item.Selected = true;
                foreach (System.Web.UI.WebControls.ListItem item in this.chb_camposOC.Items)
                    item.Selected = true;
                foreach (System.Web.UI.WebControls.ListItem item in this.chb_camposALQ.Items)
                    item.Selected = true;
            }
            
            // Each row names one list in its config column and holds comma-separated item values
            // in valor. For example, valor "2,5" ticks the items whose Value is "2" and "5".
            // Values are compared exactly as strings, so " 5" with a space matches nothing. Rows
            // with an unknown config name are skipped.
            foreach (System.Data.DataRow dr in dtt.Rows)
            {
                // Conversions.ToString turns a DBNull value into an empty string. Split then
                // yields one empty entry, which only ticks an item whose Value is empty.
                valor = Conversions.ToString(dr["valor"]);
                descripcion = Conversions.ToString(dr["descripcion"]);
                switch (dr["config"].ToString()) {
                    case "CamposEquipos":
                        foreach (string val in valor.Split(','))
                        {
                            foreach (System.Web.UI.WebControls.ListItem item in chb_camposEquipos.Items)
                                if (val == item.Value)
                                    item.Selected = true; 
                        }
                        break;
                    case "CamposOT":
                        foreach (string val in valor.Split(','))
                        {
                            foreach (System.Web.UI.WebControls.ListItem item in chb_camposOT.Items)
                                if (val == item.Value)
                                    item.Selected = true;
                        }
                        // Only the CamposOT row also sets a tooltip, using that row's descripcion
                        // on the contract alarm-days label.
                        this.lbl_diasAlarmaContratos.ToolTip = descripcion;
                        break;
                    case "CamposSolicitud":
                        foreach (string val in valor.Split(','))
                        {
                            foreach (System.Web.UI.WebControls.ListItem item in chb_camposSolicitud.Items)
                                if (val == item.Value)
                                    item.Selected = true;
                        }
                        break;
                    case "CamposOC":
                        foreach (string val in valor.Split(','))
                        {
                            foreach (System.Web.UI.WebControls.ListItem item in chb_camposOC.Items)
                                if (val == item.Value)
                                    item.Selected = true;
                        }
                        break;
                    // Fills chb_camposSolFormn, the same list that btn_guardarParametros_Click
                    // saves back under OcultarCamposSolicitud.
                    case "OcultarCamposSolicitud":
                        foreach (string val in valor.Split(','))
                        {
                            foreach (System.Web.UI.WebControls.ListItem item in this.chb_camposSolFormn.Items)
                                if (val == item.Value)
                                    item.Selected = true;
                        }
                        break;
                    case "CamposALQ":
                        foreach (string val in valor.Split(','))
                        {
                            foreach (System.Web.UI.WebControls.ListItem item in this.chb_camposALQ.Items)
                                if (val == item.Value)
                                    item.Selected = true;
                        }
                        break;
                }
            }
        }

        /// <summary>
        /// Saves the ticked state of the six lists. The query is not filtered by eid in its text;
        /// the company is passed only as the last argument. Updates happen only when at least one
        /// row comes back. The insert branch creates all six rows at once, so a company holding
        /// some but not all rows never gets the missing ones created here.
        /// </summary>
        protected void btn_guardarParametros_Click(object sender, System.Web.UI.ImageClickEventArgs e)
        {
            capadatos.samm_datos.gen_config config_ = null;
            System.Data.DataTable dtt_ = capadatos.samm_datos.gen_config.f_dttgen_configes("modulo = 'param'", "eid", "id, config", web.f_str_empresaActual());
            if (dtt_.Rows.Count > 0)
            {
                foreach (System.Data.DataRow dr in dtt_.Rows)
                {
                    // Loads each stored row by its id, with the current user passed to the
                    // constructor, so the update applies to that same record.
                    config_ = new capadatos.samm_datos.gen_config(Conversions.ToInteger(dr["id"]), web.f_int_usuarioActual());
                    switch (dr["config"].ToString())
                    {
                        case "CamposEquipos":
                            // Join rule used in every case: each ticked value gets a leading comma
                            // and the first one is then removed. With values "1" and "3" ticked,
                            // the text is ",1,3", which becomes "1,3". With nothing ticked it
                            // stays "", so the saved value is empty.
                            string valor = "";
                            foreach (System.Web.UI.WebControls.ListItem item in this.chb_camposEquipos.Items)
                                if (item.Selected)
                                    valor += "," + item.Value;
                            config_.a_str_valor = (valor != "") ? valor.Substring(1) : "";
                            break;
                        case "CamposOT":
                            string valor1 = "";
                            foreach (System.Web.UI.WebControls.ListItem item in this.chb_camposOT.Items)
                                if (item.Selected)
                                    valor1 += "," + item.Value;
                            config_.a_str_valor = (valor1 != "") ? valor1.Substring(1) : "";
                            break;
                        case "CamposSolicitud":
                            string valor2 = "";
                            foreach (System.Web.UI.WebControls.ListItem item in this.chb_camposSolicitud.Items)
                                if (item.Selected)
                                    valor2 += "," + item.Value;
                            config_.a_str_valor = (valor2 != "") ? valor2.Substring(1) : "";
                            break;
                        case "CamposOC":
                            string valor3 = "";
                            foreach (System.Web.UI.WebControls.ListItem item in this.chb_camposOC.Items)
                                if (item.Selected)
                                    valor3 += "," + item.Value;
                            config_.a_str_valor = (valor3 != "") ? valor3.Substring(1) : "";
                            break;
                        case "OcultarCamposSolicitud":
                            string valor4 = "";
                            foreach (System.Web.UI.WebControls.ListItem item in this.chb_camposSolFormn.Items)
                                if (item.Selected)
                                    valor4 += "," + item.Value;
                            config_.a_str_valor = (valor4 != "") ? valor4.Substring(1) : "";
                            break;
                        case "CamposALQ":
                            string valor5 = "";
                            foreach (System.Web.UI.WebControls.ListItem item in this.chb_camposALQ.Items)
                                if (item.Selected)
                                    valor5 += "," + item.Value;
                            config_.a_str_valor = (valor5 != "") ? valor5.Substring(1) : "";
                            break;
                    }
                    // Runs for every returned row, including rows whose config name matches no
                    // case. Those rows are updated without a_str_valor being assigned here.
                    config_.f_strActualizar(null);
                }
            }
            else
            {
                // This is the first save for the company. It inserts CamposEquipos, CamposOT,
                // CamposOC, CamposSolicitud, CamposALQ and OcultarCamposSolicitud, in that order,
                // using the same comma-join rule as above.
                string valor = "";
                foreach (System.Web.UI.WebControls.ListItem item in this.chb_camposEquipos.Items)
                    if (item.Selected)
                        valor += "," + item.Value;
                valor = (valor != "") ? valor.Substring(1) : "";
                s_insertarConfig("param", "CamposEquipos", valor);

                valor = "";
                foreach (System.Web.UI.WebControls.ListItem item in this.chb_camposOT.Items)
                    if (item.Selected)
                        valor += "," + item.Value;
                valor = (valor != "") ? valor.Substring(1) : "";
                s_insertarConfig("param", "CamposOT", valor);

                valor = "";
                foreach (System.Web.UI.WebControls.ListItem item in this.chb_camposOC.Items)
                    if (item.Selected)
                        valor += "," + item.Value;
                valor = (valor != "") ? valor.Substring(1) : "";
                s_insertarConfig("param", "CamposOC", valor);
                
                valor = "";
                foreach (System.Web.UI.WebControls.ListItem item in this.chb_camposSolicitud.Items)
                    if (item.Selected)
                        valor += "," + item.Value;
                valor = (valor != "") ? valor.Substring(1) : "";
                s_insertarConfig("param", "CamposSolicitud", valor);

                valor = "";
                foreach (System.Web.UI.WebControls.ListItem item in this.chb_camposALQ.Items)
                    if (item.Selected)
                        valor += "," + item.Value;
                valor = (valor != "") ? valor.Substring(1) : "";
                s_insertarConfig("param", "CamposALQ", valor);

                // Uses f_str_CBL2String, which applies the same join rule as the inline loops
                // above.
                s_insertarConfig("param", "OcultarCamposSolicitud", f_str_CBL2String(ref chb_camposSolFormn));
            }
        }

        /// <summary>
        /// Inserts one new gen_config row for the current user, passing the license and the current
        /// company id to f_strInsertar. No check is made for an existing row with the same config
        /// name, so calling it twice creates duplicates.
        /// </summary>
        private void s_insertarConfig(string p_str_modulo, string p_str_config, string p_str_valor) {
            capadatos.samm_datos.gen_config config_;
            config_ = new capadatos.samm_datos.gen_config(web.f_int_usuarioActual());
            config_.a_str_config = p_str_config;
            config_.a_str_modulo = p_str_modulo;
            config_.a_str_valor = p_str_valor;
            config_.f_strInsertar(web.f_str_licencia(true), web.f_str_empresaActual(), null);
        }

        /// <summary>
        /// Returns the ticked item values of a checkbox list as one comma-separated string, in list
        /// order. For example, ticked values "4" and "7" give "4,7". An empty string means nothing
        /// is ticked.
        /// </summary>
        private string f_str_CBL2String(ref System.Web.UI.WebControls.CheckBoxList cbl)
        {
            string str = "";
            foreach (System.Web.UI.WebControls.ListItem item in cbl.Items)
                if (item.Selected)
                    str += "," + item.Value;
            if (str != "") str = str.Substring(1);
            return str;
        }

        /// <summary>
        /// Applies a comma-separated string to a list. Unlike s_enlazarParametros, it clears every
        /// tick first, so the result shows exactly the listed values. For example, "2,9" leaves
        /// only items 2 and 9 ticked. An empty string ticks only an item whose Value is empty.
        /// </summary>
        private void s_enlazarCBL(ref System.Web.UI.WebControls.CheckBoxList cbl, string t_str_valor)
        {
            foreach (System.Web.UI.WebControls.ListItem item in cbl.Items)
                item.Selected = false;
            foreach (string str in t_str_valor.Split(','))
                foreach (System.Web.UI.WebControls.ListItem item in cbl.Items)
                    if (str == item.Value)
                        item.Selected = true;
        }

        /// <summary>
        /// Fills the list with catalog types, showing tipoCatalogo as the text and id as the value,
        /// and only when the list is empty. Calling it again does not add duplicates, but it never
        /// refreshes a list that already has items.
        /// </summary>
        private void s_llenarCBLconTipoCatalogo(ref System.Web.UI.WebControls.CheckBoxList cbl)
        {
            System.Data.DataTable dtt_;
            if (cbl.Items.Count == 0)
            {
                // The company id is looked up through f_str_empresaActual with the table name
                // cat_tipoCatalogo, not through the call with no arguments used elsewhere in this
                // class.
                dtt_ = capadatos.samm_datos.cat_tipoCatalogo.f_dttcat_tipoCatalogos("", "", "id,tipoCatalogo", web.f_str_empresaActual("cat_tipoCatalogo"));
                foreach (System.Data.DataRow dr in dtt_.Rows)
                    cbl.Items.Add(new System.Web.UI.WebControls.ListItem(Conversions.ToString(dr["tipoCatalogo"]), Conversions.ToString(dr["id"])));
            }
        }
    }
}
