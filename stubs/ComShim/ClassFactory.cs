// Stand-in for COM's class registry (HKEY_CLASSES_ROOT\CLSID), which Mono on Linux lacks.
// libole32.so calls CreateInstance for each CoCreateInstance: it finds the stand-in class whose
// [Guid] is the CLSID asked for, in the loaded assemblies or the DLLs beside the program, makes it,
// and returns Mono's COM callable wrapper for the interface asked for.
using System;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Runtime.InteropServices;

namespace ComShim
{
    public static class ClassFactory
    {
        static readonly Guid IID_IUnknown = new Guid("00000000-0000-0000-C000-000000000046");

        public static IntPtr CreateInstance(string clsid, string iid)
        {
            Type type = FindClass(new Guid(clsid));
            if (type == null) return IntPtr.Zero;
            object instance = Activator.CreateInstance(type);
            Guid interfaceId = new Guid(iid);
            if (interfaceId == IID_IUnknown) return Marshal.GetIUnknownForObject(instance);
            Type itf = type.GetInterfaces().FirstOrDefault(i => i.GUID == interfaceId);
            return itf == null ? IntPtr.Zero : Marshal.GetComInterfaceForObject(instance, itf);
        }

        [DllImport("ole32.dll")]
        static extern IntPtr ComShimWrap(IntPtr inner);

        /// <summary>
        /// What a stand-in returns for an interface-typed result: its object as the caller would get it
        /// from a COM server (a COM object behind a proxy), not as the managed object itself.
        /// </summary>
        public static object Wrap(object instance, Type itf)
        {
            return Marshal.GetObjectForIUnknown(ComShimWrap(Marshal.GetComInterfaceForObject(instance, itf)));
        }

        static Type FindClass(Guid clsid)
        {
            Type found = FindIn(AppDomain.CurrentDomain.GetAssemblies(), clsid);
            if (found != null) return found;
            foreach (string file in Directory.GetFiles(AppDomain.CurrentDomain.BaseDirectory, "*.dll"))
            {
                try { found = FindIn(new[] { Assembly.LoadFrom(file) }, clsid); }
                catch (BadImageFormatException) { }
                if (found != null) return found;
            }
            return null;
        }

        static Type FindIn(Assembly[] assemblies, Guid clsid)
        {
            foreach (Assembly assembly in assemblies)
            {
                Type[] types;
                try { types = assembly.GetTypes(); }
                catch (ReflectionTypeLoadException e) { types = e.Types.Where(t => t != null).ToArray(); }
                foreach (Type t in types)
                    if (t.IsClass && !t.IsImport && t.IsDefined(typeof(GuidAttribute), false) && t.GUID == clsid)
                        return t;
            }
            return null;
        }
    }
}
