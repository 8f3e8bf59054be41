// Stands in for the external inventory system behind interfaces.IDAE.interfaces.ASW.chaneme,
// which can't be had here. It answers from its own small data file, inventario.csv (embedded),
// one line per template and reference: plantilla;referencia;descripcion;bodega;disponible.
namespace interfaces.IDAE.interfaces.ASW {

    public class chaneme {

        /// <summary>The rows of the templates asked (comma-separated) for the references asked.</summary>
        public System.Data.DataTable f_dtt_datos(string p_str_plantillas, string[] p_str_referencias) {
            var t_dtt = new System.Data.DataTable("inventario");
            foreach (var t_str_col in new[] { "plantilla", "referencia", "descripcion", "bodega" })
                t_dtt.Columns.Add(t_str_col, typeof(string));
            t_dtt.Columns.Add("disponible", typeof(decimal));
            var t_lst_plantillas = System.Array.ConvertAll((p_str_plantillas ?? "").Split(','), s => s.Trim());
            var t_lst_referencias = p_str_referencias ?? new string[0];
            using (var t_str = typeof(chaneme).Assembly.GetManifestResourceStream("inventario.csv"))
            using (var t_lec = new System.IO.StreamReader(t_str)) {
                string t_str_linea;
                while ((t_str_linea = t_lec.ReadLine()) != null) {
                    var c = t_str_linea.Split(';');
                    if (c.Length == 5 && System.Array.IndexOf(t_lst_plantillas, c[0]) >= 0 && System.Array.IndexOf(t_lst_referencias, c[1]) >= 0)
                        t_dtt.Rows.Add(c[0], c[1], c[2], c[3], decimal.Parse(c[4], System.Globalization.CultureInfo.InvariantCulture));
                }
            }
            return t_dtt;
        }
    }
}
