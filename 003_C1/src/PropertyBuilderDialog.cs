/*
 * Hosts the General, Editor and Styles panels of the editor's property builder, with a side menu
 * that shows one panel at a time. Attach must be called before the dialog is shown, because Load
 * passes the dialog to each panel and the panels read the editor from it. Panels report edits
 * through MarkPanelChanged. Apply and OK then run Execute() on each changed panel, between change
 * notifications to the designer's change service.
 */
using System;
using System.Collections;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.Drawing;
using System.Windows.Forms;
using C1.Util.Localization;
using C1.Web.Editor;
using C1.Web.Editor.Design;

/// <summary>
/// Property builder dialog of the editor control.
/// </summary>
internal class PropertyBuilderDialog : Form
{
	internal MenuListBox menuBar;
	private Panel darkBar;
	internal Button okButton;
	private Button cancelButton;
	private Button applyButton;
	private Button helpButton;
	private Panel sizePanel;
	/// <summary>
	/// The order of the panels matters, because Load refers to them by index 0, 1 and 2.
	/// </summary>
	private ICommandHandler[] panels;
	private Container components;
	internal C1WebEditor editor;
	internal SmartTagControlDesigner context;
	internal IComponentChangeService changeService;
	internal ArrayList changedPanels;
	internal ICommandHandler currentPanel;

	public PropertyBuilderDialog()
	{
		this.InitializeComponent();
		C1Localizer.LocalizeForm(this, this.components);
		this.panels = new ICommandHandler[] { new GeneralPanel(), new EditorPanel(), new StylesPanel() };
		for (int i = 0; i < this.panels.Length; i++)
		{
			(this.panels[i] as Control).Parent = this;
		}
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
		this.menuBar = new MenuListBox();
		this.darkBar = new Panel();
		this.okButton = new Button();
		this.cancelButton = new Button();
		this.applyButton = new Button();
		this.helpButton = new Button();
		this.sizePanel = new Panel();
		this.SuspendLayout();
		// 
		// menuBar
		// 
		this.menuBar.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left;
		this.menuBar.BackColor = SystemColors.Control;
		this.menuBar.BorderStyle = BorderStyle.None;
		this.menuBar.DrawMode = DrawMode.OwnerDrawVariable;
		this.menuBar.IntegralHeight = false;
		this.menuBar.Location = new Point(8, 8);
		this.menuBar.Name = "_menuBar";
		this.menuBar.Size = new Size(104, 446);
		this.menuBar.TabIndex = 0;
		this.menuBar.SelectedIndexChanged += new EventHandler(this.MenuBar_SelectedIndexChanged);
		// 
		// darkBar
		// 
		this.darkBar.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
		this.darkBar.BackColor = SystemColors.ControlDark;
		this.darkBar.Location = new Point(120, 8);
		this.darkBar.Name = "_darkBar";
		this.darkBar.Size = new Size(466, 4);
		this.darkBar.TabIndex = 1;
		// 
		// okButton
		// 
		this.okButton.Anchor = AnchorStyles.Bottom | AnchorStyles.Right;
		this.okButton.Location = new Point(274, 430);
		this.okButton.Name = "_btnOK";
		this.okButton.Size = new Size(72, 24);
		this.okButton.TabIndex = 2;
		this.okButton.Text = "OK";
		this.okButton.Click += new EventHandler(this.OkButton_Click);
		// 
		// cancelButton
		// 
		this.cancelButton.Anchor = AnchorStyles.Bottom | AnchorStyles.Right;
		this.cancelButton.DialogResult = DialogResult.Cancel;
		this.cancelButton.Location = new Point(354, 430);
		this.cancelButton.Name = "_btnCancel";
		this.cancelButton.Size = new Size(72, 24);
		this.cancelButton.TabIndex = 2;
		this.cancelButton.Text = "Cancel";
		this.cancelButton.Click += new EventHandler(this.CancelButton_Click);
		// 
		// applyButton
		// 
		this.applyButton.Anchor = AnchorStyles.Bottom | AnchorStyles.Right;
		this.applyButton.Enabled = false;
		this.applyButton.Location = new Point(434, 430);
		this.applyButton.Name = "_btnApply";
		this.applyButton.Size = new Size(72, 24);
		this.applyButton.TabIndex = 2;
		this.applyButton.Text = "&Apply";
		this.applyButton.Click += new EventHandler(this.ApplyButton_Click);
		// 
		// helpButton
		// 
		this.helpButton.Anchor = AnchorStyles.Bottom | AnchorStyles.Right;
		this.helpButton.Location = new Point(514, 430);
		this.helpButton.Name = "_btnHelp";
		this.helpButton.Size = new Size(72, 24);
		this.helpButton.TabIndex = 2;
		this.helpButton.Text = "&Help";
		this.helpButton.Click += new EventHandler(this.HelpButton_Click);
		// 
		// sizePanel
		// 
		this.sizePanel.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
		this.sizePanel.Location = new Point(120, 16);
		this.sizePanel.Name = "_panelSize";
		this.sizePanel.Size = new Size(472, 408);
		this.sizePanel.TabIndex = 3;
		this.sizePanel.Visible = false;
		// 
		// PropertyBuilderDialog
		// 
		this.AcceptButton = this.okButton;
		this.AutoScaleBaseSize = new Size(5, 14);
		this.CancelButton = this.cancelButton;
		this.ClientSize = new Size(594, 463);
		this.Controls.AddRange(new Control[] { this.sizePanel, this.okButton, this.darkBar, this.menuBar, this.cancelButton, this.applyButton, this.helpButton });
		this.Font = new Font("Tahoma", 8.25f, FontStyle.Regular, GraphicsUnit.Point, 0);
		this.FormBorderStyle = FormBorderStyle.FixedDialog;
		this.MaximizeBox = false;
		this.MinimizeBox = false;
		this.Name = "PropertyBuilderDialog";
		this.ShowInTaskbar = false;
		this.StartPosition = FormStartPosition.CenterScreen;
		this.Text = "C1WebEditor Properties";
		this.Load += new EventHandler(this.PropertyBuilderDialog_Load);
		this.ResumeLayout(false);
	}

