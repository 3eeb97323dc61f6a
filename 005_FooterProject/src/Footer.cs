using System;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.HtmlControls;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using System.ComponentModel;

namespace FooterProject
{
    [DefaultProperty("Text")]
    [ToolboxData("<{0}:Footer runat=server></{0}:Footer>")]
    public class Footer : WebControl
    {
        [Bindable(true)]
        [Category("Appearance")]
        [DefaultValue("Your custom text")]
        [Localizable(true)]
        [Description("Extra piece of information you can add to the footer")]
        public string Text
        {
            get
            {
                // A missing entry means Text was never set, so the getter returns the DefaultValue
                // text; an empty string is returned unchanged.
                String text = (String)ViewState["Text"];
                return ((text == null) ? "Your custom text" : text);
            }

            set
            {
                ViewState["Text"] = value;
            }
        }

        protected override void RenderContents(HtmlTextWriter output)
        {
            // WebControl's Render wraps this output in the control's outer tag.
            output.Write("<hr/>");
            output.WriteFullBeginTag("table");
            output.WriteFullBeginTag("tr");
            output.WriteFullBeginTag("td");
            output.Write("Copyright Contoso 2009");
            output.WriteEndTag("td");
            output.WriteFullBeginTag("td");
            output.Write("<a href='http://www.contoso.example'>www.contoso.example</a>");
            output.WriteEndTag("td");
            output.WriteFullBeginTag("td");
            output.Write(Text);
            output.WriteEndTag("td");
            output.WriteEndTag("tr");
            output.WriteEndTag("table");
        }
    }
}
