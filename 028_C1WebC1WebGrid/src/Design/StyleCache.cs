/*
 * Holds a working copy of the style of one of three owners (a table item style, a grid column or
 * the whole grid) and writes it back on request. The constructor fills Style from Source, Reset
 * returns the copy to defaults, and Apply copies it onto Source; edits made to Style reach the
 * owner only when Apply runs. For a column only its width is carried, starting from the grid's
 * default column width. The nested converters limit which properties of the copy a property grid
 * shows.
 */
namespace C1.Web.C1WebGrid.Design
{
    using C1.Web.C1WebGrid;
    using System;
    using System.Collections.Generic;
    using System.ComponentModel;
    using System.ComponentModel.Design;
    using System.Web.UI.Design;
    using System.Web.UI.WebControls;

    internal class StyleCache
    {
        /// <summary>
        /// The live owner; Apply writes into it, so it must stay the object the cache was made
        /// from.
        /// </summary>
        internal object Source;
        /// <summary>
        /// The detached copy; its runtime type depends on the kind of Source and is fixed by the
        /// constructor.
        /// </summary>
        internal Style Style;

        internal StyleCache(object source)
        {
            this.Source = source;
            // The table item style test comes first, so any source that is a TableItemStyle, pager
            // styles included, gets a plain copy rather than falling through to the column or grid
            // branches.
            TableItemStyle tableItemStyle = this.Source as TableItemStyle;
            if (tableItemStyle != null)
            {
                this.Style = new PlainTableItemStyle();
                this.Style.CopyFrom(tableItemStyle);
            }
            else
            {
                C1BaseColumn column = source as C1BaseColumn;
                if (column != null)
                {
                    this.Style = new ColumnWidthStyle(column);
                    // An empty item width keeps the default from the ColumnWidthStyle constructor;
                    // for example, a default of 100px and no width set gives a copy width of
                    // 100px.
                    if (!column.ItemStyle.Width.IsEmpty)
                    {
                        this.Style.Width = column.ItemStyle.Width;
                    }
                }
                else
                {
                    C1WebGrid grid = this.Source as C1WebGrid;
                    if (grid != null)
                    {
                        this.Style = new GridControlStyle(grid);
                        this.Style.CopyFrom(grid.ControlStyle);
                    }
                }
            }
            // Any other source type leaves Style null and is refused here.
            if (this.Style == null)
            {
                throw new Exception("StyleCache needs a TableItemStyle or C1WebGrid initializer");
            }
        }

        internal void Apply()
        {
            TableItemStyle tableItemStyle = this.Source as TableItemStyle;
            if (tableItemStyle != null)
            {
                // A pager style is cleared with ResetStyleBase instead of Reset before the copy is
                // written in.
                C1PagerStyle pagerStyle = tableItemStyle as C1PagerStyle;
                if (pagerStyle != null)
                {
                    pagerStyle.ResetStyleBase();
                }
                else
                {
                    // Clearing first matters because CopyFrom only carries values that are set in
                    // the copy; without it, a value removed in the copy would survive on the
                    // owner.
                    tableItemStyle.Reset();
                }
                tableItemStyle.CopyFrom(this.Style);
                return;
            }
            C1BaseColumn column = this.Source as C1BaseColumn;
            if (column != null)
            {
                // A width equal to the grid default is stored as Unit.Empty, so the column keeps
                // following the default instead of pinning it; with a default of 100px, a copy
                // width of 100px clears the column width and 120px is stored as is.
                if (column.GridOwner.DefaultColumnWidth.Equals(this.Style.Width))
                {
                    column.ItemStyle.Width = Unit.Empty;
                }
                else
                {
                    column.ItemStyle.Width = this.Style.Width;
                }
            }
            else
            {
                C1WebGrid grid = this.Source as C1WebGrid;
                if (grid != null)
                {
                    // Same clear-then-copy order as for table item styles, so removed values do
                    // not linger on the grid.
                    grid.ControlStyle.Reset();
                    grid.ControlStyle.CopyFrom(this.Style);
                }
            }
        }

