// Stand-in for Interop.QBFC5 (QuickBooks Desktop SDK, QBFC 5.0): the add and query requests that 002
// appends to a message set, their values and what the queries return. An add becomes one element of the
// company file (its values as attributes, its references and lines as child elements) once every
// reference in it names an entry of the company; a query returns the matching entries.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Reflection;
using System.Xml.Linq;

namespace Interop.QBFC5
{
    /// <summary>
    /// Only five account types exist in this stub; the QuickBooks SDK's enum has many more, such as
    /// credit card, equity and fixed asset.
    /// </summary>
    public enum ENAccountType { atAccountsPayable, atAccountsReceivable, atBank, atExpense, atIncome }
    /// <summary>
    /// Only the starts-with criterion exists in this stub; the SDK also has contains and ends-with.
    /// </summary>
    public enum ENMatchCriterion { mcStartsWith }

    interface IValue
    {
        bool IsSet { get; }
        string Text { get; }
    }

    /// <summary>One value of a request or of a returned entry; an empty string counts as not set.</summary>
    public class QBValue<T> : IValue
    {
        T value;
        bool isSet;

        internal QBValue() { }
        internal QBValue(T val) { SetValue(val); }

        public void SetValue(T val) { value = val; isSet = val != null && !"".Equals(val); }
        public T GetValue() { return value; }

        bool IValue.IsSet { get { return isSet; } }
        string IValue.Text { get { return value is DateTime ? ((DateTime)(object)value).ToString("yyyy-MM-dd") : Convert.ToString(value, CultureInfo.InvariantCulture); } }

        /// <summary>The attribute of a company entry, or Nothing where the entry has none.</summary>
        internal static QBValue<T> Of(XElement entry, string attribute)
        {
            XAttribute a = entry.Attribute(attribute);
            return a == null ? null : new QBValue<T>((T)Convert.ChangeType(a.Value, typeof(T), CultureInfo.InvariantCulture));
        }
    }

    public class QBList<T> : IEnumerable<T> where T : new()
    {
        readonly List<T> items = new List<T>();
        public T Append() { T item = new T(); items.Add(item); return item; }
        public IEnumerator<T> GetEnumerator() { return items.GetEnumerator(); }
        IEnumerator IEnumerable.GetEnumerator() { return items.GetEnumerator(); }
    }

    public class IQBBaseRef
    {
        public QBValue<string> ListID { get; } = new QBValue<string>();
        public QBValue<string> FullName { get; } = new QBValue<string>();
    }

    public class IAddress
    {
        public QBValue<string> Addr1 { get; } = new QBValue<string>();
        public QBValue<string> Addr2 { get; } = new QBValue<string>();
        public QBValue<string> Addr3 { get; } = new QBValue<string>();
        public QBValue<string> City { get; } = new QBValue<string>();
        public QBValue<string> State { get; } = new QBValue<string>();
        public QBValue<string> PostalCode { get; } = new QBValue<string>();
        public QBValue<string> Country { get; } = new QBValue<string>();
    }

    /// <summary>An add: the entry goes into the list (element name) with a new id; names are unique within the lists given.</summary>
    public abstract class AddRq : Rq
    {
        // Which lists a reference (child element) may name.
        static readonly Dictionary<string, string[]> references = new Dictionary<string, string[]>
        {
            { "CustomerRef", new[] { "Customer" } },
            { "VendorRef", new[] { "Vendor" } },
            { "TaxVendorRef", new[] { "Vendor" } },
            { "TermsRef", new[] { "Terms" } },
            { "ItemSalesTaxRef", new[] { "ItemSalesTax", "ItemSalesTaxGroup" } },
            { "CustomerSalesTaxCodeRef", new[] { "SalesTaxCode" } },
            { "SalesTaxCodeRef", new[] { "SalesTaxCode" } },
            { "OverrideItemAccountRef", new[] { "Account" } },
            { "DepositToAccountRef", new[] { "Account" } },
            { "AppliedToTxnAdd", new[] { "Invoice" } },
        };

        readonly string list, id;
        readonly string[] uniqueIn;

        internal AddRq(string list, string id, params string[] uniqueIn) { this.list = list; this.id = id; this.uniqueIn = uniqueIn; }

