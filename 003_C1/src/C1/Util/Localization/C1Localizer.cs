/*
 * Replaces user-visible strings of Windows Forms controls and designer descriptions and categories
 * with entries from four lazily built tables. The first lookup through any entry point builds all
 * four tables at once for the current culture. Description and category attributes then consult
 * their tables, and GetString serves code. Form localization picks a per-form table by control
 * name or base type name. It then walks the control tree, tooltips, menus, tool strips, grids and
 * extra objects, using each current text as the key and replacing it only when the table has an
 * entry.
 */
using System;
using System.ComponentModel;
using System.Collections.Specialized;
using System.Collections;
using System.Globalization;

using System.Windows.Forms;

//namespace C1.Util.Localization, localization purpose
namespace C1.Util.Localization
{
    [AttributeUsage(AttributeTargets.All)]
        class C1DescriptionAttribute : DescriptionAttribute
    {
        /// <summary>
        /// Key still waiting to be resolved; it is set to null after the first Description read, so
        /// the table lookup happens at most once per attribute.
        /// </summary>
        private string _key;
        public C1DescriptionAttribute(string key)
        {
            _key = key;
            // Until localized, the key doubles as the description text, so a missing table entry
            // leaves the key itself visible.
            DescriptionValue = key;
        }

        public C1DescriptionAttribute(string key, string description)
        {
            _key = key;
            // Fallback text kept when the description table has no entry for the key.
            DescriptionValue = description;
        }

        public override string Description
        {
            get
            {
                // On the first read a table entry, if any, replaces DescriptionValue. Clearing
                // _key afterwards makes later reads return the stored value without another
                // lookup, even when nothing was found.
                if (_key != null)
                {
                    string s = C1Localizer.GetStringDescription(_key);
                    if (s != null)
                        DescriptionValue = s;
                    _key = null;
                }
                return base.Description;
            }
        }
    }

    [AttributeUsage(AttributeTargets.All)]
        class C1CategoryAttribute : CategoryAttribute
    {

        public C1CategoryAttribute(string name)
            : base(name)
        {
        }

        /// <summary>
        /// CategoryAttribute calls this to translate its category name; a missing table entry
        /// returns the name unchanged, e.g. "Behavior" stays "Behavior" when the table has no such
        /// key.
        /// </summary>
        protected override string GetLocalizedString(string value)
        {
            string localizedValue = C1Localizer.GetStringCategory(value);
            return (localizedValue == null ? value : localizedValue);
        }
    }

    /// <summary>
    /// The C1Localizer provides static methods for looking up WebEditor localized strings.
    /// It is intended for programmatic usage only and not meant to declaratively
    /// localize instances of classes.
    /// </summary>
    class C1Localizer
    {
        #region Static tables lazy initialization

        /// <summary>
        /// Tables keyed by source text or key: descriptions, categories, general strings, and
        /// per-form tables whose values are themselves Hashtables. All stay null until InitTables
        /// runs.
        /// </summary>
        private static Hashtable _htDesc;
        private static Hashtable _htCat;
        private static Hashtable _htGetStr;
        private static Hashtable _htForms;

        /// <summary>
        /// Creates all four tables together and hands them, with the current culture's name, to
        /// StringTables.InitTables. The null check in any accessor therefore triggers a single
        /// build covering every table.
        /// </summary>
        private static void InitTables()
        {
            CultureInfo c = CultureInfo.CurrentCulture;
            _htDesc = new Hashtable();
            _htCat = new Hashtable();
            _htGetStr = new Hashtable();
            _htForms = new Hashtable();
            StringTables.InitTables(_htDesc, _htCat, _htGetStr, _htForms, c.Name);

        }

        #endregion

        #region Runtime localization and lookup

        /// <summary>
        /// Returns null when the key is absent, which lets C1DescriptionAttribute keep its fallback
        /// text.
        /// </summary>
        internal static string GetStringDescription(string key)
        {
            if (_htDesc == null)
                InitTables();
            return (string)_htDesc[key];
        }

        internal static string GetStringCategory(string key)
        {
            if (_htCat == null)
                InitTables();
            return (string)_htCat[key];
        }

