// Stand-in for the accounting program's Application object (VellaVan's ApplicationClass): the members of
// its interface that the program does not call are present and refuse to work.
using System;
using VellaVan;

namespace VellaVanServer
{
    public partial class CompanyApplication
    {
        /// <summary>
        /// Every member here throws the NotImplementedException that NotServed builds, so a call
        /// fails at once instead of giving a default answer; where the accounting program's own
        /// Application object carries out these calls, this stub does nothing, and out and ref
        /// arguments are never assigned because the throw comes first. Each call builds a fresh
        /// exception with the same message, which does not name the member, so the stack trace is
        /// the only way to see which call was made.
        /// </summary>
        static NotImplementedException NotServed() => new NotImplementedException("The stand-in for the accounting program does not serve this call.");

        public bool CurrentUserHasFullAccess(PeachwPermissionSummaryType PermSummaryType) => throw NotServed();
        public PeachwAccessLevel GetUserAccessLevel(PeachwPermissionTaskType PermTaskType) => throw NotServed();
        public void OpenWindow(PeachBusObjects busobj, object value) => throw NotServed();
        public void OpenReport(PeachReportObjects rptobj) => throw NotServed();
        public void OpenFinancialStatement(PeachFinancialStatementObjects fsobj) => throw NotServed();
        public void GetYTDAccountInfo(string acctID, DateTime AsOfDate, out decimal balance, out decimal budget) => throw NotServed();
        public void GetPeriodAccountInfo(string acctID, DateTime AsOfDate, out decimal balance, out decimal budget) => throw NotServed();
        public void GetYTDNetIncome(DateTime AsOfDate, out decimal revenue, out decimal cost_of_sales, out decimal expenses) => throw NotServed();
        public void GetPeriodNetIncome(DateTime AsOfDate, out decimal revenue, out decimal cost_of_sales, out decimal expenses) => throw NotServed();
        public void WriteUserPreference(string addin, string key, object value) => throw NotServed();
        public object ReadUserPreference(string addin, string key, object defaultValue) => throw NotServed();
        public void DeleteUserPreference(string addin, string key) => throw NotServed();
        public void GetAccountingPeriods(out int PeriodsPerYear, out int CurrentPeriod, out Array FromDate, out Array ToDate) => throw NotServed();
        public void GetARAging(out Array Days, out Array Label, out Array Total) => throw NotServed();
        public void GetAPAging(out Array Days, out Array Label, out Array Total) => throw NotServed();
        public void GetActiveAccounts(out Array ID, out Array Type, out Array Description) => throw NotServed();
        public void GetOverdueInvoices(int MinimumDaysOverdue, out Array DueDate, out Array InvoiceNo, out Array CustomerName, out Array TransactionAmount, out Array CustomerID, out Array PostOrder, out Array AppliedPaymentsAmount, out Array TransactionDate, out Array IsBegBal) => throw NotServed();
        public void GetOverduePurchases(int MinimumDaysOverdue, out Array DueDate, out Array PurchaseNo, out Array VendorName, out Array TransactionAmount, out Array VendorID, out Array PostOrder, out Array AppliedPaymentsAmount, out Array TransactionDate, out Array IsBegBal, out Array IsPrePay) => throw NotServed();
        public void LaunchIEWindow(string url) => throw NotServed();
        public void RunSCExport() => throw NotServed();
        public string GetUserIDToMerchant() => throw NotServed();
        public void SetUserIDToMerchant(string sVal) => throw NotServed();
        public void SetUserPasswordToMerchant(string sVal) => throw NotServed();
        public short GetUserPasswordToMerchantLength() => throw NotServed();
        public void DoSilentImport(PeachImportExportObjects ieObj, string xmlInstance, out string pResponse, out object value) => throw NotServed();
        public void DoSilentExport(PeachImportExportObjects ieObj, object pSrcAdapter) => throw NotServed();
        public void OpenTransactionCenter(PeachTransactionCenterObjects ptcObj) => throw NotServed();
        public void SetBillPresentmentEnabledFlag(string CustomerID, bool BillPresentmentEnabled) => throw NotServed();
        public bool SetReferenceNumber(int PostOrder, string ReferenceNumber) => throw NotServed();
        public void DoSilentImportWithDisplay(PeachImportExportObjects ieObj, string xmlInstance, out string pResponse, out object value, int hWndParent) => throw NotServed();
        public void CloseHTMLWindow(string ClassName) => throw NotServed();
        public void CancelImportWithDisplay(CancelImportOptions ieOptions) => throw NotServed();
        public void LaunchClientSizedIEWindow(string url) => throw NotServed();
        public void SetCustomerWebBillingEnabledAndEmail(ref Array CustomerID, ref Array EMail, ref Array WebBillingEnabled) => throw NotServed();
        public bool AreThereUnnumberedInvoicesForWebBilling() => throw NotServed();
        public void ExecuteCommand(string Command, object CommandArgument) => throw NotServed();
        public void GetSummaryRegister(DateTime CurrentDate, out Array TransactionType, out Array DailyRegisterCount, out Array DailyRegisterTotal, out Array CurrentPeriodCount, out Array CurrentPeriodAmount) => throw NotServed();
        public void GetARAgingByDate(DateTime AsOfDate, out Array Days, out Array Label, out Array Total) => throw NotServed();
        public void GetAPAgingByDate(DateTime AsOfDate, out Array Days, out Array Label, out Array Total) => throw NotServed();
        public void GetOverdueInvoicesByDate(DateTime AsOfDate, int MinimumDaysOverdue, out Array DueDate, out Array InvoiceNo, out Array CustomerName, out Array TransactionAmount, out Array CustomerID, out Array PostOrder, out Array AppliedPaymentsAmount, out Array TransactionDate, out Array IsBegBal) => throw NotServed();
        public void GetOverduePurchasesByDate(DateTime AsOfDate, int MinimumDaysOverdue, out Array DueDate, out Array PurchaseNo, out Array VendorName, out Array TransactionAmount, out Array VendorID, out Array PostOrder, out Array AppliedPaymentsAmount, out Array TransactionDate, out Array IsBegBal, out Array IsPrePay) => throw NotServed();
        public int AnyUnprocessedDirDepPaychecksBeforeDate(DateTime AsOfDate) => throw NotServed();
        public int GetDirDepPreNoteCount() => throw NotServed();
        public void GetDirDepPaycheckCountAndAmount(out object PaycheckCount, out object PaycheckTotal) => throw NotServed();
        public decimal GetDirDepCreditLimit() => throw NotServed();
        public object GetEventSinkManager() => throw NotServed();
        public void DoSilentExportByGUID(PeachImportExportObjects ieObj, object pSrcAdapter, string bstrGUID) => throw NotServed();
        public void OpenCompany(string bstrCompanyPath) => throw NotServed();
        public void OpenCompanyByGUID(string bstrGUID) => throw NotServed();
        public void OpenPreviousCompany() => throw NotServed();
        public void CloseCompany() => throw NotServed();
        public void DeleteRecord(PeachBusObjects RecordType, PeachObjectKey KeyType, ref Array KeyValues) => throw NotServed();
        public PeachImportExportObjects GetSyncViewIDFromName(string bstrTag) => throw NotServed();
        public PeachBusObjects GetBusObjIDFromName(string bstrTag) => throw NotServed();
        public object GetCompanyInfoList(string bstrPath) => throw NotServed();
        public object GetSetupCheckList() => throw NotServed();
        public void GetActiveAccountsWithGuid(out Array ID, out Array Type, out Array Description, out Array GUID) => throw NotServed();
        public void GetYTDNetIncomePerPeriod(DateTime AsOfDate, out Array revenue, out Array expenses, out Array cost_of_sales, out Array PeriodBeginDate, out Array PeriodEndDate) => throw NotServed();
        public void GetPeriodInventorySales(DateTime AsOfDate, ref int NumberOfSlowestSellingItems, ref int NumberOfFastestSellingItems, out Array ItemID, out Array ItemDescription, out Array UnitsSold, out Array QuantityOnHand, out Array DaysHeld, out Array InventoryTurnover) => throw NotServed();
        public void GetYTDInventorySales(DateTime AsOfDate, ref int NumberOfSlowestSellingItems, ref int NumberOfFastestSellingItems, out Array ItemID, out Array ItemDescription, out Array UnitsSold, out Array QuantityOnHand, out Array DaysHeld, out Array InventoryTurnover) => throw NotServed();
        public bool IsStampsInstalled() => throw NotServed();
        public void OpenTaxRegistrationDialog() => throw NotServed();
        public void LaunchServicePage(int nServiceID, string sOSRC) => throw NotServed();
        public void LaunchInstallation() => throw NotServed();
        public void GetObsoleteServiceList(out Array ObsoleteWarningFeatures, out Array ObsoleteWarningDates, out Array ObsoleteFeatures, out Array ObsoleteDates, out Array RetiredWarningFeatures, out Array RetiredWarningDates) => throw NotServed();
        public void SetObsolescenceGracePeriod() => throw NotServed();
        public bool FeatureEnabled(string sFeature) => throw NotServed();
        public void ActivateElectronicBillPay() => throw NotServed();
        public void TransmitElectronicBillPay() => throw NotServed();
        public void DeactivateElectronicBillPay() => throw NotServed();
        public void GetServiceFinalDateAndStatus(string sService, ref PeachObsoleteStatusType Status, ref DateTime pVal) => throw NotServed();
        public bool IsFeatureRetired(string sFeature) => throw NotServed();
        public bool IsFeatureObsolete(string sFeature) => throw NotServed();
        public bool GetConverted() => throw NotServed();
    }
}
