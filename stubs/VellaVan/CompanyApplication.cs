// Stand-in for the accounting program's Application object (VellaVan's ApplicationClass): one open
// company, whose lists CreateImporter and CreateExporter read and write. It goes back to the caller
// as itself, so its events reach the handlers directly.
using System.Collections.Generic;
using System.Runtime.InteropServices;
using VellaVan;

namespace VellaVanServer
{
    [ComVisible(true), ClassInterface(ClassInterfaceType.None)]
    public partial class CompanyApplication : Application
    {
        static readonly List<CompanyApplication> running = new List<CompanyApplication>();
        readonly string folder;

        internal CompanyApplication(string folder)
        {
            this.folder = folder;
            lock (running) running.Add(this);
        }

        public object CreateImporter(PeachwIEObj eImpObj) => new Importer(CompanyList.Of(folder, eImpObj));
        public object CreateExporter(PeachwIEObj eExpObj) => new Exporter(CompanyList.Of(folder, eExpObj));

        /// <summary>The accounting program closes: every Application it handed out raises OnShutdown.</summary>
        public static void Shutdown()
        {
            CompanyApplication[] apps;
            lock (running) { apps = running.ToArray(); running.Clear(); }
            foreach (CompanyApplication app in apps) app.OnShutdown?.Invoke();
        }

        public event _IApplicationEvents_OnShutdownEventHandler OnShutdown;
        public event _IApplicationEvents_OnChangeSystemDateEventHandler OnChangeSystemDate;
        public event _IApplicationEvents_OnModalRequestEventHandler OnModalRequest;
        public event _IApplicationEvents_OnCompanyCloseEventHandler OnCompanyClose;
        public event _IApplicationEvents_OnImportPostEventHandler OnImportPost;
        public event _IApplicationEvents_OnImportPostExEventHandler OnImportPostEx;
        public event _IApplicationEvents_OnNavigateEventHandler OnNavigate;
        public event _IApplicationEvents_OnUnloadPageEventHandler OnUnloadPage;
    }
}
