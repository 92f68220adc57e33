/*
 * Table cells tied to a column. When a cell or its column has a width or height, the cell wraps
 * its content in an inner div with overflow hidden that carries the size. HeaderCell renders the
 * same way as a th. TempHeaderCell is a placeholder header cell that contains only "&nbsp;".
 */
#pragma warning disable 1591

namespace C1.Web.C1WebGrid
{
	using System;
	using System.ComponentModel;
	using System.Web.UI;
	using System.Web.UI.WebControls;

	[
		ToolboxItem(false)
	]
	internal class ColumnCell : TableCell
	{
		private C1BaseColumn _column;

		public ColumnCell()
			: this(null)
		{
			// default constructor.
		}

		bool _hasInteriorDiv = false;
		private string DivFinalHeight = String.Empty;
		private string DivFinalWidth = String.Empty;

		public ColumnCell(C1BaseColumn column)
		{
			_column = column;
		}

		public C1BaseColumn GetColumn()
		{
			return _column;
		}

		protected override void Render(HtmlTextWriter writer)
		{
			writer.Indent = 0;
			// The decision is made before base.Render because RenderBeginTag and RenderEndTag read
			// _hasInteriorDiv. The cell's own size is cleared so that only the div carries it. A
			// percentage height becomes 100%; any other height is kept as written, for example
			// "20px".
			_hasInteriorDiv = (this.Width != Unit.Empty || this.Height != Unit.Empty);
			if (_hasInteriorDiv)
			{
				this.DivFinalWidth = "100%";
				this.DivFinalHeight = this.Height.Type == UnitType.Percentage ? "100%" : this.Height.ToString();
				this.Width = Unit.Empty;
				this.Height = Unit.Empty;
			}
			else
			{
				// this is a weird hack for TD - DIV non-compliance
				if (_column != null && _column.Width != Unit.Empty)
				{
					// A cell with no size of its own still gets a full-width div when its column
					// has a width.
					this._hasInteriorDiv = true;
					this.DivFinalWidth = "100%";
				}
			}
			base.Render(writer);
		}

		public override void RenderBeginTag(HtmlTextWriter writer)
		{
			base.RenderBeginTag(writer);
			if (_hasInteriorDiv)
			{
				if (DivFinalWidth.Length > 0)
					writer.AddStyleAttribute(HtmlTextWriterStyle.Width, DivFinalWidth);
				if (DivFinalHeight.Length > 0)
					writer.AddStyleAttribute(HtmlTextWriterStyle.Height, DivFinalHeight);
				writer.AddStyleAttribute(HtmlTextWriterStyle.Overflow, "hidden");
				writer.RenderBeginTag(HtmlTextWriterTag.Div);
			}
		}

		public override void RenderEndTag(HtmlTextWriter writer)
		{
			// The div is closed before the cell tag, mirroring the order used in RenderBeginTag.
			if (_hasInteriorDiv)
				writer.RenderEndTag();
			base.RenderEndTag(writer);
		}
	}

	[
		ToolboxItem(false)
	]
	internal class HeaderCell : ColumnCell
	{
		public HeaderCell()
			: this(null)
		{
		}

		public HeaderCell(C1BaseColumn column)
			: base(column)
		{
		}

		// html table components.
		protected override HtmlTextWriterTag TagKey
		{
			get { return HtmlTextWriterTag.Th; }
		}
	}

	[ToolboxItem(false)]
	internal class TempHeaderCell : TableHeaderCell
	{
		public TempHeaderCell()
		{
			AbbreviatedText = "c1wg_temp";
			this.Text = "&nbsp;";
		}
	}
}
