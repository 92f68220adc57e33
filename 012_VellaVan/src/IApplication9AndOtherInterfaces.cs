/*
 * Declares managed views of COM interfaces so .NET code can call an existing COM server. Each
 * interface is ComImport with a fixed interface GUID, and each member carries a DispId and
 * marshaling rules for strings (BSTR), money (CY), variants and SAFEARRAYs. A caller gets a COM
 * object, casts it to one of these types, and the runtime turns each call into a COM call. The
 * query members return whole columns as separate arrays. The import and export interfaces take
 * settings through separate calls before a parameterless Import or Export. IImport2 restates
 * IImport's members so its layout lines up with the base.
 */
namespace VellaVan {
    using System;
    using System.Runtime.InteropServices;
    
    
    /// <summary>
    /// With no InterfaceType attribute the runtime treats this interface as dual, so early-bound
    /// calls use vtable slots taken from declaration order. Inserting, removing or reordering
    /// members shifts every later slot even though the DispIds stay put. The GUID must match the
    /// server's interface ID, or the cast to this type throws InvalidCastException.
    /// </summary>
    [System.Runtime.InteropServices.TypeLibTypeAttribute(((short)(4160)))]
    [System.Runtime.InteropServices.GuidAttribute("360D1907-DE59-443C-9D66-B5075AAFA911")]
    [System.Runtime.InteropServices.ComImportAttribute()]
    public interface IApplication9 {
        
        /// <summary>
        /// The bool result uses the default COM interop marshaling for bool, VARIANT_BOOL, so the
        /// server's -1 and 0 arrive as true and false.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(16)]
        bool CurrentUserHasFullAccess(PeachwPermissionSummaryType PermSummaryType) ;
        
        /// <summary>
        /// The enum crosses as a 32-bit integer, so a value the server returns that matches no
        /// declared member still arrives typed as PeachwAccessLevel and is not rejected.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(17)]
        PeachwAccessLevel GetUserAccessLevel(PeachwPermissionTaskType PermTaskType) ;
        
        /// <summary>
        /// MarshalAs Struct on an object parameter sends it as a VARIANT, so value can be a boxed
        /// primitive, a string or a COM object, and a null reference goes across as an empty
        /// VARIANT.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(18)]
        void OpenWindow(PeachBusObjects busobj, [System.Runtime.InteropServices.MarshalAsAttribute(UnmanagedType.Struct)] object value) ;
        
        [System.Runtime.InteropServices.DispIdAttribute(19)]
        void OpenReport(PeachReportObjects rptobj) ;
        
        [System.Runtime.InteropServices.DispIdAttribute(20)]
        void OpenFinancialStatement(PeachFinancialStatementObjects fsobj) ;
        
        /// <summary>
        /// Both out values arrive as CY, a 64-bit integer scaled by 10,000, so they carry at most
        /// four decimal places: a raw 1234567 becomes 123.4567m. AsOfDate is marshaled as an OLE
        /// DATE.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(21)]
        void GetYTDAccountInfo([System.Runtime.InteropServices.MarshalAsAttribute(UnmanagedType.BStr)] string acctID, System.DateTime AsOfDate, [System.Runtime.InteropServices.MarshalAsAttribute(UnmanagedType.Currency)] out decimal balance, [System.Runtime.InteropServices.MarshalAsAttribute(UnmanagedType.Currency)] out decimal budget) ;
        
        /// <summary>
        /// Same signature as GetYTDAccountInfo at a different DispId, so swapping the two calls
        /// still compiles and only the results differ.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(22)]
        void GetPeriodAccountInfo([System.Runtime.InteropServices.MarshalAsAttribute(UnmanagedType.BStr)] string acctID, System.DateTime AsOfDate, [System.Runtime.InteropServices.MarshalAsAttribute(UnmanagedType.Currency)] out decimal balance, [System.Runtime.InteropServices.MarshalAsAttribute(UnmanagedType.Currency)] out decimal budget) ;
        
        /// <summary>
        /// Returns three separate CY amounts and no combined total, so any net figure has to be
        /// worked out by the caller.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(23)]
        void GetYTDNetIncome(System.DateTime AsOfDate, [System.Runtime.InteropServices.MarshalAsAttribute(UnmanagedType.Currency)] out decimal revenue, [System.Runtime.InteropServices.MarshalAsAttribute(UnmanagedType.Currency)] out decimal cost_of_sales, [System.Runtime.InteropServices.MarshalAsAttribute(UnmanagedType.Currency)] out decimal expenses) ;
        