        internal override object Run(XElement company)
        {
            XElement entry = ToXml(list, this);
            string name = (string)entry.Attribute("Name");
            if (name != null && Entries(company, uniqueIn).Any(e => (string)e.Attribute("Name") == name))
                throw new QBStatus(3100, "The name \"" + name + "\" of the list element is already in use.");
            foreach (XElement reference in entry.Descendants())
            {
                string[] lists;
                if (!references.TryGetValue(reference.Name.LocalName, out lists)) continue;
                foreach (XAttribute a in reference.Attributes().Where(a => a.Name == "ListID" || a.Name == "TxnID" || a.Name == "FullName"))
                {
                    string key = a.Name == "FullName" ? "Name" : a.Name.LocalName;
                    // An account is also named by its number.
                    if (!Entries(company, lists).Any(e => (string)e.Attribute(key) == a.Value || key == "Name" && lists[0] == "Account" && (string)e.Attribute("AccountNumber") == a.Value))
                        throw new QBStatus(3140, "There is an invalid reference to QuickBooks " + lists[0] + " \"" + a.Value + "\" in the " + list + ".");
                }
            }
            // Ids here are 32 upper-case hex digits taken from a new Guid, whereas QuickBooks
            // issues ListIDs and TxnIDs as two parts joined by a hyphen.
            entry.SetAttributeValue(id, Guid.NewGuid().ToString("N").ToUpperInvariant());
            company.Add(entry);
            return null;
        }

        /// <summary>The set values as attributes, references and other parts as child elements, list items named after their list.</summary>
        static XElement ToXml(string name, object part)
        {
            XElement element = new XElement(name);
            foreach (PropertyInfo p in part.GetType().GetProperties())
            {
                object v = p.GetValue(part, null);
                if (v is IValue)
                {
                    if (((IValue)v).IsSet) element.SetAttributeValue(p.Name, ((IValue)v).Text);
                }
                else if (v is IEnumerable)
                {
                    foreach (object item in (IEnumerable)v) element.Add(ToXml(p.Name.Substring(0, p.Name.Length - "List".Length), item));
                }
                else
                {
                    XElement child = ToXml(p.Name, v);
                    if (child.HasAttributes || child.HasElements) element.Add(child);
                }
            }
            return element;
        }
    }

    public abstract class NameAdd : AddRq
    {
        /// <summary>
        /// A customer or vendor name is checked only against its own list here, while QuickBooks
        /// keeps customer, vendor, employee and other names in one shared list, where a name may be
        /// used only once.
        /// </summary>
        internal NameAdd(string list) : base(list, "ListID", list) { }
        public QBValue<string> Name { get; } = new QBValue<string>();
        public QBValue<bool> IsActive { get; } = new QBValue<bool>();
        public QBValue<string> AccountNumber { get; } = new QBValue<string>();
        public QBValue<string> CompanyName { get; } = new QBValue<string>();
        public QBValue<string> Salutation { get; } = new QBValue<string>();
        public QBValue<string> FirstName { get; } = new QBValue<string>();
        public QBValue<string> LastName { get; } = new QBValue<string>();
        public QBValue<string> Phone { get; } = new QBValue<string>();
        public QBValue<string> Mobile { get; } = new QBValue<string>();
        public QBValue<string> Fax { get; } = new QBValue<string>();
        public QBValue<string> Email { get; } = new QBValue<string>();
        public QBValue<string> Notes { get; } = new QBValue<string>();
    }

    public class ICustomerAdd : NameAdd { public ICustomerAdd() : base("Customer") { } }
    public class IVendorAdd : NameAdd { public IVendorAdd() : base("Vendor") { } }

    public class IAccountAdd : AddRq
    {
        public IAccountAdd() : base("Account", "ListID", "Account") { }
        public QBValue<string> Name { get; } = new QBValue<string>();
        public QBValue<bool> IsActive { get; } = new QBValue<bool>();
        public QBValue<ENAccountType> AccountType { get; } = new QBValue<ENAccountType>();
        public QBValue<string> AccountNumber { get; } = new QBValue<string>();
    }

    public class IItemSalesTaxAdd : AddRq
    {
        public IItemSalesTaxAdd() : base("ItemSalesTax", "ListID", "ItemSalesTax", "ItemSalesTaxGroup") { }
        public QBValue<string> Name { get; } = new QBValue<string>();
        public QBValue<bool> IsActive { get; } = new QBValue<bool>();
        public QBValue<string> ItemDesc { get; } = new QBValue<string>();
        public QBValue<double> TaxRate { get; } = new QBValue<double>();
        public IQBBaseRef TaxVendorRef { get; } = new IQBBaseRef();
    }

