/*
 * Provides a property-builder page that lets a user edit the editor's style objects through
 * copies. Each time the page becomes visible, it rebuilds a tree of style nodes, each tagged with
 * a StyleCache holding a private copy of one editor style. The property grid edits that copy, not
 * the editor. Execute() writes every copy back onto the editor's live style, while Reset and Reset
 * all clear only the copies. The page must be bound with Execute(dialog) first, and the
 * initialized flag keeps tree and grid events from marking the page changed during setup.
 */
using System;
using System.Text;
using System.Windows.Forms;
using C1.Web.Editor;
using C1.Web.Editor.Styles;
using C1.Util.Localization;
using Style = System.Web.UI.WebControls.Style;


internal class StylesPanel : UserControl, ICommandHandler
{
	internal System.Windows.Forms.PropertyGrid propertyGrid;
	private System.Windows.Forms.TreeView treeObjects;

	private System.ComponentModel.IContainer components;
    private Button btnReset;
	private Button btnResetAll;
	private LinedLabel linedLabel2;
	private LinedLabel linedLabel1;

	private C1WebEditor editor = null;

	/// <summary>
	/// False while the tree is being rebuilt, so selection and grid events raised by that setup are
	/// ignored.
	/// </summary>
	private bool initialized = false;
	private PropertyBuilderDialog dialog = null;

	/// <summary>
	/// Constructor.
	/// </summary>
	public StylesPanel()
	{
		InitializeComponent();
		C1.Util.Localization.C1Localizer.LocalizeForm(this, components); 
	}

	/// <summary>
	/// Clean up any resources being used.
	/// </summary>
	protected override void Dispose(bool disposing)
	{
		if (disposing)
		{
			if (components != null)
			{
				components.Dispose();
			}
		}
		base.Dispose(disposing);
	}

    #region " Component Designer generated code "

