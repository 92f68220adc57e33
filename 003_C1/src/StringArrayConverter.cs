using System;
using System.ComponentModel;
using System.Globalization;

/// <summary>
/// The StringArrayConverter was created because  VS cannot push the string[] into the 
/// type converter properly
/// </summary>
internal class StringArrayConverter : TypeConverter
{
	/// <summary>
	/// Only strings convert in, which matches the only accepted target type in ConvertTo.
	/// </summary>
	public override bool CanConvertFrom(ITypeDescriptorContext context, Type sourceType)
	{
		return sourceType == typeof(System.String);
	}

	public override object ConvertFrom(ITypeDescriptorContext context, CultureInfo culture, object value)
	{
		if (!(value is string))
		{
			throw this.GetConvertFromException(value);
		}
		if (((string) value).Length == 0)
		{
			// An empty string gives an empty array rather than one empty item.
			return new string[0];
		}

		// Each item is trimmed after splitting on the first character of the culture's list
		// separator, so "a, b" gives { "a", "b" }; empty items are kept.
		string[] items = ((string) value).Split(culture.TextInfo.ListSeparator[0]);
		for (int i = 0; i < items.Length; i++)
		{
			items[i] = items[i].Trim();
		}
		
		return items;
	}

	// Converts the given value to the specified type, using the specified context and culture information.
	public override object ConvertTo(ITypeDescriptorContext context, CultureInfo culture, object value, Type destinationType)
	{
		if (destinationType != typeof(System.String))
		{
			throw this.GetConvertToException(value, destinationType);
		}

		if (value==null)
		{
			return string.Empty;
		}

		// Joins with the full list separator; a null value becomes an empty string instead of
		// throwing.
		return string.Join(culture.TextInfo.ListSeparator, (string[]) value);
	}
}
