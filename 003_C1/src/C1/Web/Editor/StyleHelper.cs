/*
 * Provides style helpers: a test for whether a style property value counts as empty, and wrappers
 * around HtmlTextWriter attribute methods that ignore IndexOutOfRangeException.
 */
#pragma warning disable 1591
using System;
using System.Drawing;
using System.Web.UI;
using System.Web.UI.WebControls;

namespace C1.Web.Editor
{
	internal class StyleHelper
	{
		/// <summary>
		/// Determines whether the value is empty or not set.
		/// </summary>
		internal static bool IsEmptyValue(object value)
		{
			// short, int, FontInfo and Style values never count as empty, so a zero is a set
			// value. Color, Unit, string and the border, alignment and cursor enums are empty only
			// at their Empty or NotSet value. Null and any type not listed count as empty.
			if (value != null)
			{
				if (value is short)
					return false;
				if (value is int)
					return false;
				if (value is FontInfo)
					return false;
				if (value is Style)
					return false;
				if (value is Color)
					return (Color)value == Color.Empty;
				if (value is Unit)
					return (Unit)value == Unit.Empty;
				if (value is string)
					return (string)value == string.Empty;
				if (value is BorderStyle)
					return (BorderStyle)value == BorderStyle.NotSet;
				if (value is HorizontalAlign)
					return (HorizontalAlign)value == HorizontalAlign.NotSet;
				if (value is VerticalAlign)
					return (VerticalAlign)value == VerticalAlign.NotSet;
				if (value is CursorStyleEnum)
					return (CursorStyleEnum)value == CursorStyleEnum.NotSet;
			}
			return true;
		}

		internal static void AddAttribute(HtmlTextWriter writer, HtmlTextWriterAttribute key, string value)
		{
			// Only IndexOutOfRangeException from the writer is swallowed, which drops the
			// attribute; any other exception propagates. The three overloads below do the same.
			try
			{
				writer.AddAttribute(key, value);
			}
			catch (IndexOutOfRangeException)
			{
			}
		}

		internal static void AddAttribute(HtmlTextWriter writer, string name, string value)
		{
			try
			{
				writer.AddAttribute(name, value);
			}
			catch (IndexOutOfRangeException)
			{
			}
		}

		internal static void AddStyleAttribute(HtmlTextWriter writer, HtmlTextWriterStyle key, string value)
		{
			try
			{
				writer.AddStyleAttribute(key, value);
			}
			catch (IndexOutOfRangeException)
			{
			}
		}

		internal static void AddStyleAttribute(HtmlTextWriter writer, string name, string value)
		{
			try
			{
				writer.AddStyleAttribute(name, value);
			}
			catch (IndexOutOfRangeException)
			{
			}
		}
	}
}
#pragma warning restore 1591
