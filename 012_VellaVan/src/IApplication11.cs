/*
 * Declares a COM interop contract through which managed code drives an external application
 * object: permission checks, opening windows, reports and companies, reading account and income
 * figures, aging and overdue lists, user preferences, and silent import or export. Every call is
 * forwarded through the runtime callable wrapper to the COM server. Results come back as marshaled
 * COM types: CURRENCY becomes decimal, BSTR becomes string, VARIANT becomes object and SAFEARRAY
 * becomes System.Array. The interface extends IApplication10, so an object held as that type can
 * be cast to this one when the server implements it. No managed code runs in these members; all
 * behaviour and validation sit in the server.
 */
namespace VellaVan {
    /// <summary>
    /// ComImport with the Guid marks this as an existing COM interface, so the identifier must
    /// match the server's exactly or the cast fails with InvalidCastException. Calls may go through
    /// the vtable, so these members must keep this order after the inherited IApplication10
    /// members. Adding, removing or reordering any declaration shifts the slots and sends calls to
    /// the wrong server method.
    /// </summary>
    [System.Runtime.InteropServices.ComImport]
    [System.Runtime.InteropServices.TypeLibTypeAttribute(((short)(4160)))]
    [System.Runtime.InteropServices.GuidAttribute("E519FE9D-2CE7-4852-810E-5813A6151E8D")]
    public interface IApplication11 : IApplication10 {
        /// <summary>
        /// Returns one COM boolean for the chosen permission summary category; the marshaler
        /// converts it to bool.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(16)]
        bool CurrentUserHasFullAccess([System.Runtime.InteropServices.In()] PeachwPermissionSummaryType PermSummaryType);
        
        /// <summary>
        /// Returns a PeachwAccessLevel value rather than a bool for one task type, so compare
        /// against the enum's members rather than raw integers.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(17)]
        PeachwAccessLevel GetUserAccessLevel([System.Runtime.InteropServices.In()] PeachwPermissionTaskType PermTaskType);
        
        /// <summary>
        /// value is marshaled as a VARIANT, so a boxed primitive, a string or a COM object can be
        /// passed. Which variant type is accepted for each PeachBusObjects member is decided by the
        /// server, and a rejected call surfaces as a COMException.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(18)]
        void OpenWindow([System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.ComAliasNameAttribute("VellaVan.PeachBusObjects")] PeachBusObjects busobj, [System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Struct)] object value);
        
        /// <summary>
        /// Takes only the enum selector; no filters or options travel with the call.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(19)]
        void OpenReport([System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.ComAliasNameAttribute("VellaVan.PeachReportObjects")] PeachReportObjects rptobj);
        
        /// <summary>
        /// Like OpenReport, the enum argument is the only input.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(20)]
        void OpenFinancialStatement([System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.ComAliasNameAttribute("VellaVan.PeachFinancialStatementObjects")] PeachFinancialStatementObjects fsobj);
        
