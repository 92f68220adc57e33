#region Using directives

using System;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.Drawing;
using System.Windows.Forms;

using C1.Web.C1WebGrid.Util.Serialization;
using C1.Util.Localization;

#endregion

#region Setup usings

#if ASPNET2
using System.Security.Permissions;
#endif

#endregion

namespace C1.Web.C1WebGrid.Design
{
	internal class LayoutDialog : System.Windows.Forms.Form
	{
		private System.Windows.Forms.Panel panel1;
        private CheckBox _chkSizes;
        private CheckBox _chkBehavior;
        private CheckBox _chkAppearance;
        private CheckBox _chkColumns;
        private CheckBox _chkStyles;
		private System.Windows.Forms.RadioButton rbtnAll;
        private RadioButton rbtnCustom;
		private System.Windows.Forms.Button btnOK;
        private Button btnCancel;
        private IContainer components;
        private C1WebGridDesigner _designer;

		#region UserDialog generated code

		internal LayoutDialog(C1WebGridDesigner designer)
		{
			//
			// Required for Windows Form Designer support
			//
			InitializeComponent();

			LocalizationHelper.Translate( this, components );

			this._designer = designer;
			_chkStyles.Tag = LayoutTypeFlags.Styles;
			_chkColumns.Tag = LayoutTypeFlags.Columns;
			_chkAppearance.Tag = LayoutTypeFlags.Appearance;
			_chkBehavior.Tag = LayoutTypeFlags.Behavior;
			_chkSizes.Tag = LayoutTypeFlags.Sizes;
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

		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
            this.rbtnAll = new System.Windows.Forms.RadioButton();
            this.rbtnCustom = new System.Windows.Forms.RadioButton();
            this.panel1 = new System.Windows.Forms.Panel();
            this._chkSizes = new System.Windows.Forms.CheckBox();
            this._chkBehavior = new System.Windows.Forms.CheckBox();
            this._chkAppearance = new System.Windows.Forms.CheckBox();
            this._chkColumns = new System.Windows.Forms.CheckBox();
            this._chkStyles = new System.Windows.Forms.CheckBox();
            this.btnOK = new System.Windows.Forms.Button();
            this.btnCancel = new System.Windows.Forms.Button();
            this.panel1.SuspendLayout();
            this.SuspendLayout();
            // 
            // rbtnAll
            // 
            this.rbtnAll.Checked = true;
            this.rbtnAll.Location = new System.Drawing.Point(8, 8);
            this.rbtnAll.Name = "rbtnAll";
            this.rbtnAll.Size = new System.Drawing.Size(80, 16);
            this.rbtnAll.TabIndex = 0;
            this.rbtnAll.TabStop = true;
            this.rbtnAll.Text = "All";
            this.rbtnAll.Click += new System.EventHandler(this.OnRbtnAllClicked);
            // 
            // rbtnCustom
            // 
            this.rbtnCustom.Location = new System.Drawing.Point(8, 32);
            this.rbtnCustom.Name = "rbtnCustom";
            this.rbtnCustom.Size = new System.Drawing.Size(88, 16);
            this.rbtnCustom.TabIndex = 1;
            this.rbtnCustom.Text = "Custom";
            this.rbtnCustom.Click += new System.EventHandler(this.OnRbtnCustomClicked);
            // 
            // panel1
            // 
            this.panel1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
            this.panel1.Controls.Add(this._chkSizes);
            this.panel1.Controls.Add(this._chkBehavior);
            this.panel1.Controls.Add(this._chkAppearance);
            this.panel1.Controls.Add(this._chkColumns);
            this.panel1.Controls.Add(this._chkStyles);
            this.panel1.Enabled = false;
            this.panel1.Location = new System.Drawing.Point(16, 56);
            this.panel1.Name = "panel1";
            this.panel1.Size = new System.Drawing.Size(120, 138);
            this.panel1.TabIndex = 2;
            // 
            // _chkSizes
            // 
            this._chkSizes.Checked = true;
            this._chkSizes.CheckState = System.Windows.Forms.CheckState.Checked;
            this._chkSizes.Location = new System.Drawing.Point(6, 106);
            this._chkSizes.Name = "checkBox5";
            this._chkSizes.Size = new System.Drawing.Size(58, 24);
            this._chkSizes.TabIndex = 8;
            this._chkSizes.Text = "Sizes";
            this._chkSizes.Click += new System.EventHandler(this.OnCheckBoxClicked);
            // 
            // _chkBehavior
            // 
            this._chkBehavior.Checked = true;
            this._chkBehavior.CheckState = System.Windows.Forms.CheckState.Checked;
            this._chkBehavior.Location = new System.Drawing.Point(6, 81);
            this._chkBehavior.Name = "checkBox4";
            this._chkBehavior.Size = new System.Drawing.Size(74, 24);
            this._chkBehavior.TabIndex = 7;
            this._chkBehavior.Text = "Behavior";
            this._chkBehavior.Click += new System.EventHandler(this.OnCheckBoxClicked);
            // 
            // _chkAppearance
            // 
            this._chkAppearance.Checked = true;
            this._chkAppearance.CheckState = System.Windows.Forms.CheckState.Checked;
            this._chkAppearance.Location = new System.Drawing.Point(6, 56);
            this._chkAppearance.Name = "checkBox3";
            this._chkAppearance.Size = new System.Drawing.Size(90, 24);
            this._chkAppearance.TabIndex = 6;
            this._chkAppearance.Text = "Appearance";
            this._chkAppearance.Click += new System.EventHandler(this.OnCheckBoxClicked);
            // 
            // _chkColumns
            // 
            this._chkColumns.Checked = true;
            this._chkColumns.CheckState = System.Windows.Forms.CheckState.Checked;
            this._chkColumns.Location = new System.Drawing.Point(6, 31);
            this._chkColumns.Name = "checkBox2";
            this._chkColumns.Size = new System.Drawing.Size(74, 24);
            this._chkColumns.TabIndex = 5;
            this._chkColumns.Text = "Columns";
            this._chkColumns.Click += new System.EventHandler(this.OnCheckBoxClicked);
            // 
            // _chkStyles
            // 
            this._chkStyles.Checked = true;
            this._chkStyles.CheckState = System.Windows.Forms.CheckState.Checked;
            this._chkStyles.Location = new System.Drawing.Point(6, 6);
            this._chkStyles.Name = "checkBox1";
            this._chkStyles.Size = new System.Drawing.Size(66, 24);
            this._chkStyles.TabIndex = 4;
            this._chkStyles.Text = "Styles";
            this._chkStyles.Click += new System.EventHandler(this.OnCheckBoxClicked);
            // 
            // btnOK
            // 
            this.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK;
            this.btnOK.Location = new System.Drawing.Point(8, 208);
            this.btnOK.Name = "btnOK";
            this.btnOK.Size = new System.Drawing.Size(60, 22);
            this.btnOK.TabIndex = 3;
            this.btnOK.Text = "OK";
            // 
            // btnCancel
            // 
            this.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.btnCancel.Location = new System.Drawing.Point(80, 208);
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.Size = new System.Drawing.Size(60, 22);
            this.btnCancel.TabIndex = 4;
            this.btnCancel.Text = "Cancel";
            // 
            // LoadLayoutDialog
            // 
            this.AcceptButton = this.btnOK;
            this.AutoScaleBaseSize = new System.Drawing.Size(5, 13);
            this.CancelButton = this.btnCancel;
            this.ClientSize = new System.Drawing.Size(146, 239);
            this.Controls.Add(this.btnCancel);
            this.Controls.Add(this.btnOK);
            this.Controls.Add(this.panel1);
            this.Controls.Add(this.rbtnCustom);
            this.Controls.Add(this.rbtnAll);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "LoadLayoutDialog";
            this.ShowInTaskbar = false;
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            this.Text = "Load layout";
            this.panel1.ResumeLayout(false);
            this.ResumeLayout(false);

        }
		#endregion

        private void SetLayoutFlag(bool value, LayoutTypeFlags flag)
		{
			if ( value )
				_designer.LayoutType |= flag;
			else
				_designer.LayoutType &= ~flag;
		}

		private void OnCheckBoxClicked(object sender, System.EventArgs e)
		{
			CheckBox chk = sender as CheckBox;
			if ( chk == null )
				return;
			SetLayoutFlag( chk.Checked, (LayoutTypeFlags) chk.Tag );
		}

		private void SetLayoutType( bool isCustom )
		{
			panel1.Enabled = isCustom;
			SetLayoutFlag( true, LayoutTypeFlags.All );
			_chkStyles.Checked = true;
			_chkColumns.Checked = true;
			_chkAppearance.Checked = true;
			_chkBehavior.Checked = true;
			_chkSizes.Checked = true;
		}

		private void OnRbtnAllClicked(object sender, System.EventArgs e)
		{
			SetLayoutType( !rbtnAll.Checked );
		}

		private void OnRbtnCustomClicked(object sender, System.EventArgs e)
		{
			SetLayoutType( rbtnCustom.Checked );
		}
    }
}
