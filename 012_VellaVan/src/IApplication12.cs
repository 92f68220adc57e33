/*
 * Declares the managed view of a COM application object, so C# code can call into the native
 * server. Through it, callers query user permissions, open windows, reports and companies, read
 * account, income, aging and inventory figures, keep per-add-in preferences, and run silent
 * imports and exports. No member has a managed body. For each call the runtime converts arguments
 * to COM types (BSTR strings, VARIANT objects, CURRENCY decimals, SAFEARRAY arrays) and converts
 * results back. The interface extends IApplication11, and callers reach it by casting a COM object
 * reference to it.
 */
namespace VellaVan {
    /// <summary>
    /// ComImportAttribute together with GuidAttribute ties this interface to an interface of the
    /// COM server, so casting a runtime-callable wrapper to it fails with InvalidCastException
    /// unless the server answers QueryInterface for this GUID. With no InterfaceTypeAttribute the
    /// default dual layout applies: declaration order fixes the early-bound slots and
    /// DispIdAttribute fixes late-bound dispatch, so neither order nor ids may change.
    /// </summary>
    [global::System.Runtime.InteropServices.TypeLibTypeAttribute((short)4160)]
    [global::System.Runtime.InteropServices.GuidAttribute("ED60BCE9-5D58-46A1-835A-284A08CF1A6F")]
    [global::System.Runtime.InteropServices.ComImportAttribute()]
    public interface IApplication12 : IApplication11 {
        /// <summary>
        /// Returns the server's answer for one permission summary category. The bool crosses as a
        /// VARIANT_BOOL, where -1 reads as true and 0 as false, and the enum argument travels as
        /// its underlying integer.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(16)]
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        bool CurrentUserHasFullAccess([global::System.Runtime.InteropServices.InAttribute()] PeachwPermissionSummaryType PermSummaryType);
        /// <summary>
        /// Follows the same per-category pattern but returns a graded PeachwAccessLevel instead of
        /// a yes or no, so callers that need more than full-or-not use this call.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(17)]
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        PeachwAccessLevel GetUserAccessLevel([global::System.Runtime.InteropServices.InAttribute()] PeachwPermissionTaskType PermTaskType);
        /// <summary>
        /// The value argument is marshaled as a VARIANT (UnmanagedType.Struct), so any
        /// VARIANT-compatible value can go with the enum selector; passing null sends VT_EMPTY.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(18)]
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        void OpenWindow([global::System.Runtime.InteropServices.ComAliasNameAttribute("VellaVan.PeachBusObjects")] [global::System.Runtime.InteropServices.In()] PeachBusObjects busobj, [global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.Struct)] [global::System.Runtime.InteropServices.InAttribute()] object value);
        /// <summary>
        /// Takes only an enum selector and no value. ComAliasNameAttribute records the type library
        /// alias and does not change how the value is marshaled.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(19)]
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        void OpenReport([global::System.Runtime.InteropServices.ComAliasNameAttribute("VellaVan.PeachReportObjects")] [global::System.Runtime.InteropServices.In()] PeachReportObjects rptobj);
        /// <summary>
        /// Enum-only call like OpenReport; the PeachFinancialStatementObjects value is sent as its
        /// underlying integer.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(20)]
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        void OpenFinancialStatement([global::System.Runtime.InteropServices.ComAliasNameAttribute("VellaVan.PeachFinancialStatementObjects")] [global::System.Runtime.InteropServices.In()] PeachFinancialStatementObjects fsobj);
        /// <summary>
        /// AsOfDate crosses as a COM DATE, a double counting days whose fraction is the time of
        /// day, so noon adds 0.5. Both out decimals arrive as CURRENCY, a 64-bit integer scaled by
        /// 10,000: a raw 12345678 reads back as 1234.5678, and no more than four decimal places
        /// exist.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(21)]
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        void GetYTDAccountInfo([global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.BStr)] [global::System.Runtime.InteropServices.InAttribute()] string acctID, [global::System.Runtime.InteropServices.InAttribute()] System.DateTime AsOfDate, [global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.Currency)] out decimal balance, [global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.Currency)] out decimal budget);
        /// <summary>
        /// Same parameters and marshaling as GetYTDAccountInfo, so switching a caller between the
        /// two changes only the method name.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(22)]
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        void GetPeriodAccountInfo([global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.BStr)] [global::System.Runtime.InteropServices.InAttribute()] string acctID, [global::System.Runtime.InteropServices.InAttribute()] System.DateTime AsOfDate, [global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.Currency)] out decimal balance, [global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.Currency)] out decimal budget);
        /// <summary>
        /// Returns three separate CURRENCY figures rather than one net figure, in the out order
        /// revenue, cost_of_sales, expenses, so any total the caller shows is computed from them.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(23)]
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        void GetYTDNetIncome([global::System.Runtime.InteropServices.InAttribute()] System.DateTime AsOfDate, [global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.Currency)] out decimal revenue, [global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.Currency)] out decimal cost_of_sales, [global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.Currency)] out decimal expenses);
        /// <summary>
        /// Matches GetYTDNetIncome parameter for parameter. GetYTDNetIncomePerPeriod lists expenses
        /// before cost_of_sales, so positional argument lists must not be copied between them.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(24)]
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        void GetPeriodNetIncome([global::System.Runtime.InteropServices.InAttribute()] System.DateTime AsOfDate, [global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.Currency)] out decimal revenue, [global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.Currency)] out decimal cost_of_sales, [global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.Currency)] out decimal expenses);
        /// <summary>
        /// Sends a VARIANT value with an addin and key pair. ReadUserPreference and
        /// DeleteUserPreference take the same two strings, so a caller keeps that pair consistent
        /// across all three calls.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(25)]
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        void WriteUserPreference([global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.BStr)] [global::System.Runtime.InteropServices.InAttribute()] string addin, [global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.BStr)] [global::System.Runtime.InteropServices.InAttribute()] string key, [global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.Struct)] [global::System.Runtime.InteropServices.InAttribute()] object value);
        /// <summary>
        /// The result is a VARIANT converted to object, so the caller casts or converts it to the
        /// expected type. defaultValue is also a VARIANT, and null sends VT_EMPTY.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(26)]
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [return: global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.Struct)]
        object ReadUserPreference([global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.BStr)] [global::System.Runtime.InteropServices.InAttribute()] string addin, [global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.BStr)] [global::System.Runtime.InteropServices.InAttribute()] string key, [global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.Struct)] [global::System.Runtime.InteropServices.InAttribute()] object defaultValue);
        /// <summary>
        /// Only the addin and key strings are sent, both as BSTRs; a null managed string arrives as
        /// a null BSTR.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(27)]
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        void DeleteUserPreference([global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.BStr)] [global::System.Runtime.InteropServices.InAttribute()] string addin, [global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.BStr)] [global::System.Runtime.InteropServices.InAttribute()] string key);
        /// <summary>
        /// Returns two ints and two arrays. The arrays come from SAFEARRAYs and keep whatever lower
        /// bound the server gives them, so loop from GetLowerBound(0) to GetUpperBound(0) rather
        /// than from zero.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(28)]
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        void GetAccountingPeriods(out int PeriodsPerYear, out int CurrentPeriod, out global::System.Array FromDate, out global::System.Array ToDate);
        /// <summary>
        /// Days, Label and Total come back as separate arrays with no count argument. Their element
        /// types are set by the server, so read them through GetValue, or cast after checking Rank
        /// and bounds.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(29)]
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        void GetARAging(out global::System.Array Days, out global::System.Array Label, out global::System.Array Total);
        /// <summary>
        /// Has the same three-array shape as GetARAging, so one piece of reading code can serve
        /// both.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(30)]
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        void GetAPAging(out global::System.Array Days, out global::System.Array Label, out global::System.Array Total);
        /// <summary>
        /// ID, Type and Description are independent out arrays, and the signature does not bind
        /// their lengths together. Compare each array's bounds before pairing entries by index.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(31)]
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        void GetActiveAccounts(out global::System.Array ID, out global::System.Array Type, out global::System.Array Description);
        /// <summary>
        /// MinimumDaysOverdue is the only input, and nine column arrays come back. A caller builds
        /// a row from the same index in each array, and the PostOrder column has the same name as
        /// the int that SetReferenceNumber takes.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(32)]
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        void GetOverdueInvoices([global::System.Runtime.InteropServices.InAttribute()] int MinimumDaysOverdue, out global::System.Array DueDate, out global::System.Array InvoiceNo, out global::System.Array CustomerName, out global::System.Array TransactionAmount, out global::System.Array CustomerID, out global::System.Array PostOrder, out global::System.Array AppliedPaymentsAmount, out global::System.Array TransactionDate, out global::System.Array IsBegBal);
        /// <summary>
        /// Same shape as GetOverdueInvoices with vendor columns plus an IsPrePay array, ten outputs
        /// in all, so code shared between the two must handle the extra array.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(33)]
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        void GetOverduePurchases([global::System.Runtime.InteropServices.InAttribute()] int MinimumDaysOverdue, out global::System.Array DueDate, out global::System.Array PurchaseNo, out global::System.Array VendorName, out global::System.Array TransactionAmount, out global::System.Array VendorID, out global::System.Array PostOrder, out global::System.Array AppliedPaymentsAmount, out global::System.Array TransactionDate, out global::System.Array IsBegBal, out global::System.Array IsPrePay);
        /// <summary>
        /// The only argument is a BSTR url. LaunchClientSizedIEWindow has the same signature, so a
        /// caller chooses between them by method, not by argument.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(34)]
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        void LaunchIEWindow([global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.BStr)] [global::System.Runtime.InteropServices.InAttribute()] string url);
        /// <summary>
        /// Takes no arguments and returns nothing, so the only sign of failure is an exception. A
        /// failing HRESULT from the server surfaces as one, usually COMException.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(37)]
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        void RunSCExport();
        /// <summary>
        /// The return is marked BStr, so the marshaler copies the server's string into a managed
        /// string and frees the BSTR.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(46)]
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [return: global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.BStr)]
        string GetUserIDToMerchant();
        /// <summary>
        /// Setter that pairs with GetUserIDToMerchant; the string is marshaled inbound only.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(47)]
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        void SetUserIDToMerchant([global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.BStr)] [global::System.Runtime.InteropServices.InAttribute()] string sVal);
        /// <summary>
        /// This interface declares no getter for the value itself, only
        /// GetUserPasswordToMerchantLength, so from managed code the value can be written but not
        /// read back here.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(48)]
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        void SetUserPasswordToMerchant([global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.BStr)] [global::System.Runtime.InteropServices.InAttribute()] string sVal);
        /// <summary>
        /// Returns a 16-bit short, so the largest length it can carry is 32,767.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(49)]
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        short GetUserPasswordToMerchantLength();
        /// <summary>
        /// ieObj selects the object type and xmlInstance carries the data as one BSTR. Two outputs
        /// come back: pResponse as a string and value as a VARIANT converted to object.
        /// DoSilentImportWithDisplay adds only hWndParent to this shape.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(50)]
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        void DoSilentImport([global::System.Runtime.InteropServices.ComAliasNameAttribute("VellaVan.PeachImportExportObjects")] [global::System.Runtime.InteropServices.In()] PeachImportExportObjects ieObj, [global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.BStr)] [global::System.Runtime.InteropServices.InAttribute()] string xmlInstance, [global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.BStr)] out string pResponse, [global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.Struct)] out object value);
        /// <summary>
        /// pSrcAdapter is marshaled as a VARIANT, so an object reference passed here travels inside
        /// it as an interface pointer. DoSilentExportByGUID has the same parameters plus a GUID
        /// string.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(51)]
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        void DoSilentExport([global::System.Runtime.InteropServices.ComAliasNameAttribute("VellaVan.PeachImportExportObjects")] [global::System.Runtime.InteropServices.In()] PeachImportExportObjects ieObj, [global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.Struct)] [global::System.Runtime.InteropServices.InAttribute()] object pSrcAdapter);
        /// <summary>
        /// Enum-only argument like OpenReport; unlike OpenWindow, no value goes with the selector.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(52)]
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        void OpenTransactionCenter([global::System.Runtime.InteropServices.ComAliasNameAttribute("VellaVan.PeachTransactionCenterObjects")] [global::System.Runtime.InteropServices.In()] PeachTransactionCenterObjects ptcObj);
        /// <summary>
        /// Acts on one customer ID per call, and the bool is sent as VARIANT_BOOL, so true crosses
        /// as -1. SetCustomerWebBillingEnabledAndEmail takes arrays covering many customers at
        /// once.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(54)]
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        void SetBillPresentmentEnabledFlag([global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.BStr)] [global::System.Runtime.InteropServices.InAttribute()] string CustomerID, [global::System.Runtime.InteropServices.InAttribute()] bool BillPresentmentEnabled);
        /// <summary>
        /// Returns a bool as well as reporting failures through exceptions, so callers check the
        /// result and also handle COMException.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(55)]
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        bool SetReferenceNumber([global::System.Runtime.InteropServices.InAttribute()] int PostOrder, [global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.BStr)] [global::System.Runtime.InteropServices.InAttribute()] string ReferenceNumber);
        /// <summary>
        /// hWndParent is a window handle narrowed to a 32-bit int. A caller holding an IntPtr, such
        /// as Form.Handle, converts it with ToInt32, which throws OverflowException in a 64-bit
        /// process if the value does not fit.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(56)]
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        void DoSilentImportWithDisplay([global::System.Runtime.InteropServices.ComAliasNameAttribute("VellaVan.PeachImportExportObjects")] [global::System.Runtime.InteropServices.In()] PeachImportExportObjects ieObj, [global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.BStr)] [global::System.Runtime.InteropServices.InAttribute()] string xmlInstance, [global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.BStr)] out string pResponse, [global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.Struct)] out object value, [global::System.Runtime.InteropServices.InAttribute()] int hWndParent);
        /// <summary>
        /// Names its target by a ClassName string rather than by a handle or an enum.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(57)]
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        void CloseHTMLWindow([global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.BStr)] [global::System.Runtime.InteropServices.InAttribute()] string ClassName);
        /// <summary>
        /// Takes only a CancelImportOptions value. Nothing in the signature refers to a particular
        /// import call, so the argument is the only input the server gets.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(59)]
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        void CancelImportWithDisplay([global::System.Runtime.InteropServices.ComAliasNameAttribute("VellaVan.CancelImportOptions")] [global::System.Runtime.InteropServices.In()] CancelImportOptions ieOptions);
        /// <summary>
        /// Same single BSTR url argument as LaunchIEWindow.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(60)]
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        void LaunchClientSizedIEWindow([global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.BStr)] [global::System.Runtime.InteropServices.InAttribute()] string url);
        /// <summary>
        /// The three arrays are passed by reference and marked In, so they go to the server as
        /// SAFEARRAYs and changes are not copied back. No count is passed, so array bounds are the
        /// only length information; build the three with matching bounds so entries line up by
        /// index.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(61)]
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        void SetCustomerWebBillingEnabledAndEmail([global::System.Runtime.InteropServices.InAttribute()] ref global::System.Array CustomerID, [global::System.Runtime.InteropServices.InAttribute()] ref global::System.Array EMail, [global::System.Runtime.InteropServices.InAttribute()] ref global::System.Array WebBillingEnabled);
        /// <summary>
        /// Parameterless query returning a VARIANT_BOOL, read as -1 for true and 0 for false.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(62)]
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        bool AreThereUnnumberedInvoicesForWebBilling();
        /// <summary>
        /// CommandArgument carries OptionalAttribute, so late-bound callers may leave it out. C#
        /// callers can pass Type.Missing, which reaches the server as a VT_ERROR VARIANT holding
        /// DISP_E_PARAMNOTFOUND.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(63)]
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        void ExecuteCommand([global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.BStr)] [global::System.Runtime.InteropServices.InAttribute()] string Command, [global::System.Runtime.InteropServices.OptionalAttribute()] [global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.Struct)] [global::System.Runtime.InteropServices.InAttribute()] object CommandArgument);
        /// <summary>
        /// Returns a daily view and a current-period view in one call. As with the other
        /// multi-array results, read every array at the same index and use each array's own lower
        /// bound.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(64)]
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        void GetSummaryRegister([global::System.Runtime.InteropServices.InAttribute()] System.DateTime CurrentDate, out global::System.Array TransactionType, out global::System.Array DailyRegisterCount, out global::System.Array DailyRegisterTotal, out global::System.Array CurrentPeriodCount, out global::System.Array CurrentPeriodAmount);
        /// <summary>
        /// Same outputs as GetARAging plus an explicit AsOfDate. The time-of-day fraction of the
        /// DateTime is sent too, so pass DateTime.Date when only the day should count.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(65)]
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        void GetARAgingByDate([global::System.Runtime.InteropServices.InAttribute()] System.DateTime AsOfDate, out global::System.Array Days, out global::System.Array Label, out global::System.Array Total);
        /// <summary>
        /// Payables version with the same outputs as GetAPAging and the same date marshaling as
        /// GetARAgingByDate.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(66)]
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        void GetAPAgingByDate([global::System.Runtime.InteropServices.InAttribute()] System.DateTime AsOfDate, out global::System.Array Days, out global::System.Array Label, out global::System.Array Total);
        /// <summary>
        /// Adds AsOfDate before MinimumDaysOverdue; the nine output arrays are in the same order as
        /// in GetOverdueInvoices.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(67)]
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        void GetOverdueInvoicesByDate([global::System.Runtime.InteropServices.InAttribute()] System.DateTime AsOfDate, [global::System.Runtime.InteropServices.InAttribute()] int MinimumDaysOverdue, out global::System.Array DueDate, out global::System.Array InvoiceNo, out global::System.Array CustomerName, out global::System.Array TransactionAmount, out global::System.Array CustomerID, out global::System.Array PostOrder, out global::System.Array AppliedPaymentsAmount, out global::System.Array TransactionDate, out global::System.Array IsBegBal);
        /// <summary>
        /// Adds AsOfDate before MinimumDaysOverdue; the ten output arrays, IsPrePay last, keep the
        /// order of GetOverduePurchases.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(68)]
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        void GetOverduePurchasesByDate([global::System.Runtime.InteropServices.InAttribute()] System.DateTime AsOfDate, [global::System.Runtime.InteropServices.InAttribute()] int MinimumDaysOverdue, out global::System.Array DueDate, out global::System.Array PurchaseNo, out global::System.Array VendorName, out global::System.Array TransactionAmount, out global::System.Array VendorID, out global::System.Array PostOrder, out global::System.Array AppliedPaymentsAmount, out global::System.Array TransactionDate, out global::System.Array IsBegBal, out global::System.Array IsPrePay);
        /// <summary>
        /// Returns an IDispatch pointer wrapped as object, so callers use dynamic or reflection to
        /// call it. The wrapper holds a COM reference until it is collected or released with
        /// Marshal.ReleaseComObject.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(70)]
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [return: global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.IDispatch)]
        object CreateImporter([global::System.Runtime.InteropServices.InAttribute()] PeachwIEObj eImpObj);
        /// <summary>
        /// Takes the same PeachwIEObj enum type as CreateImporter and returns a late-bound object
        /// with the same lifetime rules.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(71)]
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [return: global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.IDispatch)]
        object CreateExporter([global::System.Runtime.InteropServices.InAttribute()] PeachwIEObj eExpObj);
        /// <summary>
        /// Returns an int rather than a bool. C# has no implicit conversion from int to bool, so
        /// callers test the number explicitly.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(72)]
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        int AnyUnprocessedDirDepPaychecksBeforeDate([global::System.Runtime.InteropServices.InAttribute()] System.DateTime AsOfDate);
        /// <summary>
        /// Parameterless call returning a plain 32-bit int.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(73)]
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        int GetDirDepPreNoteCount();
        /// <summary>
        /// Both outputs are VARIANTs, not typed numbers, so the boxed managed type depends on what
        /// the server stores. Convert with Convert.ToInt32 or Convert.ToDecimal; a direct unboxing
        /// cast throws InvalidCastException if the boxed type differs.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(74)]
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        void GetDirDepPaycheckCountAndAmount([global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.Struct)] out object PaycheckCount, [global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.Struct)] out object PaycheckTotal);
        /// <summary>
        /// The return is CURRENCY, and converting it to decimal is exact: four decimal places and a
        /// range of about plus or minus 922 trillion.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(75)]
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [return: global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.Currency)]
        decimal GetDirDepCreditLimit();
        /// <summary>
        /// Returns another late-bound IDispatch object; calling it goes through dynamic or
        /// reflection.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(76)]
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [return: global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.IDispatch)]
        object GetEventSinkManager();
        /// <summary>
        /// Same as DoSilentExport with an added bstrGUID string, sent as a BSTR after pSrcAdapter.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(77)]
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        void DoSilentExportByGUID([global::System.Runtime.InteropServices.ComAliasNameAttribute("VellaVan.PeachImportExportObjects")] [global::System.Runtime.InteropServices.In()] PeachImportExportObjects ieObj, [global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.Struct)] [global::System.Runtime.InteropServices.InAttribute()] object pSrcAdapter, [global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.BStr)] [global::System.Runtime.InteropServices.InAttribute()] string bstrGUID);
        /// <summary>
        /// Identifies the company by a path string; OpenCompanyByGUID takes a GUID string instead.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(79)]
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        void OpenCompany([global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.BStr)] [global::System.Runtime.InteropServices.InAttribute()] string bstrCompanyPath);
        /// <summary>
        /// The GUID arrives as a BSTR string, not as a System.Guid, so callers format it as text
        /// before the call.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(80)]
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        void OpenCompanyByGUID([global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.BStr)] [global::System.Runtime.InteropServices.InAttribute()] string bstrGUID);
        /// <summary>
        /// Takes no arguments and returns nothing; failure surfaces only as an exception.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(81)]
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        void OpenPreviousCompany();
        /// <summary>
        /// Takes no arguments and returns nothing; failure surfaces only as an exception.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(82)]
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        void CloseCompany();
        /// <summary>
        /// RecordType and KeyType are enums sent as integers. KeyValues is passed by reference but
        /// marked In, so it is marshaled inbound only and any change the server makes is not copied
        /// back.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(83)]
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        void DeleteRecord([global::System.Runtime.InteropServices.ComAliasNameAttribute("VellaVan.PeachBusObjects")] [global::System.Runtime.InteropServices.In()] PeachBusObjects RecordType, [global::System.Runtime.InteropServices.ComAliasNameAttribute("VellaVan.PeachObjectKey")] [global::System.Runtime.InteropServices.In()] PeachObjectKey KeyType, [global::System.Runtime.InteropServices.InAttribute()] ref global::System.Array KeyValues);
        /// <summary>
        /// Maps a tag string to a PeachImportExportObjects value, the same type DoSilentImport and
        /// DoSilentExport take, so a name can become an argument for those calls.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(85)]
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [return: global::System.Runtime.InteropServices.ComAliasNameAttribute("VellaVan.PeachImportExportObjects")]
        PeachImportExportObjects GetSyncViewIDFromName([global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.BStr)] [global::System.Runtime.InteropServices.InAttribute()] string bstrTag);
        /// <summary>
        /// Maps a tag string to a PeachBusObjects value, the type that OpenWindow and DeleteRecord
        /// take.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(86)]
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [return: global::System.Runtime.InteropServices.ComAliasNameAttribute("VellaVan.PeachBusObjects")]
        PeachBusObjects GetBusObjIDFromName([global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.BStr)] [global::System.Runtime.InteropServices.InAttribute()] string bstrTag);
        /// <summary>
        /// Takes a path as a BSTR and returns a late-bound IDispatch object.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(87)]
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [return: global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.IDispatch)]
        object GetCompanyInfoList([global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.BStr)] [global::System.Runtime.InteropServices.InAttribute()] string bstrPath);
        /// <summary>
        /// Parameterless call returning a late-bound IDispatch object, with the same lifetime rules
        /// as CreateImporter.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(90)]
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [return: global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.IDispatch)]
        object GetSetupCheckList();
        /// <summary>
        /// Same as GetActiveAccounts with a fourth GUID array. The first three outputs keep their
        /// order, so switching calls only needs the extra out variable.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(91)]
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        void GetActiveAccountsWithGuid(out global::System.Array ID, out global::System.Array Type, out global::System.Array Description, out global::System.Array GUID);
        /// <summary>
        /// The out order is revenue, expenses, cost_of_sales, which differs from GetYTDNetIncome.
        /// PeriodBeginDate and PeriodEndDate give the date span for each index.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(92)]
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        void GetYTDNetIncomePerPeriod([global::System.Runtime.InteropServices.InAttribute()] System.DateTime AsOfDate, out global::System.Array revenue, out global::System.Array expenses, out global::System.Array cost_of_sales, out global::System.Array PeriodBeginDate, out global::System.Array PeriodEndDate);
        /// <summary>
        /// The two counts are ref with In and Out: the caller's numbers go to the server, and
        /// whatever it writes back replaces them. Read them after the call instead of assuming they
        /// are unchanged.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(93)]
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        void GetPeriodInventorySales([global::System.Runtime.InteropServices.InAttribute()] System.DateTime AsOfDate, [global::System.Runtime.InteropServices.InAttribute(), global::System.Runtime.InteropServices.OutAttribute()] ref int NumberOfSlowestSellingItems, [global::System.Runtime.InteropServices.InAttribute(), global::System.Runtime.InteropServices.OutAttribute()] ref int NumberOfFastestSellingItems, out global::System.Array ItemID, out global::System.Array ItemDescription, out global::System.Array UnitsSold, out global::System.Array QuantityOnHand, out global::System.Array DaysHeld, out global::System.Array InventoryTurnover);
        /// <summary>
        /// Same parameters and in/out behavior as GetPeriodInventorySales, so the same calling code
        /// fits both.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(94)]
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        void GetYTDInventorySales([global::System.Runtime.InteropServices.InAttribute()] System.DateTime AsOfDate, [global::System.Runtime.InteropServices.InAttribute(), global::System.Runtime.InteropServices.OutAttribute()] ref int NumberOfSlowestSellingItems, [global::System.Runtime.InteropServices.InAttribute(), global::System.Runtime.InteropServices.OutAttribute()] ref int NumberOfFastestSellingItems, out global::System.Array ItemID, out global::System.Array ItemDescription, out global::System.Array UnitsSold, out global::System.Array QuantityOnHand, out global::System.Array DaysHeld, out global::System.Array InventoryTurnover);
        /// <summary>
        /// Parameterless query returning a VARIANT_BOOL, read as -1 for true and 0 for false.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(95)]
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        bool IsStampsInstalled();
        /// <summary>
        /// Takes no arguments and returns nothing; failure surfaces only as an exception.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(98)]
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        void OpenTaxRegistrationDialog();
        /// <summary>
        /// nServiceID is a plain 32-bit int and sOSRC a BSTR, both marshaled inbound only.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(101)]
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        void LaunchServicePage([global::System.Runtime.InteropServices.InAttribute()] int nServiceID, [global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.BStr)] [global::System.Runtime.InteropServices.InAttribute()] string sOSRC);
        /// <summary>
        /// Last member declared, so it holds the final early-bound slot of this interface. Any
        /// member added must match the server's layout or later calls would reach the wrong slot.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(103)]
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        void LaunchInstallation();
    }
}
