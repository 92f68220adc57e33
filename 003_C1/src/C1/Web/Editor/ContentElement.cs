#pragma warning disable 1591
using System.Drawing;
using System.Web.UI;
using System.Web.UI.WebControls;

namespace C1.Web.Editor
{
	/// <summary>
	/// A cell that centres its child controls by default, using a one-cell table that fills the
	/// element.
	/// </summary>
	[ToolboxData("<{0}:ContentElement runat=server></{0}:ContentElement>")]
	internal class ContentElement : UIElement
	{
		/// <summary>
		/// Created lazily by GetChildControls and owned by this element.
		/// </summary>
		private ControlCollection childControls;

		#region constructors

		/// <summary>
		/// Initializes a new instance of the ContentElement class.
		/// </summary>
		public ContentElement()
			: base()
		{ }

		/// <summary>
		/// Initializes a new instance of the ContentElement class.
		/// </summary>
		public ContentElement(Rectangle bounds)
			: base(bounds)
		{ }

		/// <summary>
		/// Initializes a new instance of the ContentElement class.
		/// </summary>
		public ContentElement(Rectangle bounds, string text)
			: base(bounds, text)
		{ }

		#endregion

		#region public

		/// <summary>
		/// Gets the controls placed into the content cell.
		/// </summary>
		public ControlCollection GetChildControls()
		{
			// Lazy creation means an element with no content never allocates a collection.
			if (childControls == null)
			{
				childControls = new ControlCollection(this);
			}
			return childControls;
		}

		/// <summary>
		/// Gets the horizontal alignment of the content.
		/// </summary>
		public virtual HorizontalAlign GetHorizontalAlign()
		{
			// Unset alignment defaults to Center, not NotSet, so content is centred unless set
			// otherwise.
			return (null != this.ViewState["HorizontalAlign"])
				? (HorizontalAlign)this.ViewState["HorizontalAlign"]
				: HorizontalAlign.Center;
		}

		/// <summary>
		/// Sets the horizontal alignment of the content.
		/// </summary>
		public virtual void SetHorizontalAlign(HorizontalAlign value)
		{
			this.ViewState["HorizontalAlign"] = value;
		}

		/// <summary>
		/// Gets the vertical alignment of the content.
		/// </summary>
		public virtual VerticalAlign GetVerticalAlign()
		{
			return (null != this.ViewState["VerticalAlign"])
				? (VerticalAlign)this.ViewState["VerticalAlign"]
				: VerticalAlign.Middle;
		}

		/// <summary>
		/// Sets the vertical alignment of the content.
		/// </summary>
		public virtual void SetVerticalAlign(VerticalAlign value)
		{
			this.ViewState["VerticalAlign"] = value;
		}

		#endregion

		#region non-public

		override protected void AddChildControls()
		{
			Table table = new Table();
			table.CellPadding = 0;
			table.CellSpacing = 0;
			// A zero border, padding and spacing plus 100% size let the single cell cover the
			// element exactly, so the alignment is measured against the whole area.
			table.Attributes.Add("border", "0");
			table.Width = Unit.Percentage(100d);
			table.Height = Unit.Percentage(100d);
			TableRow row = new TableRow();
			table.Rows.Add(row);
			TableCell cell = new TableCell();
			row.Cells.Add(cell);
			// NotSet omits the attribute and leaves alignment to the browser.
			if (this.GetHorizontalAlign() != HorizontalAlign.NotSet)
			{
				cell.Attributes.Add("align", this.GetHorizontalAlign().ToString());
			}
			if (this.GetVerticalAlign() != VerticalAlign.NotSet)
			{
				cell.Attributes.Add("valign", this.GetVerticalAlign().ToString());
			}
			// Adding a control to another collection detaches it from this one, so Count can
			// change during the loop. The loop re-reads Count each pass rather than caching it.
			for (int index = 0; index < this.GetChildControls().Count; index++)
			{
				cell.Controls.Add(this.GetChildControls()[index]);
			}
			this.Controls.Add(table);
		}

		#endregion

		#region object model

		/// <summary>
		/// Gets client controller name.
		/// </summary>
		override protected string GetControlName()
		{
			return "ContentElement";
		}

		override protected void AddScriptProperties(ScriptControlDescriptor descriptor)
		{
			base.AddScriptProperties(descriptor);
		}

		#endregion
	}
}
#pragma warning restore 1591
