/*
 * A band is a column that holds its own nested column collection and three child styles (footer,
 * header, item). Descendant columns merge these child styles through ResolveBandStyle. The styles
 * and the collection are created only when first read, so SaveViewState, TrackViewState and
 * SetDirty touch only the parts that exist. View state is a five-slot array in a fixed order that
 * LoadViewState reads back the same way. Enumerating a band yields the band followed by all of its
 * descendants in depth-first order, built by BandTraversal.
 */
#pragma warning disable 1591

namespace C1.Web.C1WebGrid
{
	using System;
	using System.Collections;
	using System.ComponentModel;

	using System.Web.UI;
	using System.Web.UI.WebControls;
	using System.Collections.Generic;

	using C1.Web.C1WebGrid.Util.Serialization;

	public class C1Band : C1BaseColumn, IEnumerable<C1BaseColumn>
	{
		/// <summary>
		/// These fields are internal so that ResolveBandStyle can test them for null without going
		/// through the properties, which would create empty styles.
		/// </summary>
		internal TableItemStyle ChildFooterTableStyle;
		internal TableItemStyle ChildHeaderTableStyle;
		internal TableItemStyle ChildItemTableStyle;
		private C1ColumnCollection _columns;

		public C1Band()
		{
		}

		/// <summary>
		/// Clone uses this copy constructor. The base copies the column settings, then the three
		/// child styles are copied.
		/// </summary>
		internal C1Band(C1Band band)
			: base(band)
		{
			ChildFooterStyle.CopyFrom(band.ChildFooterStyle);
			ChildHeaderStyle.CopyFrom(band.ChildHeaderStyle);
			ChildItemStyle.CopyFrom(band.ChildItemStyle);
			// SetColumns makes this band the owner of the collection and subscribes to its change
			// event, so the copy's children resolve their parents and grid through the copy.
			SetColumns(band.Columns.CloneCollection());
		}

		/// <overload>
		/// Gets or sets a value that enables end-users to group by this column. 
		/// </overload>
		/// <summary>
		/// This member overrides <see cref="C1BaseColumn.AllowGroup"/>.
		/// </summary>
		[DefaultValue(false)]
		[EditorBrowsable(EditorBrowsableState.Never)]
		[Browsable(false)]
		public override bool AllowGroup
		{
			// The getter always returns false and the setter discards its value, so a band can
			// never be grouped whatever the markup says.
			get { return false; }
			set { }
		}

