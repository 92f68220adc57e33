using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.Drawing;
using System.Drawing.Design;
using System.Security.Permissions;
using System.Web;
using System.Web.UI;
using System.Web.UI.Design;
using System.Web.UI.Design.WebControls;
using System.Web.UI.HtmlControls;
using System.Web.UI.WebControls;
using C1.Web.Editor;

/// <summary>
/// Represents the C1WebDialog control.
/// </summary>
[DefaultProperty("ContentUrl")]
[ParseChildren(true)]
[ToolboxData("<{0}:C1WebDialog runat=\"server\" Height=\"150px\" Width=\"200px\"></{0}:C1WebDialog>")]
[Designer(typeof(C1WebDialogDesigner))]
[ToolboxBitmap(typeof(C1WebDialog), "C1WebDialog.bmp")]
internal class C1WebDialog: ScriptControl, IC1UrlResolutionService
{
    private bool _fillParent;
    private ScriptManager _ajaxScriptManager;
    private HtmlGenericControl _updateContainer;
    private C1WebDialogTheme _theme;
    /// <summary>
    /// No HTTP context is taken to mean the designer is hosting the control; this is fixed when the
    /// instance is created.
    /// </summary>
    internal bool isDesignMode = HttpContext.Current == null;

    /// <summary>
    /// Represents the C1WebEditor type.
    /// </summary>
    public static Type editorType = typeof(C1WebEditor);

    /// <summary>
    /// Represents a shared resource path of the dialog windows editor.
    /// </summary>
    /// <example>This code loads a dialog specific image:
    /// <code>
    ///     string url = Page.ClientScript.GetWebResourceUrl(this.GetType(),
    ///             C1WebDialog.resourcePrefix + "offline.gif");
    /// </code>
    /// </example>
    public static string resourcePrefix = "C1.Web.Editor.Resources.";

    /// <summary>
    /// Initializes a new instance of the <see cref="C1WebDialog"/> class.
    /// </summary>
    public C1WebDialog()
        : base()
    {
    }


    /// <summary>
    /// Gets a value specifying caption controls set of this dialog.
    /// </summary>
    public DialogCaptionControlsSet GetCaptionControlsSet()
    {
        if (ViewState["CaptionControlsSet"] == null)
            return DialogCaptionControlsSet.All;
        else
            return (DialogCaptionControlsSet)ViewState["CaptionControlsSet"];
    }

    /// <summary>
    /// Sets a value specifying caption controls set of this dialog.
    /// </summary>
    public void SetCaptionControlsSet(DialogCaptionControlsSet value)
    {
        ViewState["CaptionControlsSet"] = value;
    }

    /// <summary>
    /// Gets theme of current dialog.
    /// </summary>
    public C1WebDialogTheme GetTheme()
    {
        // Created lazily and put into tracking mode if the dialog already tracks, so theme changes
        // made after tracking starts get saved.
        if (_theme == null)
        {
            _theme = new C1WebDialogTheme(this);
            if (IsTrackingViewState)
                ((IStateManager)_theme).TrackViewState();
        }
        return _theme;
    }

    /// <summary>
    /// Gets whether the dialog can be moved.
    /// </summary>
    public bool GetAllowMove()
    {
        // Moving is on by default, while resizing below is off by default.
        return (bool)(ViewState["AllowMove"] ?? true);
    }

    /// <summary>
    /// Sets whether the dialog can be moved.
    /// </summary>
    public void SetAllowMove(bool value)
    {
        ViewState["AllowMove"] = value;
    }

    /// <summary>
    /// Gets whether the dialog can be resized.
    /// </summary>
    public bool GetAllowResize()
    {
        return (bool)(ViewState["AllowResize"] ?? false);
    }

    /// <summary>
    /// Sets whether the dialog can be resized.
    /// </summary>
    public void SetAllowResize(bool value)
    {
        ViewState["AllowResize"] = value;
    }

    /// <summary>
    /// Gets the URL of the page to be opened in the dialog. This value 
    /// can be either absolute or relative.
    /// </summary>
    public string GetContentUrl()
    {
        return (string)(ViewState["ContentUrl"] ?? string.Empty);
    }

