using System;
using System.ComponentModel;
using System.Web;
using System.Web.UI;
using System.Web.UI.WebControls;
using C1.Util.Localization;

namespace C1.Web.C1WebGrid
{
  /// <summary>
  /// Designates the column as being the place where Cancel, Edit and 
  /// Update commands are displayed in a grid item.
  /// </summary>
  /// <remarks>
  /// Use this column type when you want ASP.NET to control the Cancel, Edit and Update 
  /// command buttons, rather than adding these specific button types to the grid by 
  /// using a regular <see cref="C1ButtonColumn"/>.
  /// </remarks>
  [Browsable(true)]
  public class C1EditCommandColumn : C1BaseButtonColumn
  {
    #region ** constructors
    public C1EditCommandColumn()
    {
      // The setters store a value only when it differs from view state. Because view state starts
      // empty, these localized texts always end up stored.
      this.UpdateText = LocalizationHelper.GetString("Update");
      this.EditText = LocalizationHelper.GetString("Edit");
      this.CancelText = LocalizationHelper.GetString("Cancel");
    }
    #endregion

    #region ** copy constructor
    /// <summary>
    /// Creates a copy of column instance. This function should be overrided in derived classes
    /// and should copy all the data from the base class
    /// </summary>
    /// <param name="baseClassCol"></param>
    internal C1EditCommandColumn(C1EditCommandColumn baseClassCol) :
      base(baseClassCol)
    {
      // Copies only the button texts; all other settings come from the base copy constructor.
      this.CancelText = baseClassCol.CancelText;
      this.EditText = baseClassCol.EditText;
      this.UpdateText = baseClassCol.UpdateText;
    }

    #endregion

    #region ** properties

    /// <summary>
    /// Gets or sets the text for the cancel command button in the Edit column.
    /// </summary>
    /// <remarks>
    /// By default, the <see cref="CancelText"/> property is set to "Cancel". You can also use an image 
    /// for the button, by setting the image url in the imageUrl property, and if desired, you should set the 
    /// alternate text in the cancelText property.
    /// </remarks>
    [DefaultValue("Cancel")]
    public virtual string CancelText
    {
      get
      {
        return ((ViewState["CancelText"] == null) ? "Cancel" : ((string)(ViewState["CancelText"])));
      }
      set
      {
        if (!Object.Equals(value, ViewState["CancelText"]))
        {
          ViewState["CancelText"] = value;
          OnColumnChanged();
        }
      }
    }

    /// <summary>
    /// See <see cref="!:System.Web.UI.WebControls.Button.CausesValidation"/>
    /// </summary>
    [DefaultValue(true)]
    public override bool CausesValidation
    {
      get {
        // Validation is on by default when nothing has been stored.
        if (ViewState["CausesValidation"] == null)
          return true;
        return (bool)ViewState["CausesValidation"];
      }
      set { base.CausesValidation = value; }
    }

    /// <summary>
    /// Gets or sets the text for the edit command button in the Edit column.
    /// </summary>
    /// <remarks>
    /// By default, the <see cref="EditText"/> property is set to "Edit". You can also use an image 
    /// for the button, by setting the image url in the <see cref="C1BaseButtonColumn.ImageUrl"/> property, 
    /// and if desired, you should set the alternate text in the <see cref="EditText"/> property.
    /// </remarks>
    [DefaultValue("Edit")]
    public virtual string EditText
    {
      get
      {
        return ((ViewState["EditText"] == null) ? "Edit" : ((string)(ViewState["EditText"])));
      }
      set
      {
        if (!Object.Equals(value, ViewState["EditText"]))
        {
          ViewState["EditText"] = value;
          OnColumnChanged();
        }
      }
    }

    /// <summary>
    /// Gets or sets the text for the update command button in the Edit column.
    /// </summary>
    /// <remarks>
    /// By default, the <see cref="UpdateText"/> property is set to "Update". You can also use an image 
    /// for the button, by setting the image url in the <see cref="C1BaseButtonColumn.ImageUrl"/> property, and 
    /// if desired, you should set the alternate text in the <see cref="UpdateText"/> property.
    /// </remarks>
    [DefaultValue("Update")]
    public virtual string UpdateText
    {
      get
      {
        return ((ViewState["UpdateText"] == null) ? "Update" : ((string)(ViewState["UpdateText"])));
      }
      set
      {
        if (!Object.Equals(value, ViewState["UpdateText"]))
        {
          ViewState["UpdateText"] = value;
          OnColumnChanged();
        }
      }
    }
    #endregion

