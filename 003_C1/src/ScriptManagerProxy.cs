/*
 * Routes client script, hidden field and include registrations either to a ScriptManager type
 * found by reflection in an already loaded extensions assembly, or, when none is found, to the
 * page's ClientScript manager. Each public method first calls Initialize, which resolves the
 * static method and property handles once per AppDomain under a double-checked lock. After that,
 * each call either invokes a cached MethodInfo with the control as its first argument or falls
 * back to control.Page.ClientScript.
 */
using System;
using System.Reflection;
using System.Web.UI;

/// <summary>
/// Registers client scripts through the AJAX script manager when it is
/// available, otherwise through the page's client script manager.
/// </summary>
internal static class ScriptManagerProxy
{
	#region Fields
	/// <summary>
	/// Set last in Initialize, after every handle has been assigned; the unlocked check lets later
	/// calls skip the lock.
	/// </summary>
	private static bool _initialized;
	private static MethodInfo _registerClientScriptResource;
	private static MethodInfo _registerClientScriptBlock;
	private static MethodInfo _registerStartupScript;
	private static MethodInfo _registerHiddenField;
	private static MethodInfo _registerClientScriptInclude;
	private static MethodInfo _getCurrent;
	private static PropertyInfo _isInAsyncPostBack;
	private static readonly object _syncRoot = new object();
	#endregion

	#region Methods
	/// <summary>
	/// Looks up the script manager type and its methods once.
	/// </summary>
	private static void Initialize()
	{
		if (_initialized)
		{
			return;
		}
		lock (_syncRoot)
		{
			if (_initialized)
			{
				return;
			}
			// Only assemblies already loaded at the first call are scanned. If the extensions
			// assembly loads later, the fallback is still used for the rest of the AppDomain's
			// life.
			Assembly[] assemblies = AppDomain.CurrentDomain.GetAssemblies();
			Assembly extensions = null;
			// Chooses the namespace: System.Web.Extensions gives "System.Web.UI.ScriptManager",
			// while Microsoft.Web.Extensions gives "Microsoft.Web.UI.ScriptManager". The trailing
			// comma in each test matches the exact assembly name rather than a longer name that
			// shares the prefix.
			string prefix = "System";
			foreach (Assembly assembly in assemblies)
			{
				if (assembly.FullName.StartsWith("System.Web.Extensions,"))
				{
					extensions = assembly;
					break;
				}
				if (assembly.FullName.StartsWith("Microsoft.Web.Extensions,"))
				{
					prefix = "Microsoft";
					extensions = assembly;
					break;
				}
			}
			Type scriptManager = null;
			if (extensions != null)
			{
				// Passing false makes GetType return null instead of throwing, so an unresolvable
				// type leaves every handle null.
				scriptManager = Type.GetType(prefix + ".Web.UI.ScriptManager, " + extensions.FullName, false);
			}
			if (scriptManager != null)
			{
				// Lookups use exact parameter types; any overload that does not exist yields null,
				// and the method that uses it falls back to ClientScript. The handles are invoked
				// with a null target, so they are used as static methods.
				_registerClientScriptResource = scriptManager.GetMethod("RegisterClientScriptResource", new Type[] { typeof(Control), typeof(Type), typeof(string) });
				_registerStartupScript = scriptManager.GetMethod("RegisterStartupScript", new Type[] { typeof(Control), typeof(Type), typeof(string), typeof(string), typeof(bool) });
				_registerClientScriptBlock = scriptManager.GetMethod("RegisterClientScriptBlock", new Type[] { typeof(Control), typeof(Type), typeof(string), typeof(string), typeof(bool) });
				_registerHiddenField = scriptManager.GetMethod("RegisterHiddenField", new Type[] { typeof(Control), typeof(string), typeof(string) });
				_registerClientScriptInclude = scriptManager.GetMethod("RegisterClientScriptInclude", new Type[] { typeof(Control), typeof(Type), typeof(string), typeof(string) });
				_getCurrent = scriptManager.GetMethod("GetCurrent", new Type[] { typeof(Page) });
				_isInAsyncPostBack = scriptManager.GetProperty("IsInAsyncPostBack");
			}
			// Set even when no manager type was found, so the assembly scan never repeats.
			_initialized = true;
		}
	}

	/// <summary>
	/// Gets whether the page of the control is in an asynchronous postback.
	/// </summary>
	public static bool IsInAsyncPostBack(Control control)
	{
		Initialize();
		if (_getCurrent != null && _isInAsyncPostBack != null)
		{
			// GetCurrent yields null when the page holds no manager instance, which produces false
			// rather than an exception.
			object current = _getCurrent.Invoke(null, new object[] { control.Page });
			if (current != null)
			{
				return (bool)_isInAsyncPostBack.GetValue(current, null);
			}
		}
		return false;
	}

	/// <summary>
	/// Registers an embedded script resource.
	/// </summary>
	public static void RegisterClientScriptResource(Control control, Type type, string resourceName)
	{
		Initialize();
		if (_registerClientScriptResource != null)
		{
			_registerClientScriptResource.Invoke(null, new object[] { control, type, resourceName });
			return;
		}
		// Fallback when no AJAX handle exists; this requires control.Page to be non-null.
		control.Page.ClientScript.RegisterClientScriptResource(type, resourceName);
	}

	/// <summary>
	/// Registers a client script block without script tags.
	/// </summary>
	public static void RegisterClientScriptBlock(Control control, Type type, string key, string script)
	{
		Initialize();
		// Delegates with addScriptTags false, so the caller's script must already contain its own
		// script tags if it needs them.
		RegisterClientScriptBlock(control, type, key, script, false);
	}

	/// <summary>
	/// Registers a client script block.
	/// </summary>
	public static void RegisterClientScriptBlock(Control control, Type type, string key, string script, bool addScriptTags)
	{
		Initialize();
		if (_registerClientScriptResource != null)
		{
			_registerClientScriptBlock.Invoke(null, new object[] { control, type, key, script, addScriptTags });
			return;
		}
		control.Page.ClientScript.RegisterClientScriptBlock(type, key, script, addScriptTags);
	}

	/// <summary>
	/// Registers a startup script without script tags.
	/// </summary>
	public static void RegisterStartupScript(Control control, Type type, string key, string script)
	{
		Initialize();
		RegisterStartupScript(control, type, key, script, false);
	}

	/// <summary>
	/// Registers a startup script.
	/// </summary>
	public static void RegisterStartupScript(Control control, Type type, string key, string script, bool addScriptTags)
	{
		Initialize();
		if (_registerClientScriptResource != null)
		{
			_registerStartupScript.Invoke(null, new object[] { control, type, key, script, addScriptTags });
			return;
		}
		control.Page.ClientScript.RegisterStartupScript(type, key, script, addScriptTags);
	}

	/// <summary>
	/// Registers a hidden field.
	/// </summary>
	public static void RegisterHiddenField(Control control, string name, string value)
	{
		Initialize();
		if (_registerHiddenField != null)
		{
			_registerHiddenField.Invoke(null, new object[] { control, name, value });
			return;
		}
		control.Page.ClientScript.RegisterHiddenField(name, value);
	}

	/// <summary>
	/// Registers a client script include.
	/// </summary>
	public static void RegisterClientScriptInclude(Control control, Type type, string key, string url)
	{
		Initialize();
		if (_registerClientScriptInclude != null)
		{
			_registerClientScriptInclude.Invoke(null, new object[] { control, type, key, url });
			return;
		}
		control.Page.ClientScript.RegisterClientScriptInclude(type, key, url);
	}
	#endregion
}
