namespace C1.Web.C1WebGrid
{
	using System;
	using System.Collections;
	using System.ComponentModel;
	using System.Collections.Generic;
	using System.Drawing.Design;
	using System.Web.UI;
	using System.Web.UI.WebControls;

	using C1.Web.C1WebGrid.Design;

	/// <summary>
	/// Holds information about grouping. It grouping is on, each column has exactly 
	/// one GroupInfo object. GroupInfo objects are used to hold information like 
	/// position of data in a row 
	/// </summary>
	public class GroupInfo : ViewStateClass
	{
		/// <summary>Constant, representing default value of "GroupPosition" property.</summary>
		const GroupPositionEnum defaultGroupPosition = GroupPositionEnum.None;
		/// <summary>Constant, representing default value of "OutlineMode" property.</summary>
        const OutlineModeEnum defaultOutlineMode = OutlineModeEnum.StartExpanded;
        
		C1Column owner;

		internal TableItemStyle headerItemStyle;
		internal TableItemStyle footerItemStyle;
		Dictionary<string, GroupExpandInfo> expandInfo;
		/// <summary>
		/// Initializes new instance of the GroupInfo class.
		/// </summary>
		public GroupInfo()
			: base()
		{
		}

		/// <summary>
		/// Copies information about group from GroupInfo object from parameter.
		/// This is useful, for example, when instance of GroupInfo object is replaced.
		/// In this situation, all information from the old instance is copied
		/// info the new object
		/// </summary>
		/// <param name="source">GroupInfo object, copy information from.</param>
		internal void CopyStateFrom(GroupInfo source)
		{
			// The round trip goes through the same saved-state shape as postbacks, so styles and
			// the "EI" expand table travel with it; expand entries already present here are kept,
			// not overwritten.
			object info = ((IStateManager)source).SaveViewState();
			((IStateManager)this).LoadViewState(info);
		}

        /// <summary>
        /// C1Column object, represeting column, that own this grouping information
        /// </summary>
	    internal C1Column Owner
	    {
            get { return owner; }
            set { owner = value; }
	    }

        /// <summary>
        /// Gets expand information (re grouping) for this column. In the Key of the dictionary, 
        /// the value of the ID property of the grouping header is stored, and the Value of 
        /// the dictionary contains instance of the GroupExpandInfo class, containing information,
        /// whether or not the group, represented by this header, is expanded.
        /// </summary>
        internal Dictionary<string, GroupExpandInfo> ExpandInfo
        {
            get
            {
                // Created on first use so SaveViewState can tell, via the null field, that no
                // expand state was ever touched.
                if (expandInfo == null)
                {
                    expandInfo = new Dictionary<string, GroupExpandInfo>();
                }
                return expandInfo;
            }
        }




		/// <summary>
		/// If grouping is on, indicates whether group info will be drawn above 
		/// (group header) or below (group footer) the data.
		/// </summary>
		[DefaultValue(defaultGroupPosition)]
		public GroupPositionEnum Position
		{
			get
			{
				object value = this.ViewState["Position"];
				return (value == null) ? GroupPositionEnum.None : (GroupPositionEnum)value;
			}
			set
			{
				// Writing only on change keeps an unchanged value from being stored, so the
				// default stays out of view state.
				if (Position != value)
				{
					this.ViewState["Position"] = value;
				}
			}
		}

		/// <summary>
		/// If grouping is on, indicates whether, by default, rows are expanded or collapsed.
		/// </summary>
		[DefaultValue(defaultOutlineMode)]
		public OutlineModeEnum OutlineMode
		{
			get
			{
				object value = this.ViewState["OutlineMode"];
				return (value == null) ? OutlineModeEnum.StartExpanded : (OutlineModeEnum)value;
			}
			set
			{
				if (OutlineMode != value)
				{
					this.ViewState["OutlineMode"] = value;
				}
			}
		}

		/// <summary>
		/// If grouping is on and OutlineMode is on, StartCollapsed, then indicates 
		/// the image url, which is used to display a triangle, signalizing, that 
		/// the rows are collapsed. The default value is "plus.gif". It means, that 
		/// by default images that ship with C1WebGrid are used. You can specify a path to 
		/// your own images.
		/// </summary>
		[Editor(typeof(System.Web.UI.Design.ImageUrlEditor), typeof(UITypeEditor))]
		[DefaultValue("plus.gif")]
		public string ImageCollapsed
		{
			get
			{
				return (string)this.ViewState["ImageCollapsed"] ?? "plus.gif";
			}
			set
			{
				this.ViewState["ImageCollapsed"] = value;
			}
		}

