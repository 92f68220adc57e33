/*
 * Grid column with sorting, grouping, aggregate and row-merge settings, plus the header rendering
 * that goes with them. PrepareHeader turns the header text or image into a sort control and adds
 * an arrow for the current direction. That control is a callback link, or a postback link or image
 * button whose command argument is "traverseIndex:SortExpression". InitializeCell adds group and
 * ungroup images in Opera header and group rows. View state is saved as a Triplet of base state,
 * GroupInfo state and the raw-value cache from getRawValues. Aggregate, RowMerge and SortDirection
 * live in fields and are copied into ViewState only while saving.
 */
namespace C1.Web.C1WebGrid
{
	using System;
	using System.Web.UI.WebControls;
	using System.Web.UI;
	using System.ComponentModel;
	using System.Collections;
	using System.Collections.Generic;
	using System.Xml.Serialization;
	using System.ComponentModel.Design;
	using C1.Web.C1WebGrid.Design;
	using System.Web.UI.Design;
    using C1.Util.Localization;

    public class C1Column : C1BaseColumn
    {
        #region member variables

        private const AggregateEnum defaultAggregate = AggregateEnum.None;
        private const RowMergeEnum defaultRowMerge = RowMergeEnum.None;
        private const C1SortDirection defaultSortDirection = C1SortDirection.NotSet;
		/// <summary>
		/// Created lazily by the GroupInfo getter. Null means the group settings were never read,
		/// so SaveViewState, SetDirty and TrackViewState skip it.
		/// </summary>
		internal GroupInfo GroupInfoData;
		private AggregateEnum aggregate;
		private RowMergeEnum rowMerge;
		private C1SortDirection sortDirection;
        /// <summary>
        /// Raw, unformatted cell strings keyed by item index. Derived columns fill it during
        /// binding, and it is restored from the third part of the saved state.
        /// </summary>
        internal Hashtable RawValues = new Hashtable();

        #endregion

        #region constructors

        public C1Column() : base()
        {
        }

        /// <summary>
        /// Copy constructor for Clone. GroupInfo state is copied into this column's own GroupInfo
        /// instance rather than shared.
        /// </summary>
        internal C1Column(C1Column col) : base(col)
        {
            this.Aggregate				= col.Aggregate;
            this.GroupInfo.CopyStateFrom(col.GroupInfo);
            this.RowMerge				= col.RowMerge;
			this.SortDirection			= col.SortDirection;
			this.SortExpression			= col.SortExpression;
			this.AllowGroup				= col.AllowGroup;
			this.AllowMove				= col.AllowMove;
			this.AllowSizing			= col.AllowSizing;
        }

        /// <summary>
        /// Builds a column with a preset original traverse index.
        /// </summary>
        internal C1Column(int i) : base()
        {
            SetOriginalTraverseIndex(i);
        }

        #endregion

        #region public properties

        [
        DesignerSerializationVisibility(DesignerSerializationVisibility.Content),
        NotifyParentProperty(true),
        PersistenceMode(PersistenceMode.InnerProperty),
        TypeConverter(typeof(ExpandableObjectConverter)),
        Browsable(false),
        ]
        public virtual GroupInfo GroupInfo
        {
            // The first read creates the object and sets its Owner. If this column already tracks
            // view state, tracking starts on the new object too, so later changes to it are saved.
            get
            {
                if (this.GroupInfoData == null)
                {
                    this.GroupInfoData = new GroupInfo();
                    this.GroupInfoData.Owner = this;
                    if (this.IsTrackingViewState)
                    {
                        ((IStateManager)this.GroupInfoData).TrackViewState();
                    }
                }
                return this.GroupInfoData;
            }
        }

        [
        DefaultValue(defaultAggregate),
        ]
        public AggregateEnum Aggregate
        {
            get
            {
                return this.aggregate;
            }
            set
            {
                if (this.aggregate != value)
                {
                    this.aggregate = value;
                    OnColumnChanged();
                }
            }
        }

        [
        DefaultValue(defaultRowMerge),
        ]
        public RowMergeEnum RowMerge
        {
            get
            {
                return this.rowMerge;
            }
            // Unlike the other settings here, changing RowMerge raises no OnColumnChanged.
            set
            {
                if (this.rowMerge != value)
                {
                    this.rowMerge = value;
                }
            }
        }

