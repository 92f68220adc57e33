/*
 * Finds an embedded web resource by name suffix across every loaded assembly and registers the
 * highest version found with the page. A candidate's version is read from characters at fixed
 * positions near the start of its resource stream; a higher major wins, then a higher minor. Both
 * RegisterResource overloads share the same search and differ only in registering through a
 * ClientScriptManager or through ClientScriptHelper.
 */
using System;
using System.Web;
using System.Security.Permissions;
using System.Reflection;
using System.IO;
using System.Web.UI;

namespace C1.Web.Util
{
    internal class WebResourceRegistrar
    {
        /// <summary>
        /// Default values mean no match; FindResource treats Major 0 as not found.
        /// </summary>
        struct ResourceMatch
        {
            public string Name;
            public int Major;
            public int Minor;
            public Type ContainingType;

        }

        public static void RegisterResource(Type type, ClientScriptManager clientScript, string resourceName)
        {
            System.Type resourceType;
            string resourceNameEffective = FindResource(resourceName, out resourceType);
            clientScript.RegisterClientScriptResource(resourceType, resourceNameEffective);
        }

        public static void RegisterResource(Type type, Control control, string resourceName)
        {
            System.Type resourceType;
            string resourceNameEffective = FindResource(resourceName, out resourceType);
            ClientScriptHelper.RegisterClientScriptResource(control, resourceType, resourceNameEffective);
        }

        /// <summary>
        /// Checks each WebResource attribute whose name ends with resourceName, ignoring case.
        /// Bytes 3 to 6 of the stream must hold a digit, a dot and two digits; for example 2.05
        /// gives Major 2 and Minor 5. Without the dot the match is ignored, and a later match in
        /// the same assembly overwrites an earlier one.
        /// </summary>
        static ResourceMatch FindResource(Assembly asm, string resourceName)
        {
            ReflectionPermission r = new ReflectionPermission(ReflectionPermissionFlag.MemberAccess);
            // Throws a SecurityException when the callers lack reflection member-access
            // permission.
            r.Demand();

            ResourceMatch ret = new ResourceMatch();
            object[] attrs = asm.GetCustomAttributes(false);
            foreach (object attr in attrs)
            {
                if (attr is WebResourceAttribute)
                {
                    WebResourceAttribute webResourceAttr = (WebResourceAttribute)attr;
                    if (webResourceAttr.WebResource.EndsWith(resourceName, StringComparison.InvariantCultureIgnoreCase))
                    {
                        String name = webResourceAttr.WebResource;
                        Stream stream = asm.GetManifestResourceStream(name);
                        // The first three bytes are skipped without being inspected.
                        stream.ReadByte();
                        stream.ReadByte();
                        stream.ReadByte();
                        int nMajor = stream.ReadByte();
                        int nDot = stream.ReadByte();
                        int nMinorTens = stream.ReadByte();
                        int nMinorUnits = stream.ReadByte();
                        bool hasDot = (Convert.ToChar(nDot) == '.');
                        if (hasDot)
                        {
                            ret.Major = Int16.Parse(Convert.ToChar(nMajor).ToString());
                            ret.Minor = Int32.Parse(Convert.ToChar(nMinorTens).ToString() + Convert.ToChar(nMinorUnits).ToString());
                            ret.Name = name;
                            // The first type of the assembly serves as the registration type,
                            // which identifies the assembly holding the resource.
                            ret.ContainingType = asm.GetTypes()[0];
                        }
                    }
                }
            }
            return ret;
        }

        static string FindResource(string resourceName, out Type resourceType)
        {
            AppDomain d = AppDomain.CurrentDomain;
            Assembly[] assemblyarr = d.GetAssemblies();
            ResourceMatch best = new ResourceMatch();
            foreach (Assembly i in assemblyarr)
            {
                ResourceMatch ret = FindResource(i, resourceName);
                // The strict comparison keeps the earlier assembly when two versions tie.
                if (ret.Major > best.Major || (ret.Major == best.Major && ret.Minor > best.Minor))
                    best = ret;
            }
            // Major 0 means no match with a dot was found; a resource whose major digit is 0 is
            // also treated as missing.
            if (best.Major == 0)
            {
                throw new Exception(string.Format("Can not find resource {0}", resourceName));
            }
            resourceType = best.ContainingType;
            return best.Name;
        }
    }
}
