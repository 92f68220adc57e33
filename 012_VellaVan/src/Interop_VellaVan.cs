/*
 * Declares the managed COM interop surface for a library of login, add-in, import and setup
 * objects, plus the numeric enums passed across that boundary. The interfaces and classes have no
 * managed bodies: their methods are marked runtime-implemented, so the CLR forwards each call to
 * the COM object behind the reference. A login or login-selector class yields a dispatch object,
 * and the add-in interface receives such an object in Start and Stop. The import class is
 * configured through setter calls and then driven by Import or ImportAndReturnGUIDs. The enums fix
 * the integer values both sides must agree on, so any renumbering changes what the COM side
 * receives.
 */
namespace VellaVan
{
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    /// <summary>
    /// TypeLibType 0x1040 combines the FDispatchable (0x1000) and FDual (0x40) flags, so this
    /// interface can be called through its vtable or late-bound through IDispatch using the DispIds
    /// below.
    /// </summary>
    [ComImport, Guid("68570996-0A96-4F39-9ED1-2443770194DC"), TypeLibType((short) 0x1040)]
    public interface ILogin
    {
        /// <summary>
        /// Both strings go out as BSTRs, and the result comes back as an IDispatch pointer typed as
        /// object, so callers either cast it to a known interface or use late binding.
        /// </summary>
        [DispId(1), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.IDispatch)]
        object GetApplication([In, MarshalAs(UnmanagedType.BStr)] string sName, [In, MarshalAs(UnmanagedType.BStr)] string sPassword);
    }

    /// <summary>
    /// Same dual, dispatchable layout as ILogin; the Guid is the interface IID that QueryInterface
    /// must match, so changing it breaks the cast from any COM object.
    /// </summary>
    [ComImport, Guid("C97D6D58-AEE2-4943-B505-1CCDBC2F298A"), TypeLibType((short) 0x1040)]
    public interface ILoginSelector
    {
        /// <summary>
        /// Takes no arguments and returns the current login object as IDispatch, which is the kind
        /// of object the add-in Start and Stop methods accept.
        /// </summary>
        [DispId(1), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.IDispatch)]
        object GetCurrentLoginObject();
    }

    /// <summary>
    /// Read-only view of one payment event. Every member is a property getter with a fixed DispId
    /// from 1 to 6, so late-bound callers depend on these numbers staying as they are.
    /// </summary>
    [ComImport, Guid("3BFACB91-F884-4B78-B0ED-3D3834A3B1B7"), TypeLibType((short) 0x1040)]
    public interface IPaymentEventProperties
    {
        /// <summary>
        /// The ID comes back as a BSTR, which the marshaler converts to a managed string.
        /// </summary>
        [DispId(1)]
        string PayeeID { [DispId(1), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] [return: MarshalAs(UnmanagedType.BStr)] get; }

        [DispId(2)]
        string ReferenceNumber { [DispId(2), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] [return: MarshalAs(UnmanagedType.BStr)] get; }

        /// <summary>
        /// A System.DateTime in a COM signature marshals as an OLE Automation DATE, so the value
        /// keeps only the precision that format holds.
        /// </summary>
        [DispId(3)]
        System.DateTime TransactionDate { [DispId(3), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] get; }

        [DispId(4)]
        int TransactionPeriod { [DispId(4), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] get; }

        [DispId(5)]
        int TransactionNumber { [DispId(5), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] get; }

        /// <summary>
        /// Returned as the PeachwPayeeType enum, so the raw integer from the COM side is
        /// reinterpreted with that enum's numbering.
        /// </summary>
        [DispId(6)]
        VellaVan.PeachwPayeeType PayeeType { [DispId(6), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] get; }
    }

    /// <summary>
    /// Contract for an add-in object. The three string getters describe it, and Start and Stop
    /// bracket its active period, each given the login object as an IDispatch reference.
    /// </summary>
    [ComImport, Guid("DA8A560A-2A5C-4C80-944E-2D56AA270E31"), TypeLibType((short) 0x1040)]
    public interface IZenvatoAddIn
    {
        [DispId(1)]
        string Name { [DispId(1), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] [return: MarshalAs(UnmanagedType.BStr)] get; }

        [DispId(2)]
        string Description { [DispId(2), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] [return: MarshalAs(UnmanagedType.BStr)] get; }

        [DispId(3)]
        string Author { [DispId(3), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] [return: MarshalAs(UnmanagedType.BStr)] get; }

        /// <summary>
        /// The login object is marshaled as IDispatch, so a managed caller must pass something that
        /// can be exposed through IDispatch.
        /// </summary>
        [DispId(4), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void Start([MarshalAs(UnmanagedType.IDispatch)] object pLoginObject);
        /// <summary>
        /// Receives a login object just as Start does; nothing in this declaration requires it to
        /// be the same instance.
        /// </summary>
        [DispId(5), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void Stop([MarshalAs(UnmanagedType.IDispatch)] object pLoginObject);
    }

    /// <summary>
    /// Shares DispIds 2 to 5 and their types with IPaymentEventProperties, but this interface has
    /// only five members and its first is VendorID.
    /// </summary>
    [ComImport, Guid("4DE61D23-153A-4BFB-87F2-9885210C260A"), TypeLibType((short) 0x1040)]
    public interface IPurchaseEventProperties
    {
        [DispId(1)]
        string VendorID { [DispId(1), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] [return: MarshalAs(UnmanagedType.BStr)] get; }

        [DispId(2)]
        string ReferenceNumber { [DispId(2), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] [return: MarshalAs(UnmanagedType.BStr)] get; }

        /// <summary>
        /// Marshaled as an OLE Automation DATE, as in the payment event interface.
        /// </summary>
        [DispId(3)]
        System.DateTime TransactionDate { [DispId(3), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] get; }

        [DispId(4)]
        int TransactionPeriod { [DispId(4), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] get; }

        [DispId(5)]
        int TransactionNumber { [DispId(5), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] get; }
    }

    /// <summary>
    /// Both methods take a SetupCheckListItems value. ComAliasName keeps that enum's type-library
    /// alias in the metadata, and the value itself crosses as its integer.
    /// </summary>
    [ComImport, Guid("02556EDE-6BAB-4B4C-8E2A-DF35CB1BF179"), TypeLibType((short) 0x1040)]
    public interface ISetupCheckList
    {
        /// <summary>
        /// The bool return is marshaled with the default COM rule, a 4-byte value where any nonzero
        /// result reads as true.
        /// </summary>
        [DispId(2), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool CanOpenWindow([In, ComAliasName("VellaVan.SetupCheckListItems")] VellaVan.SetupCheckListItems idx);
        [DispId(3), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void OpenWindow([In, ComAliasName("VellaVan.SetupCheckListItems")] VellaVan.SetupCheckListItems idx);
    }

    /// <summary>
    /// A ComImport coclass with ClassInterface None, so no extra class interface is generated.
    /// Creating it with new makes the runtime instantiate the COM object registered under this
    /// Guid. Calls then go through the interfaces it lists.
    /// </summary>
    [ComImport, Guid("74E33573-EE6C-4130-AC53-3773F09CF2E5"), ClassInterface(ClassInterfaceType.None)]
    public class ImportClass : IImport2, Import, VellaVan.IImport
    {
        /// <summary>
        /// Field IDs are declared as short, so enum field values must be cast explicitly before
        /// they can be passed.
        /// </summary>
        [DispId(1), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void AddToImportFieldList([In] short shFieldId);
        [DispId(2), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void ClearImportFieldList();
        /// <summary>
        /// Takes an int rather than a bool, so the value crosses unchanged as a 32-bit integer with
        /// no bool marshaling applied.
        /// </summary>
        [DispId(3), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void SetWarnBeforeImportingDuplicates([In] int bWarn);
        /// <summary>
        /// Also an int flag, passed as the raw 32-bit value.
        /// </summary>
        [DispId(4), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void SetFileIncludesHeadersFlag([In] int bIncludeHeaders);
        [DispId(5), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void SetFileType([In] VellaVan.PeachwIEFileType eFileType);
        /// <summary>
        /// Takes PeachwIEFileType, whose CSV and XML members share their values with the Delimited
        /// and XML aliases, so either name sends the same integer.
        /// </summary>
        [DispId(6), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void SetFilename([In, MarshalAs(UnmanagedType.BStr)] string bstrFilename);
        [DispId(7), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void Import();
        /// <summary>
        /// DispId 8 exists only on the class. The explicit IImport implementations below stop at
        /// Import, so this method is reachable through the class reference or the other listed
        /// interfaces, not through IImport.
        /// </summary>
        [DispId(8), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void ImportAndReturnGUIDs(out System.Array GUIDs);
        /// <summary>
        /// Explicit implementations give the IImport interface its own runtime-forwarded entries
        /// for the same seven operations exposed publicly under DispIds 1 to 7.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        extern void VellaVan.IImport.AddToImportFieldList([In] short shFieldId);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        extern void VellaVan.IImport.ClearImportFieldList();
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        extern void VellaVan.IImport.SetWarnBeforeImportingDuplicates([In] int bWarn);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        extern void VellaVan.IImport.SetFileIncludesHeadersFlag([In] int bIncludeHeaders);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        extern void VellaVan.IImport.SetFileType([In] VellaVan.PeachwIEFileType eFileType);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        extern void VellaVan.IImport.SetFilename([In, MarshalAs(UnmanagedType.BStr)] string bstrFilename);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        extern void VellaVan.IImport.Import();
    }

    /// <summary>
    /// TypeLibType 2 is the FCanCreate flag, marking the coclass as creatable, so new LoginClass()
    /// instantiates the registered COM object.
    /// </summary>
    [ComImport, Guid("A9B3DF96-2C39-4E30-BAE6-8EE2EB2DE56A"), ClassInterface(ClassInterfaceType.None), TypeLibType((short) 2)]
    public class LoginClass : ILogin, VellaVan.Login
    {
        /// <summary>
        /// Mirrors ILogin.GetApplication: name and password go out as BSTRs and the application
        /// comes back as an IDispatch object.
        /// </summary>
        [DispId(1), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.IDispatch)]
        public virtual extern object GetApplication([In, MarshalAs(UnmanagedType.BStr)] string sName, [In, MarshalAs(UnmanagedType.BStr)] string sPassword);
    }

    /// <summary>
    /// Creatable coclass that exposes ILoginSelector. Its single method is forwarded to the COM
    /// object like the others.
    /// </summary>
    [ComImport, Guid("49073E6E-C47A-41DD-BF5A-01184439577C"), ClassInterface(ClassInterfaceType.None), TypeLibType((short) 2)]
    public class LoginSelectorClass : ILoginSelector, VellaVan.LoginSelector
    {
        [DispId(1), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.IDispatch)]
        public virtual extern object GetCurrentLoginObject();
    }

    /// <summary>
    /// Members are listed alphabetically, not numerically, and mix hex with decimal. Sorted by
    /// value, they run without gaps from 0 to 45, with pboInvalid at -1.
    /// </summary>
    public enum PeachBusObjects
    {
        pboAccount = 4,
        pboAssembliesAdjustment = 0x13,
        pboCashDisbursementEntry = 0x16,
        pboCashManager = 0x10,
        pboCashReceiptEntry = 0x1a,
        pboChangeItemPrices = 30,
        pboCollectionsManager = 15,
        pboCompany = 12,
        pboCost = 7,
        pboCustomer = 0,
        pboCustomerCreditMemoEntry = 40,
        pboDefaultCustomer = 0x23,
        pboDefaultGL = 0x27,
        pboDefaultLineItem = 0x25,
        pboDefaultPayroll = 0x22,
        pboDefaultStatement = 0x26,
        pboDefaultVendor = 0x24,
        pboEmployee = 3,
        pboExpenseTicket = 0x2b,
        pboFinanceManager = 0x11,
        pboGeneralJournalEntry = 0x17,
        pboInventoryAdjustment = 0x12,
        /// <summary>
        /// -1 lies outside the 0-to-45 range, so it can serve as a sentinel that never collides
        /// with a real member.
        /// </summary>
        pboInvalid = -1,
        pboLineItem = 2,
        /// <summary>
        /// 0x2c is 44, the slot just below pboBudgets at 0x2d (45), the highest value here.
        /// </summary>
        pboPayment = 0x2c,
        pboPaymentManager = 14,
        pboPayrollJournalEntry = 0x1f,
        pboPeriodChange = 0x15,
        pboPhase = 6,
        pboProject = 5,
        pboPurchaseJournalEntry = 0x19,
        pboPurchaseOrderEntry = 0x18,
        pboQuoteEntry = 0x1d,
        pboReconcileCash = 20,
        pboSalesEntry = 0x1c,
        pboSalesOrderEntry = 0x1b,
        pboSalesTax = 8,
        pboSalesTaxAuthority = 9,
        pboSetupCheckList = 0x21,
        pboTaxTable = 10,
        pboTimeTicket = 0x2a,
        pboTutorial = 13,
        pboVendor = 1,
        pboVendorCreditMemoEntry = 0x29,
        pboWriteChecks = 0x20,
        pboGlobalTaxTable = 11,
        pboBudgets = 0x2d
    }

    /// <summary>
    /// Has 15 report values, 0 through 14, listed out of order, plus two bound markers that alias
    /// existing values.
    /// </summary>
    public enum PeachFinancialStatementObjects
    {
        pfsBalanceSheet = 0,
        pfsCashFlow = 1,
        pfsBalanceSheetBudget = 10,
        pfsBudgetVsHistory = 11,
        pfsIncome2Yrs = 2,
        pfsIncomeStmnt = 3,
        pfsIncomeBudgets = 4,
        pfsIncomeEarnings = 5,
        pfsRetainedEarnings = 6,
        pfsStmntChanges = 7,
        pfsGLAccountSummary = 8,
        pfsMonthlyVariance = 9,
        pfsStmtRevAndExpend = 12,
        pfsStmtRevExpBudget = 13,
        pfsStmtFinancialPos = 14,
        /// <summary>
        /// First aliases 0 (pfsBalanceSheet) and Last aliases 14 (pfsStmtFinancialPos). A loop from
        /// First to Last inclusive therefore visits all 15 values once, but ToString on 0 or 14 may
        /// return either name of the pair.
        /// </summary>
        pfsFirstFinancialStatementObject = 0,
        pfsLastFinancialStatementObject = 14
    }

    /// <summary>
    /// Values run from 0 to 33 without gaps, plus -1 for invalid, and there is no count member. The
    /// numbering differs from PeachwIEObj, where customers are 4 but pie_ePAW_Customers is 3, so
    /// values cannot be cast between the two enums.
    /// </summary>
    public enum PeachImportExportObjects
    {
        pie_ePAW_AccoutingPeriods = 1,
        pie_ePAW_ARDefaults = 19,
        pie_ePAW_ChartOfAccounts = 9,
        pie_ePAW_CompanyInformation = 0,
        pie_ePAW_CompanyPreNote = 25,
        pie_ePAW_CustomerDefaults = 29,
        pie_ePAW_Customers = 3,
        pie_ePAW_DefaultAccounts = 2,
        pie_ePAW_EmployeePreNotes = 26,
        pie_ePAW_GeneralJournals = 10,
        pie_ePAW_GeneralLedgerRows = 11,
        pie_ePAW_InventoryItemDefaults = 31,
        pie_ePAW_InventoryItems = 12,
        pie_ePAW_ItemTaxTypes = 16,
        pie_ePAW_Jobs = 14,
        pie_ePAW_JobDefaults = 32,
        pie_ePAW_PaycheckStatus = 27,
        pie_ePAW_Paychecks = 28,
        pie_ePAW_PaymentMethods = 18,
        pie_ePAW_Payments = 33,
        pie_ePAW_Vendors = 20,
        pie_ePAW_VendorDefaults = 30,
        pie_ePAW_PurchaseOrders = 22,
        pie_ePAW_Purchases = 21,
        pie_ePAW_SalesInvoices = 4,
        pie_ePAW_SalesOrders = 7,
        pie_ePAW_SalesQuotes = 5,
        pie_ePAW_SalesReceipts = 17,
        pie_ePAW_SalesReps = 15,
        pie_ePAW_SalesTaxAuthorities = 8,
        pie_ePAW_SalesTaxCodes = 6,
        pie_ePAW_ShippingMethods = 13,
        /// <summary>
        /// These two use the pie_WebBilling prefix rather than pie_ePAW, yet they sit inside the
        /// same 0-to-33 sequence, at 23 and 24.
        /// </summary>
        pie_WebBilling_CustomerList = 23,
        pie_WebBilling_Invoices = 24,
        pie_ePAW_Invalid = -1
    }

    /// <summary>
    /// Implicit numbering gives pboKey_ByID 0 up through pboKey_ByNumber 7, in declaration order,
    /// so inserting a member would shift every later value.
    /// </summary>
    public enum PeachObjectKey
    {
        pboKey_ByID,
        pboKey_ByGUID,
        pboKey_ByPostOrder,
        pboKey_ByCustomerIDByNumber,
        pboKey_ByVendorIDByNumber,
        pboKey_ByReference,
        pboKey_ByIDByReference,
        pboKey_ByNumber
    }

    /// <summary>
    /// Implicit values 0, 1 and 2 in listed order, with None as 0, the default for an uninitialized
    /// field of this type.
    /// </summary>
    public enum PeachObsoleteStatusType
    {
        ObsoleteStatus_None,
        ObsoleteStatus_IsObsolete,
        ObsoleteStatus_IsRetired
    }

    /// <summary>
    /// Listed alphabetically with mixed hex and decimal. For example, proAccountRegister is 0x45
    /// (69) and proAccountReconciliation just above it is 70, so neighbouring names do not mean
    /// neighbouring values.
    /// </summary>
    public enum PeachReportObjects
    {
        proAccountReconciliation = 70,
        proAccountRegister = 0x45,
        proAgedPayables = 0x18,
        proAgedReceivables = 8,
        proAgedTickets = 0x51,
        proAssembliesAdjustmentJournal = 0x2c,
        proAssemblyList = 0x31,
        proAuditTrailReport = 0x55,
        proBankDepositReport = 0x4a,
        proCashDisbursermentsJournal = 0x16,
        proCashReceiptsJournal = 6,
        proCashRequirements = 0x19,
        proChartOfAccounts = 0x26,
        proCheckRegister = 0x17,
        proCostCodeList = 0x3a,
        proCostOfGoodsSoldJournal = 0x2f,
        proCurrentEarningsReport = 0x23,
        proCustomerLedgers = 9,
        proCustomerList = 0,
        proCustomerMasterFileList = 2,
        proCustomerSalesHistory = 0x11,
        proDepositsInTransit = 0x47,
        proEmployeeCompensation = 0x56,
        proEmployeeList = 30,
        proEmployeeTime = 0x4f,
        proEstimatedJobExpenses = 0x3d,
        proEstimatedJobRevenue = 0x3e,
        proExceptionReport = 0x21,
        proExpenseTicketRegister = 0x4c,
        proGeneralJournal = 0x29,
        proGeneralLedger = 0x2a,
        proGeneralLedgerTrialBalance = 40,
        proInventoryAdjustmentJournal = 0x2d,
        proInventoryComponentUseList = 0x57,
        proInventoryProfitabilityReport = 0x35,
        proInventoryReorderWorksheet = 0x38,
        proInventoryStockStatusReport = 0x36,
        proInventoryUnitActivityReport = 0x37,
        proInventoryValuationReport = 0x2b,
        proInvoiceRegister = 3,
        proItemCostingReport = 0x2e,
        proItemList = 0x30,
        proItemMasterList = 50,
        proItemPriceList = 0x33,
        proItemsSoldToCustomers = 0x12,
        proJobCostByType = 0x3c,
        proJobEstimates = 0x3b,
        proJobLedger = 0x41,
        proJobList = 0x3f,
        proJobMasterFileList = 0x40,
        proJobProfitabilityReport = 0x42,
        proJobRegister = 0x43,
        proOtherOutstandingItems = 0x49,
        proOutstandingChecks = 0x48,
        proPayrollCheckRegister = 0x5c,
        proPayrollJournal = 0x1f,
        proPayrollRegister = 0x22,
        proPayrollTaxReport = 0x20,
        proPayrollTimeSheet = 80,
        proPhaseList = 0x39,
        proPhysicalInventoryList = 0x34,
        proPicklistReport = 15,
        proProposalRegister = 0x5a,
        proProposalReport = 0x5b,
        proProspectList = 1,
        proPurchaseJournal = 0x15,
        proPurchaseOrderJournal = 0x1c,
        proPurchaseOrderRegister = 0x1b,
        proPurchaseOrderReport = 0x1d,
        proQuarterlyEarningsReport = 0x24,
        proQuoteRegister = 4,
        proReimbursableEmployeeExpense = 0x4e,
        proSalesBackorderReport = 14,
        proSalesJournal = 5,
        proSalesOrderJournal = 13,
        proSalesOrderRegister = 12,
        proSalesOrderReport = 0x10,
        proSalesRepReports = 7,
        proSalesTaxCodes = 10,
        proSerializedHistoryReport = 0x58,
        proTaxableExemptSales = 11,
        proTicketListingByCustomer = 0x52,
        proTicketsbyItemID = 0x54,
        proTicketsRecordedBy = 0x4d,
        proTicketsUsedInInvoicing = 0x53,
        proTimeTicketRegister = 0x4b,
        proUnbilledJobExpense = 0x44,
        proVendorLedgers = 0x1a,
        proVendorList = 0x13,
        proVendorMasterFileList = 0x14,
        proWorkingTrialBalance = 0x27,
        proWorkInProgress = 0x59,
        proYearlyEarningsReport = 0x25,
        /// <summary>
        /// -1 marks an invalid report and sits below every real value, the lowest being
        /// proCustomerList at 0.
        /// </summary>
        proInvalidReportObject = -1
    }

    /// <summary>
    /// Implicit values 0 to 3, with ptc_None as 0.
    /// </summary>
    public enum PeachTransactionCenterObjects
    {
        ptc_None,
        ptc_Inbox,
        ptc_Exceptions,
        ptc_Processed
    }

    /// <summary>
    /// Implicit values 0 through 4 follow the listed order, from peachwAcessLevelNone as 0 to
    /// peachwAccessLevelFull as 4.
    /// </summary>
    public enum PeachwAccessLevel
    {
        peachwAcessLevelNone,
        peachwAcessLevelRead,
        peachwAccessLevelAdd,
        peachwAccessLevelEdit,
        peachwAccessLevelFull
    }

    /// <summary>
    /// Real operations take 0 to 10. The NumOperations member is 11, the count of those values, not
    /// an operation itself.
    /// </summary>
    public enum PeachwIEDateFilterOperation
    {
        peachwIEDateFilterOperationAll = 0,
        /// <summary>
        /// Stays equal to the number of real operations only while they keep filling 0 to 10
        /// without gaps; adding one requires raising this to 12.
        /// </summary>
        peachwIEDateFilterOperationNumOperations = 11,
        peachwIEDateFilterOperationRange = 1,
        peachwIEDateFilterOperationThisMonthToDate = 7,
        peachwIEDateFilterOperationThisPeriod = 3,
        peachwIEDateFilterOperationThisPeriodToDate = 8,
        peachwIEDateFilterOperationThisQuarter = 4,
        peachwIEDateFilterOperationThisQuarterToDate = 9,
        peachwIEDateFilterOperationThisWeekToDate = 6,
        peachwIEDateFilterOperationThisYear = 5,
        peachwIEDateFilterOperationThisYearToDate = 10,
        peachwIEDateFilterOperationToday = 2
    }

    /// <summary>
    /// CSV is 0 and XML is 1, and NumTypes 2 counts them. The two peachwImpExp names alias those
    /// values, so they add no new types.
    /// </summary>
    public enum PeachwIEFileType
    {
        peachwIEFileTypeCSV = 0,
        peachwIEFileTypeNumTypes = 2,
        peachwIEFileTypeXML = 1,
        peachwImpExpFileTypeDelimited = peachwIEFileTypeCSV,
        peachwImpExpFileTypeXML = peachwIEFileTypeXML
    }

    /// <summary>
    /// Range is 0, EqualTo 1, Mask 2, All 3 and NotEqualTo 4. NumOperations is 5, the count of that
    /// 0-to-4 run.
    /// </summary>
    public enum PeachwIEFilterOperation
    {
        peachwIEFilterOperationAll = 3,
        peachwIEFilterOperationEqualTo = 1,
        peachwIEFilterOperationMask = 2,
        peachwIEFilterOperationNotEqualTo = 4,
        peachwIEFilterOperationNumOperations = 5,
        peachwIEFilterOperationRange = 0
    }

    /// <summary>
    /// Object values fill 0 to 36 without gaps, and NumberOfObjects is 37, their count. The
    /// trailing underscore names are aliases for existing values.
    /// </summary>
    public enum PeachwIEObj
    {
        peachwIEObjAccountingPeriods = 11,
        peachwIEObjAdjustmentsJournal = 19,
        peachwIEObjAssembliesJournal = 18,
        peachwIEObjBillOfMaterials = 33,
        peachwIEObjCashReceiptsJournal = 6,
        peachwIEObjChartOfAccounts = 14,
        peachwIEObjCompanyInformation = 10,
        peachwIEObjCostCodeList = 24,
        peachwIEObjCustomerDefaults = 29,
        peachwIEObjCustomerList = 4,
        peachwIEObjDefaultAccounts = 12,
        peachwIEObjElectronicBanking = 13,
        peachwIEObjEmployeeList = 25,
        peachwIEObjExpenseTicketRegister = 28,
        peachwIEObjGeneralJournal = 15,
        peachwIEObjGeneralLedgerRows = 16,
        peachwIEObjInventoryItemDefaults = 31,
        peachwIEObjInventoryItemsList = 17,
        peachwIEObjItemTaxTypes = 21,
        peachwIEObjJobDefaults = 32,
        peachwIEObjJobList = 22,
        peachwIEObjNumberOfObjects = 37,
        peachwIEObjPayrollJournal = 26,
        peachwIEObjPaymentsJournal = 2,
        peachwIEObjPhaseList = 23,
        peachwIEObjPurchaseJournal = 1,
        peachwIEObjPurchaseOrderJournal = 3,
        peachwIEObjSalesJournal = 5,
        peachwIEObjSalesOrders = 8,
        peachwIEObjSalesTaxAuthorities = 9,
        peachwIEObjSalesTaxCodes = 7,
        peachwIEObjShippingMethods = 20,
        peachwIEObjTimeTicketRegister = 27,
        peachwIEObjUnitMeasure = 35,
        peachwIEObjVendorDefaults = 30,
        peachwIEObjVendorInsuranceList = 36,
        peachwIEObjVendorList = 0,
        peachwIEObjWorkTicket = 34,
        /// <summary>
        /// Each alias shares its value with an earlier member, for example peachwIEObj_Customer = 4
        /// = peachwIEObjCustomerList. Switch cases on both names would collide, and Enum.ToString
        /// may return either name.
        /// </summary>
        peachwIEObj_Customer = peachwIEObjCustomerList,
        peachwIEObj_SalesInvoice = peachwIEObjSalesJournal,
        peachwIEObj_PaymentReceipt = peachwIEObjCashReceiptsJournal,
        peachwIEObj_ChartOfAccounts = peachwIEObjChartOfAccounts,
        peachwIEObj_Employee = peachwIEObjEmployeeList,
        peachwIEObj_SalesTax = peachwIEObjSalesTaxCodes
    }

    /// <summary>
    /// Implicit numbering makes the four fields 0 to 3 and NumFields 4, their count.
    /// </summary>
    public enum PeachwIEObjAccountingPeriodsField
    {
        peachwIEObjAccountingPeriodsField_AccountingPeriod,
        peachwIEObjAccountingPeriodsField_BeginDate,
        peachwIEObjAccountingPeriodsField_EndDate,
        peachwIEObjAccountingPeriodsField_NumberOfPeriodsPerYear,
        peachwIEObjAccountingPeriodsField_NumFields
    }

    /// <summary>
    /// NumFilters is the only member and equals 0, so this object offers no filters.
    /// </summary>
    public enum PeachwIEObjAccountingPeriodsFilter
    {
        peachwIEObjAccountingPeriodsFilter_NumFilters
    }

    /// <summary>
    /// NumSortBy is the only member and equals 0, so there are no sort keys.
    /// </summary>
    public enum PeachwIEObjAccountingPeriodsSortBy
    {
        peachwIEObjAccountingPeriodsSortBy_NumSortBy
    }

    /// <summary>
    /// Fields fill 0 to 16 in a different order from their listing, for example ItemId 0, Reference
    /// 1 and Date 2. NumFields 17 is the count of those values.
    /// </summary>
    public enum PeachwIEObjAdjustmentsJournalField
    {
        peachwIEObjAdjustmentsJournalField_Amount = 12,
        peachwIEObjAdjustmentsJournalField_AmountAdjusted = 6,
        peachwIEObjAdjustmentsJournalField_Date = 2,
        peachwIEObjAdjustmentsJournalField_DateClearedInAccountRec = 7,
        peachwIEObjAdjustmentsJournalField_GLAccountId = 9,
        peachwIEObjAdjustmentsJournalField_GLDateClearedInBankRec = 15,
        peachwIEObjAdjustmentsJournalField_InventoryAccountId = 5,
        peachwIEObjAdjustmentsJournalField_ItemId = 0,
        peachwIEObjAdjustmentsJournalField_JobId = 3,
        peachwIEObjAdjustmentsJournalField_NumberOfDistributions = 8,
        /// <summary>
        /// Equals 17 because the real fields occupy 0 to 16. A new field would take 17, and this
        /// count would then rise to 18.
        /// </summary>
        peachwIEObjAdjustmentsJournalField_NumFields = 17,
        peachwIEObjAdjustmentsJournalField_Quantity = 11,
        peachwIEObjAdjustmentsJournalField_Reference = 1,
        peachwIEObjAdjustmentsJournalField_ReasonToAdjust = 4,
        peachwIEObjAdjustmentsJournalField_SerialNumber = 16,
        peachwIEObjAdjustmentsJournalField_TransactionNumber = 14,
        peachwIEObjAdjustmentsJournalField_TransactionPeriod = 13,
        peachwIEObjAdjustmentsJournalField_UnitCost = 10
    }

    /// <summary>
    /// Reference 0, ItemId 1 and TransactionPosted 2 are the filters, and NumFilters 3 counts them.
    /// </summary>
    public enum PeachwIEObjAdjustmentsJournalFilter
    {
        peachwIEObjAdjustmentsJournalFilter_ItemId = 1,
        peachwIEObjAdjustmentsJournalFilter_NumFilters = 3,
        peachwIEObjAdjustmentsJournalFilter_Reference = 0,
        peachwIEObjAdjustmentsJournalFilter_TransactionPosted = 2
    }

    /// <summary>
    /// Date is 0 and Reference is 1, so NumSortBy 2 is the number of sort keys.
    /// </summary>
    public enum PeachwIEObjAdjustmentsJournalSortBy
    {
        peachwIEObjAdjustmentsJournalSortBy_Date = 0,
        peachwIEObjAdjustmentsJournalSortBy_NumSortBy = 2,
        peachwIEObjAdjustmentsJournalSortBy_Reference = 1
    }
}
