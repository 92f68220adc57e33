using System;
using System.ComponentModel;
using System.Web;
using System.Web.UI;
using System.Web.UI.WebControls;

namespace C1.Web.C1WebGrid
{
	/// <summary>
	/// Represents a row in a <see cref="C1WebGrid"/> control.
	/// </summary>

	[ToolboxItem(false)]
	[DefaultProperty("Cells")]
	[ParseChildren(true, "Cells")]
	[PersistChildren(false)]
	public class C1GridItem : TableRow, IDataItemContainer
	{
		/// <summary>
		/// Creates a new instance of the C1GridItem class.
		/// </summary>
		/// <param name="itemIndex">The index of the item withing the control.</param>
		/// <param name="itemType">The position of the item within the control.</param>
		public C1GridItem(int itemIndex, C1ListItemType itemType)
		{
			this.itemIndex = itemIndex;
			this.itemType = itemType;
			this.customStyle = null;

			// Only the remaining kinds (group rows, pager and the like) get a client id at
			// construction; data, header and footer rows are left without one here.
			if ((this.itemType != C1ListItemType.Item) && (this.itemType != C1ListItemType.AlternatingItem) &&
				(this.itemType != C1ListItemType.Header) && (this.itemType != C1ListItemType.Footer) &&
				(this.itemType != C1ListItemType.EditItem) && (this.itemType != C1ListItemType.SelectedItem))
			{
				AssignClientId();
			}
		}

		/// <summary>
		/// Same rule as the public constructor, plus a custom style kept for the caller to read
		/// through CustomStyle.
		/// </summary>
		internal C1GridItem(int itemIndex, C1ListItemType itemType, System.Web.UI.WebControls.TableItemStyle customStyle)
		{
			this.itemIndex = itemIndex;
			this.itemType = itemType;
			this.customStyle = customStyle;

			if ((this.itemType != C1ListItemType.Item) && (this.itemType != C1ListItemType.AlternatingItem) &&
				(this.itemType != C1ListItemType.Header) && (this.itemType != C1ListItemType.Footer) &&
				(this.itemType != C1ListItemType.EditItem) && (this.itemType != C1ListItemType.SelectedItem))
			{
				AssignClientId();
			}
		}

		/// <summary>
		/// Copies index, kind, custom style and AllowAutoSize only; cells, data item, owner grid
		/// and Tag are not carried over.
		/// </summary>
		internal C1GridItem(C1GridItem gi) : this(gi.ItemIndex, gi.ItemType, gi.CustomStyle)
		{
			this.AllowAutoSize = gi.AllowAutoSize;
		}

		/// <summary>
		/// Get or set the value that whether the height of this row can be changed
		/// to make the grid sized to the entirety width of items/rows.
		/// </summary>
		[DefaultValue(true)]
		public bool AllowAutoSize
		{
			get
			{
				// An unset entry reads as true, so rows auto-size unless told otherwise.
				return ((bool)(this.ViewState["AllowAutoSize"] ?? true)); 
			}
			set 
			{
				this.ViewState["AllowAutoSize"] = value;
			}
		}

		object IDataItemContainer.DataItem
		{
			get
			{
				return DataItem; 
			}
		}

		int IDataItemContainer.DataItemIndex
		{
			get
			{
				return itemIndex;
			}
		}

		int IDataItemContainer.DisplayIndex
		{
			get
			{
				// Always 0, whatever the row's position.
				return 0;
			}
		}

