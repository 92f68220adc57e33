/*
 * Wraps a COM application object so managed code can call it. Creating an instance with new asks
 * COM for the object under the class GUID, and each extern method forwards its call to the COM
 * member with the matching dispatch ID, because none of them has a managed body. The interop
 * marshaler converts the arguments on the way: strings become BSTRs, money becomes CURRENCY,
 * loosely typed values become VARIANTs and lists arrive as SAFEARRAYs wrapped in System.Array. A
 * failing HRESULT from the COM side surfaces as a managed exception. ClassInterfaceType.None stops
 * a class interface from being generated, so callers reach the members through the implemented
 * interfaces. The double-null-terminated ComSourceInterfaces string names the event source
 * interface, whose events are exposed through _IApplicationEvents_Event.
 */
namespace VellaVan
{
    [System.Runtime.InteropServices.ComImport]
    [System.Runtime.InteropServices.Guid("F447DE8D-FAC7-4C55-AD99-D6EF72CA5C71")]
    [System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.None)]
    [System.Runtime.InteropServices.ComSourceInterfaces("VellaVan._IApplicationEvents\0\0")]
    public partial class ApplicationClass : IApplication, Application, _IApplicationEvents_Event
    {
        /// <summary>
        /// The DispId values on these declarations must match the COM object's type library.
        /// Late-bound calls are routed by that number, so changing one sends calls to a different
        /// COM member without any compile error. The bool result comes back as a COM VARIANT_BOOL,
        /// and any nonzero value reads as true.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(16)]
        public virtual extern bool CurrentUserHasFullAccess([System.Runtime.InteropServices.In] PeachwPermissionSummaryType PermSummaryType);

        /// <summary>
        /// The enum result is the integer the COM server returned, cast to PeachwAccessLevel. A
        /// value with no named member still comes through as an unnamed enum value, so a switch
        /// over it needs a default branch.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(17)]
        public virtual extern PeachwAccessLevel GetUserAccessLevel([System.Runtime.InteropServices.In] PeachwPermissionTaskType PermTaskType);

        /// <summary>
        /// ComAliasName only records the type-library name of the enum for tools and does not
        /// change how the integer is passed. UnmanagedType.Struct sends value as a VARIANT: a
        /// managed string becomes VT_BSTR, an int becomes VT_I4 and null becomes VT_EMPTY.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(18)]
        public virtual extern void OpenWindow([System.Runtime.InteropServices.In, System.Runtime.InteropServices.ComAliasName("VellaVan.PeachBusObjects")] PeachBusObjects busobj, [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Struct)][System.Runtime.InteropServices.In] object value);

        /// <summary>
        /// Takes only the report selector, which is passed as its underlying integer.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(19)]
        public virtual extern void OpenReport([System.Runtime.InteropServices.In, System.Runtime.InteropServices.ComAliasName("VellaVan.PeachReportObjects")] PeachReportObjects rptobj);

        /// <summary>
        /// The enum value must be one the COM server recognises, because the marshaler passes
        /// whatever integer it holds without checking.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(20)]
        public virtual extern void OpenFinancialStatement([System.Runtime.InteropServices.In, System.Runtime.InteropServices.ComAliasName("VellaVan.PeachFinancialStatementObjects")] PeachFinancialStatementObjects fsobj);

        /// <summary>
        /// Both outputs cross as COM CURRENCY, a 64-bit integer scaled by 10,000, so they carry at
        /// most four decimal places; for example, 1234.5678 arrives unchanged as a decimal.
        /// AsOfDate is sent as an OLE Automation DATE.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(21)]
        public virtual extern void GetYTDAccountInfo([System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)][System.Runtime.InteropServices.In] string acctID, [System.Runtime.InteropServices.In] System.DateTime AsOfDate, [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Currency)][System.Runtime.InteropServices.Out] out decimal balance, [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Currency)][System.Runtime.InteropServices.Out] out decimal budget);

        /// <summary>
        /// Has the same parameters and marshaling as GetYTDAccountInfo. Only the dispatch ID
        /// differs, so the COM side alone decides which figures are returned.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(22)]
        public virtual extern void GetPeriodAccountInfo([System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)][System.Runtime.InteropServices.In] string acctID, [System.Runtime.InteropServices.In] System.DateTime AsOfDate, [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Currency)][System.Runtime.InteropServices.Out] out decimal balance, [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Currency)][System.Runtime.InteropServices.Out] out decimal budget);

        /// <summary>
        /// The three figures arrive separately and nothing here combines them. Any combining is
        /// left to the caller, and decimal arithmetic on them stays exact because each carries at
        /// most four decimal places.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(23)]
        public virtual extern void GetYTDNetIncome([System.Runtime.InteropServices.In] System.DateTime AsOfDate, [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Currency)][System.Runtime.InteropServices.Out] out decimal revenue, [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Currency)][System.Runtime.InteropServices.Out] out decimal cost_of_sales, [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Currency)][System.Runtime.InteropServices.Out] out decimal expenses);

        /// <summary>
        /// The out parameters come in the same order as in GetYTDNetIncome: revenue, cost_of_sales,
        /// expenses. Passing variables by position therefore lines up across the two methods.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(24)]
        public virtual extern void GetPeriodNetIncome([System.Runtime.InteropServices.In] System.DateTime AsOfDate, [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Currency)][System.Runtime.InteropServices.Out] out decimal revenue, [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Currency)][System.Runtime.InteropServices.Out] out decimal cost_of_sales, [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Currency)][System.Runtime.InteropServices.Out] out decimal expenses);

        /// <summary>
        /// value is sent as a VARIANT, so its managed type decides the VARIANT type the COM side
        /// stores. ReadUserPreference and DeleteUserPreference take the same addin and key strings
        /// as parameters.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(25)]
        public virtual extern void WriteUserPreference([System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)][System.Runtime.InteropServices.In] string addin, [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)][System.Runtime.InteropServices.In] string key, [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Struct)][System.Runtime.InteropServices.In] object value);

        /// <summary>
        /// The result is converted from a VARIANT, so its runtime type depends on what the server
        /// returns, not on the type of defaultValue. Check the type before casting; a VT_EMPTY
        /// result arrives as null.
        /// </summary>
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Struct)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(26)]
        public virtual extern object ReadUserPreference([System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)][System.Runtime.InteropServices.In] string addin, [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)][System.Runtime.InteropServices.In] string key, [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Struct)][System.Runtime.InteropServices.In] object defaultValue);

        /// <summary>
        /// Returns nothing, so the only sign of failure is an exception raised from a failing
        /// HRESULT.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(27)]
        public virtual extern void DeleteUserPreference([System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)][System.Runtime.InteropServices.In] string addin, [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)][System.Runtime.InteropServices.In] string key);

        /// <summary>
        /// The SAFEARRAYs behind FromDate and ToDate need not start at index zero. Loop from
        /// GetLowerBound(0) to GetUpperBound(0) instead of assuming a zero base.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(28)]
        public virtual extern void GetAccountingPeriods(out int PeriodsPerYear, out int CurrentPeriod, [System.Runtime.InteropServices.Out] out System.Array FromDate, [System.Runtime.InteropServices.Out] out System.Array ToDate);

        /// <summary>
        /// Returns three separate SAFEARRAYs whose element types are set by the server. Read the
        /// elements with GetValue and convert them, since the declaration fixes no element type.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(29)]
        public virtual extern void GetARAging(out System.Array Days, out System.Array Label, [System.Runtime.InteropServices.Out] out System.Array Total);

        /// <summary>
        /// Has the same shape and marshaling as GetARAging and differs only in its dispatch ID.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(30)]
        public virtual extern void GetAPAging(out System.Array Days, out System.Array Label, [System.Runtime.InteropServices.Out] out System.Array Total);

        /// <summary>
        /// The three arrays are independent objects, and nothing in the declaration ties their
        /// lengths together. Check each one's bounds before reading them index by index together.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(31)]
        public virtual extern void GetActiveAccounts(out System.Array ID, out System.Array Type, out System.Array Description);

        /// <summary>
        /// MinimumDaysOverdue is passed in, and the nine outputs come back as separate arrays.
        /// PostOrder elements arrive as whatever type the SAFEARRAY holds, while SetReferenceNumber
        /// takes its PostOrder as a 32-bit int, so convert them before passing them on.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(32)]
        public virtual extern void GetOverdueInvoices([System.Runtime.InteropServices.In] int MinimumDaysOverdue, out System.Array DueDate, out System.Array InvoiceNo, out System.Array CustomerName, [System.Runtime.InteropServices.Out] out System.Array TransactionAmount, out System.Array CustomerID, out System.Array PostOrder, [System.Runtime.InteropServices.Out] out System.Array AppliedPaymentsAmount, out System.Array TransactionDate, out System.Array IsBegBal);

        /// <summary>
        /// Follows GetOverdueInvoices but returns vendor columns and one more array, IsPrePay, for
        /// ten outputs in total. The position of each out argument must follow this order exactly.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(33)]
        public virtual extern void GetOverduePurchases([System.Runtime.InteropServices.In] int MinimumDaysOverdue, out System.Array DueDate, out System.Array PurchaseNo, out System.Array VendorName, [System.Runtime.InteropServices.Out] out System.Array TransactionAmount, out System.Array VendorID, out System.Array PostOrder, [System.Runtime.InteropServices.Out] out System.Array AppliedPaymentsAmount, out System.Array TransactionDate, out System.Array IsBegBal, out System.Array IsPrePay);

        /// <summary>
        /// A null url marshals as a null BSTR, not as an empty string.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(34)]
        public virtual extern void LaunchIEWindow([System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)][System.Runtime.InteropServices.In] string url);

        /// <summary>
        /// Takes no arguments and returns nothing, so the caller learns of failure only through an
        /// exception.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(37)]
        public virtual extern void RunSCExport();

        /// <summary>
        /// The returned BSTR is copied into a managed string and freed by the marshaler. A null
        /// BSTR comes back as null.
        /// </summary>
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(46)]
        public virtual extern string GetUserIDToMerchant();

        /// <summary>
        /// sVal is copied into a new BSTR for the duration of the call.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(47)]
        public virtual extern void SetUserIDToMerchant([System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)][System.Runtime.InteropServices.In] string sVal);

        /// <summary>
        /// This declaration pairs the setter with a length query, not with a getter for the text.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(48)]
        public virtual extern void SetUserPasswordToMerchant([System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)][System.Runtime.InteropServices.In] string sVal);

        /// <summary>
        /// Returns a 16-bit short, so the largest value it can report is 32767.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(49)]
        public virtual extern short GetUserPasswordToMerchantLength();

        /// <summary>
        /// xmlInstance goes in as a BSTR. pResponse comes back as a BSTR and value as a VARIANT
        /// whose managed type the caller must check. DoSilentImportWithDisplay takes the same
        /// parameters plus a parent window.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(50)]
        public virtual extern void DoSilentImport([System.Runtime.InteropServices.In, System.Runtime.InteropServices.ComAliasName("VellaVan.PeachImportExportObjects")] PeachImportExportObjects ieObj, [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)][System.Runtime.InteropServices.In] string xmlInstance, [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)][System.Runtime.InteropServices.Out] out string pResponse, [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Struct)][System.Runtime.InteropServices.Out] out object value);

        /// <summary>
        /// pSrcAdapter is sent as a VARIANT. A COM object reference passed here goes across as an
        /// interface-pointer VARIANT, and a plain managed value goes across as its VARIANT
        /// equivalent.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(51)]
        public virtual extern void DoSilentExport([System.Runtime.InteropServices.In, System.Runtime.InteropServices.ComAliasName("VellaVan.PeachImportExportObjects")] PeachImportExportObjects ieObj, [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Struct)][System.Runtime.InteropServices.In] object pSrcAdapter);

        /// <summary>
        /// The enum selects what to open and is passed as its underlying integer.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(52)]
        public virtual extern void OpenTransactionCenter([System.Runtime.InteropServices.In, System.Runtime.InteropServices.ComAliasName("VellaVan.PeachTransactionCenterObjects")] PeachTransactionCenterObjects ptcObj);

        /// <summary>
        /// BillPresentmentEnabled is sent as a VARIANT_BOOL, where true becomes -1 and false
        /// becomes 0.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(54)]
        public virtual extern void SetBillPresentmentEnabledFlag([System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)][System.Runtime.InteropServices.In] string CustomerID, [System.Runtime.InteropServices.In] bool BillPresentmentEnabled);

        /// <summary>
        /// PostOrder is a 32-bit int. Values taken from the PostOrder arrays of the overdue-invoice
        /// and overdue-purchase methods must be converted to int first.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(55)]
        public virtual extern bool SetReferenceNumber([System.Runtime.InteropServices.In] int PostOrder, [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)][System.Runtime.InteropServices.In] string ReferenceNumber);

        /// <summary>
        /// hWndParent is a 32-bit int, but Form.Handle is an IntPtr. Convert it with ToInt32, which
        /// throws OverflowException in a 64-bit process when the handle does not fit.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(56)]
        public virtual extern void DoSilentImportWithDisplay([System.Runtime.InteropServices.In, System.Runtime.InteropServices.ComAliasName("VellaVan.PeachImportExportObjects")] PeachImportExportObjects ieObj, [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)][System.Runtime.InteropServices.In] string xmlInstance, [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)][System.Runtime.InteropServices.Out] out string pResponse, [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Struct)][System.Runtime.InteropServices.Out] out object value, [System.Runtime.InteropServices.In] int hWndParent);

        /// <summary>
        /// ClassName is passed as a BSTR, and a null string arrives as a null BSTR.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(57)]
        public virtual extern void CloseHTMLWindow([System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)][System.Runtime.InteropServices.In] string ClassName);

        /// <summary>
        /// CancelImportOptions is passed as its underlying integer.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(59)]
        public virtual extern void CancelImportWithDisplay([System.Runtime.InteropServices.In, System.Runtime.InteropServices.ComAliasName("VellaVan.CancelImportOptions")] CancelImportOptions ieOptions);

        /// <summary>
        /// Has the same signature as LaunchIEWindow and differs only in its dispatch ID.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(60)]
        public virtual extern void LaunchClientSizedIEWindow([System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)][System.Runtime.InteropServices.In] string url);

        /// <summary>
        /// The three SAFEARRAYs are passed by reference, but the [In] attribute limits marshaling
        /// to the inbound direction. C# ref needs variables of exactly type System.Array, e.g.
        /// Array ids = new string[] { "C1" }; then ref ids.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(61)]
        public virtual extern void SetCustomerWebBillingEnabledAndEmail([System.Runtime.InteropServices.In] ref System.Array CustomerID, [System.Runtime.InteropServices.In] ref System.Array EMail, [System.Runtime.InteropServices.In] ref System.Array WebBillingEnabled);

        /// <summary>
        /// The VARIANT_BOOL result maps nonzero to true.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(62)]
        public virtual extern bool AreThereUnnumberedInvoicesForWebBilling();

        /// <summary>
        /// CommandArgument is marked Optional and is sent as a VARIANT. When C# omits it in a COM
        /// call, Type.Missing is passed, and that marshals as a missing-argument VARIANT.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(63)]
        public virtual extern void ExecuteCommand([System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)][System.Runtime.InteropServices.In] string Command, [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Struct)][System.Runtime.InteropServices.In, System.Runtime.InteropServices.Optional] object CommandArgument);

        /// <summary>
        /// Five separate arrays come back for one CurrentDate, and their lengths are not bound
        /// together by the declaration.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(64)]
        public virtual extern void GetSummaryRegister([System.Runtime.InteropServices.In] System.DateTime CurrentDate, out System.Array TransactionType, out System.Array DailyRegisterCount, [System.Runtime.InteropServices.Out] out System.Array DailyRegisterTotal, out System.Array CurrentPeriodCount, [System.Runtime.InteropServices.Out] out System.Array CurrentPeriodAmount);

        /// <summary>
        /// Returns the same three arrays as GetARAging, with an explicit AsOfDate sent as an OLE
        /// Automation DATE.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(65)]
        public virtual extern void GetARAgingByDate([System.Runtime.InteropServices.In] System.DateTime AsOfDate, out System.Array Days, out System.Array Label, [System.Runtime.InteropServices.Out] out System.Array Total);

        /// <summary>
        /// Mirrors GetARAgingByDate for the AP side; only the dispatch ID differs.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(66)]
        public virtual extern void GetAPAgingByDate([System.Runtime.InteropServices.In] System.DateTime AsOfDate, out System.Array Days, out System.Array Label, [System.Runtime.InteropServices.Out] out System.Array Total);

        /// <summary>
        /// AsOfDate comes before MinimumDaysOverdue here. Swapping two positional arguments of
        /// different types fails to compile, but every out argument after them must still follow
        /// this order.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(67)]
        public virtual extern void GetOverdueInvoicesByDate([System.Runtime.InteropServices.In] System.DateTime AsOfDate, [System.Runtime.InteropServices.In] int MinimumDaysOverdue, out System.Array DueDate, out System.Array InvoiceNo, out System.Array CustomerName, [System.Runtime.InteropServices.Out] out System.Array TransactionAmount, out System.Array CustomerID, out System.Array PostOrder, [System.Runtime.InteropServices.Out] out System.Array AppliedPaymentsAmount, out System.Array TransactionDate, out System.Array IsBegBal);

        /// <summary>
        /// Has the GetOverduePurchases outputs, including IsPrePay, preceded by AsOfDate and the
        /// day threshold.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(68)]
        public virtual extern void GetOverduePurchasesByDate([System.Runtime.InteropServices.In] System.DateTime AsOfDate, [System.Runtime.InteropServices.In] int MinimumDaysOverdue, out System.Array DueDate, out System.Array PurchaseNo, out System.Array VendorName, [System.Runtime.InteropServices.Out] out System.Array TransactionAmount, out System.Array VendorID, out System.Array PostOrder, [System.Runtime.InteropServices.Out] out System.Array AppliedPaymentsAmount, out System.Array TransactionDate, out System.Array IsBegBal, out System.Array IsPrePay);

        /// <summary>
        /// The returned IDispatch is wrapped in a runtime callable wrapper typed as object, so
        /// members are reached late-bound, for example through dynamic. Marshal.ReleaseComObject
        /// releases the COM reference without waiting for garbage collection.
        /// </summary>
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.IDispatch)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(70)]
        public virtual extern object CreateImporter([System.Runtime.InteropServices.In] PeachwIEObj eImpObj);

        /// <summary>
        /// Takes the same PeachwIEObj enum as CreateImporter and returns another late-bound
        /// IDispatch wrapper.
        /// </summary>
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.IDispatch)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(71)]
        public virtual extern object CreateExporter([System.Runtime.InteropServices.In] PeachwIEObj eExpObj);

        /// <summary>
        /// Returns a 32-bit integer, not a bool, so a caller must pick its own comparison instead
        /// of relying on VARIANT_BOOL conversion.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(72)]
        public virtual extern int AnyUnprocessedDirDepPaychecksBeforeDate([System.Runtime.InteropServices.In] System.DateTime AsOfDate);

        /// <summary>
        /// Takes no input and returns a plain 32-bit int.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(73)]
        public virtual extern int GetDirDepPreNoteCount();

        /// <summary>
        /// Both outputs are VARIANTs, so their runtime types vary. A VT_CY value arrives as
        /// decimal, and Convert.ToInt32 or Convert.ToDecimal normalises the others.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(74)]
        public virtual extern void GetDirDepPaycheckCountAndAmount([System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Struct)][System.Runtime.InteropServices.Out] out object PaycheckCount, [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Struct)][System.Runtime.InteropServices.Out] out object PaycheckTotal);

        /// <summary>
        /// The CURRENCY return value arrives as a decimal with at most four decimal places.
        /// </summary>
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Currency)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(75)]
        public virtual extern decimal GetDirDepCreditLimit();

        /// <summary>
        /// Returns an IDispatch wrapper typed as object, which can only be used late-bound.
        /// </summary>
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.IDispatch)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(76)]
        public virtual extern object GetEventSinkManager();

        /// <summary>
        /// bstrGUID is a string, not a System.Guid. The declaration passes the text unchanged, so
        /// the caller supplies whatever format the COM server accepts.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(77)]
        public virtual extern void DoSilentExportByGUID([System.Runtime.InteropServices.In, System.Runtime.InteropServices.ComAliasName("VellaVan.PeachImportExportObjects")] PeachImportExportObjects ieObj, [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Struct)][System.Runtime.InteropServices.In] object pSrcAdapter, [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)][System.Runtime.InteropServices.In] string bstrGUID);

        /// <summary>
        /// The path is passed as a BSTR.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(79)]
        public virtual extern void OpenCompany([System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)][System.Runtime.InteropServices.In] string bstrCompanyPath);

        /// <summary>
        /// The GUID is passed as plain text, as in DoSilentExportByGUID.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(80)]
        public virtual extern void OpenCompanyByGUID([System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)][System.Runtime.InteropServices.In] string bstrGUID);

        /// <summary>
        /// Takes no arguments; success is known only by the absence of an exception.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(81)]
        public virtual extern void OpenPreviousCompany();

        /// <summary>
        /// Takes no arguments and returns nothing.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(82)]
        public virtual extern void CloseCompany();

        /// <summary>
        /// RecordType has the same type as the busobj parameter of OpenWindow and the result of
        /// GetBusObjIDFromName. KeyValues is an inbound-only SAFEARRAY passed by reference, so it
        /// needs an Array-typed variable.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(83)]
        public virtual extern void DeleteRecord([System.Runtime.InteropServices.In, System.Runtime.InteropServices.ComAliasName("VellaVan.PeachBusObjects")] PeachBusObjects RecordType, [System.Runtime.InteropServices.In, System.Runtime.InteropServices.ComAliasName("VellaVan.PeachObjectKey")] PeachObjectKey KeyType, [System.Runtime.InteropServices.In] ref System.Array KeyValues);

        /// <summary>
        /// Maps a text tag to a PeachImportExportObjects value. That type is what the ieObj
        /// parameters of DoSilentImport and DoSilentExport take, so a caller can look up an ID here
        /// and pass it straight on.
        /// </summary>
        [return: System.Runtime.InteropServices.ComAliasName("VellaVan.PeachImportExportObjects")]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(85)]
        public virtual extern PeachImportExportObjects GetSyncViewIDFromName([System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)][System.Runtime.InteropServices.In] string bstrTag);

        /// <summary>
        /// Returns a PeachBusObjects value, the type taken by OpenWindow and DeleteRecord.
        /// </summary>
        [return: System.Runtime.InteropServices.ComAliasName("VellaVan.PeachBusObjects")]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(86)]
        public virtual extern PeachBusObjects GetBusObjIDFromName([System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)][System.Runtime.InteropServices.In] string bstrTag);

        /// <summary>
        /// bstrPath goes in as a BSTR, and the result is a late-bound IDispatch wrapper.
        /// </summary>
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.IDispatch)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(87)]
        public virtual extern object GetCompanyInfoList([System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)][System.Runtime.InteropServices.In] string bstrPath);

        /// <summary>
        /// Takes no arguments and returns an IDispatch wrapper typed as object.
        /// </summary>
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.IDispatch)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(90)]
        public virtual extern object GetSetupCheckList();

        /// <summary>
        /// Has the same first three outputs as GetActiveAccounts plus a fourth GUID array. A caller
        /// switching between the two must add that argument.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(91)]
        public virtual extern void GetActiveAccountsWithGuid(out System.Array ID, out System.Array Type, out System.Array Description, out System.Array GUID);

        /// <summary>
        /// The order here is revenue, expenses, cost_of_sales, which differs from GetYTDNetIncome.
        /// Passing variables by position copied from that method would silently swap the expense
        /// and cost arrays.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(92)]
        public virtual extern void GetYTDNetIncomePerPeriod([System.Runtime.InteropServices.In] System.DateTime AsOfDate, [System.Runtime.InteropServices.Out] out System.Array revenue, [System.Runtime.InteropServices.Out] out System.Array expenses, [System.Runtime.InteropServices.Out] out System.Array cost_of_sales, out System.Array PeriodBeginDate, out System.Array PeriodEndDate);

        /// <summary>
        /// The two counts are [In, Out] refs: the caller sends the numbers it wants, and the
        /// marshaler copies back whatever values the server leaves. After passing 5 and 5, read
        /// both variables again before sizing any loop.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(93)]
        public virtual extern void GetPeriodInventorySales([System.Runtime.InteropServices.In] System.DateTime AsOfDate, [System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out] ref int NumberOfSlowestSellingItems, [System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out] ref int NumberOfFastestSellingItems, out System.Array ItemID, out System.Array ItemDescription, out System.Array UnitsSold, out System.Array QuantityOnHand, [System.Runtime.InteropServices.Out] out System.Array DaysHeld, [System.Runtime.InteropServices.Out] out System.Array InventoryTurnover);

        /// <summary>
        /// Has the same shape and in/out counts as GetPeriodInventorySales and differs only in its
        /// dispatch ID.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(94)]
        public virtual extern void GetYTDInventorySales([System.Runtime.InteropServices.In] System.DateTime AsOfDate, [System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out] ref int NumberOfSlowestSellingItems, [System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out] ref int NumberOfFastestSellingItems, out System.Array ItemID, out System.Array ItemDescription, out System.Array UnitsSold, out System.Array QuantityOnHand, [System.Runtime.InteropServices.Out] out System.Array DaysHeld, [System.Runtime.InteropServices.Out] out System.Array InventoryTurnover);

        /// <summary>
        /// The VARIANT_BOOL result maps nonzero to true.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(95)]
        public virtual extern bool IsStampsInstalled();

        /// <summary>
        /// Takes no arguments.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(98)]
        public virtual extern void OpenTaxRegistrationDialog();

        /// <summary>
        /// nServiceID is a 32-bit int and sOSRC is a BSTR, and the declaration checks neither.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(101)]
        public virtual extern void LaunchServicePage([System.Runtime.InteropServices.In] int nServiceID, [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)][System.Runtime.InteropServices.In] string sOSRC);

        /// <summary>
        /// Takes no arguments and returns nothing.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(103)]
        public virtual extern void LaunchInstallation();

        /// <summary>
        /// The six arrays come back as three feature/date pairs. Each pair is separate SAFEARRAYs
        /// whose lengths the declaration does not tie together.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(105)]
        public virtual extern void GetObsoleteServiceList(out System.Array ObsoleteWarningFeatures, [System.Runtime.InteropServices.Out] out System.Array ObsoleteWarningDates, out System.Array ObsoleteFeatures, [System.Runtime.InteropServices.Out] out System.Array ObsoleteDates, out System.Array RetiredWarningFeatures, [System.Runtime.InteropServices.Out] out System.Array RetiredWarningDates);

        /// <summary>
        /// Takes no arguments.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(106)]
        public virtual extern void SetObsolescenceGracePeriod();

        /// <summary>
        /// The feature name is passed as a BSTR, and the result is a VARIANT_BOOL mapped to bool.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(107)]
        public virtual extern bool FeatureEnabled([System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)][System.Runtime.InteropServices.In] string sFeature);

        /// <summary>
        /// This method and the next two take no arguments. Their effects come only from the COM
        /// side, and failures surface as exceptions.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(108)]
        public virtual extern void ActivateElectronicBillPay();

        /// <summary>
        /// Takes no arguments and returns nothing.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(109)]
        public virtual extern void TransmitElectronicBillPay();

        /// <summary>
        /// Takes no arguments and returns nothing.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(110)]
        public virtual extern void DeactivateElectronicBillPay();

        /// <summary>
        /// Both Status and pVal are [In, Out] refs, so C# requires them to be assigned before the
        /// call. The marshaler sends their current values and copies back what the server leaves.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(111)]
        public virtual extern void GetServiceFinalDateAndStatus([System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)][System.Runtime.InteropServices.In] string sService, [System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out] ref PeachObsoleteStatusType Status, [System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out] ref System.DateTime pVal);

        /// <summary>
        /// The name is passed as a BSTR, and the result follows VARIANT_BOOL rules.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(112)]
        public virtual extern bool IsFeatureRetired([System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)][System.Runtime.InteropServices.In] string sFeature);

        /// <summary>
        /// Has the same signature as IsFeatureRetired under its own dispatch ID.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(113)]
        public virtual extern bool IsFeatureObsolete([System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)][System.Runtime.InteropServices.In] string sFeature);

        /// <summary>
        /// Takes no arguments and returns a VARIANT_BOOL as bool.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(114)]
        public virtual extern bool GetConverted();
    }
}
