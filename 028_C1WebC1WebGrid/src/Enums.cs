/*
 * Declares the public enumerations and event-handler delegates of the grid's API, plus two
 * internal helpers. AggregateStats computes the numeric aggregates, GroupExpandHelper reads group
 * positions and outline modes, and RowMergeHelper reads row merge modes and item types.
 */
using System.ComponentModel;
using System.Drawing.Design;

namespace C1.Web.C1WebGrid
{
    /// <summary>
    /// AggregateStats.GetValue handles Count through VarPop; None, Custom and Percent fall to its
    /// default of 0, and GroupExpandHelper gives Percent columns their own copies of group ranges.
    /// </summary>
    public enum AggregateEnum
    {
        None = 0,
        Count = 1,
        Sum = 2,
        Average = 3,
        Min = 4,
        Max = 5,
        Std = 6,
        StdPop = 7,
        Var = 8,
        VarPop = 9,
        Custom = 10,
        Percent = 11
    }

    public delegate void C1CancelCommandEventHandler(object sender, C1CancelCommandEventArgs e);
    public delegate void C1ColMovedEventHandler(object sender, C1ColMovedEventArgs e);
    public delegate void C1ColMovingEventHandler(object sender, C1ColMovingEventArgs e);
    public delegate void C1CommandEventHandler(object sender, C1CommandEventArgs e);
    public delegate void C1DeletedCommandEventHandler(object sender, C1DeletedCommandEventArgs e);
    public delegate void C1DeletingCommandEventHandler(object sender, C1DeletingCommandEventArgs e);
    public delegate void C1GroupAggregateEventHandler(object sender, C1GroupTextEventArgs e);
    public delegate void C1GroupColMovedEventHandler(object sender, C1GroupColMovedEventArgs e);
    public delegate void C1GroupColMovingEventHandler(object sender, C1GroupColMovingEventArgs e);
    public delegate void C1GroupTextEventHandler(object sender, C1GroupTextEventArgs e);
    public delegate void C1ItemEventHandler(object sender, C1ItemEventArgs e);

    /// <summary>
    /// RowMergeHelper treats only Item, AlternatingItem, SelectedItem and EditItem as data rows;
    /// every other type breaks a merged span.
    /// </summary>
    public enum C1ListItemType
    {
        AlternatingItem = 0,
        EditItem = 1,
        Footer = 2,
        Header = 3,
        Item = 4,
        Pager = 5,
        SelectedItem = 6,
        Separator = 7,
        GroupHeader = 8,
        GroupFooter = 9,
        GroupColumn = 10,
        GroupArea = 11
    }

    public delegate void C1PageChangingEventHandler(object sender, C1PageChangingEventArgs e);

    public enum C1ScrollBarStyle
    {
        None = 0,
        Always = 1,
        Automatic = 2
    }

    public delegate void C1SelectedIndexChangingHandler(object sender, C1SelectedIndexChangingEventArgs e);

    public enum C1SortDirection
    {
        NotSet = 0,
        Ascending = 1,
        Descending = 2
    }

    public delegate void C1SortingCommandEventHandler(object sender, C1SortingCommandEventArgs e);
    public delegate void C1UpdatedEventHandler(object sender, C1UpdatedEventArgs e);
    public delegate void C1UpdatingEventHandler(object sender, C1UpdatingEventArgs e);

    /// <summary>
    /// These are bit flags; All is 127, the OR of the seven options 1 through 64.
    /// </summary>
    [Editor(typeof(C1.Web.C1WebGrid.Design.FlagsUITypeEditor), typeof(UITypeEditor))]
    [System.Flags]
    public enum CallbackOptionsEnum
    {
        None = 0,
        ColMove = 1,
        Editing = 2,
        Expanding = 4,
        Paging = 8,
        Selection = 16,
        Sorting = 32,
        VirtualScrolling = 64,
        All = 127
    }

    public enum GroupMoveEnum
    {
        InGroup = 0,
        ToGroup = 1,
        FromGroup = 2
    }

    /// <summary>
    /// In GroupExpandHelper, HeaderAndFooter adds two rows to a group's range, Header or Footer
    /// adds one, and None adds none.
    /// </summary>
    public enum GroupPositionEnum
    {
        None = 0,
        Header = 1,
        Footer = 2,
        HeaderAndFooter = 3
    }

    /// <summary>
    /// StartExpanded makes newly created group entries start expanded; any other value starts them
    /// collapsed.
    /// </summary>
    public enum OutlineModeEnum
    {
        None = 0,
        StartCollapsed = 1,
        StartExpanded = 2
    }

    /// <summary>
    /// Free merges equal adjacent cells on text alone; Restricted also keeps each merge inside the
    /// span the column to its left would form.
    /// </summary>
    public enum RowMergeEnum
    {
        None = 0,
        Free = 1,
        Restricted = 2
    }

    internal interface IGridComponent
    {
        IGridComponent Parent { get; }
    }

    internal enum GridOptionSet
    {
        Declared = 0,
        Generated = 1
    }
}
