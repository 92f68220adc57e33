using System.ComponentModel;
using System.Web.UI;
using System.Web.UI.Design;
using System.Web.UI.WebControls;
using System.Xml.Serialization;

namespace C1.Web.Editor.Styles
{
	/// <summary>
	/// Specifies styles for the <see cref="PathSelector"/> control.
	/// </summary>
	public class PathSelectorStyle : ExtendedItemStyle
	{
		/// <summary>
		/// This style only adds a type name for the path selector; its behaviour is all inherited.
		/// </summary>
		public PathSelectorStyle() : base() { }
	}

	public class PropertiesEditorStyle : TableItemStyle
	{
		public PropertiesEditorStyle() : base() { }
	}
}
