using System.Collections;
using System.ComponentModel;
using System.Web.UI;

namespace C1.Web.C1WebGrid.Data
{
    /// <summary>
    /// Reads the fields of a data source (a typed list such as a DataView, a list source such as a
    /// DataSet, or any enumerable) and hands each one to an IDataBindable.
    /// </summary>
    internal class PagedDataSourceAdapter
    {
        private PropertyDescriptorCollection _properties;

        public void Bind(IEnumerable dataSource, string dataMember)
        {
            _properties = null;
            object source = dataSource;
            IListSource listSource = source as IListSource;
            if (listSource != null)
            {
                IList list = listSource.GetList();
                // A list of lists (a DataSet's tables) is entered through the named member, or
                // the first one.
                if (listSource.ContainsListCollection && list is ITypedList)
                {
                    PropertyDescriptorCollection members = ((ITypedList)list).GetItemProperties(null);
                    PropertyDescriptor member = string.IsNullOrEmpty(dataMember) ? (members.Count > 0 ? members[0] : null) : members.Find(dataMember, true);
                    source = (member != null && list.Count > 0) ? member.GetValue(list[0]) : null;
                }
                else
                {
                    source = list;
                }
            }
            if (source is ITypedList)
            {
                _properties = ((ITypedList)source).GetItemProperties(null);
            }
            else if (source is IEnumerable)
            {
                foreach (object item in (IEnumerable)source)
                {
                    _properties = TypeDescriptor.GetProperties(item);
                    break;
                }
            }
        }

        public void VisitProperties(IDataBindable target)
        {
            if (_properties == null)
            {
                return;
            }
            foreach (PropertyDescriptor property in _properties)
            {
                target.Bind(new DataItemProperty(property));
            }
        }
    }
}
