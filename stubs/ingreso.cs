// Stands in for the application's sign-in (not part of the code here): a request whose session has
// no user gets the user, company, role and client configured in appSettings (usuario, empresa, rol,
// cliente), as a signed-in session holds them.
using System;
using System.Configuration;
using System.Web;

namespace stubs {

    public class ingreso : IHttpModule {

        public void Init(HttpApplication p_app) {
            p_app.PostAcquireRequestState += (s, e) => {
                var sesion = HttpContext.Current.Session;
                if (sesion == null || sesion["id_usuario"] != null)
                    return;
                sesion["id_usuario"] = ConfigurationManager.AppSettings["usuario"];
                sesion["id_empresa"] = ConfigurationManager.AppSettings["empresa"];
                sesion["id_rol"] = ConfigurationManager.AppSettings["rol"];
                sesion["id_cliente"] = ConfigurationManager.AppSettings["cliente"];
            };
        }

        public void Dispose() {
        }
    }
}