        /// <summary>
        /// Same shape as GetYTDNetIncome at DispId 24. All three outputs are CY with four decimal
        /// places.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(24)]
        void GetPeriodNetIncome(System.DateTime AsOfDate, [System.Runtime.InteropServices.MarshalAsAttribute(UnmanagedType.Currency)] out decimal revenue, [System.Runtime.InteropServices.MarshalAsAttribute(UnmanagedType.Currency)] out decimal cost_of_sales, [System.Runtime.InteropServices.MarshalAsAttribute(UnmanagedType.Currency)] out decimal expenses) ;
        
        /// <summary>
        /// addin and key go across as BSTRs. value goes as a VARIANT, so its runtime type travels
        /// with it.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(25)]
        void WriteUserPreference([System.Runtime.InteropServices.MarshalAsAttribute(UnmanagedType.BStr)] string addin, [System.Runtime.InteropServices.MarshalAsAttribute(UnmanagedType.BStr)] string key, [System.Runtime.InteropServices.MarshalAsAttribute(UnmanagedType.Struct)] object value) ;
        
        /// <summary>
        /// The VARIANT result is converted back to a boxed .NET object, so callers check or cast
        /// its runtime type. An empty VARIANT comes back as null.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(26)]
        [return: System.Runtime.InteropServices.MarshalAsAttribute(UnmanagedType.Struct)]
        object ReadUserPreference([System.Runtime.InteropServices.MarshalAsAttribute(UnmanagedType.BStr)] string addin, [System.Runtime.InteropServices.MarshalAsAttribute(UnmanagedType.BStr)] string key, [System.Runtime.InteropServices.MarshalAsAttribute(UnmanagedType.Struct)] object defaultValue) ;
        
        [System.Runtime.InteropServices.DispIdAttribute(27)]
        void DeleteUserPreference([System.Runtime.InteropServices.MarshalAsAttribute(UnmanagedType.BStr)] string addin, [System.Runtime.InteropServices.MarshalAsAttribute(UnmanagedType.BStr)] string key) ;
        
        /// <summary>
        /// OutAttribute on an out parameter restates what out already implies. System.Array
        /// marshals as a SAFEARRAY of unspecified element type, so FromDate and ToDate come back
        /// with whatever element type and lower bound the server built. Read them with GetValue, or
        /// check before casting.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(28)]
        void GetAccountingPeriods([System.Runtime.InteropServices.OutAttribute()] out int PeriodsPerYear, [System.Runtime.InteropServices.OutAttribute()] out int CurrentPeriod, [System.Runtime.InteropServices.OutAttribute()] out System.Array FromDate, [System.Runtime.InteropServices.OutAttribute()] out System.Array ToDate) ;
        
        /// <summary>
        /// The three outputs are independent SAFEARRAYs. Their element types and bounds are set by
        /// the server, not by this declaration.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(29)]
        void GetARAging([System.Runtime.InteropServices.OutAttribute()] out System.Array Days, [System.Runtime.InteropServices.OutAttribute()] out System.Array Label, [System.Runtime.InteropServices.OutAttribute()] out System.Array Total) ;
        
        [System.Runtime.InteropServices.DispIdAttribute(30)]
        void GetAPAging([System.Runtime.InteropServices.OutAttribute()] out System.Array Days, [System.Runtime.InteropServices.OutAttribute()] out System.Array Label, [System.Runtime.InteropServices.OutAttribute()] out System.Array Total) ;
        
        /// <summary>
        /// Type here is a parameter name, not System.Type. Each out value is a SAFEARRAY typed only
        /// as System.Array.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(31)]
        void GetActiveAccounts([System.Runtime.InteropServices.OutAttribute()] out System.Array ID, [System.Runtime.InteropServices.OutAttribute()] out System.Array Type, [System.Runtime.InteropServices.OutAttribute()] out System.Array Description) ;
        
