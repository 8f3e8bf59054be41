using System;
using System.Collections;
using System.Configuration;
using System.Data;
using System.IO;
using System.Text.RegularExpressions;
using System.Web;
using capadatos.samm_datos;

namespace samm_web {

    /// <summary>
    /// Current user, company, role, client and licence (the session that the sign-in fills and the
    /// configuration), resource texts, attachment folders and user preferences.
    /// </summary>
    public static class web {

        public static string f_str_textoDesdeArchivoRecurso(string p_str_archivo, string p_str_llave) {
            return Convert.ToString(HttpContext.GetGlobalResourceObject(p_str_archivo, p_str_llave));
        }

        private static object f_obj_sesion(string p_str_llave) {
            return HttpContext.Current.Session[p_str_llave];
        }

        public static int f_int_usuarioActual() {
            return Convert.ToInt32(f_obj_sesion("id_usuario"));
        }

        /// <summary>The session's company; "" for a table whose rows are not kept per company.</summary>
        public static string f_str_empresaActual(string p_str_tabla = "") {
            if (p_str_tabla != "" && !samm_logica.Aplicacion.f_bol_tablaMultiempresa(p_str_tabla))
                return "";
            return Convert.ToString(f_obj_sesion("id_empresa"));
        }

        public static string f_str_rolActual() {
            return Convert.ToString(f_obj_sesion("id_rol"));
        }

        public static int f_int_clienteAutenticado() {
            return Convert.ToInt32(f_obj_sesion("id_cliente"));
        }

        /// <summary>The licence configured for the installation, unchanged.</summary>
        public static string f_str_licencia(bool p_bol_completa = false) {
            return ConfigurationManager.AppSettings["licencia"];
        }

        /// <summary>
        /// The files of an attachment folder (archivos/&lt;table&gt;/&lt;id&gt; under the web root; leading
        /// "../", "./", "~/" and "/" are dropped) as rows of archivo (name) and link (URL).
        /// </summary>
        public static DataTable f_dtt_archivosXcarpeta(string p_str_ruta) {
            DataTable dtt = new DataTable();
            dtt.Columns.Add("archivo", typeof(string));
            dtt.Columns.Add("link", typeof(string));
            string ruta = "~/" + Regex.Replace(p_str_ruta.Replace('\\', '/'), @"^(\.{1,2}/|~/|/)+", "").TrimEnd('/') + "/";
            string carpeta = HttpContext.Current.Server.MapPath(ruta);
            if (!Directory.Exists(carpeta))
                return dtt;
            string[] archivos = Directory.GetFiles(carpeta);
            Array.Sort(archivos, StringComparer.Ordinal);
            foreach (string archivo in archivos)
                dtt.Rows.Add(Path.GetFileName(archivo), VirtualPathUtility.ToAbsolute(ruta) + HttpUtility.UrlPathEncode(Path.GetFileName(archivo)));
            return dtt;
        }

        /// <summary>
        /// Renames each column to its res_metadata text (key table_column, else the column's own
        /// name), so grids show localised headers; a column with no text keeps its name.
        /// </summary>
        public static DataColumnCollection f_colV_nombreColumnas(DataColumnCollection p_colV_columnas, string p_str_tabla) {
            foreach (DataColumn col in p_colV_columnas) {
                string texto = f_str_textoDesdeArchivoRecurso("res_metadata", p_str_tabla + "_" + col.ColumnName);
                if (texto == "")
                    texto = f_str_textoDesdeArchivoRecurso("res_metadata", col.ColumnName);
                if (texto != "")
                    col.ColumnName = texto;
            }
            return p_colV_columnas;
        }

        /// <summary>A preference of the current user ("" when none); all of them are cached in Session("preferencias").</summary>
        public static string f_str_leerPreferencia(string p_str_llave) {
            Hashtable preferencias = f_obj_sesion("preferencias") as Hashtable;
            if (preferencias == null) {
                preferencias = new Hashtable();
                foreach (DataRow dr in conexion.f_dtt_consultar("select preferencia, valor from gen_preferencia where active=1 and id_usuario=@p0", "", f_int_usuarioActual()).Rows)
                    preferencias[dr["preferencia"]] = dr["valor"];
                HttpContext.Current.Session["preferencias"] = preferencias;
            }
            return Convert.ToString(preferencias[p_str_llave]);
        }

        /// <summary>Stores a preference of the current user; callers clear Session("preferencias") afterwards.</summary>
        public static void s_guardarPreferencia(string p_str_llave, string p_str_valor) {
            if (conexion.f_obj_ejecutar("update gen_preferencia set valor=@p2, active=1 where id_usuario=@p0 and preferencia=@p1 returning id", null, f_int_usuarioActual(), p_str_llave, p_str_valor) == null)
                conexion.f_obj_ejecutar("insert into gen_preferencia (id_usuario, preferencia, valor) values (@p0, @p1, @p2)", null, f_int_usuarioActual(), p_str_llave, p_str_valor);
        }
    }
}
