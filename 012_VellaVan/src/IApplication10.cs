/*
 * Declares a COM-imported interface that extends IApplication9 with members the runtime forwards
 * to an external application object. Its members cover permission checks, opening windows and
 * reports, account and income figures, user preferences, aging and overdue lists, silent import
 * and export, direct-deposit totals, and factories for importer, exporter and event-sink objects.
 * No member has a managed body, so every call is marshaled through COM. Strings travel as BSTR,
 * objects as VARIANT, money as CURRENCY and lists as arrays. A caller gets an instance by casting
 * a COM object that implements this interface's Guid.
 */
namespace VellaVan
{
    using System;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    /// <summary>
    /// ComImport with this Guid makes the runtime treat the interface as an existing COM contract.
    /// A cast from a COM object succeeds only if that object answers QueryInterface for the Guid.
    /// Declaration order fixes the vtable slots that follow those inherited from IApplication9, so
    /// inserting, removing or reordering a member shifts every later slot.
    /// </summary>
    [ComImport, TypeLibType((short) 0x1040), Guid("BD8EBF9E-E65C-4EAF-B922-A2AAD5393394")]
    public interface IApplication10 : IApplication9
    {
        /// <summary>
        /// InternalCall on a ComImport member means the runtime supplies the call, and DispId 0x10
        /// is the identifier a late-bound client uses when it invokes this member through
        /// IDispatch. The same pairing holds for every member below.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x10)]
        bool CurrentUserHasFullAccess([In] PeachwPermissionSummaryType PermSummaryType);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x11)]
        PeachwAccessLevel GetUserAccessLevel([In] PeachwPermissionTaskType PermTaskType);
        /// <summary>
        /// The second argument is marshaled as a VARIANT, so any boxed value the COM side accepts
        /// may be passed with the chosen business object.
        /// </summary>
        [DispId(0x12)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void OpenWindow([In, ComAliasName("VellaVan.PeachBusObjects")] PeachBusObjects busobj, [In, MarshalAs(UnmanagedType.Struct)] object value);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x13)]
        void OpenReport([In, ComAliasName("VellaVan.PeachReportObjects")] PeachReportObjects rptobj);
        /// <summary>
        /// DispId 20 is decimal for 0x14, so the numbering runs on between 0x13 above and 0x15
        /// below. The same mixing of decimal and hex recurs at 30, 50, 60 and 70.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(20)]
        void OpenFinancialStatement([In, ComAliasName("VellaVan.PeachFinancialStatementObjects")] PeachFinancialStatementObjects fsobj);
        /// <summary>
        /// Both outputs are COM CURRENCY values, a 64-bit integer scaled by 10,000. A stored 123400
        /// therefore arrives as 12.34m, and no result carries more than four fractional digits.
        /// AsOfDate is passed as a COM DATE.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x15)]
        void GetYTDAccountInfo([In, MarshalAs(UnmanagedType.BStr)] string acctID, [In] DateTime AsOfDate, [Out, MarshalAs(UnmanagedType.Currency)] out decimal balance, [Out, MarshalAs(UnmanagedType.Currency)] out decimal budget);
        [DispId(0x16)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void GetPeriodAccountInfo([In, MarshalAs(UnmanagedType.BStr)] string acctID, [In] DateTime AsOfDate, [Out, MarshalAs(UnmanagedType.Currency)] out decimal balance, [Out, MarshalAs(UnmanagedType.Currency)] out decimal budget);
        /// <summary>
        /// Revenue, cost of sales and expenses come back as three separate CURRENCY outputs rather
        /// than one combined figure.
        /// </summary>
        [DispId(0x17)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void GetYTDNetIncome([In] DateTime AsOfDate, [Out, MarshalAs(UnmanagedType.Currency)] out decimal revenue, [Out, MarshalAs(UnmanagedType.Currency)] out decimal cost_of_sales, [Out, MarshalAs(UnmanagedType.Currency)] out decimal expenses);
        [DispId(0x18)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void GetPeriodNetIncome([In] DateTime AsOfDate, [Out, MarshalAs(UnmanagedType.Currency)] out decimal revenue, [Out, MarshalAs(UnmanagedType.Currency)] out decimal cost_of_sales, [Out, MarshalAs(UnmanagedType.Currency)] out decimal expenses);
        /// <summary>
        /// Write, Read and Delete all address a preference by the same addin and key strings. The
        /// value and the default travel as VARIANTs, so the stored type is not fixed by this
        /// declaration.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x19)]
        void WriteUserPreference([In, MarshalAs(UnmanagedType.BStr)] string addin, [In, MarshalAs(UnmanagedType.BStr)] string key, [In, MarshalAs(UnmanagedType.Struct)] object value);
        [return: MarshalAs(UnmanagedType.Struct)]
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x1a)]
        object ReadUserPreference([In, MarshalAs(UnmanagedType.BStr)] string addin, [In, MarshalAs(UnmanagedType.BStr)] string key, [In, MarshalAs(UnmanagedType.Struct)] object defaultValue);
        [DispId(0x1b)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void DeleteUserPreference([In, MarshalAs(UnmanagedType.BStr)] string addin, [In, MarshalAs(UnmanagedType.BStr)] string key);
        /// <summary>
        /// The two counts return as plain ints, while FromDate and ToDate arrive as arrays whose
        /// element type the declaration does not fix. Callers must inspect the elements at runtime.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x1c)]
        void GetAccountingPeriods(out int PeriodsPerYear, out int CurrentPeriod, out Array FromDate, out Array ToDate);
        [DispId(0x1d)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void GetARAging(out Array Days, out Array Label, out Array Total);
        [DispId(30)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void GetAPAging(out Array Days, out Array Label, out Array Total);
        [DispId(0x1f)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void GetActiveAccounts(out Array ID, out Array Type, out Array Description);
        /// <summary>
        /// MinimumDaysOverdue is the only input. Each of the nine results comes back as its own
        /// array, one per field, rather than as an array of records.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x20)]
        void GetOverdueInvoices([In] int MinimumDaysOverdue, out Array DueDate, out Array InvoiceNo, out Array CustomerName, out Array TransactionAmount, out Array CustomerID, out Array PostOrder, out Array AppliedPaymentsAmount, out Array TransactionDate, out Array IsBegBal);
        /// <summary>
        /// This matches the invoice version on the vendor side and adds IsPrePay as a tenth output
        /// array.
        /// </summary>
        [DispId(0x21)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void GetOverduePurchases([In] int MinimumDaysOverdue, out Array DueDate, out Array PurchaseNo, out Array VendorName, out Array TransactionAmount, out Array VendorID, out Array PostOrder, out Array AppliedPaymentsAmount, out Array TransactionDate, out Array IsBegBal, out Array IsPrePay);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x22)]
        void LaunchIEWindow([In, MarshalAs(UnmanagedType.BStr)] string url);
        [DispId(0x25)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void RunSCExport();
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.BStr)]
        [DispId(0x2e)]
        string GetUserIDToMerchant();
        [DispId(0x2f)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void SetUserIDToMerchant([In, MarshalAs(UnmanagedType.BStr)] string sVal);
        [DispId(0x30)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void SetUserPasswordToMerchant([In, MarshalAs(UnmanagedType.BStr)] string sVal);
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x31)]
        short GetUserPasswordToMerchantLength();
        /// <summary>
        /// The import kind is chosen by ieObj and the data arrives as a BSTR of XML. Both a
        /// response string and a VARIANT come back through out parameters.
        /// </summary>
        [DispId(50)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void DoSilentImport([In, ComAliasName("VellaVan.PeachImportExportObjects")] PeachImportExportObjects ieObj, [In, MarshalAs(UnmanagedType.BStr)] string xmlInstance, [MarshalAs(UnmanagedType.BStr)] out string pResponse, [MarshalAs(UnmanagedType.Struct)] out object value);
        [DispId(0x33)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void DoSilentExport([In, ComAliasName("VellaVan.PeachImportExportObjects")] PeachImportExportObjects ieObj, [MarshalAs(UnmanagedType.Struct), In] object pSrcAdapter);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x34)]
        void OpenTransactionCenter([In, ComAliasName("VellaVan.PeachTransactionCenterObjects")] PeachTransactionCenterObjects ptcObj);
        [DispId(0x36)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void SetBillPresentmentEnabledFlag([In, MarshalAs(UnmanagedType.BStr)] string CustomerID, [In] bool BillPresentmentEnabled);
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x37)]
        bool SetReferenceNumber([In] int PostOrder, [In, MarshalAs(UnmanagedType.BStr)] string ReferenceNumber);
        /// <summary>
        /// This differs from DoSilentImport only by the trailing hWndParent, a window handle passed
        /// as a 32-bit int.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x38)]
        void DoSilentImportWithDisplay([In, ComAliasName("VellaVan.PeachImportExportObjects")] PeachImportExportObjects ieObj, [In, MarshalAs(UnmanagedType.BStr)] string xmlInstance, [MarshalAs(UnmanagedType.BStr)] out string pResponse, [MarshalAs(UnmanagedType.Struct)] out object value, [In] int hWndParent);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x39)]
        void CloseHTMLWindow([In, MarshalAs(UnmanagedType.BStr)] string ClassName);
        [DispId(0x3b)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void CancelImportWithDisplay([In, ComAliasName("VellaVan.CancelImportOptions")] CancelImportOptions ieOptions);
        [DispId(60)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void LaunchClientSizedIEWindow([In, MarshalAs(UnmanagedType.BStr)] string url);
        /// <summary>
        /// The three arrays are passed by reference but marked In, so they are marshaled only
        /// toward the callee. Any array the callee substitutes is not copied back to the caller.
        /// </summary>
        [DispId(0x3d)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void SetCustomerWebBillingEnabledAndEmail([In] ref Array CustomerID, [In] ref Array EMail, [In] ref Array WebBillingEnabled);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x3e)]
        bool AreThereUnnumberedInvoicesForWebBilling();
        /// <summary>
        /// The Optional attribute lets a C# caller omit CommandArgument, in which case a
        /// missing-value placeholder is passed as the VARIANT.
        /// </summary>
        [DispId(0x3f)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void ExecuteCommand([In, MarshalAs(UnmanagedType.BStr)] string Command, [In, Optional, MarshalAs(UnmanagedType.Struct)] object CommandArgument);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x40)]
        void GetSummaryRegister([In] DateTime CurrentDate, out Array TransactionType, out Array DailyRegisterCount, out Array DailyRegisterTotal, out Array CurrentPeriodCount, out Array CurrentPeriodAmount);
        [DispId(0x41)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void GetARAgingByDate([In] DateTime AsOfDate, out Array Days, out Array Label, out Array Total);
        [DispId(0x42)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void GetAPAgingByDate([In] DateTime AsOfDate, out Array Days, out Array Label, out Array Total);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x43)]
        void GetOverdueInvoicesByDate([In] DateTime AsOfDate, [In] int MinimumDaysOverdue, out Array DueDate, out Array InvoiceNo, out Array CustomerName, out Array TransactionAmount, out Array CustomerID, out Array PostOrder, out Array AppliedPaymentsAmount, out Array TransactionDate, out Array IsBegBal);
        [DispId(0x44)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void GetOverduePurchasesByDate([In] DateTime AsOfDate, [In] int MinimumDaysOverdue, out Array DueDate, out Array PurchaseNo, out Array VendorName, out Array TransactionAmount, out Array VendorID, out Array PostOrder, out Array AppliedPaymentsAmount, out Array TransactionDate, out Array IsBegBal, out Array IsPrePay);
        /// <summary>
        /// The importer returns as a bare IDispatch object, so the caller needs late binding or a
        /// cast to an interface that object implements.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.IDispatch)]
        [DispId(70)]
        object CreateImporter([In] PeachwIEObj eImpObj);
        [return: MarshalAs(UnmanagedType.IDispatch)]
        [DispId(0x47), MethodImpl(MethodImplOptions.InternalCall)]
        object CreateExporter([In] PeachwIEObj eExpObj);
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x48)]
        int AnyUnprocessedDirDepPaychecksBeforeDate([In] DateTime AsOfDate);
        [DispId(0x49)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        int GetDirDepPreNoteCount();
        /// <summary>
        /// Both results are VARIANTs whose numeric type is not fixed here. Callers should convert
        /// them rather than cast them to a particular type.
        /// </summary>
        [DispId(0x4a)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void GetDirDepPaycheckCountAndAmount([MarshalAs(UnmanagedType.Struct)] out object PaycheckCount, [MarshalAs(UnmanagedType.Struct)] out object PaycheckTotal);
        /// <summary>
        /// The limit returns as CURRENCY, so it is a decimal with at most four fractional digits.
        /// </summary>
        [return: MarshalAs(UnmanagedType.Currency)]
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x4b)]
        decimal GetDirDepCreditLimit();
        /// <summary>
        /// The event-sink manager returns as IDispatch, like the importer and exporter factories,
        /// and needs late binding or a cast to use.
        /// </summary>
        [return: MarshalAs(UnmanagedType.IDispatch)]
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x4c)]
        object GetEventSinkManager();
    }
}
