/*
 * Declares eight integer enums with explicit values and four COM interfaces that callers reach
 * only through IDispatch. The enums carry no behavior; their numbers are what matters, and three
 * of them reserve -1 as an invalid marker below a run of values that starts at 0 with no gaps. The
 * interfaces have no managed bodies: each method is bound by its DispId, and its arguments are
 * marshaled as BSTR, VARIANT, IDispatch or plain integers according to their attributes. None of
 * these types holds state or needs calls in a set order.
 */
namespace VellaVan {
    using System.Runtime.CompilerServices;
    
    
    /// <summary>
    /// Eight members valued 0 through 7 with no gaps; no member is -1, so a default-initialized
    /// variable or field of this type reads as pboKey_ByID.
    /// </summary>
    public enum __MIDL___MIDL_itf_peachwserver_0257_0001 {
        
        pboKey_ByID = 0,
        
        pboKey_ByGUID = 1,
        
        pboKey_ByPostOrder = 2,
        
        pboKey_ByCustomerIDByNumber = 3,
        
        pboKey_ByVendorIDByNumber = 4,
        
        pboKey_ByReference = 5,
        
        pboKey_ByIDByReference = 6,
        
        pboKey_ByNumber = 7,
    }
    
    /// <summary>
    /// pboInvalid is -1, below the run of 0 through 45, but a default-initialized variable of this
    /// type is 0, which is pboCustomer and not pboInvalid, so code that needs an unset marker must
    /// assign pboInvalid itself.
    /// </summary>
    public enum __MIDL___MIDL_itf_peachwserver_0257_0002 {
        
        pboInvalid = -1,
        
        pboCustomer = 0,
        
        pboVendor = 1,
        
        pboLineItem = 2,
        
        pboEmployee = 3,
        
        pboAccount = 4,
        
        pboProject = 5,
        
        pboPhase = 6,
        
        pboCost = 7,
        
        pboSalesTax = 8,
        
        pboSalesTaxAuthority = 9,
        
        pboTaxTable = 10,
        
        pboGlobalTaxTable = 11,
        
        pboCompany = 12,
        
        pboTutorial = 13,
        
        pboPaymentManager = 14,
        
        pboCollectionsManager = 15,
        
        pboCashManager = 16,
        
        pboFinanceManager = 17,
        
        pboInventoryAdjustment = 18,
        
        pboAssembliesAdjustment = 19,
        
        pboReconcileCash = 20,
        
        pboPeriodChange = 21,
        
        pboCashDisbursementEntry = 22,
        
        pboGeneralJournalEntry = 23,
        
        pboPurchaseOrderEntry = 24,
        
        pboPurchaseJournalEntry = 25,
        
        pboCashReceiptEntry = 26,
        
        pboSalesOrderEntry = 27,
        
        pboSalesEntry = 28,
        
        pboQuoteEntry = 29,
        
        pboChangeItemPrices = 30,
        
        pboPayrollJournalEntry = 31,
        
        pboWriteChecks = 32,
        
        pboSetupCheckList = 33,
        
        pboDefaultPayroll = 34,
        
        pboDefaultCustomer = 35,
        
        pboDefaultVendor = 36,
        
        pboDefaultLineItem = 37,
        
        pboDefaultStatement = 38,
        
        pboDefaultGL = 39,
        
        pboCustomerCreditMemoEntry = 40,
        
        pboVendorCreditMemoEntry = 41,
        
        pboTimeTicket = 42,
        
        pboExpenseTicket = 43,
        
        pboPayment = 44,
        
        /// <summary>
        /// pboBudgets at 45 ends the run, so a range check of 0 &lt;= v &lt;= 45 accepts every
        /// named member except pboInvalid.
        /// </summary>
        pboBudgets = 45,
    }
    
    /// <summary>
    /// Same shape as the object enum: -1 marks an invalid report, and the named values run from 0
    /// to 92 with no gaps, so an int can be checked with Enum.IsDefined or with a 0 to 92 range
    /// test; a default value is 0, proCustomerList.
    /// </summary>
    public enum __MIDL___MIDL_itf_peachwserver_0257_0003 {
        
