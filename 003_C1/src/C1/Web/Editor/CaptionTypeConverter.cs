using System.ComponentModel;

namespace C1.Web.Editor
{
	/// <summary>
	/// Shows the caption classes of the dialog theme as expandable objects in the property grid.
	/// </summary>
	internal class CaptionTypeConverter : ExpandableObjectConverter
	{
	}
}
