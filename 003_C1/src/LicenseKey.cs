using System;
using Microsoft.Win32;
using C1.Util.Licensing;

/// <summary>
/// A licence key in its text form "product code-serial". A key with no serial after the product
/// code is restricted. Installed keys are looked up by assembly name under
/// HKCU\Software\VelteNor\Licenses and count only for a product the assembly declares.
/// </summary>
internal class LicenseKey
{
	private string _keyText;

	internal void SetKeyText(string keyText)
	{
		if (keyText == null || keyText.Trim().Length == 0)
		{
			throw new ArgumentException("Empty licence key.");
		}
		_keyText = keyText.Trim();
	}

	internal string GetKeyText()
	{
		return _keyText;
	}

	internal string GetProductCode()
	{
		int dash = _keyText.IndexOf('-');
		return dash < 0 ? _keyText : _keyText.Substring(0, dash);
	}

	internal bool IsRestricted()
	{
		int dash = _keyText.IndexOf('-');
		return dash < 0 || dash == _keyText.Length - 1;
	}

	/// <summary>
	/// The installed key of the type's assembly, or null when none is installed.
	/// </summary>
	internal static LicenseKey FindForType(Type type)
	{
		using (RegistryKey keys = Registry.CurrentUser.OpenSubKey("Software\\VelteNor\\Licenses"))
		{
			string keyText = keys == null ? null : keys.GetValue(type.Assembly.GetName().Name) as string;
			if (keyText == null || keyText.Trim().Length == 0)
			{
				return null;
			}
			LicenseKey key = new LicenseKey();
			key.SetKeyText(keyText);
			// Only a key for a product that the type's assembly declares counts.
			foreach (C1ProductInfoAttribute attr in type.Assembly.GetCustomAttributes(typeof(C1ProductInfoAttribute), true))
			{
				if (attr.ProductCode == key.GetProductCode())
				{
					return key;
				}
			}
			return null;
		}
	}
}