        proInvalidReportObject = -1,
        
        proCustomerList = 0,
        
        proProspectList = 1,
        
        proCustomerMasterFileList = 2,
        
        proInvoiceRegister = 3,
        
        proQuoteRegister = 4,
        
        proSalesJournal = 5,
        
        proCashReceiptsJournal = 6,
        
        proSalesRepReports = 7,
        
        proAgedReceivables = 8,
        
        proCustomerLedgers = 9,
        
        proSalesTaxCodes = 10,
        
        proTaxableExemptSales = 11,
        
        proSalesOrderRegister = 12,
        
        proSalesOrderJournal = 13,
        
        proSalesBackorderReport = 14,
        
        proPicklistReport = 15,
        
        proSalesOrderReport = 16,
        
        proCustomerSalesHistory = 17,
        
        proItemsSoldToCustomers = 18,
        
        proVendorList = 19,
        
        proVendorMasterFileList = 20,
        
        proPurchaseJournal = 21,
        
        proCashDisbursermentsJournal = 22,
        
        proCheckRegister = 23,
        
        proAgedPayables = 24,
        
        proCashRequirements = 25,
        
        proVendorLedgers = 26,
        
        proPurchaseOrderRegister = 27,
        
        proPurchaseOrderJournal = 28,
        
        proPurchaseOrderReport = 29,
        
        proEmployeeList = 30,
        
        proPayrollJournal = 31,
        
        proPayrollTaxReport = 32,
        
        proExceptionReport = 33,
        
        proPayrollRegister = 34,
        
        proCurrentEarningsReport = 35,
        
        proQuarterlyEarningsReport = 36,
        
        proYearlyEarningsReport = 37,
        
        proChartOfAccounts = 38,
        
        proWorkingTrialBalance = 39,
        
        proGeneralLedgerTrialBalance = 40,
        
        proGeneralJournal = 41,
        
        proGeneralLedger = 42,
        
        proInventoryValuationReport = 43,
        
        proAssembliesAdjustmentJournal = 44,
        
        proInventoryAdjustmentJournal = 45,
        
        proItemCostingReport = 46,
        
        proCostOfGoodsSoldJournal = 47,
        
        proItemList = 48,
        
        proAssemblyList = 49,
        
        proItemMasterList = 50,
        
        proItemPriceList = 51,
        
        proPhysicalInventoryList = 52,
        
        proInventoryProfitabilityReport = 53,
        
        proInventoryStockStatusReport = 54,
        
        proInventoryUnitActivityReport = 55,
        
        proInventoryReorderWorksheet = 56,
        
        proPhaseList = 57,
        
        proCostCodeList = 58,
        
        proJobEstimates = 59,
        
        proJobCostByType = 60,
        
        proEstimatedJobExpenses = 61,
        
        proEstimatedJobRevenue = 62,
        
        proJobList = 63,
        
        proJobMasterFileList = 64,
        
        proJobLedger = 65,
        
        proJobProfitabilityReport = 66,
        
        proJobRegister = 67,
        
        proUnbilledJobExpense = 68,
        
        proAccountRegister = 69,
        
        proAccountReconciliation = 70,
        
        proDepositsInTransit = 71,
        
        proOutstandingChecks = 72,
        
        proOtherOutstandingItems = 73,
        
        proBankDepositReport = 74,
        
        proTimeTicketRegister = 75,
        
        proExpenseTicketRegister = 76,
        
        proTicketsRecordedBy = 77,
        
        proReimbursableEmployeeExpense = 78,
        
        proEmployeeTime = 79,
        
        proPayrollTimeSheet = 80,
        
        proAgedTickets = 81,
        
        proTicketListingByCustomer = 82,
        
        proTicketsUsedInInvoicing = 83,
        
        proTicketsbyItemID = 84,
        
        proAuditTrailReport = 85,
        
        proEmployeeCompensation = 86,
        
        proInventoryComponentUseList = 87,
        
        proSerializedHistoryReport = 88,
        
        proWorkInProgress = 89,
        
        proProposalRegister = 90,
        
