// Stands in for AjaxControlToolkit's FilteredTextBoxExtender (the toolkit is not served here): only
// what the application sets (TargetControlID, FilterType, ValidChars); the target box refuses, in the
// browser, the keys of characters not allowed.
using System;
using System.Web;
using System.Web.UI;

namespace AjaxControlToolkit {

    [Flags]
    public enum FilterTypes { Custom = 1, Numbers = 2 }

    public class FilteredTextBoxExtender : Control {

        public string TargetControlID { get; set; }
        public FilterTypes FilterType { get; set; } = FilterTypes.Custom;

        public string ValidChars {
            get { return (string)ViewState["ValidChars"] ?? ""; }
            set { ViewState["ValidChars"] = value; }
        }

        protected override void OnPreRender(EventArgs e) {
            base.OnPreRender(e);
            Control target = NamingContainer.FindControl(TargetControlID);
            if (target == null || !target.Visible)
                return;
            string validos = ValidChars;
            if ((FilterType & FilterTypes.Numbers) != 0) validos += "0123456789";
            Page.ClientScript.RegisterStartupScript(GetType(), target.ClientID, string.Format(
                "document.getElementById('{0}').onkeypress=function(e){{e=e||window.event;var c=e.charCode||e.keyCode;return c<32||{1}.indexOf(String.fromCharCode(c))>=0;}};",
                target.ClientID, HttpUtility.JavaScriptStringEncode(validos, true)), true);
        }
    }
}