    public class IItemSalesTaxGroupAdd : AddRq
    {
        public IItemSalesTaxGroupAdd() : base("ItemSalesTaxGroup", "ListID", "ItemSalesTax", "ItemSalesTaxGroup") { }
        public QBValue<string> Name { get; } = new QBValue<string>();
        public QBValue<bool> IsActive { get; } = new QBValue<bool>();
        public QBList<IQBBaseRef> ItemSalesTaxRefList { get; } = new QBList<IQBBaseRef>();
    }

    public class IInvoiceAdd : AddRq
    {
        public IInvoiceAdd() : base("Invoice", "TxnID") { }
        public IQBBaseRef CustomerRef { get; } = new IQBBaseRef();
        public QBValue<DateTime> TxnDate { get; } = new QBValue<DateTime>();
        public QBValue<string> RefNumber { get; } = new QBValue<string>();
        public IAddress BillAddress { get; } = new IAddress();
        public QBValue<bool> IsPending { get; } = new QBValue<bool>();
        public QBValue<string> PONumber { get; } = new QBValue<string>();
        public IQBBaseRef TermsRef { get; } = new IQBBaseRef();
        public QBValue<DateTime> DueDate { get; } = new QBValue<DateTime>();
        public IQBBaseRef ItemSalesTaxRef { get; } = new IQBBaseRef();
        public QBValue<string> Memo { get; } = new QBValue<string>();
        public IQBBaseRef CustomerSalesTaxCodeRef { get; } = new IQBBaseRef();
        public QBList<IORInvoiceLineAdd> ORInvoiceLineAddList { get; } = new QBList<IORInvoiceLineAdd>();
    }

    public class IORInvoiceLineAdd
    {
        public IInvoiceLineAdd InvoiceLineAdd { get; } = new IInvoiceLineAdd();
    }

    public class IInvoiceLineAdd
    {
        public QBValue<string> Desc { get; } = new QBValue<string>();
        public QBValue<double> Quantity { get; } = new QBValue<double>();
        public QBValue<double> Amount { get; } = new QBValue<double>();
        public IQBBaseRef SalesTaxCodeRef { get; } = new IQBBaseRef();
        public IQBBaseRef OverrideItemAccountRef { get; } = new IQBBaseRef();
    }

    public class IBillAdd : AddRq
    {
        public IBillAdd() : base("Bill", "TxnID") { }
        public IQBBaseRef VendorRef { get; } = new IQBBaseRef();
        public QBValue<DateTime> TxnDate { get; } = new QBValue<DateTime>();
        public QBValue<DateTime> DueDate { get; } = new QBValue<DateTime>();
        public QBValue<string> RefNumber { get; } = new QBValue<string>();
        public IQBBaseRef TermsRef { get; } = new IQBBaseRef();
        public QBValue<string> Memo { get; } = new QBValue<string>();
        public QBList<IORItemLineAdd> ORItemLineAddList { get; } = new QBList<IORItemLineAdd>();
    }

    public class IORItemLineAdd
    {
        public IItemLineAdd ItemLineAdd { get; } = new IItemLineAdd();
    }

    public class IItemLineAdd
    {
        public QBValue<string> Desc { get; } = new QBValue<string>();
        public QBValue<double> Quantity { get; } = new QBValue<double>();
        public QBValue<double> Amount { get; } = new QBValue<double>();
        public IQBBaseRef OverrideItemAccountRef { get; } = new IQBBaseRef();
    }

    public class IReceivePaymentAdd : AddRq
    {
        public IReceivePaymentAdd() : base("ReceivePayment", "TxnID") { }
        public IQBBaseRef CustomerRef { get; } = new IQBBaseRef();
        public QBValue<DateTime> TxnDate { get; } = new QBValue<DateTime>();
        public QBValue<double> TotalAmount { get; } = new QBValue<double>();
        public IQBBaseRef DepositToAccountRef { get; } = new IQBBaseRef();
        public IORApplyPayment ORApplyPayment { get; } = new IORApplyPayment();
    }

    public class IORApplyPayment
    {
        public QBList<IAppliedToTxnAdd> AppliedToTxnAddList { get; } = new QBList<IAppliedToTxnAdd>();
    }

    public class IAppliedToTxnAdd
    {
        public QBValue<string> TxnID { get; } = new QBValue<string>();
        public QBValue<double> PaymentAmount { get; } = new QBValue<double>();
    }

    /// <summary>A query: the entries of the list that match, or status 1 and no Detail when none does.</summary>
    public abstract class QueryRq : Rq
    {
        readonly string list;
        internal QueryRq(string list) { this.list = list; }
        internal virtual bool Matches(XElement entry) { return true; }
        internal abstract object Ret(List<XElement> found);

