/*
 * Hosts the grid's property builder, a form with an owner-drawn menu on the left and five page
 * editors placed in the area marked by a hidden sizing panel, only the selected one visible.
 * BindDesigner must run before the form loads, since selecting the first page already calls
 * ApplyChanges on the dirty list it creates. Pages report edits through MarkPageChanged, which
 * enables Apply. Switching pages, Apply and OK all run ApplyChanges, which applies dirty pages and
 * notifies the designer once. Cancel closes without applying pages still marked dirty.
 */
using System;
using System.Collections;
using System.ComponentModel;
using System.Drawing;
using System.Reflection;
using System.Windows.Forms;
using System.Collections.Generic;
using C1.Util.Localization;

namespace C1.Web.C1WebGrid.Design
{
	internal class PropertyBuilderDialog : Form
	{

		#region ** fields

		//list of pages
		internal OwnerDrawListBox menuBox;
		Panel _darkBar;
		internal Button okButton;
		Button _btnCancel;
		Button _btnApply;
		Button _btnHelp;

		/// <summary>
		/// Invisible placeholder whose rectangle each page copies when it is added.
		/// </summary>
		Panel _panelSize;
		//array of pages
		IPropertyBuilderEditor[] _pageControls;
		private System.ComponentModel.Container components = null;

		// the grid we're editing
		internal C1WebGrid grid;
		internal C1WebGridDesigner designer;
		/// <summary>
		/// Pages with unapplied edits, each listed at most once; created by BindDesigner and
		/// emptied by ApplyChanges.
		/// </summary>
		internal ArrayList changedPages;
		internal IPropertyBuilderEditor currentPage;
		#endregion

		#region ** ctor
		/// <summary>
		/// Pages are created and parented here but enter the menu only on Load, in the same index
		/// order used there.
		/// </summary>
		public PropertyBuilderDialog()
		{
			// initialize designer (required for Windows form)
			InitializeComponent();

			// localize
			LocalizationHelper.Translate(this, components);
 
			// create page collection
			_pageControls = new IPropertyBuilderEditor[]
			{
				new GeneralPanel(),
				new ColumnsPanel(),
				new PagingPanel(),
				new FormatPanel(),
				new GroupingPanel()
			};

			// reparent controls under current control
			for (int i = 0; i < _pageControls.Length; i++)
				(_pageControls[i] as Control).Parent = this;
		}

		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			if( disposing && components != null )
				components.Dispose();
			base.Dispose( disposing );
		}

