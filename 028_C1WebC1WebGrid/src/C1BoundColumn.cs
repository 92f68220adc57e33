/*
 * Column that shows one field of each data row as text, or as a text box in edit rows, and reads
 * edited values back. InitializeCell hooks OnDataBindField to the cell or text box. At binding
 * time the value is taken from the attached DataItemProperty, from the property named by
 * DataField, or from the whole data item. It is then formatted with DataFormatString, mapped
 * through ValueList and written out. Raw unformatted strings are cached in RawValues by item
 * index, and getRawValues decides whether that cache goes into saved view state. GetCellValues
 * reverses the cell encoding to collect values.
 */
namespace C1.Web.C1WebGrid
{
	using System;
	using System.Web;
	using System.Web.UI.WebControls;
	using System.Web.UI;
	using System.ComponentModel;
	using System.Collections;
	using System.Collections.Generic;
	using System.Xml.Serialization;
	using System.ComponentModel.Design;
	using C1.Web.C1WebGrid.Design;
	using System.Web.UI.Design;
    using C1.Util.Localization;

	public class C1BoundColumn : C1Column
	{
		#region member variables

        /// <summary>
        /// Optional lookup from formatted display text to replacement text, applied in
        /// OnDataBindField after formatting. It lives only in this field and is not written to view
        /// state.
        /// </summary>
        IDictionary iValueList;
        /// <summary>
        /// When this is set, OnDataBindField reads values through it instead of looking up
        /// DataField by name.
        /// </summary>
        private C1.Web.C1WebGrid.Data.DataItemProperty attachedColumn;
		#endregion

		#region constructors

		public C1BoundColumn() : base()
		{
		}

		internal C1BoundColumn(C1BoundColumn col) : base(col)
		{
			this.DataField				= col.DataField;
			this.DataFormatString		= col.DataFormatString;
			this.ReadOnly				= col.ReadOnly;
		}

        /// <summary>
        /// Builds a column for a discovered data property. The property's name becomes both the
        /// header and DataField, and ColumnInfo is attached so that binding skips the name lookup.
        /// </summary>
        internal C1BoundColumn(C1.Web.C1WebGrid.Data.DataItemProperty col)
            : this()
        {
            this.ColumnInfo = col;
            this.HeaderText = col.GetName();
            this.DataField = col.GetName();
        }
        internal override C1BaseColumn Clone() 
        {
            return new C1BoundColumn(this);
        }

		#endregion

		#region internal properties

        internal C1.Web.C1WebGrid.Data.DataItemProperty ColumnInfo
        {
            get
            {
                return this.attachedColumn;
            }
            set
            {
                this.attachedColumn = value;
            }
        }
        /// <summary>
        /// Hands the raw-value cache to SaveViewState in two cases only: an aggregated column with
        /// a format string, or a grouped column that is hidden. Otherwise it returns null and
        /// nothing extra is saved. &amp;&amp; binds tighter than ||, so for example Aggregate=Sum
        /// with DataFormatString "{0:C}" returns RawValues.
        /// </summary>
        internal override object getRawValues()
		{
			return (this.Aggregate != AggregateEnum.None && this.DataFormatString.Length > 0 ||
				this.Grouped && !this.Visible) ? this.RawValues : null;
		}

        

		#endregion

		#region virtual functions

        /// <summary>
        /// Display rows bind straight onto the cell's Text, and edit rows get a TextBox unless the
        /// column is ReadOnly. Header, footer and any other item types attach no handler.
        /// </summary>
        internal override void InitializeCell(TableCell cell, int columnIndex, C1ListItemType itemType)
        {
            base.InitializeCell(cell, columnIndex, itemType);

            Control boundControl = null;


            switch (itemType)
            {
                case C1ListItemType.AlternatingItem:
                case C1ListItemType.Item:
                case C1ListItemType.SelectedItem:
                    boundControl = cell;
                    break;
                case C1ListItemType.EditItem:
                    if (ReadOnly)
                    {
                        boundControl = cell;
                    }
                    else
                    {
                        TextBox t = new TextBox();

                        cell.Controls.Add(t);

                        // With no DataField the TextBox is still added but never bound, so it
                        // starts empty.
                        if (this.DataField.Length != 0)
                        {
                            boundControl = t;
                        }
                    }
                    break;
            }
            if (boundControl != null)
            {
                boundControl.DataBinding += new EventHandler(this.OnDataBindField);
            }
        }