        proProposalReport = 91,
        
        proPayrollCheckRegister = 92,
    }
    
    /// <summary>
    /// Values 0 through 14 each name one statement; the last two members are aliases that reuse
    /// existing values rather than adding new ones.
    /// </summary>
    public enum __MIDL___MIDL_itf_peachwserver_0257_0004 {
        
        pfsBalanceSheet = 0,
        
        pfsCashFlow = 1,
        
        pfsIncome2Yrs = 2,
        
        pfsIncomeStmnt = 3,
        
        pfsIncomeBudgets = 4,
        
        pfsIncomeEarnings = 5,
        
        pfsRetainedEarnings = 6,
        
        pfsStmntChanges = 7,
        
        pfsGLAccountSummary = 8,
        
        pfsMonthlyVariance = 9,
        
        pfsBalanceSheetBudget = 10,
        
        pfsBudgetVsHistory = 11,
        
        pfsStmtRevAndExpend = 12,
        
        pfsStmtRevExpBudget = 13,
        
        pfsStmtFinancialPos = 14,
        
        /// <summary>
        /// Shares value 0 with pfsBalanceSheet, so Enum.GetName or ToString on 0 may return either
        /// name; compare these members by value, not by their text.
        /// </summary>
        pfsFirstFinancialStatementObject = 0,
        
        /// <summary>
        /// Shares value 14 with pfsStmtFinancialPos; with the first alias it gives inclusive
        /// bounds, so a loop from 0 through 14 visits all 15 statements, while Enum.GetValues
        /// returns 17 entries because it lists the aliased values again.
        /// </summary>
        pfsLastFinancialStatementObject = 14,
    }
    
    /// <summary>
    /// -1 marks an invalid entry; the named values run from 0 to 33 with no gaps, and
    /// pie_ePAW_Payments at 33 is the highest.
    /// </summary>
    public enum __MIDL___MIDL_itf_peachwserver_0257_0005 {
        
        pie_ePAW_Invalid = -1,
        
        pie_ePAW_CompanyInformation = 0,
        
        pie_ePAW_AccoutingPeriods = 1,
        
        pie_ePAW_DefaultAccounts = 2,
        
        pie_ePAW_Customers = 3,
        
        pie_ePAW_SalesInvoices = 4,
        
        pie_ePAW_SalesQuotes = 5,
        
        pie_ePAW_SalesTaxCodes = 6,
        
        pie_ePAW_SalesOrders = 7,
        
        pie_ePAW_SalesTaxAuthorities = 8,
        
        pie_ePAW_ChartOfAccounts = 9,
        
        pie_ePAW_GeneralJournals = 10,
        
        pie_ePAW_GeneralLedgerRows = 11,
        
        pie_ePAW_InventoryItems = 12,
        
        pie_ePAW_ShippingMethods = 13,
        
        pie_ePAW_Jobs = 14,
        
        pie_ePAW_SalesReps = 15,
        
        pie_ePAW_ItemTaxTypes = 16,
        
        pie_ePAW_SalesReceipts = 17,
        
        pie_ePAW_PaymentMethods = 18,
        
        pie_ePAW_ARDefaults = 19,
        
        pie_ePAW_Vendors = 20,
        
        pie_ePAW_Purchases = 21,
        
        pie_ePAW_PurchaseOrders = 22,
        
        /// <summary>
        /// These two members carry on the same numbering at 23 and 24 despite their different
        /// prefix, so the integer value, not the prefix, tells each kind apart.
        /// </summary>
        pie_WebBilling_CustomerList = 23,
        
        pie_WebBilling_Invoices = 24,
        
        pie_ePAW_CompanyPreNote = 25,
        
        pie_ePAW_EmployeePreNotes = 26,
        
        pie_ePAW_PaycheckStatus = 27,
        
        pie_ePAW_Paychecks = 28,
        
        pie_ePAW_CustomerDefaults = 29,
        
        pie_ePAW_VendorDefaults = 30,
        
        pie_ePAW_InventoryItemDefaults = 31,
        
        pie_ePAW_JobDefaults = 32,
        