		/// <summary>
		/// Gets the data item associated with this item.
		/// </summary>
		public virtual object DataItem
		{
			get
			{
                try
                {
                    // An item set explicitly wins over the lookup through the grid's data keys.
                    if (this.dataItem != null)
                    {
                        return this.dataItem;
                    }

                    // Without an owner grid, data keys, or an index inside the key range there is
                    // nothing to look up.
                    if ((this.grid == null) || (this.grid.DataKeys == null) || (this.itemIndex <= -1) || (this.itemIndex >= this.grid.DataKeys.Count))
                    {
                        return null;
                    }

                    System.Collections.IList ds = this.grid.GetDataSource() as System.Collections.IList;

                    if (ds == null)
                    {
                        return null;
                    }
                    // Finds the row whose key fields match this item's data key; the key field
                    // string may name several fields.
                    Data.DataSourceRowUpdater rowFinder = new Data.DataSourceRowUpdater(ds);
                    if (!rowFinder.FindRow(Data.DataFieldHelper.SplitFieldNames(this.grid.DataKeyField), this.grid.DataKeys[this.itemIndex]))
                    {
                        return null;
                    }

                    // Guards against a found index outside the list before indexing into it.
                    if ((rowFinder.GetRowIndex() < 0) || (rowFinder.GetRowIndex() >= ds.Count))
                    {
                        return null;
                      }

                    return ds[rowFinder.GetRowIndex()];
                }
                catch
                {
                    return null;
                }
            }
            set
            {
              this.dataItem = value;
            }
        }

		/// <summary>
		/// Gets the zero-based index of this item in the Items collection of the 
		/// <see cref="C1WebGrid"/> control.
		/// </summary>
		public virtual int ItemIndex
		{
			get
			{
				return itemIndex;
			}
		}

		/// <summary>
		/// Gets the control hierarchical position of the current row. 
		/// </summary>
		public virtual C1ListItemType ItemType
		{
			get
			{
				return this.itemType;
			}
		}
		

		/// <summary>
		/// Gets or sets a value indicating whether the client can resize this item.
		/// </summary>
		[DefaultValue(false)]
		public bool Fixed
		{
			get
			{
				return ((bool)(this.ViewState["Fixed"] ?? false)); 
			}
			set 
			{
				this.ViewState["Fixed"] = value;
			}
		}

		/// <summary>
		/// Overrides the base Height property.
		/// </summary>
		public override Unit Height
		{
			get
			{
				Unit height = base.Height;
                
				// An empty, zero or negative height falls back to the grid's default row height;
				// this needs an owner grid set.
				if (height.IsEmpty || (height.Value <= 0))
				{
					height = this.grid.DefaultRowHeight;
				}

				return height;
			}
			set
			{
				base.Height = value;
			}
		}

		/// <summary>
		/// This member overrides WebControl.AddAttributesToRender.
		/// </summary>
		/// <param name="writer">An HtmlTextWriter that represents the output stream to render 
		/// HTML content on the client.</param>
		protected override void AddAttributesToRender(System.Web.UI.HtmlTextWriter writer)
		{
			base.AddAttributesToRender(writer);

			// The "fix" marker is written only for rows that opted out of auto-size, in a split
			// auto-sizing grid, inside a layout table.
			if (!this.AllowAutoSize && (this.grid != null) && this.grid.AllowAutoSize && this.grid.IsSpliting 
                && this.Parent is GridLayoutTable)
			{
				writer.AddAttribute("fix", "1");
			}
		}

		/// <summary>
		/// This method overrides WebControl.CreateControlStyle.
		/// </summary>
		/// <returns></returns>
		protected override Style CreateControlStyle()
		{
			return new C1GridItem.GridItemStyle(this.ViewState);
		}

		/// <summary>
		/// Wraps command events raised by child controls and bubbles them up.
		/// </summary>
		/// <param name="sender">Source of the event</param>
		/// <param name="e">An EventArgs that contains event data.</param>
		/// <returns>True if the event was a command event and has been bubbled, 
		/// otherwise it returns false.</returns>
		protected override bool OnBubbleEvent(object sender, EventArgs e)
		{
			bool affect = false;

			// Commands from nested rows are passed through unwrapped so they are not wrapped
			// twice.
			if ((e is CommandEventArgs) && !(sender is C1GridItem))
			{
				C1CommandEventArgs arg = new C1CommandEventArgs(this,
					sender, (CommandEventArgs)e);

				RaiseBubbleEvent(this, arg);
				affect = true;
			}
			return affect;
		}