        [
        DefaultValue(defaultSortDirection),
        ]
        public C1SortDirection SortDirection
        {
            get
            {
                return this.sortDirection;
            }
            set
            {
                if (this.sortDirection != value)
                {
                    this.sortDirection = value;
                    OnColumnChanged();
                }
            }
        }
        
        [
        DefaultValue(""),
        TypeConverter(typeof(BoundFieldConverter)),
        ]
        public virtual string SortExpression
        {
            get
            {
                return (string)(ViewState["SortExpression"] ?? String.Empty);
            }
            set
            {
                if (!Object.Equals(value, ViewState["SortExpression"]))
                {
                    ViewState["SortExpression"] = value;
                    OnColumnChanged();
                }
            }
        }

		#endregion

		#region internal properties

        internal override C1BaseColumn Clone()
        {
            return new C1Column(this);
        }

		internal override Dictionary<string, object> ClientInitiatorValues
		{
			get
			{
				Dictionary<string, object> ht = base.ClientInitiatorValues;
				ht["Type"] = (int)ColumnTypeEnum.Normal;
				return ht;
			}
		}

		/// <summary>
		/// A column is grouped when GroupPos holds a position. The value -1, which is also the
		/// default when unset, means not grouped.
		/// </summary>
		internal bool Grouped
		{
			get
			{
				return (this.GroupPos != -1);
			}
		}

		internal int GroupPos
		{
			get
			{
                return (int)(ViewState["GroupPos"] ?? -1);
			}
			set
			{
				ViewState["GroupPos"] = value;
			}
		}
        #endregion

        #region virtual functions

        /// <summary>
        /// Base columns keep no raw values in saved state; C1BoundColumn overrides this.
        /// </summary>
        internal virtual object getRawValues()
        {
            return null;
        }
        /// <summary>
        /// Always reports true, and the setter ignores assignments.
        /// </summary>
        internal override bool IsLeaf
        {
            get
            {
                return true;
            }
            set
            {
            }
        }
        
        /// <summary>
        /// Group and ungroup images are added here only when the grid reports Opera. For any other
        /// browser this adds nothing beyond the base.
        /// </summary>
        internal override void InitializeCell(TableCell cell, int columnIndex, C1ListItemType itemType)
        {
            base.InitializeCell(cell, columnIndex, itemType);

            C1WebGrid owner = this.GridOwner;
            switch (itemType)
            {
                case C1ListItemType.Header:
                    if (owner.IsOpera)
                    {
                        // The column's own AllowGroup setting is read from owner.headerColumns at
                        // this index, so that list must cover every header column index.
                        if (owner.AllowGrouping && owner.headerColumns[columnIndex].AllowGroup && !owner.AutoGenerateColumns)
                        {
                            this.RenderGroupImage(cell, columnIndex);
                        }
                    }
                    break;
                case C1ListItemType.GroupColumn:
                    if (owner.IsOpera && owner.AllowGrouping && !owner.AutoGenerateColumns)
                    {
                        this.RenderUngroupImage(cell, columnIndex);
                    }
                    break;
            }

        }

        /// <summary>
        /// Also dirties the group settings, but only if GroupInfo has been created.
        /// </summary>
        protected internal override void SetDirty()
        {
            base.SetDirty();
            if (this.GroupInfoData != null)
            {
                this.GroupInfoData.SetDirty();
            }
		}
		
		/// <summary>
		/// Puts the image before the cell's existing content, copies the cell text into a Label
		/// after it, and tags the cell with an Idx attribute holding traverseIdx for client script.
		/// The click script and pointer cursor are added only when the grid is enabled.
		/// </summary>
		private void RenderCommonImage(TableCell cell, string imageUrl, string js, int traverseIdx)
        {
            System.Web.UI.WebControls.Image image = new System.Web.UI.WebControls.Image();
            image.ImageUrl = imageUrl;
            image.GenerateEmptyAlternateText = true;
            image.ImageAlign = System.Web.UI.WebControls.ImageAlign.Top;

            if (GridOwner.Enabled)
            {
                image.Attributes.Add("onclick", js);
                image.Style.Add("cursor", "pointer");
            }
            cell.Controls.AddAt(0, image);
            Label label= new Label();
            label.Text = cell.Text;
            cell.Controls.Add(label);
            cell.Attributes.Add("Idx", traverseIdx.ToString());
        }

         
        