        private void OnDataBindField(object sender, EventArgs e)
        {
            // The sender's naming container is the grid row, whose DataItem and ItemIndex are used
            // below.
            C1GridItem item = (C1GridItem)((Control)sender).NamingContainer;

            string v;
            if (ColumnInfo != null)
            {
                v = ColumnInfo.GetValue(item.DataItem).ToString();
            }
            else if (this.DataField.Length != 0)
            {
                System.ComponentModel.PropertyDescriptor prop = System.ComponentModel.TypeDescriptor.GetProperties(item.DataItem).Find(this.DataField, true);
                // A missing field throws at run time. In design mode it shows placeholder text
                // instead, so the designer keeps working.
                if (prop == null)
                {
                    if (!DesignMode)
                    {
                        throw new Exception(LocalizationHelper.GetString("DataField Not Found"));
                    }
                    else
                        v = LocalizationHelper.GetString("Databound");
                }
                else
                {
                    object o = prop.GetValue(item.DataItem);
                    // Only the first raw value per row index is cached, before formatting. Design
                    // mode skips caching.
                    if (!DesignMode && !RawValues.ContainsKey(item.ItemIndex))
                        RawValues.Add(item.ItemIndex, (o != null) ? o.ToString() : null);
                    v = this.FormatDataValue(o) ;
                }

            }
            else
            {



                object dataItem = item.DataItem;

                // With no DataField the whole data item is shown. Only the first value for each
                // item index is kept.
                if (!DesignMode && !RawValues.ContainsKey(item.ItemIndex))
                    RawValues.Add(item.ItemIndex, (dataItem != null) ? dataItem.ToString() : null);
                v = this.FormatDataValue(dataItem);


            }

            // The lookup key is the already formatted string v, so a list keyed by "1" matches the
            // value 1 only when no format string changes its text. An unmatched key leaves v
            // unchanged.
            if (this.ValueList != null)
            {
                object mapped = ValueList[v];

                if (mapped != null)
                    v = mapped.ToString();

            }
            if (sender is TableCell)
            {
                // Empty text becomes &nbsp; so the cell still renders; other text is HTML-encoded.
                // GetCellValues undoes both.
                if (v.Length == 0)
                    v = "&nbsp;";
                else
                    v = HttpUtility.HtmlEncode(v);
                ((TableCell)sender).Text = v;
            }
            else
                ((TextBox)sender).Text = v;
        }

        /// <summary>
        /// Adds this column's value to values under the DataField key. An edit TextBox wins.
        /// Otherwise the cell text is used only when includeReadonly is set and the cell is not the
        /// &amp;nbsp; placeholder, and it is HTML-decoded, so "A&amp;amp;B" yields "A&amp;B". An
        /// empty string is stored as null, and an existing key is overwritten.
        /// </summary>
        protected internal override void GetCellValues(TableCell cell, System.Collections.Specialized.IOrderedDictionary values, C1ListItemType itemType, bool includeReadonly)
        {
            base.GetCellValues(cell, values, itemType, includeReadonly);

            if (cell != null)
            {
                string key = this.DataField;
                string value = null;

                if (cell.Controls.Count > 0 && cell.Controls[0] is TextBox)
                {
                    value = ((TextBox)cell.Controls[0]).Text;
                }
                else if (includeReadonly && cell.Text != "&nbsp;")
                {
                    value = HttpUtility.HtmlDecode(cell.Text);
                }

                if (value != null)
                {
                    if (value.Length == 0) value = null;

                    if (values.Contains(key))
                        values[key] = value;
                    else
                        values.Add(key, value);
                }
            }
        }

        /// <summary>
        /// Null and DBNull both give an empty string. An empty DataFormatString uses ToString, and
        /// any other value is used as a composite format, so "{0:N2}" turns 3.5 into "3.50" with
        /// separators from the current culture.
        /// </summary>
        protected virtual string FormatDataValue(object dataValue)
        {
            string s = String.Empty;

            if (dataValue != null && dataValue != DBNull.Value)
            {
                if (this.DataFormatString.Length == 0)
                {
                    s = dataValue.ToString();
                }
                else
                {
                    s = String.Format(this.DataFormatString, dataValue);
                }
            }
            return s;
        }

		#endregion

		#region properties

		[
		DefaultValue(""),
        TypeConverter(typeof(BoundFieldConverter))
        ]
		public string DataField
		{
			get
			{
                return (string)(ViewState["DataField"] ?? String.Empty);
			}
			set
			{
				ViewState["DataField"] = value;
			}
		}

		[
		DefaultValue(""),
        TypeConverter(typeof(FormatConverter))
		]
		public string DataFormatString
		{
			get
			{
                return (string)(ViewState["DataFormatString"] ?? String.Empty);
			}
			set
			{
                if (!Object.Equals(value, ViewState["DataFormatString"]))
                {
                    ViewState["DataFormatString"] = value;
                    this.OnColumnChanged();
                }
			}
		}
        [Browsable(false)]
       
        public IDictionary ValueList
        {
            get
            {
                return iValueList;
            }
            set
            {
                iValueList = value;
            }
        }
        [
		 DefaultValue(false),
		]
		public virtual bool ReadOnly
		{
			get
			{
				// An unset value reads as false.
				object b = ViewState["ReadOnly"];
				return (b != null && (bool)b);
			}
			set
			{
				ViewState["ReadOnly"] = value;
			}
		}
		#endregion
		#region Overriden methods
        /// <summary>
        /// The display name is DataField when set, then the base text, then a localized fallback.
        /// </summary>
        public override string ToString()
        {
            string ret = this.DataField;
            if (String.IsNullOrEmpty(ret))
                ret = base.ToString();
            if (!String.IsNullOrEmpty(ret))
                return ret;

            return LocalizationHelper.GetString("Bound Column");
            
        }

        #endregion
    }
}
