// Stand-in for ComponentOne's C1FlexGrid (C1.Win.C1FlexGrid), which no registry serves: the members
// that parts 014, 017 and 018 call, on Mono's WinForms. Rows and columns are numbered as the grid numbers
// them: the fixed (header) rows and columns come first and count in Rows.Count / Cols.Count.
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Drawing;
using System.Globalization;
using System.Windows.Forms;

namespace C1.Win.C1FlexGrid
{
    public enum AllowDraggingEnum { None, Columns }
    public enum AllowResizingEnum { None, Columns }
    public enum AllowSortingEnum { None, SingleColumn }
    public enum AutoSearchEnum { None, FromCursor }
    public enum FocusRectEnum { None, Light }
    public enum HighLightEnum { Never, Always }
    public enum KeyActionEnum { None, MoveDown }
    public enum SelectionModeEnum { Default, Cell, Row, ListBox }

    public class CellStyle
    {
        public string Name;
        public Color BackColor = Color.Empty;
        public Color ForeColor = Color.Empty;
        public CellStyle(string name) { Name = name; }
    }

    /// <summary>Named styles; the designer's definition reads "Name{BackColor:x;ForeColor:y;...}" joined by tabs.</summary>
    public class CellStyleCollection
    {
        private readonly Dictionary<string, CellStyle> styles = new Dictionary<string, CellStyle>(StringComparer.OrdinalIgnoreCase);

        public CellStyleCollection() : this("") { }

        public CellStyleCollection(string definition)
        {
            // Only Normal, Fixed and Highlight are created in this stub. The real collection also
            // holds other built-in styles such as Alternate, Focus and Editor, and asking this
            // indexer for one of those throws KeyNotFoundException.
            Add("Normal");
            Add("Fixed").BackColor = SystemColors.Control;
            Add("Highlight").BackColor = SystemColors.Highlight;
            this["Highlight"].ForeColor = SystemColors.HighlightText;
            foreach (string entry in definition.Split('\t'))
            {
                int open = entry.IndexOf('{');
                if (open <= 0) continue;
                CellStyle style = Add(entry.Substring(0, open).Trim());
                foreach (string item in entry.Substring(open + 1).TrimEnd('}').Split(';'))
                {
                    string[] kv = item.Split(new[] { ':' }, 2);
                    if (kv.Length < 2) continue;
                    // Only BackColor and ForeColor are read, by color name, and every other
                    // element of a definition is dropped. The real style definition also carries
                    // fonts, alignment, borders and more, which this CellStyle has no place for.
                    if (kv[0] == "BackColor") style.BackColor = Color.FromName(kv[1]);
                    if (kv[0] == "ForeColor") style.ForeColor = Color.FromName(kv[1]);
                }
            }
        }

        public CellStyle Add(string name)
        {
            CellStyle style;
            if (!styles.TryGetValue(name, out style)) styles[name] = style = new CellStyle(name);
            return style;
        }

        public CellStyle this[string name] { get { return styles[name]; } }
    }

    public class Row
    {
        internal readonly List<object> Data = new List<object>();
        internal readonly List<CellStyle> Styles = new List<CellStyle>();
        public bool Visible = true;
        public bool Selected;
    }

    public class Column
    {
        public bool Visible = true;
        public int Width = -1;
        public string Format = "";
        public string Name = "";
    }

    public class RowCollection
    {
        internal readonly List<Row> Items = new List<Row>();
        private readonly C1FlexGrid grid;
        private int fixedCount = 1;
        internal RowCollection(C1FlexGrid owner) { grid = owner; DefaultSize = 17; }

        public int DefaultSize { get; set; }
        public int Fixed { get { return fixedCount; } set { fixedCount = value; grid.Changed(); } }
        public Row this[int index] { get { return Items[index]; } }

        public int Count
        {
            get { return Items.Count; }
            set
            {
                while (Items.Count > value) Items.RemoveAt(Items.Count - 1);
                while (Items.Count < value) Items.Add(new Row());
                grid.Changed();
            }
        }

        public Row Add()
        {
            Count = Count + 1;
            return Items[Items.Count - 1];
        }
    }

    public class ColumnCollection
    {
        internal readonly List<Column> Items = new List<Column>();
        private readonly C1FlexGrid grid;
        private int fixedCount = 1;
        internal ColumnCollection(C1FlexGrid owner) { grid = owner; DefaultSize = 85; }

        public int DefaultSize { get; set; }
        public int Fixed { get { return fixedCount; } set { fixedCount = value; grid.Changed(); } }
        public Column this[int index] { get { return Items[index]; } }