        /// <summary>
        /// MinimumDaysOverdue is a plain 32-bit int. Each of the nine results comes back as its own
        /// SAFEARRAY by reference.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(32)]
        void GetOverdueInvoices(int MinimumDaysOverdue, [System.Runtime.InteropServices.OutAttribute()] out System.Array DueDate, [System.Runtime.InteropServices.OutAttribute()] out System.Array InvoiceNo, [System.Runtime.InteropServices.OutAttribute()] out System.Array CustomerName, [System.Runtime.InteropServices.OutAttribute()] out System.Array TransactionAmount, [System.Runtime.InteropServices.OutAttribute()] out System.Array CustomerID, [System.Runtime.InteropServices.OutAttribute()] out System.Array PostOrder, [System.Runtime.InteropServices.OutAttribute()] out System.Array AppliedPaymentsAmount, [System.Runtime.InteropServices.OutAttribute()] out System.Array TransactionDate, [System.Runtime.InteropServices.OutAttribute()] out System.Array IsBegBal) ;
        
        /// <summary>
        /// Mirrors GetOverdueInvoices with vendor columns and one extra output, IsPrePay, for ten
        /// arrays in all.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(33)]
        void GetOverduePurchases(int MinimumDaysOverdue, [System.Runtime.InteropServices.OutAttribute()] out System.Array DueDate, [System.Runtime.InteropServices.OutAttribute()] out System.Array PurchaseNo, [System.Runtime.InteropServices.OutAttribute()] out System.Array VendorName, [System.Runtime.InteropServices.OutAttribute()] out System.Array TransactionAmount, [System.Runtime.InteropServices.OutAttribute()] out System.Array VendorID, [System.Runtime.InteropServices.OutAttribute()] out System.Array PostOrder, [System.Runtime.InteropServices.OutAttribute()] out System.Array AppliedPaymentsAmount, [System.Runtime.InteropServices.OutAttribute()] out System.Array TransactionDate, [System.Runtime.InteropServices.OutAttribute()] out System.Array IsBegBal, [System.Runtime.InteropServices.OutAttribute()] out System.Array IsPrePay) ;
        
        /// <summary>
        /// The url is sent as a BSTR. Nothing comes back, so outcomes are not reported through a
        /// return value.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(34)]
        void LaunchIEWindow([System.Runtime.InteropServices.MarshalAsAttribute(UnmanagedType.BStr)] string url) ;
        
        [System.Runtime.InteropServices.DispIdAttribute(37)]
        void RunSCExport() ;
        
        /// <summary>
        /// The BSTR result becomes a .NET string, and a null BSTR from the server arrives as null.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(46)]
        [return: System.Runtime.InteropServices.MarshalAsAttribute(UnmanagedType.BStr)]
        string GetUserIDToMerchant() ;
        
        [System.Runtime.InteropServices.DispIdAttribute(47)]
        void SetUserIDToMerchant([System.Runtime.InteropServices.MarshalAsAttribute(UnmanagedType.BStr)] string sVal) ;
        
        [System.Runtime.InteropServices.DispIdAttribute(48)]
        void SetUserPasswordToMerchant([System.Runtime.InteropServices.MarshalAsAttribute(UnmanagedType.BStr)] string sVal) ;
        
        /// <summary>
        /// Returns a 16-bit short rather than an int, so lengths above 32767 cannot be represented.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(49)]
        short GetUserPasswordToMerchantLength() ;
        
        /// <summary>
        /// Two outputs come back, a BSTR in pResponse and a VARIANT in value. A null BSTR arrives
        /// as a null string and an empty VARIANT as null, so test both before use.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(50)]
        void DoSilentImport(PeachImportExportObjects ieObj, [System.Runtime.InteropServices.MarshalAsAttribute(UnmanagedType.BStr)] string xmlInstance, [System.Runtime.InteropServices.MarshalAsAttribute(UnmanagedType.BStr)] out string pResponse, [System.Runtime.InteropServices.MarshalAsAttribute(UnmanagedType.Struct)] out object value) ;
        
        /// <summary>
        /// pSrcAdapter is sent as a VARIANT, so it may be a COM object or any value the VARIANT
        /// conversion supports.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(51)]
        void DoSilentExport(PeachImportExportObjects ieObj, [System.Runtime.InteropServices.MarshalAsAttribute(UnmanagedType.Struct)] object pSrcAdapter) ;
        
        [System.Runtime.InteropServices.DispIdAttribute(52)]
        void OpenTransactionCenter(PeachTransactionCenterObjects ptcObj) ;
        
        /// <summary>
        /// CustomerID goes as a BSTR, and BillPresentmentEnabled as a VARIANT_BOOL under the
        /// default bool marshaling.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(54)]
        void SetBillPresentmentEnabledFlag([System.Runtime.InteropServices.MarshalAsAttribute(UnmanagedType.BStr)] string CustomerID, bool BillPresentmentEnabled) ;
        
