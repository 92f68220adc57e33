/*
 * Loads the editor's layout options, its toolbar set and the visibility of each toolbar's buttons
 * into check boxes, and writes them back to the editor. The dialog calls Execute(builder) to read
 * values from the editor and Execute() to write them to it. The initialized flag stays false while
 * the controls are filled, so the change events this raises are ignored. After loading, any check
 * box or list item change calls builder.MarkPanelChanged, and the dialog uses that list to decide
 * which panels to apply.
 */
using System;
using System.Collections;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using C1.Util.Localization;
using C1.Web.Editor;

/// <summary>
/// Property builder page with the general layout and toolbar options.
/// </summary>
internal class GeneralPanel : UserControl, ICommandHandler
{
	private CheckBox showPathCheckBox;
	private CheckBox showPropsCheckBox;
	private LinedLabel layoutLabel;
	private CheckBox showTableBordersCheckBox;
	private CheckBox fullScreenCheckBox;
	private LinedLabel toolbarSetLabel;
	private CheckBox commonCheckBox;
	private CheckBox styleCheckBox;
	private CheckBox formattingCheckBox;
	private CheckBox tableEditingCheckBox;
	private CheckBox htmlCheckBox;
	private CheckBox editorModeCheckBox;
	private CheckedListBox commonListBox;
	private TabControl toolbarsTabControl;
	private TabPage commonTabPage;
	private TabPage formattingTabPage;
	private TabPage styleTabPage;
	private TabPage tableEditingTabPage;
	private TabPage editorModeTabPage;
	private TabPage htmlElementsTabPage;
	private CheckedListBox formattingListBox;
	private CheckedListBox styleListBox;
	private CheckedListBox tableEditingListBox;
	private CheckedListBox editorModeListBox;
	private CheckedListBox htmlElementsListBox;
	private CheckBox spellCheckerDialogCheckBox;
	private Container components;
	/// <summary>
	/// Null until Execute(builder) runs, so Execute() must not be called before it.
	/// </summary>
	private C1WebEditor editor;
	/// <summary>
	/// Set only once loading ends, so programmatic checks made while loading do not mark the panel
	/// as changed.
	/// </summary>
	private bool initialized;
	private PropertyBuilderDialog builder;

	public GeneralPanel()
	{
		this.InitializeComponent();
		// Localization runs after InitializeComponent, so the controls and their texts already
		// exist when they are translated.
		C1Localizer.LocalizeForm(this, this.components);
	}

	protected override void Dispose(bool disposing)
	{
		if (disposing && this.components != null)
		{
			this.components.Dispose();
		}
		base.Dispose(disposing);
	}