        internal override object Run(XElement company)
        {
            List<XElement> found = Entries(company, list).Where(Matches).ToList();
            if (found.Count == 0) throw new QBStatus(1, "A query request did not find a matching object in QuickBooks");
            return Ret(found);
        }
    }

    public class IBSTRList
    {
        readonly List<string> items = new List<string>();
        public void Add(string value) { items.Add(value); }
        public int Count { get { return items.Count; } }
        public string GetAt(int index) { return items[index]; }
        internal bool Matches(XElement entry, string attribute) { return items.Count == 0 || items.Contains((string)entry.Attribute(attribute)); }
    }

    public class IORListQuery
    {
        public IBSTRList FullNameList { get; } = new IBSTRList();
    }

    public class IORTxnQuery
    {
        public IBSTRList RefNumberList { get; } = new IBSTRList();
    }

    public class ICustomerQuery : QueryRq
    {
        public ICustomerQuery() : base("Customer") { }
        public IORListQuery ORCustomerListQuery { get; } = new IORListQuery();
        internal override bool Matches(XElement entry) { return ORCustomerListQuery.FullNameList.Matches(entry, "Name"); }
        internal override object Ret(List<XElement> found) { return new ICustomerRetList(found); }
    }

    public class IVendorQuery : QueryRq
    {
        public IVendorQuery() : base("Vendor") { }
        public IORListQuery ORVendorListQuery { get; } = new IORListQuery();
        internal override bool Matches(XElement entry) { return ORVendorListQuery.FullNameList.Matches(entry, "Name"); }
        internal override object Ret(List<XElement> found) { return new IVendorRetList(found); }
    }

    public class IInvoiceQuery : QueryRq
    {
        public IInvoiceQuery() : base("Invoice") { }
        public IORTxnQuery ORInvoiceQuery { get; } = new IORTxnQuery();
        internal override bool Matches(XElement entry) { return ORInvoiceQuery.RefNumberList.Matches(entry, "RefNumber"); }
        internal override object Ret(List<XElement> found) { return new IInvoiceRetList(found); }
    }

    public class IBillQuery : QueryRq
    {
        public IBillQuery() : base("Bill") { }
        public IORTxnQuery ORBillQuery { get; } = new IORTxnQuery();
        internal override bool Matches(XElement entry) { return ORBillQuery.RefNumberList.Matches(entry, "RefNumber"); }
        internal override object Ret(List<XElement> found) { return new IBillRetList(found); }
    }

    public class ITermsQuery : QueryRq
    {
        public ITermsQuery() : base("Terms") { }
        internal override object Ret(List<XElement> found) { return new IORTermsRetList(found); }
    }

    public class IItemSalesTaxGroupQuery : QueryRq
    {
        public IItemSalesTaxGroupQuery() : base("ItemSalesTaxGroup") { }
        internal override object Ret(List<XElement> found) { return new IItemSalesTaxGroupRetList(found); }
    }

    /// <summary>Accounts whose name starts with the filter's name (the one criterion 002 asks for) and whose type is in the list.</summary>
    public class IAccountQuery : QueryRq
    {
        public IAccountQuery() : base("Account") { }
        public IORAccountListQuery ORAccountListQuery { get; } = new IORAccountListQuery();

        internal override bool Matches(XElement entry)
        {
            IAccountListFilter filter = ORAccountListQuery.AccountListFilter;
            // MatchCriterion is never read, so every name filter acts as an ordinal starts-with,
            // whichever criterion the caller sets.
            string name = filter.ORNameFilter.NameFilter.Name.GetValue();
            return (name == null || ((string)entry.Attribute("Name") ?? "").StartsWith(name, StringComparison.Ordinal))
                && (filter.AccountTypeList.Items.Count == 0 || filter.AccountTypeList.Items.Any(t => t.ToString() == (string)entry.Attribute("AccountType")));
        }

        internal override object Ret(List<XElement> found) { return new IAccountRetList(found); }
    }

    public class IORAccountListQuery
    {
        public IAccountListFilter AccountListFilter { get; } = new IAccountListFilter();
    }

    public class IAccountListFilter
    {
        public IORNameFilter ORNameFilter { get; } = new IORNameFilter();
        public IENAccountTypeList AccountTypeList { get; } = new IENAccountTypeList();
    }

    public class IORNameFilter
    {
        public INameFilter NameFilter { get; } = new INameFilter();
    }

    public class INameFilter
    {
        public QBValue<string> Name { get; } = new QBValue<string>();
        public QBValue<ENMatchCriterion> MatchCriterion { get; } = new QBValue<ENMatchCriterion>();
    }

