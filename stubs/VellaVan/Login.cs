// Stand-in for the accounting program's COM server (the VellaVan type library's Login class, CLSID
// A9B3DF96-...), which can't be had here. `New LoginClass()` reaches it through stubs/ComShim (libole32.so).
// Each company is a folder named after it under VELLAVAN_COMPANIES (else "VellaVan" in the local
// application data), holding its lists as PAW XML files; GetApplication opens one.
using System;
using System.IO;
using System.Runtime.InteropServices;
using VellaVan;

namespace VellaVanServer
{
    [ComVisible(true), Guid("A9B3DF96-2C39-4E30-BAE6-8EE2EB2DE56A"), ClassInterface(ClassInterfaceType.None)]
    public class Login : ILogin
    {
        public static string CompaniesFolder
        {
            get { return Environment.GetEnvironmentVariable("VELLAVAN_COMPANIES") ?? Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "VellaVan"); }
        }

        public object GetApplication(string sName, string sPassword)
        {
            string folder = Path.Combine(CompaniesFolder, sName);
            if (!Directory.Exists(folder)) throw new COMException("The company '" + sName + "' cannot be opened.", unchecked((int)0x80004005));
            return new CompanyApplication(folder);
        }
    }
}
