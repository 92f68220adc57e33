/*
 * Describes to the runtime's COM interop how to call a native automation object: which methods
 * exist, their dispatch IDs, and how each argument is converted on the way in and out. No managed
 * code implements the interface. A caller gets the COM object elsewhere and casts it to this type,
 * the runtime asks the object for the interface by its GUID, and every call then crosses into
 * native code. Strings travel as BSTRs, object parameters as VARIANTs, System.Array as SAFEARRAYs,
 * decimals as CURRENCY and DateTime as the OLE DATE type. Most data comes back through out
 * parameters, often several arrays per call, and a failing HRESULT surfaces as an exception rather
 * than a return code.
 */
namespace VellaVan
{
    using System;
    using System.Runtime.InteropServices;
    using System.Runtime.InteropServices.ComTypes;
    
    
    /// <summary>
    /// ComImport means objects of this type are runtime callable wrappers around native objects.
    /// The TypeLibType short is a TypeLibTypeFlags value, and 4160 is FDispatchable (4096) plus
    /// FDual (64), which marks a dual interface callable through both its vtable and IDispatch. The
    /// GUID is the interface ID sent to QueryInterface, so if it differs from the native server's
    /// value the cast fails with InvalidCastException.
    /// </summary>
    [System.Runtime.InteropServices.ComImportAttribute()]
    [System.Runtime.InteropServices.TypeLibTypeAttribute(((short)(4160)))]
    [System.Runtime.InteropServices.GuidAttribute("E75D437C-53F8-43B3-A46B-77D67B6D4B27")]
    public interface IApplication : VellaVan.IApplication12
    {
        
        /// <summary>
        /// DispIds here start at 16 and skip numbers, and each must match the ID the native object
        /// reports, because late-bound callers find members by it. Early-bound calls instead use
        /// vtable slots taken from declaration order, so members must not be reordered or inserted
        /// between others. A bool result is marshaled as VARIANT_BOOL.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(16)]
        bool CurrentUserHasFullAccess([System.Runtime.InteropServices.In()] PeachwPermissionSummaryType PermSummaryType);
        
        /// <summary>
        /// The enum parameter and result cross as their underlying integers, so a native value with
        /// no named member still arrives as a PeachwAccessLevel value; a switch over it needs a
        /// default branch.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(17)]
        PeachwAccessLevel GetUserAccessLevel([System.Runtime.InteropServices.In()] PeachwPermissionTaskType PermTaskType);
        
        /// <summary>
        /// ComAliasName only records the type-library alias, and the enum still crosses as an
        /// integer. The value argument becomes a VARIANT whose type follows the boxed value's
        /// runtime type, so an int becomes VT_I4 and a string VT_BSTR.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(18)]
        void OpenWindow([System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.ComAliasNameAttribute("VellaVan.PeachBusObjects")] PeachBusObjects busobj, [System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Struct)] object value);
        
        [System.Runtime.InteropServices.DispIdAttribute(19)]
        void OpenReport([System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.ComAliasNameAttribute("VellaVan.PeachReportObjects")] PeachReportObjects rptobj);
        
        [System.Runtime.InteropServices.DispIdAttribute(20)]
        void OpenFinancialStatement([System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.ComAliasNameAttribute("VellaVan.PeachFinancialStatementObjects")] PeachFinancialStatementObjects fsobj);
        
