/*
 * Shows one page of the grid's property builder: the data source and data member as read-only
 * text, and check boxes for the header, the footer and sorting. The dialog first calls Initialize,
 * which keeps the dialog and its grid and copies the grid's values into the controls. After that,
 * each tick change reports the page to the dialog through MarkPageChanged. The dialog's call to
 * Apply writes the three check box states back to the grid. Each time the page becomes visible,
 * its help label is refilled from the grid's AutoGenerateColumns setting.
 */
namespace C1.Web.C1WebGrid.Design
{
    using C1.Util.Localization;
    using C1.Web.C1WebGrid;
    using System;
    using System.Collections.Generic;
    using System.ComponentModel;
    using System.ComponentModel.Design;
    using System.Drawing;
    using System.Web.UI.Design;
    using System.Web.UI.WebControls;
    using System.Windows.Forms;
    using Button = System.Windows.Forms.Button;
    using CheckBox = System.Windows.Forms.CheckBox;
    using Label = System.Windows.Forms.Label;
    using TextBox = System.Windows.Forms.TextBox;
    using TreeNode = System.Windows.Forms.TreeNode;
    using TreeNodeCollection = System.Windows.Forms.TreeNodeCollection;
    using TreeView = System.Windows.Forms.TreeView;

    /// <summary>
    /// Both IPropertyBuilderEditor members below are implemented explicitly, so the dialog can
    /// reach Initialize and Apply only through that interface, not through a GeneralPanel
    /// reference.
    /// </summary>
    internal class GeneralPanel : UserControl, IPropertyBuilderEditor
    {
        private C1WebGrid _grid;
        private IContainer components = null;
        private CheckBox _chkHeader;
        private CheckBox _chkFooter;
        private CheckBox _chkSorting;
        private Label Label2;
        private Label Label3;
        private Label lblHelp;
        private LinedLabel LinedLabel1;
        private LinedLabel LinedLabel2;
        private LinedLabel LinedLabel3;
        /// <summary>
        /// Only Initialize sets this, right after it sets _dlg, so _OnChanged never reaches
        /// MarkPageChanged while _dlg is still null.
        /// </summary>
        private bool loaded;
        private PropertyBuilderDialog _dlg;
        private TextBox _txtDataMember;
        private TextBox _txtDataSource;

