/*
 * Edits a template column's update bindings through BindingsEditorForm instead of the standard
 * collection editor UI. It offers the data field names of the grid designer's current schema as
 * choices. It requires a column owned by a grid and having an EditItemTemplate, and throws a
 * localized exception otherwise.
 */
using System;
using System.Windows.Forms;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.Windows.Forms.Design;
using System.Web.UI;
using System.Drawing.Design;
using System.Collections.Specialized;

using C1.Web.C1WebGrid.Data;
using C1.Util.Localization;

namespace C1.Web.C1WebGrid.Design
{
    internal class UpdateBindingsEditor : CollectionEditor
    {
        public UpdateBindingsEditor()
            : base(typeof(UpdateBindingCollection))
        {
        }

        public override object EditValue(ITypeDescriptorContext context, IServiceProvider provider, object value)
        {
            C1WebGrid grid = null;
            C1TemplateColumn column = context.Instance as C1TemplateColumn;
            if (column != null)
            {
                grid = column.GridOwner;
            }
            // The EditItemTemplate is passed to the dialog, so editing is refused before any UI
            // opens when it is missing or the column has no owning grid.
            if (grid == null || column == null || column.EditItemTemplate == null)
            {
                throw new Exception(LocalizationHelper.GetLocalizedString("You must define an EditItemTemplate first"));
            }

            IDesignerHost host = (IDesignerHost)grid.Site.GetService(typeof(IDesignerHost));
            C1WebGridDesigner designer = (C1WebGridDesigner)host.GetDesigner(grid);

            C1ColumnCollection schema = designer.CurrentSchema;
            StringCollection names = new StringCollection();

            if (schema != null)
            {
                // Each schema entry is read as a C1BoundColumn and contributes its DataField, in
                // schema order.
                foreach (C1BoundColumn schemaColumn in schema)
                {
                    names.Add(schemaColumn.DataField);
                }
            }

            // Confirmed changes are reported here only when no builder dialog is open; inside the
            // builder they mark its current page changed instead.
            if (BindingsEditorForm.EditBindings(typeof(GridUpdateBindingCollection), column.UpdateBindings, names, column.EditItemTemplate) && !designer.MarkBuilderPageChanged())
            {
                context.OnComponentChanged();
            }

            // The column's own UpdateBindings is returned whether or not the dialog was confirmed.
            return column.UpdateBindings;
        }
    }
}
