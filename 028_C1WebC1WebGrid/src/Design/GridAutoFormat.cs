/*
 * Represents one auto-format preset read from a row of the designer's format table and applies it
 * to a grid. The constructor names the preset from the row's SchemaName, and Load copies each
 * style column into a private field. Apply later pushes these fields onto the grid, resetting each
 * sub-style before setting its colors and font flags. Integer fields are cast to the matching web
 * control enums, and font fields are bit sets decoded by ApplyFontInfoValues through TestFlag.
 */
using System;
using System.ComponentModel;
using System.Data;
using System.Drawing;
using System.Globalization;
using System.Web.UI;
using System.Web.UI.Design;
using System.Web.UI.WebControls;
using System.Web.UI.Design.WebControls;
using C1.Util.Localization;

namespace C1.Web.C1WebGrid.Design
{
	internal sealed class GridAutoFormat : DesignerAutoFormat
	{
		/// <summary>
		/// Colors and border width stay strings until Apply parses them with
		/// ColorTranslator.FromHtml and Unit.
		/// </summary>
		private string BackColor;
		private string BorderColor;
		private int BorderStyle;
		private string BorderWidth;
		private int CellPadding;
		private int CellSpacing;
		private string ForeColor;
		private int GridLines;

		private string AlternatingItemBackColor;
		private string AlternatingItemForeColor;
		private int AlternatingItemFont;

		private string FooterBackColor;
		private string FooterForeColor;
		private int FooterFont;

		private string HeaderBackColor;
		private string HeaderForeColor;
		private int HeaderFont;

		private string ItemBackColor;
		private string ItemForeColor;
		private int ItemFont;

		private string PagerBackColor;
		private string PagerForeColor;
		private int PagerFont;
		private int PagerHorizontalAlign;

		private string SelectedItemBackColor;
		private string SelectedItemForeColor;
		private int SelectedItemFont;

		/// <summary>
		/// SchemaName is localized before it is used as the preset's display name.
		/// </summary>
		public GridAutoFormat(DataRow row): base( LocalizationHelper.GetString(row["SchemaName"].ToString()))
		{
			this.Load(row);
			base.Style.Width = new Unit(260);
			base.Style.Width = new Unit(240);
		}

		public override void Apply(Control control)
		{
			C1WebGrid grid = control as C1WebGrid;
			if (grid != null)
			{
				grid.BackColor = ColorTranslator.FromHtml(BackColor);
				grid.BorderColor = ColorTranslator.FromHtml(BorderColor);
				grid.BorderStyle = (System.Web.UI.WebControls.BorderStyle) this.BorderStyle;
				grid.BorderWidth = new Unit(this.BorderWidth);
				grid.CellPadding = this.CellPadding;
				grid.CellSpacing = this.CellSpacing;
				grid.ForeColor = ColorTranslator.FromHtml(ForeColor);
				grid.GridLines = (System.Web.UI.WebControls.GridLines) GridLines;
				// Each sub-style is reset before assignment, so settings left by a previously
				// applied format do not carry over into properties this preset does not set.
				grid.AlternatingItemStyle.Reset();
				grid.AlternatingItemStyle.BackColor = ColorTranslator.FromHtml(AlternatingItemBackColor);
				grid.AlternatingItemStyle.ForeColor = ColorTranslator.FromHtml(this.AlternatingItemForeColor);
				ApplyFontInfoValues(grid.AlternatingItemStyle.Font, (DesignFlags) this.AlternatingItemFont);
				grid.FooterStyle.Reset();
				grid.FooterStyle.BackColor = ColorTranslator.FromHtml(this.FooterBackColor);
				grid.FooterStyle.ForeColor = ColorTranslator.FromHtml(this.FooterForeColor);
				ApplyFontInfoValues(grid.FooterStyle.Font, (DesignFlags) this.FooterFont);
				grid.HeaderStyle.Reset();
				grid.HeaderStyle.BackColor = ColorTranslator.FromHtml(this.HeaderBackColor);
				grid.HeaderStyle.ForeColor = ColorTranslator.FromHtml(this.HeaderForeColor);
				ApplyFontInfoValues(grid.HeaderStyle.Font, (DesignFlags) this.HeaderFont);
				grid.ItemStyle.Reset();
				grid.ItemStyle.BackColor = ColorTranslator.FromHtml(this.ItemBackColor);
				grid.ItemStyle.ForeColor = ColorTranslator.FromHtml(this.ItemForeColor);
				ApplyFontInfoValues(grid.ItemStyle.Font, (DesignFlags) this.ItemFont);
				grid.PagerStyle.Reset();
				grid.PagerStyle.BackColor = ColorTranslator.FromHtml(this.PagerBackColor);
				grid.PagerStyle.ForeColor = ColorTranslator.FromHtml(this.PagerForeColor);
				ApplyFontInfoValues(grid.PagerStyle.Font, (DesignFlags) this.PagerFont);
				// Integers map to HorizontalAlign by value, so the table stores enum numbers
				// rather than names.
				grid.PagerStyle.HorizontalAlign = (HorizontalAlign) this.PagerHorizontalAlign;
				grid.SelectedItemStyle.Reset();
				grid.SelectedItemStyle.BackColor = ColorTranslator.FromHtml(this.SelectedItemBackColor);
				grid.SelectedItemStyle.ForeColor = ColorTranslator.FromHtml(SelectedItemForeColor);
				ApplyFontInfoValues(grid.SelectedItemStyle.Font, (DesignFlags) this.SelectedItemFont);
			}
		}

