/*
 * Designer page for editing a grid's column list as a tree, where bands hold nested columns. The
 * left tree offers column kinds to add, or the data source's fields when a schema is available.
 * The right tree holds a cloned copy of the grid's columns: each node's Tag is the column object,
 * and the property grid edits the selected node's Tag directly. Nothing reaches the grid until
 * Apply clears its columns and rebuilds them from the tree. Initialize must run first, since
 * OnVisibleChanged does nothing while _dlg is null; each time the page becomes visible it rebuilds
 * both trees, discarding tree edits that were not applied.
 */
using System;
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;
using System.Web.UI.Design;
using C1.Util.Localization;

namespace C1.Web.C1WebGrid.Design
{
	internal class ColumnsPanel : UserControl, IPropertyBuilderEditor
	{
		#region Data Members    

		private System.Windows.Forms.Label label1;
		private System.Windows.Forms.Label label3;
		private System.Windows.Forms.Button _btnAdd;
		private System.Windows.Forms.Button _btnMoveUp;
		private System.Windows.Forms.Button _btnMoveDown;
		private System.Windows.Forms.Button _btnAddInto;
		private System.Windows.Forms.TreeView _lstColumns;
		private System.Windows.Forms.PropertyGrid _ppg;
		private System.Windows.Forms.Button _btnDelete;
		private LinedLabel linedLabel1;
		private LinedLabel linedLabel2;
		private LinedLabel linedLabel3;
		private System.Windows.Forms.TreeView _pickTree;
		private System.Windows.Forms.ImageList _imgList;

		/// <summary>
		/// Required designer variable.
		/// </summary>
		private Container components = null;		

		C1WebGrid _grid;
		/// <summary>
		/// False while OnVisibleChanged refills the controls, so programmatic changes to the
		/// checkbox and selection neither mark the page changed nor reload the property grid.
		/// </summary>
		bool Inited;
		PropertyBuilderDialog _dlg;
		/// <summary>
		/// Clone of the grid's columns built by UpdateColumnsListBox; it becomes the owner of
		/// columns added at the tree's root.
		/// </summary>
		C1ColumnCollection m_columns;
		private System.Windows.Forms.CheckBox _chkAutoColumns;
		#endregion

		#region Constructor

		public ColumnsPanel()
		{						
			InitializeComponent();
			// Runs after InitializeComponent so that the controls it localizes already exist.
			LocalizationHelper.LocalizeControl(this, components);
		}

		#endregion

		#region Protected Methods

		protected override void Dispose( bool disposing )
		{
			if (disposing && components != null)
			{
				components.Dispose();
			}
			base.Dispose(disposing);
		}

		#endregion

		#region Private Methods

