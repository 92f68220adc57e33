// Stand-in for ComponentOne WebUI's C1Menu (C1.Web.UI.Controls.C1Menu), which no registry serves:
// a menu of items with links and sub-items, rendered as nested lists; the items live in view state.
using System.Collections;
using System.Collections.Generic;
using System.Web;
using System.Web.UI;
using System.Web.UI.WebControls;

namespace C1.Web.UI
{
    public enum DOMScrollMode { None, Buttons, Client }
    public enum DOMScrollButtonAlign { Start, End, Both }
    public enum DOMScrollOrientation { Horizontal, Vertical }
}

namespace C1.Web.UI.Controls.C1Menu
{
    public class C1Menu : WebControl
    {
        readonly C1MenuItemCollection items = new C1MenuItemCollection();

        public C1Menu() : base(HtmlTextWriterTag.Div) { }

        public C1MenuItemCollection Items { get { return items; } }

        protected override object SaveViewState()
        {
            return new Pair(base.SaveViewState(), C1MenuItemCollection.Save(items));
        }

        protected override void LoadViewState(object savedState)
        {
            var p = (Pair)savedState;
            base.LoadViewState(p.First);
            C1MenuItemCollection.Load(items, (ArrayList)p.Second);
        }

        protected override void RenderContents(HtmlTextWriter writer)
        {
            RenderItems(writer, items);
        }

        static void RenderItems(HtmlTextWriter writer, C1MenuItemCollection list)
        {
            if (list.Count == 0) return;
            writer.RenderBeginTag(HtmlTextWriterTag.Ul);
            foreach (C1MenuItem item in list)
            {
                writer.RenderBeginTag(HtmlTextWriterTag.Li);
                if (string.IsNullOrEmpty(item.NavigateUrl))
                    writer.RenderBeginTag(HtmlTextWriterTag.Span);
                else
                {
                    writer.AddAttribute(HtmlTextWriterAttribute.Href, item.NavigateUrl);
                    writer.RenderBeginTag(HtmlTextWriterTag.A);
                }
                writer.WriteEncodedText(item.Text ?? "");
                writer.RenderEndTag();
                // Any scroll mode other than None is drawn here as a list capped at
                // ScrollContentHeight with the browser's own scroll bar, where the control shows
                // scroll buttons for the Buttons mode; button align, orientation, step and speed
                // are neither rendered nor kept in view state.
                if (item.Items.Count > 0 && item.ScrollSettings.ScrollMode != DOMScrollMode.None)
                {
                    writer.AddStyleAttribute("max-height", item.ScrollSettings.ScrollContentHeight.ToString());
                    writer.AddStyleAttribute("overflow-y", "auto");
                }
                RenderItems(writer, item.Items);
                writer.RenderEndTag();
            }
            writer.RenderEndTag();
        }
    }

    public class C1MenuItem
    {
        readonly C1MenuItemCollection items = new C1MenuItemCollection();
        readonly C1MenuItemScrollSettings scroll = new C1MenuItemScrollSettings();
        public string Text { get; set; }
        public string NavigateUrl { get; set; }
        public C1MenuItemCollection Items { get { return items; } }
        public C1MenuItemScrollSettings ScrollSettings { get { return scroll; } }
    }

    public class C1MenuItemCollection : List<C1MenuItem>
    {
        internal static ArrayList Save(C1MenuItemCollection list)
        {
            var a = new ArrayList();
            foreach (C1MenuItem i in list)
                a.Add(new Triplet(new Pair(i.Text, i.NavigateUrl),
                    new Pair((int)i.ScrollSettings.ScrollMode, i.ScrollSettings.ScrollContentHeight.ToString()), Save(i.Items)));
            return a;
        }

        internal static void Load(C1MenuItemCollection list, ArrayList saved)
        {
            list.Clear();
            foreach (Triplet t in saved)
            {
                var i = new C1MenuItem { Text = (string)((Pair)t.First).First, NavigateUrl = (string)((Pair)t.First).Second };
                i.ScrollSettings.ScrollMode = (DOMScrollMode)(int)((Pair)t.Second).First;
                i.ScrollSettings.ScrollContentHeight = Unit.Parse((string)((Pair)t.Second).Second);
                Load(i.Items, (ArrayList)t.Third);
                list.Add(i);
            }
        }
    }

    public class C1MenuItemScrollSettings
    {
        public DOMScrollMode ScrollMode { get; set; }
        public Unit ScrollContentHeight { get; set; }
        public DOMScrollButtonAlign ScrollButtonAlign { get; set; }
        public DOMScrollOrientation ScrollOrientation { get; set; }
        public int ScrollStep { get; set; }
        public bool AdjustScrollSpeed { get; set; }
    }
}
