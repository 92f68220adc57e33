/*
 * Declares the COM interop types of the type library. Each coclass interface carries the CoClass
 * attribute, so C# code can write new Login() and get an instance of its class. The event
 * interfaces route handler additions and removals through the event provider types that their
 * ComEventInterface attributes name. Application joins its methods interface with the event
 * interface, so one reference can make calls and subscribe to events. ApplicationClass declares
 * the same eight events as extern members.
 */
namespace VellaVan
{
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    // The type library's enums that no file of this part holds; no caller reads their members.
    public enum PeachwPermissionSummaryType { }
    /// <summary>
    /// The enums are kept empty, so any value from COM passes through as a bare number.
    /// </summary>
    public enum PeachwPermissionTaskType { }
    public enum PeachwPayeeType { }
    public enum SetupCheckListItems { }

    // The coclass interfaces: each is its class's default interface, under the same IID.
    [ComImport, Guid("E75D437C-53F8-43B3-A46B-77D67B6D4B27"), CoClass(typeof(ApplicationClass))]
    public interface Application : IApplication, _IApplicationEvents_Event { }

    /// <summary>
    /// new Login() in C# creates a LoginClass and returns it cast to this interface, which COM
    /// queries under this Guid; if the Guid did not match the interface the object implements, that
    /// cast would fail.
    /// </summary>
    [ComImport, Guid("68570996-0A96-4F39-9ED1-2443770194DC"), CoClass(typeof(LoginClass))]
    public interface Login : ILogin { }

    [ComImport, Guid("C97D6D58-AEE2-4943-B505-1CCDBC2F298A"), CoClass(typeof(LoginSelectorClass))]
    public interface LoginSelector : ILoginSelector { }

    /// <summary>
    /// Import is based on IImport2, so calls through Import reach only the members of that
    /// interface and the ones it inherits.
    /// </summary>
    [ComImport, Guid("39A54599-927D-4C46-9CBE-34ED52BBEBD5"), CoClass(typeof(ImportClass))]
    public interface Import : IImport2 { }

    [ComImport, Guid("68D7672A-FFAD-472F-BB11-EFD961366DE9"), CoClass(typeof(ExportClass))]
    public interface Export : IExport { }

    /// <summary>
    /// CompanyInfoList follows the same pattern as the others: new CompanyInfoList() yields a
    /// CompanyInfoListClass that is seen through ICompanyInfoList.
    /// </summary>
    [ComImport, Guid("B7EF534F-89E2-4CF1-B844-3C4AE2F1A7E6"), CoClass(typeof(CompanyInfoListClass))]
    public interface CompanyInfoList : ICompanyInfoList { }

    // The events of the source interfaces, served through the connection points by the event providers.
    [ComEventInterface(typeof(_IApplicationEvents), typeof(_IApplicationEvents_EventProvider)), ComVisible(false), TypeLibType((short)16)]
    public interface _IApplicationEvents_Event
    {
        /// <summary>
        /// Adding a handler to one of these events on an object cast to this interface sends the
        /// add to _IApplicationEvents_EventProvider. ComVisible(false) keeps this managed-side
        /// interface out of COM's view.
        /// </summary>
        event _IApplicationEvents_OnShutdownEventHandler OnShutdown;
        event _IApplicationEvents_OnChangeSystemDateEventHandler OnChangeSystemDate;
        event _IApplicationEvents_OnModalRequestEventHandler OnModalRequest;
        event _IApplicationEvents_OnCompanyCloseEventHandler OnCompanyClose;
        event _IApplicationEvents_OnImportPostEventHandler OnImportPost;
        event _IApplicationEvents_OnImportPostExEventHandler OnImportPostEx;
        event _IApplicationEvents_OnNavigateEventHandler OnNavigate;
        event _IApplicationEvents_OnUnloadPageEventHandler OnUnloadPage;
    }

    /// <summary>
    /// The single OnCloseWindow event is wired through _ISetupCheckListEvents_EventProvider in the
    /// same way as the application events.
    /// </summary>
    [ComEventInterface(typeof(_ISetupCheckListEvents), typeof(_ISetupCheckListEvents_EventProvider)), ComVisible(false), TypeLibType((short)16)]
    public interface _ISetupCheckListEvents_Event
    {
        event _ISetupCheckListEvents_OnCloseWindowEventHandler OnCloseWindow;
    }

    /// <summary>
    /// The create, update and delete events are served by _IPurchaseEventSinkEvents_EventProvider.
    /// </summary>
    [ComEventInterface(typeof(_IPurchaseEventSinkEvents), typeof(_IPurchaseEventSinkEvents_EventProvider)), ComVisible(false), TypeLibType((short)16)]
    public interface _IPurchaseEventSinkEvents_Event
    {
        event _IPurchaseEventSinkEvents_OnCreateEventHandler OnCreate;
        event _IPurchaseEventSinkEvents_OnUpdateEventHandler OnUpdate;
        event _IPurchaseEventSinkEvents_OnDeleteEventHandler OnDelete;
    }

    public partial class ApplicationClass
    {
        /// <summary>
        /// The events are declared extern, so they have no C# body. They carry the same names and
        /// handler types as _IApplicationEvents_Event.
        /// </summary>
        public virtual extern event _IApplicationEvents_OnShutdownEventHandler OnShutdown;
        public virtual extern event _IApplicationEvents_OnChangeSystemDateEventHandler OnChangeSystemDate;
        public virtual extern event _IApplicationEvents_OnModalRequestEventHandler OnModalRequest;
        public virtual extern event _IApplicationEvents_OnCompanyCloseEventHandler OnCompanyClose;
        public virtual extern event _IApplicationEvents_OnImportPostEventHandler OnImportPost;
        public virtual extern event _IApplicationEvents_OnImportPostExEventHandler OnImportPostEx;
        public virtual extern event _IApplicationEvents_OnNavigateEventHandler OnNavigate;
        public virtual extern event _IApplicationEvents_OnUnloadPageEventHandler OnUnloadPage;
    }
}
