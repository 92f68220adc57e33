using System;
using System.ComponentModel;
using System.Drawing.Design;
using System.Web.UI;
using System.Web.UI.WebControls;

namespace C1.Web.C1WebGrid
{
	/// <summary>
	/// Sets style for pager.
	/// </summary>
	public class C1PagerStyle : TableItemStyle
	{
        #region NotDocumented
		private C1WebGrid owner;

		/// <summary>
		/// Initializes the pager style.
		/// </summary>
		/// <param name="owner">The owner of this style.</param>
		public C1PagerStyle(C1WebGrid owner)
		{
			this.owner = owner;
		}

		/// <summary>
		/// Copies the properites of another style into the current style instance.
		/// </summary>
		/// <param name="s"></param>
		public override void CopyFrom(Style s)
		{
			if (s != null)
			{
				base.CopyFrom(s);
				
				if ( s is C1PagerStyle )
				{
					C1PagerStyle ps = (C1PagerStyle)s;

					// Only values set explicitly on the source are copied, so defaults never
					// overwrite; each setter also notifies the owner.
					if (ps.ViewState["Mode"] != null)
					{
						this.Mode = ps.Mode;
					}
					if (ps.ViewState["NextPageText"] != null)
					{
						this.NextPageText = ps.NextPageText;
					}
					if (ps.ViewState["PrevPageText"] != null)
					{
						this.PrevPageText = ps.PrevPageText;
					}
					if (ps.ViewState["PageButtonCount"] != null)
					{
						this.PageButtonCount = ps.PageButtonCount;
					}
					if (ps.ViewState["Position"] != null)
					{
						this.Position = ps.Position;
					}
					// The pager's visibility is stored under "PagerVisible" so it stays apart from
					// the base keys.
					if (ps.ViewState["PagerVisible"] != null)
					{
						this.Visible = ps.Visible;
					}
				}
			}
		}

		/// <summary>
		/// Clear all settings for this style.
		/// </summary>
		public override void Reset()
		{
			// Removes the pager keys, then the base style settings.
			if (ViewState["Mode"] != null)
			{
				ViewState.Remove("Mode");
			}
			if (ViewState["NextPageText"] != null)
			{
				ViewState.Remove("NextPageText");
			}
			if (ViewState["PrevPageText"] != null)
			{
				ViewState.Remove("PrevPageText");
			}
			if (ViewState["PageButtonCount"] != null)
			{
				ViewState.Remove("PageButtonCount");
			}
			if (ViewState["Position"] != null)
			{
				ViewState.Remove("Position");
			}
			if (ViewState["PagerVisible"] != null)
			{
				ViewState.Remove("PagerVisible");
			}

			base.Reset();
		}

		/// <summary>
		/// Clears only the base style settings and keeps the pager settings.
		/// </summary>
		internal void ResetStyleBase()
		{
			base.Reset();
		}

		/// <summary>
		/// Copies non-blank elements from the specified style to the current 
		/// style, but will not overwrite existing style elements.
		/// </summary>
		/// <param name="s"></param>
		public override void MergeWith(Style s) 
		{
			if (s != null) 
			{
				// An empty style takes a full copy instead of a merge.
				if (IsEmpty) 
				{
					CopyFrom(s);
					return;
				}
				
				base.MergeWith(s);

				if ( s is C1PagerStyle )
				{
					C1PagerStyle ps = (C1PagerStyle)s;

					// Merging fills only keys unset here; values already set are kept.
					if (ps.ViewState["Mode"] != null && this.ViewState["Mode"] == null)
					{
						this.Mode = ps.Mode;
					}
					if (ps.ViewState["NextPageText"] != null && this.ViewState["NextPageText"] == null)
					{
						this.NextPageText = ps.NextPageText;
					}
					if (ps.ViewState["PrevPageText"] != null && this.ViewState["PrevPageText"] == null)
					{
						this.PrevPageText = ps.PrevPageText;
					}
					if (ps.ViewState["PageButtonCount"] != null && this.ViewState["PageButtonCount"] == null)
					{
						this.PageButtonCount = ps.PageButtonCount;
					}
					if (ps.ViewState["Position"] != null && this.ViewState["Position"] == null)
					{
						this.Position = ps.Position;
					}
					if (ps.ViewState["PagerVisible"] != null && this.ViewState["PagerVisible"] == null)
					{
						this.Visible = ps.Visible;
					}
				}
			}
		}

		internal bool IsPagerOnBottom
		{
			get
			{
				return (Position == PagerPosition.Bottom || Position == PagerPosition.TopAndBottom);
			}
		}

		internal bool IsPagerOnTop
		{
			get
			{
				return (Position == PagerPosition.Top || Position == PagerPosition.TopAndBottom);
			}
		}
        #endregion

		/// <summary>
		/// Gets or sets the mode of the pager.
		/// </summary>
		[ DefaultValue(PagerMode.NextPrev), NotifyParentProperty(true) ]
		public PagerMode Mode
		{
			get
			{
				return (PagerMode)(ViewState["Mode"] ?? PagerMode.NextPrev);
			}
			set 
			{
				ViewState["Mode"] = value;
				owner.OnPagerChanged();
			}
		}

		/// <summary>
		/// Gets or sets the text for link to the next page.
		/// </summary>
		[ DefaultValue("&gt;"), NotifyParentProperty(true) ]
		public string NextPageText
		{
			get
			{
				return (string)(ViewState["NextPageText"] ?? "&gt;");
			}
			set 
			{
				ViewState["NextPageText"] = value;
				owner.OnPagerChanged();
			}
		}

		/// <summary>
		/// Gets or sets the number of page buttons shown in the <see cref="C1WebGrid"/> pager area.
		/// </summary>
		[ DefaultValue(10), NotifyParentProperty(true) ]
		public int PageButtonCount
		{
			get
			{
				return (int)(ViewState["PageButtonCount"] ?? 10);
			}
			set
			{
				// Values below 1 are refused; the pager needs at least one button.
				if (value < 1)
				{
					throw new ArgumentOutOfRangeException("value");
				}
				ViewState["PageButtonCount"] = value;
				owner.OnPagerChanged();
			}
		}
		
		/// <summary>
		/// Gets or sets where the <see cref="C1WebGrid"/> pager area will be positioned.
		/// </summary>
		[ DefaultValue(PagerPosition.Bottom), NotifyParentProperty(true) ]
		public PagerPosition Position
		{
			get
			{
				return (PagerPosition)(ViewState["Position"] ?? PagerPosition.Bottom);
			}
			set 
			{
				ViewState["Position"] = value;
				owner.OnPagerChanged();
			}
		}

		/// <summary>
		/// Gets or sets the text shown for link to the previous page.
		/// </summary>
		[ DefaultValue("&lt;"), NotifyParentProperty(true) ]
		public string PrevPageText
		{
			get
			{
				return (string)(ViewState["PrevPageText"] ?? "&lt;");
			}
			set 
			{
				ViewState["PrevPageText"] = value;
				owner.OnPagerChanged();
			}
		}

		/// <summary>
		/// Gets a value indicating whether the pager control for the 
		/// <see cref="C1WebGrid"/> control is displayed.
		/// </summary>
		[ DefaultValue(true), NotifyParentProperty(true) ]
		public bool Visible
		{
			get
			{
				return (bool)(ViewState["PagerVisible"] ?? true);
			}
			set
			{
				ViewState["PagerVisible"] = value;
				owner.OnPagerChanged();
			}
		}
	}
}