        /// <summary>
        /// PostOrder is a 32-bit int. The bool result is marshaled as VARIANT_BOOL.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(55)]
        bool SetReferenceNumber(int PostOrder, [System.Runtime.InteropServices.MarshalAsAttribute(UnmanagedType.BStr)] string ReferenceNumber) ;
        
        /// <summary>
        /// Same outputs as DoSilentImport, plus hWndParent passed as a 32-bit int.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(56)]
        void DoSilentImportWithDisplay(PeachImportExportObjects ieObj, [System.Runtime.InteropServices.MarshalAsAttribute(UnmanagedType.BStr)] string xmlInstance, [System.Runtime.InteropServices.MarshalAsAttribute(UnmanagedType.BStr)] out string pResponse, [System.Runtime.InteropServices.MarshalAsAttribute(UnmanagedType.Struct)] out object value, int hWndParent) ;
        
        [System.Runtime.InteropServices.DispIdAttribute(57)]
        void CloseHTMLWindow([System.Runtime.InteropServices.MarshalAsAttribute(UnmanagedType.BStr)] string ClassName) ;
        
        /// <summary>
        /// The enum crosses as a 32-bit integer, and undeclared values are not rejected on the
        /// managed side.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(59)]
        void CancelImportWithDisplay(CancelImportOptions ieOptions) ;
        
        /// <summary>
        /// Same signature as LaunchIEWindow at DispId 60, taking one BSTR.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(60)]
        void LaunchClientSizedIEWindow([System.Runtime.InteropServices.MarshalAsAttribute(UnmanagedType.BStr)] string url) ;
    }
    
    [System.Runtime.InteropServices.TypeLibTypeAttribute(((short)(4160)))]
    [System.Runtime.InteropServices.GuidAttribute("76824D91-A347-414F-9295-7EE3449F1ECF")]
    [System.Runtime.InteropServices.ComImportAttribute()]
    public interface IBestFAS {
        
        /// <summary>
        /// The property and both accessors share DispId 1, matching COM's paired get and put for
        /// one property ID.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1)]
        string FASCompanyPath {
            [System.Runtime.InteropServices.DispIdAttribute(1)]
            [return: System.Runtime.InteropServices.MarshalAsAttribute(UnmanagedType.BStr)]
            get;
            // The setter's value is input-only and is sent as a BSTR. The getter's BSTR comes back
            // as a .NET string.
            [System.Runtime.InteropServices.DispIdAttribute(1)]
            [param: System.Runtime.InteropServices.InAttribute()]
            [param: System.Runtime.InteropServices.MarshalAsAttribute(UnmanagedType.BStr)]
            set;
        }
        
        /// <summary>
        /// Same get and put pairing as FASCompanyPath, under DispId 2.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(2)]
        string FASCompanyGUID {
            [System.Runtime.InteropServices.DispIdAttribute(2)]
            [return: System.Runtime.InteropServices.MarshalAsAttribute(UnmanagedType.BStr)]
            get;
            [System.Runtime.InteropServices.DispIdAttribute(2)]
            [param: System.Runtime.InteropServices.InAttribute()]
            [param: System.Runtime.InteropServices.MarshalAsAttribute(UnmanagedType.BStr)]
            set;
        }
        
        /// <summary>
        /// pIJournalEntry goes across as an IDispatch pointer, so the argument must be a
        /// COM-visible object. bValid is in and out: the caller's value reaches the server, and the
        /// server's value replaces it on return.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(3)]
        void PostDepr([System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.MarshalAsAttribute(UnmanagedType.IDispatch)] object pIJournalEntry, [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OutAttribute()] ref bool bValid) ;
    }
    
    /// <summary>
    /// DefaultMember Item together with DispId 0 on Item makes it the default member, so late-bound
    /// callers can index the object directly without naming Item.
    /// </summary>
    [System.Runtime.InteropServices.TypeLibTypeAttribute(((short)(4160)))]
    [System.Reflection.DefaultMemberAttribute("Item")]
    [System.Runtime.InteropServices.GuidAttribute("B7EF534F-89E2-4CF1-B844-3C4AE2F1A7E6")]
    [System.Runtime.InteropServices.ComImportAttribute()]
    public interface ICompanyInfoList {
        