        private void RenderGroupImage(TableCell cell, int columnIdx)
        {
            string imageUrl = GridOwner.ImageGroup;
            // The default file name is served as an embedded resource when the grid has a Page,
            // and becomes empty otherwise. Any other value is treated as a URL and resolved for
            // the client.
            if (imageUrl == "c1grid_group.gif")
            {
                 if (GridOwner.Page != null)
                     imageUrl = GridOwner.GetResourceImageUrl("c1grid_group.gif");
                else
                    imageUrl = String.Empty ;
            }
            else
                imageUrl = GridOwner.ResolveClientUrl(GridOwner.ImageGroup);
            // Grouping passes the traverse index of the header column at columnIdx, while
            // ungrouping passes columnIdx itself.
            this.RenderCommonImage(cell, imageUrl, "c1g_group('" + GridOwner.ClientID + "',event)", GridOwner.headerColumns[columnIdx].TraverseIndex);
        }

        private void RenderUngroupImage(TableCell cell, int columnIdx)
        {
            string imageUrl = GridOwner.ImageUngroup;
            if (imageUrl == "c1grid_ungroup.gif")
                if (GridOwner.Page != null)
                    imageUrl = GridOwner.GetResourceImageUrl("c1grid_ungroup.gif");
                else
                    imageUrl = String.Empty;
            else
                imageUrl = GridOwner.ResolveClientUrl(GridOwner.ImageUngroup);
            this.RenderCommonImage(cell, imageUrl, "c1g_ungroup('" + GridOwner.ClientID + "',event)", columnIdx);
        }
        
        
        /// <summary>
        /// Adds an arrow after the sort control. For a PostBackLinkButton it goes in as trailing
        /// HTML; otherwise it is a literal control appended to the cell. NotSet draws no arrow.
        /// </summary>
        private void RenderSortImage(TableCell cell, WebControl control)
        {
            if ((this.GridOwner != null) && (this.SortDirection != C1SortDirection.NotSet))
            {
                string arrowHtml = String.Empty;
                if (this.SortDirection == C1SortDirection.Ascending)
                    arrowHtml = "<img alt=\"\" src=\"" + GridOwner.ResolveClientUrl(GridOwner.GetImageAscending()) + "\" style=\"border:0\"/>";
                else
                  arrowHtml =  "<img alt=\"\" src=\"" + GridOwner.ResolveClientUrl(GridOwner.GetImageDescending()) + "\" style=\"border:0\"/>";

                if (control is PostBackLinkButton)
                {
                    
                    ((PostBackLinkButton)control).SetTrailingHtml(arrowHtml);
                }
                else
                    cell.Controls.Add(new LiteralControl(arrowHtml));
            }
        }

        /// <summary>
        /// With a header image, callback sorting adds an onclick to the last control already in the
        /// cell, and the cast requires that control to be an Image. Postback sorting replaces that
        /// last control with an ImageButton instead. Without an image, non-empty header text
        /// becomes a sort link. For example, traverse index 2 and SortExpression "Price" give the
        /// command argument "2:Price".
        /// </summary>
        protected override void PrepareHeader(TableCell cell)
        {
            base.PrepareHeader(cell);

            WebControl con = null;
            // Only an owner with AllowSorting false turns sorting off; with no owner, sorting
            // counts as allowed.
            bool allowSorting = ((GridOwner != null) && (!GridOwner.AllowSorting)) ? false : true;
            int  traverseIndex = this.TraverseIndex;
            
            if (!String.IsNullOrEmpty(this.HeaderImageUrl))
            {
                if (allowSorting)
                {
                    // A bound column with no SortExpression sorts by its DataField. Writing
                    // ViewState directly skips the setter, so no OnColumnChanged is raised.
                    if (SortExpression.Length == 0 && this is C1BoundColumn)
                        ViewState["SortExpression"] = ((C1BoundColumn)this).DataField;
                    if (GridOwner.CallbackSorting)
                    {
                        if (GridOwner.Enabled)
                        {
                            System.Web.UI.WebControls.Image img = (System.Web.UI.WebControls.Image)cell.Controls[cell.Controls.Count - 1];
                            // The trailing return false; stops the browser's default click action
                            // after the callback script runs.
                            img.Attributes.Add("onclick", GridOwner.AddCallbackString("\"Sort:"
                                        + traverseIndex.ToString() + ":" + this.SortExpression + "\"", "c1g_beforeCbSorting", "c1g_afterCbSorting")+"return false;");
                        }
                    }
                    else
                    {
                        cell.Controls.RemoveAt(cell.Controls.Count - 1);

                        ImageButton imageButton = new ImageButton();
                        imageButton.ImageUrl = HeaderImageUrl;
                        imageButton.CommandName = "Sort";
                        imageButton.CommandArgument = traverseIndex.ToString() + ":" + this.SortExpression;
                        imageButton.CausesValidation = false;
                        con = imageButton;
                    }
                }
            }
            else if (allowSorting && !String.IsNullOrEmpty(HeaderText))
            {
                if (SortExpression.Length == 0 && this is C1BoundColumn)
                    ViewState["SortExpression"] = ((C1BoundColumn)this).DataField;
                if (GridOwner.CallbackSorting)
                {
                    GridHyperLink link = new GridHyperLink(GridOwner);
                    link.Text = this.HeaderText;
                    link.SetTarget(
                        "\"Sort:" + traverseIndex.ToString() + ":" + this.SortExpression + "\"", "c1g_beforeCbSorting", "c1g_afterCbSorting");
                    con = link;
                }
                else
                {
                     PostBackLinkButton link = new PostBackLinkButton(GridOwner, GridOwner as IPostBackContainer);
                    link.CommandArgument = traverseIndex.ToString() + ":" + this.SortExpression;
                    link.Text = this.HeaderText;
                    link.CommandName = "Sort";
                    link.CausesValidation = false;
                    con = link;
                }
         
            }
            // con stays null for callback image sorting and for headers with neither an image nor
            // text, so no arrow is drawn in those cases.
            if (con != null)
            {
                cell.Controls.Add(con);
                if (allowSorting)
                    RenderSortImage(cell, con);
            }
        }

