// Stand-in for ComponentOne WebUI's C1Expander (C1.Web.UI.Controls.C1Expander), which no registry serves:
// a header panel that opens and closes the content panel below it.
using System.Web.UI;
using System.Web.UI.WebControls;

namespace C1.Web.UI.Controls.C1Expander
{
    public class C1Expander : WebControl, INamingContainer
    {
        readonly Panel header = new Panel();
        readonly Panel content = new Panel();

        public C1Expander() : base(HtmlTextWriterTag.Div) { }

        public Panel HeaderPanel { get { return header; } }
        public Panel ContentPanel { get { return content; } }
        public bool Expanded { get; set; }

        protected override void CreateChildControls()
        {
            header.ID = "header";
            content.ID = "content";
            Controls.Add(header);
            Controls.Add(content);
        }

        protected override void OnPreRender(System.EventArgs e)
        {
            EnsureChildControls();
            header.CssClass = "C1ExpanderHeader";
            header.Style["cursor"] = "pointer";
            header.Attributes["onclick"] = "var c=document.getElementById('" + content.ClientID + "');c.style.display=c.style.display=='none'?'':'none';";
            content.CssClass = "C1ExpanderContent";
            if (!Height.IsEmpty) content.Style["height"] = Height.ToString();
            content.Style["overflow"] = "auto";
            if (!Expanded) content.Style["display"] = "none";
            base.OnPreRender(e);
        }

        protected override void AddAttributesToRender(HtmlTextWriter writer)
        {
            if (!Width.IsEmpty) writer.AddStyleAttribute(HtmlTextWriterStyle.Width, Width.ToString());
            if (!string.IsNullOrEmpty(CssClass)) writer.AddAttribute(HtmlTextWriterAttribute.Class, CssClass);
            writer.AddAttribute(HtmlTextWriterAttribute.Id, ClientID);
        }
    }
}