    /// <summary>
    /// Sets the URL of the page to be opened in the dialog.
    /// </summary>
    public void SetContentUrl(string value)
    {
        ViewState["ContentUrl"] = value;
    }

    /// <summary>
    /// Gets a value indicating whether a control box is displayed in the 
    /// upper-left corner of the dialog.
    /// </summary>
    public bool GetControlBox()
    {
        return (bool)(ViewState["ControlBox"] ?? true);
    }

    /// <summary>
    /// Sets a value indicating whether a control box is displayed.
    /// </summary>
    public void SetControlBox(bool value)
    {
        ViewState["ControlBox"] = value;
    }

    /// <summary>
    /// Gets a reference to the dialog content control.
    /// </summary>
    public Control GetContentContainer()
    {
        // Building child controls first means the container exists even when asked for before
        // rendering.
        EnsureChildControls();
        return this._updateContainer;
    }

    /// <summary>
    /// Gets the CSS class name applied when the control is not active i.e.
    /// does not receive focus.
    /// </summary>
    public string GetInactiveCssClass()
    {
        return (string)(ViewState["InactiveCssClass"] ?? string.Empty);
    }

    /// <summary>
    /// Sets the CSS class name applied when the control is not active.
    /// </summary>
    public void SetInactiveCssClass(string value)
    {
        ViewState["InactiveCssClass"] = value;
    }

    /// <summary>
    /// Gets the DOM element the dialog will be minimized to when the 
    /// minimize button is clicked in the caption.
    /// </summary>
    public string GetMinimizeZoneElementId()
    {
        return (string)(ViewState["MinimizeZoneElementId"] ?? string.Empty);
    }

    /// <summary>
    /// Sets the DOM element the dialog will be minimized to.
    /// </summary>
    public void SetMinimizeZoneElementId(string value)
    {
        ViewState["MinimizeZoneElementId"] = value;
    }

    /// <summary>
    /// Gets whether the dialog window will automatically open when page has loaded.
    /// </summary>
    public bool GetShowOnLoad()
    {
        return (bool)(ViewState["ShowOnLoad"] ?? false);
    }

    /// <summary>
    /// Sets whether the dialog window will automatically open when page has loaded.
    /// </summary>
    public void SetShowOnLoad(bool value)
    {
        ViewState["ShowOnLoad"] = value;
    }

    /// <summary>
    /// Gets a value indicating the starting position of the dialog on the 
    /// page.
    /// </summary>
    public C1WebDialogPosition GetStartPosition()
    {
        return (C1WebDialogPosition)(ViewState["StartPosition"] ?? C1WebDialogPosition.Default);
    }

    /// <summary>
    /// Sets a value indicating the starting position of the dialog on the page.
    /// </summary>
    public void SetStartPosition(C1WebDialogPosition value)
    {
        ViewState["StartPosition"] = value;
    }

    /// <summary>
    /// Gets the initial horizontal position of the dialog, in pixels.
    /// </summary>
    public int GetStartX()
    {
        return (int)(ViewState["StartX"] ?? 0);
    }

    /// <summary>
    /// Sets the initial horizontal position of the dialog, in pixels.
    /// </summary>
    public void SetStartX(int value)
    {
        ViewState["StartX"] = value;
    }

    /// <summary>
    /// Gets the initial vertical position of the dialog, in pixels.
    /// </summary>
    public int GetStartY()
    {
        return (int)(ViewState["StartY"] ?? 0);
    }

    /// <summary>
    /// Sets the initial vertical position of the dialog, in pixels.
    /// </summary>
    public void SetStartY(int value)
    {
        ViewState["StartY"] = value;
    }

    /// <summary>
    /// Gets the caption text of the dialog.
    /// </summary>
    public string GetText()
    {
        return (string)(ViewState["Text"] ?? string.Empty);
    }

    /// <summary>
    /// Sets the caption text of the dialog.
    /// </summary>
    public void SetText(string value)
    {
        ViewState["Text"] = value;
    }

