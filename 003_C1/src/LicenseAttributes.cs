/*
 * Declares three attributes that can target an assembly or class. Each is marked obsolete with the
 * error flag set, so any use fails to compile. LicenseInfoAttribute keeps its three strings, while
 * the two product info subclasses pass their arguments on to the C1ProductInfoAttribute base.
 */
using System;
using C1.Util.Licensing;

[AttributeUsage(AttributeTargets.Assembly | AttributeTargets.Class, Inherited = false, AllowMultiple = true)]
[Obsolete("This is no longer used, just remove it.", true)]
internal class LicenseInfoAttribute : Attribute
{
	internal readonly string ProductCode;
	internal readonly string ProductName;
	internal readonly string ProductEdition;

	public LicenseInfoAttribute(string productCode, string productName, string productEdition)
	{
		// Null and empty input both end up as string.Empty, so readers of these fields never see
		// null.
		this.ProductCode = string.IsNullOrEmpty(productCode) ? string.Empty : productCode;
		this.ProductName = string.IsNullOrEmpty(productName) ? string.Empty : productName;
		this.ProductEdition = string.IsNullOrEmpty(productEdition) ? string.Empty : productEdition;
	}
}

[Obsolete("Replace with a C1ProductInfoAttribute.", true)]
[AttributeUsage(AttributeTargets.Assembly | AttributeTargets.Class, Inherited = false, AllowMultiple = true)]
internal class SingleArgProductInfoAttribute : C1ProductInfoAttribute
{
	/// <summary>
	/// The key goes to the base as its second argument, and null fills the name slot.
	/// </summary>
	public SingleArgProductInfoAttribute(string key) : base(null, key)
	{
	}
}

[Obsolete("Replace with a C1ProductInfoAttribute.", true)]
[AttributeUsage(AttributeTargets.Assembly | AttributeTargets.Class, Inherited = false, AllowMultiple = true)]
internal class TwoArgProductInfoAttribute : C1ProductInfoAttribute
{
	public TwoArgProductInfoAttribute(string name, string key) : base(name, key)
	{
	}
}
