/*
 * Base type for grid columns. Scalar settings live in ViewState with a default returned when the
 * key is absent, and a setter raises ColumnChanged only when it stores a new value. The footer,
 * header and item styles are created on first read and start tracking if the column already is. A
 * column finds its grid by walking Parent links through its owning collection. It serializes
 * itself to the client as a positional "new c1g_c(...)" call, and its view state is a four-slot
 * array that also records the column's first traverse index.
 */
#pragma warning disable 1591

namespace C1.Web.C1WebGrid
{
	using System;
	using System.Collections;
	using System.Collections.Generic;
	using System.Collections.Specialized;
	using System.ComponentModel;
	using System.Web.UI;
	using System.Web.UI.Design;
	using System.Web.UI.WebControls;

	public abstract class C1BaseColumn : ViewStateClass, IGridComponent, ICloneable
	{
		/// <summary>
		/// These kinds select which band child style ResolveBandStyle merges.
		/// </summary>
		internal const int StyleKindFooter = 0;
		internal const int StyleKindHeader = 1;
		internal const int StyleKindItem = 2;

		EventHandler _columnHandler;
		GridOptionSet _currentState;
		internal TableItemStyle FooterTableStyle;
		internal TableItemStyle HeaderTableStyle;
		internal TableItemStyle ItemTableStyle;
		bool _isLeaf = false;

		/// <summary>
		/// Client positions and the tag index start at -1 and are sent as X, XX and CTIdx until
		/// something sets them.
		/// </summary>
		private int _positionX = -1;
		private int _positionXX = -1;

		private int _colTagIdx = -1;
		C1ColumnCollection _owner;
		IGridComponent _parent;
		bool _parentalVisibility = true;

		public C1BaseColumn()
		{
		}

		/// <summary>
		/// Only the public settings and the style contents are copied. Owner, cached parent,
		/// indices, ColumnState and IsLeaf start fresh in the copy.
		/// </summary>
		internal C1BaseColumn(C1BaseColumn col)
		{
			AllowAutoSize = col.AllowAutoSize;
			AllowGroup = col.AllowGroup;
			AllowMove = col.AllowMove;
			AllowSizing = col.AllowSizing;
			Fixed = col.Fixed;
			FooterStyle.CopyFrom(col.FooterStyle);
			FooterText = col.FooterText;
			HeaderImageUrl = col.HeaderImageUrl;
			HeaderStyle.CopyFrom(col.HeaderStyle);
			HeaderText = col.HeaderText;
			ItemStyle.CopyFrom(col.ItemStyle);
			Visible = col.Visible;
		}

		/// <summary>
		/// Gets or sets a value that determines whether column can be resized automatically or not.
		/// </summary>
		[DefaultValue(true)]
		public bool AllowAutoSize
		{
			// An absent key reads as true. The setter also writes when the key is absent and the
			// value equals the default, so an explicit assignment is always stored and raises a
			// change once.
			get { return (bool)(ViewState["AllowAutoSize"] ?? true); }
			set
			{
				var v = ViewState["AllowAutoSize"];
				if (v == null || value != (bool)v)
				{
					ViewState["AllowAutoSize"] = value;
					OnColumnChanged();
				}
			}
		}

		/// <summary>
		/// Gets or sets a value that enables end-users to group by this column. 
		/// </summary>
		[DefaultValue(true)]
		public virtual bool AllowGroup
		{
			get { return (bool)(ViewState["AllowGroup"] ?? true); }
			set
			{
				var v = ViewState["AllowGroup"];
				if (v == null || value != (bool)v)
				{
					ViewState["AllowGroup"] = value;
					OnColumnChanged();
				}
			}
		}

		/// <summary>
		/// Gets or sets a value that enables end-users to changing the column's position by dragging.
		/// </summary>
		[DefaultValue(true)]
		public virtual bool AllowMove
		{
			get { return (bool)(ViewState["AllowMove"] ?? true); }
			set
			{
				var v = ViewState["AllowMove"];
				if (v == null || value != (bool)v)
				{
					ViewState["AllowMove"] = value;
					OnColumnChanged();
				}
			}
		}

