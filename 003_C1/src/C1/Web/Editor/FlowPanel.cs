/*
 * Arranges UIElement children in wrapped lines built from nested HTML tables. Horizontal
 * orientation, the default when none is stored in ViewState, places children side by side in rows
 * of an outer table. Vertical orientation stacks them in columns, which are cells of a single
 * outer row. A new line or column starts when the summed child sizes exceed the panel's pixel
 * size, and the orientation is also sent to the client controller by name.
 */
#pragma warning disable 1591
using System.ComponentModel;
using System.Drawing;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.Design;
using System.Web.UI.HtmlControls;

namespace C1.Web.Editor
{
	[ToolboxData("<{0}:FlowPanel runat=server></{0}:FlowPanel>")]
	internal class FlowPanel : TableUIElement
	{
		#region constructors

		/// <summary>
		/// Initializes a new instance of the FlowPanel class.
		/// </summary>
		public FlowPanel()
			: base()
		{ }
		#endregion

		#region public


		/// <summary>
		/// Gets a value indicating the orientation of the FlowPanel control.
		/// </summary>
		public virtual Orientation GetOrientation()
		{
			return (null != this.ViewState["Orientation"])
				? (Orientation)this.ViewState["Orientation"]
				: Orientation.Horizontal;
		}

		/// <summary>
		/// Sets a value indicating the orientation of the FlowPanel control.
		/// </summary>
		public virtual void SetOrientation(Orientation value)
		{
			this.ViewState["Orientation"] = value;
		}

		#endregion

		#region non-public

		override protected void AddStyleAttributes(HtmlTextWriter writer)
		{
			base.AddStyleAttributes(writer);
		}

		override protected void RenderOpenTag(HtmlTextWriter writer)
		{
			base.RenderOpenTag(writer);
		}

		override protected void RenderCloseTag(HtmlTextWriter writer)
		{
			base.RenderCloseTag(writer);
		}
		
		override protected void AddChildControls()
		{
			Table table = this.CreateTable();
			Size size = this.GetPixelSize();
			if (this.GetOrientation() == Orientation.Horizontal)
			{
				TableRow currentRow = CreateRow(table);
				TableCell currentCell = CreateCell(currentRow);
				Table currentTable = CreateTable();
				currentCell.Controls.Add(currentTable);
				// Total width of the children already on the current line.
				int width = 0;
				TableRow childRow = CreateRow(currentTable);
				foreach (UIElement element in this.GetChildren())
				{
					Size currentSize = element.GetPixelSize();
					width += currentSize.Width;
					// Example: panel width 200 and children of width 80, 80, 80 give totals 80,
					// 160, 240; the third exceeds 200, so it opens a new line and the total
					// restarts at 80. A child wider than the panel always opens a new line, even
					// when it comes first.
					if (width > size.Width)
					{
						currentTable = CreateTable();
						currentRow = CreateRow(table);
						currentCell = CreateCell(currentRow);
						currentCell.Controls.Add(currentTable);
						childRow = CreateRow(currentTable);
						width = currentSize.Width;
					}
					TableCell childCell = CreateCell(childRow);
					childCell.Controls.Add(element);
				}
			}
			else	// Orientation.Vertical
			{
				TableRow currentRow = CreateRow(table);
				TableCell currentCell = CreateCell(currentRow);
				Table currentTable = CreateTable();
				currentCell.Controls.Add(currentTable);
				int height = 0;
				foreach (UIElement element in this.GetChildren())
				{
					Size currentSize = element.GetPixelSize();
					height += currentSize.Height;
					// Same rule as the horizontal case, using heights. The new column is another
					// cell in the single outer row, so columns sit side by side.
					if (height > size.Height)
					{
						currentCell = CreateCell(currentRow);
						currentTable = CreateTable();
						currentCell.Controls.Add(currentTable);
						height = currentSize.Height;
					}
					TableRow childRow = CreateRow(currentTable);
					TableCell childCell = CreateCell(childRow);
					childCell.Controls.Add(element);
				}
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
			return "FlowPanel";
		}

		override protected void AddScriptProperties(ScriptControlDescriptor descriptor)
		{
			base.AddScriptProperties(descriptor);
			// Sent as the enum name, "Horizontal" or "Vertical".
			descriptor.AddProperty("orientation", this.GetOrientation().ToString());
		}

		#endregion
	}
}
#pragma warning restore 1591