        internal void Reset()
        {
            this.Style.Reset();
            if (this.Source is C1WebGrid)
            {
                // The cast holds because a grid source always gets a GridControlStyle, which
                // derives from TableStyle; after the reset the copy gets cell spacing 0 and
                // gridlines on both axes.
                TableStyle tableStyle = (TableStyle) this.Style;
                tableStyle.CellSpacing = 0;
                tableStyle.GridLines = GridLines.Both;
                return;
            }
            C1BaseColumn column = this.Source as C1BaseColumn;
            if (column != null)
            {
                // Resetting a column copy means going back to the grid default, which Apply then
                // turns into an empty item width.
                this.Style.Width = column.GridOwner.DefaultColumnWidth;
            }
        }

        private class GridControlStyle : TableStyle
        {
            private C1WebGrid grid;

            public GridControlStyle(C1WebGrid grid)
            {
                this.grid = grid;
            }

            public override string BackImageUrl
            {
                get
                {
                    return base.BackImageUrl;
                }
                set
                {
                    base.BackImageUrl = value;
                }
            }

            public override int CellSpacing
            {
                get
                {
                    return base.CellSpacing;
                }
                set
                {
                    base.CellSpacing = value;
                }
            }

            public override GridLines GridLines
            {
                get
                {
                    return base.GridLines;
                }
                set
                {
                    base.GridLines = value;
                }
            }

            private class GridImageUrlEditor : ImageUrlEditor
            {
                public override object EditValue(ITypeDescriptorContext context, IServiceProvider provider, object value)
                {
                    // Takes the grid from the style being edited and hands the base editor the
                    // grid's designer, found through the designer host of the grid's site, as its
                    // service provider.
                    C1WebGrid grid = ((GridControlStyle) context.Instance).grid;
                    IDesignerHost host = (IDesignerHost) grid.Site.GetService(typeof(IDesignerHost));
                    return base.EditValue(context, (IServiceProvider) host.GetDesigner(grid), value);
                }
            }
        }

        [TypeConverter(typeof(PlainTableItemStyle.WidthHeightHiddenConverter))]
        private class PlainTableItemStyle : TableItemStyle
        {
            private class WidthHeightHiddenConverter : TypeConverter
            {
                public override bool GetPropertiesSupported(ITypeDescriptorContext context)
                {
                    return true;
                }

                public override PropertyDescriptorCollection GetProperties(ITypeDescriptorContext context, object value, Attribute[] attributes)
                {
                    // Builds the property list the property grid shows for a plain table item
                    // style: every property of the value except Width and Height.
                    PropertyDescriptorCollection properties = TypeDescriptor.GetProperties(value, attributes, true);
                    List<PropertyDescriptor> visible = new List<PropertyDescriptor>();
                    for (int i = 0; i < properties.Count; i++)
                    {
                        PropertyDescriptor property = properties[i];
                        if ((property.Name != "Width") && (property.Name != "Height"))
                        {
                            visible.Add(property);
                        }
                    }
                    return new PropertyDescriptorCollection(visible.ToArray(), true);
                }
            }
        }

        [TypeConverter(typeof(ColumnWidthStyle.ColumnWidthConverter))]
        private class ColumnWidthStyle : Style
        {
            public ColumnWidthStyle(C1BaseColumn column)
            {
                this.Width = column.GridOwner.DefaultColumnWidth;
            }

            private class ColumnWidthConverter : TypeConverter
            {
                public override bool GetPropertiesSupported(ITypeDescriptorContext context)
                {
                    return true;
                }

                public override PropertyDescriptorCollection GetProperties(ITypeDescriptorContext context, object value, Attribute[] attributes)
                {
                    PropertyDescriptorCollection properties = TypeDescriptor.GetProperties(value, attributes, true);
                    PropertyDescriptor[] visible = new PropertyDescriptor[1];
                    // Only Width is offered for a column copy; the lookup is case-sensitive, and
                    // if no Width property is found the single slot holds null.
                    visible[0] = properties.Find("Width", false);
                    return new PropertyDescriptorCollection(visible, true);
                }
            }
        }
    }
}
