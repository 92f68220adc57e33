/*
 * Settings reach the editor in three ways: style objects are created on first read and kept in
 * fields; plain settings live in ViewState and fall back to a default when no value is stored; and
 * each toolbar group has a fixed list of command names. The DefaultValue attributes give the same
 * defaults as the getters, so a value equal to the default is treated as unchanged.
 * IsButtonRemoved compares one command name against RemovedButtons, and nothing here keeps that
 * array in step with the name lists or with ToolBarsSet.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Globalization;
using System.Web.UI.WebControls;
using C1.Web.Editor.Styles;

namespace C1.Web.Editor
{
	/// <summary>
	/// The editor control as its designers and auto-formats see it: its style groups, layout and
	/// toolbar settings, and the toolbar buttons that are removed.
	/// </summary>
	[Designer(typeof(SmartTagControlDesigner))]
	public class C1WebEditor : CompositeControl
	{
		private ExtendedItemStyle _dropDownDialogStyle;
		private ExtendedItemStyle _toolBarStyle;
		private ExtendedItemStyle _toolBarItemStyle;
		private ExtendedItemStyle _toolBarItemDisabledStyle;
		private ExtendedItemStyle _toolBarItemPressedStyle;
		private ExtendedItemStyle _toolBarItemSelectedStyle;
		private ExtendedItemStyle _toolBarItemHotStyle;
		private ExtendedItemStyle _toolBarDragHolderSeparatorStyle;
		private ExtendedItemStyle _toolBarSeparatorStyle;
		private ExtendedItemStyle _topToolBarPanelStyle;
		private ExtendedItemStyle _bottomToolBarPanelStyle;
		private PathSelectorStyle _pathSelectorStyle;
		private C1WebSpellCheckerTheme _spellCheckerTheme;

		/// <summary>
		/// The field is passed by ref so the new style is stored in it. Without ref, every read
		/// would hand out a new, empty style, and settings made on it would be lost.
		/// </summary>
		private static ExtendedItemStyle Ensure(ref ExtendedItemStyle style)
		{
			if (style == null)
				style = new ExtendedItemStyle();
			return style;
		}

		public ExtendedItemStyle DropDownDialogStyle { get { return Ensure(ref _dropDownDialogStyle); } }
		public ExtendedItemStyle ToolBarStyle { get { return Ensure(ref _toolBarStyle); } }
		public ExtendedItemStyle ToolBarItemStyle { get { return Ensure(ref _toolBarItemStyle); } }
		public ExtendedItemStyle ToolBarItemDisabledStyle { get { return Ensure(ref _toolBarItemDisabledStyle); } }
		public ExtendedItemStyle ToolBarItemPressedStyle { get { return Ensure(ref _toolBarItemPressedStyle); } }
		public ExtendedItemStyle ToolBarItemSelectedStyle { get { return Ensure(ref _toolBarItemSelectedStyle); } }
		public ExtendedItemStyle ToolBarItemHotStyle { get { return Ensure(ref _toolBarItemHotStyle); } }
		public ExtendedItemStyle ToolBarDragHolderSeparatorStyle { get { return Ensure(ref _toolBarDragHolderSeparatorStyle); } }
		public ExtendedItemStyle ToolBarSeparatorStyle { get { return Ensure(ref _toolBarSeparatorStyle); } }
		public ExtendedItemStyle TopToolBarPanelStyle { get { return Ensure(ref _topToolBarPanelStyle); } }
		public ExtendedItemStyle BottomToolBarPanelStyle { get { return Ensure(ref _bottomToolBarPanelStyle); } }

		/// <summary>
		/// This is built the same way as Ensure, but by hand, because Ensure only accepts
		/// ExtendedItemStyle fields.
		/// </summary>
		public PathSelectorStyle PathSelectorStyle
		{
			get
			{
				if (_pathSelectorStyle == null)
					_pathSelectorStyle = new PathSelectorStyle();
				return _pathSelectorStyle;
			}
		}

		public C1WebSpellCheckerTheme SpellCheckerTheme
		{
			get
			{
				if (_spellCheckerTheme == null)
					_spellCheckerTheme = new C1WebSpellCheckerTheme();
				return _spellCheckerTheme;
			}
		}

		/// <summary>
		/// A null slot means the value was never set, or was set to null, and the default is
		/// returned. A stored value of another type makes the cast throw InvalidCastException.
		/// </summary>
		private T Get<T>(string name, T defaultValue)
		{
			object value = ViewState[name];
			return value == null ? defaultValue : (T)value;
		}

		[DefaultValue(true)]
		public bool UseDefaultStyle { get { return Get("UseDefaultStyle", true); } set { ViewState["UseDefaultStyle"] = value; } }
		[DefaultValue(false)]
		public bool ShowPathSelector { get { return Get("ShowPathSelector", false); } set { ViewState["ShowPathSelector"] = value; } }
		[DefaultValue(false)]
		public bool ShowTableBorders { get { return Get("ShowTableBorders", false); } set { ViewState["ShowTableBorders"] = value; } }
		[DefaultValue(false)]
		public bool FullScreenMode { get { return Get("FullScreenMode", false); } set { ViewState["FullScreenMode"] = value; } }
		[DefaultValue(false)]
		public bool ShowSpellCheckerDialog { get { return Get("ShowSpellCheckerDialog", false); } set { ViewState["ShowSpellCheckerDialog"] = value; } }
		[DefaultValue(false)]
		public bool DisplayDialogStyles { get { return Get("DisplayDialogStyles", false); } set { ViewState["DisplayDialogStyles"] = value; } }
		/// <summary>
		/// All is 63, which is the six toolbar flags together, one for each ToolbarCommandNames
		/// list below.
		/// </summary>
		[DefaultValue(ToolBarsSet.All)]
		public ToolBarsSet ToolBarsSet { get { return Get("ToolBarsSet", ToolBarsSet.All); } set { ViewState["ToolBarsSet"] = value; } }
		/// <summary>
		/// The default is not stored, so an unset Culture follows the current UI culture each time
		/// it is read.
		/// </summary>
		public CultureInfo Culture { get { return Get("Culture", CultureInfo.CurrentUICulture); } set { ViewState["Culture"] = value; } }
		public Color ColorScheme { get { return Get("ColorScheme", Color.Empty); } set { ViewState["ColorScheme"] = value; } }
		/// <summary>
		/// An unset value returns a new empty array on every read. Changing that array changes
		/// nothing, and only the setter stores a list.
		/// </summary>
		public string[] RemovedButtons { get { return Get("RemovedButtons", new string[0]); } set { ViewState["RemovedButtons"] = value; } }

		/// <summary>
		/// Each read builds a new array, so callers can change the result without affecting later
		/// reads.
		/// </summary>
		public string[] ToolbarCommandNames_Common { get { return new string[] { "New", "Cut", "Copy", "Paste", "Undo", "Redo", "Find", "SpellCheck", "Print" }; } }
		public string[] ToolbarCommandNames_EditorMode { get { return new string[] { "DesignMode", "SourceMode", "SplitMode", "Preview", "FullScreen" }; } }
		public string[] ToolbarCommandNames_Formatting { get { return new string[] { "Bold", "Italic", "Underline", "JustifyLeft", "JustifyCenter", "JustifyRight", "Indent", "Outdent" }; } }
		public string[] ToolbarCommandNames_HtmlElements { get { return new string[] { "InsertImage", "InsertLink", "InsertTable", "InsertHorizontalRule", "InsertList" }; } }
		public string[] ToolbarCommandNames_Style { get { return new string[] { "FontName", "FontSize", "ForeColor", "BackColor", "FormatBlock" }; } }
		public string[] ToolbarCommandNames_TableEditing { get { return new string[] { "InsertRow", "InsertColumn", "DeleteRow", "DeleteColumn", "MergeCells", "SplitCell" }; } }

		public bool IsButtonRemoved(string commandName)
		{
			// Array.IndexOf compares with string equality, so a match must be exact and
			// case-sensitive. For example, "bold" does not remove "Bold". An empty RemovedButtons
			// gives -1, which means no button is removed.
			return Array.IndexOf(RemovedButtons, commandName) >= 0;
		}
	}
}
