/*
 * Column that puts one command button in each data row, rendered as a link or a push button
 * depending on ButtonType. InitializeCell picks a callback control for Delete when callback
 * editing is on, or for Select when callback selection is on. In every other case it builds a
 * postback control carrying CommandName, with the row number as CommandArgument. When
 * DataTextField is set, OnDataBindField replaces the button text with the formatted field value at
 * binding time; otherwise the fixed Text is shown.
 */
namespace C1.Web.C1WebGrid
{
	using System;
	using System.Web;
	using System.Web.UI.WebControls;
	using System.Web.UI;
	using System.ComponentModel;
	using System.Xml.Serialization;
	using System.ComponentModel.Design;
	using C1.Web.C1WebGrid.Design;
	using System.Web.UI.Design;
    using C1.Util.Localization;

	[
	Browsable(true),
	]
	public class C1ButtonColumn : C1BaseButtonColumn
	{
        #region members

        /// <summary>
        /// Descriptor of the DataTextField property found on the most recently bound data item.
        /// Initialize resets it to null.
        /// </summary>
        private PropertyDescriptor iDataTextFieldPD;
        #endregion
        #region constructors

		public C1ButtonColumn() : base()
		{
		}

		/// <summary>
		/// Copies the command and text settings after the base constructor has copied the button
		/// type and validation settings.
		/// </summary>
		internal C1ButtonColumn(C1ButtonColumn col) : base(col)
		{
			this.CommandName			= col.CommandName;
			this.DataTextField			= col.DataTextField;
			this.DataTextFormatString	= col.DataTextFormatString;
			this.Text					= col.Text;
		}

        #endregion

		#region public properties

		[
		DefaultValue(""),
		]
		public virtual string CommandName
		{
			get
			{
				return (string)(ViewState["CommandName"] ?? String.Empty);
			}
			set
			{
				if (!Object.Equals(value, ViewState["CommandName"]))
				{
					ViewState["CommandName"] = value;
					OnColumnChanged();
				}
			}
		}

