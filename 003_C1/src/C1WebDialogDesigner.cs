/*
 * Supplies design-time behaviour for the dialog control. Two collections are built on first access
 * and then cached: an action list with a ShowOnLoad item and an About item, and a set of
 * autoformats made from dialog themes. Initialize gives a page-less dialog the page being
 * designed, so the dialog's page-dependent calls have a page at design time. GetDesignTimeHtml
 * registers an editable Content region, then renders the dialog through a DialogFrame into a
 * string.
 */
using System;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.Drawing.Design;
using System.Reflection;
using System.Security.Permissions;
using System.Web;
using System.Web.UI;
using System.Web.UI.Design;
using System.Web.UI.Design.WebControls;
using System.Web.UI.HtmlControls;
using System.Web.UI.WebControls;
using System.IO;

/// <summary>
/// Provides design-mode support for the C1WebDialog control.
/// </summary>
[SupportsPreviewControl(true)]
internal class C1WebDialogDesigner :
    System.Web.UI.Design.ControlDesigner
{
    private DesignerActionListCollection _actionsListsCollection;
    private DesignerAutoFormatCollection _autoFmtCollection;

    /// <summary>
    /// Gets the design-time action list collection for a component.
    /// </summary>
    public override DesignerActionListCollection ActionLists
    {
        get
        {
            // Built once and cached, so every later read returns the same collection with its
            // single action list.
            if (_actionsListsCollection == null)
            {
                _actionsListsCollection = new DesignerActionListCollection();
                _actionsListsCollection.Add(new C1WebDialogActionList(this));
            }
            return _actionsListsCollection;
        }
    }

    /// <summary>
    /// Gets a collection of pre-defined autoformats for the dialog.
    /// </summary>
    public override DesignerAutoFormatCollection AutoFormats
    {
        get
        {
            // Themes are added in the order listed, which is their order in the collection.
            if (_autoFmtCollection == null)
            {
                _autoFmtCollection = new DesignerAutoFormatCollection();
                // If any theme or autoformat throws, the remaining themes are skipped and the
                // collection keeps the formats already added; it is still cached, so the build is
                // not retried.
                try
                {
                    _autoFmtCollection.Add(this.GetAutoFormat(ThemeFactory.CreateEmptyTheme()));
                    _autoFmtCollection.Add(this.GetAutoFormat(ThemeFactory.CreateOffice2007BlackTheme()));
                    _autoFmtCollection.Add(this.GetAutoFormat(ThemeFactory.CreateOffice2007BlueTheme()));
                    _autoFmtCollection.Add(this.GetAutoFormat(ThemeFactory.CreateOffice2007SilverTheme()));
                    _autoFmtCollection.Add(this.GetAutoFormat(new SoftGreyTheme("OS X", "OSX")));
                    _autoFmtCollection.Add(this.GetAutoFormat(new WhiteTheme("Quicktime", "Quicktime")));
                    _autoFmtCollection.Add(this.GetAutoFormat(new LightGreyTheme("Vista", "Vista")));
                    _autoFmtCollection.Add(this.GetAutoFormat(new ButtonAlignedTheme("Vista Aero", "VistaAero")));
                    _autoFmtCollection.Add(this.GetAutoFormat(new PlainButtonAlignedTheme("Vista Aero - Close", "VistaAeroClose")));
                    _autoFmtCollection.Add(this.GetAutoFormat(new WindowsClassicTheme("Windows Classic", "WinClassic")));
                    _autoFmtCollection.Add(this.GetAutoFormat(new WinXPBlueTheme("Windows XP Blue", "WinXPBlue")));
                    _autoFmtCollection.Add(this.GetAutoFormat(new WinXPOliveTheme("Windows XP Olive", "WinXPOlive")));
                    _autoFmtCollection.Add(this.GetAutoFormat(new WinXPRoyaleTheme("Windows XP Royale/ Energy Blue", "WinXPRoyale")));
                    _autoFmtCollection.Add(this.GetAutoFormat(new WinXPSilverTheme("Windows XP Silver", "WinXPSilver")));
                    _autoFmtCollection.Add(this.GetAutoFormat(new WinXPZuneTheme("Windows XP Zune", "WinXPZune")));
                    _autoFmtCollection.Add(this.GetAutoFormat(new SlateTheme("WMP 11", "WMP11")));
                }
                catch
                { }
            }
            return _autoFmtCollection;
        }
    }

    /// <summary>
    /// Converts one theme into a designer autoformat by delegating to the shared DialogTheme
    /// factory.
    /// </summary>
    private DesignerAutoFormat GetAutoFormat(DialogTheme theme)
    {
        return DialogTheme.CreateAutoFormat(theme);
    }

    /// <summary>
    /// This method is called by the designer initializing it.
    /// </summary>
    /// <param name="component">The component being designed.</param>
    public override void Initialize(IComponent component)
    {
        base.Initialize(component);
        // The cast requires the designed component to be a C1WebDialog; any other component throws
        // here.
        C1WebDialog dialog = (C1WebDialog)this.Component;

        // Fills in a page only when the dialog has none and the root designer's component is a
        // Page; C1WebDialog needs Page to build web-resource URLs and script descriptors, and its
        // script manager lookup throws without one.
        if (dialog.Page == null&&RootDesigner!=null && RootDesigner.Component is System.Web.UI.Page)
        {
            dialog.Page = (System.Web.UI.Page)RootDesigner.Component;
        }
    }

    /// <summary>
    /// This method returns html markup that is used at design-time to represent this control.
    /// </summary>
    /// <returns>HTML markup that can be used to represent this control at design-time.</returns>
    public override string GetDesignTimeHtml(System.Web.UI.Design.DesignerRegionCollection regions)
    {
        System.IO.TextWriter writer = new System.IO.StringWriter();

        HtmlTextWriter tw = new HtmlTextWriter(writer);

        // The editable region is named Content, and the false argument means it is not limited to
        // server controls.
        regions.Add(new EditableDesignerRegion(this, "Content", false));

        // Uses the same DialogFrame preview that C1WebDialog.Render writes in design mode, so both
        // show the dialog alike.
        WebControl control = new DialogFrame((C1WebDialog)this.Component);
        control.RenderControl(tw);
        return writer.ToString();
    }
}

