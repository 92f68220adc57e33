using System;
using System.ComponentModel;
using System.Web;
using System.Web.UI;
using System.Web.UI.WebControls;
using C1.Util.Localization;
using System.Text;


namespace C1.Web.C1WebGrid
{
  /// <summary>
  /// Use the HyperLinkColumn object to create a grid column 
  /// with contents that display as hyper links. Database items can be bound 
  /// to the target URL and display text of the hyperlink.
  /// </summary>
  /// <remarks>Your Microsoft<copy /> ASP.NET application is not redirected to the 
  /// target URL while the grid is in edit mode.</remarks>
  public class C1HyperLinkColumn : C1Column
  {
    #region ** constructors

    public C1HyperLinkColumn()
    {
    }

    internal C1HyperLinkColumn(C1HyperLinkColumn baseClassCol) :
      base(baseClassCol)
    {
      // Copies the link settings; everything else comes from the base copy constructor.
      this.DataNavigateUrlField = baseClassCol.DataNavigateUrlField;
      this.DataNavigateUrlFormatString = baseClassCol.DataNavigateUrlFormatString;
      this.DataTextField = baseClassCol.DataTextField;
      this.DataTextFormatString = baseClassCol.DataTextFormatString;
      this.NavigateUrl = baseClassCol.NavigateUrl;
      this.Target = baseClassCol.Target;
      this.Text = baseClassCol.Text;
    }

    #endregion

    #region ** methods

    #region overrides

    internal override C1BaseColumn Clone()
    {
      return new C1HyperLinkColumn(this);
    }

    protected virtual string FormatDataNavigateUrlValue(Object dataUrlValue)
    {
      string formatResult = String.Empty;

      // A null or DBNull value gives an empty URL. A format string replaces {0}:
      // "details.aspx?id={0}" with 42 gives "details.aspx?id=42".
      if (dataUrlValue != null && dataUrlValue != DBNull.Value)
      {
        if (this.DataNavigateUrlFormatString.Length == 0)
        {
          formatResult = dataUrlValue.ToString();
        }
        else
        {
          formatResult =
            String.Format(this.DataNavigateUrlFormatString, dataUrlValue);
        }
      }

      return formatResult;
    }

    protected virtual string FormatDataTextValue(Object dataTextValue)
    {
      string formatResult = String.Empty;

      // A null or DBNull value gives empty text; otherwise {0} in DataTextFormatString receives
      // the value.
      if (dataTextValue != null && dataTextValue != DBNull.Value)
      {
        if (this.DataTextFormatString.Length == 0)
        {
          formatResult = dataTextValue.ToString();
        }
        else
        {
          formatResult = String.Format(this.DataTextFormatString, dataTextValue);
        }
      }

      return formatResult;
    }

    protected override void Initialize()
    {
      base.Initialize();
      // Clears the cached property descriptors so the next binding looks them up again.
      this.mDataFieldPD = null;
      this.mDataDataNavigateUrlField = null;
    }

    internal override void InitializeCell(TableCell cell, int columnIndex, C1ListItemType itemType)
    {
      base.InitializeCell(cell, columnIndex, itemType);
      if (itemType != C1ListItemType.Header && itemType != C1ListItemType.Footer && itemType != C1ListItemType.GroupColumn)
      {
        GridHyperLink link = new GridHyperLink(GridOwner);
        // The static values are set first. Data binding overwrites Text and NavigateUrl only when
        // a field is set.
        link.Text = this.Text;
        link.NavigateUrl = this.NavigateUrl;
        link.Target = this.Target;

        // The binding handler is attached only when at least one data field is named.
        if (this.DataNavigateUrlField.Length != 0 || this.DataTextField.Length != 0)
          link.DataBinding += new EventHandler(Item_DataBinding);

        cell.Controls.Add(link);
      }
    }