        /// <summary>
        /// balance and budget arrive as COM CURRENCY, a 64-bit integer scaled by 10,000, so a
        /// native 1234567 becomes 123.4567m with no rounding. AsOfDate crosses as an OLE DATE, a
        /// double counting days with the time of day as its fraction, so noon adds 0.5.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(21)]
        void GetYTDAccountInfo([System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] string acctID, [System.Runtime.InteropServices.In()] System.DateTime AsOfDate, [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Currency)] out decimal balance, [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Currency)] out decimal budget);
        
        /// <summary>
        /// Same marshaling as GetYTDAccountInfo. If the native call fails, the exception is thrown
        /// before either out value can be read.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(22)]
        void GetPeriodAccountInfo([System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] string acctID, [System.Runtime.InteropServices.In()] System.DateTime AsOfDate, [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Currency)] out decimal balance, [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Currency)] out decimal budget);
        
        /// <summary>
        /// One call fills all three CURRENCY outputs for the same AsOfDate, and any net figure is
        /// left for the caller to combine.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(23)]
        void GetYTDNetIncome([System.Runtime.InteropServices.In()] System.DateTime AsOfDate, [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Currency)] out decimal revenue, [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Currency)] out decimal cost_of_sales, [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Currency)] out decimal expenses);
        
        [System.Runtime.InteropServices.DispIdAttribute(24)]
        void GetPeriodNetIncome([System.Runtime.InteropServices.In()] System.DateTime AsOfDate, [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Currency)] out decimal revenue, [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Currency)] out decimal cost_of_sales, [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Currency)] out decimal expenses);
        
        /// <summary>
        /// The three preference methods take the same addin and key BSTR pair. The value is built
        /// into a VARIANT from the runtime type of the boxed argument.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(25)]
        void WriteUserPreference([System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] string addin, [System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] string key, [System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Struct)] object value);
        
        /// <summary>
        /// The VARIANT result is unboxed into object, and nothing in the signature fixes its type,
        /// so test or convert it before use. defaultValue is sent as a VARIANT in the same way as
        /// the value in WriteUserPreference.
        /// </summary>
        [return: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Struct)]
        [System.Runtime.InteropServices.DispIdAttribute(26)]
        object ReadUserPreference([System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] string addin, [System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] string key, [System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Struct)] object defaultValue);
        
        [System.Runtime.InteropServices.DispIdAttribute(27)]
        void DeleteUserPreference([System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] string addin, [System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] string key);
        
        /// <summary>
        /// FromDate and ToDate are SAFEARRAYs exposed as System.Array, which keeps the native lower
        /// bound, so index from GetLowerBound(0) rather than 0. No element type is declared, so
        /// each element must be cast after reading.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(28)]
        void GetAccountingPeriods(out int PeriodsPerYear, out int CurrentPeriod, out System.Array FromDate, out System.Array ToDate);
        
        /// <summary>
        /// Days, Label and Total are three separate arrays. The signature does not tie their
        /// lengths together, so check each array's bounds before indexing it with another array's
        /// index.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(29)]
        void GetARAging(out System.Array Days, out System.Array Label, out System.Array Total);
        
        [System.Runtime.InteropServices.DispIdAttribute(30)]
        void GetAPAging(out System.Array Days, out System.Array Label, out System.Array Total);
        
        /// <summary>
        /// Same shape as GetARAging: three independent out arrays with undeclared element types.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(31)]
        void GetActiveAccounts(out System.Array ID, out System.Array Type, out System.Array Description);
        
        /// <summary>
        /// MinimumDaysOverdue goes in by value as a 32-bit int, and nine out arrays follow in a
        /// fixed order. A null SAFEARRAY from the native side arrives as a null reference, so test
        /// each array before using it.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(32)]
        void GetOverdueInvoices([System.Runtime.InteropServices.In()] int MinimumDaysOverdue, out System.Array DueDate, out System.Array InvoiceNo, out System.Array CustomerName, out System.Array TransactionAmount, out System.Array CustomerID, out System.Array PostOrder, out System.Array AppliedPaymentsAmount, out System.Array TransactionDate, out System.Array IsBegBal);
        
        /// <summary>
        /// Same layout as GetOverdueInvoices, with vendor fields in place of customer fields and a
        /// tenth array, IsPrePay, at the end.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(33)]
        void GetOverduePurchases([System.Runtime.InteropServices.In()] int MinimumDaysOverdue, out System.Array DueDate, out System.Array PurchaseNo, out System.Array VendorName, out System.Array TransactionAmount, out System.Array VendorID, out System.Array PostOrder, out System.Array AppliedPaymentsAmount, out System.Array TransactionDate, out System.Array IsBegBal, out System.Array IsPrePay);
        
        /// <summary>
        /// The url is copied into a BSTR for the call; the signature does no checking of its
        /// content.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(34)]
        void LaunchIEWindow([System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] string url);
        
        /// <summary>
        /// No arguments and no result, so the only sign of failure is the exception raised from a
        /// failing HRESULT.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(37)]
        void RunSCExport();
        
        /// <summary>
        /// The returned BSTR is copied into a managed string, and the marshaler frees the native
        /// BSTR afterwards.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(46)]
        [return: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)]
        string GetUserIDToMerchant();
        
        /// <summary>
        /// The argument is copied into a BSTR for the duration of the call.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(47)]
        void SetUserIDToMerchant([System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] string sVal);
        
        [System.Runtime.InteropServices.DispIdAttribute(48)]
        void SetUserPasswordToMerchant([System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] string sVal);
        
        /// <summary>
        /// The result is a signed 16-bit value, so it cannot exceed 32767.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(49)]
        short GetUserPasswordToMerchantLength();
        
        /// <summary>
        /// xmlInstance goes in as a BSTR; pResponse comes back as a BSTR and value as a VARIANT,
        /// and both should be inspected after the call. DoSilentImportWithDisplay takes the same
        /// first four parameters plus a parent window handle.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(50)]
        void DoSilentImport([System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.ComAliasNameAttribute("VellaVan.PeachImportExportObjects")] PeachImportExportObjects ieObj, [System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] string xmlInstance, [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] out string pResponse, [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Struct)] out object value);
        
        /// <summary>
        /// pSrcAdapter is wrapped in a VARIANT according to the runtime type of the object passed.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(51)]
        void DoSilentExport([System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.ComAliasNameAttribute("VellaVan.PeachImportExportObjects")] PeachImportExportObjects ieObj, [System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Struct)] object pSrcAdapter);
        
        [System.Runtime.InteropServices.DispIdAttribute(52)]
        void OpenTransactionCenter([System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.ComAliasNameAttribute("VellaVan.PeachTransactionCenterObjects")] PeachTransactionCenterObjects ptcObj);
        
        /// <summary>
        /// BillPresentmentEnabled crosses as VARIANT_BOOL, where true is -1 and false is 0.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(54)]
        void SetBillPresentmentEnabledFlag([System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] string CustomerID, [System.Runtime.InteropServices.In()] bool BillPresentmentEnabled);
        
        /// <summary>
        /// The bool result is VARIANT_BOOL converted back to a managed bool.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(55)]
        bool SetReferenceNumber([System.Runtime.InteropServices.In()] int PostOrder, [System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] string ReferenceNumber);
        
        /// <summary>
        /// hWndParent is a 32-bit int. Converting a window handle with IntPtr.ToInt32 throws
        /// OverflowException if the value does not fit in 32 bits.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(56)]
        void DoSilentImportWithDisplay([System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.ComAliasNameAttribute("VellaVan.PeachImportExportObjects")] PeachImportExportObjects ieObj, [System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] string xmlInstance, [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] out string pResponse, [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Struct)] out object value, [System.Runtime.InteropServices.In()] int hWndParent);
        
        [System.Runtime.InteropServices.DispIdAttribute(57)]
        void CloseHTMLWindow([System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] string ClassName);
        
        /// <summary>
        /// The enum crosses as its underlying integer, as with the other
        /// PeachImportExportObjects-style parameters.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(59)]
        void CancelImportWithDisplay([System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.ComAliasNameAttribute("VellaVan.CancelImportOptions")] CancelImportOptions ieOptions);
        
        [System.Runtime.InteropServices.DispIdAttribute(60)]
        void LaunchClientSizedIEWindow([System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] string url);
        
        /// <summary>
        /// Three separate arrays are passed by reference, so each argument must be a variable. The
        /// signature does not bind their lengths, so callers build them element for element
        /// themselves.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(61)]
        void SetCustomerWebBillingEnabledAndEmail([System.Runtime.InteropServices.In()] ref System.Array CustomerID, [System.Runtime.InteropServices.In()] ref System.Array EMail, [System.Runtime.InteropServices.In()] ref System.Array WebBillingEnabled);
        
        [System.Runtime.InteropServices.DispIdAttribute(62)]
        bool AreThereUnnumberedInvoicesForWebBilling();
        
        /// <summary>
        /// OptionalAttribute lets C# callers omit CommandArgument. The compiler then passes
        /// Type.Missing, which the marshaler turns into a VT_ERROR VARIANT holding
        /// DISP_E_PARAMNOTFOUND, the COM form of an omitted argument.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(63)]
        void ExecuteCommand([System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] string Command, [System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.OptionalAttribute()] [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Struct)] object CommandArgument);
        
        /// <summary>
        /// CurrentDate crosses as an OLE DATE, and five independent arrays come back, each to be
        /// bounds-checked separately.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(64)]
        void GetSummaryRegister([System.Runtime.InteropServices.In()] System.DateTime CurrentDate, out System.Array TransactionType, out System.Array DailyRegisterCount, out System.Array DailyRegisterTotal, out System.Array CurrentPeriodCount, out System.Array CurrentPeriodAmount);
        
        /// <summary>
        /// Adds an AsOfDate in front of the same three out arrays as GetARAging.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(65)]
        void GetARAgingByDate([System.Runtime.InteropServices.In()] System.DateTime AsOfDate, out System.Array Days, out System.Array Label, out System.Array Total);
        
        /// <summary>
        /// Adds an AsOfDate in front of the same three out arrays as GetAPAging.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(66)]
        void GetAPAgingByDate([System.Runtime.InteropServices.In()] System.DateTime AsOfDate, out System.Array Days, out System.Array Label, out System.Array Total);
        
        /// <summary>
        /// AsOfDate comes first, then MinimumDaysOverdue, then the same nine arrays in the same
        /// order as GetOverdueInvoices; positional arguments must keep that order.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(67)]
        void GetOverdueInvoicesByDate([System.Runtime.InteropServices.In()] System.DateTime AsOfDate, [System.Runtime.InteropServices.In()] int MinimumDaysOverdue, out System.Array DueDate, out System.Array InvoiceNo, out System.Array CustomerName, out System.Array TransactionAmount, out System.Array CustomerID, out System.Array PostOrder, out System.Array AppliedPaymentsAmount, out System.Array TransactionDate, out System.Array IsBegBal);
        
        /// <summary>
        /// Same as GetOverduePurchases with a leading AsOfDate, ten out arrays ending with
        /// IsPrePay.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(68)]
        void GetOverduePurchasesByDate([System.Runtime.InteropServices.In()] System.DateTime AsOfDate, [System.Runtime.InteropServices.In()] int MinimumDaysOverdue, out System.Array DueDate, out System.Array PurchaseNo, out System.Array VendorName, out System.Array TransactionAmount, out System.Array VendorID, out System.Array PostOrder, out System.Array AppliedPaymentsAmount, out System.Array TransactionDate, out System.Array IsBegBal, out System.Array IsPrePay);
        
        /// <summary>
        /// The result is an IDispatch pointer wrapped as object, so its members are reached through
        /// dynamic or a cast to a matching ComImport interface. Marshal.ReleaseComObject releases
        /// it early.
        /// </summary>
        [return: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.IDispatch)]
        [System.Runtime.InteropServices.DispIdAttribute(70)]
        object CreateImporter([System.Runtime.InteropServices.In()] PeachwIEObj eImpObj);
        
        /// <summary>
        /// Same return handling as CreateImporter.
        /// </summary>
        [return: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.IDispatch)]
        [System.Runtime.InteropServices.DispIdAttribute(71)]
        object CreateExporter([System.Runtime.InteropServices.In()] PeachwIEObj eExpObj);
        
        /// <summary>
        /// The result is a plain 32-bit int; the signature gives no range for it.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(72)]
        int AnyUnprocessedDirDepPaychecksBeforeDate([System.Runtime.InteropServices.In()] System.DateTime AsOfDate);
        
        [System.Runtime.InteropServices.DispIdAttribute(73)]
        int GetDirDepPreNoteCount();
        
        /// <summary>
        /// Both outputs are VARIANTs that may hold any numeric type. A direct unboxing cast such as
        /// (int)PaycheckCount throws if the boxed type differs, while Convert.ToInt32 or
        /// Convert.ToDecimal accepts the common numeric types.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(74)]
        void GetDirDepPaycheckCountAndAmount([System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Struct)] out object PaycheckCount, [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Struct)] out object PaycheckTotal);
        
        /// <summary>
        /// The CURRENCY result converts exactly to decimal with four decimal places.
        /// </summary>
        [return: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Currency)]
        [System.Runtime.InteropServices.DispIdAttribute(75)]
        decimal GetDirDepCreditLimit();
        
        /// <summary>
        /// Returns an IDispatch-wrapped object, handled like the CreateImporter result.
        /// </summary>
        [return: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.IDispatch)]
        [System.Runtime.InteropServices.DispIdAttribute(76)]
        object GetEventSinkManager();
        
        /// <summary>
        /// bstrGUID is passed as text rather than System.Guid, so its format is whatever the native
        /// side parses; nothing here checks it.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(77)]
        void DoSilentExportByGUID([System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.ComAliasNameAttribute("VellaVan.PeachImportExportObjects")] PeachImportExportObjects ieObj, [System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Struct)] object pSrcAdapter, [System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] string bstrGUID);
        
        /// <summary>
        /// The company path is sent as a BSTR, and failure is reported only by exception.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(79)]
        void OpenCompany([System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] string bstrCompanyPath);
        
        [System.Runtime.InteropServices.DispIdAttribute(80)]
        void OpenCompanyByGUID([System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] string bstrGUID);
        
        [System.Runtime.InteropServices.DispIdAttribute(81)]
        void OpenPreviousCompany();
        
        /// <summary>
        /// No arguments or result; any failure comes back as an exception.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(82)]
        void CloseCompany();
        
        /// <summary>
        /// RecordType and KeyType cross as integers. KeyValues is passed by reference, so it must
        /// be a variable holding an array whose elements match what KeyType expects.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(83)]
        void DeleteRecord([System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.ComAliasNameAttribute("VellaVan.PeachBusObjects")] PeachBusObjects RecordType, [System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.ComAliasNameAttribute("VellaVan.PeachObjectKey")] PeachObjectKey KeyType, [System.Runtime.InteropServices.In()] ref System.Array KeyValues);
        
        /// <summary>
        /// Looks an enum value up by name; the ComAliasName on the return only records the alias,
        /// and the value arrives as an integer.
        /// </summary>
        [return: System.Runtime.InteropServices.ComAliasNameAttribute("VellaVan.PeachImportExportObjects")]
        [System.Runtime.InteropServices.DispIdAttribute(85)]
        PeachImportExportObjects GetSyncViewIDFromName([System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] string bstrTag);
        
        [return: System.Runtime.InteropServices.ComAliasNameAttribute("VellaVan.PeachBusObjects")]
        [System.Runtime.InteropServices.DispIdAttribute(86)]
        PeachBusObjects GetBusObjIDFromName([System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] string bstrTag);
        
        /// <summary>
        /// bstrPath goes in as a BSTR, and the list comes back as an IDispatch-wrapped object.
        /// </summary>
        [return: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.IDispatch)]
        [System.Runtime.InteropServices.DispIdAttribute(87)]
        object GetCompanyInfoList([System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] string bstrPath);
        
        [return: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.IDispatch)]
        [System.Runtime.InteropServices.DispIdAttribute(90)]
        object GetSetupCheckList();
        
        /// <summary>
        /// Returns the same three arrays as GetActiveAccounts plus a fourth, GUID.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(91)]
        void GetActiveAccountsWithGuid(out System.Array ID, out System.Array Type, out System.Array Description, out System.Array GUID);
        
        /// <summary>
        /// The out order here is revenue, expenses, cost_of_sales, while GetYTDNetIncome puts
        /// cost_of_sales before expenses, so positional calls must not copy argument order from one
        /// method to the other.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(92)]
        void GetYTDNetIncomePerPeriod([System.Runtime.InteropServices.In()] System.DateTime AsOfDate, out System.Array revenue, out System.Array expenses, out System.Array cost_of_sales, out System.Array PeriodBeginDate, out System.Array PeriodEndDate);
        
        /// <summary>
        /// The two counts are In and Out by reference, so the caller's values are sent and the
        /// native side may overwrite them. C# requires both variables to be assigned before the
        /// call.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(93)]
        void GetPeriodInventorySales([System.Runtime.InteropServices.In()] System.DateTime AsOfDate, [System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.Out()] ref int NumberOfSlowestSellingItems, [System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.Out()] ref int NumberOfFastestSellingItems, out System.Array ItemID, out System.Array ItemDescription, out System.Array UnitsSold, out System.Array QuantityOnHand, out System.Array DaysHeld, out System.Array InventoryTurnover);
        
        /// <summary>
        /// Same parameters and marshaling as GetPeriodInventorySales.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(94)]
        void GetYTDInventorySales([System.Runtime.InteropServices.In()] System.DateTime AsOfDate, [System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.Out()] ref int NumberOfSlowestSellingItems, [System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.Out()] ref int NumberOfFastestSellingItems, out System.Array ItemID, out System.Array ItemDescription, out System.Array UnitsSold, out System.Array QuantityOnHand, out System.Array DaysHeld, out System.Array InventoryTurnover);
        
        [System.Runtime.InteropServices.DispIdAttribute(95)]
        bool IsStampsInstalled();
        
        [System.Runtime.InteropServices.DispIdAttribute(98)]
        void OpenTaxRegistrationDialog();
        
        /// <summary>
        /// nServiceID is a 32-bit int and sOSRC a BSTR; both are sent unchecked.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(101)]
        void LaunchServicePage([System.Runtime.InteropServices.In()] int nServiceID, [System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] string sOSRC);
        
        [System.Runtime.InteropServices.DispIdAttribute(103)]
        void LaunchInstallation();
        
        /// <summary>
        /// Six arrays come back, each feature list followed by its dates array. Each array's bounds
        /// are independent and should be checked separately.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(105)]
        void GetObsoleteServiceList(out System.Array ObsoleteWarningFeatures, out System.Array ObsoleteWarningDates, out System.Array ObsoleteFeatures, out System.Array ObsoleteDates, out System.Array RetiredWarningFeatures, out System.Array RetiredWarningDates);
        
        [System.Runtime.InteropServices.DispIdAttribute(106)]
        void SetObsolescenceGracePeriod();
        
        /// <summary>
        /// The feature name goes in as a BSTR, and the VARIANT_BOOL result converts to bool.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(107)]
        bool FeatureEnabled([System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] string sFeature);
        
        [System.Runtime.InteropServices.DispIdAttribute(108)]
        void ActivateElectronicBillPay();
        
        [System.Runtime.InteropServices.DispIdAttribute(109)]
        void TransmitElectronicBillPay();
        
        [System.Runtime.InteropServices.DispIdAttribute(110)]
        void DeactivateElectronicBillPay();
        
        /// <summary>
        /// Status and pVal are In and Out by reference, so both must be initialized before the call
        /// and may be overwritten. pVal crosses as an OLE DATE.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(111)]
        void GetServiceFinalDateAndStatus([System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] string sService, [System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.Out()] ref PeachObsoleteStatusType Status, [System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.Out()] ref System.DateTime pVal);
        
        [System.Runtime.InteropServices.DispIdAttribute(112)]
        bool IsFeatureRetired([System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] string sFeature);
        
        [System.Runtime.InteropServices.DispIdAttribute(113)]
        bool IsFeatureObsolete([System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] string sFeature);
        
        /// <summary>
        /// The bool result is marshaled as VARIANT_BOOL like the other flag queries.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(114)]
        bool GetConverted();
    }
}
