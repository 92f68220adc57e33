/*
 * Designer page that lets the user edit the grid and the style objects of the grid and its columns
 * before the property builder dialog commits them. Each time it is shown it fills two trees, one
 * for grid-level styles and one for the column hierarchy, and wraps each editable object in a
 * StyleCache kept in the node's Tag. Selecting a node puts that cache's Style in the property
 * grid. Edits, Reset and Reset all act on the caches and mark the dialog page changed. The
 * dialog's Apply call then applies every cache in both trees. Initialize has to run first, because
 * the rebuild needs the dialog and grid it stores.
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

    internal class FormatPanel : UserControl, IPropertyBuilderEditor
    {
        /// <summary>
        /// Owns the image list and is disposed in Dispose along with the components it holds.
        /// </summary>
        private IContainer _components = null;
        private ImageList _imageList;
        private LinedLabel _lineObjects;
        private LinedLabel _lineProperties;
        private LinedLabel _lineStyles;
        /// <summary>
        /// The object currently shown in the property grid; _OnPropertyChanged assigns it again
        /// after each edit.
        /// </summary>
        private object _obj;
        private PropertyBuilderDialog _dlg;
        /// <summary>
        /// False while the trees are being rebuilt, so tree selections are ignored and the page is
        /// not marked changed. Initialize sets it true.
        /// </summary>
        private bool _loaded;
        private C1WebGrid _grid;
        private PropertyGrid _propertyGrid;
        private TreeView _treeColumns;
        private TreeView _treeStyles;
        private Button _btnReset;
        private Button _btnResetAll;

        /// <summary>
        /// Translate runs after _InitializeComponent, so the controls and components it translates
        /// already exist.
        /// </summary>
        public FormatPanel()
        {
            this._InitializeComponent();
            LocalizationHelper.Translate(this, this._components);
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && (this._components != null))
            {
                this._components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Walks columns depth first. A band with children gets an extra "Columns" node under its
        /// own node, holding its child columns.
        /// </summary>
        private void _AddColumns(C1ColumnCollection columns, TreeNode parentTn)
        {
            for (int i = 0; i < columns.Count; i++)
            {
                TreeNode childNode = this._AddObject(columns[i], parentTn);
                C1Band tag = columns[i] as C1Band;
                if ((tag != null) && (tag.Columns.Count > 0))
                {
                    this._AddColumns(tag.Columns, this._AddObject(LocalizationHelper.GetString("Columns"), null, childNode, this._treeColumns));
                }
            }
        }

        /// <summary>
        /// Builds one column node with its style children. An ungrouped C1Column gets Header,
        /// Footer and Item (three nodes), and a grouped one gets five. A C1Band also gets three
        /// child style nodes and, through _AddColumns, a "Columns" node for its children. Band
        /// nodes use image 1 and all other nodes use the tree's default image 0.
        /// </summary>
        private TreeNode _AddObject(C1BaseColumn obj, TreeNode parentTn)
        {
            TreeNode tn = this._AddObject(obj.ToString(), obj, parentTn, this._treeColumns);
            if (obj is C1Band)
            {
                tn.ImageIndex = 1;
                tn.SelectedImageIndex = 1;
            }
            this._AddObject(LocalizationHelper.GetString("Header"), obj.HeaderStyle, tn, this._treeColumns);
            this._AddObject(LocalizationHelper.GetString("Footer"), obj.FooterStyle, tn, this._treeColumns);
            this._AddObject(LocalizationHelper.GetString("Item"), obj.ItemStyle, tn, this._treeColumns);
            C1Column column = obj as C1Column;
            // Group header and footer styles are listed only while the column is grouped.
            if ((column != null) && (column.GroupInfo.Position != GroupPositionEnum.None))
            {
                this._AddObject(LocalizationHelper.GetString("GroupHeader"), column.GroupInfo.HeaderStyle, tn, this._treeColumns);
                this._AddObject(LocalizationHelper.GetString("GroupFooter"), column.GroupInfo.FooterStyle, tn, this._treeColumns);
            }
            C1Band band = obj as C1Band;
            if (band != null)
            {
                this._AddObject(LocalizationHelper.GetString("Child header"), band.ChildHeaderStyle, tn, this._treeColumns);
                this._AddObject(LocalizationHelper.GetString("Child footer"), band.ChildFooterStyle, tn, this._treeColumns);
                this._AddObject(LocalizationHelper.GetString("Child item"), band.ChildItemStyle, tn, this._treeColumns);
            }
            return tn;
        }

        /// <summary>
        /// A null obj makes a plain grouping node with no StyleCache; selecting it clears the
        /// property grid and disables Reset.
        /// </summary>
        private TreeNode _AddObject(string label, object obj, TreeNode parentTn, TreeView treeView)
        {
            StyleCache tag = null;
            if (obj != null)
            {
                tag = new StyleCache(obj);
            }
            TreeNode node = new TreeNode(label) {
                Tag = tag
            };
            if (parentTn != null)
            {
                parentTn.Nodes.Add(node);
            }
            else
            {
                treeView.Nodes.Add(node);
            }
            return node;
        }

        /// <summary>
        /// Children are applied before their parent; each node writes only its own source, so the
        /// order does not change the result.
        /// </summary>
        private void _ApplyToAllNodes(TreeNodeCollection tns)
        {
            foreach (TreeNode node in tns)
            {
                if (node.Nodes.Count > 0)
                {
                    this._ApplyToAllNodes(node.Nodes);
                }
                StyleCache tag = node.Tag as StyleCache;
                if (tag != null)
                {
                    tag.Apply();
                }
            }
        }

        /// <summary>
        /// Same depth-first walk as _ApplyToAllNodes, but it calls Reset on each cache. Grouping
        /// nodes without a StyleCache are passed over, though their children are still visited.
        /// </summary>
        private void _ResetToAllNodes(TreeNodeCollection tns)
        {
            foreach (TreeNode node in tns)
            {
                if (node.Nodes.Count > 0)
                {
                    this._ResetToAllNodes(node.Nodes);
                }
                StyleCache tag = node.Tag as StyleCache;
                if (tag != null)
                {
                    tag.Reset();
                }
            }
        }

        /// <summary>
        /// While a reset button has focus the dialog's accept button is cleared, so Return clicks
        /// that button instead of OK; OK is restored when focus leaves.
        /// </summary>
        private void _AttachKeyHandler(Button btn)
        {
            btn.LostFocus += new EventHandler(this._RehookDialogButton);
            btn.GotFocus += new EventHandler(this._UnhookDialogButton);
            btn.KeyDown += new KeyEventHandler(this._btn_KeyDown);
        }

        /// <summary>
        /// Needed because _UnhookDialogButton clears the dialog's accept button while this button
        /// has focus, so Return would otherwise reach neither button.
        /// </summary>
        private void _btn_KeyDown(object sender, KeyEventArgs e)
        {
            if (e.KeyCode == Keys.Return)
            {
                ((Button) sender).PerformClick();
            }
        }

        /// <summary>
        /// Both trees share _OnTreeSelected as their AfterSelect handler, and the property grid's
        /// change event goes to _OnPropertyChanged. The image list keys index 0 as the field-column
        /// image and index 1 as the band image that _AddObject assigns.
        /// </summary>
        private void _InitializeComponent()
        {
            this._components = new Container();
            ComponentResourceManager manager = new ComponentResourceManager(typeof(FormatPanel));
            this._treeColumns = new TreeView();
            this._imageList = new ImageList(this._components);
            this._treeStyles = new TreeView();
            this._propertyGrid = new PropertyGrid();
            this._btnReset = new Button();
            this._lineObjects = new LinedLabel();
            this._lineProperties = new LinedLabel();
            this._lineStyles = new LinedLabel();
            this._btnResetAll = new Button();
            base.SuspendLayout();
            this._treeColumns.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
            this._treeColumns.HideSelection = false;
            this._treeColumns.ImageIndex = 0;
            this._treeColumns.ImageList = this._imageList;
            this._treeColumns.Location = new Point(0xb9, 20);
            this._treeColumns.Name = "treeColumns";
            this._treeColumns.SelectedImageIndex = 0;
            this._treeColumns.Size = new Size(0x116, 0x9b);
            this._treeColumns.TabIndex = 10;
            this._treeColumns.AfterSelect += new TreeViewEventHandler(this._OnTreeSelected);
            this._imageList.ImageStream = (ImageListStreamer) manager.GetObject("imageList1.ImageStream");
            this._imageList.TransparentColor = Color.Transparent;
            this._imageList.Images.SetKeyName(0, "colDBField.png");
            this._imageList.Images.SetKeyName(1, "colBand.PNG");
            this._treeStyles.HideSelection = false;
            this._treeStyles.Location = new Point(8, 20);
            this._treeStyles.Name = "treeObjects";
            this._treeStyles.Size = new Size(161, 0x9b);
            this._treeStyles.TabIndex = 9;
            this._treeStyles.AfterSelect += new TreeViewEventHandler(this._OnTreeSelected);
            this._propertyGrid.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
            this._propertyGrid.HelpVisible = false;
            this._propertyGrid.Location = new Point(8, 0xc4);
            this._propertyGrid.Name = "propertyGrid1";
            this._propertyGrid.PropertySort = PropertySort.Alphabetical;
            this._propertyGrid.Size = new Size(0x1c7, 180);
            this._propertyGrid.TabIndex = 11;
            this._propertyGrid.ToolbarVisible = false;
            this._propertyGrid.PropertyValueChanged += new PropertyValueChangedEventHandler(this._OnPropertyChanged);
            this._btnReset.Anchor = AnchorStyles.Bottom | AnchorStyles.Right;
            this._btnReset.Location = new Point(297, 0x17e);
            this._btnReset.Name = "btnReset";
            this._btnReset.Size = new Size(80, 0x17);
            this._btnReset.TabIndex = 12;
            this._btnReset.Text = "Reset";
            this._btnReset.UseVisualStyleBackColor = true;
            this._btnReset.Click += new EventHandler(this._btnReset_Click);
            this._lineObjects.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
            this._lineObjects.Location = new Point(3, 180);
            this._lineObjects.Name = "linedLabel1";
            this._lineObjects.Size = new Size(460, 13);
            this._lineObjects.TabIndex = 0x13;
            this._lineObjects.Text = "Properties";
            this._lineProperties.Location = new Point(4, 4);
            this._lineProperties.Name = "linedLabel2";
            this._lineProperties.Size = new Size(0xa5, 13);
            this._lineProperties.TabIndex = 20;
            this._lineProperties.Text = "Objects";
            this._lineStyles.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
            this._lineStyles.Location = new Point(181, 4);
            this._lineStyles.Name = "linedLabel3";
            this._lineStyles.Size = new Size(282, 13);
            this._lineStyles.TabIndex = 0x15;
            this._lineStyles.Text = "Columns";
            this._btnResetAll.Location = new Point(383, 0x17e);
            this._btnResetAll.Name = "btnResetAll";
            this._btnResetAll.Size = new Size(80, 0x17);
            this._btnResetAll.TabIndex = 0x16;
            this._btnResetAll.Text = "Reset all";
            this._btnResetAll.UseVisualStyleBackColor = true;
            this._btnResetAll.Click += new EventHandler(this._btnResetAll_Click);
            base.Controls.Add(this._btnResetAll);
            base.Controls.Add(this._lineStyles);
            base.Controls.Add(this._lineProperties);
            base.Controls.Add(this._lineObjects);
            base.Controls.Add(this._btnReset);
            base.Controls.Add(this._propertyGrid);
            base.Controls.Add(this._treeColumns);
            base.Controls.Add(this._treeStyles);
            this.Font = new Font("Tahoma", 8.25f, FontStyle.Regular, GraphicsUnit.Point, 0);
            base.Name = "FormatPanel";
            base.Size = new Size(472, 0x198);
            base.ResumeLayout(false);
        }

        /// <summary>
        /// The property grid gets the grid's Site, so the editors it opens work in the grid's
        /// design-time context. Each reset button gets the focus and key handlers that swap the
        /// dialog's accept button.
        /// </summary>
        void IPropertyBuilderEditor.Initialize(PropertyBuilderDialog dialog)
        {
            this._dlg = dialog;
            this._grid = dialog.grid;
            this._propertyGrid.Site = this._grid.Site;
            this._AttachKeyHandler(this._btnReset);
            this._AttachKeyHandler(this._btnResetAll);
            this._loaded = true;
        }

        /// <summary>
        /// Called when the dialog commits: every cached copy is written back to the grid.
        /// </summary>
        void IPropertyBuilderEditor.Apply()
        {
            this._ApplyToAllNodes(this._treeColumns.Nodes);
            this._ApplyToAllNodes(this._treeStyles.Nodes);
        }

        /// <summary>
        /// The trees are rebuilt on each show, so the cached copies are taken afresh from the grid
        /// and earlier unapplied edits in this panel are dropped.
        /// </summary>
        protected override void OnVisibleChanged(EventArgs e)
        {
            base.OnVisibleChanged(e);
            if (this.Visible && (this._dlg != null))
            {
                // Cleared so that selections made while filling the trees neither touch the
                // property grid nor mark the page changed.
                this._loaded = false;
                this._treeStyles.Nodes.Clear();
                this._treeColumns.Nodes.Clear();
                this._AddObject("C1WebGrid", this._grid, null, this._treeStyles);
                this._AddObject(LocalizationHelper.GetString("Header"), this._grid.HeaderStyle, null, this._treeStyles);
                this._AddObject(LocalizationHelper.GetString("Footer"), this._grid.FooterStyle, null, this._treeStyles);
                this._AddObject(LocalizationHelper.GetString("Pager"), this._grid.PagerStyle, null, this._treeStyles);
                TreeNode itemsNode = this._AddObject(LocalizationHelper.GetString("Items"), null, null, this._treeStyles);
                this._AddObject(LocalizationHelper.GetString("Normal Items"), this._grid.ItemStyle, itemsNode, this._treeStyles);
                this._AddObject(LocalizationHelper.GetString("Alternating Items"), this._grid.AlternatingItemStyle, itemsNode, this._treeStyles);
                this._AddObject(LocalizationHelper.GetString("Selected Items"), this._grid.SelectedItemStyle, itemsNode, this._treeStyles);
                this._AddObject(LocalizationHelper.GetString("Edit Mode Items"), this._grid.EditItemStyle, itemsNode, this._treeStyles);
                itemsNode.Expand();
                // The guard is needed because the selection step below reads Nodes[0], which would
                // fail on an empty columns tree.
                if (this._grid.Columns.Count > 0)
                {
                    this._AddColumns(this._grid.Columns, null);
                    // Only top-level column nodes that have children are expanded; nested band
                    // nodes stay collapsed.
                    for (int i = 0; i < this._treeColumns.Nodes.Count; i++)
                    {
                        if (this._treeColumns.Nodes[i].Nodes.Count > 0)
                        {
                            this._treeColumns.Nodes[i].Expand();
                        }
                    }
                    // Selecting and then clearing the first column node leaves the columns tree
                    // with no selection, so the styles tree alone drives the property grid and
                    // Reset.
                    this._treeColumns.SelectedNode = this._treeColumns.Nodes[0];
                    this._treeColumns.SelectedNode = null;
                }
                // Set before the last selection so it runs _OnTreeSelected and shows the grid
                // entry.
                this._loaded = true;
                this._treeStyles.SelectedNode = this._treeStyles.Nodes[0];
            }
        }

        /// <summary>
        /// Shared by both reset buttons; once loading has finished it marks the page changed.
        /// </summary>
        private void _OnChanged(object sender, EventArgs e)
        {
            if (this._loaded)
            {
                this._dlg.MarkPageChanged(this);
            }
        }

        private void _btnReset_Click(object sender, EventArgs e)
        {
            // Only one tree holds a selection at a time, because selecting in one clears the
            // other.
            TreeNode selectedNode = this._treeStyles.SelectedNode;
            if (selectedNode == null)
            {
                selectedNode = this._treeColumns.SelectedNode;
            }
            // Grouping nodes such as "Items" or "Columns" have a null Tag and nothing to reset.
            if ((selectedNode != null) && (selectedNode.Tag != null))
            {
                ((StyleCache) selectedNode.Tag).Reset();
                this._propertyGrid.Refresh();
                this._OnChanged(sender, e);
            }
        }

        /// <summary>
        /// Runs on every value edited in the property grid. The page is marked changed only after
        /// loading has finished.
        /// </summary>
        private void _OnPropertyChanged(object sender, PropertyValueChangedEventArgs e)
        {
            // Reassigning the selected object makes the property grid re-read every value, not
            // only the one edited.
            this._propertyGrid.SelectedObject = this._obj;
            if (this._loaded)
            {
                this._dlg.MarkPageChanged(this);
            }
        }

        /// <summary>
        /// Ignored until loading has finished. Selecting in one tree clears the other, and that
        /// nested event runs with a null node, clearing the property grid before this handler sets
        /// it again.
        /// </summary>
        private void _OnTreeSelected(object sender, TreeViewEventArgs tvea)
        {
            if (this._loaded)
            {
                TreeView view = (TreeView) sender;
                if (view == this._treeColumns)
                {
                    this._treeStyles.SelectedNode = null;
                }
                else
                {
                    this._treeColumns.SelectedNode = null;
                }
                // The grid entry node and every style node carry a StyleCache, so selecting one
                // shows its Style. A grouping node shows nothing and disables Reset, because it
                // has no cache to reset.
                if ((view.SelectedNode != null) && (view.SelectedNode.Tag != null))
                {
                    StyleCache tag = (StyleCache) view.SelectedNode.Tag;
                    this._propertyGrid.SelectedObject = this._obj = tag.Style;
                    this._btnReset.Enabled = true;
                }
                else
                {
                    this._propertyGrid.SelectedObject = this._obj = null;
                    this._btnReset.Enabled = false;
                }
            }
        }

        /// <summary>
        /// Restores OK as the dialog's accept button when a reset button loses focus, so Return
        /// commits the dialog again.
        /// </summary>
        private void _RehookDialogButton(object sender, EventArgs e)
        {
            this._dlg.AcceptButton = this._dlg.okButton;
        }

        /// <summary>
        /// Clears every copy in both trees; the grid changes only when the dialog applies them.
        /// </summary>
        private void _btnResetAll_Click(object sender, EventArgs e)
        {
            // Both trees are reset, including the grid entry node. The property grid is then
            // refreshed so the object on show displays its reset values.
            this._ResetToAllNodes(this._treeColumns.Nodes);
            this._ResetToAllNodes(this._treeStyles.Nodes);
            this._propertyGrid.Refresh();
            this._OnChanged(sender, e);
        }

        /// <summary>
        /// Runs when a reset button gets focus. It clears the accept button so that Return is
        /// handled by _btn_KeyDown.
        /// </summary>
        private void _UnhookDialogButton(object sender, EventArgs e)
        {
            this._dlg.AcceptButton = null;
        }
    }
}