        /// <summary>
        /// Unlike the description and category lookups, a miss returns the key itself, so callers
        /// get displayable text instead of null.
        /// </summary>
        internal static string GetString(string key)
        {
            if (_htGetStr == null)
                InitTables();
            string s = (string)_htGetStr[key];
            return (s == null ? key : s);
        }

        /// <summary>
        /// Applies only the table registered under the form's Name; a form without one is left
        /// untouched, and base types are not consulted, unlike LocalizeInheritedForm.
        /// </summary>
        internal static void LocalizeForm(Control frm, IContainer components)
        {
            if (_htForms == null)
                InitTables();
            if (_htForms != null && _htForms.Contains(frm.Name))
            {
                Hashtable ht = (Hashtable)_htForms[frm.Name];
                LocalizeControl(frm, components, ht);
            }
        }

        internal static void LocalizeInheritedForm(Control frm, IContainer components, object[] miscObjects)
        {
            if (_htForms == null)
                InitTables();
            if (_htForms != null)
            {
                // find the localization tables for all the ancestor types and localize
                // note: for controls not declared specifically in our dicts, we use
                // inheritance to get the localization from the parent dict.
                // this is how we localize the controls inside the TaskStrip custom user control.

                Type t = frm.GetType();
                // The first key is the instance's Name. Later keys are each base type's name
                // without its namespace, e.g. base type MyApp.Dialogs.BaseForm gives "BaseForm".
                string name = frm.Name;
                // Walks from the form's own type up through its base types, applying every table
                // that matches, the derived name first and then each ancestor.
                while (true)
                {
                    if (_htForms.Contains(name))
                    {
                        Hashtable ht = (Hashtable)_htForms[name];
                        LocalizeControl(frm, components, ht);
                        if (miscObjects != null)
                        {
                            foreach (object o in miscObjects)
                                LocalizeMiscObject(o, ht);
                        }
                    }
                    t = t.BaseType;
                    // Stops as soon as the base type is no longer a Control, e.g. at Component, so
                    // the walk never reaches Object or a null BaseType.
                    if (!typeof(Control).IsAssignableFrom(t))
                        break;
                    name = t.FullName.Replace(t.Namespace + ".", string.Empty);
                }
            }
        }

        internal static void LocalizeInheritedForm(Control frm, IContainer components)
        {
            LocalizeInheritedForm(frm, components, null);
        }