    public class IENAccountTypeList
    {
        internal readonly List<ENAccountType> Items = new List<ENAccountType>();
        public void Add(ENAccountType value) { Items.Add(value); }
    }

    /// <summary>The qbXML versions this stand-in speaks.</summary>
    public class IHostQuery : Rq
    {
        internal override object Run(XElement company) { return new IHostRet(); }
    }

    public class IHostRet
    {
        /// <summary>
        /// The version list is fixed in this stub, where QuickBooks reports the qbXML versions its
        /// own release supports.
        /// </summary>
        internal IHostRet() { foreach (string version in new[] { "1.0", "2.0", "3.0", "4.0", "5.0" }) SupportedQBXMLVersionList.Add(version); }
        public IBSTRList SupportedQBXMLVersionList { get; } = new IBSTRList();
    }

    public class RetList
    {
        protected readonly List<XElement> Found;
        internal RetList(List<XElement> found) { Found = found; }
        public int Count { get { return Found.Count; } }
    }

    public class RetList<T> : RetList
    {
        readonly Func<XElement, T> ret;
        internal RetList(List<XElement> found, Func<XElement, T> ret) : base(found) { this.ret = ret; }
        public T GetAt(int index) { return ret(Found[index]); }
    }

    /// <summary>
    /// Account and bill results give only Count in this stub and have no GetAt, unlike the SDK's
    /// result lists, which return each entry.
    /// </summary>
    public class IAccountRetList : RetList { internal IAccountRetList(List<XElement> found) : base(found) { } }
    public class IBillRetList : RetList { internal IBillRetList(List<XElement> found) : base(found) { } }
    public class ICustomerRetList : RetList<ICustomerRet> { internal ICustomerRetList(List<XElement> found) : base(found, e => new ICustomerRet(e)) { } }
    public class IVendorRetList : RetList<IVendorRet> { internal IVendorRetList(List<XElement> found) : base(found, e => new IVendorRet(e)) { } }
    public class IInvoiceRetList : RetList<IInvoiceRet> { internal IInvoiceRetList(List<XElement> found) : base(found, e => new IInvoiceRet(e)) { } }
    public class IORTermsRetList : RetList<IORTermsRet> { internal IORTermsRetList(List<XElement> found) : base(found, e => new IORTermsRet(e)) { } }
    public class IItemSalesTaxGroupRetList : RetList<IItemSalesTaxGroupRet> { internal IItemSalesTaxGroupRetList(List<XElement> found) : base(found, e => new IItemSalesTaxGroupRet(e)) { } }

    /// <summary>
    /// Each returned entry here carries only one or a few of its fields (ListID and AccountNumber
    /// for a customer), where the SDK's returns carry the entry's full set.
    /// </summary>
    public class ICustomerRet
    {
        internal ICustomerRet(XElement e) { ListID = QBValue<string>.Of(e, "ListID"); AccountNumber = QBValue<string>.Of(e, "AccountNumber"); }
        public QBValue<string> ListID { get; }
        public QBValue<string> AccountNumber { get; }
    }

    public class IVendorRet
    {
        internal IVendorRet(XElement e) { AccountNumber = QBValue<string>.Of(e, "AccountNumber"); }
        public QBValue<string> AccountNumber { get; }
    }

    public class IInvoiceRet
    {
        internal IInvoiceRet(XElement e) { TxnID = QBValue<string>.Of(e, "TxnID"); }
        public QBValue<string> TxnID { get; }
    }

    public class IItemSalesTaxGroupRet
    {
        internal IItemSalesTaxGroupRet(XElement e) { Name = QBValue<string>.Of(e, "Name"); }
        public QBValue<string> Name { get; }
    }

    public class IORTermsRet
    {
        internal IORTermsRet(XElement e) { StandardTermsRet = new IStandardTermsRet(e); }
        public IStandardTermsRet StandardTermsRet { get; }
    }

    public class IStandardTermsRet
    {
        internal IStandardTermsRet(XElement e)
        {
            Name = QBValue<string>.Of(e, "Name");
            StdDueDays = QBValue<int>.Of(e, "StdDueDays");
            StdDiscountDays = QBValue<int>.Of(e, "StdDiscountDays");
            DiscountPct = QBValue<double>.Of(e, "DiscountPct");
        }
        public QBValue<string> Name { get; }
        public QBValue<int> StdDueDays { get; }
        public QBValue<int> StdDiscountDays { get; }
        public QBValue<double> DiscountPct { get; }
    }
}