	internal void Attach(SmartTagControlDesigner context, IComponentChangeService changeService)
	{
		// The change list is created here, so MarkPanelChanged fails if Attach has not run.
		this.changedPanels = new ArrayList();
		this.changeService = changeService;
		this.context = context;
		this.editor = context.Component as C1WebEditor;
	}

	internal void MarkPanelChanged(ICommandHandler panel)
	{
		// A null argument means the panel currently shown.
		if (panel == null)
		{
			panel = this.currentPanel;
		}
		// Each panel is kept only once, however many edits it reports.
		if (!this.changedPanels.Contains(panel))
		{
			this.changedPanels.Add(panel);
		}
		this.applyButton.Enabled = true;
	}

	private void ApplyChanges()
	{
		if (this.changedPanels.Count > 0)
		{
			if (this.changeService != null)
			{
				// OnComponentChanging comes before any panel writes to the editor, and
				// OnComponentChanged after all of them. This way the designer sees the whole apply
				// as one change.
				this.changeService.OnComponentChanging(this.editor, null);
			}
			// Panels run in menu order, not in the order they were marked.
			foreach (ImageTextItem item in this.menuBar.Items)
			{
				if (this.changedPanels.Contains(item.GetOwner()))
				{
					item.GetOwner().Execute();
				}
			}
			if (this.changeService != null)
			{
				this.changeService.OnComponentChanged(this.editor, null, null, null);
			}
		}
		// The list is cleared and Apply is disabled even when nothing was pending.
		this.changedPanels.Clear();
		this.applyButton.Enabled = false;
	}

	private void PropertyBuilderDialog_Load(object sender, EventArgs e)
	{
		this.AddPanel(C1Localizer.GetString("General"), "pbGeneral", this.panels[0]);
		this.AddPanel(C1Localizer.GetString("Editor"), "pbEditor", this.panels[1]);
		this.AddPanel(C1Localizer.GetString("Styles"), "pbStyle", this.panels[2]);
		// Setting the index raises SelectedIndexChanged, which shows the first panel.
		this.menuBar.SelectedIndex = 0;
	}

	private void AddPanel(string text, string imageName, ICommandHandler panel)
	{
		this.menuBar.Items.Add(new ImageTextItem(text, imageName, panel));
		Control control = panel as Control;
		control.Visible = false;
		// The invisible size panel serves only as a placeholder for layout. Each panel takes its
		// bounds.
		control.Bounds = this.sizePanel.Bounds;
		this.Controls.Add(control);
		if (panel == null)
		{
			return;
		}
		panel.Execute(this);
	}

	private void MenuBar_SelectedIndexChanged(object sender, EventArgs e)
	{
		this.currentPanel = null;
		for (int i = 0; i < this.menuBar.Items.Count; i++)
		{
			ImageTextItem item = (ImageTextItem)this.menuBar.Items[i];
			// Only the selected item's panel is made visible; all the others are hidden.
			bool selected = item.Equals(this.menuBar.SelectedItem);
			item.SetVisible(selected);
			if (selected)
			{
				this.currentPanel = item.GetOwner();
			}
		}
	}

	private void ApplyButton_Click(object sender, EventArgs e)
	{
		this.ApplyChanges();
	}

	private void CancelButton_Click(object sender, EventArgs e)
	{
		this.Close();
	}

	private void OkButton_Click(object sender, EventArgs e)
	{
		// OK applies the pending changes and then closes. Cancel only closes, so changes already
		// applied stay in place.
		this.ApplyButton_Click(sender, e);
		this.Close();
	}

	/// <summary>
	/// Empty gives "Not Set" and named colors give their name. Any other color gives lowercase hex
	/// without alpha: R=16, G=32, B=255 becomes "#1020ff".
	/// </summary>
	internal static string ColorToString(Color color)
	{
		if (color == Color.Empty)
		{
			return "Not Set";
		}
		if (color.IsNamedColor)
		{
			return color.Name;
		}
		return string.Format("#{0:x2}{1:x2}{2:x2}", color.R, color.G, color.B);
	}

	internal static Color ParseColor(string value)
	{
		// Any value the converter rejects is caught, and Color.Empty is returned instead of an
		// exception.
		TypeConverter converter = new System.Web.UI.WebControls.WebColorConverter();
		try
		{
			return (Color)converter.ConvertFrom(value);
		}
		catch
		{
		}
		return Color.Empty;
	}

	private void HelpButton_Click(object sender, EventArgs e)
	{
		Help.ShowHelpIndex(this.helpButton, "ms-help://C1.Web.C1WebEditor/C1.Web.C1WebEditor/usingthepropertybuilder.htm");
	}
}