        /// <summary>
        /// Returns a bare IDispatch as object, so callers cast it to a concrete interface before
        /// use.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(0)]
        [return: System.Runtime.InteropServices.MarshalAsAttribute(UnmanagedType.IDispatch)]
        object Item(int lIndex) ;
    }
    
    [System.Runtime.InteropServices.TypeLibTypeAttribute(((short)(4160)))]
    [System.Runtime.InteropServices.GuidAttribute("2687AE67-2D1A-4463-BDA7-7A212AABC9B0")]
    [System.Runtime.InteropServices.ComImportAttribute()]
    public interface ICompanyLink {
        
        /// <summary>
        /// CompanyPath and CompanyGUID are in and out BSTRs: the caller's strings go in and the
        /// server may replace them. Read them again after the call, together with bOK.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1)]
        void LinkCompany([System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OutAttribute()] [System.Runtime.InteropServices.MarshalAsAttribute(UnmanagedType.BStr)] ref string CompanyPath, [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OutAttribute()] [System.Runtime.InteropServices.MarshalAsAttribute(UnmanagedType.BStr)] ref string CompanyGUID, [System.Runtime.InteropServices.OutAttribute()] out bool bOK) ;
        
        /// <summary>
        /// Unlike LinkCompany, both strings here are input only, and the result comes back only
        /// through bValid.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(2)]
        void ValidateLink([System.Runtime.InteropServices.MarshalAsAttribute(UnmanagedType.BStr)] string CompanyPath, [System.Runtime.InteropServices.MarshalAsAttribute(UnmanagedType.BStr)] string CompanyGUID, [System.Runtime.InteropServices.OutAttribute()] out bool bValid) ;
    }
    
    [System.Runtime.InteropServices.TypeLibTypeAttribute(((short)(4160)))]
    [System.Runtime.InteropServices.GuidAttribute("79AF5125-B621-4A76-9D71-6755198FE6DB")]
    [System.Runtime.InteropServices.ComImportAttribute()]
    public interface IEventSinkManager {
        
        /// <summary>
        /// Returns a bare IDispatch. Casting it to an expected interface throws
        /// InvalidCastException if the object does not support that interface.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1)]
        [return: System.Runtime.InteropServices.MarshalAsAttribute(UnmanagedType.IDispatch)]
        object GetPaymentEventSink() ;
        
        /// <summary>
        /// Same pattern as GetPaymentEventSink under DispId 2.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(2)]
        [return: System.Runtime.InteropServices.MarshalAsAttribute(UnmanagedType.IDispatch)]
        object GetPurchaseEventSink() ;
    }
    
    [System.Runtime.InteropServices.TypeLibTypeAttribute(((short)(4160)))]
    [System.Runtime.InteropServices.GuidAttribute("68D7672A-FFAD-472F-BB11-EFD961366DE9")]
    [System.Runtime.InteropServices.ComImportAttribute()]
    public interface IExport {
        
        /// <summary>
        /// Field IDs are 16-bit shorts, so callers pass values that fit in that range.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1)]
        void AddToExportFieldList(short shFieldId) ;
        
        [System.Runtime.InteropServices.DispIdAttribute(2)]
        void ClearExportFieldList() ;
        
        [System.Runtime.InteropServices.DispIdAttribute(3)]
        void SetFileExistsOption(peachwExpFileExistsOpt eOpt) ;
        
        /// <summary>
        /// The flag is an int, not a bool, so it crosses as a plain 32-bit integer and not as
        /// VARIANT_BOOL.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(4)]
        void SetIncludeHeadersFlag(int bIncludeHeaders) ;
        
        [System.Runtime.InteropServices.DispIdAttribute(5)]
        void SetAccountFilterValue([System.Runtime.InteropServices.MarshalAsAttribute(UnmanagedType.BStr)] string bstrAccountId) ;
        
        /// <summary>
        /// Both dates are marshaled as OLE DATE values, and the operation enum as a 32-bit integer.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(6)]
        void SetDateFilterValue(PeachwIEDateFilterOperation eFilterOperation, System.DateTime vtFrom, System.DateTime vtTo) ;
        
