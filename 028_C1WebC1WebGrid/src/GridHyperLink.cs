using System.Text;
using System.Web;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.Drawing;

namespace C1.Web.C1WebGrid
{
	/// <summary>
	/// The link is for the supporting HTML on-client detailing. 
	/// </summary>
	[ToolboxItem(false)]
	internal class GridHyperLink : HyperLink
	{
		private string tableID = string.Empty;
		private string keyID = string.Empty;
		private string fieldName = string.Empty;
		private C1WebGrid owner;
		/// <summary>
		/// Initialzie a link.
		/// </summary>
		/// <param name="grid">The owner grid.</param>
		public GridHyperLink(C1WebGrid grid)
		{
			owner = grid;
		}

		/// <summary>
		/// Retrive HTML attibutes
		/// </summary>
		/// <param name="writer">To write out HTML.</param>
		protected override void AddAttributesToRender(HtmlTextWriter writer)
		{
			// To close the On-client detailing feature if the control is disabled.
			if (!Enabled || !owner.Enabled)
			{
				if (!string.IsNullOrEmpty(Attributes["onclick"]))
				{
					Attributes.Remove("onclick");
				}
			}

			base.AddAttributesToRender(writer);
		}

		/// <summary>
		/// Renders the link
		/// </summary>
		/// <param name="writer"></param>
		protected override void Render(HtmlTextWriter writer)
		{
			AppendOnclient();
			AppendColor();
			base.Render(writer);
		}

		internal void SetTarget(string tableID, string keyID, string fieldName)
		{
			this.tableID = tableID;
			this.keyID = keyID;
			this.fieldName = fieldName;
		}

		/// <summary>
		/// Does nothing until SetTarget gives a non-empty table id.
		/// </summary>
		private void AppendOnclient()
		{
			if (!string.IsNullOrEmpty(tableID))
			{
				string oldOnclick = string.Empty;

				if (Attributes["onclick"] != null)
				{
					// An existing handler runs first, then the detail script, then "return false;"
					// stops the browser following the link.
					oldOnclick = Attributes["onclick"] + ";";
				}

				string onclick = owner.GetClientChildScript(tableID, keyID, fieldName);
				StringBuilder sb = new StringBuilder();
				
				// The script is also set as the URL so the link still acts without the click
				// handler.
				NavigateUrl = onclick;
				sb.Append(oldOnclick);
				sb.Append(onclick);
				sb.Append("return false;");
				
				Attributes.Add("onclick", sb.ToString());
			}
		}

		private void AppendColor()
		{
			if (ControlStyle.ForeColor == Color.Empty)
			{
				Control c = this;

				// Looks up to three parents for a fore colour; each parent must be a WebControl or
				// the cast throws.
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
