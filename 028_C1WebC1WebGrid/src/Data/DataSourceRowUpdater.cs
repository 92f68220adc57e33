using System.Collections;
using System.ComponentModel;

namespace C1.Web.C1WebGrid.Data
{
    /// <summary>
    /// Finds the row of a list whose key fields hold a given data key.
    /// </summary>
    internal class DataSourceRowUpdater
    {
        private IList _list;
        private int _rowIndex = -1;

        public DataSourceRowUpdater(IList list)
        {
            _list = list;
        }

        /// <summary>
        /// The key is the field's value for one field and an object[] of values for several.
        /// </summary>
        public bool FindRow(string[] fields, object key)
        {
            _rowIndex = -1;
            for (int i = 0; i < _list.Count; i++)
            {
                if (object.Equals(DataFieldHelper.GetKey(_list[i], fields), key) ||
                    (key is object[] && DataFieldHelper.KeysEqual((object[])key, DataFieldHelper.GetKey(_list[i], fields) as object[])))
                {
                    _rowIndex = i;
                    return true;
                }
            }
            return false;
        }

        public int GetRowIndex()
        {
            return _rowIndex;
        }

        public bool FindRow(object row)
        {
            _rowIndex = _list.IndexOf(row);
            return _rowIndex >= 0;
        }

        /// <summary>
        /// Writes the values into the found row; text is converted to the field's type, and null
        /// is written as DBNull where the row is a DataRowView.
        /// </summary>
        public int UpdateRow(IDictionary values)
        {
            object row = _list[_rowIndex];
            PropertyDescriptorCollection props = TypeDescriptor.GetProperties(row);
            IEditableObject editable = row as IEditableObject;
            if (editable != null)
                editable.BeginEdit();
            foreach (DictionaryEntry entry in values)
            {
                PropertyDescriptor prop = props.Find((string)entry.Key, true);
                if (prop == null || prop.IsReadOnly)
                    continue;
                object value = entry.Value;
                if (value == null || value == System.DBNull.Value)
                    value = (row is System.Data.DataRowView) ? System.DBNull.Value : null;
                else if (value is string && prop.PropertyType != typeof(string))
                    value = prop.Converter.ConvertFromString((string)value);
                prop.SetValue(row, value);
            }
            if (editable != null)
                editable.EndEdit();
            return 1;
        }

        public int DeleteRow()
        {
            _list.RemoveAt(_rowIndex);
            return 1;
        }
    }

    internal static class DataFieldHelper
    {
        /// <summary>
        /// "Id, Name" or "Id;Name" gives { "Id", "Name" }; an empty string gives no fields.
        /// </summary>
        public static string[] SplitFieldNames(string fields)
        {
            return (fields ?? string.Empty).Replace(" ", "").Split(new char[] { ',', ';' }, System.StringSplitOptions.RemoveEmptyEntries);
        }

        internal static object GetKey(object item, string[] fields)
        {
            PropertyDescriptorCollection props = TypeDescriptor.GetProperties(item);
            if (fields.Length == 1)
            {
                return props.Find(fields[0], true).GetValue(item);
            }
            object[] values = new object[fields.Length];
            for (int i = 0; i < fields.Length; i++)
            {
                values[i] = props.Find(fields[i], true).GetValue(item);
            }
            return values;
        }

        internal static bool KeysEqual(object[] a, object[] b)
        {
            if (b == null || a.Length != b.Length)
            {
                return false;
            }
            for (int i = 0; i < a.Length; i++)
            {
                if (!object.Equals(a[i], b[i]))
                {
                    return false;
                }
            }
            return true;
        }
    }
}