		private void InitializeComponent()
		{
			this.components = new System.ComponentModel.Container();
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(ColumnsPanel));
			this._chkAutoColumns = new System.Windows.Forms.CheckBox();
			this.label1 = new System.Windows.Forms.Label();
			this.label3 = new System.Windows.Forms.Label();
			this._btnAdd = new System.Windows.Forms.Button();
			this._btnMoveUp = new System.Windows.Forms.Button();
			this._btnMoveDown = new System.Windows.Forms.Button();
			this._btnDelete = new System.Windows.Forms.Button();
			this._pickTree = new System.Windows.Forms.TreeView();
			this._imgList = new System.Windows.Forms.ImageList(this.components);
			this._lstColumns = new System.Windows.Forms.TreeView();
			this._ppg = new System.Windows.Forms.PropertyGrid();
			this._btnAddInto = new System.Windows.Forms.Button();
			this.linedLabel1 = new LinedLabel();
			this.linedLabel2 = new LinedLabel();
			this.linedLabel3 = new LinedLabel();
			this.SuspendLayout();
			// 
			// _chkAutoColumns
			// 
			this._chkAutoColumns.Location = new System.Drawing.Point(4, 4);
			this._chkAutoColumns.Name = "_chkAutoColumns";
			this._chkAutoColumns.Size = new System.Drawing.Size(288, 16);
			this._chkAutoColumns.TabIndex = 26;
			this._chkAutoColumns.Text = "&Create columns automatically at run time";
			this._chkAutoColumns.CheckedChanged += new System.EventHandler(this._OnModified);
			// 
			// label1
			// 
			this.label1.AutoSize = true;
			this.label1.Location = new System.Drawing.Point(8, 40);
			this.label1.Name = "label1";
			this.label1.Size = new System.Drawing.Size(95, 13);
			this.label1.TabIndex = 28;
			this.label1.Text = "A&vailable columns:";
			// 
			// label3
			// 
			this.label3.AutoSize = true;
			this.label3.Location = new System.Drawing.Point(240, 40);
			this.label3.Name = "label3";
			this.label3.Size = new System.Drawing.Size(93, 13);
			this.label3.TabIndex = 31;
			this.label3.Text = "&Selected columns:";
			// 
			// _btnAdd
			// 
			this._btnAdd.Location = new System.Drawing.Point(207, 72);
			this._btnAdd.Name = "_btnAdd";
			this._btnAdd.Size = new System.Drawing.Size(24, 40);
			this._btnAdd.TabIndex = 40;
			this._btnAdd.Text = ">";
			this._btnAdd.Click += new System.EventHandler(this._btnAdd_Click);
			// 
			// _btnMoveUp
			// 
			this._btnMoveUp.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right;
			this._btnMoveUp.Image = ((System.Drawing.Image)(resources.GetObject("_btnMoveUp.Image")));
			this._btnMoveUp.Location = new System.Drawing.Point(440, 56);
			this._btnMoveUp.Name = "_btnMoveUp";
			this._btnMoveUp.Size = new System.Drawing.Size(24, 24);
			this._btnMoveUp.TabIndex = 41;
			this._btnMoveUp.Click += new System.EventHandler(this._btnMoveUp_Click);
			// 
			// _btnMoveDown
			// 
			this._btnMoveDown.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right;
			this._btnMoveDown.Image = ((System.Drawing.Image)(resources.GetObject("_btnMoveDown.Image")));
			this._btnMoveDown.Location = new System.Drawing.Point(440, 88);
			this._btnMoveDown.Name = "_btnMoveDown";
			this._btnMoveDown.Size = new System.Drawing.Size(24, 24);
			this._btnMoveDown.TabIndex = 42;
			this._btnMoveDown.Click += new System.EventHandler(this._btnMoveDown_Click);
			// 
			// _btnDelete
			// 
			this._btnDelete.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right;
			this._btnDelete.Image = ((System.Drawing.Image)(resources.GetObject("_btnDelete.Image")));
			this._btnDelete.Location = new System.Drawing.Point(440, 168);
			this._btnDelete.Name = "_btnDelete";
			this._btnDelete.Size = new System.Drawing.Size(24, 24);
			this._btnDelete.TabIndex = 43;
			this._btnDelete.Click += new System.EventHandler(this._btnDelete_Click);
			// 
			// _pickTree
			// 
			this._pickTree.HideSelection = false;
			this._pickTree.ImageIndex = 0;
			this._pickTree.ImageList = this._imgList;
			this._pickTree.Location = new System.Drawing.Point(8, 56);
			this._pickTree.Name = "_pickTree";
			this._pickTree.SelectedImageIndex = 0;
			this._pickTree.Size = new System.Drawing.Size(192, 136);
			this._pickTree.TabIndex = 29;
			this._pickTree.AfterSelect += new System.Windows.Forms.TreeViewEventHandler(this._pickTree_AfterSelect);
			// 
			// _imgList
			// 
			this._imgList.ImageStream = ((System.Windows.Forms.ImageListStreamer)(resources.GetObject("_imgList.ImageStream")));
			this._imgList.TransparentColor = System.Drawing.Color.White;
			this._imgList.Images.SetKeyName(0, "");
			this._imgList.Images.SetKeyName(1, "");
			this._imgList.Images.SetKeyName(2, "");
			this._imgList.Images.SetKeyName(3, "");
			this._imgList.Images.SetKeyName(4, "");
			this._imgList.Images.SetKeyName(5, "");
			this._imgList.Images.SetKeyName(6, "colBand.PNG");
			// 
			// _lstColumns
			// 
			this._lstColumns.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right;
			this._lstColumns.HideSelection = false;
			this._lstColumns.ImageIndex = 0;
			this._lstColumns.ImageList = this._imgList;
			this._lstColumns.Location = new System.Drawing.Point(240, 56);
			this._lstColumns.Name = "_lstColumns";
			this._lstColumns.SelectedImageIndex = 0;
			this._lstColumns.Size = new System.Drawing.Size(192, 136);
			this._lstColumns.TabIndex = 32;
			this._lstColumns.AfterSelect += new System.Windows.Forms.TreeViewEventHandler(this._lstColumns_AfterSelect);
			// 
			// _ppg
			// 
			this._ppg.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom)
						| System.Windows.Forms.AnchorStyles.Left)
						| System.Windows.Forms.AnchorStyles.Right)));
			this._ppg.HelpVisible = false;
			this._ppg.LineColor = System.Drawing.SystemColors.ScrollBar;
			this._ppg.Location = new System.Drawing.Point(8, 216);
			this._ppg.Name = "_ppg";
			this._ppg.PropertySort = System.Windows.Forms.PropertySort.Alphabetical;
			this._ppg.Size = new System.Drawing.Size(456, 184);
			this._ppg.TabIndex = 44;
			this._ppg.ToolbarVisible = false;
			this._ppg.PropertyValueChanged += new System.Windows.Forms.PropertyValueChangedEventHandler(this._ppg_PropertyValueChanged);
			// 
			// _btnAddInto
			// 
			this._btnAddInto.Location = new System.Drawing.Point(207, 136);
			this._btnAddInto.Name = "_btnAddInto";
			this._btnAddInto.Size = new System.Drawing.Size(24, 40);
			this._btnAddInto.TabIndex = 39;
			this._btnAddInto.Text = ">>";
			this._btnAddInto.Click += new System.EventHandler(this._btnAddInto_Click);
			// 
			// linedLabel1
			// 
			this.linedLabel1.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left)
						| System.Windows.Forms.AnchorStyles.Right));
			this.linedLabel1.Location = new System.Drawing.Point(4, 24);
			this.linedLabel1.Name = "linedLabel1";
			this.linedLabel1.Size = new System.Drawing.Size(460, 16);
			this.linedLabel1.TabIndex = 45;
			this.linedLabel1.Text = "Column List";
			// 
			// linedLabel2
			// 
			this.linedLabel2.AutoSize = true;
			this.linedLabel2.Location = new System.Drawing.Point(11, 199);
			this.linedLabel2.Name = "linedLabel2";
			this.linedLabel2.Size = new System.Drawing.Size(0, 13);
			this.linedLabel2.TabIndex = 46;
			// 
			// linedLabel3
			// 
			this.linedLabel3.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left)
						| System.Windows.Forms.AnchorStyles.Right));
			this.linedLabel3.Location = new System.Drawing.Point(4, 200);
			this.linedLabel3.Name = "linedLabel3";
			this.linedLabel3.Size = new System.Drawing.Size(460, 14);
			this.linedLabel3.TabIndex = 47;
			this.linedLabel3.Text = "Column properties";
			// 
			// ColumnsPanel
			// 
			this.Controls.Add(this.linedLabel3);
			this.Controls.Add(this.linedLabel2);
			this.Controls.Add(this.linedLabel1);
			this.Controls.Add(this._btnAddInto);
			this.Controls.Add(this._ppg);
			this.Controls.Add(this._pickTree);
			this.Controls.Add(this._btnAdd);
			this.Controls.Add(this.label1);
			this.Controls.Add(this._chkAutoColumns);
			this.Controls.Add(this.label3);
			this.Controls.Add(this._btnMoveUp);
			this.Controls.Add(this._btnMoveDown);
			this.Controls.Add(this._btnDelete);
			this.Controls.Add(this._lstColumns);
			this.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((Byte)(0)));
			this.Name = "ColumnsPanel";
			this.Size = new System.Drawing.Size(472, 408);
			this.ResumeLayout(false);
			this.PerformLayout();

		}

		#endregion

		#region IPropertyBuilderEditor Members

		void IPropertyBuilderEditor.Initialize(PropertyBuilderDialog propBuilder)
		{
			this._dlg = propBuilder;

			_grid = propBuilder.grid;
			// Gives the property grid the grid's site, so editors it opens can reach design-time
			// services through that site.
			_ppg.Site = _grid.Site;
		}

		void IPropertyBuilderEditor.Apply()
		{
			// Apply rebuilds the grid's columns entirely from the tree, so the tree's node order
			// becomes the column order, including the nesting inside bands.
			_grid.AutoGenerateColumns = _chkAutoColumns.Checked;
			_grid.Columns.Clear();
			CopyToColumnCollection(_grid.Columns, _lstColumns.Nodes);
		}

		protected override void OnVisibleChanged(EventArgs e)
		{
			base.OnVisibleChanged(e);

			if (Visible == false
				||
				_dlg == null)
				return;


			Inited = false;
			// This raises CheckedChanged, but _OnModified ignores it because Inited is still
			// false.
			_chkAutoColumns.Checked = _grid.AutoGenerateColumns;

			FillPickTreeView();

			UpdateColumnsListBox();


			// ----- expand all if available
			for (int i = 0; i < _lstColumns.Nodes.Count; i++)
			{
				// ----- if node contains child, expand it
				if (_lstColumns.Nodes[i].Nodes.Count > 0)
					_lstColumns.Nodes[i].Expand();
			}

			// ----- Select the first available column
			if (_lstColumns.Nodes.Count > 0)
			{
				// Selecting and then clearing the selection leaves nothing selected, so
				// ShowPropertyGrid below clears the property grid; the AfterSelect events raised
				// here are ignored while Inited is false.
				_lstColumns.SelectedNode = _lstColumns.Nodes[0];
				_lstColumns.SelectedNode = null;
			}
			ShowPropertyGrid();

			Inited = true;
		}

		#endregion

		#region Private Methods

		/// <summary>
		/// Fill the pick list
		/// </summary>
		private void FillPickTreeView()
		{
			_pickTree.Nodes.Clear();
			TreeNode node, subNode;

			IDataSourceFieldSchema[] schemaFields = _dlg.designer.DataSourceSchemaFields;
			// With schema fields, each field is offered under a "Data Fields" node that has no
			// Tag, so that category node itself cannot be added; without them, a generic bound
			// column is offered instead.
			if (schemaFields != null	&& schemaFields.Length > 0)
			{
				C1ColumnCollection columns = _dlg.designer.CurrentSchema;		
				node = new TreeNode(LocalizationHelper.GetString("Data Fields"),1, 1);
				_pickTree.Nodes.Add(node);
				
				subNode = new TreeNode(LocalizationHelper.GetString("(All Fields)"),2, 2);
				// The whole schema collection is the Tag here; picking it adds a clone of every
				// field at once.
				subNode.Tag =  columns;
				node.Nodes.Add(subNode);
				
				for (int i = 0 ; i < columns.Count; i++)
				{
					C1BoundColumn c = columns[i] as C1BoundColumn;
					subNode = new TreeNode(c.ColumnInfo.GetDisplayText(), 2, 2);
					subNode.Tag = c;
					node.Nodes.Add(subNode);
				}
			}
			else
			{
				node = new TreeNode(LocalizationHelper.GetString("Bound Column"), 2, 2);
				node.Tag = ColumnKind.BoundColumn;
				_pickTree.Nodes.Add(node);
			}

			// band
			node = new TreeNode(LocalizationHelper.GetString("Band"), 6, 6);
			node.Tag = ColumnKind.Band;
			_pickTree.Nodes.Add(node);

			//     -----------   Button column
			node = new TreeNode(LocalizationHelper.GetString("Button Column"), 3, 3);
			node.Tag = ColumnKind.ButtonColumn;
			_pickTree.Nodes.Add(node);
			subNode = new TreeNode(LocalizationHelper.GetString("Select"), 3, 3);
			subNode.Tag = ColumnKind.SelectCommand;
			node.Nodes.Add(subNode);
			subNode = new TreeNode(LocalizationHelper.GetString("Edit, Update, Cancel"), 3, 3);
			subNode.Tag = ColumnKind.EditCommand;
			node.Nodes.Add(subNode);
			subNode = new TreeNode(LocalizationHelper.GetString("Delete"), 3, 3);
			subNode.Tag = ColumnKind.DeleteCommand;
			node.Nodes.Add(subNode);
			//    --------------- Hyperlink column
			node = new TreeNode(LocalizationHelper.GetString("Hyperlink Column"), 4, 4);
			node.Tag = ColumnKind.HyperLinkColumn;
			_pickTree.Nodes.Add(node);

			//    ------------ Template column
			node = new TreeNode(LocalizationHelper.GetString("Template Column"), 5, 5);
			node.Tag = ColumnKind.TemplateColumn;
			_pickTree.Nodes.Add(node);
		}

		private void UpdateColumnsListBox()
		{
			_lstColumns.Nodes.Clear();
			// The tree is built from a clone, so edits stay out of the grid until Apply copies the
			// tree back. The clone's Owner is set to the grid so new columns can take m_columns as
			// their owner.
			m_columns = _grid.Columns.CloneCollection();
			m_columns.Owner = _grid;
			// A null target with childOnly false puts every top-level column at the root; the
			// recursion in AddColumnsToTree places band members under their band node.
			AddColumnsToTree(m_columns, _lstColumns.SelectedNode, false);
		}

		private void AddColumnsToTree(C1ColumnCollection columns, TreeNode targetNode, bool childOnly)
		{
			for (int i = 0; i < columns.Count; i++)
			{
				TreeNode col = AddColumnToTree(columns[i], targetNode, childOnly);
				C1Band band = columns[i] as C1Band;
				if (band != null)
					AddColumnsToTree(band.Columns, col, true);
			}
		}

		/// <summary>
		/// Picks the icon by column type, checking in order so that a later match wins; a column
		/// matching none of the types keeps image 1.
		/// </summary>
		private TreeNode AddColumnToTree(C1BaseColumn col, TreeNode targetNode, bool childOnly)
		{
			string text = col.ToString();
			int imgIndex = 1;

			if (col is C1BoundColumn)
				imgIndex = 2;

			if (col is C1ButtonColumn)
				imgIndex = 3;

			if (col is C1EditCommandColumn)
				imgIndex = 3;

			if (col is C1HyperLinkColumn)
				imgIndex = 4;

			if (col is C1TemplateColumn)
				imgIndex = 5;

			if (col is C1Band)
				imgIndex = 6;

			TreeNode newNode = new TreeNode(text, imgIndex, imgIndex);
			newNode.Tag = col;
			
			// A new node is always appended at the end of its level. No target puts it at the
			// root; childOnly puts it inside the target band; otherwise it becomes a sibling of
			// the target. Owner is set only when empty, to the collection matching the node's
			// position; for example, a column added next to a node inside band B is owned by
			// B.Columns.
			if(targetNode == null)
			{
				_lstColumns.Nodes.Add(newNode);
				if (col.Owner == null)
					col.Owner = m_columns;
			}
			else
			{
				if (childOnly)
				{
					// The Add Into button is enabled only when the selected Tag is a C1Band, and
					// the recursion passes band nodes, so this cast holds for both callers.
					targetNode.Nodes.Add(newNode);
					if (col.Owner == null)
						col.Owner = ((C1Band) targetNode.Tag).Columns;
				}
				else
				{
					if (targetNode.Parent == null)
					{
						_lstColumns.Nodes.Add(newNode);
						if (col.Owner == null)
							col.Owner = m_columns;
					}
					else
					{
						targetNode.Parent.Nodes.Add(newNode);
						if (col.Owner == null)
							col.Owner = ((C1Band) targetNode.Parent.Tag).Columns;
					}
				}
			}
			// Refreshes the buttons after every insert so their enabled state follows the tree.
			UpdateControlButtons();
			return newNode;
		}

		/// <summary>
		/// Copy columns from the tree view into the column collection.
		/// </summary>
		/// <param name="columns">Column collection</param>
		/// <param name="nodes">Tree node</param>
		private void CopyToColumnCollection(C1ColumnCollection columns, TreeNodeCollection nodes)
		{
			// Nodes are walked in order, so a tree of [A, Band B [C, D]] gives columns [A, B] with
			// B.Columns = [C, D]; each band is cleared first so its old members are replaced by
			// its child nodes.
			for (int i = 0; i < nodes.Count; i++)
			{
				TreeNode node = nodes[i];
				C1BaseColumn col = (C1BaseColumn) node.Tag;

				columns.Add(col);

				// Update the column name							
				string newName = col.ToString();
				// Property edits may change the column's text, so the node caption is refreshed
				// here; an empty result keeps the old caption.
				if (newName != null	&&	newName.Length > 0)
					node.Text = newName;				
				
				C1Band band = node.Tag as C1Band;
				if (band != null)
				{
					band.Columns.Clear();
					CopyToColumnCollection(band.Columns, node.Nodes);
				}
			}
		}
		#endregion

		#region Event Delegation

		private void _OnModified(object sender, System.EventArgs e)
		{
			if (Inited == false)
				return;


			// Edits made before Inited is set are not reported to the dialog.
			_dlg.MarkPageChanged(this);

		}


		/// <summary>
		/// Enable/disable the modify buttons
		/// </summary>
		private void UpdateControlButtons()
		{						
			// Add needs a pick node with a Tag; category nodes without one, such as "Data Fields",
			// disable it.
			_btnAdd.Enabled = _pickTree.SelectedNode != null
				&& _pickTree.SelectedNode.Tag != null;
			_btnAddInto.Enabled = _btnAdd.Enabled &&
								  _lstColumns.SelectedNode != null &&
								  _lstColumns.SelectedNode.Tag != null &&
								  _lstColumns.SelectedNode.Tag is C1Band;

			TreeNode node = _lstColumns.SelectedNode;
			int index = node != null ? node.Index : -1;
			_btnDelete.Enabled = index > -1;

			// A nested first child can still move up, out of its band; at the root, only the first
			// node cannot.
			_btnMoveUp.Enabled = index > -1 &&
								 (index > 0 || node.Parent != null);

			// A nested node can always move down, leaving its band when it is the last child; at
			// the root, the last node cannot.
			_btnMoveDown.Enabled = index > -1 &&
								   (node.Parent != null || index < _lstColumns.Nodes.Count - 1);
		}

		private void _btnAddInto_Click(object sender, System.EventArgs e)
		{
			AddSelectedColumn(_lstColumns.SelectedNode, true);
		}

		private void _btnAdd_Click(object sender, System.EventArgs e)
		{
			AddSelectedColumn(_lstColumns.SelectedNode, false);            
		}

		private void AddSelectedColumn(TreeNode targetNode, bool childOnly)
		{
			if (_pickTree.SelectedNode == null ||
				_pickTree.SelectedNode.Tag == null)
				return;

			object o = _pickTree.SelectedNode.Tag;
			// The page is marked changed before the column is added.
			_OnModified(null, EventArgs.Empty);
			if (o is C1ColumnCollection)
			{
				// The collection is cloned so the schema's own columns never enter the tree.
				AddColumnsToTree(((C1ColumnCollection)o).CloneCollection(), targetNode, childOnly);
				return;
			}
			if (o is C1BoundColumn)
			{
				// Each pick adds its own copy of the schema column.
				AddColumnToTree(((C1BoundColumn)o).Clone(), targetNode, childOnly);
				return;
			}
			if (o is ColumnKind)
			{
				switch ((ColumnKind) o)
				{             
					case ColumnKind.Band:
						AddColumnToTree(new C1Band(), targetNode, childOnly);
						return;
					case ColumnKind.BoundColumn:
						AddColumnToTree(new C1BoundColumn(), targetNode, childOnly);
						return;
					case ColumnKind.ButtonColumn:
						C1ButtonColumn buttonCol = new C1ButtonColumn();
						buttonCol.Text = LocalizationHelper.GetString("Button");
						AddColumnToTree(buttonCol, targetNode, childOnly);
						return;
					// Select and Delete are plain button columns that differ only in their
					// localized text and CommandName.
					case ColumnKind.SelectCommand:
						C1ButtonColumn selectCol = new C1ButtonColumn();
						selectCol.Text = LocalizationHelper.GetString("Select");
						selectCol.CommandName = "Select";
						AddColumnToTree(selectCol, targetNode, childOnly);
						return;
					case ColumnKind.EditCommand:
						AddColumnToTree(new C1EditCommandColumn(), targetNode, childOnly);
						return;
					case ColumnKind.DeleteCommand:
						C1ButtonColumn deleteCol = new C1ButtonColumn();
						deleteCol.Text = LocalizationHelper.GetString("Delete");
						deleteCol.CommandName = "Delete";
						AddColumnToTree(deleteCol, targetNode, childOnly);
						return;
					case ColumnKind.HyperLinkColumn:
						AddColumnToTree(new C1HyperLinkColumn(), targetNode, childOnly);
						return;
					case ColumnKind.TemplateColumn:
						AddColumnToTree(new C1TemplateColumn(), targetNode, childOnly);
						return;
				}
			}			
		}

		private void _btnMoveUp_Click(object sender, System.EventArgs e)
		{
			TreeNode node = _lstColumns.SelectedNode;
			TreeNode parent = node.Parent;
			TreeNode prev = node.PrevNode;
			int index = node.Index;

			// At the root, a node moved up becomes the last child of a preceding band; otherwise
			// it swaps with its previous sibling.
			if (parent == null) // handle the parent node
			{
				_lstColumns.Nodes.RemoveAt(index);
				if (prev.Tag is C1Band)
					prev.Nodes.Add(node);
				else
					_lstColumns.Nodes.Insert(index - 1, node);
			}
			else
			{
				parent.Nodes.RemoveAt(index);
				// A first child leaves its band and is inserted just before the band; for example,
				// [A, Band B [C]] with C selected becomes [A, C, B].
				if (index == 0)
				{
					if (parent.Parent == null)
						_lstColumns.Nodes.Insert(parent.Index, node);
					else
						parent.Parent.Nodes.Insert(parent.Index, node);
				}
				else if (prev.Tag is C1Band)
					prev.Nodes.Add(node);
				else
					parent.Nodes.Insert(index - 1, node);
			}
			_lstColumns.SelectedNode = node;
			_lstColumns.Focus();
			_OnModified(sender, e);
		}

		private void _btnMoveDown_Click(object sender, System.EventArgs e)
		{
			TreeNode node = _lstColumns.SelectedNode;
			TreeNode parent = node.Parent;
			TreeNode next = node.NextNode;
			int index = node.Index;

			if (parent == null) // handle the parent node
			{
				_lstColumns.Nodes.RemoveAt(index);
				if (next.Tag is C1Band)
					next.Nodes.Insert(0, node);
				else
					_lstColumns.Nodes.Insert(index + 1, node);
			}
			else
			{
				parent.Nodes.RemoveAt(index);
				// The node is removed before this check, so equality means it was the last child;
				// it then goes right after the band, turning [Band B [C], D] into [B, C, D].
				if (index == parent.Nodes.Count)
				{
					if (parent.Parent == null)
						_lstColumns.Nodes.Insert(parent.Index + 1, node);
					else
						parent.Parent.Nodes.Insert(parent.Index + 1, node);
				}
				else if (next.Tag is C1Band)
					next.Nodes.Insert(0, node);
				else
					parent.Nodes.Insert(index + 1, node);
			}
			_lstColumns.SelectedNode = node;
			_lstColumns.Focus();
			_OnModified(sender, e);
		}

		private void _btnDelete_Click(object sender, System.EventArgs e)
		{
			TreeNode n = _lstColumns.SelectedNode;
			if (n == null)
				return;
			// Removing a node also drops its children; the grid keeps the column until Apply
			// rebuilds the collection from the tree.
			_lstColumns.Nodes.Remove(n);
			_lstColumns.Focus();
			_OnModified(sender, e);
			if (_lstColumns.Nodes.Count == 0)
				UpdateControlButtons();
			ShowPropertyGrid();
		}


		private void _pickTree_AfterSelect(object sender, System.Windows.Forms.TreeViewEventArgs e)
		{
			UpdateControlButtons();
		}

		private void _lstColumns_AfterSelect(object sender, System.Windows.Forms.TreeViewEventArgs e)
		{			
			// Selection changes during the OnVisibleChanged refill are ignored.
			if (Inited)
			{
				UpdateControlButtons();
				ShowPropertyGrid();
			}
		}
				
		void ShowPropertyGrid()
		{
			// Cleared first so that having no selected node leaves the property grid empty.
			_ppg.SelectedObject = null;
			if (_lstColumns.SelectedNode == null)
				return;

			_ppg.SelectedObject = _lstColumns.SelectedNode.Tag;
			// Selecting a node also marks the page as initialized, so later edits are reported.
			Inited = true;
		}

		private void _ppg_PropertyValueChanged(object sender, System.Windows.Forms.PropertyValueChangedEventArgs e)
		{
			_OnModified(sender, EventArgs.Empty);
		}

		#endregion

		/// <summary>
		/// Tags on pick-tree nodes that AddSelectedColumn turns into new column instances.
		/// </summary>
		private enum ColumnKind
		{
			Band,
			BoundColumn,
			ButtonColumn,
			SelectCommand,
			EditCommand,
			DeleteCommand,
			HyperLinkColumn,
			TemplateColumn
		}
	}
}
