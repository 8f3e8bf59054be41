<%@ Page Language="C#" %>
<%@ Implements Interface="samm_web.IPopup" %>
<script runat="server">
    // Hosts one user control: ?control=<name> loads controles/<name>.ascx; on the first load ?id=N calls
    // s_enlazar(N), ?p=text calls s_establecerParametro(text). Shows the control's own events below it.
    public string a_str_parametro {
        get { return (string)ViewState["a_str_parametro"]; }
        set { ViewState["a_str_parametro"] = value; }
    }

    private Control m_ctl;

    protected override void OnInit(EventArgs e) {
        base.OnInit(e);
        if (Request.QueryString["control"] == null)
            return;
        m_ctl = LoadControl("~/controles/" + System.IO.Path.GetFileName(Request.QueryString["control"]) + ".ascx");
        m_ctl.ID = "ctl";
        foreach (System.Reflection.EventInfo ev in m_ctl.GetType().GetEvents()) {
            if (ev.EventHandlerType != typeof(EventHandler) || !ev.DeclaringType.IsSubclassOf(typeof(UserControl)))
                continue;
            string nombre = ev.Name;
            ev.AddEventHandler(m_ctl, new EventHandler(delegate(object s, EventArgs a) {
                CommandEventArgs c = a as CommandEventArgs;
                lbl_eventos.Text += nombre + (c == null ? "" : ": " + c.CommandName + " " + c.CommandArgument) + "; ";
            }));
        }
        plh_control.Controls.Add(m_ctl);
    }

    protected void Page_Load(object sender, EventArgs e) {
        samm_web.Componente componente = m_ctl as samm_web.Componente;
        if (IsPostBack || componente == null)
            return;
        if (Request.QueryString["id"] != null)
            componente.s_enlazar(int.Parse(Request.QueryString["id"]));
        else if (Request.QueryString["p"] != null)
            componente.s_establecerParametro(Request.QueryString["p"]);
    }
</script>
<!DOCTYPE html>
<html>
<head runat="server"><title>Ejemplo</title></head>
<body>
    <form id="form1" runat="server">
        <asp:ScriptManager ID="scm" runat="server" />
        <asp:PlaceHolder ID="plh_control" runat="server" />
        <p>Eventos: <asp:Label ID="lbl_eventos" runat="server" EnableViewState="false" /></p>
    </form>
</body>
</html>