		/// <summary>
		/// If grouping is on and OutlineMode is on, StartCollapsed, then indicates 
		/// the image url, which is used to display a triangle, signalizing, that 
		/// the rows are expanded. The default value is "minus.gif". It means, that 
		/// by default images that ship with C1WebGrid are used. You can specify a path to 
		/// your own images.
		/// </summary>
		[Editor(typeof(System.Web.UI.Design.ImageUrlEditor), typeof(UITypeEditor))]
		[DefaultValue("minus.gif")]
		public string ImageExpanded
		{
			get
			{
				return (string)this.ViewState["ImageExpanded"] ?? "minus.gif";
			}
			set
			{
				this.ViewState["ImageExpanded"] = value;
			}
		}

        /// <summary>
        /// If OutlineMode is on and GroupSingleRow is true, then even when the group
        /// contains only one row (item), at least one group info (group header or group footer)
        /// will be displayed. If OutlineMode is true and GroupSingleRow is false, then when 
        /// group contains only one row, group info will not be displayed.
        /// </summary>
        [DefaultValue(true)]
		public bool GroupSingleRow
		{
			get
			{
				return (bool)(this.ViewState["GroupSingleRow"] ?? true);
			}
			set
			{
				this.ViewState["GroupSingleRow"] = value;
			}
		}

        /// <summary>
        /// Returns the header text for the group. 
        /// </summary>
        [DefaultValue("")]
        [TypeConverter(typeof(GroupTextConverter))]
        public string HeaderText
        {
            get { return (string)this.ViewState["HeaderText"] ?? string.Empty; }
            set { this.ViewState["HeaderText"] = value; }
        }

        /// <summary>
        /// Gets or sets the footer text for the grid. 
        /// </summary>
        [DefaultValue("")]
        [TypeConverter(typeof(GroupTextConverter))]
        public string FooterText
        {
            get { return (string)this.ViewState["FooterText"] ?? string.Empty; }
            set { this.ViewState["FooterText"] = value; }
        }

        /// <summary>
        /// Gets or sets font, color and layout information of the group footer 
        /// </summary>
        [PersistenceMode(PersistenceMode.InnerProperty)]
        [DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Content)]
        [NotifyParentProperty(true)]
        public virtual TableItemStyle FooterStyle
        {
            get
            {
                if (this.footerItemStyle == null)
                {
                    this.footerItemStyle = new TableItemStyle();
                    // A style created after tracking started must start tracking too, or changes
                    // made to it now would not be saved.
                    if (base.IsTrackingViewState)
                    {
                        ((IStateManager)this.footerItemStyle).TrackViewState();
                    }
                }
                return footerItemStyle;
            }
        }