    /// <summary>
    /// Required method for Designer support - do not modify
    /// the contents of this method with the code editor.
    /// </summary>
    private void InitializeComponent()
    {
		this.treeObjects = new System.Windows.Forms.TreeView();
		this.propertyGrid = new System.Windows.Forms.PropertyGrid();
		this.btnReset = new System.Windows.Forms.Button();
		this.linedLabel1 = new LinedLabel();
		this.linedLabel2 = new LinedLabel();
		this.btnResetAll = new System.Windows.Forms.Button();
		this.SuspendLayout();
		// 
		// treeObjects
		// 
		this.treeObjects.HideSelection = false;
		this.treeObjects.Location = new System.Drawing.Point(8, 20);
		this.treeObjects.Name = "treeObjects";
		this.treeObjects.Size = new System.Drawing.Size(455, 155);
		this.treeObjects.TabIndex = 9;
		this.treeObjects.AfterSelect += new System.Windows.Forms.TreeViewEventHandler(this.treeObjects_AfterSelect);
		// 
		// propertyGrid
		// 
		this.propertyGrid.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
        | System.Windows.Forms.AnchorStyles.Left) 
        | System.Windows.Forms.AnchorStyles.Right));
		this.propertyGrid.HelpVisible = false;
		this.propertyGrid.Location = new System.Drawing.Point(8, 196);
		this.propertyGrid.Name = "propertyGrid1";
		this.propertyGrid.PropertySort = System.Windows.Forms.PropertySort.Alphabetical;
		this.propertyGrid.Size = new System.Drawing.Size(455, 180);
		this.propertyGrid.TabIndex = 11;
		this.propertyGrid.ToolbarVisible = false;
		this.propertyGrid.PropertyValueChanged += new System.Windows.Forms.PropertyValueChangedEventHandler(this.propertyGrid_PropertyValueChanged);
		// 
		// btnReset
		// 
		this.btnReset.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
		this.btnReset.Location = new System.Drawing.Point(297, 382);
		this.btnReset.Name = "btnReset";
		this.btnReset.Size = new System.Drawing.Size(80, 23);
		this.btnReset.TabIndex = 12;
		this.btnReset.Text = "Reset";
		this.btnReset.UseVisualStyleBackColor = true;
		this.btnReset.Click += new System.EventHandler(this.btnReset_Click);
		// 
		// linedLabel1
		// 
		this.linedLabel1.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
        | System.Windows.Forms.AnchorStyles.Right)));
		this.linedLabel1.Location = new System.Drawing.Point(3, 180);
		this.linedLabel1.Name = "linedLabel1";
		this.linedLabel1.Size = new System.Drawing.Size(460, 13);
		this.linedLabel1.TabIndex = 19;
		this.linedLabel1.Text = "Properties";
		// 
		// linedLabel2
		// 
		this.linedLabel2.Location = new System.Drawing.Point(4, 4);
		this.linedLabel2.Name = "linedLabel2";
		this.linedLabel2.Size = new System.Drawing.Size(459, 13);
		this.linedLabel2.TabIndex = 20;
		this.linedLabel2.Text = "Styles";
		// 
		// btnResetAll
		// 
		this.btnResetAll.Location = new System.Drawing.Point(383, 382);
		this.btnResetAll.Name = "btnResetAll";
		this.btnResetAll.Size = new System.Drawing.Size(80, 23);
		this.btnResetAll.TabIndex = 22;
		this.btnResetAll.Text = "Reset all";
		this.btnResetAll.UseVisualStyleBackColor = true;
		this.btnResetAll.Click += new System.EventHandler(this.btnResetAll_Click);
		// 
		// StylesPanel
		// 
		this.Controls.Add(this.btnResetAll);
		this.Controls.Add(this.linedLabel2);
		this.Controls.Add(this.linedLabel1);
		this.Controls.Add(this.btnReset);
		this.Controls.Add(this.propertyGrid);
		this.Controls.Add(this.treeObjects);
		this.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
		this.Name = "FormatPanel";
		this.Size = new System.Drawing.Size(472, 408);
		this.Load += new System.EventHandler(this.StylesPanel_Load);
		this.ResumeLayout(false);

    }

    #endregion
	
	#region ICommandHandler interface
	/// <summary>
	/// Binds the page to its dialog and editor; runs before the page is shown, because
	/// OnVisibleChanged does nothing while dialog is null.
	/// </summary>
	void ICommandHandler.Execute(PropertyBuilderDialog dialog)
	{
		this.dialog = dialog;
		this.editor = dialog.editor;
		btnReset.LostFocus += new EventHandler(btnReset_LostFocus);
		btnReset.GotFocus += new EventHandler(btnReset_GotFocus);
		btnReset.KeyDown += new KeyEventHandler(btnReset_KeyDown);

		btnResetAll.LostFocus += new EventHandler(btnReset_LostFocus);
		btnResetAll.GotFocus += new EventHandler(btnReset_GotFocus);
		btnResetAll.KeyDown += new KeyEventHandler(btnReset_KeyDown);

		// Gives the grid the editor's design-time site so it can reach the designer's services.
		propertyGrid.Site = dialog.editor.Site;

		initialized = true;
	}

	void ICommandHandler.Execute()
	{
		// Commits the edits: each cached copy replaces the editor's live style, with child nodes
		// handled before their parent.
		ResetStyleCache(treeObjects.Nodes);
	}
	#endregion

	#region private method

	private void ResetStyleCache(TreeNodeCollection tnc)
	{
		// Group nodes such as Items have a null Tag and are skipped, but their children are still
		// visited.
		foreach (TreeNode temp in tnc)
		{
			if (temp.Nodes.Count > 0)
				ResetStyleCache(temp.Nodes);
			StyleCache sc = (StyleCache)temp.Tag;
			if (sc != null)
				sc.RestoreStyle();
		}
	}

	/// <summary>
	/// Clears every cached copy back to its defaults without touching the editor; the change
	/// reaches the editor only when Execute() later copies the caches over.
	/// </summary>
	private void ReplaceStyleCache(TreeNodeCollection tnc)
	{
		foreach (TreeNode temp in tnc)
		{
			if (temp.Nodes.Count > 0)
				ReplaceStyleCache(temp.Nodes);
			StyleCache sc = (StyleCache)temp.Tag;
			if (sc != null)
				sc.ResetCachedStyle();
		}
	}
	
	protected override void OnVisibleChanged(EventArgs e)
	{
		base.OnVisibleChanged(e);

		// Rebuilding only when shown means each visit starts from fresh copies of the editor's
		// current styles, so uncommitted edits from an earlier visit are discarded.
		if (this.Visible == false || this.dialog == null)
			return;

		// Cleared so that AfterSelect events raised while nodes are removed and added do not
		// update the grid.
		initialized = false;

		this.treeObjects.Nodes.Clear();

		AddStyleCache(C1Localizer.GetString("Top ToolBar Panel"), this.editor.TopToolBarPanelStyle, null, this.treeObjects);
		AddStyleCache(C1Localizer.GetString("Bottom ToolBar Panel"), this.editor.BottomToolBarPanelStyle, null, this.treeObjects);

		TreeNode toolBar = AddStyleCache("ToolBar", this.editor.ToolBarStyle, null, this.treeObjects);
		// Items is a group node with no style; selecting it empties the grid and disables Reset.
		TreeNode toolBarItem = AddStyleCache("Items", null, toolBar, this.treeObjects);

		AddStyleCache(C1Localizer.GetString("Normal"), this.editor.ToolBarItemStyle, toolBarItem, this.treeObjects);
		AddStyleCache(C1Localizer.GetString("Hot"), this.editor.ToolBarItemHotStyle, toolBarItem, this.treeObjects);
		AddStyleCache(C1Localizer.GetString("Pressed"), this.editor.ToolBarItemPressedStyle, toolBarItem, this.treeObjects);
		AddStyleCache(C1Localizer.GetString("Selected"), this.editor.ToolBarItemSelectedStyle, toolBarItem, this.treeObjects);
		AddStyleCache(C1Localizer.GetString("Disabled"), this.editor.ToolBarItemDisabledStyle, toolBarItem, this.treeObjects);

		AddStyleCache(C1Localizer.GetString("Drag Holder"), this.editor.ToolBarDragHolderSeparatorStyle, toolBar, this.treeObjects);
		AddStyleCache(C1Localizer.GetString("Separator"), this.editor.ToolBarSeparatorStyle, toolBar, this.treeObjects);

		AddStyleCache(C1Localizer.GetString("Path Selector"), this.editor.PathSelectorStyle, null, this.treeObjects);
		AddStyleCache(C1Localizer.GetString("DropDown Dialog"), this.editor.DropDownDialogStyle, null, this.treeObjects);
		AddStyleCache(C1Localizer.GetString("Spell Checker Theme"), this.editor.SpellCheckerTheme, null, this.treeObjects);

		toolBar.Expand();

		// Set before the first node is selected, so that selection (Top ToolBar Panel) does
		// populate the grid.
		initialized = true;
		this.treeObjects.SelectedNode = this.treeObjects.Nodes[0];
	}

	/// <summary>
	/// Creates a node for one style and wraps src in a StyleCache when one is given; a null parent
	/// adds the node at the top level of tv.
	/// </summary>
	private TreeNode AddStyleCache(string text, object src, TreeNode parent, TreeView tv)
	{
		StyleCache sc = null;
		if (src != null)
		{
			sc = new StyleCache(src);
		}

		TreeNode tn = new TreeNode(text);
		tn.Tag = sc;

		TreeNodeCollection tnc = parent != null ? parent.Nodes : tv.Nodes;
		tnc.Add(tn);

		return tn;
	}

	#endregion

	#region event handler of the commponents

	private void NotifyPanelChanged(object sender, EventArgs e)
	{
		if (!initialized)
			return;

		this.dialog.MarkPanelChanged(this);
	}

	private void treeObjects_AfterSelect(object sender, TreeViewEventArgs e)
	{
		if (!initialized)
			return;

		TreeView tv = (TreeView)sender;
		ShowSelectedStyle(tv);
	}

	/// <summary>
	/// Shows the selected node's cached copy, so grid edits change only that copy until Execute()
	/// commits it.
	/// </summary>
	private void ShowSelectedStyle(TreeView tv)
	{
		if (tv.SelectedNode != null && tv.SelectedNode.Tag != null)
		{
			StyleCache sc = (StyleCache)tv.SelectedNode.Tag;

			this.propertyGrid.SelectedObject = sc.cachedStyle;

			btnReset.Enabled = true;
		}
		else
		{
			this.propertyGrid.SelectedObject = null;
			btnReset.Enabled = false;
		}
	}

	private void propertyGrid_PropertyValueChanged(object sender, PropertyValueChangedEventArgs e)
	{
		if (!initialized)
			return;

		dialog.MarkPanelChanged(this);
		// Reassigns the grid's object to refresh the displayed values after a change.
		ShowSelectedStyle(this.treeObjects);
	}

	private void btnReset_Click(object sender, EventArgs e)
	{
		TreeNode tn = this.treeObjects.SelectedNode;
		if (tn != null && tn.Tag != null)
		{
			((StyleCache)tn.Tag).ResetCachedStyle();
			this.propertyGrid.Refresh();
			NotifyPanelChanged(sender, e);
		}
	}

	/// <summary>
	/// Return clicks the focused button directly, because AcceptButton is cleared while a reset
	/// button has focus.
	/// </summary>
	private void btnReset_KeyDown(object sender, KeyEventArgs e)
	{
		if (e.KeyCode == Keys.Return)
		{
			((Button)sender).PerformClick();
		}
	}

	/// <summary>
	/// Puts the dialog's OK button back as the Enter target once focus leaves a reset button.
	/// </summary>
	private void btnReset_LostFocus(object sender, EventArgs e)
	{
		this.dialog.AcceptButton = this.dialog.okButton;
	}

	private void btnReset_GotFocus(object sender, EventArgs e)
	{
		// Removes the accept button so that Enter is handled by the focused reset button rather
		// than by the dialog's OK button.
		this.dialog.AcceptButton = null;
	}

	private void btnResetAll_Click(object sender, EventArgs e)
	{
		this.ReplaceStyleCache(treeObjects.Nodes);
		this.propertyGrid.Refresh();
		NotifyPanelChanged(sender, e);
	}

	private void StylesPanel_Load(object sender, EventArgs e)
	{

	}
	#endregion
}

