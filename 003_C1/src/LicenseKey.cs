using System;
using C1.Util.Licensing;

/// <summary>
/// A licence key in its text form "product code-serial". Nothing in the product says how a key is
/// verified, so no key text is accepted and no installed key is found: every copy runs unlicensed.
/// </summary>
internal class LicenseKey
{
	private string _keyText;

	internal void SetKeyText(string keyText)
	{
		throw new ArgumentException("The licence key can't be verified.");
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
	/// The installed key of the type's assembly: none can be found.
	/// </summary>
	internal static LicenseKey FindForType(Type type)
	{
		return null;
	}
}