        /// <summary>
        /// Localizes one control and then, recursively, all its children with the same table and
        /// the same components container. Every lookup uses the control's current text as the key,
        /// and only a hit changes it.
        /// </summary>
        internal static void LocalizeControl(Control ctl, IContainer components, Hashtable ht)
        {
            // Text of the control itself
            string str = Lookup(ctl.Text, ht);
            if (str != null)
                ctl.Text = str;

            if (ctl.ContextMenu != null)
                LocalizeContextMenuItems(ctl.ContextMenu.MenuItems, ht);

            // A UserControl passed no container gets one built from the ToolTip values in its
            // non-public instance fields, so its tooltips can still be localized. That container
            // is then handed down to its children.
            if (ctl is UserControl && components == null)
            {
                foreach (System.Reflection.FieldInfo fi in ctl.GetType().GetFields(System.Reflection.BindingFlags.NonPublic | System.Reflection.BindingFlags.Instance))
                {
                    if (fi.FieldType == typeof(ToolTip))
                    {
                        ToolTip tipExtra = fi.GetValue(ctl) as ToolTip;
                        if (components == null)
                        {
                            components = new Container();
                        }
                        components.Add(tipExtra);
                    }
                }
            }

            // Update the tool-tips
            if (components != null)
            {
                // Each ToolTip keeps a tip per control; this control's current tip text is the
                // lookup key.
                foreach (IComponent ic in components.Components)
                {
                    ToolTip tip = ic as ToolTip;
                    if (tip != null)
                    {
                        str = tip.GetToolTip(ctl);
                        str = Lookup(str, ht);
                        if (str != null)
                            tip.SetToolTip(ctl, str);
                    }
                }
            }

            // Runs on the text after lookup, with angle brackets marking the link part. E.g. "See
            // <here> now" has '<' at 4 and '>' at 9 and becomes "See here now" with LinkArea(4,
            // 9-4-1=4), covering "here". Without a bracket pair the whole text is the link.
            if (ctl is LinkLabel)
            {
                //<string here>
                str = ctl.Text;
                LinkLabel linklbl = null;
                if (ctl is LinkLabel)
                    linklbl = (LinkLabel)ctl;

                int beginIndex = str.IndexOf('<');
                int endIndex = str.IndexOf('>');

                if (beginIndex > -1 && endIndex > -1 && endIndex > beginIndex)
                {
                    str = str.Replace("<", "");
                    str = str.Replace(">", "");
                    linklbl.Text = str;
                    linklbl.LinkArea = new LinkArea(beginIndex, endIndex - beginIndex - 1);
                }
                else
                {
                    linklbl.LinkArea = new LinkArea(0, str.Length);
                }
            }

            // ToolBar buttons carry their own caption, tooltip and optional drop-down menu, none
            // of which are child controls, so they need this separate pass.
            if (ctl is ToolBar)
            {
                foreach (ToolBarButton tbb in ((ToolBar)ctl).Buttons)
                {
                    // caption
                    str = Lookup(tbb.Text, ht);
                    if (str != null)
                        tbb.Text = str;
                    // tooltip
                    str = Lookup(tbb.ToolTipText, ht);
                    if (str != null)
                        tbb.ToolTipText = str;

                    // context menus attached to toolbar buttons
                    // seems like this case is not currently handled elsewhere.
                    if (tbb.DropDownMenu != null && tbb.DropDownMenu.MenuItems != null)
                        LocalizeContextMenuItems(tbb.DropDownMenu.MenuItems, ht);
                }
            }
            if (ctl is ToolStrip)
            {
                LocalizeToolStripItems(((ToolStrip)ctl).Items, ht);
            }
            if (ctl is StatusStrip)
            {
                LocalizeToolStripItems(((StatusStrip)ctl).Items, ht);
            }

            // The tab's Text was already handled by the generic lookup above; only its tooltip
            // needs a separate pass.
            if (ctl is TabPage)
            {
                TabPage page = (TabPage)ctl;
                str = Lookup(page.ToolTipText, ht);
            
                if (str != null)
                    page.ToolTipText = str;
            }
            
            // A form's main menu is not in Controls, so its items are translated here.
            if (ctl is Form)
            {
                Form frm = ctl as Form;
                if (frm != null && frm.Menu != null)
                    LocalizeContextMenuItems(frm.Menu.MenuItems, ht);
            }

            // DataGrid column captions live in table and column styles rather than in child
            // controls.
            if (ctl is DataGrid)
            {
                DataGrid grid = ctl as DataGrid;
                if (grid != null)
                    LocalizeDataGridTableStyles(grid.TableStyles, ht);
            }

            // Recurse on all child controls
            foreach (Control c in ctl.Controls)
                LocalizeControl(c, components, ht);
        }

        /// <summary>
        /// Recurses into submenus, so a whole menu tree is translated with one table.
        /// </summary>
        internal static void LocalizeContextMenuItems(Menu.MenuItemCollection items, Hashtable ht)
        {
            foreach (MenuItem mi in items)
            {
                string str = Lookup(mi.Text, ht);
                if (str != null)
                    mi.Text = str;
                if (mi.MenuItems != null)
                    LocalizeContextMenuItems(mi.MenuItems, ht);
            }
        }

        /// <summary>
        /// Order matters: ListView.ColumnHeaderCollection also implements IList, so it is tested
        /// before the generic IList branch, which only handles string entries.
        /// </summary>
        private static void LocalizeMiscObject(object obj, Hashtable ht)
        {
            if (obj is ContextMenu)
                LocalizeContextMenuItems(((ContextMenu)obj).MenuItems, ht);
            else if (obj is ListView.ColumnHeaderCollection)
                LocalizeListViewColumnHeaders((ListView.ColumnHeaderCollection)obj, ht);
            else if (obj is FileDialog)
                LocalizeFileDialog((FileDialog)obj, ht);
            else if (obj is IList) // also ObjectCollection, StringCollection (derive from CollectionBase, IList)
                LocalizeStringIList((IList)obj, ht);
        }

