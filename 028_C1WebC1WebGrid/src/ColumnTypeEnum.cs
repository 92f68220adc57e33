namespace C1.Web.C1WebGrid
{
    /// <summary>
    /// The client column "Type": -1 for a plain column, 2 and 3 for bands.
    /// </summary>
    internal enum ColumnTypeEnum
    {
        Normal = 1
    }
}