        /// <summary>
        /// Expects the Triplet built by SaveViewState. After the base state loads, the enum
        /// settings are copied from ViewState back into their fields through the setters; Aggregate
        /// and SortDirection raise OnColumnChanged when the value differs. A missing key leaves its
        /// field as it was.
        /// </summary>
        protected override void LoadViewState(
            object savedState)
        {
            if (savedState != null)
            {
                Triplet myState = (Triplet)savedState;
                if (myState.First != null)
                {
                    base.LoadViewState(myState.First);

                    object o;
                    if ((o = this.ViewState["Aggregate"]) != null)
                    {
                        this.Aggregate = (AggregateEnum)o;
                    }
                    if ((o = this.ViewState["RowMerge"]) != null)
                    {
                        this.RowMerge = (RowMergeEnum)o;
                    }
                    if ((o = this.ViewState["SortDirection"]) != null)
                    {
                        this.SortDirection = (C1SortDirection)o;
                    }
                }
                if (myState.Second != null)
                {
                    ((IStateManager)this.GroupInfo).LoadViewState(myState.Second);
                }
                if (myState.Third != null)
                {
                    // Replaces the cache wholesale with the saved table.
                    this.RawValues = (Hashtable)myState.Third;
                }
            }
        }

        /// <summary>
        /// Copies the three field-backed settings into ViewState as ints before the base saves it,
        /// and removes keys that hold defaults so they add nothing. Returns null when base state,
        /// GroupInfo state and raw values are all null.
        /// </summary>
        protected override object SaveViewState()
        {
            Triplet myState = new Triplet();
            
            if (this.Aggregate != defaultAggregate)
            {
                this.ViewState["Aggregate"] = (int)this.Aggregate;
            }
            else
            {
                ViewState.Remove("Aggregate");
            }
            if (this.RowMerge != defaultRowMerge)
            {
                this.ViewState["RowMerge"] = (int)this.RowMerge;
            }
            else
            {
                ViewState.Remove("RowMerge");
            }
            if (this.SortDirection != defaultSortDirection)
            {
                this.ViewState["SortDirection"] = (int)this.SortDirection;
            }
            else
            {
                ViewState.Remove("SortDirection");
            }

            myState.First = base.SaveViewState();
            myState.Second = (this.GroupInfoData == null) ? null : ((IStateManager)this.GroupInfoData).SaveViewState();
			myState.Third = this.getRawValues();

			return (
                 myState.First != null ||
                 myState.Second != null ||
				 myState.Third != null) ? myState : null;
		}

        /// <summary>
        /// GroupInfo exists only after its first read; if it is created later, its getter starts
        /// tracking it.
        /// </summary>
        protected override void TrackViewState()
        {
            base.TrackViewState();

            if (this.GroupInfoData != null)
            {
                ((IStateManager)this.GroupInfoData).TrackViewState();
            }
        }

        #endregion
    }
}