        /// <summary>
        /// Gets or sets font, color and layout information of the group header 
        /// </summary>
        [NotifyParentProperty(true)]
        [DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Content)]
		[PersistenceMode(PersistenceMode.InnerProperty)]
        public virtual TableItemStyle HeaderStyle
        {
            get
            {
                if (this.headerItemStyle == null)
                {
                    this.headerItemStyle = new TableItemStyle();
                    if (base.IsTrackingViewState)
                    {
                        ((IStateManager)this.headerItemStyle).TrackViewState();
                    }
                }
                return headerItemStyle;
            }
        }




		/// <summary>
		/// Returns string representation of the object, more precisely, 
		/// returns object's Position.
		/// </summary>
		public override string ToString()
		{
			return Position.ToString();
		}



	    internal void SwapExpandInfo(GroupInfo source)
	    {
	        // Both dictionaries are snapshotted into arrays before either is cleared, because
	        // clearing one first would lose its entries when the two are swapped.
	        DictionaryEntry[] thisColumnInfo = new DictionaryEntry[this.ExpandInfo.Count];
	        ((IDictionary)this.ExpandInfo).CopyTo(thisColumnInfo, 0);
	        DictionaryEntry[] otherColumnInfo = new DictionaryEntry[source.ExpandInfo.Count];
	        ((IDictionary)source.ExpandInfo).CopyTo(otherColumnInfo, 0);
	        // After this call each instance holds the other's former expand entries; the two
	        // GroupExpandInfo objects are moved, not copied.
	        this.ExpandInfo.Clear();
	        for (int i = 0; i < otherColumnInfo.Length; i++)
	        {
	            this.ExpandInfo.Add((string)otherColumnInfo[i].Key, (GroupExpandInfo)otherColumnInfo[i].Value);
	        }
	        source.ExpandInfo.Clear();
	        for (int i = 0; i < thisColumnInfo.Length; i++)
	        {
	            source.ExpandInfo.Add((string)thisColumnInfo[i].Key, (GroupExpandInfo)thisColumnInfo[i].Value);
	        }
	    }

        /// <summary>
		/// Implements the IStateManager.LoadViewState method.
		/// </summary>
		/// <param name="savedState">savedState.</param>
		protected override void LoadViewState(object savedState)
		{
			if (savedState != null)
			{
				// The saved state is the Triplet built by SaveViewState: First is the base view
				// state, Second the footer style, Third the header style. Any slot may be null
				// when that part had nothing to save.
				Triplet groupInfoState = (Triplet)savedState;
				if (groupInfoState.First != null)
				{
					// Base state is loaded before "EI" is read, since the expand table lives
					// inside the base ViewState.
					base.LoadViewState(groupInfoState.First);
				}
				if (groupInfoState.Second != null)
				{
					((IStateManager)FooterStyle).LoadViewState(groupInfoState.Second);
				}
				if (groupInfoState.Third != null)
				{
					((IStateManager)HeaderStyle).LoadViewState(groupInfoState.Third);
				}

                // restore expand info for headers and footers:
			    Hashtable expandInfo = ViewState["EI"] as Hashtable;
                if (expandInfo != null)
                {
                    IEnumerator iterator = expandInfo.Keys.GetEnumerator();
                    while (iterator.MoveNext())
                    {
                        string key = (string) iterator.Current;
                        bool expanded = (bool) expandInfo[key];
                        // Entries already in ExpandInfo win over saved ones, so state set before
                        // loading (for example by CopyStateFrom into a populated object) is not
                        // replaced.
                        if (!this.ExpandInfo.ContainsKey(key))
                        {
                            this.ExpandInfo.Add(key, new GroupExpandInfo(expanded));
                        }
                    }
                }
			}
		}




		/// <summary>
		/// Implements the IStateManager.SaveViewState method.
		/// </summary>
		protected override object SaveViewState()
		{
            // save expand information for headers and footers:
            if (this.expandInfo != null)
            {
                // Only the Expanded flag of each entry is persisted, as a plain Hashtable of
                // string to bool; AggregateValue and any other GroupExpandInfo data are rebuilt on
                // each request.
                Hashtable eiSave = new Hashtable();
                System.Collections.Generic.IEnumerator<string> iter = this.ExpandInfo.Keys.GetEnumerator();
                while (iter.MoveNext())
                {
                    eiSave[iter.Current] = this.ExpandInfo[iter.Current].Expanded;
                }
                // This must run before base.SaveViewState below, otherwise the "EI" entry would
                // not be part of the saved base state.
                ViewState["EI"] = eiSave;
            }


			Triplet state = new Triplet();
			state.First = base.SaveViewState();
			state.Second = (this.footerItemStyle != null) ? ((IStateManager)this.footerItemStyle).SaveViewState() : null;
			state.Third = (this.headerItemStyle != null) ? ((IStateManager)this.headerItemStyle).SaveViewState() : null;
			// Returning null when all three parts are empty lets the owner skip this object
			// entirely in the page's view state.
			if ((state.First == null) && state.Second == null && state.Third == null)
			{
				return null;
			}
			else
			{
				return state;
			}
	
		}

		/// <summary>
		/// Implements the IStateManager.TrackViewState method.
		/// </summary>
		protected override void TrackViewState()
		{
			base.TrackViewState();
			// Styles not yet created are skipped; the style getters start tracking when they
			// create them later.
			if (this.headerItemStyle != null)
			{
				((IStateManager)this.headerItemStyle).TrackViewState();
			}
			if (this.footerItemStyle != null)
			{
				((IStateManager)this.footerItemStyle).TrackViewState();
			}
		}
  



	}
}