        pie_ePAW_Payments = 33,
    }
    
    /// <summary>
    /// Four values, 0 through 3, with ptc_None at 0, so a zero-initialized value reads as ptc_None.
    /// </summary>
    public enum __MIDL___MIDL_itf_peachwserver_0257_0006 {
        
        ptc_None = 0,
        
        ptc_Inbox = 1,
        
        ptc_Exceptions = 2,
        
        ptc_Processed = 3,
    }
    
    /// <summary>
    /// The values line up bitwise: bit 0 separates the Ask variants from the NoSave ones and bit 1
    /// is set on both CloseWindow variants, so for example 3 equals 1 | 2; the enum has no Flags
    /// attribute, and every combination already has its own named member.
    /// </summary>
    public enum __MIDL___MIDL_itf_peachwserver_0257_0007 {
        
        cio_CancelNoSave = 0,
        
        cio_CancelAsk = 1,
        
        cio_CancelNoSaveCloseWindow = 2,
        
        cio_CancelAskCloseWindow = 3,
    }
    
    /// <summary>
    /// Five usable choices take the values 0 through 4; a zero-initialized value is
    /// peachwExpFileExistsOpt_OverwriteAfterAsking.
    /// </summary>
    public enum peachwExpFileExistsOpt {
        
        peachwExpFileExistsOpt_OverwriteAfterAsking = 0,

        peachwExpFileExistsOpt_OverwriteWithoutAsking = 1,

        peachwExpFileExistsOpt_AppendAfterAsking = 2,

        peachwExpFileExistsOpt_AppendWithoutAsking = 3,

        peachwExpFileExistsOpt_CancelWithoutAsking = 4,

        /// <summary>
        /// Its value 5 equals the number of members before it, so a test of 0 &lt;= v &lt; 5 admits
        /// exactly the five choices and rejects this member itself.
        /// </summary>
        peachwExpFileExistsOpt_NumOptions = 5,
    }
    
    /// <summary>
    /// ComImport with this Guid ties the interface to the COM interface with that ID; InterfaceType
    /// 2 is ComInterfaceType.InterfaceIsIDispatch, so calls go through IDispatch::Invoke by DispId,
    /// and TypeLibType 4096 is TypeLibTypeFlags.FDispatchable.
    /// </summary>
    [System.Runtime.InteropServices.ComImportAttribute()]
    [System.Runtime.InteropServices.GuidAttribute("953EEE3C-9A80-4B63-9409-A9D93C654657")]
    [System.Runtime.InteropServices.InterfaceTypeAttribute(((short)(2)))]
    [System.Runtime.InteropServices.TypeLibTypeAttribute(((short)(4096)))]
    public interface _IApplicationEvents {
        
        /// <summary>
        /// InternalCall marks a method with no managed body; the member is found by its DispId of 1
        /// through 8, so changing a DispId breaks the binding even if the name stays the same,
        /// while reordering the declarations does not.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void OnShutdown();
        
        /// <summary>
        /// A System.DateTime argument crosses COM as an OLE Automation DATE, a double that counts
        /// days, so precision finer than about a millisecond is not kept.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(2)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void OnChangeSystemDate(System.DateTime dtSystemDate);
        
        /// <summary>
        /// lFlags arrives as a plain 32-bit integer; this interface gives its bits no names.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(3)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void OnModalRequest(int lFlags);
        
        [System.Runtime.InteropServices.DispIdAttribute(4)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void OnCompanyClose();
        
        /// <summary>
        /// pResponse is a BSTR passed by reference, so a handler can read the incoming text and
        /// assign a replacement that is marshaled back to the caller; lPostOrder is a plain 32-bit
        /// value.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(5)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void OnImportPost(int lPostOrder, [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] ref string pResponse);
        
        /// <summary>
        /// UnmanagedType.Struct on an object means VARIANT; because pvarKey is passed by ref, it
        /// arrives as whatever the VARIANT holds, such as an int, a string or null for an empty
        /// VARIANT, and a new value assigned to it is returned; pResponse follows the same BSTR
        /// in/out rule as in OnImportPost.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(6)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void OnImportPostEx(
            int lResultCode, 
            [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Struct)] ref object pvarKey, 
            [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] ref string pResponse);
        