        private static void LocalizeListViewColumnHeaders(ListView.ColumnHeaderCollection headers, Hashtable ht)
        {
            if (headers != null)
            {
                foreach (System.Windows.Forms.ColumnHeader header in headers)
                {
                    string localized = Lookup(header.Text, ht);
                    if (localized != null)
                        header.Text = localized;
                }
            }
        }

        /// <summary>
        /// Title and Filter are each looked up as whole strings, so a filter such as "Text
        /// files|*.txt" needs a table entry for that full text.
        /// </summary>
        private static void LocalizeFileDialog(FileDialog dialog, Hashtable ht)
        {
            if (dialog != null)
            {
                string localizedTitle = Lookup(dialog.Title, ht);
                if (localizedTitle != null)
                    dialog.Title = localizedTitle;

                string localizedFilter = Lookup(dialog.Filter, ht);
                if (localizedFilter != null)
                    dialog.Filter = localizedFilter;
            }
        }

        /// <summary>
        /// Only column header texts change; table styles just supply their column styles.
        /// </summary>
        private static void LocalizeDataGridTableStyles(GridTableStylesCollection styles, Hashtable ht)
        {
            if (styles != null)
            {
                foreach (DataGridTableStyle tableStyle in styles)
                    LocalizeDataGridColumnStyles(tableStyle.GridColumnStyles, ht);
            }
        }

        private static void LocalizeDataGridColumnStyles(GridColumnStylesCollection styles, Hashtable ht)
        {
            if (styles != null)
            {
                foreach (DataGridColumnStyle colStyle in styles)
                {
                    string localized = Lookup(colStyle.HeaderText, ht);
                    if (localized != null)
                        colStyle.HeaderText = localized;
                }
            }
        }

        /// <summary>
        /// Translates Text and ToolTipText of each item, descends into the drop-down children of
        /// menu items and drop-down or split buttons, and translates the string entries of combo
        /// boxes.
        /// </summary>
        private static void LocalizeToolStripItems(ToolStripItemCollection tsic, Hashtable ht)
        {
            if (tsic != null)
            {
                foreach (ToolStripItem tsi in tsic)
                {
                    //ToolStripItem contains Text and ToolTipText.
                    string localized = Lookup(tsi.Text, ht);
                    if (localized != null)
                    {
                        tsi.Text = localized;
                    }
                    localized = Lookup(tsi.ToolTipText, ht);
                    if (localized != null)
                    {
                        tsi.ToolTipText = localized;
                    }
                    //Process other specific ToolStripItems.
                    if (tsi is ToolStripDropDownItem)
                    {
                        //ToolStripMenuItem, ToolStripDropDownButton, ToolStripSplitButton
                        //As these three items are derived from ToolStripDropDownItem,
                        //they contain DropDownItems property which is child items.
                        LocalizeToolStripItems(((ToolStripDropDownItem)tsi).DropDownItems, ht);
                    }
                    else if (tsi is ToolStripComboBox)
                    {
                        //For compatible with old version, here process combo box.
                        LocalizeStringIList(((ToolStripComboBox)tsi).Items, ht);
                    }

                }
            }
        }

        /// <summary>
        /// Null or empty text yields null, meaning "leave unchanged"; otherwise the Hashtable
        /// indexer returns null for a key it lacks, with the same meaning.
        /// </summary>
        internal static string Lookup(string key, Hashtable ht)
        {
            if (!(string.IsNullOrEmpty(key)))
                return (string)ht[key];
            else
                return null;
        }

        /// <summary>
        /// Replaces string entries in place by index; read-only lists and non-string entries are
        /// left as they are.
        /// </summary>
        private static void LocalizeStringIList(IList list, Hashtable ht)
        {
            if (list != null && !list.IsReadOnly)
            {
                for (int i = 0; i < list.Count; i++)
                {
                    string s = list[i] as string;
                    if (s != null)
                    {
                        s = Lookup(s, ht);
                        if (s != null)
                            list[i] = s;
                    }
                }
            }
        }

        #endregion
    }
}
