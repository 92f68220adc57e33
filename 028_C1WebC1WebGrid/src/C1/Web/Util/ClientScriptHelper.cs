/*
 * Routes client script registration through the ASP.NET AJAX ScriptManager when its assembly is
 * loaded, and through the page's ClientScriptManager otherwise. initHelper does its assembly scan
 * once per AppDomain under a lock: it searches loaded assemblies for System.Web.Extensions or
 * Microsoft.Web.Extensions, resolves ScriptManager from the first one found, and caches reflected
 * MethodInfo and PropertyInfo objects in static fields. Each public method calls initHelper first,
 * then either invokes a cached static ScriptManager member or falls back to Page.ClientScript. The
 * cache is filled once, so an assembly loaded after the first call is not picked up.
 */
using System;
using System.Web.UI;
using System.Reflection;

namespace C1.Web.Util
{
    internal static class ClientScriptHelper
    {
        static readonly object SyncRoot = new Object();
        /// <summary>
        /// Set only after every lookup finishes, so later calls skip the scan; it stays true even
        /// when no ScriptManager was found, which leaves every cached member null for good.
        /// </summary>
        static bool s_c1InitCompleted = false;
        /// <summary>
        /// Each cached member stays null when the assembly, type or overload is absent; callers
        /// test for null to choose the fallback path.
        /// </summary>
        static MethodInfo s_mi_RegisterClientScriptResource = null;
        static MethodInfo s_mi_RegisterClientScriptBlock = null;
        static MethodInfo s_mi_RegisterStartupScript = null;
        static MethodInfo s_mi_RegisterHiddenField = null;
        static MethodInfo s_mi_RegisterClientScriptInclude = null;
        static MethodInfo s_mi_ScriptManagerGetCurrent = null;
        static PropertyInfo s_pi_IsInAsyncPostBack = null;

        private static void initHelper()
        {
            // Checked outside the lock for a cheap fast path and again inside it, so threads that
            // waited on the lock do not repeat the scan.
            if (!s_c1InitCompleted)
            {
                lock (SyncRoot)
                {
                    if (!s_c1InitCompleted)
                    {
                        AppDomain appDomain = AppDomain.CurrentDomain;
                        Assembly[] assemblies = appDomain.GetAssemblies();
                        Assembly asmScriptManager = null;
                        // Namespace prefix for ScriptManager; it changes only for the
                        // Microsoft.Web.Extensions assembly, giving Microsoft.Web.UI.ScriptManager
                        // instead of System.Web.UI.ScriptManager.
                        String scriptManagerName = "System";
                        // Stops at the first matching assembly in GetAssemblies order; if neither
                        // is loaded, asmScriptManager stays null and nothing is cached.
                        foreach (Assembly i in assemblies)
                        {
                            if (i.FullName.StartsWith("System.Web.Extensions,"))
                            {
                                asmScriptManager = i;
                                break;
                            }
                            else if (i.FullName.StartsWith("Microsoft.Web.Extensions,"))
                            {
                                scriptManagerName = "Microsoft";
                                asmScriptManager = i;
                                break;
                            }
                        }

                        Type scriptManagerType = null;
                        if (asmScriptManager != null)
                        {
                            // Qualifying with the assembly's full name binds to that loaded
                            // assembly; throwOnError false yields null instead of an exception
                            // when the type is not there.
                            scriptManagerType = Type.GetType(scriptManagerName + ".Web.UI.ScriptManager, " + asmScriptManager.FullName, false);
                        }
                        if (scriptManagerType != null)
                        {
                            // An explicit parameter list picks the static overload whose first
                            // argument is a Control; a missing overload leaves its field null.
                            s_mi_RegisterClientScriptResource = scriptManagerType.GetMethod("RegisterClientScriptResource", new Type[] { typeof(Control), typeof(Type), typeof(string) });
                            s_mi_RegisterStartupScript = scriptManagerType.GetMethod("RegisterStartupScript", new Type[] { typeof(Control), typeof(Type),
                                typeof(string), typeof(string), typeof(Boolean) });
                            s_mi_RegisterClientScriptBlock = scriptManagerType.GetMethod("RegisterClientScriptBlock", new Type[] { typeof(Control), typeof(Type),
                                typeof(string), typeof(string), typeof(Boolean) });
                            s_mi_RegisterHiddenField = scriptManagerType.GetMethod("RegisterHiddenField", new Type[] { typeof(Control), typeof(string), typeof(string) });
                            s_mi_RegisterClientScriptInclude = scriptManagerType.GetMethod("RegisterClientScriptInclude", new Type[] { typeof(Control), typeof(Type),
                                typeof(string), typeof(string) });
                            s_mi_ScriptManagerGetCurrent = scriptManagerType.GetMethod("GetCurrent", new Type[] { typeof(System.Web.UI.Page) });
                            s_pi_IsInAsyncPostBack = scriptManagerType.GetProperty("IsInAsyncPostBack");
                        }

                        s_c1InitCompleted = true;
                    }
                }
            }
        }

