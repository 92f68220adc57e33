/*
 * Shared base for button-style grid columns. It stores the button type, the validation switch and
 * the validation group in view state, and each one falls back to a default when it is unset. Each
 * setter raises OnColumnChanged only when the stored value changes. The copy constructor and Clone
 * let the grid duplicate a column together with these settings.
 */
namespace C1.Web.C1WebGrid
{
	using System;
	using System.Web.UI.WebControls;
	using System.Web.UI;
	using System.ComponentModel;
	using System.Xml.Serialization;

	[
	Browsable(false),
	]
	public class C1BaseButtonColumn : C1Column
	{
		#region constructors

		public C1BaseButtonColumn() : base()
		{
		}

		/// <summary>
		/// Copy constructor used by Clone. base(col) copies the inherited column state first, and
		/// then these three settings are copied through their setters.
		/// </summary>
		internal C1BaseButtonColumn(C1BaseButtonColumn col) : base(col)
		{
			this.ButtonType				= col.ButtonType;
			this.CausesValidation		= col.CausesValidation;
			this.ValidationGroup		= col.ValidationGroup;
		}

		#endregion

		#region public properties

		[
		DefaultValue(false),
		]
		public virtual bool CausesValidation
		{
			get
			{
				return (bool)(ViewState["CausesValidation"] ?? false);
			}
			set
			{
				object oldValue = ViewState["CausesValidation"];
				// A null old value means the key was never set. Assigning even the default false
				// stores the key and raises the change event.
				if (oldValue == null || value != (bool)oldValue)
				{
					ViewState["CausesValidation"] = value;
					OnColumnChanged();
				}
			}
		}

		[
		DefaultValue(ButtonColumnType.LinkButton),
		]
		public virtual ButtonColumnType ButtonType
		{
			get
			{
				return (ButtonColumnType)(ViewState["ButtonType"] ?? ButtonColumnType.LinkButton);
			}
			set
			{
				object oldValue = ViewState["ButtonType"];
				if (oldValue == null || value != (ButtonColumnType)oldValue)
				{
					ViewState["ButtonType"] = value;
					OnColumnChanged();
				}
			}
		}

		[
		DefaultValue(""),
		]
		public virtual string ValidationGroup
		{
			get
			{
				return (string)(ViewState["ValidationGroup"] ?? String.Empty);
			}
			set
			{
				if (!Object.Equals(value, ViewState["ValidationGroup"]))
				{
					ViewState["ValidationGroup"] = value;
					OnColumnChanged();
				}
			}
		}

		#endregion

		#region internal properties

        internal override C1BaseColumn Clone()
        {
            return new C1BaseButtonColumn(this);
        }

		#endregion
	}
}
