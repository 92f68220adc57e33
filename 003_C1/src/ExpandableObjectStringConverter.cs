using System;
using System.ComponentModel;
using System.ComponentModel.Design.Serialization;
using System.Globalization;
using System.Windows.Forms;

/// <summary>
/// Represents an expandable object converter that shows the object as an empty string.
/// </summary>
internal class ExpandableObjectStringConverter : ExpandableObjectConverter
{
    /// <summary>
    /// Converts the given value object to the specified type, using the specified context and culture information.
    /// </summary>
    /// <param name="context">An <see cref="T:System.ComponentModel.ITypeDescriptorContext"></see> 
    /// that provides a format context. You can use this object to retrieve additional information 
    /// about the environment this converter is being invoked from. This may be a null reference (Nothing in Visual Basic), 
    /// so you should always check. Also, properties on the context object may return a null reference (Nothing in Visual Basic).</param>
    /// <param name="culture">A <see cref="T:System.Globalization.CultureInfo"></see>. If a null reference (Nothing in Visual Basic), 
    /// the current culture is assumed.</param>
    /// <param name="value">The <see cref="T:System.Object"></see> to convert.</param>
    /// <param name="destinationType">The <see cref="T:System.Type"></see> to convert the value parameter to.</param>
    /// <returns>An <see cref="T:System.Object"></see> that represents the converted value.</returns>
    public override object ConvertTo(ITypeDescriptorContext context, CultureInfo culture, object value, Type destinationType)
    {
        // Every string conversion gives an empty string whatever the value; other target types use
        // the normal conversion.
        if (destinationType == typeof(string))
            return string.Empty;

        return base.ConvertTo(context, culture, value, destinationType);
    }
}
