/*
 * Declares an internal interface for binding to a DataItemProperty and the four-value enumeration
 * DataSourceKind.
 */
using System.Data.Common;

namespace C1.Web.C1WebGrid.Data
{
    internal interface IDataBindable
    {
        void Bind(DataItemProperty property);
    }

    internal enum DataSourceKind
    {
        First = 0,
        Second = 1,
        Third = 2,
        Fourth = 3
    }
}
