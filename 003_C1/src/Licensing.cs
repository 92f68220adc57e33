/*
 * Decides the license state for a component type and wraps it in a LicenseResult. ResolveLicense
 * takes one of two paths. At design time, LoadLicense uses LicenseKey.FindForType and saves the
 * key into the LicenseContext. At runtime, FindLicense asks LicenseFileResolver for key text,
 * trying the entry assembly first and then the loaded assemblies. Priority.Low marks a valid
 * license, Medium a restricted one and High none. HasProductInfo decides which assemblies and
 * types count as licensed.
 */
using System;
using System.ComponentModel;
using System.Reflection;
using System.Reflection.Emit;
using System.Security;
using System.Security.Permissions;
using Microsoft.Win32;
using C1.Util.Licensing;

internal class LicenseResult
{
	private Priority _state;
	private LicenseKey _key;
	private Type _type;
	private bool _isEvaluation;
	private bool _isBlocked;

	internal LicenseResult(Type type, Priority state, LicenseKey key)
	{
		SetLicensedType(type);
		SetState(state);
		SetKey(key);
	}
	internal LicenseResult(Type type, Priority state) : this(type, state, null) {}

	internal Priority GetState()
	{
		return _state;
	}

	internal void SetState(Priority state)
	{
		_state = state;
	}

	internal LicenseKey GetKey()
	{
		return _key;
	}

	internal void SetKey(LicenseKey key)
	{
		_key = key;
	}

	internal Type GetLicensedType()
	{
		return _type;
	}

	internal void SetLicensedType(Type type)
	{
		_type = type;
	}

	internal int GetUsageDays()
	{
		// A valid (Low) result returns -1. Otherwise the first-use date is stored in the current
		// user's registry as a binary DateTime string, under a value named by the type name's hash
		// code. The method returns the days since that date, so a date stored ten days ago gives
		// 10; the first call, or any registry error, gives 0.
		if (GetState() == Priority.Low)
		{
			return -1;
		}
		DateTime firstUse = DateTime.Today;
		try
		{
			RegistryKey usageKey = Registry.CurrentUser.CreateSubKey("Software\\VelteNor\\UsageData");
			if (usageKey != null)
			{
				string valueName = GetLicensedType().ToString().GetHashCode().ToString();
				object value = usageKey.GetValue(valueName);
				if (value == null)
				{
					usageKey.SetValue(valueName, DateTime.Today.ToBinary().ToString());
				}
				else if (value is string)
				{
					firstUse = DateTime.FromBinary(long.Parse((string)value));
				}
			}
		}
		catch
		{
		}
		return (int)DateTime.Today.Subtract(firstUse).TotalDays;
	}

	internal bool GetIsEvaluation()
	{
		return _isEvaluation;
	}

	internal void SetIsEvaluation(bool value)
	{
		_isEvaluation = value;
	}

	internal bool IsValid()
	{
		// Only Low counts as valid. IsActive simply forwards here, and IsRestrictedStatus forwards
		// to IsRestricted.
		return GetState() == Priority.Low;
	}

	internal bool IsRestricted()
	{
		return GetState() == Priority.Medium;
	}

	internal bool GetIsBlocked()
	{
		return _isBlocked;
	}

	internal void SetIsBlocked(bool value)
	{
		_isBlocked = value;
	}

	internal bool IsActive()
	{
		return IsValid();
	}

	internal bool IsRestrictedStatus()
	{
		return IsRestricted();
	}
}

internal class LicenseValidator
{
	static bool shownEvalDlg_;

	internal static LicenseResult GetLicense(Type type, object values)
	{
		return ResolveLicense(type, values, true);
	}

	internal static LicenseResult ResolveLicense(Type type, object values, bool showDlg)
	{
		LicenseContext context = LicenseManager.CurrentContext;
		bool designTime = IsDesignTime(context);
		LicenseResult result = designTime ? LoadLicense(type, context) : FindLicense(type, context);
		if (!result.IsValid())
		{
			// Design time combined with a Runtime usage mode arises only through the hosting check
			// in IsDesignTime. The flag is set so no dialog appears.
			if (designTime && context.UsageMode == LicenseUsageMode.Runtime)
			{
				shownEvalDlg_ = true;
			}
			if (!designTime && IsLocalRequest(values))
			{
				shownEvalDlg_ = true;
				result.SetIsBlocked(true);
			}
		}
		// shownEvalDlg_ is static. Once it is set, later invalid results in the AppDomain skip
		// both the dialog and the evaluation marking.
		if (!result.IsValid() && !shownEvalDlg_)
		{
			if (showDlg && Environment.UserInteractive)
			{
				try
				{
					// If the dialog throws, the flag stays unset, so the branch below still marks
					// the result as evaluation.
					ShowAboutForm(type, result);
					shownEvalDlg_ = true;
				}
				catch
				{
				}
			}
			if (!shownEvalDlg_)
			{
				result.SetIsEvaluation(true);
				shownEvalDlg_ = true;
			}
		}
		return result;
	}

