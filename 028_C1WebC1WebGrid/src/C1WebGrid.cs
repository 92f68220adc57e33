/*
 * A data-bound ASP.NET grid control that sorts its bound rows, pages them and builds a table of
 * header, item, footer, pager and group rows on each binding. Postbacks, bubbled row commands and
 * client callbacks all pass through `HandleCommand`. It raises the public events, stores the
 * resulting state (sort, page, edit and selected index) in view state and sets
 * `RequiresDataBinding`, so `OnPreRender` rebuilds the table. The group expand state travels in a
 * hidden field read by `LoadPostData`. Data keys are saved in view state so that updates and
 * deletes can find their rows on the next request. Layout properties can be written to and read
 * back from XML.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Collections.Specialized;
using System.ComponentModel;
using System.Drawing.Design;
using System.IO;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Xml;
using C1.Web.C1CallbackHelper;
using C1.Web.C1WebGrid.Data;
using C1.Web.C1WebGrid.Design;
using C1.Web.C1WebGrid.Util.Serialization;
using C1.Web.Util;

[assembly: WebResource("C1.Web.C1WebGrid.Resources.c1webgrid.js", "text/javascript")]
[assembly: WebResource("C1.Web.C1WebGrid.Resources.plus.gif", "image/gif")]
[assembly: WebResource("C1.Web.C1WebGrid.Resources.minus.gif", "image/gif")]
[assembly: WebResource("C1.Web.C1WebGrid.Resources.sortasc.gif", "image/gif")]
[assembly: WebResource("C1.Web.C1WebGrid.Resources.sortdesc.gif", "image/gif")]
[assembly: WebResource("C1.Web.C1WebGrid.Resources.c1grid_group.gif", "image/gif")]
[assembly: WebResource("C1.Web.C1WebGrid.Resources.c1grid_ungroup.gif", "image/gif")]

namespace C1.Web.C1WebGrid
{
	/// <summary>
	/// The grid: builds its rows from the bound data on every binding (the rows keep no view state
	/// of their own, so a page binds the grid on each request), and turns the commands of its
	/// buttons, links and client callbacks into its events and its paging, sorting, editing,
	/// selecting, deleting and grouping.
	/// </summary>
	[Designer(typeof(C1WebGridDesigner))]
	[ParseChildren(true)]
	[PersistChildren(false)]
	[ToolboxData("<{0}:C1WebGrid runat=server></{0}:C1WebGrid>")]
	public class C1WebGrid : DataBoundControl, INamingContainer, IGridComponent, IPostBackContainer,
		IPostBackEventHandler, IPostBackDataHandler, ICallbackEventHandler, ICallbackValue
	{
		/// <summary>
		/// Joined with a file name to give the embedded resource name declared by the `WebResource`
		/// attributes, e.g. `"sortasc.gif"` becomes `"C1.Web.C1WebGrid.Resources.sortasc.gif"`.
		/// </summary>
		private const string ResourcePrefix = "C1.Web.C1WebGrid.Resources.";

		/// <summary>
		/// Created lazily by `Columns`, so it stays null until first used and `StateParts(false)`
		/// skips it.
		/// </summary>
		private C1ColumnCollection _columns;
		private GroupColumnCollection _groupedColumns;
		/// <summary>
		/// Holds only the data rows of the current page, in page order, and is rebuilt on every
		/// binding; header, footer and pager rows are not in it.
		/// </summary>
		private C1ItemCollection _items = new C1ItemCollection();
		/// <summary>
		/// One key per entry of `_items`, in the same order. A single key field stores the value
		/// itself; several fields store an `object[]`. It is kept in view state so `Update`,
		/// `Delete` and `FindRow` can use it after a postback.
		/// </summary>
		private ArrayList _dataKeys = new ArrayList();
		/// <summary>
		/// Every bound row in sorted order before paging; `CreateGrid` takes the page's rows from
		/// it by offset.
		/// </summary>
		private IList _dataList;
		/// <summary>
		/// The unsorted list the data came from; `FindRow` searches it for the row to update or
		/// delete.
		/// </summary>
		private IList _sourceList;
		private TableItemStyle _headerStyle, _footerStyle, _itemStyle, _alternatingItemStyle, _selectedItemStyle, _editItemStyle;
		private C1PagerStyle _pagerStyle;

		/// <summary>
		/// The flat, displayed column order; each cell index of a built row equals its column's
		/// index here, which `GetValues` relies on.
		/// </summary>
		internal List<C1BaseColumn> columnList = new List<C1BaseColumn>();
		internal List<C1BaseColumn> layoutColumns;
		internal List<C1BaseColumn> fixedColDefinition;
		internal List<C1BaseColumn> headerColumns;

		public C1WebGrid()
		{
			// All three names refer to the same list instance, so clearing or filling `columnList`
			// changes them all.
			layoutColumns = headerColumns = columnList;
		}

		#region events

		public event C1ItemEventHandler ItemCreated;
		public event C1ItemEventHandler ItemDataBound;
		public event C1CommandEventHandler ItemCommand;
		public event C1CancelCommandEventHandler ItemEditing;
		public event C1CancelCommandEventHandler ItemCanceling;
		public event C1UpdatingEventHandler ItemUpdating;
		public event C1UpdatedEventHandler ItemUpdated;
		public event C1DeletingCommandEventHandler ItemDeleting;
		public event C1DeletedCommandEventHandler ItemDeleted;
		public event C1SelectedIndexChangingHandler SelectedIndexChanging;
		public event C1SortingCommandEventHandler SortingCommand;
		public event C1PageChangingEventHandler PageIndexChanging;
		public event C1GroupTextEventHandler GroupText;
		public event C1GroupAggregateEventHandler GroupAggregate;
		public event C1ColMovingEventHandler ColMoving;
		public event C1ColMovedEventHandler ColMoved;
		public event C1GroupColMovingEventHandler GroupColMoving;
		public event C1GroupColMovedEventHandler GroupColMoved;

		/// <summary>
		/// Raised in `CreateItem`, `AddHeader` and `AddPager` before the row is added to the table,
		/// so handlers can still change its cells.
		/// </summary>
		internal void OnItemCreated(C1ItemEventArgs e)
		{
			if (ItemCreated != null)
				ItemCreated(this, e);
		}

		internal void OnGroupText(C1GroupTextEventArgs e)
		{
			if (GroupText != null)
				GroupText(this, e);
		}

		internal void OnGroupAggregate(C1GroupTextEventArgs e)
		{
			if (GroupAggregate != null)
				GroupAggregate(this, e);
		}

		#endregion

		#region columns and data

		[Layout(LayoutTypeFlags.Columns)]
		[PersistenceMode(PersistenceMode.InnerProperty)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
		[Editor(typeof(C1ColumnCollectionEditor), typeof(UITypeEditor))]
		[MergableProperty(false)]
		public C1ColumnCollection Columns
		{
			// A collection created after view state tracking began starts tracking at once;
			// otherwise changes made to it would not be saved.
			get
			{
				if (_columns == null)
				{
					_columns = new C1ColumnCollection(this);
					if (IsTrackingViewState)
						((IStateManager)_columns).TrackViewState();
				}
				return _columns;
			}
		}

		[Browsable(false)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public GroupColumnCollection GroupedColumns
		{
			get
			{
				if (_groupedColumns == null)
					_groupedColumns = new GroupColumnCollection(this);
				return _groupedColumns;
			}
		}

		[Browsable(false)]
		public C1ItemCollection Items
		{
			get { return _items; }
		}

		[Browsable(false)]
		public DataKeyCollection DataKeys
		{
			// Builds a new wrapper over the same key list on each call.
			get { return new DataKeyCollection(_dataKeys); }
		}

		[Layout(LayoutTypeFlags.Behavior)]
		[DefaultValue("")]
		public string DataKeyField
		{
			// Like the other view-state properties, this returns its default while nothing has
			// been stored under its key.
			get { return (string)(ViewState["DataKeyField"] ?? string.Empty); }
			set { ViewState["DataKeyField"] = value; }
		}

		[Layout(LayoutTypeFlags.Behavior)]
		[DefaultValue(true)]
		public bool AutoGenerateColumns
		{
			get { return (bool)(ViewState["AutoGenerateColumns"] ?? true); }
			set { ViewState["AutoGenerateColumns"] = value; }
		}

		/// <summary>
		/// The bound rows, sorted, before paging; C1GridItem finds its data item here.
		/// </summary>
		internal new object GetDataSource()
		{
			return _dataList;
		}

		#endregion

		#region styles

		/// <summary>
		/// The table style is kept in the grid's own view state. Its defaults of `GridLines.Both`
		/// and spacing 0 match the `DefaultValue` attributes on `GridLines` and `CellSpacing`.
		/// </summary>
		protected override Style CreateControlStyle()
		{
			TableStyle style = new TableStyle(ViewState);
			style.GridLines = GridLines.Both;
			style.CellSpacing = 0;
			return style;
		}

		/// <summary>
		/// Creates the style on first use through the `ref` field, and starts it tracking if the
		/// grid already does, so later changes reach view state.
		/// </summary>
		private TableItemStyle GetStyle(ref TableItemStyle style)
		{
			if (style == null)
			{
				style = new TableItemStyle();
				if (IsTrackingViewState)
					((IStateManager)style).TrackViewState();
			}
			return style;
		}

		[Layout(LayoutTypeFlags.Styles), PersistenceMode(PersistenceMode.InnerProperty), DesignerSerializationVisibility(DesignerSerializationVisibility.Content), NotifyParentProperty(true)]
		public TableItemStyle HeaderStyle { get { return GetStyle(ref _headerStyle); } }

		[Layout(LayoutTypeFlags.Styles), PersistenceMode(PersistenceMode.InnerProperty), DesignerSerializationVisibility(DesignerSerializationVisibility.Content), NotifyParentProperty(true)]
		public TableItemStyle FooterStyle { get { return GetStyle(ref _footerStyle); } }

		[Layout(LayoutTypeFlags.Styles), PersistenceMode(PersistenceMode.InnerProperty), DesignerSerializationVisibility(DesignerSerializationVisibility.Content), NotifyParentProperty(true)]
		public TableItemStyle ItemStyle { get { return GetStyle(ref _itemStyle); } }

		[Layout(LayoutTypeFlags.Styles), PersistenceMode(PersistenceMode.InnerProperty), DesignerSerializationVisibility(DesignerSerializationVisibility.Content), NotifyParentProperty(true)]
		public TableItemStyle AlternatingItemStyle { get { return GetStyle(ref _alternatingItemStyle); } }

		[Layout(LayoutTypeFlags.Styles), PersistenceMode(PersistenceMode.InnerProperty), DesignerSerializationVisibility(DesignerSerializationVisibility.Content), NotifyParentProperty(true)]
		public TableItemStyle SelectedItemStyle { get { return GetStyle(ref _selectedItemStyle); } }

		[Layout(LayoutTypeFlags.Styles), PersistenceMode(PersistenceMode.InnerProperty), DesignerSerializationVisibility(DesignerSerializationVisibility.Content), NotifyParentProperty(true)]
		public TableItemStyle EditItemStyle { get { return GetStyle(ref _editItemStyle); } }

		[Layout(LayoutTypeFlags.Styles), PersistenceMode(PersistenceMode.InnerProperty), DesignerSerializationVisibility(DesignerSerializationVisibility.Content), NotifyParentProperty(true)]
		public C1PagerStyle PagerStyle
		{
			get
			{
				if (_pagerStyle == null)
				{
					_pagerStyle = new C1PagerStyle(this);
					if (IsTrackingViewState)
						((IStateManager)_pagerStyle).TrackViewState();
				}
				return _pagerStyle;
			}
		}

		[Layout(LayoutTypeFlags.Appearance)]
		[DefaultValue(-1)]
		public int CellPadding
		{
			// The cast holds because `CreateControlStyle` always returns a `TableStyle`.
			get { return ((TableStyle)ControlStyle).CellPadding; }
			set { ((TableStyle)ControlStyle).CellPadding = value; }
		}

		[Layout(LayoutTypeFlags.Appearance)]
		[DefaultValue(0)]
		public int CellSpacing
		{
			get { return ((TableStyle)ControlStyle).CellSpacing; }
			set { ((TableStyle)ControlStyle).CellSpacing = value; }
		}

		[Layout(LayoutTypeFlags.Appearance)]
		[DefaultValue(GridLines.Both)]
		public GridLines GridLines
		{
			get { return ((TableStyle)ControlStyle).GridLines; }
			set { ((TableStyle)ControlStyle).GridLines = value; }
		}

		[Layout(LayoutTypeFlags.Appearance)]
		[DefaultValue(true)]
		public bool ShowHeader
		{
			get { return (bool)(ViewState["ShowHeader"] ?? true); }
			set { ViewState["ShowHeader"] = value; }
		}

		[Layout(LayoutTypeFlags.Appearance)]
		[DefaultValue(false)]
		public bool ShowFooter
		{
			get { return (bool)(ViewState["ShowFooter"] ?? false); }
			set { ViewState["ShowFooter"] = value; }
		}

		[Layout(LayoutTypeFlags.Appearance)]
		[DefaultValue("c1grid_group.gif")]
		public string ImageGroup
		{
			get { return (string)(ViewState["ImageGroup"] ?? "c1grid_group.gif"); }
			set { ViewState["ImageGroup"] = value; }
		}

		[Layout(LayoutTypeFlags.Appearance)]
		[DefaultValue("c1grid_ungroup.gif")]
		public string ImageUngroup
		{
			get { return (string)(ViewState["ImageUngroup"] ?? "c1grid_ungroup.gif"); }
			set { ViewState["ImageUngroup"] = value; }
		}

		#endregion

		#region paging, sorting, editing, selection

		[Layout(LayoutTypeFlags.Behavior)]
		[DefaultValue(false)]
		public bool AllowPaging
		{
			get { return (bool)(ViewState["AllowPaging"] ?? false); }
			set { ViewState["AllowPaging"] = value; }
		}

		/// <summary>
		/// With custom paging the data source holds the current page only, and VirtualItemCount
		/// gives the number of rows of all pages.
		/// </summary>
		[Layout(LayoutTypeFlags.Behavior)]
		[DefaultValue(false)]
		public bool AllowCustomPaging
		{
			get { return (bool)(ViewState["AllowCustomPaging"] ?? false); }
			set { ViewState["AllowCustomPaging"] = value; }
		}

		[DefaultValue(0)]
		public int VirtualItemCount
		{
			get { return (int)(ViewState["VirtualItemCount"] ?? 0); }
			set { ViewState["VirtualItemCount"] = value; }
		}

		[Layout(LayoutTypeFlags.Behavior)]
		[DefaultValue(10)]
		public int PageSize
		{
			get { return (int)(ViewState["PageSize"] ?? 10); }
			set { ViewState["PageSize"] = value; }
		}

		[Browsable(false)]
		public int CurrentPageIndex
		{
			get { return (int)(ViewState["CurrentPageIndex"] ?? 0); }
			set { ViewState["CurrentPageIndex"] = value; }
		}

		[Browsable(false)]
		public int PageCount
		{
			// Written only by `CreateGrid`, and 0 before the first binding.
			get { return (int)(ViewState["PageCount"] ?? 0); }
		}

		[Layout(LayoutTypeFlags.Behavior)]
		[DefaultValue(false)]
		public bool AllowSorting
		{
			get { return (bool)(ViewState["AllowSorting"] ?? false); }
			set { ViewState["AllowSorting"] = value; }
		}

		/// <summary>
		/// The expression of the last sort; the rows are sorted by the grouped columns first.
		/// </summary>
		[Browsable(false)]
		public string SortExpression
		{
			get { return (string)(ViewState["SortExpression"] ?? string.Empty); }
			set { ViewState["SortExpression"] = value; }
		}

		[Browsable(false)]
		public C1SortDirection SortDirection
		{
			get { return (C1SortDirection)(ViewState["SortDirection"] ?? C1SortDirection.NotSet); }
			set { ViewState["SortDirection"] = value; }
		}

		[Browsable(false)]
		public int EditItemIndex
		{
			// -1 means no row is in edit mode; otherwise it is a position on the current page,
			// compared with the row counter in `CreateGrid`.
			get { return (int)(ViewState["EditItemIndex"] ?? -1); }
			set { ViewState["EditItemIndex"] = value; }
		}

		[Browsable(false)]
		public int SelectedIndex
		{
			get { return (int)(ViewState["SelectedIndex"] ?? -1); }
			set { ViewState["SelectedIndex"] = value; }
		}

		internal string GetImageAscending()
		{
			return GetResourceImageUrl("sortasc.gif");
		}

		internal string GetImageDescending()
		{
			return GetResourceImageUrl("sortdesc.gif");
		}

		/// <summary>
		/// Called by the pager style when one of its settings changes.
		/// </summary>
		internal void OnPagerChanged()
		{
			// Ignored before initialization, so settings applied while the control is being set up
			// do not force a rebind.
			if (Initialized)
				RequiresDataBinding = true;
		}

		#endregion

		#region grouping, sizes, scrolling

		[Layout(LayoutTypeFlags.Behavior)]
		[DefaultValue(false)]
		public bool AllowGrouping
		{
			get { return (bool)(ViewState["AllowGrouping"] ?? false); }
			set { ViewState["AllowGrouping"] = value; }
		}

		[Layout(LayoutTypeFlags.Sizes)]
		[DefaultValue(true)]
		public bool AllowAutoSize
		{
			get { return (bool)(ViewState["AllowAutoSize"] ?? true); }
			set { ViewState["AllowAutoSize"] = value; }
		}

		[Layout(LayoutTypeFlags.Sizes)]
		[DefaultValue(typeof(Unit), "")]
		public Unit GroupIndent
		{
			get { return (Unit)(ViewState["GroupIndent"] ?? Unit.Empty); }
			set { ViewState["GroupIndent"] = value; }
		}

		[Layout(LayoutTypeFlags.Sizes)]
		[DefaultValue(typeof(Unit), "")]
		public Unit DefaultColumnWidth
		{
			get { return (Unit)(ViewState["DefaultColumnWidth"] ?? Unit.Empty); }
			set { ViewState["DefaultColumnWidth"] = value; }
		}

		[Layout(LayoutTypeFlags.Sizes)]
		[DefaultValue(typeof(Unit), "")]
		public Unit DefaultRowHeight
		{
			get { return (Unit)(ViewState["DefaultRowHeight"] ?? Unit.Empty); }
			set { ViewState["DefaultRowHeight"] = value; }
		}

		[Layout(LayoutTypeFlags.Sizes)]
		[DefaultValue(-1)]
		public int FixedColIndex
		{
			get { return (int)(ViewState["FixedColIndex"] ?? -1); }
			set { ViewState["FixedColIndex"] = value; }
		}

		/// <summary>
		/// The last column of the left panes; the frozen columns end there.
		/// </summary>
		internal int VSplitPos
		{
			get { return FixedColIndex; }
		}

		[Layout(LayoutTypeFlags.Appearance)]
		[DefaultValue(C1ScrollBarStyle.None)]
		public C1ScrollBarStyle HScrollBarStyle
		{
			get { return (C1ScrollBarStyle)(ViewState["HScrollBarStyle"] ?? C1ScrollBarStyle.None); }
			set { ViewState["HScrollBarStyle"] = value; }
		}

		[Layout(LayoutTypeFlags.Appearance)]
		[DefaultValue(C1ScrollBarStyle.None)]
		public C1ScrollBarStyle VScrollBarStyle
		{
			get { return (C1ScrollBarStyle)(ViewState["VScrollBarStyle"] ?? C1ScrollBarStyle.None); }
			set { ViewState["VScrollBarStyle"] = value; }
		}

		internal bool IsScrolling
		{
			get { return HScrollBarStyle != C1ScrollBarStyle.None || VScrollBarStyle != C1ScrollBarStyle.None; }
		}

		internal bool IsSpliting
		{
			// A `FixedColIndex` of 0 or more freezes the columns up to it.
			get { return FixedColIndex >= 0; }
		}

		internal bool IsGroupingMode
		{
			get { return AllowGrouping && GroupedColumns.Count > 0; }
		}

		/// <summary>
		/// True when the header rows are kept apart from the scrolling rows.
		/// </summary>
		internal bool HasFixedRows()
		{
			// Header rows are marked `Fixed` in `AddHeader` only while a scroll bar style is set,
			// so this is false without scrolling or before the table exists.
			ColumnGroupTable table = GetRowTable() as ColumnGroupTable;
			if (table != null)
				foreach (C1GridItem item in table.Rows)
					if (item.Fixed)
						return true;
			return false;
		}

		internal bool IsCollapsed()
		{
			return HasFixedRows();
		}

		/// <summary>
		/// The table the rows are built in.
		/// </summary>
		internal Control GetRowTable()
		{
			// The row table is the first control `CreateGrid` adds; the group area comes after it.
			// This is null before any binding.
			return Controls.Count > 0 ? Controls[0] : null;
		}

		#endregion

		#region callbacks

		[Layout(LayoutTypeFlags.Behavior)]
		[DefaultValue(CallbackOptionsEnum.None)]
		public CallbackOptionsEnum CallbackOptions
		{
			get { return (CallbackOptionsEnum)(ViewState["CallbackOptions"] ?? CallbackOptionsEnum.None); }
			set { ViewState["CallbackOptions"] = value; }
		}

		internal bool CallbackSorting
		{
			// `CallbackOptions` is a flag set; each of these properties tests one bit.
			get { return (CallbackOptions & CallbackOptionsEnum.Sorting) != 0; }
		}

		internal bool CallbackEditing
		{
			get { return (CallbackOptions & CallbackOptionsEnum.Editing) != 0; }
		}

		internal bool CallbackSelection
		{
			get { return (CallbackOptions & CallbackOptionsEnum.Selection) != 0; }
		}

		internal bool CallbackExpanding
		{
			get { return (CallbackOptions & CallbackOptionsEnum.Expanding) != 0; }
		}

		/// <summary>
		/// True while the grid renders the answer to a client callback.
		/// </summary>
		internal bool ActionAllowsPartial
		{
			get { return Page != null && Page.IsCallback; }
		}

		/// <summary>
		/// The script that sends the quoted argument as a callback: the before function may stop
		/// it by returning false, and the answer replaces the grid before the after function runs.
		/// </summary>
		internal string GetCallbackEventScript(string argument, string before, string after)
		{
			// The context string passes the grid id and the after-function name to the client
			// `c1g_cbDone` handler, e.g. `'grid1|done'`. With a before function `chk`, the call
			// becomes `if(chk('grid1')!==false){...;}`.
			string context = "'" + ClientID + "|" + after + "'";
			string send = Page.ClientScript.GetCallbackEventReference(this, argument, "c1g_cbDone", context, true) + ";";
			if (!string.IsNullOrEmpty(before))
				send = "if(" + before + "('" + ClientID + "')!==false){" + send + "}";
			return send;
		}

		internal string AddCallbackString(string argument, string before, string after)
		{
			return GetCallbackEventScript(argument, before, after);
		}

		internal string GetClientChildScript(string argument, string before, string after)
		{
			return GetCallbackEventScript(argument, before, after);
		}

		private string _callbackArgument;

		void ICallbackEventHandler.RaiseCallbackEvent(string eventArgument)
		{
			// ASP.NET calls this before `GetCallbackResult`; the argument is kept for that call
			// with its surrounding double quotes removed.
			_callbackArgument = eventArgument.Trim('"');
		}

		/// <summary>
		/// Runs the command the callback carries ("Sort:3:Price", "Edit:2", "Grp|id|...") and
		/// answers with the grid's new content.
		/// </summary>
		string ICallbackEventHandler.GetCallbackResult()
		{
			string argument = _callbackArgument;
			// A group toggle keeps only the row id after the last underscore, e.g.
			// `"Grp|grid1_GH0-1"` toggles `"GH0-1"`.
			if (argument.StartsWith("Grp|"))
			{
				string rowId = argument.Split('|')[1];
				ToggleGroup(rowId.Substring(rowId.LastIndexOf('_') + 1));
			}
			else
			{
				// Splits at the first colon only, so `"Sort:3:Price"` gives the name `"Sort"` and
				// the argument `"3:Price"`.
				int colon = argument.IndexOf(':');
				HandleCommand(argument.Substring(0, colon), argument.Substring(colon + 1), this, null);
			}
			// Rebinds at once so the answer reflects the command. Only the contents are rendered,
			// without the outer div that `Render` writes.
			DataBind();
			StringWriter text = new StringWriter();
			RenderContents(new HtmlTextWriter(text));
			return text.ToString();
		}

		object ICallbackValue.Value
		{
			// The callback value is the option flag set; the grid counts as callback-enabled when
			// any flag is set.
			get { return CallbackOptions; }
			set { CallbackOptions = (CallbackOptionsEnum)value; }
		}

		bool ICallbackValue.Enabled
		{
			get { return CallbackOptions != CallbackOptionsEnum.None; }
		}

		string ICallbackValue.GetDisplayName()
		{
			return ID;
		}

		#endregion

		#region resources and browser

		internal string GetResourceImageUrl(string name)
		{
			// Resolves through `Page.ClientScript`, so it needs the grid to be on a page.
			return Page.ClientScript.GetWebResourceUrl(typeof(C1WebGrid), ResourcePrefix + name);
		}

		internal bool IsDesignMode
		{
			get { return DesignMode; }
		}

		private string BrowserName
		{
			// Empty without a request context or browser capabilities, and then neither
			// `IsExplorer` nor `IsOpera` holds.
			get { return (Context != null && Context.Request.Browser != null) ? Context.Request.Browser.Browser : string.Empty; }
		}

		internal bool IsExplorer
		{
			get { return BrowserName == "IE"; }
		}

		internal bool IsOpera
		{
			get { return BrowserName == "Opera"; }
		}

		/// <summary>
		/// Opera gets collapsed group rows left out on the server instead of hidden by script.
		/// </summary>
		internal bool IsDownlevelGrouping
		{
			get { return IsOpera; }
		}

		internal bool isRTL
		{
			// Looks only at the grid's own inline `direction` style, not at inherited direction.
			get { return string.Equals(Style["direction"], "rtl", StringComparison.OrdinalIgnoreCase); }
		}

		IGridComponent IGridComponent.Parent
		{
			// The grid is the root of the component tree, so it has no parent component.
			get { return null; }
		}

		#endregion

		#region building

		/// <summary>
		/// Drops the rows and their child view state from any earlier binding before building new
		/// ones. Marking the child controls as created keeps the base control from building them
		/// again.
		/// </summary>
		protected override void PerformDataBinding(IEnumerable data)
		{
			base.PerformDataBinding(data);
			Controls.Clear();
			ClearChildViewState();
			CreateGrid(data);
			ChildControlsCreated = true;
		}

		/// <summary>
		/// Rebinds when a command, post data or a setting has asked for it, so the rendered rows
		/// match the new state. Registering for postback makes `LoadPostData` run on the next
		/// request even though the hidden field's name is not the grid's `UniqueID`. The callback
		/// reference is requested so the page includes its callback script.
		/// </summary>
		protected override void OnPreRender(EventArgs e)
		{
			if (RequiresDataBinding)
				DataBind();
			base.OnPreRender(e);
			if (Page != null)
			{
				Page.RegisterRequiresPostBack(this);
				WebResourceRegistrar.RegisterResource(typeof(C1WebGrid), this, "c1webgrid.js");
				if (CallbackOptions != CallbackOptionsEnum.None)
					Page.ClientScript.GetCallbackEventReference(this, "''", "c1g_cbDone", "null", true);
			}
		}

		private void CreateGrid(IEnumerable data)
		{
			// Clears everything the previous binding produced; `_groupedColumns` is dropped so the
			// next access creates a new collection.
			_items.Clear();
			_dataKeys.Clear();
			_groupedColumns = null;
			columnList.Clear();

			// `columnList` is handed to the builder and generated columns are appended after what
			// it holds, so declared columns come first, which `AddHeader` relies on.
			ColumnGridBuilder.GridCell[,] headerCells = new ColumnGridBuilder().BuildGrid(Columns, columnList, true);
			PagedDataSourceAdapter adapter = new PagedDataSourceAdapter();
			if (AutoGenerateColumns)
			{
				C1ColumnCollection generated = new C1ColumnCollection(this);
				adapter.Bind(data, DataMember);
				adapter.VisitProperties(generated);
				foreach (C1BaseColumn column in generated)
					columnList.Add(column);
			}
			foreach (C1BaseColumn column in columnList)
			{
				C1Column c = column as C1Column;
				if (c != null)
				{
					c.RawValues = new Hashtable();
					// A column that is not grouped shows the grid's sort direction only when its
					// sort field equals `SortExpression`; grouped columns keep their own
					// direction, which `Sort` toggles.
					if (!c.Grouped)
						c.SortDirection = (SortExpression.Length > 0 && SortExpression == GetSortField(c)) ? SortDirection : C1SortDirection.NotSet;
				}
			}

			_dataList = SortRows(data);
			// `FindRow` needs the unsorted source, taken from the list source, the data itself
			// when it is a list, or else the sorted copy.
			_sourceList = (data is IListSource) ? ((IListSource)data).GetList() : (data as IList ?? _dataList);
			int first = 0, count = _dataList.Count;
			int pages = 1;
			if (AllowPaging)
			{
				// Example: 23 rows with `PageSize` 10 give (23+9)/10 = 3 pages; a stored page
				// index of 5 is clamped to 2, so `first` is 20 and `count` is min(10, 3) = 3. No
				// rows still give 1 page with 0 items. With custom paging the whole list is the
				// page.
				int total = AllowCustomPaging ? VirtualItemCount : _dataList.Count;
				pages = Math.Max(1, (total + PageSize - 1) / PageSize);
				CurrentPageIndex = Math.Max(0, Math.Min(CurrentPageIndex, pages - 1));
				if (!AllowCustomPaging)
				{
					first = CurrentPageIndex * PageSize;
					count = Math.Min(PageSize, _dataList.Count - first);
				}
			}
			ViewState["PageCount"] = pages;

			ColumnGroupTable table = new ColumnGroupTable(this);
			// The table is rebuilt on every binding, so its own view state is not needed.
			table.EnableViewState = false;
			Controls.Add(table);
			table.CopyBaseAttributes(this);
			table.ApplyStyle(ControlStyle);

			// The group area is added after the table; `RenderContents` renders the controls in
			// reverse so that the area appears above it.
			if (AllowGrouping)
				AddGroupArea();
			bool pager = AllowPaging && PagerStyle.Visible;
			if (pager && PagerStyle.IsPagerOnTop)
				AddPager(table, -1, pages, TableRowSection.TableHeader);
			if (ShowHeader)
				AddHeader(table, headerCells);

			string[] keyFields = DataFieldHelper.SplitFieldNames(DataKeyField);
			for (int i = 0; i < count; i++)
			{
				object dataItem = _dataList[first + i];
				// `i` is the position on the page. Edit mode wins over selection, and other rows
				// alternate on odd positions.
				C1ListItemType itemType = (i == EditItemIndex) ? C1ListItemType.EditItem
					: (i == SelectedIndex) ? C1ListItemType.SelectedItem
					: (i % 2 == 1) ? C1ListItemType.AlternatingItem : C1ListItemType.Item;
				// `Items.Count` equals `i` while `CreateItem` runs, because the item is added to
				// `_items` only after binding; `GetItemStyle` reads it.
				C1GridItem item = CreateItem(table, i, itemType, dataItem);
				// Keys are added in page order so that `_dataKeys[ItemIndex]` belongs to the same
				// row.
				if (keyFields.Length > 0)
					_dataKeys.Add(DataFieldHelper.GetKey(dataItem, keyFields));
				item.DataBind();
				if (ItemDataBound != null)
					ItemDataBound(this, new C1ItemEventArgs(item));
				_items.Add(item);
			}

			if (ShowFooter)
				CreateItem(table, -1, C1ListItemType.Footer, null).TableSection = TableRowSection.TableFooter;
			if (pager && PagerStyle.IsPagerOnBottom)
				AddPager(table, -2, pages, TableRowSection.TableFooter);

			// Group rows and merged cells are worked out only after every row is in the table.
			new GroupRowBuilder(this, table).RegisterAllGroups();
			new RowMergeHelper(this, table).MergeRows();
		}

		/// <summary>
		/// Adds one cell for every column, hidden ones included, so that cell and column indexes
		/// stay equal. `MergeStyle` only fills in values that are unset, so the row style comes
		/// first, then the column's own style, then its band style.
		/// </summary>
		private C1GridItem CreateItem(Table table, int itemIndex, C1ListItemType itemType, object dataItem)
		{
			C1GridItem item = new C1GridItem(itemIndex, itemType);
			item.SetOwner(this);
			item.DataItem = dataItem;
			item.MergeStyle(GetItemStyle(itemType));
			for (int c = 0; c < columnList.Count; c++)
			{
				C1BaseColumn column = columnList[c];
				ColumnCell cell = new ColumnCell(column);
				column.InitializeCell(cell, c, itemType);
				if (itemType == C1ListItemType.Footer)
				{
					cell.MergeStyle(column.FooterStyle);
					cell.MergeStyle(column.ResolveBandStyle(C1BaseColumn.StyleKindFooter));
				}
				else
				{
					cell.MergeStyle(column.ItemStyle);
					cell.MergeStyle(column.ResolveBandStyle(C1BaseColumn.StyleKindItem));
				}
				cell.Visible = column.ParentalVisibility;
				item.Cells.Add(cell);
			}
			OnItemCreated(new C1ItemEventArgs(item));
			table.Rows.Add(item);
			return item;
		}

		/// <summary>
		/// Plain and alternating rows copy no specific style. `MergeWith` fills in only unset
		/// values, so the specific style wins over the alternating style, which wins over
		/// `ItemStyle`.
		/// </summary>
		private TableItemStyle GetItemStyle(C1ListItemType itemType)
		{
			TableItemStyle style = new TableItemStyle();
			switch (itemType)
			{
				case C1ListItemType.Header: style.CopyFrom(HeaderStyle); break;
				case C1ListItemType.Footer: style.CopyFrom(FooterStyle); break;
				case C1ListItemType.Pager: style.CopyFrom(PagerStyle); break;
				case C1ListItemType.EditItem: style.CopyFrom(EditItemStyle); break;
				case C1ListItemType.SelectedItem: style.CopyFrom(SelectedItemStyle); break;
			}
			// Edit and selected rows at odd page positions also take the alternating style; e.g.
			// editing the fourth row (three items built so far) merges `AlternatingItemStyle`
			// under `EditItemStyle`.
			if (itemType == C1ListItemType.AlternatingItem || (itemType == C1ListItemType.EditItem || itemType == C1ListItemType.SelectedItem) && Items.Count % 2 == 1)
				style.MergeWith(AlternatingItemStyle);
			if (itemType != C1ListItemType.Header && itemType != C1ListItemType.Footer && itemType != C1ListItemType.Pager)
				style.MergeWith(ItemStyle);
			return style;
		}

		/// <summary>
		/// One header row per band level; a band spans its leaf columns, a leaf column the levels
		/// below it.
		/// </summary>
		private void AddHeader(Table table, ColumnGridBuilder.GridCell[,] cells)
		{
			// There is at least one header row even with no declared columns.
			int levels = Math.Max(1, cells.GetLength(0));
			for (int level = 0; level < levels; level++)
			{
				C1GridItem header = new C1GridItem(-1, C1ListItemType.Header);
				header.SetOwner(this);
				header.TableSection = TableRowSection.TableHeader;
				header.Fixed = IsScrolling;
				header.MergeStyle(HeaderStyle);
				for (int c = 0; c < columnList.Count; c++)
				{
					// Generated columns (after the declared ones) span all levels.
					bool generated = c >= cells.GetLength(1) || level >= cells.GetLength(0);
					// A grid slot whose column is null, because a span above or beside it already
					// covers it, adds no cell; generated columns appear only on the first level.
					C1BaseColumn column = generated ? (level == 0 ? columnList[c] : null) : cells[level, c].Column;
					if (column == null)
						continue;
					HeaderCell cell = new HeaderCell(column);
					column.InitializeCell(cell, c, C1ListItemType.Header);
					cell.MergeStyle(column.HeaderStyle);
					cell.MergeStyle(column.ResolveBandStyle(C1BaseColumn.StyleKindHeader));
					// A generated column spans all levels, e.g. two rows when bands make two
					// levels.
					int rows = generated ? levels : cells[level, c].RowSpan;
					if (rows > 1)
						cell.RowSpan = rows;
					if (!generated && cells[level, c].ColSpan > 1)
						cell.ColumnSpan = cells[level, c].ColSpan;
					cell.Visible = column.ParentalVisibility;
					header.Cells.Add(cell);
				}
				OnItemCreated(new C1ItemEventArgs(header));
				table.Rows.Add(header);
			}
		}

		/// <summary>
		/// The pager: previous/next links, or page numbers in blocks of PageButtonCount with "..."
		/// links to the neighbouring blocks.
		/// </summary>
		private void AddPager(Table table, int itemIndex, int pages, TableRowSection section)
		{
			// Built as one cell spanning the visible columns, at least 1.
			C1GridItem pager = new C1GridItem(itemIndex, C1ListItemType.Pager);
			pager.SetOwner(this);
			pager.TableSection = section;
			pager.MergeStyle(PagerStyle);
			TableCell cell = new TableCell();
			int visible = 0;
			foreach (C1BaseColumn column in columnList)
				if (column.ParentalVisibility)
					visible++;
			cell.ColumnSpan = Math.Max(1, visible);
			int page = CurrentPageIndex;
			if (PagerStyle.Mode == PagerMode.NextPrev)
			{
				cell.Controls.Add(PagerLink(PagerStyle.PrevPageText, page - 1, page > 0));
				cell.Controls.Add(new LiteralControl("&nbsp;"));
				cell.Controls.Add(PagerLink(PagerStyle.NextPageText, page + 1, page < pages - 1));
			}
			else
			{
				// Example: with 5 buttons, current index 7 and 12 pages, `start` is 5 and `end` is
				// min(12, 10) = 10. That shows "..." to index 4, links for pages 6–10 with page 8
				// as plain text, and "..." to index 10.
				int buttons = Math.Max(1, PagerStyle.PageButtonCount);
				int start = page / buttons * buttons;
				int end = Math.Min(pages, start + buttons);
				if (start > 0)
				{
					cell.Controls.Add(PagerLink("...", start - 1, true));
					cell.Controls.Add(new LiteralControl("&nbsp;"));
				}
				for (int i = start; i < end; i++)
				{
					cell.Controls.Add(PagerLink((i + 1).ToString(), i, i != page));
					cell.Controls.Add(new LiteralControl("&nbsp;"));
				}
				if (end < pages)
					cell.Controls.Add(PagerLink("...", end, true));
			}
			pager.Cells.Add(cell);
			OnItemCreated(new C1ItemEventArgs(pager));
			table.Rows.Add(pager);
		}

		/// <summary>
		/// The current page and unreachable previous/next entries become plain labels. Links post
		/// `"Page$n"` and skip validation so validators cannot block paging.
		/// </summary>
		private Control PagerLink(string text, int page, bool active)
		{
			if (!active)
			{
				Label label = new Label();
				label.Text = text;
				return label;
			}
			PostBackLinkButton link = new PostBackLinkButton(this, this);
			link.Text = text;
			link.CommandName = "Page";
			link.CommandArgument = page.ToString();
			link.CausesValidation = false;
			return link;
		}

		/// <summary>
		/// The group area above the grid: one header per grouped column, with its sort link.
		/// </summary>
		private void AddGroupArea()
		{
			GroupTable area = new GroupTable(this);
			area.EnableViewState = false;
			C1GridItem row = new C1GridItem(0, C1ListItemType.GroupArea);
			row.SetOwner(this);
			row.MergeStyle(HeaderStyle);
			for (int i = 0; i < GroupedColumns.Count; i++)
			{
				HeaderCell cell = new HeaderCell(GroupedColumns[i]);
				// The index is -1 for a grouped column that is not among the displayed columns.
				GroupedColumns[i].InitializeCell(cell, columnList.IndexOf(GroupedColumns[i]), C1ListItemType.GroupColumn);
				cell.MergeStyle(GroupedColumns[i].HeaderStyle);
				row.Cells.Add(cell);
			}
			// An empty cell keeps the row valid when nothing is grouped.
			if (row.Cells.Count == 0)
				row.Cells.Add(new TableCell());
			area.Rows.Add(row);
			Controls.Add(area);
		}

		private static string GetSortField(C1Column column)
		{
			C1BoundColumn bound = column as C1BoundColumn;
			// A bound column with no explicit sort expression sorts by its data field.
			return (column.SortExpression.Length == 0 && bound != null) ? bound.DataField : column.SortExpression;
		}

		/// <summary>
		/// The rows in order: by the group levels first (in their level order), then by the
		/// sort expression; an expression may name several fields, separated by commas.
		/// </summary>
		private IList SortRows(IEnumerable data)
		{
			// Sort keys are field/ascending pairs: group levels first, then the grid's expression,
			// but only when a direction is set. Example: grouping by Country descending with
			// `"City,Name"` ascending gives Country↓, City↑, Name↑.
			IListSource source = data as IListSource;
			if (source != null)
				data = source.GetList();
			ArrayList rows = new ArrayList();
			if (data != null)
				foreach (object row in data)
					rows.Add(row);

			List<KeyValuePair<string, bool>> keys = new List<KeyValuePair<string, bool>>();
			foreach (C1Column level in GroupLevels())
				foreach (string field in DataFieldHelper.SplitFieldNames(GetSortField(level)))
					keys.Add(new KeyValuePair<string, bool>(field, level.SortDirection != C1SortDirection.Descending));
			if (SortDirection != C1SortDirection.NotSet)
				foreach (string field in DataFieldHelper.SplitFieldNames(SortExpression))
					keys.Add(new KeyValuePair<string, bool>(field, SortDirection == C1SortDirection.Ascending));
			if (keys.Count > 0 && rows.Count > 1)
			{
				// An index array is sorted and ties fall back to the original position, so rows
				// with equal keys keep their order. The property descriptors come from the first
				// row and are looked up ignoring case.
				object[] sorted = rows.ToArray();
				int[] order = new int[sorted.Length];
				for (int i = 0; i < order.Length; i++)
					order[i] = i;
				PropertyDescriptorCollection props = TypeDescriptor.GetProperties(sorted[0]);
				// Equal rows keep their order: the original position decides last.
				Array.Sort(order, delegate(int a, int b)
				{
					foreach (KeyValuePair<string, bool> key in keys)
					{
						PropertyDescriptor prop = props.Find(key.Key, true);
						int result = CompareValues(prop.GetValue(sorted[a]), prop.GetValue(sorted[b]));
						if (result != 0)
							return key.Value ? result : -result;
					}
					return a - b;
				});
				rows.Clear();
				foreach (int i in order)
					rows.Add(sorted[i]);
			}
			return rows;
		}

		private static int CompareValues(object a, object b)
		{
			// Null and `DBNull` count as equal to each other and smaller than any value, so they
			// come first in ascending order.
			bool aNull = a == null || a == DBNull.Value, bNull = b == null || b == DBNull.Value;
			if (aNull || bNull)
				return aNull == bNull ? 0 : (aNull ? -1 : 1);
			return Comparer.Default.Compare(a, b);
		}

		protected override void Render(HtmlTextWriter writer)
		{
			// Requires the grid to be inside a server form. The wrapper div's id (ClientID plus
			// `"_c1g"`) is distinct from the grid's own id.
			if (Page != null)
				Page.VerifyRenderingInServerForm(this);
			writer.AddAttribute(HtmlTextWriterAttribute.Id, ClientID + "_c1g");
			writer.RenderBeginTag(HtmlTextWriterTag.Div);
			RenderContents(writer);
			writer.RenderEndTag();
		}

		/// <summary>
		/// The group expand state field, the group area, then the table.
		/// </summary>
		protected override void RenderContents(HtmlTextWriter writer)
		{
			// The hidden field is written empty on every render; client script fills it and
			// `LoadPostData` reads it under the name `UniqueID + "$EI"`.
			writer.AddAttribute(HtmlTextWriterAttribute.Type, "hidden");
			writer.AddAttribute(HtmlTextWriterAttribute.Id, ClientID + "_EI");
			writer.AddAttribute(HtmlTextWriterAttribute.Name, UniqueID + "$EI");
			writer.AddAttribute(HtmlTextWriterAttribute.Value, string.Empty);
			writer.RenderBeginTag(HtmlTextWriterTag.Input);
			writer.RenderEndTag();
			for (int i = Controls.Count - 1; i >= 0; i--)
				Controls[i].RenderControl(writer);
		}

		#endregion

		#region commands

		PostBackOptions IPostBackContainer.GetPostBackOptions(IButtonControl buttonControl)
		{
			// Packs the command as `"Name$Argument"`, e.g. `"Page$3"`; `RaisePostBackEvent` splits
			// at the first `$`, so only the argument may contain one.
			PostBackOptions options = new PostBackOptions(this, buttonControl.CommandName + "$" + buttonControl.CommandArgument);
			options.RequiresJavaScriptProtocol = true;
			return options;
		}

		void IPostBackEventHandler.RaisePostBackEvent(string eventArgument)
		{
			int separator = eventArgument.IndexOf('$');
			HandleCommand(eventArgument.Substring(0, separator), eventArgument.Substring(separator + 1), this, null);
		}

		protected override bool OnBubbleEvent(object source, EventArgs args)
		{
			// Only grid command arguments are handled, and returning true stops them from bubbling
			// further; all other events keep bubbling.
			C1CommandEventArgs e = args as C1CommandEventArgs;
			if (e == null)
				return false;
			HandleCommand(e.CommandName, e.CommandArgument as string, e.CommandSource, e);
			return true;
		}

		/// <summary>
		/// Row commands carry the row's index among the items, Sort "traverseIndex:expression",
		/// Page the new page index, Group a column's traverse index, Ungroup its group position
		/// and ColMove "from:to" (top-level column positions).
		/// </summary>
		private void HandleCommand(string name, string argument, object source, C1CommandEventArgs e)
		{
			int index;
			C1GridItem item = e != null ? e.Item : null;
			// Without an item from the event, a numeric argument within `Items` selects the row.
			// `"3:Price"` does not parse, so sort commands carry no item.
			if (item == null && int.TryParse(argument, out index) && index >= 0 && index < Items.Count)
				item = Items[index];
			if (e == null)
				e = new C1CommandEventArgs(item, source, new CommandEventArgs(name, argument));
			// `ItemCommand` fires for every command, including names the switch does not know, and
			// before any built-in action.
			if (ItemCommand != null)
				ItemCommand(this, e);

			// -1 when there is no row, so `"Edit"` without a row leaves edit mode.
			int itemIndex = item != null ? item.ItemIndex : -1;
			switch (name)
			{
				case "Sort":
					Sort(argument, source);
					break;
				case "Page":
					C1PageChangingEventArgs pe = new C1PageChangingEventArgs(source, int.Parse(argument));
					if (PageIndexChanging != null)
						PageIndexChanging(this, pe);
					if (!pe.Cancel)
					{
						// Edit and selected indexes are page positions, so they are reset when the
						// page changes.
						CurrentPageIndex = pe.NewPageIndex;
						EditItemIndex = -1;
						SelectedIndex = -1;
					}
					break;
				case "Edit":
					C1CancelCommandEventArgs ee = new C1CancelCommandEventArgs(e);
					if (ItemEditing != null)
						ItemEditing(this, ee);
					if (!ee.Cancel)
						EditItemIndex = itemIndex;
					break;
				case "Cancel":
					C1CancelCommandEventArgs ce = new C1CancelCommandEventArgs(e);
					if (ItemCanceling != null)
						ItemCanceling(this, ce);
					if (!ce.Cancel)
						EditItemIndex = -1;
					break;
				case "Update":
					Update(item, e);
					break;
				case "Delete":
					Delete(item, e);
					break;
				case "Select":
					C1SelectedIndexChangingEventArgs se = new C1SelectedIndexChangingEventArgs(e);
					se.NewSelectedIndex = itemIndex;
					if (SelectedIndexChanging != null)
						SelectedIndexChanging(this, se);
					if (!se.Cancel)
						SelectedIndex = se.NewSelectedIndex;
					break;
				case "Group":
				case "Ungroup":
					MoveGroupColumn(name == "Group", int.Parse(argument));
					break;
				case "ColMove":
					string[] positions = argument.Split(':');
					MoveColumn(int.Parse(positions[0]), int.Parse(positions[1]));
					break;
			}
			// Every command ends with a rebind, even when a handler cancelled it.
			RequiresDataBinding = true;
		}

		/// <summary>
		/// A second sort on the same expression turns the direction round; a grouped column turns
		/// its group order round.
		/// </summary>
		private void Sort(string argument, object source)
		{
			int colon = argument.IndexOf(':');
			// The traverse index picks the column at that position of the column tree. If that
			// column does not sort by the expression, the last displayed column that does is used
			// instead.
			int traverseIndex = int.Parse(argument.Substring(0, colon));
			string expression = argument.Substring(colon + 1);
			C1Column column = null;
			IEnumerator<C1BaseColumn> tree = Columns.GetTreeEnumerator();
			for (int i = 0; tree.MoveNext(); i++)
				if (i == traverseIndex)
					column = tree.Current as C1Column;
			if (column == null || GetSortField(column) != expression)
				foreach (C1BaseColumn c in columnList)
					if (c is C1Column && GetSortField((C1Column)c) == expression)
						column = (C1Column)c;

			C1SortingCommandEventArgs e = new C1SortingCommandEventArgs(source, expression, column);
			if (SortingCommand != null)
				SortingCommand(this, e);
			if (e.Cancel)
				return;
			if (column != null && column.Grouped)
			{
				column.SortDirection = column.SortDirection == C1SortDirection.Descending ? C1SortDirection.Ascending : C1SortDirection.Descending;
				return;
			}
			// Example: with "Price" ascending, sorting Price again gives descending; a new
			// expression, or the same one when not ascending, gives ascending.
			SortDirection = (expression == SortExpression && SortDirection == C1SortDirection.Ascending) ? C1SortDirection.Descending : C1SortDirection.Ascending;
			SortExpression = expression;
		}

		private void GetKeys(int itemIndex, IOrderedDictionary keys)
		{
			string[] fields = DataFieldHelper.SplitFieldNames(DataKeyField);
			if (fields.Length == 0 || itemIndex < 0 || itemIndex >= _dataKeys.Count)
				return;
			object key = _dataKeys[itemIndex];
			for (int i = 0; i < fields.Length; i++)
				keys[fields[i]] = fields.Length == 1 ? key : ((object[])key)[i];
		}

		private void GetValues(C1GridItem item, IOrderedDictionary values, bool includeReadonly)
		{
			for (int c = 0; c < columnList.Count && c < item.Cells.Count; c++)
			{
				columnList[c].GetCellValues(item.Cells[c], values, item.ItemType, includeReadonly);
				C1TemplateColumn template = columnList[c] as C1TemplateColumn;
				if (template != null && item.ItemType == C1ListItemType.EditItem)
				{
					// "controlId.Property" names the edit control whose property holds the field.
					foreach (UpdateBinding binding in template.UpdateBindings)
					{
						// Splits at the last dot, e.g. `"txtPrice.Text"` reads `Text` from the
						// control `txtPrice`, and overwrites any value the column gave for the
						// same field.
						int dot = binding.ControlProperty.LastIndexOf('.');
						Control control = item.Cells[c].FindControl(binding.ControlProperty.Substring(0, dot));
						if (control != null)
							values[binding.UpdateField] = DataBinder.GetPropertyValue(control, binding.ControlProperty.Substring(dot + 1));
					}
				}
			}
		}

		/// <summary>
		/// Collects the edited values and hands them to the data source control, or without one
		/// writes them into the bound row.
		/// </summary>
		private void Update(C1GridItem item, C1CommandEventArgs command)
		{
			if (item == null)
				return;
			C1UpdatingEventArgs e = new C1UpdatingEventArgs(command);
			GetKeys(item.ItemIndex, e.Keys);
			GetValues(item, e.NewValues, false);
			object row = item.DataItem;
			if (row != null)
			{
				// Old values are taken only for the fields in the new values, read from the bound
				// row's matching properties.
				PropertyDescriptorCollection props = TypeDescriptor.GetProperties(row);
				foreach (DictionaryEntry entry in e.NewValues)
				{
					PropertyDescriptor prop = props.Find((string)entry.Key, true);
					if (prop != null)
						e.OldValues[entry.Key] = prop.GetValue(row);
				}
			}
			if (ItemUpdating != null)
				ItemUpdating(this, e);
			if (e.Cancel)
				return;
			if (IsBoundUsingDataSourceID)
			{
				// With a data source control the result comes back through the callback, whose
				// return tells the data source whether any error was handled.
				GetData().Update(e.Keys, e.NewValues, e.OldValues, delegate(int affected, Exception ex)
				{
					return OnUpdated(new C1UpdatedEventArgs(affected, ex, e.Keys, e.NewValues, e.OldValues));
				});
				return;
			}
			int rows = 0;
			Exception error = null;
			try
			{
				// Without a data source control the row is changed in the source list; an update
				// that finds no row affects 0 rows without error.
				rows = FindRow(item) ? _updater.UpdateRow(e.NewValues) : 0;
			}
			catch (Exception ex)
			{
				error = ex;
			}
			// An error that the `ItemUpdated` handler does not mark as handled is thrown again
			// here.
			if (!OnUpdated(new C1UpdatedEventArgs(rows, error, e.Keys, e.NewValues, e.OldValues)))
				throw error;
		}

		private bool OnUpdated(C1UpdatedEventArgs e)
		{
			if (ItemUpdated != null)
				ItemUpdated(this, e);
			// The row leaves edit mode unless the handler keeps it there or an error went
			// unhandled.
			if (!e.KeepInEditMode && (e.Exception == null || e.ExceptionHandled))
				EditItemIndex = -1;
			RequiresDataBinding = true;
			return e.Exception == null || e.ExceptionHandled;
		}

		private void Delete(C1GridItem item, C1CommandEventArgs command)
		{
			if (item == null)
				return;
			C1DeletingCommandEventArgs e = new C1DeletingCommandEventArgs(command);
			GetKeys(item.ItemIndex, e.Keys);
			// Unlike `Update`, read-only cell values are included here.
			GetValues(item, e.Values, true);
			if (ItemDeleting != null)
				ItemDeleting(this, e);
			if (e.Cancel)
				return;
			if (IsBoundUsingDataSourceID)
			{
				GetData().Delete(e.Keys, e.Values, delegate(int affected, Exception ex)
				{
					return OnDeleted(new C1DeletedCommandEventArgs(affected, ex, e.Keys, e.Values));
				});
				return;
			}
			int rows = 0;
			Exception error = null;
			try
			{
				rows = FindRow(item) ? _updater.DeleteRow() : 0;
			}
			catch (Exception ex)
			{
				error = ex;
			}
			if (!OnDeleted(new C1DeletedCommandEventArgs(rows, error, e.Keys, e.Values)))
				throw error;
		}

		private bool OnDeleted(C1DeletedCommandEventArgs e)
		{
			if (ItemDeleted != null)
				ItemDeleted(this, e);
			// Edit and selection are cleared whatever the outcome, since the rows shift.
			EditItemIndex = -1;
			SelectedIndex = -1;
			RequiresDataBinding = true;
			return e.Exception == null || e.ExceptionHandled;
		}

		/// <summary>
		/// Set by each `FindRow` call and used right after it by `Update` or `Delete`.
		/// </summary>
		private DataSourceRowUpdater _updater;

		/// <summary>
		/// Finds the row of an item by its data key, or by its place on the page without keys.
		/// </summary>
		private bool FindRow(C1GridItem item)
		{
			_updater = new DataSourceRowUpdater(_sourceList);
			string[] fields = DataFieldHelper.SplitFieldNames(DataKeyField);
			// `ItemIndex` is the page position, which matches the order of `_dataKeys`.
			if (fields.Length > 0)
				return _updater.FindRow(fields, _dataKeys[item.ItemIndex]);
			return _updater.FindRow(item.DataItem);
		}

		private void MoveGroupColumn(bool group, int index)
		{
			C1Column column;
			if (group)
			{
				// Grouping takes a column-tree position; ungrouping takes a position in
				// `GroupedColumns`. The destination is the end of the group list, or -1 when
				// leaving it.
				IEnumerator<C1BaseColumn> tree = Columns.GetTreeEnumerator();
				column = null;
				for (int i = 0; tree.MoveNext(); i++)
					if (i == index)
						column = tree.Current as C1Column;
			}
			else
			{
				column = GroupedColumns[index];
			}
			if (column == null)
				return;
			GroupMoveEnum move = group ? GroupMoveEnum.ToGroup : GroupMoveEnum.FromGroup;
			int destination = group ? GroupedColumns.Count : -1;
			C1GroupColMovingEventArgs e = new C1GroupColMovingEventArgs(column, destination, move);
			if (GroupColMoving != null)
				GroupColMoving(this, e);
			if (e.Cancel)
				return;
			if (group)
				GroupedColumns.Add(column);
			else
				GroupedColumns.Remove(column);
			if (GroupColMoved != null)
				GroupColMoved(this, new C1GroupColMovedEventArgs(column, destination, move));
		}

		/// <summary>
		/// Positions are top-level indexes in `Columns`, and `to` counts after the removal: moving
		/// 0 to 2 in [A,B,C,D] gives [B,C,A,D].
		/// </summary>
		private void MoveColumn(int from, int to)
		{
			C1BaseColumn column = Columns[from];
			C1ColMovingEventArgs e = new C1ColMovingEventArgs(column, to);
			if (ColMoving != null)
				ColMoving(this, e);
			if (e.Cancel)
				return;
			Columns.RemoveAt(from);
			Columns.Insert(to, column);
			if (ColMoved != null)
				ColMoved(this, new C1ColMovedEventArgs(column, to));
		}

		#endregion

		#region group expand state

		/// <summary>
		/// The client script writes the groups the user opened or closed as "GH0-1=0;GH2-1=1"
		/// (row id = expanded) into the grid's hidden field; the state goes into the group
		/// columns' view state.
		/// </summary>
		bool IPostBackDataHandler.LoadPostData(string postDataKey, NameValueCollection postCollection)
		{
			string state = postCollection[UniqueID + "$EI"];
			if (!string.IsNullOrEmpty(state))
			{
				// Example: `"GH0-1=0;GH2-1=1"` stores GH0-1 as collapsed and GH2-1 as expanded,
				// both in the expand state of level 1.
				foreach (string entry in state.Split(new char[] { ';' }, StringSplitOptions.RemoveEmptyEntries))
				{
					string[] pair = entry.Split('=');
					GroupInfo info = GetGroupLevelInfo(pair[0]);
					if (info != null)
						info.ExpandInfo[pair[0]] = new GroupExpandInfo(pair[1] == "1");
				}
				RequiresDataBinding = true;
			}
			// Returning false means no changed-data event is raised for the grid.
			return false;
		}

		void IPostBackDataHandler.RaisePostDataChangedEvent()
		{
		}

		private void ToggleGroup(string rowId)
		{
			GroupInfo info = GetGroupLevelInfo(rowId);
			if (info != null)
			{
				// A group with no stored state counts as expanded unless its level starts
				// collapsed; the stored value is then flipped.
				bool expanded = info.ExpandInfo.ContainsKey(rowId) ? info.ExpandInfo[rowId].Expanded : info.OutlineMode != OutlineModeEnum.StartCollapsed;
				info.ExpandInfo[rowId] = new GroupExpandInfo(!expanded);
			}
		}

		/// <summary>
		/// A group header's id "GH{n}-{level}" names its level; levels count the grouped columns,
		/// then the other columns with a group position, as GroupRowBuilder numbers them.
		/// </summary>
		private GroupInfo GetGroupLevelInfo(string rowId)
		{
			int level;
			// The level is the number after the dash and counts from 1: `"GH2-1"` maps to the
			// first entry of `GroupLevels`, and levels out of range give null.
			if (!rowId.StartsWith("GH") || !int.TryParse(rowId.Substring(rowId.IndexOf('-') + 1), out level))
				return null;
			List<C1Column> levels = GroupLevels();
			return (level >= 1 && level <= levels.Count) ? levels[level - 1].GroupInfo : null;
		}

		/// <summary>
		/// The group levels in their numbering order: the grouped columns, then the other columns
		/// with a group position, as GroupRowBuilder numbers them.
		/// </summary>
		private List<C1Column> GroupLevels()
		{
			List<C1Column> levels = new List<C1Column>();
			// With generated columns the grouped columns are not counted as levels.
			if (!AutoGenerateColumns)
				for (int i = 0; i < GroupedColumns.Count; i++)
					levels.Add(GroupedColumns[i]);
			IEnumerator<C1BaseColumn> tree = Columns.GetTreeEnumerator();
			while (tree.MoveNext())
			{
				C1Column column = tree.Current as C1Column;
				if (column != null && column.GroupInfoData != null && !column.Grouped && column.GroupInfoData.Position != GroupPositionEnum.None)
					levels.Add(column);
			}
			return levels;
		}

		#endregion

		#region view state

		protected override void TrackViewState()
		{
			base.TrackViewState();
			// Only parts that already exist are told here; the lazy getters start tracking in
			// parts created later.
			foreach (IStateManager state in StateParts(false))
				if (state != null)
					state.TrackViewState();
		}

		private IStateManager[] StateParts(bool create)
		{
			if (create)
				return new IStateManager[] { Columns, HeaderStyle, FooterStyle, ItemStyle, AlternatingItemStyle, SelectedItemStyle, EditItemStyle, PagerStyle };
			return new IStateManager[] { _columns, _headerStyle, _footerStyle, _itemStyle, _alternatingItemStyle, _selectedItemStyle, _editItemStyle, _pagerStyle };
		}

		protected override object SaveViewState()
		{
			IStateManager[] parts = StateParts(false);
			// Layout: [0] base state, [1] columns, [2..7] the six item styles, [8] pager style,
			// [9] data keys. When all of them are null the grid saves nothing.
			object[] state = new object[parts.Length + 2];
			state[0] = base.SaveViewState();
			for (int i = 0; i < parts.Length; i++)
				state[i + 1] = parts[i] != null ? parts[i].SaveViewState() : null;
			state[parts.Length + 1] = _dataKeys.Count > 0 ? _dataKeys : null;
			return C1BaseColumn.AllAreNull(state) ? null : state;
		}

		protected override void LoadViewState(object savedState)
		{
			if (savedState == null)
				return;
			object[] state = (object[])savedState;
			base.LoadViewState(state[0]);
			// Passing true creates every part so it can receive its state. Columns use
			// `RestoreViewState`, which is why the loop starts at 1.
			IStateManager[] parts = StateParts(true);
			if (state[1] != null)
				Columns.RestoreViewState(state[1]);
			for (int i = 1; i < parts.Length; i++)
				if (state[i + 1] != null)
					parts[i].LoadViewState(state[i + 1]);
			if (state[parts.Length + 1] != null)
				_dataKeys = (ArrayList)state[parts.Length + 1];
			// Dropped so grouping is built again from the restored columns.
			_groupedColumns = null;
		}

		#endregion

		#region layout

		/// <summary>
		/// Writes the grid's layout properties to an XML file, one element per property under its
		/// layout part (Styles, Columns, Appearance, Behavior, Sizes).
		/// </summary>
		public void SaveLayout(string fileName)
		{
			XmlDocument document = new XmlDocument();
			XmlElement root = document.CreateElement("C1WebGrid");
			document.AppendChild(root);
			foreach (PropertyDescriptor property in TypeDescriptor.GetProperties(this))
			{
				// Only properties marked with a layout part are written; the element records that
				// part so `LoadLayout` can filter on it.
				LayoutAttribute layout = (LayoutAttribute)property.Attributes[typeof(LayoutAttribute)];
				if (layout == null)
					continue;
				XmlElement element = WriteProperty(root, property, this);
				if (element != null)
					element.SetAttribute("Layout", layout.LayoutType.ToString());
			}
			document.Save(fileName);
		}

		/// <summary>
		/// Reads back the parts of a saved layout that the flags name.
		/// </summary>
		public void LoadLayout(string fileName, LayoutTypeFlags layoutTypes)
		{
			XmlDocument document = new XmlDocument();
			document.Load(fileName);
			PropertyDescriptorCollection properties = TypeDescriptor.GetProperties(this);
			foreach (XmlElement element in document.DocumentElement.ChildNodes)
			{
				// Elements are matched to properties by exact name, and applied only when their
				// part overlaps the requested flags.
				LayoutTypeFlags part = (LayoutTypeFlags)Enum.Parse(typeof(LayoutTypeFlags), element.GetAttribute("Layout"));
				PropertyDescriptor property = properties.Find(element.Name, false);
				if (property != null && (part & layoutTypes) != 0)
					ReadProperty(element, property, this);
			}
			// Grouping is rebuilt from the loaded columns on the next access, and the grid
			// rebinds.
			_groupedColumns = null;
			RequiresDataBinding = true;
		}

		private static XmlElement WriteProperty(XmlElement parent, PropertyDescriptor property, object owner)
		{
			object value = property.GetValue(owner);
			// Writes nothing for null or hidden values. Scalars are also skipped when read-only,
			// not convertible from a string, or equal to their default.
			if (value == null || property.SerializationVisibility == DesignerSerializationVisibility.Hidden)
				return null;
			XmlElement element = parent.OwnerDocument.CreateElement(property.Name);
			if (value is C1ColumnCollection)
			{
				foreach (C1BaseColumn column in (C1ColumnCollection)value)
				{
					if (!InLayout(column))
						continue;
					XmlElement item = parent.OwnerDocument.CreateElement("Column");
					// Each column records its full type name so `ReadProperty` can create the same
					// type from this assembly.
					item.SetAttribute("Type", column.GetType().FullName);
					WriteObject(item, column);
					element.AppendChild(item);
				}
			}
			else if (property.SerializationVisibility == DesignerSerializationVisibility.Content)
			{
				WriteObject(element, value);
			}
			else
			{
				DefaultValueAttribute defaultValue = (DefaultValueAttribute)property.Attributes[typeof(DefaultValueAttribute)];
				if (property.IsReadOnly || !property.Converter.CanConvertFrom(typeof(string)) || (defaultValue != null && object.Equals(defaultValue.Value, value)))
					return null;
				element.InnerText = property.Converter.ConvertToInvariantString(value);
			}
			parent.AppendChild(element);
			return element;
		}

		private static bool InLayout(C1BaseColumn column)
		{
			LayoutAttribute layout = (LayoutAttribute)TypeDescriptor.GetAttributes(column)[typeof(LayoutAttribute)];
			// Columns without a layout attribute are included.
			return layout == null || layout.LayoutType != LayoutTypeFlags.None;
		}

		private static void WriteObject(XmlElement element, object value)
		{
			foreach (PropertyDescriptor property in TypeDescriptor.GetProperties(value))
				WriteProperty(element, property, value);
		}

		private static void ReadProperty(XmlElement element, PropertyDescriptor property, object owner)
		{
			object value = property.GetValue(owner);
			if (value is C1ColumnCollection)
			{
				// Columns kept out of layouts (template columns) stay where they are.
				C1ColumnCollection columns = (C1ColumnCollection)value;
				SortedList<int, C1BaseColumn> kept = new SortedList<int, C1BaseColumn>();
				for (int i = 0; i < columns.Count; i++)
					if (!InLayout(columns[i]))
						kept.Add(i, columns[i]);
				columns.Clear();
				foreach (XmlElement item in element.ChildNodes)
				{
					C1BaseColumn column = (C1BaseColumn)Activator.CreateInstance(typeof(C1WebGrid).Assembly.GetType(item.GetAttribute("Type")));
					columns.Add(column);
					ReadObject(item, column);
				}
				// The list is sorted by old index, so each column returns to its index or the end.
				// Example: kept columns at 1 and 3 with loaded [X,Y] give [X,K1,Y] and then
				// [X,K1,Y,K3].
				foreach (KeyValuePair<int, C1BaseColumn> column in kept)
					columns.Insert(Math.Min(column.Key, columns.Count), column.Value);
			}
			else if (property.SerializationVisibility == DesignerSerializationVisibility.Content)
			{
				ReadObject(element, value);
			}
			else
			{
				// The reverse of `ConvertToInvariantString` in `WriteProperty`, so values
				// round-trip independent of culture.
				property.SetValue(owner, property.Converter.ConvertFromInvariantString(element.InnerText));
			}
		}

		private static void ReadObject(XmlElement element, object value)
		{
			PropertyDescriptorCollection properties = TypeDescriptor.GetProperties(value);
			foreach (XmlElement child in element.ChildNodes)
			{
				PropertyDescriptor property = properties.Find(child.Name, false);
				if (property != null)
					ReadProperty(child, property, value);
			}
		}

		#endregion
	}
}