		public override Control GetPreviewControl(Control control)
		{
			return base.GetPreviewControl(control);
		}

        /// <summary>
        /// Example: for a Value holding Bold and Italic, testing Italic gives true and testing
        /// Underline gives false.
        /// </summary>
        internal static bool TestFlag(DesignFlags Value, DesignFlags Flag)
        {
            return ((Value & Flag) != 0);
        }

        /// <summary>
        /// Clears Flag when UseFlag is false and sets it otherwise. For a Value holding Bold and
        /// Italic, SetFlag(Value, Italic, false) leaves only Bold.
        /// </summary>
        internal static DesignFlags SetFlag(DesignFlags Value, DesignFlags Flag, bool UseFlag)
        {
            if (!UseFlag)
            {
                return (Value & ~Flag);
            }
            return (Value | Flag);
        }

		private void Load(DataRow row)
		{
			this.BackColor = this.ReadString("BackColor", row);
			this.BorderColor = this.ReadString("BorderColor", row);
			this.BorderStyle = this.ReadInt32("BorderStyle", row, 0);
			this.BorderWidth = this.ReadString("BorderWidth", row);
			// CellPadding defaults to -1 when its cell is null, while the other integers default
			// to 0.
			this.CellPadding = this.ReadInt32("CellPadding", row, -1);
			this.CellSpacing = this.ReadInt32("CellSpacing", row, 0);
			this.ForeColor = this.ReadString("ForeColor", row);
			this.GridLines = this.ReadInt32("GridLines", row, 0);

			// The table's columns for alternating and selected items use the Alternate and
			// Selected prefixes rather than the field names.
			this.AlternatingItemBackColor = this.ReadString("AlternateBackColor", row);
			this.AlternatingItemForeColor = this.ReadString("AlternateForeColor", row);
			this.AlternatingItemFont = this.ReadInt32("AlternateFont", row, 0);

			this.FooterBackColor = this.ReadString("FooterBackColor", row);
			this.FooterForeColor = this.ReadString("FooterForeColor", row);
			this.FooterFont = this.ReadInt32("FooterFont", row, 0);

			this.HeaderBackColor = this.ReadString("HeaderBackColor", row);
			this.HeaderForeColor = this.ReadString("HeaderForeColor", row);
			this.HeaderFont = this.ReadInt32("HeaderFont", row, 0);

			this.ItemBackColor = this.ReadString("ItemBackColor", row);
			this.ItemForeColor = this.ReadString("ItemForeColor", row);
			this.ItemFont = this.ReadInt32("ItemFont", row, 0);

			this.PagerBackColor = this.ReadString("PagerBackColor", row);
			this.PagerForeColor = this.ReadString("PagerForeColor", row);
			this.PagerFont = this.ReadInt32("PagerFont", row, 0);
			this.PagerHorizontalAlign = this.ReadInt32("PagerHorizontalAlign", row, 0);

			this.SelectedItemBackColor = this.ReadString("SelectedBackColor", row);
			this.SelectedItemForeColor = this.ReadString("SelectedForeColor", row);
			this.SelectedItemFont = this.ReadInt32("SelectedFont", row, 0);
		}

		private int ReadInt32(string column, DataRow row, int DefaultValue)
		{
			// A column absent from the table makes the indexer throw; only null and DBNull fall
			// back to the default. Text that is not an integer makes int.Parse throw.
			object value = row[column];
			if ((value != null) && (value != DBNull.Value))
				return int.Parse(value.ToString(), CultureInfo.InvariantCulture);

			return DefaultValue;
		}

		private string ReadString(string column, DataRow row)
		{
			// Null and DBNull both become empty strings, so Apply always receives a string.
			object value = row[column];
			if ((value == null) || (value == DBNull.Value))
				return string.Empty;

			return value.ToString();
		}

		/// <summary>
		/// A property is assigned only when it differs from the flag's value.
		/// </summary>
		private void ApplyFontInfoValues(FontInfo fontInfo, DesignFlags fontInfoValues)
		{
			// Only Bold, Italic, Overline, Strikeout and Underline are touched; font name and size
			// keep what Reset left. Example: a HeaderFont holding only Bold makes the header bold
			// and clears the other four.
			bool isSet = TestFlag(fontInfoValues, DesignFlags.Bold);
			if (fontInfo.Bold != isSet)
				fontInfo.Bold = isSet;

			isSet = TestFlag(fontInfoValues, DesignFlags.Italic);
			if (fontInfo.Italic != isSet)
				fontInfo.Italic = isSet;

			isSet = TestFlag(fontInfoValues, DesignFlags.Overline);
			if (fontInfo.Overline != isSet)
				fontInfo.Overline = isSet;

			isSet = TestFlag(fontInfoValues, DesignFlags.Strikeout);
			if (fontInfo.Strikeout != isSet)
				fontInfo.Strikeout = isSet;

			isSet = TestFlag(fontInfoValues, DesignFlags.Underline);
			if (fontInfo.Underline != isSet)
				fontInfo.Underline = isSet;
		}
    }
}
