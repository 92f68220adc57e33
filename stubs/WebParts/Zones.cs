// Stand-in for the ASP.NET Web Parts zones that Mono's System.Web lacks (see WebPartManager.cs).
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Linq;
using System.Web;
using System.Web.UI;

namespace System.Web.UI.WebControls.WebParts
{
    [ParseChildren(true), PersistChildren(false)]
    public abstract class ZoneBase : WebControl, INamingContainer, IPostBackEventHandler
    {
        protected ZoneBase() : base(HtmlTextWriterTag.Div) { }

        [PersistenceMode(PersistenceMode.InnerProperty), TemplateInstance(TemplateInstance.Single), Browsable(false)]
        public ITemplate ZoneTemplate { get; set; }

        public string HeaderText { get; set; }

        protected WebPartManager Manager { get { return WebPartManager.GetCurrentWebPartManager(Page); } }

        protected override void OnInit(EventArgs e)
        {
            base.OnInit(e);
            EnsureChildControls();
        }

        protected override void CreateChildControls()
        {
            Controls.Clear();
            if (ZoneTemplate != null) ZoneTemplate.InstantiateIn(this);
        }

        internal List<Control> Parts
        {
            get { return Controls.Cast<Control>().Where(c => !(c is LiteralControl)).ToList(); }
        }

        protected void RenderHeader(HtmlTextWriter writer)
        {
            if (string.IsNullOrEmpty(HeaderText)) return;
            writer.AddAttribute(HtmlTextWriterAttribute.Class, "ZoneHeader");
            writer.RenderBeginTag(HtmlTextWriterTag.Div);
            writer.WriteEncodedText(HeaderText);
            writer.RenderEndTag();
        }

        protected void RenderVerb(HtmlTextWriter writer, string verb, string partId, string text)
        {
            writer.AddAttribute(HtmlTextWriterAttribute.Href, Page.ClientScript.GetPostBackClientHyperlink(this, verb + ":" + partId, true));
            writer.AddAttribute(HtmlTextWriterAttribute.Class, "WebPartVerb");
            writer.RenderBeginTag(HtmlTextWriterTag.A);
            writer.WriteEncodedText(text);
            writer.RenderEndTag();
            writer.Write(" ");
        }

        public void RaisePostBackEvent(string eventArgument)
        {
            int colon = eventArgument.IndexOf(':');
            if (colon > 0) OnVerb(eventArgument.Substring(0, colon), eventArgument.Substring(colon + 1));
        }

        protected abstract void OnVerb(string verb, string partId);
    }

    public class WebPartZone : ZoneBase
    {
        protected override void RenderContents(HtmlTextWriter writer)
        {
            var manager = Manager;
            RenderHeader(writer);
            foreach (var part in manager.Order(this))
            {
                if (manager.IsClosed(this, part)) continue;
                writer.AddAttribute(HtmlTextWriterAttribute.Class, "WebPart");
                writer.AddAttribute(HtmlTextWriterAttribute.Id, part.ClientID + "_chrome");
                writer.RenderBeginTag(HtmlTextWriterTag.Div);
                writer.AddAttribute(HtmlTextWriterAttribute.Class, "WebPartTitle");
                writer.RenderBeginTag(HtmlTextWriterTag.Div);
                writer.WriteEncodedText(WebPartManager.TitleOf(part));
                // Verbs appear only outside browse mode and are limited to up, down and close
                // within one zone; ASP.NET Web Parts also offer minimize in browse mode and move
                // parts between zones by dragging in design mode.
                if (manager.Customizing)
                {
                    writer.Write(" ");
                    RenderVerb(writer, "up", part.ID, "Nach oben");
                    RenderVerb(writer, "down", part.ID, "Nach unten");
                    RenderVerb(writer, "close", part.ID, "Schließen");
                }
                writer.RenderEndTag();
                part.RenderControl(writer);
                writer.RenderEndTag();
            }
        }

        protected override void OnVerb(string verb, string partId)
        {
            if (verb == "up" || verb == "down" || verb == "close") Manager.Change(this, verb, partId);
        }
    }

    public class CatalogZone : ZoneBase
    {
        protected override void Render(HtmlTextWriter writer)
        {
            if (Manager.Customizing) base.Render(writer);
        }

        protected override void RenderContents(HtmlTextWriter writer)
        {
            RenderHeader(writer);
            foreach (var catalog in Parts.OfType<PageCatalogPart>())
            {
                writer.AddAttribute(HtmlTextWriterAttribute.Class, "CatalogPart");
                writer.RenderBeginTag(HtmlTextWriterTag.Ul);
                foreach (var closed in Manager.ClosedParts())
                {
                    writer.RenderBeginTag(HtmlTextWriterTag.Li);
                    writer.WriteEncodedText(WebPartManager.TitleOf(closed.Value) + " ");
                    RenderVerb(writer, "add", closed.Key.UniqueID + "/" + closed.Value.ID, "Hinzufügen");
                    writer.RenderEndTag();
                }
                writer.RenderEndTag();
            }
        }

        protected override void OnVerb(string verb, string partId)
        {
            int slash = partId.LastIndexOf('/');
            var zone = slash > 0 ? Page.FindControl(partId.Substring(0, slash)) as WebPartZone : null;
            // A part goes back only to the zone it was closed in, unlike ASP.NET's catalog, where
            // the user picks the zone to add it to.
            if (verb == "add" && zone != null) Manager.Change(zone, "add", partId.Substring(slash + 1));
        }
    }

    // Lists the page's closed web parts inside the CatalogZone, which adds them back.
    public class PageCatalogPart : Control
    {
    }
}
