// A plain stand-in for ASP.NET's WebPartZone, for the example site under Mono: Mono's System.Web
// has no WebPartZone (nor WebPartManager), and its WebPart cannot render itself (Direction throws
// NotImplementedException). It is no zone: it only holds the web parts declared inside it and,
// in place of each part's own rendering, writes a box with the part's title and child controls.
using System.Web.UI;
using System.Web.UI.WebControls.WebParts;

namespace WebPartsStandIn
{
    public class WebPartZone : Control
    {
        protected override void Render(HtmlTextWriter writer)
        {
            foreach (Control child in Controls)
            {
                WebPart part = child as WebPart;
                if (part == null)
                    continue;
                writer.Write("<div style='border:1px solid gray; margin:4px; padding:4px'><b>");
                writer.WriteEncodedText(part.Title);
                writer.Write("</b><br/>");
                foreach (Control partChild in part.Controls)
                    partChild.RenderControl(writer);
                writer.Write("</div>");
            }
        }
    }
}