    /// <summary>
    /// Gets the ScriptManager of the page.
    /// </summary>
    private ScriptManager AJAXScriptManager
    {
        get
        {
            // The ScriptManager is looked up once and cached; a missing page or missing
            // ScriptManager throws instead of returning null.
            if (this._ajaxScriptManager == null)
            {
                if (this.Page != null)
                {
                    this._ajaxScriptManager = ScriptManager.GetCurrent(Page);

                    if (this._ajaxScriptManager == null)
                    {
                        throw new InvalidOperationException("ScriptManager control not found on the page!");
                    }

                } 
                else
                {
                    throw new InvalidOperationException("Page can not be null!");
                }
            }
            return this._ajaxScriptManager;
        }
    }

    /// <summary>
    /// Adds a control to the dialog content.
    /// </summary>
    /// <param name="control">The control to add.</param>
    public void AddControl(Control control)
    {
        EnsureChildControls();
        _updateContainer.Controls.Add(control);
    }

    /// <summary>
    /// Resolves a client URL, or an embedded resource URL when the given URL starts with "res:".
    /// </summary>
    /// <param name="url">A string that contains URL to be parsed.</param>
    /// <returns>A resolved url.</returns>
    [Browsable(false), EditorBrowsable(EditorBrowsableState.Never)]
    public string ResolveClientUrlOrResource(string url)
    {
        // The "res:" prefix is stripped and the rest appended to resourcePrefix, so "res:a.gif"
        // becomes "C1.Web.Editor.Resources.a.gif".
        if (url.StartsWith("res:"))
        {
            Page page = Page;
            // In the designer the control may have no page yet, so it is borrowed from the root
            // component of the design host.
            if (page == null && Site != null && isDesignMode)
            {
                // designer time:
                IDesignerHost host = Site.GetService(typeof(IDesignerHost)) as IDesignerHost;
                if (host != null && host.RootComponent != null && host.RootComponent is Control)
                    page = ((Control)host.RootComponent).Page;
            }
            if (page != null)
            {
                return page.ClientScript.GetWebResourceUrl(this.GetType(), BuildResourceName(url.Remove(0, 4)));
            }
        }
        // Also reached for "res:" URLs when no page can be found, so those get passed through as
        // plain client URLs.
        return ResolveClientUrl(url);
    }