	private void InitializeComponent()
	{
		this.showPathCheckBox = new CheckBox();
		this.showPropsCheckBox = new CheckBox();
		this.showTableBordersCheckBox = new CheckBox();
		this.fullScreenCheckBox = new CheckBox();
		this.commonCheckBox = new CheckBox();
		this.styleCheckBox = new CheckBox();
		this.formattingCheckBox = new CheckBox();
		this.tableEditingCheckBox = new CheckBox();
		this.htmlCheckBox = new CheckBox();
		this.editorModeCheckBox = new CheckBox();
		this.commonListBox = new CheckedListBox();
		this.toolbarsTabControl = new TabControl();
		this.commonTabPage = new TabPage();
		this.formattingTabPage = new TabPage();
		this.formattingListBox = new CheckedListBox();
		this.styleTabPage = new TabPage();
		this.styleListBox = new CheckedListBox();
		this.tableEditingTabPage = new TabPage();
		this.tableEditingListBox = new CheckedListBox();
		this.editorModeTabPage = new TabPage();
		this.editorModeListBox = new CheckedListBox();
		this.htmlElementsTabPage = new TabPage();
		this.htmlElementsListBox = new CheckedListBox();
		this.toolbarSetLabel = new LinedLabel();
		this.layoutLabel = new LinedLabel();
		this.spellCheckerDialogCheckBox = new CheckBox();
		this.toolbarsTabControl.SuspendLayout();
		this.commonTabPage.SuspendLayout();
		this.formattingTabPage.SuspendLayout();
		this.styleTabPage.SuspendLayout();
		this.tableEditingTabPage.SuspendLayout();
		this.editorModeTabPage.SuspendLayout();
		this.htmlElementsTabPage.SuspendLayout();
		this.SuspendLayout();
		// 
		// showPathCheckBox
		// 
		this.showPathCheckBox.Location = new Point(8, 46);
		this.showPathCheckBox.Name = "_chkShowPath";
		this.showPathCheckBox.Size = new Size(136, 16);
		this.showPathCheckBox.TabIndex = 1;
		this.showPathCheckBox.Text = "Show path selector";
		this.showPathCheckBox.CheckedChanged += new EventHandler(this.OnSettingChanged);
		// 
		// showPropsCheckBox
		// 
		this.showPropsCheckBox.Cursor = Cursors.Arrow;
		this.showPropsCheckBox.Location = new Point(176, 95);
		this.showPropsCheckBox.Name = "_chkShowProps";
		this.showPropsCheckBox.Size = new Size(136, 16);
		this.showPropsCheckBox.TabIndex = 5;
		this.showPropsCheckBox.Text = "Show tags inspector";
		this.showPropsCheckBox.Visible = false;
		this.showPropsCheckBox.CheckedChanged += new EventHandler(this.OnSettingChanged);
		// 
		// showTableBordersCheckBox
		// 
		this.showTableBordersCheckBox.Cursor = Cursors.Arrow;
		this.showTableBordersCheckBox.Location = new Point(8, 67);
		this.showTableBordersCheckBox.Name = "_chkShowTb";
		this.showTableBordersCheckBox.Size = new Size(136, 22);
		this.showTableBordersCheckBox.TabIndex = 2;
		this.showTableBordersCheckBox.Text = "Show table borders";
		this.showTableBordersCheckBox.CheckedChanged += new EventHandler(this.OnSettingChanged);
		// 
		// fullScreenCheckBox
		// 
		this.fullScreenCheckBox.Location = new Point(176, 46);
		this.fullScreenCheckBox.Name = "_chkFullScreen";
		this.fullScreenCheckBox.Size = new Size(136, 16);
		this.fullScreenCheckBox.TabIndex = 3;
		this.fullScreenCheckBox.Text = "Full screen mode";
		this.fullScreenCheckBox.CheckedChanged += new EventHandler(this.OnSettingChanged);
		// 
		// commonCheckBox
		// 
		this.commonCheckBox.Location = new Point(9, 146);
		this.commonCheckBox.Name = "_chkCommon";
		this.commonCheckBox.Size = new Size(136, 16);
		this.commonCheckBox.TabIndex = 6;
		this.commonCheckBox.Text = "Common ToolBar";
		this.commonCheckBox.CheckedChanged += new EventHandler(this.OnSettingChanged);
		// 
		// styleCheckBox
		// 
		this.styleCheckBox.Location = new Point(9, 168);
		this.styleCheckBox.Name = "_chkStyle";
		this.styleCheckBox.Size = new Size(136, 16);
		this.styleCheckBox.TabIndex = 7;
		this.styleCheckBox.Text = "Style ToolBar";
		this.styleCheckBox.CheckedChanged += new EventHandler(this.OnSettingChanged);
		// 
		// formattingCheckBox
		// 
		this.formattingCheckBox.Location = new Point(176, 146);
		this.formattingCheckBox.Name = "_chkFormatting";
		this.formattingCheckBox.Size = new Size(136, 16);
		this.formattingCheckBox.TabIndex = 9;
		this.formattingCheckBox.Text = "Formatting ToolBar";
		this.formattingCheckBox.CheckedChanged += new EventHandler(this.OnSettingChanged);
		// 
		// tableEditingCheckBox
		// 
		this.tableEditingCheckBox.Location = new Point(176, 168);
		this.tableEditingCheckBox.Name = "_chkTableEditing";
		this.tableEditingCheckBox.Size = new Size(136, 16);
		this.tableEditingCheckBox.TabIndex = 10;
		this.tableEditingCheckBox.Text = "TableEditing ToolBar";
		this.tableEditingCheckBox.CheckedChanged += new EventHandler(this.OnSettingChanged);
		// 
		// htmlCheckBox
		// 
		this.htmlCheckBox.Location = new Point(176, 190);
		this.htmlCheckBox.Name = "_chkHtml";
		this.htmlCheckBox.Size = new Size(180, 16);
		this.htmlCheckBox.TabIndex = 11;
		this.htmlCheckBox.Text = "HTML Elements ToolBar";
		this.htmlCheckBox.CheckedChanged += new EventHandler(this.OnSettingChanged);
		// 
		// editorModeCheckBox
		// 
		this.editorModeCheckBox.Location = new Point(9, 190);
		this.editorModeCheckBox.Name = "_chkEditorMode";
		this.editorModeCheckBox.Size = new Size(136, 16);
		this.editorModeCheckBox.TabIndex = 8;
		this.editorModeCheckBox.Text = "EditorMode ToolBar";
		this.editorModeCheckBox.CheckedChanged += new EventHandler(this.OnSettingChanged);
		// 
		// commonListBox
		// 
		this.commonListBox.FormattingEnabled = true;
		this.commonListBox.Items.AddRange(new object[] { "sdsd", "sadasd" });
		this.commonListBox.Location = new Point(6, 6);
		this.commonListBox.Name = "CheckListBox_Common";
		this.commonListBox.Size = new Size(433, 148);
		this.commonListBox.TabIndex = 12;
		this.commonListBox.ItemCheck += new ItemCheckEventHandler(this.OnItemCheck);
		// 
		// toolbarsTabControl
		// 
		this.toolbarsTabControl.Controls.Add(this.commonTabPage);
		this.toolbarsTabControl.Controls.Add(this.formattingTabPage);
		this.toolbarsTabControl.Controls.Add(this.styleTabPage);
		this.toolbarsTabControl.Controls.Add(this.tableEditingTabPage);
		this.toolbarsTabControl.Controls.Add(this.editorModeTabPage);
		this.toolbarsTabControl.Controls.Add(this.htmlElementsTabPage);
		this.toolbarsTabControl.Location = new Point(9, 224);
		this.toolbarsTabControl.Name = "_toolbarsDetailsTabControl";
		this.toolbarsTabControl.SelectedIndex = 0;
		this.toolbarsTabControl.Size = new Size(453, 186);
		this.toolbarsTabControl.TabIndex = 12;
		// 
		// commonTabPage
		// 
		this.commonTabPage.Controls.Add(this.commonListBox);
		this.commonTabPage.Location = new Point(4, 22);
		this.commonTabPage.Name = "tabPage1";
		this.commonTabPage.Padding = new Padding(3);
		this.commonTabPage.Size = new Size(445, 160);
		this.commonTabPage.TabIndex = 0;
		this.commonTabPage.Text = "Common ToolBar";
		this.commonTabPage.UseVisualStyleBackColor = true;
		// 
		// formattingTabPage
		// 
		this.formattingTabPage.Controls.Add(this.formattingListBox);
		this.formattingTabPage.Location = new Point(4, 22);
		this.formattingTabPage.Name = "tabPage2";
		this.formattingTabPage.Padding = new Padding(3);
		this.formattingTabPage.Size = new Size(445, 160);
		this.formattingTabPage.TabIndex = 1;
		this.formattingTabPage.Text = "Formatting ToolBar";
		this.formattingTabPage.UseVisualStyleBackColor = true;
		// 
		// formattingListBox
		// 
		this.formattingListBox.FormattingEnabled = true;
		this.formattingListBox.Location = new Point(6, 11);
		this.formattingListBox.Name = "CheckListBox_Formatting";
		this.formattingListBox.Size = new Size(433, 148);
		this.formattingListBox.TabIndex = 13;
		this.formattingListBox.ItemCheck += new ItemCheckEventHandler(this.OnItemCheck);
		// 
		// styleTabPage
		// 
		this.styleTabPage.Controls.Add(this.styleListBox);
		this.styleTabPage.Location = new Point(4, 22);
		this.styleTabPage.Name = "tabPage3";
		this.styleTabPage.Size = new Size(445, 160);
		this.styleTabPage.TabIndex = 2;
		this.styleTabPage.Text = "Style ToolBar";
		this.styleTabPage.UseVisualStyleBackColor = true;
		// 
		// styleListBox
		// 
		this.styleListBox.FormattingEnabled = true;
		this.styleListBox.Location = new Point(6, 11);
		this.styleListBox.Name = "CheckListBox_Style";
		this.styleListBox.Size = new Size(433, 148);
		this.styleListBox.TabIndex = 14;
		this.styleListBox.ItemCheck += new ItemCheckEventHandler(this.OnItemCheck);
		// 
		// tableEditingTabPage
		// 
		this.tableEditingTabPage.Controls.Add(this.tableEditingListBox);
		this.tableEditingTabPage.Location = new Point(4, 22);
		this.tableEditingTabPage.Name = "tabPage4";
		this.tableEditingTabPage.Size = new Size(445, 160);
		this.tableEditingTabPage.TabIndex = 3;
		this.tableEditingTabPage.Text = "TableEditing ToolBar";
		this.tableEditingTabPage.UseVisualStyleBackColor = true;
		// 
		// tableEditingListBox
		// 
		this.tableEditingListBox.FormattingEnabled = true;
		this.tableEditingListBox.Location = new Point(6, 11);
		this.tableEditingListBox.Name = "CheckListBox_TableEditing";
		this.tableEditingListBox.Size = new Size(433, 148);
		this.tableEditingListBox.TabIndex = 15;
		this.tableEditingListBox.ItemCheck += new ItemCheckEventHandler(this.OnItemCheck);
		// 
		// editorModeTabPage
		// 
		this.editorModeTabPage.Controls.Add(this.editorModeListBox);
		this.editorModeTabPage.Location = new Point(4, 22);
		this.editorModeTabPage.Name = "tabPage5";
		this.editorModeTabPage.Size = new Size(445, 160);
		this.editorModeTabPage.TabIndex = 4;
		this.editorModeTabPage.Text = "EditorMode ToolBar";
		this.editorModeTabPage.UseVisualStyleBackColor = true;
		// 
		// editorModeListBox
		// 
		this.editorModeListBox.FormattingEnabled = true;
		this.editorModeListBox.Location = new Point(6, 11);
		this.editorModeListBox.Name = "CheckListBox_EditorMode";
		this.editorModeListBox.Size = new Size(433, 148);
		this.editorModeListBox.TabIndex = 16;
		this.editorModeListBox.ItemCheck += new ItemCheckEventHandler(this.OnItemCheck);
		// 
		// htmlElementsTabPage
		// 
		this.htmlElementsTabPage.Controls.Add(this.htmlElementsListBox);
		this.htmlElementsTabPage.Location = new Point(4, 22);
		this.htmlElementsTabPage.Name = "tabPage6";
		this.htmlElementsTabPage.Size = new Size(445, 160);
		this.htmlElementsTabPage.TabIndex = 5;
		this.htmlElementsTabPage.Text = "HTML Elements ToolBar";
		this.htmlElementsTabPage.UseVisualStyleBackColor = true;
		// 
		// htmlElementsListBox
		// 
		this.htmlElementsListBox.FormattingEnabled = true;
		this.htmlElementsListBox.Location = new Point(6, 11);
		this.htmlElementsListBox.Name = "CheckListBox_HtmlElements";
		this.htmlElementsListBox.Size = new Size(433, 148);
		this.htmlElementsListBox.TabIndex = 17;
		this.htmlElementsListBox.ItemCheck += new ItemCheckEventHandler(this.OnItemCheck);
		// 
		// toolbarSetLabel
		// 
		this.toolbarSetLabel.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
		this.toolbarSetLabel.Location = new Point(6, 119);
		this.toolbarSetLabel.Name = "linedLabel1";
		this.toolbarSetLabel.Size = new Size(456, 13);
		this.toolbarSetLabel.TabIndex = 32;
		this.toolbarSetLabel.Text = "Toolbar set";
		// 
		// layoutLabel
		// 
		this.layoutLabel.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
		this.layoutLabel.Location = new Point(6, 10);
		this.layoutLabel.Name = "linedLabel2";
		this.layoutLabel.Size = new Size(456, 13);
		this.layoutLabel.TabIndex = 18;
		this.layoutLabel.Text = "Layout";
		// 
		// spellCheckerDialogCheckBox
		// 
		this.spellCheckerDialogCheckBox.Location = new Point(176, 67);
		this.spellCheckerDialogCheckBox.Name = "_chkSplChkDlg";
		this.spellCheckerDialogCheckBox.Size = new Size(158, 22);
		this.spellCheckerDialogCheckBox.TabIndex = 4;
		this.spellCheckerDialogCheckBox.Text = "Show SpellChecker dialog";
		this.spellCheckerDialogCheckBox.CheckedChanged += new EventHandler(this.OnSettingChanged);
		// 
		// GeneralPanel
		// 
		this.Controls.Add(this.spellCheckerDialogCheckBox);
		this.Controls.Add(this.toolbarsTabControl);
		this.Controls.Add(this.editorModeCheckBox);
		this.Controls.Add(this.htmlCheckBox);
		this.Controls.Add(this.tableEditingCheckBox);
		this.Controls.Add(this.formattingCheckBox);
		this.Controls.Add(this.styleCheckBox);
		this.Controls.Add(this.commonCheckBox);
		this.Controls.Add(this.toolbarSetLabel);
		this.Controls.Add(this.fullScreenCheckBox);
		this.Controls.Add(this.showTableBordersCheckBox);
		this.Controls.Add(this.layoutLabel);
		this.Controls.Add(this.showPathCheckBox);
		this.Controls.Add(this.showPropsCheckBox);
		this.Font = new Font("Tahoma", 8.25f, FontStyle.Regular, GraphicsUnit.Point, 0);
		this.Name = "GeneralPanel";
		this.Size = new Size(472, 415);
		this.toolbarsTabControl.ResumeLayout(false);
		this.commonTabPage.ResumeLayout(false);
		this.formattingTabPage.ResumeLayout(false);
		this.styleTabPage.ResumeLayout(false);
		this.tableEditingTabPage.ResumeLayout(false);
		this.editorModeTabPage.ResumeLayout(false);
		this.htmlElementsTabPage.ResumeLayout(false);
		this.ResumeLayout(false);
	}

