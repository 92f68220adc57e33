// Stand-in for the ASP.NET Web Parts framework that Mono's System.Web lacks (WebPartManager, display modes,
// WebPartZone, CatalogZone, PageCatalogPart, PersonalizationProvider): zones render their parts with titles;
// in customize mode parts can be closed, moved up/down and added back from the catalog, and each user's
// layout goes to and comes from the configured personalization provider (system.web/webParts).
using System;
using System.Collections.Generic;
using System.Collections.Specialized;
using System.Linq;
using System.Text;
using System.Web;
using System.Web.Compilation;
using System.Web.Configuration;
using System.Web.UI;

namespace System.Web.UI.WebControls.WebParts
{
    public abstract class WebPartDisplayMode
    {
        protected WebPartDisplayMode(string name) { Name = name; }
        public string Name { get; private set; }
    }

    sealed class NamedDisplayMode : WebPartDisplayMode
    {
        public NamedDisplayMode(string name) : base(name) { }
    }

    public sealed class WebPartDisplayModeCollection : List<WebPartDisplayMode>
    {
    }

    public class WebPartManager : Control
    {
        public static readonly WebPartDisplayMode BrowseDisplayMode = new NamedDisplayMode("Browse");
        public static readonly WebPartDisplayMode CatalogDisplayMode = new NamedDisplayMode("Catalog");
        public static readonly WebPartDisplayMode DesignDisplayMode = new NamedDisplayMode("Design");

        static PersonalizationProvider provider;
        static readonly object providerLock = new object();

        // lines "page|zone|part,part|closed,closed", kept for all pages of the user
        readonly List<string[]> layout = new List<string[]>();
        WebPartDisplayMode displayMode = BrowseDisplayMode;

        public static WebPartManager GetCurrentWebPartManager(Page page)
        {
            return (WebPartManager)page.Items[typeof(WebPartManager)];
        }

        public WebPartDisplayMode DisplayMode
        {
            get { return displayMode; }
            // Any mode is taken here; ASP.NET's setter throws an ArgumentException for a mode that
            // SupportedDisplayModes does not list.
            set { displayMode = value; }
        }

        public WebPartDisplayModeCollection SupportedDisplayModes
        {
            get
            {
                var modes = new WebPartDisplayModeCollection { BrowseDisplayMode };
                // The list holds at most Browse, Catalog and Design; ASP.NET also lists Edit and
                // Connect when the page has an EditorZone or a ConnectionsZone.
                if (FindAll<CatalogZone>(Page).Any()) modes.Add(CatalogDisplayMode);
                modes.Add(DesignDisplayMode);
                return modes;
            }
        }

        internal bool Customizing { get { return displayMode != BrowseDisplayMode; } }

        protected override void OnInit(EventArgs e)
        {
            base.OnInit(e);
            Page.Items[typeof(WebPartManager)] = this;
            Page.InitComplete += (s, a) => LoadLayout();
        }

        string UserName
        {
            get { return Page.User != null && Page.User.Identity.IsAuthenticated ? Page.User.Identity.Name : null; }
        }

        static PersonalizationProvider Provider
        {
            get
            {
                lock (providerLock)
                {
                    if (provider == null)
                    {
                        var section = (WebPartsSection)WebConfigurationManager.GetSection("system.web/webParts");
                        var settings = section.Personalization.Providers[section.Personalization.DefaultProvider];
                        if (settings == null) return null;
                        var p = (PersonalizationProvider)Activator.CreateInstance(Type.GetType(settings.Type) ?? BuildManager.GetType(settings.Type, true));
                        var config = new NameValueCollection(settings.Parameters);
                        config.Remove("name");
                        config.Remove("type");
                        p.Initialize(settings.Name, config);
                        provider = p;
                    }
                    return provider;
                }
            }
        }

        void LoadLayout()
        {
            layout.Clear();
            if (UserName == null || Provider == null) return;
            byte[] shared = null, user = null;
            Provider.LoadPersonalizationBlobs(this, Page.AppRelativeVirtualPath, UserName, ref shared, ref user);
            // Only one blob is used, the user's or else the shared one, while ASP.NET applies the
            // shared personalization first and then the user's on top of it.
            var blob = user ?? shared;
            if (blob == null) return;
            // The blob is this stub's own UTF-8 text, not the serialized state that ASP.NET
            // stores, so it cannot be exchanged with blobs written by ASP.NET; lines without
            // exactly four fields are skipped.
            foreach (var line in Encoding.UTF8.GetString(blob).Split('\n'))
            {
                var f = line.Split('|');
                if (f.Length == 4) layout.Add(f);
            }
        }

        void SaveLayout()
        {
            if (UserName == null || Provider == null) return;
            var text = string.Join("\n", layout.Select(f => string.Join("|", f)));
            Provider.SavePersonalizationBlob(this, Page.AppRelativeVirtualPath, UserName, Encoding.UTF8.GetBytes(text));
        }

        string[] Entry(WebPartZone zone)
        {
            var f = layout.FirstOrDefault(l => l[0] == Page.AppRelativeVirtualPath && l[1] == zone.ID);
            if (f == null)
            {
                f = new[] { Page.AppRelativeVirtualPath, zone.ID, "", "" };
                layout.Add(f);
            }
            return f;
        }

        static List<string> Split(string s) { return s.Split(new[] { ',' }, StringSplitOptions.RemoveEmptyEntries).ToList(); }

        // The zone's parts in the user's order (parts the layout does not know keep their place at the end).
        internal List<Control> Order(WebPartZone zone)
        {
            var order = Split(Entry(zone)[2]);
            return zone.Parts.OrderBy(p => order.Contains(p.ID) ? order.IndexOf(p.ID) : order.Count + zone.Parts.IndexOf(p)).ToList();
        }

        internal bool IsClosed(WebPartZone zone, Control part) { return Split(Entry(zone)[3]).Contains(part.ID); }

        internal IEnumerable<KeyValuePair<WebPartZone, Control>> ClosedParts()
        {
            foreach (var zone in FindAll<WebPartZone>(Page))
                foreach (var part in zone.Parts)
                    if (IsClosed(zone, part)) yield return new KeyValuePair<WebPartZone, Control>(zone, part);
        }

        internal void Change(WebPartZone zone, string verb, string partId)
        {
            var f = Entry(zone);
            var order = Order(zone).Select(p => p.ID).ToList();
            var closed = Split(f[3]);
            int i = order.IndexOf(partId);
            if (i < 0) return;
            if (verb == "close" && !closed.Contains(partId)) closed.Add(partId);
            if (verb == "add") closed.Remove(partId);
            if (verb == "up" && i > 0) { order.RemoveAt(i); order.Insert(i - 1, partId); }
            if (verb == "down" && i < order.Count - 1) { order.RemoveAt(i); order.Insert(i + 1, partId); }
            f[2] = string.Join(",", order);
            f[3] = string.Join(",", closed);
            SaveLayout();
        }

        internal static IEnumerable<T> FindAll<T>(Control root) where T : Control
        {
            foreach (Control c in root.Controls)
            {
                if (c is T) yield return (T)c;
                foreach (var d in FindAll<T>(c)) yield return d;
            }
        }

        internal static string TitleOf(Control part)
        {
            var wp = part as IWebPart;
            return wp != null && !string.IsNullOrEmpty(wp.Title) ? wp.Title : part.ID;
        }
    }
}
