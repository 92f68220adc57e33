#region Using Directives

using System;
using System.ComponentModel.Design;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using System.Drawing.Design;

using C1.Util.Localization;

#endregion

#region Setup usings

#if ASPNET2
using System.Security.Permissions;
using System.Collections.Generic;
#endif

#endregion

namespace C1.Web.C1WebGrid.Design
{
	internal class GroupingPanel : System.Windows.Forms.UserControl, IPropertyBuilderEditor
	{
        private System.Windows.Forms.TreeView _tree;
        private System.Windows.Forms.PropertyGrid _ppg;
        private System.Windows.Forms.ImageList _imgList;

        private LinedLabel linedLabel1;
        private LinedLabel linedLabel2;

		/// <summary>
		/// Required designer variable.
		/// </summary>
		private System.ComponentModel.IContainer components;

		private C1WebGrid					_grid;
		private	bool						_isActivated = false;

		private PropertyBuilderDialog		_dlg;
		
		public GroupingPanel()
		{
			InitializeComponent();

			// translate the winforms UI
			LocalizationHelper.Translate(this, components);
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
			this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(GroupingPanel));
            this._ppg = new System.Windows.Forms.PropertyGrid();
            this._tree = new System.Windows.Forms.TreeView();
            this._imgList = new System.Windows.Forms.ImageList(this.components);
            this.linedLabel1 = new LinedLabel();
            this.linedLabel2 = new LinedLabel();
            this.SuspendLayout();
            // 
            // _ppg
            // 
            this._ppg.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom)
                        | System.Windows.Forms.AnchorStyles.Left)
                        | System.Windows.Forms.AnchorStyles.Right)));
            this._ppg.HelpVisible = false;
            this._ppg.LineColor = System.Drawing.SystemColors.ScrollBar;
            this._ppg.Location = new System.Drawing.Point(8, 192);
            this._ppg.Name = "_ppg";
            this._ppg.PropertySort = System.Windows.Forms.PropertySort.Alphabetical;
            this._ppg.Size = new System.Drawing.Size(454, 208);
            this._ppg.TabIndex = 41;
            this._ppg.ToolbarVisible = false;
            this._ppg.PropertyValueChanged += new System.Windows.Forms.PropertyValueChangedEventHandler(this._ppg_PropertyValueChanged);

            this._tree.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left)
                        | System.Windows.Forms.AnchorStyles.Right)));
            this._tree.HideSelection = false;
            this._tree.ImageIndex = 0;
            this._tree.ImageList = this._imgList;
            this._tree.Location = new System.Drawing.Point(8, 20);
            this._tree.Name = "_tree";
            this._tree.SelectedImageIndex = 0;
            this._tree.Size = new System.Drawing.Size(454, 152);
            this._tree.TabIndex = 40;
            this._tree.AfterSelect += new System.Windows.Forms.TreeViewEventHandler(this._tree_AfterSelect);

            this._imgList.ImageStream = ((System.Windows.Forms.ImageListStreamer)(resources.GetObject("_imgList.ImageStream")));
            this._imgList.TransparentColor = System.Drawing.Color.White;
            this._imgList.Images.SetKeyName(0, "");
            this._imgList.Images.SetKeyName(1, "colBand.PNG");

            // 
            // linedLabel1
            // 
            this.linedLabel1.Location = new System.Drawing.Point(4, 4);
            this.linedLabel1.Name = "linedLabel1";
            this.linedLabel1.Size = new System.Drawing.Size(458, 13);
            this.linedLabel1.TabIndex = 42;
            this.linedLabel1.Text = "Column List";
            // 
            // linedLabel2
            // 
            this.linedLabel2.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.linedLabel2.Location = new System.Drawing.Point(4, 176);
            this.linedLabel2.Name = "linedLabel2";
            this.linedLabel2.Size = new System.Drawing.Size(458, 13);
            this.linedLabel2.TabIndex = 43;
            this.linedLabel2.Text = "Grouping properties";

            this.Controls.Add(this.linedLabel2);
            this.Controls.Add(this.linedLabel1);
            this.Controls.Add(this._ppg);
            this.Controls.Add(this._tree);
            this.Name = "GroupingPanel";
            this.Size = new System.Drawing.Size(472, 408);
            this.ResumeLayout(false);
        }
		#endregion


		void IPropertyBuilderEditor.Initialize( PropertyBuilderDialog dlg )
		{
			_dlg = dlg;
			_grid = dlg.grid;
			_ppg.Site = _grid.Site;
		}

		void IPropertyBuilderEditor.Apply()
		{
			UpdateGroupInfo( _tree.Nodes );
		}

		private void UpdateGroupInfo( TreeNodeCollection nodes )
		{
			for ( int i = 0; i < nodes.Count; i++ )
			{
				TreeNode node = nodes[ i ];
				if ( node.Tag != null )
					( (ColumnNodeTag) node.Tag ).ApplyGroupInfo();
				else
					UpdateGroupInfo( node.Nodes );
			}
		}
        
        protected override void OnVisibleChanged( EventArgs e )
		{
			base.OnVisibleChanged( e );
			
			if ( !Visible || _dlg == null )
				return;
			
			_isActivated = false;

			_tree.Nodes.Clear();

			FillTreeView( _grid.Columns, null );

			for ( int i = 0; i < _tree.Nodes.Count; i++ )
			{
				if ( _tree.Nodes[ i ].Nodes.Count > 0 )
					_tree.Nodes[ i ].Expand();
			}

			if ( _tree.Nodes.Count > 0 )
				_tree.SelectedNode = _tree.Nodes[ 0 ];

			_isActivated = true;
		}

		private void FillTreeView( C1ColumnCollection container, TreeNode parentNode )
		{
			for ( int i = 0; i < container.Count; i++ )
			{
				TreeNode node = AddNode( container[ i ], parentNode );
				C1Band band = container[ i ] as C1Band;
				if ( band != null )
					FillTreeView( band.Columns, node );
			}
		}

		private TreeNode AddNode( C1BaseColumn c, TreeNode parentNode )
		{
			TreeNode node = c is C1Band ? new TreeNode( c.ToString(), 1, 1 ) : new TreeNode( c.ToString() );
			C1Column col = c as C1Column;
			if ( col != null )
				node.Tag = new ColumnNodeTag( col );
			if ( parentNode == null )
				_tree.Nodes.Add( node );
			else
				parentNode.Nodes.Add( node );
			return node;
		}

		private void _ppg_PropertyValueChanged( object o, PropertyValueChangedEventArgs e )
		{
			if ( !_isActivated )
				return;
			_dlg.MarkPageChanged( this );
		}

		private void _tree_AfterSelect(object sender, TreeViewEventArgs e)
		{
			if ( _tree.SelectedNode != null && _tree.SelectedNode.Tag != null )
			{
				ColumnNodeTag wrapper = _tree.SelectedNode.Tag as ColumnNodeTag;
				_ppg.SelectedObject = wrapper.GetGroupInfo();
			}
			else
				_ppg.SelectedObject = null;
		}
    }

	#region ColumnNodeTag
	internal class ColumnNodeTag
	{
		internal ColumnNodeTag( C1Column column )
		{
			_column = column;
			_groupInfo = new GroupInfo();
			_groupInfo.Owner = _column;
            _groupInfo.CopyStateFrom( column.GroupInfo );
		}

		internal GroupInfo GetGroupInfo()
		{
			return _groupInfo;
		}

		internal void ApplyGroupInfo()
		{
			_column.GroupInfo.CopyStateFrom( _groupInfo );
		}

		C1Column _column;
		GroupInfo _groupInfo;
    }
	#endregion
}
