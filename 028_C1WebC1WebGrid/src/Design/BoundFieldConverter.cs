/*
 * Offers the data field names of the grid's current designer schema as a list of suggestions for a
 * bound column's field property, while still accepting free text. GetStandardValues walks from the
 * edited column to its owning grid, then through the designer host to that grid's designer, and
 * reads its CurrentSchema. The resulting collection is kept in static fields shared by every
 * instance and rebuilt only when the list of names changes.
 */
using System;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.Collections;

using C1.Web.C1WebGrid.Design;

namespace C1.Web.C1WebGrid.Design{
    internal class BoundFieldConverter : StringConverter
    {
        public override System.Boolean GetStandardValuesSupported(ITypeDescriptorContext ctx)
        {
            return true;
        }

        public override System.Boolean GetStandardValuesExclusive(ITypeDescriptorContext ctx)
        {
            // Not exclusive, so a field name absent from the schema can still be typed.
            return false;
        }

        private static string[] _names;
        // store the standard values so the collection doesn't have to be re-created
        private static StandardValuesCollection _values;

        public override StandardValuesCollection GetStandardValues(ITypeDescriptorContext ctx)
        {
            // find current C1WebGrid
            C1WebGrid grid = null;
            if (ctx != null)
            {
                C1BaseColumn column = ctx.Instance as C1BaseColumn;
                if(column != null)
                {
                    grid = column.GridOwner;
                }
            }

            // Without a column owned by a grid, as when the context is null, the base
            // StringConverter result is returned instead.
            if(grid == null)
            {
                return base.GetStandardValues(ctx);
            }

            IDesignerHost host = (IDesignerHost)grid.Site.GetService(typeof(IDesignerHost));
            C1WebGridDesigner designer = (C1WebGridDesigner)host.GetDesigner(grid);

            C1ColumnCollection schema = designer.CurrentSchema;
            ArrayList fields = new ArrayList();
        
            if (schema != null)
            {
                // Each schema entry is read as a C1BoundColumn and contributes its DataField, in
                // schema order.
                foreach (C1BoundColumn column in schema)
                {
                    fields.Add(column.DataField);
                }
            }

            string[] names = (string[])fields.ToArray(typeof(string));

            // check to see if we should create a new StandardValuesCollection
            if (!ArraysEqual(_names,names))
            {
                _names = names;
                _values = new StandardValuesCollection(_names);
            }
            return _values;
        }

        /// <summary>
        /// Compares element by element with ordinal string equality; two nulls are equal and one
        /// null is not. Order matters: {"a","b"} against {"b","a"} returns false and forces a new
        /// collection.
        /// </summary>
        internal static bool ArraysEqual(string[] arr1, string[] arr2)
        {
            
            if (arr1 == null)
                return arr2 == null;
            if (arr2 == null)
                return arr1 == null;
            if (arr1.Length != arr2.Length)
                return false;
            
            for (int i=0;i<arr1.Length;i++)
                if (arr1[i] != arr2[i])
                    return false;

            return true;
        }
    }
}