        /// <summary>
        /// balance and budget come back as COM CURRENCY, a fixed-point type with four decimal
        /// places, so the decimals carry at most four fractional digits. acctID travels as a BSTR
        /// and AsOfDate as a COM DATE.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(21)]
        void GetYTDAccountInfo([System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] string acctID, [System.Runtime.InteropServices.In()] System.DateTime AsOfDate, [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Currency)] out decimal balance, [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Currency)] out decimal budget);
        
        /// <summary>
        /// Same parameters and marshaling as GetYTDAccountInfo; only the DispId and vtable slot
        /// differ.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(22)]
        void GetPeriodAccountInfo([System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] string acctID, [System.Runtime.InteropServices.In()] System.DateTime AsOfDate, [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Currency)] out decimal balance, [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Currency)] out decimal budget);
        
        /// <summary>
        /// Returns three separate CURRENCY figures rather than one net income value, so a caller
        /// that needs a single figure combines revenue, cost_of_sales and expenses itself.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(23)]
        void GetYTDNetIncome([System.Runtime.InteropServices.In()] System.DateTime AsOfDate, [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Currency)] out decimal revenue, [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Currency)] out decimal cost_of_sales, [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Currency)] out decimal expenses);
        
        /// <summary>
        /// Period counterpart of GetYTDNetIncome, with identical parameters and marshaling.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(24)]
        void GetPeriodNetIncome([System.Runtime.InteropServices.In()] System.DateTime AsOfDate, [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Currency)] out decimal revenue, [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Currency)] out decimal cost_of_sales, [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Currency)] out decimal expenses);
        
        /// <summary>
        /// Stores a VARIANT under the addin and key strings; ReadUserPreference and
        /// DeleteUserPreference take the same two strings.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(25)]
        void WriteUserPreference([System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] string addin, [System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] string key, [System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Struct)] object value);
        
        /// <summary>
        /// defaultValue goes to the server with the addin and key strings. The result is a VARIANT
        /// delivered as object, and its runtime type is not checked here, so the caller converts
        /// it.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(26)]
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Struct)]
        object ReadUserPreference([System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] string addin, [System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] string key, [System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Struct)] object defaultValue);
        
        /// <summary>
        /// Takes the same addin and key pair as the write and read methods, with no value.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(27)]
        void DeleteUserPreference([System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] string addin, [System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] string key);
        
        /// <summary>
        /// FromDate and ToDate arrive as SAFEARRAYs wrapped in System.Array, and their lower bound
        /// is set by the server and need not be zero. Iterate from GetLowerBound(0) to
        /// GetUpperBound(0) rather than from 0 to Length.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(28)]
        void GetAccountingPeriods(out int PeriodsPerYear, out int CurrentPeriod, out System.Array FromDate, out System.Array ToDate);
        
        /// <summary>
        /// Days, Label and Total are three independent arrays, and the declaration does not tie
        /// their lengths or bounds together. Check them before pairing elements by index.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(29)]
        void GetARAging(out System.Array Days, out System.Array Label, out System.Array Total);
        
        /// <summary>
        /// Accounts-payable twin of GetARAging, with the same three output arrays.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(30)]
        void GetAPAging(out System.Array Days, out System.Array Label, out System.Array Total);
        
        /// <summary>
        /// Returns the accounts column by column in three arrays; GetActiveAccountsWithGuid returns
        /// the same three plus a GUID array.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(31)]
        void GetActiveAccounts(out System.Array ID, out System.Array Type, out System.Array Description);
        
        /// <summary>
        /// MinimumDaysOverdue is the only input, and the nine out arrays hold the columns for the
        /// matching invoices. Element types depend on what the server puts in each SAFEARRAY, so
        /// inspect or cast elements rather than assuming a typed array.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(32)]
        void GetOverdueInvoices([System.Runtime.InteropServices.In()] int MinimumDaysOverdue, out System.Array DueDate, out System.Array InvoiceNo, out System.Array CustomerName, out System.Array TransactionAmount, out System.Array CustomerID, out System.Array PostOrder, out System.Array AppliedPaymentsAmount, out System.Array TransactionDate, out System.Array IsBegBal);
        
        /// <summary>
        /// Mirrors GetOverdueInvoices for purchases. VendorName and VendorID replace the customer
        /// columns and an extra IsPrePay array is added, for ten outputs in all.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(33)]
        void GetOverduePurchases([System.Runtime.InteropServices.In()] int MinimumDaysOverdue, out System.Array DueDate, out System.Array PurchaseNo, out System.Array VendorName, out System.Array TransactionAmount, out System.Array VendorID, out System.Array PostOrder, out System.Array AppliedPaymentsAmount, out System.Array TransactionDate, out System.Array IsBegBal, out System.Array IsPrePay);
        
        /// <summary>
        /// Hands url to the server as a BSTR; no result or window handle comes back.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(34)]
        void LaunchIEWindow([System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] string url);
        
        /// <summary>
        /// Takes no arguments and returns nothing, so a failure shows only as a COMException from a
        /// failing HRESULT.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(37)]
        void RunSCExport();
        
        /// <summary>
        /// Paired with SetUserIDToMerchant; the BSTR result becomes a managed string, and a null
        /// BSTR arrives as null.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(46)]
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
        string GetUserIDToMerchant();
        
        /// <summary>
        /// Setter paired with GetUserIDToMerchant; sVal is sent as a BSTR.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(47)]
        void SetUserIDToMerchant([System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] string sVal);
        
        /// <summary>
        /// Sends sVal as a BSTR; GetUserPasswordToMerchantLength reports a length as a short.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(48)]
        void SetUserPasswordToMerchant([System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] string sVal);
        
        /// <summary>
        /// The result is a 16-bit signed short, so the reported length cannot exceed 32767.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(49)]
        short GetUserPasswordToMerchantLength();
        
        /// <summary>
        /// xmlInstance is the input. pResponse, a string, and value, a VARIANT, are both outputs,
        /// so callers supply uninitialised variables and read both after the call.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(50)]
        void DoSilentImport([System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.ComAliasNameAttribute("VellaVan.PeachImportExportObjects")] PeachImportExportObjects ieObj, [System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] string xmlInstance, [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] out string pResponse, [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Struct)] out object value);
        
        /// <summary>
        /// pSrcAdapter is marshaled as a VARIANT, so any COM-visible object or boxed value can be
        /// supplied. Nothing is returned; DoSilentExportByGUID uses the same call shape with an
        /// extra GUID string.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(51)]
        void DoSilentExport([System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.ComAliasNameAttribute("VellaVan.PeachImportExportObjects")] PeachImportExportObjects ieObj, [System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Struct)] object pSrcAdapter);
        
        /// <summary>
        /// Only the enum selector is sent.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(52)]
        void OpenTransactionCenter([System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.ComAliasNameAttribute("VellaVan.PeachTransactionCenterObjects")] PeachTransactionCenterObjects ptcObj);
        
        /// <summary>
        /// Sets the flag for one customer named by CustomerID; SetCustomerWebBillingEnabledAndEmail
        /// updates several customers through arrays in one call.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(54)]
        void SetBillPresentmentEnabledFlag([System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] string CustomerID, [System.Runtime.InteropServices.In()] bool BillPresentmentEnabled);
        
        /// <summary>
        /// Returns a bool, so check the result as well as handling COMException. PostOrder has the
        /// same name as the PostOrder columns the overdue queries return.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(55)]
        bool SetReferenceNumber([System.Runtime.InteropServices.In()] int PostOrder, [System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] string ReferenceNumber);
        
        /// <summary>
        /// Same inputs and outputs as DoSilentImport plus hWndParent, a window handle passed as a
        /// 32-bit int. CancelImportWithDisplay takes CancelImportOptions.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(56)]
        void DoSilentImportWithDisplay([System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.ComAliasNameAttribute("VellaVan.PeachImportExportObjects")] PeachImportExportObjects ieObj, [System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] string xmlInstance, [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] out string pResponse, [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Struct)] out object value, [System.Runtime.InteropServices.In()] int hWndParent);
        
        /// <summary>
        /// Names the window by its ClassName string rather than by a handle.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(57)]
        void CloseHTMLWindow([System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] string ClassName);
        
        /// <summary>
        /// The CancelImportOptions value is the only argument.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(59)]
        void CancelImportWithDisplay([System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.ComAliasNameAttribute("VellaVan.CancelImportOptions")] CancelImportOptions ieOptions);
        
        /// <summary>
        /// Same single url argument as LaunchIEWindow under a different DispId.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(60)]
        void LaunchClientSizedIEWindow([System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] string url);
        
        /// <summary>
        /// The three arrays are passed by reference but carry the In attribute, so they are
        /// marshaled only on the way in and the caller's references are not replaced on return.
        /// Callers build one array per column, and the declaration does not enforce equal lengths.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(61)]
        void SetCustomerWebBillingEnabledAndEmail([System.Runtime.InteropServices.In()] ref System.Array CustomerID, [System.Runtime.InteropServices.In()] ref System.Array EMail, [System.Runtime.InteropServices.In()] ref System.Array WebBillingEnabled);
        
        /// <summary>
        /// Parameterless query returning a single COM boolean.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(62)]
        bool AreThereUnnumberedInvoicesForWebBilling();
        
        /// <summary>
        /// CommandArgument carries Optional, so C# callers may omit it. The runtime then passes
        /// Type.Missing, which reaches COM as a missing-parameter VARIANT, and the server decides
        /// what that means.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(63)]
        void ExecuteCommand([System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] string Command, [System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.Optional] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Struct)] object CommandArgument);
        
        /// <summary>
        /// CurrentDate is the only input. The five output arrays are named for transaction type,
        /// daily register count and total, and current period count and amount; check their bounds
        /// before pairing them.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(64)]
        void GetSummaryRegister([System.Runtime.InteropServices.In()] System.DateTime CurrentDate, out System.Array TransactionType, out System.Array DailyRegisterCount, out System.Array DailyRegisterTotal, out System.Array CurrentPeriodCount, out System.Array CurrentPeriodAmount);
        
        /// <summary>
        /// Dated form of GetARAging: the same three outputs, taking AsOfDate as input.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(65)]
        void GetARAgingByDate([System.Runtime.InteropServices.In()] System.DateTime AsOfDate, out System.Array Days, out System.Array Label, out System.Array Total);
        
        /// <summary>
        /// Dated form of GetAPAging, with the same three outputs.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(66)]
        void GetAPAgingByDate([System.Runtime.InteropServices.In()] System.DateTime AsOfDate, out System.Array Days, out System.Array Label, out System.Array Total);
        
        /// <summary>
        /// Dated form of GetOverdueInvoices, with AsOfDate placed before MinimumDaysOverdue; the
        /// nine output arrays keep their order.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(67)]
        void GetOverdueInvoicesByDate([System.Runtime.InteropServices.In()] System.DateTime AsOfDate, [System.Runtime.InteropServices.In()] int MinimumDaysOverdue, out System.Array DueDate, out System.Array InvoiceNo, out System.Array CustomerName, out System.Array TransactionAmount, out System.Array CustomerID, out System.Array PostOrder, out System.Array AppliedPaymentsAmount, out System.Array TransactionDate, out System.Array IsBegBal);
        
        /// <summary>
        /// Dated form of GetOverduePurchases; the ten outputs, including IsPrePay, keep their
        /// order.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(68)]
        void GetOverduePurchasesByDate([System.Runtime.InteropServices.In()] System.DateTime AsOfDate, [System.Runtime.InteropServices.In()] int MinimumDaysOverdue, out System.Array DueDate, out System.Array PurchaseNo, out System.Array VendorName, out System.Array TransactionAmount, out System.Array VendorID, out System.Array PostOrder, out System.Array AppliedPaymentsAmount, out System.Array TransactionDate, out System.Array IsBegBal, out System.Array IsPrePay);
        
        /// <summary>
        /// Returns an IDispatch object, so managed code gets an untyped object and calls it through
        /// late binding, dynamic, or a cast to an interface it implements.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(70)]
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.IDispatch)]
        object CreateImporter([System.Runtime.InteropServices.In()] PeachwIEObj eImpObj);
        
        /// <summary>
        /// Counterpart of CreateImporter; it takes the same PeachwIEObj enum and returns an
        /// IDispatch object that is used the same way.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(71)]
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.IDispatch)]
        object CreateExporter([System.Runtime.InteropServices.In()] PeachwIEObj eExpObj);
        
        /// <summary>
        /// Returns a 32-bit int rather than a bool; the declaration fixes no meaning for particular
        /// values.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(72)]
        int AnyUnprocessedDirDepPaychecksBeforeDate([System.Runtime.InteropServices.In()] System.DateTime AsOfDate);
        
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(73)]
        int GetDirDepPreNoteCount();
        
        /// <summary>
        /// Both outputs are VARIANTs rather than typed numbers, so check each object's runtime type
        /// before converting. A CURRENCY variant arrives as decimal.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(74)]
        void GetDirDepPaycheckCountAndAmount([System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Struct)] out object PaycheckCount, [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Struct)] out object PaycheckTotal);
        
        /// <summary>
        /// Marshaled from COM CURRENCY, so the value holds at most four decimal places.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(75)]
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Currency)]
        decimal GetDirDepCreditLimit();
        
        /// <summary>
        /// Returns an IDispatch object whose members are reached only through late binding or a
        /// cast.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(76)]
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.IDispatch)]
        object GetEventSinkManager();
        
        /// <summary>
        /// DoSilentExport with bstrGUID appended; the string is passed as a BSTR and is not parsed
        /// on the managed side.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(77)]
        void DoSilentExportByGUID([System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.ComAliasNameAttribute("VellaVan.PeachImportExportObjects")] PeachImportExportObjects ieObj, [System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Struct)] object pSrcAdapter, [System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] string bstrGUID);
        
        /// <summary>
        /// Takes the path as a BSTR; OpenCompanyByGUID selects by a GUID string instead.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(79)]
        void OpenCompany([System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] string bstrCompanyPath);
        
        /// <summary>
        /// Alternative to OpenCompany that passes a GUID string rather than a path.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(80)]
        void OpenCompanyByGUID([System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] string bstrGUID);
        
        /// <summary>
        /// Takes no arguments, so the server's own state determines which company counts as
        /// previous.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(81)]
        void OpenPreviousCompany();
        
        /// <summary>
        /// Parameterless counterpart to the OpenCompany methods.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(82)]
        void CloseCompany();
        
        /// <summary>
        /// KeyType selects which PeachObjectKey the KeyValues array holds for the RecordType kind.
        /// KeyValues goes in as a SAFEARRAY by reference but, because of the In attribute, is not
        /// copied back.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(83)]
        void DeleteRecord([System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.ComAliasNameAttribute("VellaVan.PeachBusObjects")] PeachBusObjects RecordType, [System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.ComAliasNameAttribute("VellaVan.PeachObjectKey")] PeachObjectKey KeyType, [System.Runtime.InteropServices.In()] ref System.Array KeyValues);
        
        /// <summary>
        /// Maps a tag string to a PeachImportExportObjects value, the enum that DoSilentImport,
        /// DoSilentExport and DoSilentExportByGUID take.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(85)]
        [return: System.Runtime.InteropServices.ComAliasNameAttribute("VellaVan.PeachImportExportObjects")]
        PeachImportExportObjects GetSyncViewIDFromName([System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] string bstrTag);
        
        /// <summary>
        /// Maps a tag string to a PeachBusObjects value, the type that OpenWindow and DeleteRecord
        /// accept.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(86)]
        [return: System.Runtime.InteropServices.ComAliasNameAttribute("VellaVan.PeachBusObjects")]
        PeachBusObjects GetBusObjIDFromName([System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] string bstrTag);
        
        /// <summary>
        /// bstrPath is the only input; the list comes back as an IDispatch object reached through
        /// late binding.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(87)]
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.IDispatch)]
        object GetCompanyInfoList([System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] string bstrPath);
        
        /// <summary>
        /// Parameterless; like GetCompanyInfoList, it returns an IDispatch object.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(90)]
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.IDispatch)]
        object GetSetupCheckList();
        
        /// <summary>
        /// Extends GetActiveAccounts with a fourth array, GUID; the first three outputs match that
        /// method's.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(91)]
        void GetActiveAccountsWithGuid(out System.Array ID, out System.Array Type, out System.Array Description, out System.Array GUID);
    }
}
