namespace C1.Web.C1WebGrid
{
    //Contains info about cell position
    internal class CellSpan
    {
        /// <summary>
        /// Row and column bounds are both inclusive.
        /// </summary>
        internal int StartRow;
        internal int StartColumn;
        internal int EndRow;
        internal int EndColumn;
        public CellSpan(int ini, int column)
        {
            StartRow = EndRow = ini;
            this.StartColumn = this.EndColumn = column;
        }
        public CellSpan(int iniRow, int iniColumn, int finRow, int finColumn)
        {
            StartRow = iniRow;
            this.StartColumn = iniColumn;
            EndRow = finRow;
            EndColumn = finColumn;
        }
        /// <summary>
        /// Returns true if this represents a cell. In other cases (multiple cells) return false.
        /// </summary>
        public bool IsSingleCell()
        {
            return StartRow == EndRow && this.StartColumn == EndColumn;
        }
    }
}