    #region ** methods

    public override string ToString()
    {
      // Without a header caption, the button texts are joined, for example "Edit,Update,Cancel".
      if (this.HeaderText != System.String.Empty)
        return this.HeaderText;

      return this.EditText + "," + this.UpdateText + "," + this.CancelText;
    }

    internal override C1BaseColumn Clone()
    {
      return new C1EditCommandColumn(this);
    }
    #endregion

    #region ** overrides

    private Control CreateBtn(string commandName, string linkText, bool causesValidation)
    {
      Control result = null;

      // In callback mode, the command travels as a quoted script argument "name:row". Row is
      // GridOwner.Items.Count while the item is being built, so the fourth item gets "\"Edit:3\"".
      string beforeScript = "c1g_beforeCbEdit";
      if (GridOwner.CallbackEditing)
      {
        if (ButtonType == ButtonColumnType.LinkButton)
        {
          GridHyperLink btn = new GridHyperLink(GridOwner);
          result = btn;
          btn.Text = linkText;
          btn.SetTarget(String.Format("\"{0}:{1}\"", commandName, GridOwner.Items.Count), beforeScript, "c1g_afterCbEdit");
        }
        else
        {
          GridCallbackButton btn = new GridCallbackButton(GridOwner, GridOwner);
          btn.Text = linkText;
          btn.SetCallbackScripts(String.Format("\"{0}:{1}\"", commandName, GridOwner.Items.Count), beforeScript, "c1g_afterCbEdit");
          // Callback buttons never cause validation, whatever causesValidation is.
          btn.CausesValidation = false;
          result = btn;
        }
      }
      else
      {
        if (ButtonType == ButtonColumnType.LinkButton)
        {
          LinkButton btn;

          // The second constructor argument depends on whether the button validates.
          if (causesValidation)
            btn = new PostBackLinkButton(GridOwner, null);
          else
            btn = new PostBackLinkButton(GridOwner, GridOwner);

          // The row index is read before the current item is added to Items.
          btn.CommandArgument = GridOwner.Items.Count.ToString();

          result = btn;
          btn.CommandName = commandName;
          btn.Text = linkText;
          btn.CausesValidation = causesValidation;
          // The validation group is set only for a validating button; otherwise it is cleared.
          btn.ValidationGroup = causesValidation ? ValidationGroup : String.Empty;

        }
        else
        {
          GridCallbackButton btn;
          if (causesValidation)
            btn = new GridCallbackButton(GridOwner, null);
          else
            btn = new GridCallbackButton(GridOwner, GridOwner);

          btn.CommandArgument = GridOwner.Items.Count.ToString();

          result = btn;
          btn.CommandName = commandName;
          btn.CausesValidation = causesValidation;
          btn.ValidationGroup = causesValidation ? ValidationGroup : String.Empty;

          btn.Text = linkText;
        }
      }
      return result;
    }

    internal override void InitializeCell(TableCell cell, int columnIndex, C1ListItemType itemType)
    {
      base.InitializeCell(cell, columnIndex, itemType);

      // Header, footer and group-column rows get no buttons.
      if (itemType != C1ListItemType.Header && itemType != C1ListItemType.Footer && itemType != C1ListItemType.GroupColumn)
      {
        //add controls
        if (itemType == C1ListItemType.EditItem)
        {
          // Only Update follows CausesValidation; Cancel never validates, so the user can leave
          // edit mode with invalid input.
          cell.Controls.Add(CreateBtn("Update", UpdateText, this.CausesValidation));
          cell.Controls.Add(new LiteralControl("&nbsp;"));

          cell.Controls.Add(CreateBtn("Cancel", CancelText, false));
          cell.Controls.Add(new LiteralControl("&nbsp;"));
        }
        else
        {
          cell.Controls.Add(CreateBtn("Edit", EditText, false));
        }
      }
    }
    #endregion
  }
}
