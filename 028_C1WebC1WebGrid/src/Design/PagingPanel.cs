#region Using Directives

using System;
using System.ComponentModel.Design;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

using PagerPosition = System.Web.UI.WebControls.PagerPosition;
using PagerMode = System.Web.UI.WebControls.PagerMode;

using C1.Util.Localization;

#endregion

#region Setup usings

#if ASPNET2
using System.Security.Permissions;
#endif

#endregion

namespace C1.Web.C1WebGrid.Design
{
	internal class PagingPanel : System.Windows.Forms.UserControl, IPropertyBuilderEditor
	{
        private CheckBox _chkPaging;
        private CheckBox _chkCustomPaging;
        private Label label2;
        private TextBox _txtPageSize;
        private Label label3;
        private CheckBox _chkShowButtons;
        private Label label5;
        private ComboBox _cmbPosition;
        private Label label6;
        private ComboBox _cmbMode;
        private Label label7;
        private TextBox _txtNextPage;
        private Label label8;
        private TextBox _txtPreviousPage;
        private Label label9;
        private TextBox _txtButtonCount;

        private LinedLabel linedLabel1;
        private LinedLabel linedLabel2;

		/// <summary>
		/// Required designer variable.
		/// </summary>
		private System.ComponentModel.IContainer components;

		private C1WebGrid					_grid;
		private PropertyBuilderDialog		_dlg;
		private	bool						_isActivated = false;

		private string _prevTextChanged = string.Empty;

		public PagingPanel()
		{
			InitializeComponent();
			// translate the winforms UI
			LocalizationHelper.Translate( this, components );
		}

		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			if( disposing )
			{
				if(components != null)
				{
					components.Dispose();
				}
				
			}
			base.Dispose( disposing );
		}