		[NotifyParentProperty(true)]
		[PersistenceMode(PersistenceMode.InnerProperty)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
		[Browsable(false)]
		public virtual TableItemStyle ChildFooterStyle
		{
			get
			{
				// If tracking has already started when the style is first created, the style must
				// start tracking too. Otherwise edits made now would not reach SaveViewState.
				if (ChildFooterTableStyle == null)
				{
					ChildFooterTableStyle = new TableItemStyle();
					if (IsTrackingViewState)
						((IStateManager)ChildFooterTableStyle).TrackViewState();
				}
				return ChildFooterTableStyle;
			}
		}

		[NotifyParentProperty(true)]
		[PersistenceMode(PersistenceMode.InnerProperty)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
		[Browsable(false)]
		public virtual TableItemStyle ChildHeaderStyle
		{
			get
			{
				if (ChildHeaderTableStyle == null)
				{
					ChildHeaderTableStyle = new TableItemStyle();
					if (IsTrackingViewState)
						((IStateManager)ChildHeaderTableStyle).TrackViewState();
				}
				return ChildHeaderTableStyle;
			}
		}

		[NotifyParentProperty(true)]
		[PersistenceMode(PersistenceMode.InnerProperty)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
		[Browsable(false)]
		public virtual TableItemStyle ChildItemStyle
		{
			get
			{
				if (ChildItemTableStyle == null)
				{
					ChildItemTableStyle = new TableItemStyle();
					if (IsTrackingViewState)
						((IStateManager)ChildItemTableStyle).TrackViewState();
				}
				return ChildItemTableStyle;
			}
		}

		[Layout(LayoutTypeFlags.Columns)]
		[PersistenceMode(PersistenceMode.InnerProperty)]
		[NotifyParentProperty(true)]
		[Browsable(false)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
		public C1ColumnCollection Columns
		{
			get
			{
				if (_columns == null)
				{
					_columns = new C1ColumnCollection(this);
					// A change anywhere in the nested collection is forwarded through
					// Columns_Changed as this band's own ColumnChanged.
					_columns.ColumnsChanged += new EventHandler(Columns_Changed);
					if (IsTrackingViewState)
						((IStateManager)_columns).TrackViewState();
				}
				return _columns;
			}
		}

		public override string ToString()
		{
			string returnvalue = base.ToString();
			// The base returns HeaderText, so a band with no header text shows the localized
			// "Band" label.
			if (!string.IsNullOrEmpty(returnvalue)) return returnvalue;

			return C1.Util.Localization.LocalizationHelper.GetString("Band");
		}

		#region Client Serialization
		internal override Dictionary<string, object> ClientInitiatorValues
		{
			get
			{
				var properties = base.ClientInitiatorValues;
				// Both keys replace values the base already added. AllowAutoSize becomes 1 only
				// when sizing is allowed and the band is a leaf. Type becomes 3 for a leaf and 2
				// otherwise, in place of the base -1.
				properties["AllowAutoSize"] = AllowSizing && IsLeaf ? 1 : 0;
				properties["Type"] = IsLeaf ? 3 : 2;
				return properties;
			}
		}
		#endregion

		internal override C1BaseColumn Clone()
		{
			return new C1Band(this);
		}

		protected internal override void SetDirty()
		{
			// Only styles and collections that already exist are marked dirty; parts never created
			// have nothing to save.
			base.SetDirty();
			if (ChildFooterTableStyle != null)
				ChildFooterTableStyle.SetDirty();
			if (ChildHeaderTableStyle != null)
				ChildHeaderTableStyle.SetDirty();
			if (ChildItemTableStyle != null)
				ChildItemTableStyle.SetDirty();
			if (_columns != null)
				_columns.SetDirty();
		}

		#region IStateManager methods
		protected override void LoadViewState(object savedState)
		{
			if (savedState != null)
			{
				// Slots are 0 base, 1 columns, 2 child footer, 3 child header, 4 child item,
				// matching SaveViewState. Reading through the properties creates any missing part
				// before it loads. Unlike the base, there is no length check, so a five-element
				// array is expected.
				var stateSet = (object[])savedState;
				if (stateSet[0] != null)
					base.LoadViewState(stateSet[0]);
				if (stateSet[1] != null)
					((IStateManager)Columns).LoadViewState(stateSet[1]);
				if (stateSet[2] != null)
					((IStateManager)ChildFooterStyle).LoadViewState(stateSet[2]);
				if (stateSet[3] != null)
					((IStateManager)ChildHeaderStyle).LoadViewState(stateSet[3]);
				if (stateSet[4] != null)
					((IStateManager)ChildItemStyle).LoadViewState(stateSet[4]);
			}
		}

		protected override object SaveViewState()
		{
			// Slots stay null for parts never created. If every slot is null, the method returns
			// null and nothing is stored for this band.
			object[] stateSet = new object[5];
			stateSet[0] = base.SaveViewState();
			if (this._columns != null)
				stateSet[1] = ((IStateManager)_columns).SaveViewState();
			if (ChildFooterTableStyle != null)
				stateSet[2] = ((IStateManager)ChildFooterTableStyle).SaveViewState();
			if (ChildHeaderTableStyle != null)
				stateSet[3] = ((IStateManager)ChildHeaderTableStyle).SaveViewState();
			if (ChildItemTableStyle != null)
				stateSet[4] = ((IStateManager)ChildItemTableStyle).SaveViewState();
			return AllAreNull(stateSet) ? null : stateSet;
		}

		protected override void TrackViewState()
		{
			base.TrackViewState();
			if (_columns != null)
				((IStateManager)_columns).TrackViewState();
			if (ChildFooterTableStyle != null)
				((IStateManager)ChildFooterTableStyle).TrackViewState();
			if (ChildHeaderTableStyle != null)
				((IStateManager)ChildHeaderTableStyle).TrackViewState();
			if (ChildItemTableStyle != null)
				((IStateManager)ChildItemTableStyle).TrackViewState();
		}
		#endregion

		void Columns_Changed(object sender, EventArgs e)
		{
			OnColumnChanged();
		}

		void SetColumns(C1ColumnCollection columns)
		{
			_columns = columns;
			_columns.Owner = this;
			// Only the first handler attaches to a column's ColumnChanged event. Collections are
			// separate objects, though, so each new collection gets this band's handler.
			_columns.ColumnsChanged += new EventHandler(this.Columns_Changed);
			if (IsTrackingViewState)
				((IStateManager)_columns).TrackViewState();
		}

		#region IEnumerable<C1BaseColumn> Members

		IEnumerator<C1BaseColumn> IEnumerable<C1BaseColumn>.GetEnumerator()
		{
			return BandTraversal.GetColumnEnumerator(this);
		}

		#endregion

		#region IEnumerable Members

		IEnumerator IEnumerable.GetEnumerator()
		{
			return BandTraversal.GetColumnEnumerator(this);
		}

		#endregion

		internal static class BandTraversal
		{
			/// <summary>
			/// The walk starts at the argument's parent, so the argument itself is never returned.
			/// It skips bands whose ParentalVisibility is false and returns null when it reaches
			/// the top without finding one.
			/// </summary>
			public static C1Band FindParentBand(C1BaseColumn parent)
			{
				IGridComponent obj = parent;
				while (obj.Parent != null)
				{
					obj = obj.Parent;
					C1Band band = obj as C1Band;
					if (band != null && band.ParentalVisibility == true)
						return band;
				}
				return null;
			}

			/// <summary>
			/// The enumerator runs over a list snapshot, so changes to the collections after this
			/// call do not affect it.
			/// </summary>
			public static IEnumerator<C1BaseColumn> GetColumnEnumerator(object root)
			{
				var list = CollectColumns(root);
				return list.GetEnumerator();
			}

			public static List<C1BaseColumn> CollectColumns(object root)
			{
				var list = new List<C1BaseColumn>();
				CollectColumns(root, list);
				return list;
			}

			public static int VisibleIndexOf(List<C1BaseColumn> elements, C1BaseColumn element)
			{
				// The result counts visible entries up to and including the element. For [A
				// visible, B hidden, C visible], C gives 1 and B gives 0, the index of the last
				// visible column before it. An element not in the list gives the visible count
				// minus 1.
				int index = -1;
				for (int i = 0; i < elements.Count; i++)
				{
					C1BaseColumn col = elements[i];
					if (col.ParentalVisibility)
						++index;
					if (col == element)
						break;
				}
				return index;
			}

			public class LinearIndexComparer : IComparer<C1BaseColumn>
			{
				#region IComparer<C1BaseColumn> Members

				int IComparer<C1BaseColumn>.Compare(C1BaseColumn x, C1BaseColumn y)
				{
					// Orders columns by ascending LinearIndex; equal indices compare as 0.
					if (x.LinearIndex == y.LinearIndex)
						return 0;
					return
						x.LinearIndex < y.LinearIndex
						? -1
						: 1;
				}

				#endregion
			}

			/// <summary>
			/// The walk is pre-order: a band is added before its children, and a collection root is
			/// not added itself. For [A, band B [C, D], E] the list is A, B, C, D, E.
			/// </summary>
			static void CollectColumns(object root, List<C1BaseColumn> list)
			{
				if (root != null)
				{
					C1ColumnCollection cols = root as C1ColumnCollection;
					if (cols != null)
					{
						for (int i = 0; i < cols.Count; i++)
							CollectColumns(cols[i], list);
					}
					else
					{
						list.Add((C1BaseColumn)root);
						C1Band band = root as C1Band;
						if (band != null)
							CollectColumns(band.Columns, list);
					}
				}
			}
		}
	}
}