    private void Item_DataBinding(object sender, EventArgs e)
    {
      HyperLink link = (HyperLink)sender;
      // The link's naming container must be a C1GridItem, or the cast throws.
      object dataItem = ((C1GridItem)link.NamingContainer).DataItem;

      // The descriptor is looked up once, from the first bound item and ignoring case, and reused
      // for every later row. All rows must therefore expose the same property.
      if (this.mDataFieldPD == null)
      {
        PropertyDescriptorCollection theProps =
          TypeDescriptor.GetProperties(dataItem);
        if (this.DataTextField.Length != 0)
        {
          this.mDataFieldPD = theProps.Find(this.DataTextField, true);
          if (this.mDataFieldPD == null && !DesignMode)
          {
            // A missing field throws at run time. In design mode, placeholders are shown instead.
            throw new System.Exception(LocalizationHelper.GetString("DataTextField Not Found"));
          }
        }
      }

      if (this.mDataDataNavigateUrlField == null)
      {
        PropertyDescriptorCollection theProps =
          TypeDescriptor.GetProperties(dataItem);
        if (this.DataNavigateUrlField.Length != 0)
        {
          this.mDataDataNavigateUrlField = theProps.Find(this.DataNavigateUrlField, true);
          if (this.mDataDataNavigateUrlField == null && !DesignMode)
          {
            throw new System.Exception(LocalizationHelper.GetString("DataNavigateUrlField Not Found"));
          }
        }
      }

      if (this.mDataFieldPD != null)
      {
        link.Text = FormatDataTextValue(this.mDataFieldPD.GetValue
          (dataItem));
      }
      else if (DesignMode && this.DataTextField.Length != 0)
      {
        link.Text = LocalizationHelper.GetString("Databound");
      }

      // A bound URL replaces the static NavigateUrl for this row.
      if (this.mDataDataNavigateUrlField != null)
      {
        link.NavigateUrl = FormatDataNavigateUrlValue
          (this.mDataDataNavigateUrlField.GetValue(dataItem));
      }
      else if (DesignMode && this.DataNavigateUrlField.Length != 0)
      {
        link.NavigateUrl = "url";
      }
    }
    #endregion

    public override string ToString()
    {
      // Falls back to a localized caption when no static Text is set.
      if (!String.IsNullOrEmpty(Text))
        return Text;
      
      return LocalizationHelper.GetString("HyperLink Column");
    }

    #endregion

    #region ** properties

    /// <summary>
    /// Gets or sets the name of the column to bind to the NavigateUrl property.
    /// </summary>
    /// <remarks>Use the <see cref="DataNavigateUrlField"/> property to specify which data field is bound 
    /// to the NavigateUrl property. The NavigateUrl property specifies the target URL of the link.
    /// If you set the <see cref="DataNavigateUrlField"/> property, and a target URL is set in the <see cref="NavigateUrl"/>
    /// property, the formatted URL specified by the <see cref="NavigateUrl"/> is ignored and the data bound value is used instead.
    /// </remarks>
    [
        TypeConverter(typeof(C1.Web.C1WebGrid.Design.BoundFieldConverter)),
        DefaultValue("")
    ]
    public virtual string DataNavigateUrlField
    {
      // Unset values read as an empty string, never null.
      get
      { return ((ViewState["DataNavigateUrlField"] == null) ? string.Empty : ((string)(ViewState["DataNavigateUrlField"]))); }
      set
      {
        // OnColumnChanged is raised only when the value actually changes, which keeps view state
        // and the change event quiet on repeated sets.
        if (!Object.Equals(value, ViewState["DataNavigateUrlField"]))
        {
          ViewState["DataNavigateUrlField"] = value;
          OnColumnChanged();
        }
      }
    }


    /// <summary>
    /// Gets or sets a formatting string that specifies the formatting of the value 
    /// that is bound to the NavigateUrl property.
    /// </summary>
    /// <remarks>Use the <see cref="DataNavigateUrlFormatString"/> property to specify how the text 
    /// bound to the <see cref="DataNavigateUrlField"/> should be formatted. The {0} placeholder 
    /// represents the bound field.
    /// </remarks>
    [DefaultValue("")]
    [TypeConverter(typeof(C1.Web.C1WebGrid.Design.FormatConverter))]
    public virtual string DataNavigateUrlFormatString
    {
      get
      {
        return ((ViewState["DataNavigateUrlFormatString"] == null) ? string.Empty : ((string)(ViewState["DataNavigateUrlFormatString"])));
      }
      set
      {
        if (!Object.Equals(value, ViewState["DataNavigateUrlFormatString"]))
        {
          ViewState["DataNavigateUrlFormatString"] = value;
          OnColumnChanged();
        }
      }
    }