        public GeneralPanel()
        {
            this.InitializeComponent();
            LocalizationHelper.Translate(this, this.components);
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && (this.components != null))
            {
                this.components.Dispose();
            }
            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            this.Label2 = new Label();
            this.Label3 = new Label();
            this.lblHelp = new Label();
            this._chkHeader = new CheckBox();
            this._chkFooter = new CheckBox();
            this._chkSorting = new CheckBox();
            this._txtDataSource = new TextBox();
            this._txtDataMember = new TextBox();
            this.LinedLabel1 = new LinedLabel();
            this.LinedLabel2 = new LinedLabel();
            this.LinedLabel3 = new LinedLabel();
            base.SuspendLayout();
            this.Label2.AutoSize = true;
            this.Label2.Location = new Point(8, 20);
            this.Label2.Name = "label2";
            this.Label2.Size = new Size(0x43, 13);
            this.Label2.TabIndex = 2;
            this.Label2.Text = "DataSource:";
            this.Label3.AutoSize = true;
            this.Label3.Location = new Point(0xd0, 20);
            this.Label3.Name = "label3";
            this.Label3.Size = new Size(0x48, 13);
            this.Label3.TabIndex = 4;
            this.Label3.Text = "DataMember:";
            this.lblHelp.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
            this.lblHelp.Location = new Point(8, 0x40);
            this.lblHelp.Name = "_lblHelp";
            this.lblHelp.Size = new Size(0x1c0, 0x20);
            this.lblHelp.TabIndex = 8;
            this._chkHeader.Location = new Point(8, 0x90);
            this._chkHeader.Name = "_chkHeader";
            this._chkHeader.Size = new Size(0x88, 0x10);
            this._chkHeader.TabIndex = 11;
            this._chkHeader.Text = "Show h&eader";
            this._chkHeader.CheckedChanged += new EventHandler(this._OnChanged);
            this._chkFooter.Cursor = Cursors.Arrow;
            this._chkFooter.Location = new Point(8, 0xa8);
            this._chkFooter.Name = "_chkFooter";
            this._chkFooter.Size = new Size(0x88, 0x10);
            this._chkFooter.TabIndex = 12;
            this._chkFooter.Text = "Show &footer";
            this._chkFooter.CheckedChanged += new EventHandler(this._OnChanged);
            this._chkSorting.Cursor = Cursors.Arrow;
            this._chkSorting.Location = new Point(8, 0xe0);
            this._chkSorting.Name = "_chkSorting";
            this._chkSorting.Size = new Size(0x88, 0x12);
            this._chkSorting.TabIndex = 15;
            this._chkSorting.Text = "Allow &sorting";
            this._chkSorting.CheckedChanged += new EventHandler(this._OnChanged);
            this._txtDataSource.Location = new Point(8, 0x24);
            this._txtDataSource.Name = "_txtDataSource";
            this._txtDataSource.ReadOnly = true;
            this._txtDataSource.Size = new Size(160, 0x15);
            this._txtDataSource.TabIndex = 0x10;
            this._txtDataMember.Location = new Point(0xd0, 0x24);
            this._txtDataMember.Name = "_txtDataMember";
            this._txtDataMember.ReadOnly = true;
            this._txtDataMember.Size = new Size(160, 0x15);
            this._txtDataMember.TabIndex = 0x10;
            this.LinedLabel1.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
            this.LinedLabel1.Location = new Point(4, 4);
            this.LinedLabel1.Name = "linedLabel1";
            this.LinedLabel1.Size = new Size(456, 0x10);
            this.LinedLabel1.TabIndex = 0x11;
            this.LinedLabel1.Text = "Data";
            this.LinedLabel2.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
            this.LinedLabel2.Location = new Point(4, 120);
            this.LinedLabel2.Name = "linedLabel2";
            this.LinedLabel2.Size = new Size(456, 13);
            this.LinedLabel2.TabIndex = 0x12;
            this.LinedLabel2.Text = "Header and footer";
            this.LinedLabel3.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
            this.LinedLabel3.Location = new Point(4, 200);
            this.LinedLabel3.Name = "linedLabel3";
            this.LinedLabel3.Size = new Size(456, 13);
            this.LinedLabel3.TabIndex = 0x13;
            this.LinedLabel3.Text = "Behavior";
            base.Controls.Add(this.LinedLabel3);
            base.Controls.Add(this.LinedLabel2);
            base.Controls.Add(this.LinedLabel1);
            base.Controls.Add(this._txtDataSource);
            base.Controls.Add(this._chkHeader);
            base.Controls.Add(this.lblHelp);
            base.Controls.Add(this.Label2);
            base.Controls.Add(this.Label3);
            base.Controls.Add(this._chkFooter);
            base.Controls.Add(this._chkSorting);
            base.Controls.Add(this._txtDataMember);
            this.Font = new Font("Tahoma", 8.25f, FontStyle.Regular, GraphicsUnit.Point, 0);
            base.Name = "GeneralPanel";
            base.Size = new Size(0x1d8, 0x100);
            base.ResumeLayout(false);
            base.PerformLayout();
        }

        /// <summary>
        /// Writes the check box states to the grid; nothing is written until the dialog calls this.
        /// </summary>
        void IPropertyBuilderEditor.Apply()
        {
            this._grid.ShowHeader = this._chkHeader.Checked;
            this._grid.ShowFooter = this._chkFooter.Checked;
            this._grid.AllowSorting = this._chkSorting.Checked;
        }

        /// <summary>
        /// Data source and member are shown read-only. The flag is set after the check boxes are
        /// loaded so loading them does not mark the page changed.
        /// </summary>
        void IPropertyBuilderEditor.Initialize(PropertyBuilderDialog dialog)
        {
            this._dlg = dialog;
            // The data member comes from the grid, but the data source text comes from the
            // dialog's designer, not from the grid.
            this._grid = dialog.grid;
            this._txtDataSource.Text = this._dlg.designer.DataSource;
            this._txtDataMember.Text = this._grid.DataMember;
            this._chkHeader.Checked = this._grid.ShowHeader;
            this._chkFooter.Checked = this._grid.ShowFooter;
            this._chkSorting.Checked = this._grid.AllowSorting;
            this.loaded = true;
        }

        /// <summary>
        /// Help text is chosen each time the page is shown, so it follows changes to
        /// AutoGenerateColumns made on other pages.
        /// </summary>
        protected override void OnVisibleChanged(EventArgs e)
        {
            base.OnVisibleChanged(e);
            // The page can become visible before Initialize has run; _grid is still null then, so
            // the help text waits for a later showing.
            if (this.Visible && (this._dlg != null))
            {
                this.lblHelp.Text = this._grid.AutoGenerateColumns ? LocalizationHelper.GetString("Columns will be automatically generated from the selected data source. Additional columns can be defined in the Columns page.") : LocalizationHelper.GetString("Columns are defined in the Columns page.");
            }
        }

        private void _OnChanged(object sender, EventArgs e)
        {
            if (this.loaded)
            {
                this._dlg.MarkPageChanged(this);
            }
        }
    }
}