        /// <summary>
        /// nCommand is a 16-bit short, marshaled as a two-byte integer, so values outside -32768 to
        /// 32767 cannot be passed.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(7)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void OnNavigate(short nCommand);
        
        [System.Runtime.InteropServices.DispIdAttribute(8)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void OnUnloadPage();
    }
    
    /// <summary>
    /// Same IDispatch-only COM setup as _IApplicationEvents, but with a single member at DispId 1.
    /// </summary>
    [System.Runtime.InteropServices.ComImportAttribute()]
    [System.Runtime.InteropServices.GuidAttribute("24DA9A54-F6F4-4C39-A361-2181565251E7")]
    [System.Runtime.InteropServices.InterfaceTypeAttribute(((short)(2)))]
    [System.Runtime.InteropServices.TypeLibTypeAttribute(((short)(4096)))]
    public interface _ISetupCheckListEvents {
        
        /// <summary>
        /// InAttribute marks idx as input only, so a handler's changes to it are not sent back;
        /// ComAliasName records the type-library alias of the parameter's type and does not change
        /// how the value is marshaled.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void OnCloseWindow([System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.ComAliasNameAttribute("VellaVan.SetupCheckListItems")] SetupCheckListItems idx);
    }
    
    /// <summary>
    /// IDispatch-only interface with DispIds 1 through 4, where each member receives its event data
    /// as a single IDispatch argument.
    /// </summary>
    [System.Runtime.InteropServices.ComImportAttribute()]
    [System.Runtime.InteropServices.GuidAttribute("CD108F08-69AF-431A-812D-6C0DF2674176")]
    [System.Runtime.InteropServices.InterfaceTypeAttribute(((short)(2)))]
    [System.Runtime.InteropServices.TypeLibTypeAttribute(((short)(4096)))]
    public interface _IPaymentEventSinkEvents {
        
        /// <summary>
        /// MarshalAs IDispatch passes the argument as an IDispatch pointer wrapped in a runtime
        /// callable wrapper, so its properties are reached late-bound, for example through dynamic
        /// or Type.InvokeMember, and not through a typed interface.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void OnCreate([System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.IDispatch)] object pEventProperties);
        
        [System.Runtime.InteropServices.DispIdAttribute(2)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void OnUpdate([System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.IDispatch)] object pEventProperties);
        
        [System.Runtime.InteropServices.DispIdAttribute(3)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void OnDelete([System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.IDispatch)] object pEventProperties);
        
        /// <summary>
        /// OnVoid takes DispId 4, the highest in this interface; a sink that omits it simply never
        /// handles that dispatch id.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(4)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void OnVoid([System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.IDispatch)] object pEventProperties);
    }
    
    /// <summary>
    /// Matches the first three members of _IPaymentEventSinkEvents, with DispIds 1 through 3 and
    /// the same IDispatch argument, but has its own Guid, so a sink built for one interface is not
    /// a sink for the other.
    /// </summary>
    [System.Runtime.InteropServices.ComImportAttribute()]
    [System.Runtime.InteropServices.GuidAttribute("9A95C9A0-B6CD-4F6A-8ABE-3ED1A93F4F13")]
    [System.Runtime.InteropServices.InterfaceTypeAttribute(((short)(2)))]
    [System.Runtime.InteropServices.TypeLibTypeAttribute(((short)(4096)))]
    public interface _IPurchaseEventSinkEvents {
        
        [System.Runtime.InteropServices.DispIdAttribute(1)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void OnCreate([System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.IDispatch)] object pEventProperties);
        
        [System.Runtime.InteropServices.DispIdAttribute(2)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void OnUpdate([System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.IDispatch)] object pEventProperties);
        
        /// <summary>
        /// The InAttribute on pEventProperties means only the reference goes in; a handler may
        /// still change properties on the object it points to, but it cannot replace the object the
        /// caller holds.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(3)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void OnDelete([System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.IDispatch)] object pEventProperties);
    }
}
