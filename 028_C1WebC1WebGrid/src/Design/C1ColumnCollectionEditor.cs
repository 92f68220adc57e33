/*
 * Makes the grid's column collection editable through a modal button that opens the grid's
 * property builder on page index 1, instead of a standard collection editor.
 */
using System;
using System.Drawing.Design;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.Windows.Forms;

namespace C1.Web.C1WebGrid.Design{
    internal class C1ColumnCollectionEditor : UITypeEditor
    {
        public override UITypeEditorEditStyle GetEditStyle(ITypeDescriptorContext context)
        {
            if (context != null && context.Instance != null)
            {
                return UITypeEditorEditStyle.Modal;
            }

            return base.GetEditStyle(context);
        }

        public override object EditValue(ITypeDescriptorContext context, IServiceProvider provider, object value)
        {
            // Without an instance or provider, or for a non-C1ColumnCollection value, nothing
            // opens. A new designer is initialized on the owning grid only to open the builder,
            // and the same collection object is returned.
            if(context != null && context.Instance != null && provider != null)
            {
                if(!(value is C1ColumnCollection))
                    return value;

                C1WebGrid grid = (value as C1ColumnCollection).GridOwner;
                C1WebGridDesigner designer = new C1WebGridDesigner();
                designer.Initialize(grid);
                designer.OpenPropertyBuilder(1);
            }

            return value;
        }
    }
}