        public int Count
        {
            get { return Items.Count; }
            set
            {
                while (Items.Count > value) Items.RemoveAt(Items.Count - 1);
                while (Items.Count < value) Items.Add(new Column());
                grid.Changed();
            }
        }
    }

    /// <summary>A block of cells from (r1, c1) to (r2, c2); setting Style styles each of them.</summary>
    public class CellRange
    {
        public int r1, c1, r2, c2;
        private readonly C1FlexGrid grid;
        internal CellRange(C1FlexGrid owner, int row1, int col1, int row2, int col2)
        {
            grid = owner; r1 = row1; c1 = col1; r2 = row2; c2 = col2;
        }

        public CellStyle Style
        {
            get { return grid.GetStyle(r1, c1); }
            set
            {
                for (int r = Math.Min(r1, r2); r <= Math.Max(r1, r2); r++)
                    for (int c = Math.Min(c1, c2); c <= Math.Max(c1, c2); c++)
                        grid.SetStyle(r, c, value);
                grid.Invalidate();
            }
        }
    }

    public class RangeEventArgs : EventArgs
    {
        public CellRange OldRange, NewRange;
        public RangeEventArgs(CellRange oldRange, CellRange newRange) { OldRange = oldRange; NewRange = newRange; }
    }

    public delegate void RangeEventHandler(object sender, RangeEventArgs e);

    public class RowColEventArgs : EventArgs
    {
        public int Row, Col;
        public RowColEventArgs(int row, int col) { Row = row; Col = col; }
    }

    public class C1FlexGrid : ScrollableControl, ISupportInitialize
    {
        private readonly RowCollection rows;
        private readonly ColumnCollection cols;
        private CellStyleCollection styles = new CellStyleCollection();
        private object dataSource;
        private bool redraw = true;
        private int row = -1, col = -1;

        public C1FlexGrid()
        {
            rows = new RowCollection(this);
            cols = new ColumnCollection(this);
            rows.Count = 50;
            cols.Count = 10;
            AllowEditing = true;
            HighLight = HighLightEnum.Always;
            SelectionMode = SelectionModeEnum.Default;
            AutoScroll = true;
            BackColor = SystemColors.Window;
            SetStyle(ControlStyles.Selectable | ControlStyles.OptimizedDoubleBuffer | ControlStyles.ResizeRedraw | ControlStyles.AllPaintingInWmPaint, true);
            TabStop = true;
        }

        public event EventHandler SelChange;
        public event EventHandler EnterCell;
        public event RangeEventHandler AfterSelChange;

        /// <summary>
        /// AllowDragging, AllowEditing, AllowResizing, AllowSorting, AutoSearch, FocusRect and
        /// KeyActionEnter are only stored, and nothing in this stub reads them. The real grid acts
        /// on each one: for example, it edits cells, sorts on header clicks, and resizes or drags
        /// columns.
        /// </summary>
        public AllowDraggingEnum AllowDragging { get; set; }
        public bool AllowEditing { get; set; }
        public AllowResizingEnum AllowResizing { get; set; }
        public AllowSortingEnum AllowSorting { get; set; }
        public AutoSearchEnum AutoSearch { get; set; }
        public FocusRectEnum FocusRect { get; set; }
        public HighLightEnum HighLight { get; set; }
        public KeyActionEnum KeyActionEnter { get; set; }
        public SelectionModeEnum SelectionMode { get; set; }

        public RowCollection Rows { get { return rows; } }
        public ColumnCollection Cols { get { return cols; } }
        public CellStyleCollection Styles { get { return styles; } set { styles = value; Invalidate(); } }
        public bool Redraw { get { return redraw; } set { redraw = value; if (value) Changed(); } }

        /// <summary>"count,fixed,…,default width,Columns:…" as the designer writes it.</summary>
        public string ColumnInfo
        {
            get { return string.Format("{0},{1},0,0,0,{2},Columns:", cols.Count, cols.Fixed, cols.DefaultSize); }
            set
            {
                string[] parts = value.Split(',');
                cols.Count = int.Parse(parts[0]);
                cols.Fixed = int.Parse(parts[1]);
                if (parts.Length > 5) cols.DefaultSize = int.Parse(parts[5]);
            }
        }

        public object this[int r, int c]
        {
            get { Row item = rows[r]; CheckCol(c); return c < item.Data.Count ? item.Data[c] : null; }
            set
            {
                Row item = rows[r];
                CheckCol(c);
                while (item.Data.Count <= c) item.Data.Add(null);
                item.Data[c] = value;
                Changed();
            }
        }

        public int Row { get { return row; } set { Select(value, col < 0 ? cols.Fixed : col); } }
        public int Col { get { return col; } set { Select(row < 0 ? rows.Fixed : row, value); } }

