// Stand-in for Interop.QBFC5, the interop assembly of the QuickBooks Desktop SDK's QBFC 5.0 COM
// library, and for the running QuickBooks behind it; neither can be had here. It serves the members
// that 002 (rentelin.melbedor.InvoiceExport.Quickbooks) calls. The open company is a plain XML file
// whose path is the setting QBFC_COMPANY_FILE (environment); add requests really add to it, queries
// answer from it, "not found" gives a Nothing Detail. Terms and sales tax codes are set up in the file
// beforehand, as in QuickBooks, e.g.
//   <Company><Terms Name="Net 30" DiscountPct="0" StdDiscountDays="0" StdDueDays="30"/><SalesTaxCode Name="Tax"/></Company>
// The types keep the interface names that 002 declares its variables with.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Runtime.InteropServices;
using System.Xml.Linq;

namespace Interop.QBFC5
{
    public enum ENOpenMode { omDontCare }
    public enum ENRqOnError { roeStop }

    public interface QBSessionManager
    {
        void OpenConnection(string AppID, string AppName);
        void BeginSession(string qbFile, ENOpenMode openMode);
        void EndSession();
        void CloseConnection();
        IMsgSetRequest CreateMsgSetRequest(string Country, short qbXMLMajorVersion, short qbXMLMinorVersion);
        IMsgSetResponse DoRequests(IMsgSetRequest request);
    }

    public class QBSessionManagerClass : QBSessionManager
    {
        bool connected;
        string companyFile;

        public void OpenConnection(string AppID, string AppName) { connected = true; }

        /// <summary>An empty qbFile means the company file that is open: the one the setting names.</summary>
        public void BeginSession(string qbFile, ENOpenMode openMode)
        {
            if (!connected) throw new COMException("The connection has not been opened.");
            string file = string.IsNullOrEmpty(qbFile) ? Environment.GetEnvironmentVariable("QBFC_COMPANY_FILE") : qbFile;
            if (string.IsNullOrEmpty(file) || !File.Exists(file)) throw new COMException("Could not open the company file '" + file + "'.");
            companyFile = file;
        }

        public void EndSession() { companyFile = null; }
        public void CloseConnection() { connected = false; }

        public IMsgSetRequest CreateMsgSetRequest(string Country, short qbXMLMajorVersion, short qbXMLMinorVersion) { return new IMsgSetRequest(); }

        /// <summary>Runs the requests in order on the company file and saves what they added; the first error stops the
        /// set (roeStop, the one mode 002 asks for).</summary>
        public IMsgSetResponse DoRequests(IMsgSetRequest request)
        {
            if (companyFile == null) throw new COMException("No session has been begun.");
            XDocument company = XDocument.Load(companyFile);
            IMsgSetResponse response = new IMsgSetResponse();
            foreach (Rq rq in request.Requests)
            {
                try
                {
                    object detail = rq.Run(company.Root);
                    response.ResponseList.Add(new IResponse(0, "Status OK", detail));
                }
                catch (QBStatus status)
                {
                    response.ResponseList.Add(new IResponse(status.Code, status.Message, null));
                    if (status.Code >= 3000) break;
                }
            }
            if (request.Requests.Any(rq => rq is AddRq)) company.Save(companyFile);
            return response;
        }
    }

    public class IAttributes
    {
        public ENRqOnError OnError { get; set; }
    }

    public class IMsgSetRequest
    {
        internal readonly List<Rq> Requests = new List<Rq>();
        public IAttributes Attributes { get; } = new IAttributes();

        T Append<T>(T rq) where T : Rq { Requests.Add(rq); return rq; }

        public ICustomerAdd AppendCustomerAddRq() { return Append(new ICustomerAdd()); }
        public IVendorAdd AppendVendorAddRq() { return Append(new IVendorAdd()); }
        public IAccountAdd AppendAccountAddRq() { return Append(new IAccountAdd()); }
        public IItemSalesTaxAdd AppendItemSalesTaxAddRq() { return Append(new IItemSalesTaxAdd()); }
        public IItemSalesTaxGroupAdd AppendItemSalesTaxGroupAddRq() { return Append(new IItemSalesTaxGroupAdd()); }
        public IInvoiceAdd AppendInvoiceAddRq() { return Append(new IInvoiceAdd()); }
        public IBillAdd AppendBillAddRq() { return Append(new IBillAdd()); }
        public IReceivePaymentAdd AppendReceivePaymentAddRq() { return Append(new IReceivePaymentAdd()); }
        public ICustomerQuery AppendCustomerQueryRq() { return Append(new ICustomerQuery()); }
        public IVendorQuery AppendVendorQueryRq() { return Append(new IVendorQuery()); }
        public IInvoiceQuery AppendInvoiceQueryRq() { return Append(new IInvoiceQuery()); }
        public IBillQuery AppendBillQueryRq() { return Append(new IBillQuery()); }
        public ITermsQuery AppendTermsQueryRq() { return Append(new ITermsQuery()); }
        public IAccountQuery AppendAccountQueryRq() { return Append(new IAccountQuery()); }
        public IItemSalesTaxGroupQuery AppendItemSalesTaxGroupQueryRq() { return Append(new IItemSalesTaxGroupQuery()); }
        public IHostQuery AppendHostQueryRq() { return Append(new IHostQuery()); }
    }

    public class IMsgSetResponse
    {
        public IResponseList ResponseList { get; } = new IResponseList();
    }

    public class IResponseList
    {
        readonly List<IResponse> items = new List<IResponse>();
        internal void Add(IResponse response) { items.Add(response); }
        public int Count { get { return items.Count; } }
        public IResponse GetAt(int index) { return items[index]; }
    }

    public class IResponse
    {
        internal IResponse(int code, string message, object detail) { StatusCode = code; StatusMessage = message; Detail = detail; }
        public int StatusCode { get; }
        public string StatusMessage { get; }
        public object Detail { get; }
    }

    /// <summary>A status other than OK: 1 a query found nothing, 3000 and up an error that stops the set.</summary>
    class QBStatus : Exception
    {
        public readonly int Code;
        public QBStatus(int code, string message) : base(message) { Code = code; }
    }

    /// <summary>One request of a message set, run on the company's root element.</summary>
    public abstract class Rq
    {
        internal abstract object Run(XElement company);

        /// <summary>The company's entries of the given lists (element names).</summary>
        internal static IEnumerable<XElement> Entries(XElement company, params string[] lists)
        {
            return company.Elements().Where(e => lists.Contains(e.Name.LocalName));
        }
    }
}