/// <summary>
/// Pairs a live editor style with an editable copy of the same kind; the copy is made at
/// construction and reaches the live style only through RestoreStyle.
/// </summary>
internal class StyleCache
{
	internal object sourceStyle;
	internal object cachedStyle;

	internal StyleCache(object src)
	{
		sourceStyle = src;
		// The first matching type test wins, so a source that satisfies more than one test uses
		// the earliest branch's CopyFrom.
		if (this.sourceStyle is PathSelectorStyle)
		{
			this.cachedStyle = new PathSelectorStyle();
			((PathSelectorStyle)cachedStyle).CopyFrom((PathSelectorStyle)src);
		}
		else if (this.sourceStyle is PropertiesEditorStyle)
		{
			this.cachedStyle = new PropertiesEditorStyle();
			((PropertiesEditorStyle)cachedStyle).CopyFrom((PropertiesEditorStyle)src);
		}
		else if (this.sourceStyle is C1WebSpellCheckerTheme)
		{
			this.cachedStyle = new C1WebSpellCheckerTheme();
			((C1WebSpellCheckerTheme)cachedStyle).CopyFrom((C1WebSpellCheckerTheme)src);
		}
		else if (this.sourceStyle is Style)
		{
			// Creating the copy by runtime type keeps its type equal to the source's (for example
			// ExtendedItemStyle); this needs a public parameterless constructor.
			this.cachedStyle = Activator.CreateInstance(src.GetType());
			((Style)cachedStyle).CopyFrom((Style)src);
		}

		// Any other source type leaves the copy null and fails here, so a tree node carries either
		// a usable cache or none.
		if (this.cachedStyle == null)
			throw new Exception("StyleCache needs a ExtendedItemStyle or PathSelectorStyle or C1WebSpellCheckerTheme");


	}