        /// <summary>
        /// Both range ends are BSTRs here, including vtTo, unlike SetDateFilterValue, which takes
        /// DateTime values.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(7)]
        void SetFilterValue(short shFilterId, PeachwIEFilterOperation eFilterOperation, [System.Runtime.InteropServices.MarshalAsAttribute(UnmanagedType.BStr)] string bstrFrom, [System.Runtime.InteropServices.MarshalAsAttribute(UnmanagedType.BStr)] string vtTo) ;
        
        [System.Runtime.InteropServices.DispIdAttribute(8)]
        void SetSortField(short shSortFieldId) ;
        
        [System.Runtime.InteropServices.DispIdAttribute(9)]
        void SetFileType(PeachwIEFileType eFileType) ;
        
        [System.Runtime.InteropServices.DispIdAttribute(10)]
        void SetFilename([System.Runtime.InteropServices.MarshalAsAttribute(UnmanagedType.BStr)] string bstrFilename) ;
        
        /// <summary>
        /// Takes no arguments, so what it exports depends on state the COM object already holds,
        /// such as values from the earlier Set calls.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(11)]
        void Export() ;
    }
    
    [System.Runtime.InteropServices.TypeLibTypeAttribute(((short)(4160)))]
    [System.Runtime.InteropServices.GuidAttribute("18B8D900-97F3-4C45-8883-DD067785C84B")]
    [System.Runtime.InteropServices.ComImportAttribute()]
    public interface IImport {
        
        [System.Runtime.InteropServices.DispIdAttribute(1)]
        void AddToImportFieldList(short shFieldId) ;
        
        [System.Runtime.InteropServices.DispIdAttribute(2)]
        void ClearImportFieldList() ;
        
        /// <summary>
        /// The flag is an int, so it crosses as a 32-bit integer and not as VARIANT_BOOL.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(3)]
        void SetWarnBeforeImportingDuplicates(int bWarn) ;
        
        [System.Runtime.InteropServices.DispIdAttribute(4)]
        void SetFileIncludesHeadersFlag(int bIncludeHeaders) ;
        
        [System.Runtime.InteropServices.DispIdAttribute(5)]
        void SetFileType(PeachwIEFileType eFileType) ;
        
        [System.Runtime.InteropServices.DispIdAttribute(6)]
        void SetFilename([System.Runtime.InteropServices.MarshalAsAttribute(UnmanagedType.BStr)] string bstrFilename) ;
        
        /// <summary>
        /// Parameterless like Export, so file, type and field choices must already be on the object
        /// when it is called.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(7)]
        void Import() ;
    }
    
    /// <summary>
    /// Redeclaring every IImport member with new, in the same order and with the same DispIds, is
    /// how .NET interop models COM interface inheritance. The runtime does not lay base members
    /// into a derived ComImport interface. Without these declarations, ImportAndReturnGUIDs would
    /// take the first slot and invoke AddToImportFieldList's entry.
    /// </summary>
    [System.Runtime.InteropServices.TypeLibTypeAttribute(((short)(4160)))]
    [System.Runtime.InteropServices.GuidAttribute("39A54599-927D-4C46-9CBE-34ED52BBEBD5")]
    [System.Runtime.InteropServices.ComImportAttribute()]
    public interface IImport2 : IImport {
        
        [System.Runtime.InteropServices.DispIdAttribute(1)]
        new void AddToImportFieldList(short shFieldId) ;
        
        [System.Runtime.InteropServices.DispIdAttribute(2)]
        new void ClearImportFieldList() ;
        
        [System.Runtime.InteropServices.DispIdAttribute(3)]
        new void SetWarnBeforeImportingDuplicates(int bWarn) ;
        
        [System.Runtime.InteropServices.DispIdAttribute(4)]
        new void SetFileIncludesHeadersFlag(int bIncludeHeaders) ;
        
        [System.Runtime.InteropServices.DispIdAttribute(5)]
        new void SetFileType(PeachwIEFileType eFileType) ;
        
        [System.Runtime.InteropServices.DispIdAttribute(6)]
        new void SetFilename([System.Runtime.InteropServices.MarshalAsAttribute(UnmanagedType.BStr)] string bstrFilename) ;
        
        [System.Runtime.InteropServices.DispIdAttribute(7)]
        new void Import() ;
        
        /// <summary>
        /// The only member new to IImport2, placed after the restated base members. The GUIDs come
        /// back as a SAFEARRAY typed only as System.Array.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(8)]
        void ImportAndReturnGUIDs([System.Runtime.InteropServices.OutAttribute()] out System.Array GUIDs) ;
    }
}