    /// <summary>
    /// Returns a collection of client script descriptors for a control.
    /// </summary>
    /// <returns>A collection of <see cref="T:System.Web.UI.ScriptDescriptor"></see> objects that 
    /// represent the client properties and events and that are defined and managed by the server.</returns>
    protected override IEnumerable<ScriptDescriptor> GetScriptDescriptors()
    {
        List<ScriptDescriptor> descriptors = new List<ScriptDescriptor>();

        ScriptControlDescriptor descriptor = new ScriptControlDescriptor("C1.JS.WebEditor.C1WebDialog", this.ClientID);

        descriptor.AddProperty("allowMove", this.GetAllowMove());
        descriptor.AddProperty("allowResize", this.GetAllowResize());
        // Uses Page directly, so this needs a page at run time.
        descriptor.AddProperty("blankImageUrl", Page.ClientScript.GetWebResourceUrl(this.GetType(), resourcePrefix + "DialogWindowSchemes.blank.gif"));
        descriptor.AddProperty("captionButtons", ((IClientObjectProvider)this.GetTheme().CaptionButtons).Value());
        descriptor.AddProperty("captionStyle", ((IClientObjectProvider)this.GetTheme().CaptionStyle).Value());
        descriptor.AddProperty("contentUrl", this.GetContentUrl());
        descriptor.AddProperty("contentStyle", ((IClientObjectProvider)this.GetTheme().ContentStyle).Value());
        descriptor.AddProperty("controlBox", this.GetControlBox());
        descriptor.AddProperty("cssClass", this.CssClass);
        descriptor.AddProperty("dialogBorder", ((IClientObjectProvider)this.GetTheme().DialogBorder).Value());
        descriptor.AddProperty("inactiveCssClass", this.GetInactiveCssClass());
        descriptor.AddProperty("minimizeZoneElementId", this.GetMinimizeZoneElementId());
        descriptor.AddProperty("showOnLoad", this.GetShowOnLoad());
        descriptor.AddProperty("startPosition", this.GetStartPosition());
        descriptor.AddProperty("startX", this.GetStartX());
        descriptor.AddProperty("startY", this.GetStartY());
        descriptor.AddProperty("text", this.GetText());

        // Builds an object literal of the selected flags, such as CloseButton plus Icon giving
        // "{CloseButton:true,Icon:true}"; no flags gives "{}".
        string captionControlsSet = "";

        if ((GetCaptionControlsSet() & DialogCaptionControlsSet.CloseButton) != 0)
        {
            // The comma goes before every entry except the first, so the order of these checks
            // sets the order in the string.
            if (captionControlsSet.Length > 0)
                captionControlsSet += ",";
            captionControlsSet += "CloseButton:true";
        }
        if ((GetCaptionControlsSet() & DialogCaptionControlsSet.Icon) != 0)
        {
            if (captionControlsSet.Length > 0)
                captionControlsSet += ",";
            captionControlsSet += "Icon:true";
        }
        if ((GetCaptionControlsSet() & DialogCaptionControlsSet.MaximizeButton) != 0)
        {
            if (captionControlsSet.Length > 0)
                captionControlsSet += ",";
            captionControlsSet += "MaximizeButton:true";
        }
        if ((GetCaptionControlsSet() & DialogCaptionControlsSet.MinimizeButton) != 0)
        {
            if (captionControlsSet.Length > 0)
                captionControlsSet += ",";
            captionControlsSet += "MinimizeButton:true";
        }
        if ((GetCaptionControlsSet() & DialogCaptionControlsSet.ReloadButton) != 0)
        {
            if (captionControlsSet.Length > 0)
                captionControlsSet += ",";
            captionControlsSet += "ReloadButton:true";
        }
        if ((GetCaptionControlsSet() & DialogCaptionControlsSet.RestoreButton) != 0)
        {
            if (captionControlsSet.Length > 0)
                captionControlsSet += ",";
            captionControlsSet += "RestoreButton:true";
        }
        captionControlsSet = "{" + captionControlsSet + "}";

        descriptor.AddProperty("captionControlsSet", captionControlsSet);

        descriptors.Add(descriptor);

        return descriptors;
    }

    /// <summary>
    /// This method returns a collection of script references for a server control.
    /// </summary>
    /// <returns>A collection of <see cref="T:System.Web.UI.ScriptReference"></see> objects.</returns>
    protected override IEnumerable<ScriptReference> GetScriptReferences()
    {
        // Returns an empty list, so the client scripts must be registered some other way.
        return new List<ScriptReference>();
    }

    /// <summary>
    /// This property returns the enumerated value that will be rendered as the outer-most tag for this control.
    /// </summary>
    protected override HtmlTextWriterTag TagKey
    {
        get { return HtmlTextWriterTag.Table; }
    }

    /// <summary>
    /// Adds the attributes of the outer tag; the dialog is initially hidden.
    /// </summary>
    /// <param name="writer">HtmlTextWriter that is being used to render this control.</param>
    protected override void AddAttributesToRender(HtmlTextWriter writer)
    {
        base.AddAttributesToRender(writer);

        // Rendered hidden; client script is expected to show it.
        writer.AddStyleAttribute(HtmlTextWriterStyle.Display, "none");
    }

    /// <summary>
    /// This method is used to create any child controls.
    /// </summary>
    protected override void CreateChildControls()
    {
        base.CreateChildControls();

        if (_updateContainer == null)
        {
            // The ID is built from the dialog's own ID, so it can be found as
            // "<ID>_UpdateContainer".
            _updateContainer = new HtmlGenericControl("DIV");
            _updateContainer.ID = String.Format("{0}_UpdateContainer", this.ID);
            _updateContainer.Style["display"] = "block";
        }
        // Added on every call, but the container is only built once when it is still null.
        this.Controls.Add(_updateContainer);
    }

    /// <summary>
    /// Releases the resources used by the control.
    /// </summary>
    public override void Dispose()
    {
        base.Dispose();
    }