		/// <summary>
		/// Gets or sets a value that enables end-users to resize a column by dragging the column border in the header. 
		/// </summary>
		[DefaultValue(true)]
		public virtual bool AllowSizing
		{
			get { return (bool)(ViewState["AllowSizing"] ?? true); }
			set
			{
				var v = ViewState["AllowSizing"];
				if (v == null || value != (bool)v)
				{
					ViewState["AllowSizing"] = value;
					OnColumnChanged();
				}
			}
		}

		/// <summary>
		/// Gets or sets a value that determines whether the column is fixed.
		/// </summary>
		[DefaultValue(false)]
		public bool Fixed
		{
			get { return (bool)(ViewState["Fixed"] ?? false); }
			set
			{
				var v = ViewState["Fixed"];
				if (v == null || value != (bool)v)
				{
					ViewState["Fixed"] = value;
					OnColumnChanged();
				}
			}
		}

		[NotifyParentProperty(true)]
		[PersistenceMode(PersistenceMode.InnerProperty)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
		[Browsable(false)]
		public virtual TableItemStyle FooterStyle
		{
			get
			{
				if (FooterTableStyle == null)
				{
					FooterTableStyle = new TableItemStyle();
					if (IsTrackingViewState)
						((IStateManager)FooterTableStyle).TrackViewState();
				}
				return FooterTableStyle;
			}
		}

		[DefaultValue("")]
		public virtual string FooterText
		{
			get
			{
				object o = ViewState["FooterText"];
				string s = o != null ? (string)o : string.Empty;
				return s;
			}
			set
			{
				// object.Equals treats a null value and an absent key alike. Assigning "" when
				// nothing is stored still writes and raises a change, although the getter already
				// returned "".
				if (!object.Equals(value, ViewState["FooterText"]))
				{
					ViewState["FooterText"] = value;
					OnColumnChanged();
				}
			}
		}

		[Editor(typeof(System.Web.UI.Design.ImageUrlEditor), typeof(System.Drawing.Design.UITypeEditor))]
		[DefaultValue("")]
		public virtual string HeaderImageUrl
		{
			get
			{
				object o = ViewState["HeaderImageUrl"];
				string s = o != null ? (string)o : string.Empty;
				return s;
			}
			set
			{
				if (!object.Equals(value, ViewState["HeaderImageUrl"]))
				{
					ViewState["HeaderImageUrl"] = value;
					OnColumnChanged();
				}
			}
		}

		[NotifyParentProperty(true)]
		[PersistenceMode(PersistenceMode.InnerProperty)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
		[Browsable(false)]
		public virtual TableItemStyle HeaderStyle
		{
			get
			{
				if (HeaderTableStyle == null)
				{
					HeaderTableStyle = new TableItemStyle();
					if (IsTrackingViewState)
						((IStateManager)HeaderTableStyle).TrackViewState();
				}
				return HeaderTableStyle;
			}
		}

		[DefaultValue("")]
		public virtual string HeaderText
		{
			get
			{
				object o = ViewState["HeaderText"];
				string s = o != null ? (string)o : string.Empty;
				return s;
			}
			set
			{
				if (!object.Equals(value, ViewState["HeaderText"]))
				{
					ViewState["HeaderText"] = value;
					OnColumnChanged();
				}
			}
		}

		[NotifyParentProperty(true)]
		[PersistenceMode(PersistenceMode.InnerProperty)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
		[Browsable(false)]
		public virtual TableItemStyle ItemStyle
		{
			get
			{
				if (ItemTableStyle == null)
				{
					ItemTableStyle = new TableItemStyle();
					if (IsTrackingViewState)
						((IStateManager)ItemTableStyle).TrackViewState();
				}
				return ItemTableStyle;
			}
		}

		/// <summary>
		/// Gets or sets a value that determines whether a column is visible or hidden.
		/// </summary>
		[DefaultValue(true)]
		public bool Visible
		{
			get { return (bool)(ViewState["Visible"] ?? true); }
			set
			{
				var v = ViewState["Visible"];
				if (v == null || value != (bool)v)
				{
					ViewState["Visible"] = value;
					OnColumnChanged();
				}
			}
		}

		public override string ToString()
		{
			return HeaderText;
		}

		internal static bool AllAreNull(params object[] arr)
		{
			// An empty array also counts as all null.
			return Array.TrueForAll(arr, delegate(object o) { return o == null; });
		}

		#region Client Serialization
		internal virtual string ClientInitiator
		{
			get
			{
				var sb = new System.Text.StringBuilder();
				sb.Append("new c1g_c(");
				// Values are written by position with no names, so the order in which keys come
				// out of the dictionary is what the client receives. Derived classes assign to
				// keys the base already added rather than adding new ones.
				var properties = ClientInitiatorValues;
				if (properties != null)
				{
					var keys = properties.Keys.GetEnumerator();
					// The flag becomes true after the first value and puts commas only between
					// values; with no values the result is "new c1g_c()".
					bool afterFirst = false;
					while (keys.MoveNext())
					{
						if (afterFirst) sb.Append(",");
						var val = properties[keys.Current];
						// Every value here is an int. For example, a non-declared column at
						// traverse index 3 with no positions set yields "new
						// c1g_c(1,0,0,0,3,-1,-1,-1,-1)".
						sb.Append(val.ToString());
						afterFirst = true;
					}
				}
				sb.Append(")");
				return sb.ToString();
			}
		}

		internal virtual Dictionary<string, object> ClientInitiatorValues
		{
			get
			{
				var properties = new Dictionary<string, object>(8);
				properties.Add("AllowAutoSize", AllowAutoSize ? 1 : 0);
				// Group, move and sizing are sent as 1 only when ColumnState is Declared; a
				// generated column sends 0 whatever the property says.
				properties.Add("AllowGroup", ColumnState != GridOptionSet.Declared ? 0 : AllowGroup ? 1 : 0);
				properties.Add("AllowMove", ColumnState != GridOptionSet.Declared ? 0 : AllowMove ? 1 : 0);
				properties.Add("AllowSizing", ColumnState != GridOptionSet.Declared ? 0 : AllowSizing ? 1 : 0);
				// TraverseIndex is recomputed on every call by walking the grid's column tree.
				properties.Add("TraverseIndex", TraverseIndex);
				properties.Add("Type", -1);
				properties.Add("X", _positionX);
				properties.Add("XX", _positionXX);
				properties.Add("CTIdx", _colTagIdx);
				return properties;
			}
		}
		#endregion

		internal event EventHandler ColumnChanged
		{
			// A handler is attached only when none is present, so a second subscriber is ignored
			// while the first stays attached.
			add { if (_columnHandler == null) _columnHandler += value; }
			remove { _columnHandler -= value; }
		}

		internal GridOptionSet ColumnState
		{
			get { return _currentState; }
			set { _currentState = value; }
		}

		internal bool DesignMode
		{
			get { return this.GridOwner.IsDesignMode; }
		}

		internal C1WebGrid GridOwner
		{
			get
			{
				// The root found by walking Parent links is cached in _parent until Owner changes.
				// A column with no owner ends the walk at itself, and the cast to C1WebGrid then
				// throws. DesignMode depends on this getter.
				if (_parent == null)
				{
					_parent = this;
					while (_parent.Parent != null)
						_parent = _parent.Parent;
				}
				return (C1WebGrid)_parent;
			}
		}

		internal virtual bool IsLeaf
		{
			get { return _isLeaf; }
			set { _isLeaf = value; }
		}

		private int _index = -1;
		internal int LinearIndex
		{
			get { return _index; }
			set { _index = value; }
		}

		internal C1ColumnCollection Owner
		{
			get { return _owner; }
			set
			{
				// Clearing the cache makes the next GridOwner call walk the new parent chain.
				if (_owner != value)
				{
					_owner = value;
					_parent = null;
				}
			}
		}

		IGridComponent IGridComponent.Parent
		{
			// The parent chain passes through the owning collection; what the collection's Parent
			// returns decides the rest of the path up to the grid.
			get { return Owner; }
		}

		/// <summary>
		/// Gets or sets a value that determines whether a column is visible or hidden.
		/// </summary>
		internal bool ParentalVisibility
		{
			// The getter is true only when both the internal flag and Visible are true. The setter
			// changes only the flag and leaves Visible as it is.
			get { return _parentalVisibility && this.Visible; }
			set { _parentalVisibility = value; }
		}

		internal Unit Width
		{
			get
			{
				// The width comes from ItemStyle. When its unit type matches the grid default, its
				// value is 0 or less, and the grid scrolls or splits, the default is used instead.
				// For example, an unset pixel width of 0 in a scrolling grid with a 100px default
				// becomes 100px.
				var st = this.ItemStyle;
				var w = st.Width;
				// we need to check if Grid should use default width.
				if (this.GridOwner != null)
				{
					if (w.Type == this.GridOwner.DefaultColumnWidth.Type)
					{
						if (st.Width.Value <= 0)
						{
							if (this.GridOwner.IsScrolling || this.GridOwner.IsSpliting)
							{
								w = this.GridOwner.DefaultColumnWidth;
							}
						}
					}
				}
				return w;
			}
		}

		internal int TraverseIndex
		{
			get
			{
				// The result is the zero-based position of this column in the grid's tree
				// enumeration. If the column is not found, it is the count minus 1.
				int idx = -1;
				var e = GridOwner.Columns.GetTreeEnumerator();
				while (e.MoveNext())
				{
					idx++;
					if (e.Current == this)
						break;
				}
				return idx;
			}
		}

		#region Client Serialization
		internal int ColTagIdx
		{
			get { return _colTagIdx; }
			set { _colTagIdx = value; }
		}

		internal int PositionX
		{
			get { return _positionX; }
			set { _positionX = value; }
		}

		internal int PositionXX
		{
			get { return _positionXX; }
			set { _positionXX = value; }
		}
		#endregion

		internal virtual C1BaseColumn Clone()
		{
			return null;
		}

		internal TableItemStyle ResolveBandStyle(int scope)
		{
			// The walk starts at this column, so a band applies its own child style to itself. It
			// then climbs until it reaches the grid or runs out of parents, skipping hidden bands.
			// MergeWith fills only properties still unset, so the nearest band's value wins over
			// those of bands further up.
			var effective = new TableItemStyle();
			IGridComponent obj = this;
			while (obj != null && !(obj is C1WebGrid))
			{
				C1Band owner = obj as C1Band;
				if (owner != null && owner.ParentalVisibility == true)
				{
					switch (scope)
					{
						case StyleKindFooter:
							if (owner.ChildFooterTableStyle != null)
								effective.MergeWith(owner.ChildFooterTableStyle);
							break;
						case StyleKindHeader:
							if (owner.ChildHeaderTableStyle != null)
								effective.MergeWith(owner.ChildHeaderTableStyle);
							break;
						case StyleKindItem:
							if (owner.ChildItemTableStyle != null)
								effective.MergeWith(owner.ChildItemTableStyle);
							break;
					}
				}
				obj = obj.Parent;
			}
			return effective;
		}

		protected internal virtual void GetCellValues(TableCell cell, IOrderedDictionary values, C1ListItemType itemType, bool includeReadonly)
		{
			if (values == null)
				values = new OrderedDictionary();
		}

		protected virtual void Initialize()
		{
		}

		internal virtual void InitializeCell(TableCell cell, int columnIndex, C1ListItemType itemType)
		{
			// The Initialize hook runs before every cell is set up. Header and group-column cells
			// get PrepareHeader. Footer cells get the footer text, or "&nbsp;" when it is empty,
			// so the cell still renders. Other item types are left to derived classes.
			Initialize();
			switch (itemType)
			{
				case C1ListItemType.GroupColumn:
				case C1ListItemType.Header:
					PrepareHeader(cell);
					break;
				case C1ListItemType.Footer:
					cell.Text = string.IsNullOrEmpty(FooterText) ? "&nbsp;" : FooterText;
					break;
			}
		}

		protected internal override void SetDirty()
		{
			base.SetDirty();
			if (FooterTableStyle != null)
				FooterTableStyle.SetDirty();
			if (HeaderTableStyle != null)
				HeaderTableStyle.SetDirty();
			if (ItemTableStyle != null)
				ItemTableStyle.SetDirty();
		}

		internal void SetFixed(bool value)
		{
			// Unlike the Fixed setter, this writes directly and raises no ColumnChanged.
			ViewState["Fixed"] = value;
		}

		protected virtual void OnColumnChanged()
		{
			if (_columnHandler != null)
				_columnHandler(this, EventArgs.Empty);
		}

		protected virtual void PrepareHeader(TableCell cell)
		{
			// An image URL takes precedence: the header text is not rendered when an image is
			// shown. GenerateEmptyAlternateText makes the image emit an empty alt attribute.
			if (!string.IsNullOrEmpty(this.HeaderImageUrl))
			{
				Image img = new Image();
				img.GenerateEmptyAlternateText = true;
				img.ImageUrl = this.HeaderImageUrl;
				cell.Controls.Add(img);
			}
			else
				cell.Text = HeaderText.Length == 0 ? "&nbsp;" : HeaderText;
		}

		#region IStateManager methods

		protected override void LoadViewState(object savedState)
		{
			if (savedState != null)
			{
				var stateSet = (object[])savedState;
				// The length checks let a shorter array load only its leading slots, in the order
				// base, footer, header, item.
				int length = stateSet.Length;
				if (length > 0 && stateSet[0] != null)
					base.LoadViewState(stateSet[0]);
				if (length > 1 && stateSet[1] != null)
					((IStateManager)FooterStyle).LoadViewState(stateSet[1]);
				if (length > 2 && stateSet[2] != null)
					((IStateManager)HeaderStyle).LoadViewState(stateSet[2]);
				if (length > 3 && stateSet[3] != null)
					((IStateManager)ItemStyle).LoadViewState(stateSet[3]);
			}
		}

		protected override object SaveViewState()
		{
			object[] stateSet = new object[4];

			// The original index has to be written into ViewState before base.SaveViewState runs,
			// so that it is saved with this round. Because of the -1 check in
			// MarkOriginalTraverseIndex, later saves keep the first recorded value.
			MarkOriginalTraverseIndex();
			stateSet[0] = base.SaveViewState();
			stateSet[1] = this.FooterTableStyle == null ? null : ((IStateManager)FooterTableStyle).SaveViewState();
			stateSet[2] = this.HeaderTableStyle == null ? null : ((IStateManager)HeaderTableStyle).SaveViewState();
			stateSet[3] = this.ItemTableStyle == null ? null : ((IStateManager)ItemTableStyle).SaveViewState();
			return AllAreNull(stateSet) ? null : stateSet;
		}

		protected override void TrackViewState()
		{
			base.TrackViewState();
			if (FooterTableStyle != null)
				((IStateManager)FooterTableStyle).TrackViewState();
			if (HeaderTableStyle != null)
				((IStateManager)HeaderTableStyle).TrackViewState();
			if (ItemTableStyle != null)
				((IStateManager)ItemTableStyle).TrackViewState();
		}

		#endregion

		// the traverse index
		internal int OriginalTraverseIndex
		{
			// The value is -1 until MarkOriginalTraverseIndex records it.
			get { return (int)(ViewState["TravIdx"] ?? -1); }
		}

		// unviewstated data support
		[EditorBrowsable(EditorBrowsableState.Never)]
		protected internal virtual bool HasUnviewstatedData
		{
			// The base column carries no data outside view state; derived types that do override
			// these three members together.
			get { return false; }
		}

		[EditorBrowsable(EditorBrowsableState.Never)]
		protected internal virtual void LoadUnviewstatedData(object data)
		{
		}

		[EditorBrowsable(EditorBrowsableState.Never)]
		protected internal virtual object SaveUnviewstatedData()
		{
			return null;
		}

		protected internal void MarkOriginalTraverseIndex()
		{
			if (OriginalTraverseIndex == -1)
				SetOriginalTraverseIndex(TraverseIndex);
		}

		protected void SetOriginalTraverseIndex(int value)
		{
			ViewState["TravIdx"] = value;
		}

		internal static IComparer<C1BaseColumn> ByOriginalIndex = new OriginalIndexComparer();

		private class OriginalIndexComparer : System.Collections.Generic.IComparer<C1BaseColumn>
		{
			int System.Collections.Generic.IComparer<C1BaseColumn>.Compare(C1BaseColumn x, C1BaseColumn y)
			{
				// A column that was never marked (-1) sorts before every marked column.
				return x.OriginalTraverseIndex - y.OriginalTraverseIndex;
			}
		}

		#region ICloneable Members

		object ICloneable.Clone()
		{
			// The base Clone returns null, so only types that override it give real copies through
			// ICloneable.
			return Clone();
		}

		#endregion
	}
}