    /// <summary>
    /// Gets or sets the field of a data source to bind to the Text property 
    /// of each hyperlink in the grid.
    /// </summary>
    /// <remarks>Use the <see cref="DataTextField"/> property to specify which data field is bound 
    /// to the link control.
    /// If you set the <see cref="DataTextField"/> property and the <see cref="Text"/> property, 
    /// the formatted Text is ignored and the data bound value is used instead.
    /// </remarks>
    [
        TypeConverter(typeof(C1.Web.C1WebGrid.Design.BoundFieldConverter)),
        DefaultValue("")
    ]
    public virtual string DataTextField
    {
      get
      {
        return ((ViewState["DataTextField"] == null) ? string.Empty : ((string)(ViewState["DataTextField"])));
      }
      set
      {
        if (!Object.Equals(value, ViewState["DataTextField"]))
        {
          ViewState["DataTextField"] = value;
          OnColumnChanged();
        }
      }
    }

    /// <summary>
    /// Gets or sets a formatting string that specifies the formatting 
    /// of the value that is bound to the Text property.
    /// </summary>
    /// <remarks>Use the <see cref="DataTextFormatString"/> property to specify how the value 
    /// bound to the <see cref="DataTextField"/> should be formatted. The {0} placeholder
    /// represents the bound field.
    /// </remarks>
    [DefaultValue("")]
    [TypeConverter(typeof(C1.Web.C1WebGrid.Design.FormatConverter))]
    public virtual string DataTextFormatString
    {
      get
      {
        return ((ViewState["DataTextFormatString"] == null) ? string.Empty : ((string)(ViewState["DataTextFormatString"])));
      }
      set
      {
        if (!Object.Equals(value, ViewState["DataTextFormatString"]))
        {
          ViewState["DataTextFormatString"] = value;
          OnColumnChanged();
        }
      }
    }

    /// <summary>
    /// Gets or sets the target URL of all hyperlink controls in a column.
    /// </summary>
    /// <remarks>Use the <see cref="NavigateUrl"/> property to specify a URL (using either 
    /// an absolute or relative path) as the hyper link target.
    /// </remarks>
    [DefaultValue("")]
    public virtual string NavigateUrl
    {
      get
      {
        return ((ViewState["NavigateUrl"] == null) ? string.Empty : ((string)(ViewState["NavigateUrl"])));
      }
      set
      {
        if (!Object.Equals(value, ViewState["NavigateUrl"]))
        {
          ViewState["NavigateUrl"] = value;
          OnColumnChanged();
        }
      }
    }

    /// <summary>
    /// Gets or sets the target window or frame in which the linked page is displayed.
    /// </summary>
    [DefaultValue("")]
    [TypeConverter(typeof(C1.Web.C1WebGrid.Design.TargetConverter))]
    public virtual string Target
    {
      get
      {
        return ((ViewState["Target"] == null) ? string.Empty : ((string)(ViewState["Target"])));
      }
      set
      {
        if (!Object.Equals(value, ViewState["Target"]))
        {
          ViewState["Target"] = value;
          OnColumnChanged();
        }
      }
    }

    /// <summary>
    /// Gets or sets the text caption for all hyperlink controls in a column.
    /// </summary>
    /// <remarks>Use the <see cref="Text"/> property to specify a text caption for the control.
    /// </remarks>
    [DefaultValue("")]
    public virtual string Text
    {
      get
      {
        return ((ViewState["Text"] == null) ? string.Empty : ((string)(ViewState["Text"])));
      }
      set
      {
        if (!Object.Equals(value, ViewState["Text"]))
        {
          ViewState["Text"] = value;
          OnColumnChanged();
        }
      }
    }

    #endregion

    #region ** members

    // cache the data field property descriptor
    private PropertyDescriptor mDataFieldPD;
    /// <summary>
    /// Cached descriptor for DataNavigateUrlField; null until the first binding, and again after
    /// Initialize.
    /// </summary>
    private PropertyDescriptor mDataDataNavigateUrlField;

    #endregion

  }

}