        /// <summary>A DataTable (or DataView) fills the grid: column names in the fixed row, one row per record.</summary>
        public object DataSource
        {
            get { return dataSource; }
            set
            {
                // The records are copied into the cells once, and a DataView is first turned into
                // a separate table with ToTable. The real grid stays bound to its source, so grid
                // edits reach the data and later data changes show in the grid; neither happens in
                // this stub.
                dataSource = value;
                DataTable table = value as DataTable;
                if (value is DataView) table = ((DataView)value).ToTable();
                Row = -1;
                rows.Count = rows.Fixed;
                if (table == null) { Changed(); return; }
                cols.Count = cols.Fixed + table.Columns.Count;
                for (int c = 0; c < table.Columns.Count; c++)
                {
                    cols[cols.Fixed + c].Name = table.Columns[c].ColumnName;
                    if (rows.Fixed > 0) this[0, cols.Fixed + c] = table.Columns[c].ColumnName;
                }
                foreach (DataRow record in table.Rows)
                {
                    rows.Add();
                    int r = rows.Count - 1;
                    for (int c = 0; c < table.Columns.Count; c++)
                        this[r, cols.Fixed + c] = record[c] is DBNull ? null : record[c];
                }
                if (rows.Count > rows.Fixed) Select(rows.Fixed, cols.Fixed);
                Changed();
            }
        }

        public CellRange GetCellRange(int r, int c) { return new CellRange(this, r, c, r, c); }
        public CellRange GetCellRange(int r1, int c1, int r2, int c2) { return new CellRange(this, r1, c1, r2, c2); }

        /// <summary>Empties every cell and drops the cell styles; the row and column counts stay.</summary>
        public void Clear()
        {
            foreach (Row item in rows.Items) { item.Data.Clear(); item.Styles.Clear(); }
            Changed();
        }

        public void AutoSizeCols()
        {
            using (Graphics g = CreateGraphics())
                for (int c = 0; c < cols.Count; c++)
                {
                    int width = 8;
                    for (int r = 0; r < rows.Count; r++)
                        width = Math.Max(width, TextRenderer.MeasureText(g, CellText(r, c), Font).Width + 6);
                    cols[c].Width = width;
                }
            Changed();
        }

        /// <summary>Moves the cursor to (r, c) and raises the selection events when it moves.</summary>
        public void Select(int r, int c)
        {
            if (r == row && c == col) return;
            CellRange old = new CellRange(this, row, col, row, col);
            row = r;
            col = c;
            if (SelectionMode != SelectionModeEnum.ListBox || (ModifierKeys & Keys.Control) == 0)
                foreach (Row item in rows.Items) item.Selected = false;
            if (r >= 0 && r < rows.Count) rows[r].Selected = !(SelectionMode == SelectionModeEnum.ListBox && (ModifierKeys & Keys.Control) != 0 && rows[r].Selected);
            Invalidate();
            if (SelChange != null) SelChange(this, EventArgs.Empty);
            if (AfterSelChange != null) AfterSelChange(this, new RangeEventArgs(old, new CellRange(this, r, c, r, c)));
            if (EnterCell != null) EnterCell(this, EventArgs.Empty);
        }

        public void BeginInit() { }
        public void EndInit() { Changed(); }

        internal CellStyle GetStyle(int r, int c)
        {
            Row item = rows[r];
            return c < item.Styles.Count && item.Styles[c] != null ? item.Styles[c] : null;
        }

        internal void SetStyle(int r, int c, CellStyle style)
        {
            Row item = rows[r];
            while (item.Styles.Count <= c) item.Styles.Add(null);
            item.Styles[c] = style;
        }

        internal void Changed()
        {
            if (!redraw || cols == null) return;
            int width = 0, height = 0;
            for (int c = 0; c < cols.Count; c++) width += ColWidth(c);
            for (int r = 0; r < rows.Count; r++) height += RowHeight(r);
            AutoScrollMinSize = new Size(width, height);
            PerformLayout();
            Invalidate();
        }

        private void CheckCol(int c)
        {
            if (c < 0 || c >= cols.Count) throw new IndexOutOfRangeException("Invalid column index: " + c);
        }

        private int ColWidth(int c) { return cols[c].Visible ? (cols[c].Width < 0 ? cols.DefaultSize : cols[c].Width) : 0; }
        private int RowHeight(int r) { return rows[r].Visible ? rows.DefaultSize : 0; }