	void ICommandHandler.Execute(PropertyBuilderDialog builder)
	{
		this.builder = builder;
		// The builder must already be attached, because the editor is taken from it here.
		this.editor = builder.editor;
		this.showPathCheckBox.Checked = this.editor.ShowPathSelector;
		this.showTableBordersCheckBox.Checked = this.editor.ShowTableBorders;
		this.fullScreenCheckBox.Checked = this.editor.FullScreenMode;
		this.spellCheckerDialogCheckBox.Checked = this.editor.ShowSpellCheckerDialog;
		// ToolBarsSet is tested bit by bit. For example, if it is Common|Style, only the Common
		// and Style boxes end up checked.
		this.commonCheckBox.Checked = (this.editor.ToolBarsSet & ToolBarsSet.Common) != 0;
		this.styleCheckBox.Checked = (this.editor.ToolBarsSet & ToolBarsSet.Style) != 0;
		this.editorModeCheckBox.Checked = (this.editor.ToolBarsSet & ToolBarsSet.EditorMode) != 0;
		this.formattingCheckBox.Checked = (this.editor.ToolBarsSet & ToolBarsSet.Formatting) != 0;
		this.htmlCheckBox.Checked = (this.editor.ToolBarsSet & ToolBarsSet.HTMLElements) != 0;
		this.tableEditingCheckBox.Checked = (this.editor.ToolBarsSet & ToolBarsSet.TableEditing) != 0;
		// Runs before initialized is set, so the ItemCheck events raised while the lists fill do
		// not mark the panel.
		this.LoadToolbarLists();
		this.initialized = true;
	}

