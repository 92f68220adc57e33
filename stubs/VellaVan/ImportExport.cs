// Stand-in for the accounting program's Import and Export objects (VellaVan's ImportClass and
// ExportClass): a company's lists are PAW XML files in its folder; Import takes the records of a PAW
// XML file into them, Export writes the asked-for fields of every record as delimited lines.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Runtime.InteropServices;
using System.Xml;
using VellaVan;

namespace VellaVanServer
{
    /// <summary>One list of a company: its file, its record element, the key and the exported fields by number.</summary>
    class CompanyList
    {
        /// <summary>
        /// Each import or export object maps to one XML file in the company folder, with its root
        /// and record element names, its key element and the field names an Exporter may ask for by
        /// index; an object missing from the table throws a COMException. Importer reads only XML
        /// files and Exporter writes only CSV. The header, filter, sort and file-exists settings
        /// throw NotImplementedException, while the import field list and the duplicate-warning
        /// flag are ignored, so a repeated key always refuses the import. A missing list file loads
        /// as an empty root, and Import saves only after every record has passed, so a refused file
        /// leaves the list unchanged.
        /// </summary>
        public string File, Root, Record, Key;
        public string[] Fields;

        static readonly Dictionary<PeachwIEObj, string[]> lists = new Dictionary<PeachwIEObj, string[]>
        {
            { PeachwIEObj.peachwIEObjCustomerList, new[] { "PAW_Customers", "PAW_Customer", "ID", "ID" } },
            { PeachwIEObj.peachwIEObjSalesJournal, new[] { "PAW_Invoices", "PAW_Invoice", "Invoice_Number" } },
            { PeachwIEObj.peachwIEObjCashReceiptsJournal, new[] { "PAW_Receipts", "PAW_Receipt", "Reference" } },
            { PeachwIEObj.peachwIEObjChartOfAccounts, new[] { "PAW_Accounts", "PAW_Account", "ID", "ID", "Description", "Type" } },
            { PeachwIEObj.peachwIEObjEmployeeList, new[] { "PAW_Employees", "PAW_Employee", "ID", "ID" } },
            { PeachwIEObj.peachwIEObjSalesTaxCodes, new[] { "PAW_Sales_Taxes", "PAW_Sales_Tax", "ID", "ID" } },
        };

        public static CompanyList Of(string folder, PeachwIEObj obj)
        {
            if (!lists.TryGetValue(obj, out string[] l)) throw new COMException("The list " + obj + " is not kept here.", unchecked((int)0x80070057));
            return new CompanyList { File = Path.Combine(folder, l[0] + ".xml"), Root = l[0], Record = l[1], Key = l[2], Fields = l.Skip(3).ToArray() };
        }

        public XmlDocument Load()
        {
            XmlDocument doc = new XmlDocument();
            if (System.IO.File.Exists(File)) doc.Load(File);
            else doc.AppendChild(doc.CreateElement(Root));
            return doc;
        }

        public IEnumerable<XmlElement> Records(XmlDocument doc) => doc.DocumentElement.ChildNodes.OfType<XmlElement>().Where(e => e.LocalName == Record);
    }

    [ComVisible(true), ClassInterface(ClassInterfaceType.None)]
    public class Importer : Import
    {
        readonly CompanyList list;
        PeachwIEFileType fileType;
        string fileName;

        internal Importer(CompanyList list) { this.list = list; }

        // An XML record names its fields itself, so the field list is not needed to read it.
        public void AddToImportFieldList(short shFieldId) { }
        public void ClearImportFieldList() { }
        public void SetWarnBeforeImportingDuplicates(int bWarn) { }
        public void SetFileIncludesHeadersFlag(int bIncludeHeaders) => throw new NotImplementedException();
        public void SetFileType(PeachwIEFileType eFileType) => fileType = eFileType;
        public void SetFilename(string bstrFilename) => fileName = bstrFilename;
        public void ImportAndReturnGUIDs(out Array GUIDs) => throw new NotImplementedException();