        private string CellText(int r, int c)
        {
            object value = c < rows[r].Data.Count ? rows[r].Data[c] : null;
            IFormattable formattable = value as IFormattable;
            if (formattable != null && r >= rows.Fixed && cols[c].Format.Length > 0)
                return formattable.ToString(cols[c].Format, CultureInfo.CurrentCulture);
            return Convert.ToString(value, CultureInfo.CurrentCulture);
        }

        // Where each row or column starts on screen: the fixed ones stay put, the others scroll.
        private int[] Positions(bool isCol)
        {
            int count = isCol ? cols.Count : rows.Count, fixedCount = isCol ? cols.Fixed : rows.Fixed;
            int[] pos = new int[count];
            for (int i = 0, at = 0; i < count; at += Size(isCol, i), i++)
                pos[i] = at + (i < fixedCount ? 0 : (isCol ? AutoScrollPosition.X : AutoScrollPosition.Y));
            return pos;
        }

        private int Size(bool isCol, int i) { return isCol ? ColWidth(i) : RowHeight(i); }

        // The row or column under a point, fixed ones first; -1 where there is none.
        private int Find(bool isCol, int at)
        {
            int[] pos = Positions(isCol);
            int fixedCount = Math.Min(isCol ? cols.Fixed : rows.Fixed, pos.Length);
            for (int i = 0; i < fixedCount; i++)
                if (at >= pos[i] && at < pos[i] + Size(isCol, i)) return i;
            for (int i = fixedCount; i < pos.Length; i++)
                if (at >= pos[i] && at < pos[i] + Size(isCol, i)) return i;
            return -1;
        }

        protected override void OnPaint(PaintEventArgs e)
        {
            base.OnPaint(e);
            if (!redraw) return;
            int[] left = Positions(true), top = Positions(false);
            // the scrolling cells first, then the fixed ones over them
            for (int pass = 0; pass < 2; pass++)
                for (int r = 0; r < rows.Count; r++)
                    for (int c = 0; c < cols.Count && top[r] < ClientSize.Height && top[r] + RowHeight(r) > 0; c++)
                    {
                        bool isFixed = r < rows.Fixed || c < cols.Fixed;
                        if (isFixed != (pass == 1) || RowHeight(r) == 0 || ColWidth(c) == 0) continue;
                        Rectangle cell = new Rectangle(left[c], top[r], ColWidth(c), RowHeight(r));
                        if (!cell.IntersectsWith(e.ClipRectangle)) continue;
                        CellStyle style = GetStyle(r, c) ?? styles[isFixed ? "Fixed" : "Normal"];
                        bool highlight = !isFixed && HighLight != HighLightEnum.Never && rows[r].Selected
                            && (SelectionMode == SelectionModeEnum.Row || SelectionMode == SelectionModeEnum.ListBox || c == col);
                        if (highlight) style = styles["Highlight"];
                        Color back = style.BackColor.IsEmpty ? BackColor : style.BackColor;
                        using (Brush brush = new SolidBrush(back)) e.Graphics.FillRectangle(brush, cell);
                        e.Graphics.DrawRectangle(SystemPens.ControlDark, cell.X, cell.Y, cell.Width - 1, cell.Height - 1);
                        TextRenderer.DrawText(e.Graphics, CellText(r, c), Font, cell, style.ForeColor.IsEmpty ? ForeColor : style.ForeColor,
                            TextFormatFlags.VerticalCenter | TextFormatFlags.Left | TextFormatFlags.EndEllipsis);
                    }
        }

        protected override void OnMouseDown(MouseEventArgs e)
        {
            Focus();
            int r = Find(false, e.Y), c = Find(true, e.X);
            if (r >= rows.Fixed && c >= 0) Select(r, Math.Max(c, cols.Fixed));
            base.OnMouseDown(e);
        }

        protected override bool IsInputKey(Keys keyData)
        {
            return keyData == Keys.Up || keyData == Keys.Down || keyData == Keys.Left || keyData == Keys.Right || base.IsInputKey(keyData);
        }

        protected override void OnKeyDown(KeyEventArgs e)
        {
            // Only the four arrow keys move the cursor in this stub, and typing never starts an
            // edit. The real grid also handles keys such as Page Up, Page Down, Home, End and Tab.
            if (e.KeyCode == Keys.Up && row > rows.Fixed) Select(row - 1, col);
            if (e.KeyCode == Keys.Down && row < rows.Count - 1) Select(Math.Max(row + 1, rows.Fixed), Math.Max(col, cols.Fixed));
            if (e.KeyCode == Keys.Left && col > cols.Fixed) Select(row, col - 1);
            if (e.KeyCode == Keys.Right && col < cols.Count - 1) Select(row, col + 1);
            base.OnKeyDown(e);
        }
    }
}
