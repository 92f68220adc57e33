using System.ComponentModel;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web;
using System.Drawing;

namespace C1.Web.C1WebGrid
{
	/// <summary>
	/// The link button is for the supporting HTML on-client detailing with postback.
	/// </summary>
	[ToolboxItem(false)]
	internal class PostBackLinkButton : LinkButton
	{
		private IPostBackContainer container;
		private C1WebGrid owner;
		private string trailingHtml = string.Empty;

		/// <summary>
		/// Initialzie the link button.
		/// </summary>
		/// <param name="grid">The owner grid.</param>
		/// <param name="container">The interface of Postbacking.</param>
		public PostBackLinkButton(C1WebGrid grid, IPostBackContainer container)
		{
			this.container = container;
			owner = grid;
		}

		/// <summary>
		/// Gets the HTML written after the link.
		/// </summary>
		internal string GetTrailingHtml()
		{
			return trailingHtml;
		}

		/// <summary>
		/// Sets the HTML written after the link.
		/// </summary>
		internal void SetTrailingHtml(string value)
		{
			trailingHtml = value;
		}

		/// <summary>
		/// Overrides the base function.
		/// </summary>
		/// <returns></returns>
		protected override PostBackOptions GetPostBackOptions()
		{
			// A container supplies the postback options; otherwise the default link button options
			// apply.
			if (container != null)
			{
				return container.GetPostBackOptions(this);
			}
			return base.GetPostBackOptions();
		}

		/// <summary>
		/// Renders the linkbutton.
		/// </summary>
		/// <param name="writer"></param>
		protected override void Render(System.Web.UI.HtmlTextWriter writer)
		{
			AppendColor();

			base.Render(writer);

			// Trailing HTML is written as-is straight after the link.
			if (trailingHtml != string.Empty)
			{
				writer.Write(trailingHtml);
			}
		}

		private void AppendColor()
		{
			if (ControlStyle.ForeColor == Color.Empty)
			{
				Control c = this;

				// Same parent colour lookup as GridHyperLink, up to three WebControl parents.
				for (int i = 0; i < 3; i++)
				{
					c = c.Parent;
					Color color = ((WebControl)c).ForeColor;
					if (color != Color.Empty)
					{
						ForeColor = color;
						break;
					}
				}
			}
		}
	}
}