		#region Component Designer generated code
		/// <summary>
		/// Required method for Designer support - do not modify 
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
            this._chkPaging = new System.Windows.Forms.CheckBox();
            this._chkCustomPaging = new System.Windows.Forms.CheckBox();
            this.label2 = new System.Windows.Forms.Label();
            this._txtPageSize = new System.Windows.Forms.TextBox();
            this.label3 = new System.Windows.Forms.Label();
            this._chkShowButtons = new System.Windows.Forms.CheckBox();
            this.label5 = new System.Windows.Forms.Label();
            this._cmbPosition = new System.Windows.Forms.ComboBox();
            this.label6 = new System.Windows.Forms.Label();
            this._cmbMode = new System.Windows.Forms.ComboBox();
            this.label7 = new System.Windows.Forms.Label();
            this._txtNextPage = new System.Windows.Forms.TextBox();
            this.label8 = new System.Windows.Forms.Label();
            this._txtPreviousPage = new System.Windows.Forms.TextBox();
            this._txtButtonCount = new System.Windows.Forms.TextBox();
            this.label9 = new System.Windows.Forms.Label();
            this.linedLabel1 = new LinedLabel();
            this.linedLabel2 = new LinedLabel();
            this.SuspendLayout();
            // 
            // _chkPaging
            // 
            this._chkPaging.Location = new System.Drawing.Point(8, 32);
            this._chkPaging.Name = "_chkPaging";
            this._chkPaging.Size = new System.Drawing.Size(144, 18);
            this._chkPaging.TabIndex = 2;
            this._chkPaging.Text = "A&llow paging";
            this._chkPaging.CheckedChanged += new System.EventHandler(this.CheckBox_OnCheckedChanged);
            // 
            // _chkCustomPaging
            // 
            this._chkCustomPaging.Location = new System.Drawing.Point(216, 32);
            this._chkCustomPaging.Name = "_chkCustomPaging";
            this._chkCustomPaging.Size = new System.Drawing.Size(192, 18);
            this._chkCustomPaging.TabIndex = 3;
            this._chkCustomPaging.Text = "Allow &custom paging";
            this._chkCustomPaging.CheckedChanged += new System.EventHandler(this.CheckBox_OnCheckedChanged);
            // 
            // label2
            // 
            this.label2.AutoSize = true;
            this.label2.Location = new System.Drawing.Point(8, 59);
            this.label2.Name = "label2";
            this.label2.Size = new System.Drawing.Size(56, 13);
            this.label2.TabIndex = 4;
            this.label2.Text = "Page s&ize:";
            this.label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // _txtPageSize
            // 
            this._txtPageSize.Location = new System.Drawing.Point(88, 56);
            this._txtPageSize.Name = "_txtPageSize";
            this._txtPageSize.Size = new System.Drawing.Size(40, 21);
            this._txtPageSize.TabIndex = 5;
            this._txtPageSize.Text = "10";
            this._txtPageSize.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.TextBox_OnKeyPress);
            this._txtPageSize.TextChanged += new System.EventHandler(this.TextBox_OnTextChanged);
            // 
            // label3
            // 
            this.label3.AutoSize = true;
            this.label3.Location = new System.Drawing.Point(136, 59);
            this.label3.Name = "label3";
            this.label3.Size = new System.Drawing.Size(30, 13);
            this.label3.TabIndex = 6;
            this.label3.Text = "rows";
            this.label3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // _chkShowButtons
            // 
            this._chkShowButtons.Location = new System.Drawing.Point(8, 120);
            this._chkShowButtons.Name = "_chkShowButtons";
            this._chkShowButtons.Size = new System.Drawing.Size(168, 18);
            this._chkShowButtons.TabIndex = 9;
            this._chkShowButtons.Text = "&Show navigation buttons";
            this._chkShowButtons.CheckedChanged += new System.EventHandler(this.CheckBox_OnCheckedChanged);
            // 
            // label5
            // 
            this.label5.AutoSize = true;
            this.label5.Location = new System.Drawing.Point(8, 144);
            this.label5.Name = "label5";
            this.label5.Size = new System.Drawing.Size(48, 13);
            this.label5.TabIndex = 10;
            this.label5.Text = "&Position:";
            // 
            // _cmbPosition
            // 
            this._cmbPosition.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this._cmbPosition.Location = new System.Drawing.Point(8, 160);
            this._cmbPosition.Name = "_cmbPosition";
            this._cmbPosition.Size = new System.Drawing.Size(168, 21);
            this._cmbPosition.TabIndex = 11;
            this._cmbPosition.SelectedIndexChanged += new System.EventHandler(this.CheckBox_OnCheckedChanged);
            // 
            // label6
            // 
            this.label6.AutoSize = true;
            this.label6.Location = new System.Drawing.Point(8, 184);
            this.label6.Name = "label6";
            this.label6.Size = new System.Drawing.Size(37, 13);
            this.label6.TabIndex = 12;
            this.label6.Text = "&Mode:";
            // 
            // _cmbMode
            // 
            this._cmbMode.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this._cmbMode.Location = new System.Drawing.Point(8, 200);
            this._cmbMode.Name = "_cmbMode";
            this._cmbMode.Size = new System.Drawing.Size(168, 21);
            this._cmbMode.TabIndex = 13;
            this._cmbMode.SelectedIndexChanged += new System.EventHandler(this.CheckBox_OnCheckedChanged);
            // 
            // label7
            // 
            this.label7.AutoSize = true;
            this.label7.Location = new System.Drawing.Point(8, 224);
            this.label7.Name = "label7";
            this.label7.Size = new System.Drawing.Size(119, 13);
            this.label7.TabIndex = 14;
            this.label7.Text = "&Next page button text:";
            // 
            // _txtNextPage
            // 
            this._txtNextPage.Location = new System.Drawing.Point(8, 240);
            this._txtNextPage.Name = "_txtNextPage";
            this._txtNextPage.Size = new System.Drawing.Size(168, 21);
            this._txtNextPage.TabIndex = 15;
            this._txtNextPage.TextChanged += new System.EventHandler(this.TextBox_OnTextChanged);
            // 
            // label8
            // 
            this.label8.AutoSize = true;
            this.label8.Location = new System.Drawing.Point(216, 224);
            this.label8.Name = "label8";
            this.label8.Size = new System.Drawing.Size(137, 13);
            this.label8.TabIndex = 16;
            this.label8.Text = "P&revious page button text:";
            // 
            // _txtPreviousPage
            // 
            this._txtPreviousPage.Location = new System.Drawing.Point(216, 240);
            this._txtPreviousPage.Name = "_txtPreviousPage";
            this._txtPreviousPage.Size = new System.Drawing.Size(168, 21);
            this._txtPreviousPage.TabIndex = 17;
            this._txtPreviousPage.TextChanged += new System.EventHandler(this.TextBox_OnTextChanged);
            // 
            // _txtButtonCount
            // 
            this._txtButtonCount.Location = new System.Drawing.Point(8, 280);
            this._txtButtonCount.Name = "_txtButtonCount";
            this._txtButtonCount.Size = new System.Drawing.Size(40, 21);
            this._txtButtonCount.TabIndex = 19;
            this._txtButtonCount.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.TextBox_OnKeyPress);
            this._txtButtonCount.TextChanged += new System.EventHandler(this.TextBox_OnTextChanged);
            // 
            // label9
            // 
            this.label9.AutoSize = true;
            this.label9.Location = new System.Drawing.Point(8, 264);
            this.label9.Name = "label9";
            this.label9.Size = new System.Drawing.Size(89, 13);
            this.label9.TabIndex = 18;
            this.label9.Text = "N&umeric buttons:";
            // 
            // linedLabel1
            // 
            this.linedLabel1.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left)
                        | System.Windows.Forms.AnchorStyles.Right)));
            this.linedLabel1.Location = new System.Drawing.Point(4, 4);
            this.linedLabel1.Name = "linedLabel1";
            this.linedLabel1.Size = new System.Drawing.Size(456, 14);
            this.linedLabel1.TabIndex = 20;
            this.linedLabel1.Text = "Paging";
            // 
            // linedLabel2
            // 
            this.linedLabel2.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left)
                        | System.Windows.Forms.AnchorStyles.Right)));
            this.linedLabel2.Location = new System.Drawing.Point(4, 96);
            this.linedLabel2.Name = "linedLabel2";
            this.linedLabel2.Size = new System.Drawing.Size(456, 13);
            this.linedLabel2.TabIndex = 21;
            this.linedLabel2.Text = "Page navigation";

            this.Controls.Add(this.linedLabel2);
            this.Controls.Add(this.linedLabel1);
            this.Controls.Add(this._txtNextPage);
            this.Controls.Add(this.label6);
            this.Controls.Add(this._cmbMode);
            this.Controls.Add(this.label5);
            this.Controls.Add(this._cmbPosition);
            this.Controls.Add(this._txtPageSize);
            this.Controls.Add(this.label2);
            this.Controls.Add(this._chkPaging);
            this.Controls.Add(this._chkCustomPaging);
            this.Controls.Add(this.label3);
            this.Controls.Add(this._chkShowButtons);
            this.Controls.Add(this.label7);
            this.Controls.Add(this.label8);
            this.Controls.Add(this._txtPreviousPage);
            this.Controls.Add(this._txtButtonCount);
            this.Controls.Add(this.label9);
            this.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.Name = "PagingPanel";
            this.Size = new System.Drawing.Size(472, 312);
            this.ResumeLayout(false);
            this.PerformLayout();
        }
		#endregion

		
		#region IPropertyBuilderEditor methods
		void IPropertyBuilderEditor.Initialize( PropertyBuilderDialog dlg )
		{
			_dlg = dlg;
			_grid = dlg.grid;

			_cmbPosition.Items.Add( PagerPosition.Bottom );
			_cmbPosition.Items.Add( PagerPosition.Top );
			_cmbPosition.Items.Add( PagerPosition.TopAndBottom );

			_cmbMode.Items.Add( PagerMode.NextPrev );
			_cmbMode.Items.Add( PagerMode.NumericPages );

			_chkPaging.Checked = _grid.AllowPaging;
			_chkCustomPaging.Checked = _grid.AllowCustomPaging;
			_txtPageSize.Text = _grid.PageSize.ToString();
			_prevTextChanged = _txtPageSize.Text;

			C1PagerStyle pager = _grid.PagerStyle;

			_chkShowButtons.Checked = pager.Visible;
			_cmbPosition.SelectedItem = pager.Position;
			_cmbMode.SelectedItem = pager.Mode;
			_txtNextPage.Text = pager.NextPageText;
			_txtPreviousPage.Text = pager.PrevPageText;
			_txtButtonCount.Text = pager.PageButtonCount.ToString();

			_isActivated = true;
			CheckStatus();
		}

		void IPropertyBuilderEditor.Apply()
		{
			_grid.AllowPaging = _chkPaging.Checked;
			_grid.AllowCustomPaging = _chkCustomPaging.Checked;
			C1PagerStyle pager = _grid.PagerStyle;
			pager.Visible = _chkShowButtons.Checked;
			pager.Position = (PagerPosition) _cmbPosition.SelectedItem;
			pager.Mode = (PagerMode) _cmbMode.SelectedItem;
			pager.NextPageText = _txtNextPage.Text;
			pager.PrevPageText = _txtPreviousPage.Text;
			try
			{
				_grid.PageSize = int.Parse( _txtPageSize.Text );
			}
			catch
			{
				_txtPageSize.Text = _grid.PageSize.ToString();
			}
			try
			{
				pager.PageButtonCount = int.Parse( _txtButtonCount.Text );
			}
			catch
			{
				_txtButtonCount.Text = pager.PageButtonCount.ToString();
			}
		}
		#endregion

		#region Event handlers
		private void TextBox_OnKeyPress(object sender, System.Windows.Forms.KeyPressEventArgs e)
		{
			if ( Char.IsControl( e.KeyChar ) )
				return;
			if ( e.KeyChar < '0' || e.KeyChar > '9' )
				e.Handled = true;
		}

		private void CheckBox_OnCheckedChanged(object sender, System.EventArgs e)
		{
			if ( !_isActivated )
				return;
			CheckStatus();
			_dlg.MarkPageChanged( this );
		}

		private void TextBox_OnTextChanged(object sender, System.EventArgs e)
		{
			if ( !_isActivated )
				return;
			if ( _txtPageSize.Text.Length > 0 )
			{
				try
				{
					int.Parse( _txtPageSize.Text );
				}
				catch
				{
					_txtPageSize.Text = _prevTextChanged;
					_txtPageSize.SelectAll();
					return;
				}
			}
			_prevTextChanged = _txtPageSize.Text;
			_dlg.MarkPageChanged( this );
		}

		private void CheckStatus()
		{
			bool enable = _chkPaging.Checked;
			_chkCustomPaging.Enabled = enable;
			_txtPageSize.Enabled = enable;
			_chkShowButtons.Enabled = enable;
			if ( enable )
				enable = _chkShowButtons.Checked;
			_cmbPosition.Enabled = enable;			
			_cmbMode.Enabled = enable;
			_txtNextPage.Enabled = enable;			
			_txtPreviousPage.Enabled = enable;
			if ( enable )
				enable = _cmbMode.SelectedItem.Equals( PagerMode.NumericPages );
			_txtButtonCount.Enabled = enable;
		}
		#endregion
    }
}