	internal static LicenseResult GetLicenseForKey(Type type, object values, Assembly assembly, string licenseKey)
	{
		// The attribute check uses the passed assembly, but the product codes come from the type's
		// own assembly. A key whose product code matches any of them gives Low, and a key that
		// fails to parse gives High.
		if (!HasProductInfo(assembly))
		{
			return new LicenseResult(type, Priority.High);
		}
		try
		{
			LicenseKey key = new LicenseKey();
			key.SetKeyText(licenseKey);
			Assembly typeAssembly = type.Assembly;
			foreach (C1ProductInfoAttribute attr in typeAssembly.GetCustomAttributes(typeof(C1ProductInfoAttribute), true))
			{
				if (attr.ProductCode == key.GetProductCode())
				{
					return new LicenseResult(type, Priority.Low, key);
				}
			}
		}
		catch
		{
		}
		return new LicenseResult(type, Priority.High);
	}

	internal static LicenseResult LoadLicense(Type type, LicenseContext context)
	{
		LicenseKey key = LicenseKey.FindForType(type);
		if (key == null)
		{
			return new LicenseResult(type, Priority.High);
		}
		// A restricted key returns Medium without being saved. Only a full key is written to the
		// context, where a later GetSavedLicenseKey call can find it.
		if (key.IsRestricted())
		{
			return new LicenseResult(type, Priority.Medium, key);
		}
		if (context != null)
		{
			context.SetSavedLicenseKey(type, key.GetKeyText());
		}
		return new LicenseResult(type, Priority.Low, key);
	}

	internal static LicenseResult FindLicense(Type type, LicenseContext context)
	{
		Assembly entryAssembly = Assembly.GetEntryAssembly();
		// The entry assembly is tried first. If it yields nothing, assemblies are tried from the
		// end of the list until one returns key text.
		string keyText = LicenseFileResolver.ResolveLicenseKey(context, type, entryAssembly);
		if (keyText == null)
		{
			Assembly[] assemblies = AppDomain.CurrentDomain.GetAssemblies();
			Array.Reverse(assemblies);
			foreach (Assembly assembly in assemblies)
			{
				if (!(entryAssembly is AssemblyBuilder))
				{
					keyText = LicenseFileResolver.ResolveLicenseKey(context, type, assembly);
					if (keyText != null)
					{
						break;
					}
				}
			}
		}
		if (keyText == null)
		{
			return new LicenseResult(type, Priority.High);
		}
		try
		{
			LicenseKey key = new LicenseKey();
			// Key text that SetKeyText rejects by throwing gives High. Any accepted text gives
			// Low, with no product code check.
			key.SetKeyText(keyText);
			return new LicenseResult(type, Priority.Low, key);
		}
		catch
		{
			return new LicenseResult(type, Priority.High);
		}
	}

	internal static void ShowAboutDialog(object instance)
	{
		Type type = FindLicensedType(instance);
		if (type != null)
		{
			ShowAboutForm(type, null);
		}
	}

	private static void ShowAboutForm(Type type, LicenseResult result)
	{
		using (AboutForm form = new AboutForm(type, result))
		{
			form.ShowDialog();
		}
	}

	internal static Type FindLicensedType(object instance)
	{
		// Walks up from the instance's type through its base types, stopping before object, and
		// returns the first type whose assembly carries the attribute. Returns null if none does.
		for (Type type = instance.GetType(); type != null && type != typeof(object); type = type.BaseType)
		{
			if (HasProductInfo(type.Assembly))
			{
				return type;
			}
		}
		return null;
	}

	private static bool HasProductInfo(Assembly assembly)
	{
		foreach (Attribute attr in assembly.GetCustomAttributes(false))
		{
			// Matches on the simple type name only, so any attribute class with that name counts
			// whatever its namespace. Inherited attributes are not searched.
			if (attr.GetType().Name == "C1ProductInfoAttribute")
			{
				return true;
			}
		}
		return false;
	}

	private static bool IsLocalRequest(object values)
	{
		// Only with ControlDomainPolicy granted does it follow Context, Request and Url by
		// reflection, including non-public properties. A missing property leaves values at the
		// last object reached, so an object with Context but no Request ends up testing
		// Context.ToString().
		if (SecurityManager.IsGranted(new SecurityPermission(SecurityPermissionFlag.ControlDomainPolicy)))
		{
			BindingFlags flags = BindingFlags.Instance | BindingFlags.Public | BindingFlags.NonPublic;
			string path = "Context.Request.Url";
			foreach (string propertyName in path.Split('.'))
			{
				if (values != null)
				{
					PropertyInfo property = values.GetType().GetProperty(propertyName, flags);
					if (property != null)
					{
						values = property.GetValue(values, null);
					}
				}
			}
			if (values != null)
			{
				string url = values.ToString();
				return url.StartsWith("http://localhost", StringComparison.OrdinalIgnoreCase);
			}
		}
		return false;
	}

	private static bool IsDesignTime(LicenseContext context)
	{
		if (context.UsageMode == LicenseUsageMode.Designtime)
		{
			return true;
		}
		if (SecurityManager.IsGranted(new SecurityPermission(SecurityPermissionFlag.ControlDomainPolicy)))
		{
			try
			{
				return IsHostedInVisualStudio();
			}
			catch (SecurityException)
			{
			}
		}
		return false;
	}

	private static bool IsHostedInVisualStudio()
	{
		// Checks the runtime's major version, then compares the AppDomain's DomainManager text
		// with a fixed type name.
		if (Environment.Version.Major >= 2)
		{
			AppDomain domain = AppDomain.CurrentDomain;
			return domain.DomainManager != null && domain.DomainManager.ToString() == "Microsoft.VisualStudio.CommonIDE.VsAppDomainManager";
		}
		return false;
	}
}
