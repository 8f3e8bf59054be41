// The typed classes of the global resources (as a Web Application generates them): each property
// reads its key from App_GlobalResources at run time. Internal, seen by the VB projects, so that they
// do not clash with the classes that ASP.NET generates from App_GlobalResources.
[assembly: System.Runtime.CompilerServices.InternalsVisibleTo("sammcomponentes")]
[assembly: System.Runtime.CompilerServices.InternalsVisibleTo("samm_controles")]

namespace Resources {

    internal static class res_controles {
        public static string seleccione { get { return samm_web.web.f_str_textoDesdeArchivoRecurso("res_controles", "seleccione"); } }
        public static string seleccioneLista { get { return samm_web.web.f_str_textoDesdeArchivoRecurso("res_controles", "seleccioneLista"); } }
        public static string a { get { return samm_web.web.f_str_textoDesdeArchivoRecurso("res_controles", "a"); } }
        public static string desde { get { return samm_web.web.f_str_textoDesdeArchivoRecurso("res_controles", "desde"); } }
        public static string sucursales { get { return samm_web.web.f_str_textoDesdeArchivoRecurso("res_controles", "sucursales"); } }
    }

    internal static class res_etiquetas {
        public static string ver { get { return samm_web.web.f_str_textoDesdeArchivoRecurso("res_etiquetas", "ver"); } }
    }

    internal static class res_metadata {
        public static string doc_evaluacion_id_subtipodocumento { get { return samm_web.web.f_str_textoDesdeArchivoRecurso("res_metadata", "doc_evaluacion_id_subtipodocumento"); } }
        public static string doc_documento_fecha_fh { get { return samm_web.web.f_str_textoDesdeArchivoRecurso("res_metadata", "doc_documento_fecha_fh"); } }
        public static string doc_documento_fechasugerida_fh { get { return samm_web.web.f_str_textoDesdeArchivoRecurso("res_metadata", "doc_documento_fechasugerida_fh"); } }
        public static string doc_documento_id_tercero_cliente { get { return samm_web.web.f_str_textoDesdeArchivoRecurso("res_metadata", "doc_documento_id_tercero_cliente"); } }
        public static string doc_estadotipodocumento_estadotipodocumento { get { return samm_web.web.f_str_textoDesdeArchivoRecurso("res_metadata", "doc_estadotipodocumento_estadotipodocumento"); } }
    }

}