	private void LoadToolbarLists()
	{
		this.FillList(this.commonListBox, this.editor.ToolbarCommandNames_Common);
		this.FillList(this.editorModeListBox, this.editor.ToolbarCommandNames_EditorMode);
		this.FillList(this.formattingListBox, this.editor.ToolbarCommandNames_Formatting);
		this.FillList(this.htmlElementsListBox, this.editor.ToolbarCommandNames_HtmlElements);
		this.FillList(this.styleListBox, this.editor.ToolbarCommandNames_Style);
		this.FillList(this.tableEditingListBox, this.editor.ToolbarCommandNames_TableEditing);
	}

	/// <summary>
	/// Replaces the list's contents with the given command names. An item is checked when the
	/// editor has not removed that button, so an unchecked item means the button is removed.
	/// </summary>
	private void FillList(CheckedListBox listBox, string[] commandNames)
	{
		listBox.Items.Clear();
		listBox.Items.AddRange(commandNames);
		for (int i = 0; i < listBox.Items.Count; i++)
		{
			string commandName = listBox.Items[i] as string;
			listBox.SetItemChecked(i, !this.editor.IsButtonRemoved(commandName));
		}
	}

	/// <summary>
	/// Writes the panel's state back to the editor. It is called by the dialog only for panels
	/// marked as changed.
	/// </summary>
	void ICommandHandler.Execute()
	{
		this.editor.ShowPathSelector = this.showPathCheckBox.Checked;
		this.editor.ShowTableBorders = this.showTableBordersCheckBox.Checked;
		this.editor.FullScreenMode = this.fullScreenCheckBox.Checked;
		this.editor.ShowSpellCheckerDialog = this.spellCheckerDialogCheckBox.Checked;
		// The set starts from None, so clearing a box clears that bit. For example, with only
		// Common and Formatting checked the result is Common|Formatting.
		ToolBarsSet toolBars = ToolBarsSet.None;
		if (this.commonCheckBox.Checked)
		{
			toolBars |= ToolBarsSet.Common;
		}
		if (this.styleCheckBox.Checked)
		{
			toolBars |= ToolBarsSet.Style;
		}
		if (this.editorModeCheckBox.Checked)
		{
			toolBars |= ToolBarsSet.EditorMode;
		}
		if (this.formattingCheckBox.Checked)
		{
			toolBars |= ToolBarsSet.Formatting;
		}
		if (this.htmlCheckBox.Checked)
		{
			toolBars |= ToolBarsSet.HTMLElements;
		}
		if (this.tableEditingCheckBox.Checked)
		{
			toolBars |= ToolBarsSet.TableEditing;
		}
		this.editor.ToolBarsSet = toolBars;
		// Unchecked items from all six lists are joined in a fixed order. The result replaces
		// RemovedButtons as a whole, so buttons that are checked again drop out of it.
		ArrayList removed = new ArrayList();
		removed.AddRange(this.GetRemovedItems(this.commonListBox));
		removed.AddRange(this.GetRemovedItems(this.editorModeListBox));
		removed.AddRange(this.GetRemovedItems(this.formattingListBox));
		removed.AddRange(this.GetRemovedItems(this.htmlElementsListBox));
		removed.AddRange(this.GetRemovedItems(this.styleListBox));
		removed.AddRange(this.GetRemovedItems(this.tableEditingListBox));
		// ToArray with a type argument returns a typed array, which is why it can be cast to
		// string[].
		this.editor.RemovedButtons = (string[])removed.ToArray(typeof(string));
	}

	/// <summary>
	/// Returns the unchecked items in list order. It is the inverse of the check state set by
	/// FillList.
	/// </summary>
	private ArrayList GetRemovedItems(CheckedListBox listBox)
	{
		ArrayList items = new ArrayList();
		for (int i = 0; i < listBox.Items.Count; i++)
		{
			if (!listBox.GetItemChecked(i))
			{
				items.Add(listBox.Items[i]);
			}
		}
		return items;
	}

	protected override void OnVisibleChanged(EventArgs e)
	{
		base.OnVisibleChanged(e);
	}

	/// <summary>
	/// Shared by every option and toolbar check box. It only records that the panel changed; the
	/// values are read later by Execute().
	/// </summary>
	private void OnSettingChanged(object sender, EventArgs e)
	{
		if (this.initialized)
		{
			this.builder.MarkPanelChanged(this);
		}
	}

	/// <summary>
	/// ItemCheck is raised before the new check state is stored. That is enough here, because only
	/// the fact that something changed is recorded.
	/// </summary>
	private void OnItemCheck(object sender, ItemCheckEventArgs e)
	{
		if (this.initialized)
		{
			this.builder.MarkPanelChanged(this);
		}
	}
}