		#region ** Win Form Designer generated code
		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			this.menuBox = new OwnerDrawListBox();
			this._darkBar = new System.Windows.Forms.Panel();
			this.okButton = new System.Windows.Forms.Button();
			this._btnCancel = new System.Windows.Forms.Button();
			this._btnApply = new System.Windows.Forms.Button();
			this._btnHelp = new System.Windows.Forms.Button();
			this._panelSize = new System.Windows.Forms.Panel();
			this.SuspendLayout();
			// 
			// menuBox
			// 
			this.menuBox.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) | System.Windows.Forms.AnchorStyles.Left));
			this.menuBox.BackColor = System.Drawing.SystemColors.Control;
			this.menuBox.BorderStyle = BorderStyle.None;
			this.menuBox.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawVariable;
			this.menuBox.IntegralHeight = false;
			this.menuBox.Location = new System.Drawing.Point(8, 8);
			this.menuBox.Name = "_menuBar";
			this.menuBox.Size = new System.Drawing.Size(104, 446);
			this.menuBox.TabIndex = 0;
			this.menuBox.SelectedIndexChanged += new System.EventHandler(this._menuBar_SelectedIndexChanged);
			// 
			// _darkBar
			// 
			this._darkBar.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) | System.Windows.Forms.AnchorStyles.Right)));
			this._darkBar.BackColor = System.Drawing.SystemColors.ControlDark;
			this._darkBar.Location = new System.Drawing.Point(120, 8);
			this._darkBar.Name = "_darkBar";
			this._darkBar.Size = new System.Drawing.Size(466, 4);
			this._darkBar.TabIndex = 1;
			// 
			// okButton
			// 
			this.okButton.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
			this.okButton.Location = new System.Drawing.Point(274, 430);
			this.okButton.Name = "_btnOK";
			this.okButton.Size = new System.Drawing.Size(72, 24);
			this.okButton.TabIndex = 2;
			this.okButton.Text = "OK";
			this.okButton.Click += new System.EventHandler(this.OKButton_Click);
			// 
			// _btnCancel
			// 
			this._btnCancel.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
			this._btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
			this._btnCancel.Location = new System.Drawing.Point(354, 430);
			this._btnCancel.Name = "_btnCancel";
			this._btnCancel.Size = new System.Drawing.Size(72, 24);
			this._btnCancel.TabIndex = 2;
			this._btnCancel.Text = "Cancel";
			this._btnCancel.Click += new System.EventHandler(this.CancelButton_Click);
			// 
			// _btnApply
			// 
			this._btnApply.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
			this._btnApply.Enabled = false;
			this._btnApply.Location = new System.Drawing.Point(434, 430);
			this._btnApply.Name = "_btnApply";
			this._btnApply.Size = new System.Drawing.Size(72, 24);
			this._btnApply.TabIndex = 2;
			this._btnApply.Text = "&Apply";
			this._btnApply.Click += new System.EventHandler(this.ApplyButton_Click);
			// 
			// _btnHelp
			// 
			this._btnHelp.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
			this._btnHelp.Location = new System.Drawing.Point(514, 430);
			this._btnHelp.Name = "_btnHelp";
			this._btnHelp.Size = new System.Drawing.Size(72, 24);
			this._btnHelp.TabIndex = 2;
			this._btnHelp.Text = "&Help";
			this._btnHelp.Click += new System.EventHandler(this.ButtonHelp_Click);
			// 
			//_panelSize
			// 
			this._panelSize.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) | System.Windows.Forms.AnchorStyles.Left) | System.Windows.Forms.AnchorStyles.Right)));
			this._panelSize.Location = new System.Drawing.Point(120, 16);
			this._panelSize.Name = "_panelSize";
			this._panelSize.Size = new System.Drawing.Size(472, 408);
			this._panelSize.TabIndex = 3;
			this._panelSize.Visible = false;

		    // 
			// PropertyBuilderDialog
			// 
			this.AcceptButton = this.okButton;
			this.AutoScaleBaseSize = new System.Drawing.Size(5, 14);
			this.CancelButton = this._btnCancel;
			this.ClientSize = new System.Drawing.Size(594, 463);
			this.Controls.AddRange(new System.Windows.Forms.Control[] {
																		  this._panelSize,
																		  this.okButton,
																		  this._darkBar,
																		  this.menuBox,
																		  this._btnCancel,
																		  this._btnApply,
																		  this._btnHelp});
			this.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((System.Byte)(0)));
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
			this.MaximizeBox = false;
			this.MinimizeBox = false;
			this.Name = "PropertyBuilderDialog";
			this.ShowInTaskbar = false;
			this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
			this.Text = "C1WebGrid Properties";
			this.Load += new System.EventHandler(this.PropertyBuilderDialog_Load);
			this.ResumeLayout(false);
		}
		#endregion

		#endregion

		#region ** public

		// set the grid property that we're editing
		internal void BindDesigner(C1WebGridDesigner designer)
		{
			// A fresh dirty list for each binding.
			changedPages = new ArrayList();
			this.designer = designer;
			grid = designer.Component as C1WebGrid;
		}

		// notify that a page's changes need to be applied
		internal void MarkPageChanged(IPropertyBuilderEditor ctl)
		{
			// set default page
			if (ctl == null)
			{
				// A null argument stands for the page currently shown.
				ctl = currentPage;
			}

			// mark as dirty
			if (!changedPages.Contains(ctl))
			{
				changedPages.Add(ctl);
			}
			_btnApply.Enabled = true;
		}
		#endregion

		#region ** private

		// apply changes made to all dirty pages
		private void ApplyChanges()
		{
			if (changedPages.Count > 0)
			{
				// Walks the menu rather than the dirty list, so pages are applied in menu order
				// whatever order they were edited in.
				foreach (PropertyBuilderItem item in menuBox.Items)
				{
					if (changedPages.Contains(item.Page))
					{
						item.Page.Apply();
					}
				}
				// One RaiseColumnsChanged for the whole batch, and only when some page was dirty;
				// Apply stays disabled until the next MarkPageChanged.
				designer.RaiseColumnsChanged();
			}
			changedPages.Clear();
			_btnApply.Enabled = false;
		}

		// initialize list of pages
		private void PropertyBuilderDialog_Load(object sender, System.EventArgs e)
		{
			// add pages
			string s;
			s = "General";
			AddPage(LocalizationHelper.GetLocalizedString(s), "pbGeneral", _pageControls[0]);
			s = "Columns";
			AddPage(LocalizationHelper.GetLocalizedString(s), "pbColumns", _pageControls[1]);
			s = "Paging";
			AddPage(LocalizationHelper.GetLocalizedString(s), "pbPaging", _pageControls[2]);
			s = "Format";
			AddPage(LocalizationHelper.GetLocalizedString(s), "pbFormat", _pageControls[3]);
			s = "Grouping";
			AddPage(LocalizationHelper.GetLocalizedString(s), "pbGrouping", _pageControls[4]);

			// select the first page
			menuBox.SelectedIndex = 0;
		}

		// add a page added to the tabs
		private void AddPage(string text, string image, IPropertyBuilderEditor ctl)
		{
			// add the tab
			menuBox.Items.Add(new PropertyBuilderItem(text, image, ctl));

			// initialize the control
			Control c = ctl as Control;
			// Pages start hidden and take the sizing panel's rectangle; the menu selection handler
			// later shows one at a time.
			c.Visible = false; // to avoid flickering
			c.Bounds = _panelSize.Bounds;
			this.Controls.Add(c);
			// Initialize receives the dialog, giving the page access to its grid, designer and
			// MarkPageChanged.
			if (ctl != null) ctl.Initialize(this);
		}
		
		/// <summary>
		/// Edits on the page being left are applied before switching; then only the selected item's
		/// page is shown and becomes currentPage.
		/// </summary>
		private void _menuBar_SelectedIndexChanged(object sender, System.EventArgs e)
		{
			// apply changes made to the current page
			ApplyChanges();

			// show the active control, hide the others.
			currentPage = null;
			for (int i = 0; i < menuBox.Items.Count; i++)
			{
				PropertyBuilderItem page = (PropertyBuilderItem)menuBox.Items[i];
				bool sel = page.Equals(menuBox.SelectedItem);
				page.SetVisible(sel);
				if (sel) currentPage = page.Page;
			}
		}

		private void ApplyButton_Click(object sender, System.EventArgs e)
		{
			ApplyChanges();			
		}

		private void CancelButton_Click(object sender, System.EventArgs e)
		{
			// Closing here leaves dirty pages unapplied, though changes already applied by Apply
			// or by switching pages remain.
			Close();
		}

		private void OKButton_Click(object sender, System.EventArgs e)
		{
			// OK applies pending changes first, then closes.
			ApplyButton_Click(sender, e);
			Close();	
		}


		#endregion

		#region ** static utilities

		/// <summary>
		/// Empty maps to "Not Set" and a named color returns its name. Any other color returns
		/// lowercase hex RGB with alpha dropped, so R=255, G=128, B=0 gives #ff8000.
		/// </summary>
		internal static string ColorToString(Color color)
		{
			// return empty string
			if (color == Color.Empty)
				return "Not Set"; // don't localize!

			// return color name
			if (!color.IsNamedColor)
				return string.Format("#{0:x2}{1:x2}{2:x2}",
					color.R, color.G, color.B);
			return color.Name;
		}
		internal static Color ParseColor(string color)
		{
			TypeConverter tc = new System.Web.UI.WebControls.WebColorConverter();
			try
			{
				// Any exception from WebColorConverter yields Color.Empty instead of propagating.
				return (Color)tc.ConvertFrom(color);
			}
			catch {}

			return Color.Empty;
		}


		private void ButtonHelp_Click(object sender, System.EventArgs e)
		{
			Help.ShowHelpIndex(_btnHelp,"ms-help://C1.Web.C1WebGrid/C1.Web.C1WebGrid/usingthepropertybuilder.htm");
		}


		#endregion
	
	}

	#region ** internal classes

	// internal classes

	internal class OwnerDrawListBox : ListBox
	{
		public OwnerDrawListBox() 
		{
			BorderStyle = BorderStyle.None;
			BackColor = System.Drawing.SystemColors.Control;
			DrawMode = DrawMode.OwnerDrawVariable;
		}

		protected override void OnDrawItem(DrawItemEventArgs e)
		{
			if (e.Index < 0 || e.Index >= Items.Count)
			{
				return;
			}
			PropertyBuilderItem mi = Items[e.Index] as PropertyBuilderItem;
			if ( mi != null) 
			{
				mi.DrawItem(this, e);
			}
		}
		protected override void OnMeasureItem(MeasureItemEventArgs e)
		{
			// Each row is one line of text in the list font plus 8 pixels of padding, spanning the
			// full client width.
			e.ItemHeight = (int)e.Graphics.MeasureString("X", Font).Height + 8;
			e.ItemWidth = ClientRectangle.Width;
		}

		const int WS_EX_COMPOSITED = 0x20000;

		protected override CreateParams CreateParams
		{
			get
			{
				CreateParams cp = base.CreateParams;
				// Adds the composited extended window style, so Windows paints the list
				// double-buffered.
				cp.ExStyle |= WS_EX_COMPOSITED;
				return cp;
			}
		}

	}

	internal class PropertyBuilderItem
	{
		private Image img;
		/// <summary>
		/// Shared by all items and created by the first item constructed; the brush is white at
		/// alpha 40, a light tint over the selected row.
		/// </summary>
		private static SolidBrush selBrush;
		private static StringFormat fmt;
		private IPropertyBuilderEditor ctl;

		internal PropertyBuilderItem(string label, string img, IPropertyBuilderEditor ctl) 
		{
			this.Label = label;
			this.img = LoadImage(img + ".png");
			this.ctl = ctl;

			// initialize static stuff
			if (fmt == null)
			{
				fmt = new StringFormat();
				fmt.LineAlignment = StringAlignment.Center;
			}
			if (selBrush == null)
			{
				Color selColor = Color.FromArgb(40, Color.White);
				selBrush = new SolidBrush(selColor);
			}
		}

		#region ** Properties

		internal IPropertyBuilderEditor Page
		{
			get 
			{ 
				return ctl; 
			}
		}
		internal void SetVisible(bool state)
		{
			Control c = ctl as Control;
			if (c != null) c.Visible = state;
		}

		#endregion

		#region * Internals
		internal void DrawItem(OwnerDrawListBox lb, DrawItemEventArgs e)
		{
			Graphics g = e.Graphics;
			bool selected = (e.State & DrawItemState.Selected) != 0;
			bool hot = (e.State & DrawItemState.HotLight) != 0;
			bool focus = ((e.State & DrawItemState.Focus) != 0);

			// paint background
			Brush brush = selected ? selBrush : SystemBrushes.Control;
			g.FillRectangle(brush, e.Bounds);

			// paint icon
			Rectangle rc = e.Bounds;
			rc.Width = img.Width;
			rc.Height = img.Height;
			// The icon keeps its natural size, 2 pixels from the left and centered vertically; a
			// 16-pixel icon in a 24-pixel row sits 4 pixels down.
			rc.Offset(2, (e.Bounds.Height - rc.Height) / 2);
			e.Graphics.DrawImage(img, rc);

			// paint label
			rc.X = rc.Right + 2;
			rc.Width = e.Bounds.Width - rc.X;
			e.Graphics.DrawString(Label, lb.Font, SystemBrushes.ControlText, rc, fmt);

			// A raised border marks the selected row while the list has focus, or a hot-tracked
			// row.
			if ((selected && focus) || hot)
			{
				ControlPaint.DrawBorder3D(g, e.Bounds, Border3DStyle.RaisedInner);
			}
		}

		private string Label;


		/// <summary>
		/// Returns the first manifest resource whose name ends with the given file name, ignoring
		/// case, so the namespace prefix does not matter; returns null when none matches.
		/// </summary>
		static Image LoadImage(string resource) 
		{
			resource = resource.ToLower();
			Assembly asm = Assembly.GetExecutingAssembly();
			string[] resNames = asm.GetManifestResourceNames();
			for (int i = 0; i < resNames.Length; i++) 
			{
				if (resNames[i].ToLower().EndsWith(resource)) 
				{
					return Image.FromStream(asm.GetManifestResourceStream(resNames[i]));
				}
			}

			return null;
		}
		#endregion
	}
	#endregion	
}