/// <summary>
/// Designer action list to simplify getting started with the control
/// </summary> 
internal class C1WebDialogActionList : DesignerActionList
{
    C1WebDialogDesigner _designer;

    public C1WebDialogActionList(C1WebDialogDesigner designer)
        : base(designer.Component)
    {
        _designer = designer;
    }

    public override DesignerActionItemCollection GetSortedActionItems()
    {
        DesignerActionItemCollection actions = new DesignerActionItemCollection();

        actions.Add(new DesignerActionPropertyItem("ShowOnLoad", "ShowOnLoad", "Properties", string.Empty));
        // The About label takes the product name from the executing assembly's
        // AssemblyProductAttribute, and the final true also offers the item as a designer verb.
        actions.Add(new DesignerActionMethodItem(this, "AboutBox", string.Format("About {0}...", (Attribute.GetCustomAttribute(Assembly.GetExecutingAssembly(), typeof(AssemblyProductAttribute)) as AssemblyProductAttribute).Product), "About", true));

        return actions;
    }

    public bool GetShowOnLoad()
    {
        return (bool)TypeDescriptor.GetProperties(Component)["ShowOnLoad"].GetValue(Component);
    }

    public void SetShowOnLoad(bool value)
    {
        // Writing through the property descriptor's SetValue, rather than calling the dialog
        // directly, lets a sited component report the change to the designer.
        TypeDescriptor.GetProperties(Component)["ShowOnLoad"].SetValue(Component, value);
    }

    public void AboutBox()
    {
        LicenseValidator.ShowAboutDialog(Component);
    }
}