        /// <summary>
        /// Returns true only when ScriptManager was resolved, the page holds a ScriptManager
        /// instance and that instance reports an asynchronous postback; otherwise false.
        /// </summary>
        public static bool IsInAsyncPostBack(System.Web.UI.Control ctrl)
        {
            initHelper();
            if (s_mi_ScriptManagerGetCurrent != null && s_pi_IsInAsyncPostBack != null)
            {
                // GetCurrent is static, so the invoke target is null; a null result means the page
                // holds no ScriptManager.
                object o = s_mi_ScriptManagerGetCurrent.Invoke(null, new object[] { ctrl.Page });
                if (o != null)
                {
                    return (bool)s_pi_IsInAsyncPostBack.GetValue(o, null);
                }
            }
            return false;
        }

        public static void RegisterClientScriptResource(System.Web.UI.Control ctrl, Type type, string resourceName)
        {
            initHelper();
            if (s_mi_RegisterClientScriptResource != null)
            {
                s_mi_RegisterClientScriptResource.Invoke(null, new object[] { ctrl, type, resourceName });
            }
            else
            {
                ctrl.Page.ClientScript.RegisterClientScriptResource(type, resourceName);
            }
        }

        /// <summary>
        /// Passing false for addScriptTags means script must already carry its own script tags.
        /// </summary>
        public static void RegisterClientScriptBlockQuiet(System.Web.UI.Control ctrl, Type type, string key, string script)
        {
            initHelper();
            RegisterClientScriptBlock(ctrl, type, key, script, false);
        }

        public static void RegisterClientScriptBlock(System.Web.UI.Control ctrl, Type type, string key, string script, bool addScriptTags)
        {
            initHelper();
            if (s_mi_RegisterClientScriptResource != null)
            {
                s_mi_RegisterClientScriptBlock.Invoke(null, new object[] { ctrl, type, key, script, addScriptTags });
            }
            else
            {
                ctrl.Page.ClientScript.RegisterClientScriptBlock(type, key, script, addScriptTags);
            }
        }

        public static void RegisterClientScriptBlockDefault(System.Web.UI.Control ctrl, Type type, string key, string script)
        {
            initHelper();
            RegisterStartupScript(ctrl, type, key, script, false);
        }

        public static void RegisterStartupScript(System.Web.UI.Control ctrl, Type type, string key, string script, bool addScriptTags)
        {
            initHelper();
            if (s_mi_RegisterClientScriptResource != null)
            {
                s_mi_RegisterStartupScript.Invoke(null, new object[] { ctrl, type, key, script, addScriptTags });
            }
            else
            {
                ctrl.Page.ClientScript.RegisterStartupScript(type, key, script, addScriptTags);
            }
        }

        /// <summary>
        /// Both paths emit a hidden input named key whose value is the script argument.
        /// </summary>
        public static void RegisterHiddenField(System.Web.UI.Control ctrl, string key, string script)
        {
            initHelper();
            if (s_mi_RegisterHiddenField != null)
            {
                s_mi_RegisterHiddenField.Invoke(null, new object[] { ctrl, key, script });
            }
            else
            {
                ctrl.Page.ClientScript.RegisterHiddenField(key, script);
            }
        }

        /// <summary>
        /// type and key together identify the include, so a second registration with the same pair
        /// is ignored.
        /// </summary>
        public static void RegisterClientScriptInclude(System.Web.UI.Control ctrl, Type type, string key, string url)
        {
            initHelper();
            if (s_mi_RegisterClientScriptInclude != null)
            {
                s_mi_RegisterClientScriptInclude.Invoke(null, new object[] { ctrl, type, key, url });
            }
            else
            {
                ctrl.Page.ClientScript.RegisterClientScriptInclude(type, key, url);
            }
        }
    }
}