		/// <summary>
		/// This member overrides System.Web.UI.Control.Render
		/// </summary>
		/// <param name="writer">An HtmlTextWriter that represents the output stream to render 
		/// HTML content on the client.</param>
		protected override void Render(System.Web.UI.HtmlTextWriter writer)
		{
			writer.Indent = 0;

			if ((this.grid != null) && this.grid.IsSpliting && !this.DesignMode)
			{
				bool isActionAllowPartial = this.grid.ActionAllowsPartial;

				// Rows placed in the split layout tables, or rendered for a partial action, carry
				// their height inline.
				if (this.Parent is GridLayoutTable || isActionAllowPartial)
				{
					writer.AddStyleAttribute("height", this.Height.ToString());
					if ((this.ItemType != C1ListItemType.GroupHeader) && !isActionAllowPartial)
					{
						// Outside partial actions only group headers keep their id in the layout
						// tables.
						this.ID = string.Empty;
					}
				}
				else
				{
					// Rows left outside the layout tables lose their attributes and style, except
					// a pager when a fixed column is set.
					if ((this.ItemType != C1ListItemType.Pager) || (this.grid.FixedColIndex < 0))
					{
						// Also read by GridItemStyle so the style layer writes nothing.
						this.clearAttributes = true;
						this.Attributes.Clear();
						this.Style.Clear();
					}
				}
			}

			base.Render(writer);
		}

		internal bool ClearAttributes
		{
			get
			{
				return clearAttributes;
			}
		}

		internal TableItemStyle CustomStyle
		{
			get
			{
				return customStyle;
			}
		}

		internal int Tag
		{
			get
			{
				return tag;
			}
			set
			{
				tag = value;
			}
		}

		internal static bool IsDataItem(C1GridItem item)
		{
			// Item, alternating, edit and selected rows are data rows; header, footer, pager and
			// group rows are not.
			return ((item.ItemType == C1ListItemType.AlternatingItem) || 
				(item.ItemType == C1ListItemType.EditItem) || 
				(item.ItemType == C1ListItemType.Item) || 
				(item.ItemType == C1ListItemType.SelectedItem));
		}

		internal void AssignClientId()
		{
			this.ID = BuildItemId(this.itemIndex, this.itemType);
		}


		/// <summary>
		/// Cell id built from the row id, e.g. row 3 of type Item, column 2 gives "R3-2".
		/// </summary>
		internal static string FormatItemId(int rowIndex, C1ListItemType itemType, int columnIndex)
		{
			return string.Format("{0}-{1}", BuildItemId(rowIndex, itemType), columnIndex);
		}

		internal static string BuildItemId(int rowIndex, C1ListItemType itemType)
		{
			string strRowIndex = rowIndex.ToString();

			// The prefix keeps group rows and data rows with the same index apart, e.g. 5 gives
			// "GH5" for a group header and "R5" otherwise.
			switch (itemType)
			{
				case C1ListItemType.GroupArea:
					strRowIndex = "GA" + strRowIndex;
					break;
				case C1ListItemType.GroupColumn:
					strRowIndex = "GC" + strRowIndex;
					break;
				case C1ListItemType.GroupHeader:
					strRowIndex = "GH" + strRowIndex;
					break;
				case C1ListItemType.GroupFooter:
					strRowIndex = "GF" + strRowIndex;
					break;
				default:
					strRowIndex = "R" + strRowIndex;
					break;
			}
			
            return strRowIndex;
		}

		/// <summary>
		/// Changes only the kind; the client id already assigned is not rebuilt.
		/// </summary>
		internal void SetItemKind(C1ListItemType newRowType)
		{
			this.itemType = newRowType;
		}

		internal void SetOwner(C1WebGrid parentGrid)
		{
			grid = parentGrid;
		}

        #region NotDocumented
        private bool clearAttributes = false;
		private TableItemStyle customStyle;
        private object dataItem;
        private int itemIndex;
        private C1ListItemType itemType;
        private int tag = 0;
		internal C1WebGrid grid;
		internal int slotIndex = -1;

		private class GridItemStyle : TableItemStyle
		{
			public GridItemStyle(StateBag ownerBag) : base(ownerBag)
			{
			}
			public override void AddAttributesToRender(HtmlTextWriter writer, WebControl owner)
			{
				// Skips all style attributes once Render has cleared this row's attributes.
				if (!((C1GridItem)owner).ClearAttributes)
				{
					base.AddAttributesToRender(writer, owner);
				}
			}
		}
		#endregion
	}
}
