using System;
using System.Web.UI;
using System.Web.UI.WebControls;

namespace samm_web {

    /// <summary>What a page hosting popup controls holds for them across postbacks.</summary>
    public interface IPopup {
        string a_str_parametro { get; set; }
    }

    /// <summary>
    /// Base of the user controls: the record they show (a_int_idRegistro, kept in ViewState), bound
    /// by s_enlazar(id) or set up by s_establecerParametro(parameter), and an Aceptar event.
    /// </summary>
    public class Componente : UserControl {

        public event EventHandler Aceptar;

        public int a_int_idRegistro {
            get { return ViewState["a_int_idRegistro"] == null ? 0 : (int)ViewState["a_int_idRegistro"]; }
            set { ViewState["a_int_idRegistro"] = value; }
        }

        /// <summary>The hosting page, which holds the popup parameter.</summary>
        public IPopup a_obj_pop {
            get { return (IPopup)Page; }
        }

        public virtual void s_enlazar(int p_int_id) {
            a_int_idRegistro = p_int_id;
        }

        public virtual void s_establecerParametro(string p_str_parametro) {
        }

        protected void OnAceptar(object sender, CommandEventArgs e) {
            if (Aceptar != null)
                Aceptar(sender, e);
        }
    }

    public class FormularioASPX : Page {
    }

    public class FormularioMobile : Page {
    }
}