        /// <summary>
        /// Takes every record of the file into the list, or none: a record of another kind, a key already
        /// used, or a customer the company does not know refuse the whole file.
        /// </summary>
        public void Import()
        {
            if (fileType != PeachwIEFileType.peachwIEFileTypeXML) throw new COMException("Only XML files are imported.", unchecked((int)0x80070057));
            XmlDocument given = new XmlDocument();
            using (Stream s = File.OpenRead(fileName)) given.Load(s);
            XmlDocument data = list.Load();
            HashSet<string> keys = new HashSet<string>(list.Records(data).Select(r => r[list.Key]?.InnerText));
            HashSet<string> customers = null;
            foreach (XmlElement record in given.DocumentElement.ChildNodes.OfType<XmlElement>())
            {
                if (record.LocalName != list.Record) throw new COMException("The file holds a " + record.LocalName + ", not a " + list.Record + ".", unchecked((int)0x80004005));
                string key = record[list.Key]?.InnerText ?? "";
                if (!keys.Add(key)) throw new COMException("WARNING! The reference number " + key + " has already been used.", unchecked((int)0x80004005));
                if (record["Customer_ID"] != null)
                {
                    if (customers == null)
                    {
                        CompanyList c = CompanyList.Of(Path.GetDirectoryName(list.File), PeachwIEObj.peachwIEObjCustomerList);
                        customers = new HashSet<string>(c.Records(c.Load()).Select(e => e["ID"]?.InnerText));
                    }
                    if (!customers.Contains(record["Customer_ID"].InnerText)) throw new COMException("The customer " + record["Customer_ID"].InnerText + " does not exist.", unchecked((int)0x80004005));
                }
                data.DocumentElement.AppendChild(data.ImportNode(record, true));
            }
            data.Save(list.File);
        }
    }

    [ComVisible(true), ClassInterface(ClassInterfaceType.None)]
    public class Exporter : Export
    {
        readonly CompanyList list;
        readonly List<short> fields = new List<short>();
        PeachwIEFileType fileType;
        string fileName;

        internal Exporter(CompanyList list) { this.list = list; }

        public void AddToExportFieldList(short shFieldId)
        {
            if (shFieldId < 0 || shFieldId >= list.Fields.Length) throw new COMException("Field " + shFieldId + " is not exported from " + list.Root + ".", unchecked((int)0x80070057));
            fields.Add(shFieldId);
        }
        public void ClearExportFieldList() => fields.Clear();
        public void SetFileType(PeachwIEFileType eFileType) => fileType = eFileType;
        public void SetFilename(string bstrFilename) => fileName = bstrFilename;
        public void SetFileExistsOption(peachwExpFileExistsOpt eOpt) => throw new NotImplementedException();
        public void SetIncludeHeadersFlag(int bIncludeHeaders) => throw new NotImplementedException();
        public void SetAccountFilterValue(string bstrAccountId) => throw new NotImplementedException();
        public void SetDateFilterValue(PeachwIEDateFilterOperation eFilterOperation, DateTime vtFrom, DateTime vtTo) => throw new NotImplementedException();
        public void SetFilterValue(short shFilterId, PeachwIEFilterOperation eFilterOperation, string bstrFrom, string vtTo) => throw new NotImplementedException();
        public void SetSortField(short shSortFieldId) => throw new NotImplementedException();

        /// <summary>One line per record, the fields in the order asked for, comma-separated (quoted where needed).</summary>
        public void Export()
        {
            if (fileType != PeachwIEFileType.peachwIEFileTypeCSV) throw new COMException("Only delimited files are exported.", unchecked((int)0x80070057));
            IEnumerable<string> lines = list.Records(list.Load()).Select(r => string.Join(",", fields.Select(f => Delimited(r[list.Fields[f]]?.InnerText ?? ""))));
            File.WriteAllLines(fileName, lines);
        }

        static string Delimited(string value) => value.IndexOfAny(new[] { ',', '"', '\n' }) < 0 ? value : "\"" + value.Replace("\"", "\"\"") + "\"";
    }
}