	/// <summary>
	/// Clears the live style before copying, so properties that are unset in the copy end up unset
	/// on the editor instead of keeping their old values.
	/// </summary>
	internal void RestoreStyle()
	{
		if (sourceStyle is PathSelectorStyle)
		{
			((PathSelectorStyle)sourceStyle).Reset();
			((PathSelectorStyle)sourceStyle).CopyFrom((PathSelectorStyle)this.cachedStyle);
		}
		else if (sourceStyle is PropertiesEditorStyle)
		{
			((PropertiesEditorStyle)sourceStyle).Reset();
			((PropertiesEditorStyle)sourceStyle).CopyFrom((PropertiesEditorStyle)this.cachedStyle);
		}
		else if (sourceStyle is C1WebSpellCheckerTheme)
		{
			((C1WebSpellCheckerTheme)sourceStyle).Reset();
			((C1WebSpellCheckerTheme)sourceStyle).CopyFrom((C1WebSpellCheckerTheme)this.cachedStyle);
		}
		else if (sourceStyle is Style)
		{
			((Style)sourceStyle).Reset();
			((Style)sourceStyle).CopyFrom((Style)this.cachedStyle);
		}
	}

	/// <summary>
	/// Branches on sourceStyle's type, the same test used to build cachedStyle, so each cast
	/// matches; the editor's live style is not changed.
	/// </summary>
	internal void ResetCachedStyle()
	{
		if (sourceStyle is PathSelectorStyle)
		{
			((PathSelectorStyle)cachedStyle).Reset();
		}
		else if (sourceStyle is PropertiesEditorStyle)
		{
			((PropertiesEditorStyle)cachedStyle).Reset();
		}
		else if (sourceStyle is C1WebSpellCheckerTheme)
		{
			((C1WebSpellCheckerTheme)cachedStyle).Reset();
		}
		else if (sourceStyle is Style)
		{
			((Style)cachedStyle).Reset();
		}
	}
}