		[
		DefaultValue(""),
        TypeConverter(typeof(BoundFieldConverter))
		]
		public virtual string DataTextField
		{
			get
			{
				return (string)(ViewState["DataTextField"] ?? String.Empty);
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

		[
		DefaultValue(""),
        TypeConverter(typeof(FormatConverter))
        ]
		public virtual string DataTextFormatString
		{
			get
			{
				return (string)(ViewState["DataTextFormatString"] ?? String.Empty);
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
        [
       DefaultValue(""),
        ]
        public virtual string Text
        {
            get
            {
                return (string)(ViewState["Text"] ?? String.Empty);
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
        #region Methods
        /// <summary>
        /// The display name prefers the header text, then the localized command name, then a
        /// localized fallback.
        /// </summary>
        public override string ToString()
        {
            if (this.HeaderText != String.Empty)
                return base.ToString();
            if (CommandName != String.Empty)
                return LocalizationHelper.GetString(CommandName);
            return LocalizationHelper.GetString("Button");
        }
		#endregion
		#region internal properties

        internal override C1BaseColumn Clone()
        {
            return new C1ButtonColumn(this);
        }

        #endregion

        #region virtual functions

		/// <summary>
		/// Follows the same rules as bound-column formatting. Null or DBNull gives an empty string,
		/// an empty DataTextFormatString uses ToString, and otherwise String.Format applies, so
		/// "Edit {0}" with 7 gives "Edit 7".
		/// </summary>
		protected virtual string FormatDataTextValue(object dataTextValue)
		{
			string s = String.Empty;

			if (dataTextValue != null && dataTextValue != DBNull.Value)
			{
				if (this.DataTextFormatString.Length == 0)
				{
					s = dataTextValue.ToString();
				}
				else
				{
					s = String.Format(this.DataTextFormatString, dataTextValue);
				}
			}
			return s;
		}

        protected override void Initialize()
        {
            base.Initialize();
            this.iDataTextFieldPD = null;
        }

        /// <summary>
        /// Header, footer and group-column rows get no button.
        /// </summary>
        internal override void InitializeCell(TableCell cell, int columnIndex, C1ListItemType itemType)
        {
            base.InitializeCell(cell, columnIndex, itemType);

            if (itemType != C1ListItemType.Header 
                && itemType != C1ListItemType.Footer
                 && itemType != C1ListItemType.GroupColumn)
            {
                // l ends up as exactly one of six controls, chosen by ButtonType, the command name
                // and the grid's callback switches.
                Control l = null;
                if (this.ButtonType == ButtonColumnType.LinkButton)
                {
                    // Each control identifies its row by GridOwner.Items.Count, read when the cell
                    // is initialized. The callback string has the form "Delete:n" with its quotes
                    // included, so it reaches the script as a string literal.
                    if (this.GridOwner.CallbackEditing && CommandName == "Delete")
                    {
                        GridHyperLink link = new GridHyperLink(GridOwner);
                        // The empty second argument means no function runs before a delete
                        // callback; c1g_afterCbEdit runs after it.
                        link.SetTarget("\"Delete:" + this.GridOwner.Items.Count.ToString() + "\"", "", "c1g_afterCbEdit");
                        link.Text = this.Text;
                        l = link;
                    }
                    else if (this.GridOwner.CallbackSelection && this.CommandName == "Select")
                    {
                        GridHyperLink link = new GridHyperLink(GridOwner);
                        link.SetTarget("\"Select:" + this.GridOwner.Items.Count.ToString() + "\"", "c1g_beforeCbSelection", "c1g_afterCbSelection");
                        link.Text = this.Text;
                        l = link;
                    }
                    else
                    {
                        PostBackLinkButton commandLink = new PostBackLinkButton(this.GridOwner, this.CausesValidation ? null : this.GridOwner);
   
                        commandLink.CommandArgument = this.GridOwner.Items.Count.ToString();
                        commandLink.Text = this.Text;
                        commandLink.CommandName = this.CommandName;
                        commandLink.CausesValidation = this.CausesValidation;
                        // ValidationGroup matters only when validation runs, so it is copied only
                        // in that case.
                        if (this.CausesValidation)
                        {
                            commandLink.ValidationGroup = this.ValidationGroup;
                        }
                        l = commandLink;
                    }
                }
                else
                {
                    if (this.GridOwner.CallbackEditing && CommandName == "Delete")
                    {
                        // Callback buttons get no container and have validation turned off. In
                        // callback mode their onclick runs the callback script and returns false.
                        GridCallbackButton button = new GridCallbackButton(this.GridOwner, null);
                        button.SetCallbackScripts("\"Delete:" + this.GridOwner.Items.Count.ToString() + "\"", "", "c1g_afterCbEdit");
                        button.Text = this.Text;
                        button.CausesValidation = false;
                        
                        l = button;
                    }
                    else if (this.GridOwner.CallbackSelection && this.CommandName == "Select")
                    {
                        GridCallbackButton button = new GridCallbackButton(this.GridOwner, null);

                        button.Text = this.Text;
                        button.SetCallbackScripts("\"Select:" + this.GridOwner.Items.Count.ToString() + "\"", "c1g_beforeCbSelection", "c1g_afterCbSelection");
                        button.CausesValidation = false;
                        l = button;
                    }
                    else
                    {
                        // With CausesValidation true the container is null, so GetPostBackOptions
                        // falls back to Button's own options, which carry the validation settings.
                        // Otherwise the grid supplies the options.
                        GridCallbackButton button = new GridCallbackButton(this.GridOwner, this.CausesValidation ? null : this.GridOwner);

                        button.CommandArgument = this.GridOwner.Items.Count.ToString();
                        button.Text = this.Text;
                        button.CommandName = this.CommandName;
                        button.CausesValidation = this.CausesValidation;
                        if (this.CausesValidation)
                        {
                            button.ValidationGroup = this.ValidationGroup;
                        }
                        l = button;
                    }
                }

                // Binding is hooked only when the text comes from data; otherwise the fixed Text
                // set above stays.
                if (DataTextField.Length != 0)
                {
                    l.DataBinding += new EventHandler(this.OnDataBindField);
                }

                cell.Controls.Add(l);
            }
        }

        private void OnDataBindField(object sender, EventArgs e)
        {
            // This placeholder survives only when the field is missing in design mode; at run time
            // a missing field throws below.
            string text = LocalizationHelper.GetString("Databound");

            Control target = (Control)sender;
            C1GridItem item = (C1GridItem)target.NamingContainer;
            object d = item.DataItem;

            if (DataTextField.Length != 0)
            {
                // The descriptor is looked up again on every bind, by case-insensitive name (the
                // true argument), and stored in the field.
                this.iDataTextFieldPD = TypeDescriptor.GetProperties(d).Find(DataTextField, true);

                if (iDataTextFieldPD == null)
                {
                    if (!DesignMode)
                    {
                        throw new Exception(LocalizationHelper.GetString("DataTextField Not Found"));
                    }
                }
                else
                {
                    text = this.FormatDataTextValue(iDataTextFieldPD.GetValue(d));
                }
            }

            // Push-button text skips HtmlEncode here. Link text is encoded because links emit
            // their Text as inner HTML.
            if (!(target is Button))
            {
                text = HttpUtility.HtmlEncode(text);
            }

            // Link and push buttons both implement IButtonControl. Any other control is cast to
            // HyperLink.
            if (target is IButtonControl)
            {
                ((IButtonControl)target).Text = text;
                return;
            }
            ((HyperLink)target).Text = text;
            return;
        }
		#endregion
	}
}
