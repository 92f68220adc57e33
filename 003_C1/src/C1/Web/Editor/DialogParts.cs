/*
 * Lays out UIElement children inside panels whose children are absolutely positioned. CanvasPanel
 * adds each child with absolute CSS positioning and leaves its placement to the child. DockPanel
 * also computes each child's fixed size and position from its dock style, in the order GetChildren
 * returns them. Both register a client controller name, "Canvas" or "DockPanel", and otherwise
 * leave rendering to UIElement.
 */
#pragma warning disable 1591
using System.ComponentModel;
using System.Drawing;
using System.Web.UI;
using System.Web.UI.Design;
using System.Web.UI.WebControls;
using System.Web.UI.HtmlControls;

namespace C1.Web.Editor
{
	[ToolboxData("<{0}:Canvas runat=server></{0}:Canvas>")]
	internal class CanvasPanel : UIElement
	{
		#region constructors

		/// <summary>
		/// Initializes a new instance of the CanvasPanel class.
		/// </summary>
		public CanvasPanel()
			: base()
		{ }

		/// <summary>
		/// Initializes a new instance of the CanvasPanel class.
		/// </summary>
		public CanvasPanel(string id) :
			base(id)
		{ }

		#endregion

		#region object model

		override protected void AddScriptProperties(ScriptControlDescriptor descriptor)
		{
			base.AddScriptProperties(descriptor);
		}

		#region non-public
		/// <summary>
		/// Gets client controller name.
		/// </summary>
		override protected string GetControlName()
		{
			return "Canvas";
		}
		#endregion

		#endregion

		#region render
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
		#endregion

		#region child elements

		override protected void AddChildControls()
		{
			// Called for its effect only; the returned size is not used here.
			this.GetPixelSize();
			
			foreach (UIElement child in this.GetChildren())
			{
				// With absolute positioning, each child is placed by its own coordinates within
				// the panel.
				child.Style.Add(HtmlTextWriterStyle.Position, "absolute");
				child.GetPixelSize();
				this.Controls.Add(child);
			}
			
		}

		#endregion

	}

	[ToolboxData("<{0}:DockPanel runat=server></{0}:DockPanel>")]
	internal class DockPanel : CanvasPanel
	{
		#region constructors

		/// <summary>
		/// Initializes a new instance of the DockPanel class.
		/// </summary>
		public DockPanel()
			: base()
		{ }

		/// <summary>
		/// Initializes a new instance of the DockPanel class.
		/// </summary>
		public DockPanel(string id) :
			base(id)
		{ }

		#endregion

		#region object model

		override protected void AddScriptProperties(ScriptControlDescriptor descriptor)
		{
			base.AddScriptProperties(descriptor);
		}

		/// <summary>
		/// Gets client controller name.
		/// </summary>
		override protected string GetControlName()
		{
			return "DockPanel";
		}

		#endregion

		#region render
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
		#endregion

		#region child elements

		override protected void AddChildControls()
		{
			Size size = this.GetPixelSize();
			// Running totals of the space already taken from each edge. Each docked child shrinks
			// the free rectangle that later children see, so child order changes the layout.
			int top = 0;
			int left = 0;
			int right = 0;
			int bottom = 0;

			foreach (UIElement element in this.GetChildren())
			{
				element.Style.Add(HtmlTextWriterStyle.Position, "absolute");
				Size current = element.GetPixelSize();
				switch (element.GetDockStyle())
				{
					// Bottom children stack upward from the bottom edge at full panel width,
					// ignoring space taken by Left or Right children.
					case DockStyleEnum.Bottom:
						element.SetFixedHeight(current.Height);
						element.SetFixedWidth(size.Width);
						element.SetFixedLeft(0);
						element.SetFixedTop(size.Height - bottom - current.Height);
						bottom += current.Height;
						break;
					// Left and Right children span only the height left between the Top and Bottom
					// children placed before them; a Top child placed later does not shorten them.
					case DockStyleEnum.Left:
						element.SetFixedWidth(current.Width);
						element.SetFixedHeight(size.Height - top - bottom);
						element.SetFixedLeft(left);
						element.SetFixedTop(top);
						left += current.Width;
						break;
					case DockStyleEnum.Right:
						element.SetFixedWidth(current.Width);
						element.SetFixedHeight(size.Height - top - bottom);
						element.SetFixedLeft(size.Width - current.Width - right);
						element.SetFixedTop(top);
						right += current.Width;
						break;
					// Fill takes the remaining rectangle without advancing any total, so several
					// Fill children overlap. Example: in a 400×300 panel after Top height 30,
					// Bottom height 20 and Left width 100, Fill goes to (100, 30) with size
					// 300×250.
					case DockStyleEnum.Fill:
						element.SetFixedWidth(size.Width - left - right);
						element.SetFixedHeight(size.Height - top - bottom);
						element.SetFixedLeft(left);
						element.SetFixedTop(top);
						break;
					// Undocked children are treated like Top, stacking downward at full width.
					// Nothing clamps the computed sizes, so children larger than the panel can
					// produce negative values.
					case DockStyleEnum.None:
					case DockStyleEnum.Top:
						element.SetFixedHeight(current.Height);
						element.SetFixedWidth(size.Width);
						element.SetFixedLeft(0);
						element.SetFixedTop(top);
						top += current.Height;
						break;
				}
				this.Controls.Add(element);
			}
		}

		#endregion
	}
    
}

#pragma warning restore 1591