    /// <summary>
    /// Raises the Init event and gives the content container an ID if it has none.
    /// </summary>
    /// <param name="e">The EventArgs object that the EventHandler associated with the Init event gets.</param>
    protected override void OnInit(EventArgs e)
    {
        base.OnInit(e);
        // Covers a container created before the dialog had its ID.
        if (this._updateContainer != null && String.IsNullOrEmpty(this._updateContainer.ID))
            this._updateContainer.ID = String.Format("{0}_UpdateContainer", this.ID);
    }

    /// <summary>
    /// Raises the PreRender event.
    /// </summary>
    /// <param name="e">The EventArgs object that the EventHandler associated with the PreRender event gets.</param>
    protected override void OnPreRender(EventArgs e)
    {
        base.OnPreRender(e);
    }

    /// <summary>
    /// Renders this control. At run-time the dialog contents and the outer tag are rendered,
    /// at design-time a preview frame of the dialog is rendered.
    /// </summary>
    /// <param name="writer">HtmlTextWriter that is being used to render this control.</param>
    protected override void Render(HtmlTextWriter writer)
    {
        if (!isDesignMode)
        {
            // The contents are rendered before the outer tag, so they end up as siblings ahead of
            // the hidden table, not inside it.
            RenderDialogContents(writer);
            base.Render(writer);
        } else
        {
            // The designer shows a preview frame instead of the real markup.
            WebControl control = new DialogFrame(this);
            control.RenderControl(writer);
        }
    }

    /// <summary>
    /// Left empty so base rendering does not output the children inside the table;
    /// RenderDialogContents outputs them instead.
    /// </summary>
    protected override void RenderContents(HtmlTextWriter writer)
    {
    }

    /// <summary>
    /// Renders the content of this control at run-time.
    /// </summary>
    /// <param name="writer">HtmlTextWriter that is being used to render this control.</param>
    protected virtual void RenderDialogContents(HtmlTextWriter writer)
    {
        base.RenderContents(writer);
    }

    internal static string BuildResourceName(string name)
    {
        return string.Format(resourcePrefix + "{0}", name);
    }

    internal bool GetFillParent()
    {
        return this._fillParent;
    }

    internal void SetFillParent(bool value)
    {
        this._fillParent = value;
    }

    /// <summary>
    /// Width and height are saved and restored because clearing the control style would otherwise
    /// clear them too.
    /// </summary>
    internal void ResetStyles()
    {
        Unit w = Width;
        Unit h = Height;
        ControlStyle.Reset();
        Width = w;
        Height = h;
        GetTheme().Reset();
    }

    #region View state
    /// <summary>
    /// This method is used to load data for properties that are in the view state.
    /// </summary>
    /// <param name="savedState">The object containing view state.</param>
    protected override void LoadViewState(object savedState)
    {
        // Slot 0 holds the control's own state and slot 1 the theme's, the same layout
        // SaveViewState writes.
        if (savedState != null)
        {
            object[] state = (object[])savedState;
            base.LoadViewState(state[0]);
            ((IStateManager)GetTheme()).LoadViewState(state[1]);
        }
    }

    /// <summary>
    /// This method is called at the phase right before the ViewState of the control gets saved. At this point all child controls 
    /// are already saved in the ViewState.
    /// </summary>
    /// <returns>The ViewState of the control as an object.</returns>
    protected override object SaveViewState()
    {
        object[] state = new object[2];

        state[0] = base.SaveViewState();
        // Without a theme there is nothing to save, and creating one here is avoided.
        state[1] = _theme != null ? ((IStateManager)_theme).SaveViewState() : null;

        // Returns null when both slots are empty, so nothing is added to the page's view state.
        if (!(ViewStateClass.AllIsNull(state)))
            return state;
        return null;
    }

    /// <summary>
    /// This method starts tracking the state of the control.
    /// </summary>
    protected override void TrackViewState()
    {
        base.TrackViewState();
        // Only a theme that already exists is tracked here; one created later is tracked by
        // GetTheme.
        if (this._theme != null)
            ((IStateManager)_theme).TrackViewState();
    }
    #endregion
}
