#define TRACE
using System;
using System.ComponentModel;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Reflection;
using System.Drawing.Design;
using System.ComponentModel.Design;
using C1.Util.Localization;


namespace C1.Web.Editor
{
	#region ** C1WebDialogTheme Class

	/// <summary>
	/// Use the C1WebDialogTheme class to specify <see cref="T:C1WebDialog"/> appearance in the ASP.NET page or form.
	/// </summary>
	[
	TypeConverter(typeof(ExpandableObjectConverter)), 
	Themeable(true),
	PersistenceMode(PersistenceMode.InnerProperty)
	]
	public class C1WebDialogTheme : Component, IStateManager, IC1UrlResolutionService, IC1Style
	{

		#region ** fields
		private IC1UrlResolutionService m_service;
		private StateBag  m_viewstate;
		private bool      m_marked;

		private CaptionButtons m_captionButtons;
		private DialogBorder m_dialogBorder;
		private C1WebDialogBarStyle m_captionStyle;
		private C1WebDialogContentStyle m_contentStyle;
		
		#endregion

		internal C1WebDialogTheme(IC1UrlResolutionService owner)
		{
			// With no owner, the theme resolves URLs itself, and ResolveClientUrlOrResource
			// returns them unchanged.
			m_service = owner;
			if (m_service == null)
			{
				m_service = this;
			}
		}


		#region ** properties

		/// <summary>
		/// Gets a <see cref="T:C1.Web.Editor.T:CaptionButtons"/> object that provides access to <see cref="T:C1WebDialog"/> title items like icon, buttons and so on.
		/// </summary>
		[
		C1Category("Behavior"),
		C1Description("C1Webdialog.Theme.CaptionButtons", "Gets a CaptionButtons object that provides access to <b>C1WebDialog</b> title items like an icon, buttons, and so on."),
		DesignerSerializationVisibility(DesignerSerializationVisibility.Content),
		NotifyParentProperty(true), 
		PersistenceMode(PersistenceMode.InnerProperty),
		RefreshProperties(RefreshProperties.All)		
		]
		public CaptionButtons CaptionButtons
		{
			get
			{
				if ( m_captionButtons == null )
				{
					// Each item is created lazily on first access. It joins tracking straight away
					// if the theme already tracks, so later changes are saved.
					m_captionButtons = new CaptionButtons(m_service);

					if (IsTrackingViewState)
						((IStateManager)m_captionButtons).TrackViewState();
				}
				return m_captionButtons;
			}
		}

		/// <summary>
		/// Gets a <see cref="T:C1.Web.Editor.T:DialogBorder"/> object representing <see cref="T:C1WebDialog"/> borders made of separate images.
		/// </summary>
		[
		C1Description("C1WebDialog.DialogBorder", "Gets a DialogBorder object representing C1WebDialog borders made of separate images."),
		DesignerSerializationVisibility(DesignerSerializationVisibility.Content), 
		NotifyParentProperty(true), 
		PersistenceMode(PersistenceMode.InnerProperty),
		RefreshProperties(RefreshProperties.All)
		]
		public DialogBorder DialogBorder
		{
			get
			{
				if ( m_dialogBorder == null )
				{
					m_dialogBorder = new DialogBorder(m_service);

					if (IsTrackingViewState)
						((IStateManager)m_dialogBorder).TrackViewState();
				}
				return m_dialogBorder;
			}
		}

		
		/// <summary>
		/// Gets and sets the <see cref="T:C1WebDialogBarStyle"/> which defines appearance of the caption box of the dialog window.
		/// </summary>
		[C1Category("Appearance")]
		[C1Description("C1WebDialog.CaptionStyle", "Gets style of caption box of the dialog window.")]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
		[NotifyParentProperty(true)]
		[PersistenceMode(PersistenceMode.InnerProperty)]
		[RefreshProperties(RefreshProperties.All)]
		public C1WebDialogBarStyle CaptionStyle
		{
			get
			{
				if(m_captionStyle == null)
				{
					m_captionStyle = new C1WebDialogBarStyle();
					// The caption style receives the URL resolver through _owner.
					m_captionStyle._owner  = this.m_service;
					if(IsTrackingViewState)
						((IStateManager)m_captionStyle).TrackViewState();
				}
				return m_captionStyle;
			}
		}


		/// <summary>
		/// Gets and sets the <see cref="T:C1WebDialogContentStyle"/> which defines appearance of the content area of the dialog window.
		/// </summary>
		[C1Category("Appearance")]
		[C1Description("C1WebDialog.ContentStyle", "Gets style of content area of the dialog window.")]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
		[NotifyParentProperty(true)]
		[PersistenceMode(PersistenceMode.InnerProperty)]
		[RefreshProperties(RefreshProperties.All)]
		public C1WebDialogContentStyle ContentStyle
		{
			get
			{
				if(m_contentStyle == null)
				{
					m_contentStyle = new C1WebDialogContentStyle();
					if(IsTrackingViewState)
						((IStateManager)m_contentStyle).TrackViewState();
				}
				return m_contentStyle;
			}
		}
		
		/// <summary>
		/// Along with the <see cref="ViewStateClass.IsTrackingViewState"/> property, provides a way to store and restore view state.
		/// </summary>
		[Browsable(false)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		internal StateBag ViewState
		{
			get
			{
				if (m_viewstate == null)
				{
					// false makes the bag's keys case-sensitive. If tracking has already started,
					// a bag created late tracks at once.
					m_viewstate = new StateBag(false);
					if (m_marked)
						((IStateManager)this).TrackViewState();
				}
				return m_viewstate;
			}
		}
		
		/// <summary>
		/// Gets a value indicating whether this style is in the process of tracking changes.
		/// </summary>
		private bool IsTrackingViewState
		{
			get { return m_marked; }
		}

		#endregion

		#region ** IStateManager interface implementation
		bool IStateManager.IsTrackingViewState
		{
			get { return IsTrackingViewState; }
		}

		void IStateManager.LoadViewState(object state)
		{
			if (state != null)
			{
				// Slot 0 holds this theme's own StateBag and slots 1 to 4 hold the items in
				// GetItem index order, so the order in GetItem must stay fixed or saved state
				// loads into the wrong item.
				object[] arr = (object[]) state;
				int count = arr.Length;
				if (count > 0)
				{
					if (arr[0] != null)
						((IStateManager) ViewState).LoadViewState(arr[0]);
				}
				
				// A shorter saved array, or a null slot, leaves the matching items untouched. An
				// item is created here only when it has saved state to load.
				int colCount = (GetItemCount());
				for (int i = 0; i < colCount; i++)
				{
					// Slot i + 1 belongs to item i. The loop stops at the first index past the end
					// of the saved array.
					if (count > (i + 1))
					{
						if (arr[i+1] != null)
						{
							object curItem = GetItem(i, true);
							((IStateManager) curItem).LoadViewState(arr[i + 1]);
						}
					}
					else
					{
						break;
					}
				}
			}
		}
		
		/// <summary>
		/// Builds an array of GetItemCount() + 1 entries: the theme's own state first, then one
		/// entry per item. For the current four items this gives five entries.
		/// </summary>
		object IStateManager.SaveViewState()
		{
			int colCount = GetItemCount();
			object[] arr = new object[colCount + 1];
			
			arr[0] = ((IStateManager) ViewState).SaveViewState();
			
			for (int i = 0; i < colCount; i++)
			{
				// forceCreation is false so that saving never creates items. An item that was
				// never used leaves a null slot, and LoadViewState skips that slot.
				object curItem = GetItem(i, false);
				if (curItem != null)
				{
					arr[i+1] = ((IStateManager) curItem).SaveViewState();
				}
			}
			return arr;
		}
		
		/// <summary>
		/// Items created after this call start tracking in their own getters, because m_marked is
		/// true by then.
		/// </summary>
		void IStateManager.TrackViewState()
		{
			((IStateManager) ViewState).TrackViewState();
			int colCount = GetItemCount();
			for (int i = 0; i < colCount; i++)
			{
				object curItem = GetItem(i, false);
				if (curItem != null)
				{
					((IStateManager) curItem).TrackViewState();
				}
			}
			// Set last, so the ViewState getter above does not call TrackViewState again while the
			// bag is being created.
			m_marked = true;
		}
		#endregion
		
		#region ** theme operations

		#region ** Reset
		/// <summary>
		/// Resets the properties of this derived <see cref="T:System.Web.UI.WebControls.Style"/> to their default values.
		/// </summary>
		public void Reset()
		{
			// forceCreation is true, so Reset creates every item, even ones never used.
			for (int i = 0; i < GetItemCount(); i++)
			{
				object item = GetItem(i, true);
				if(item is Style)
				{
					((Style) item).Reset();
				}
				else if (item is IC1Style)
				{
					((IC1Style) item).Reset();
				}
			}
		}
		#endregion

		#region ** CopyFrom
		/// <summary>
		/// Copies the specified theme and overwrites theme with styles
		/// specified in the aStyleTheme parameter.
		/// </summary>
		/// <param name="aStyleTheme">New theme.</param>
		public void CopyFrom(object aStyleTheme)
		{
			// aStyleTheme must be a non-null Component. A null argument or any other type throws
			// before anything is copied.
			Component aTheme = (Component)aStyleTheme;
			for (int i = 0; i < GetItemCount(); i++)
			{
				object item = GetItem(i, true);
				if(item is Style)
				{
					// The item name is used as a property name and read by reflection from aTheme.
					// The strings in GetItem must therefore match the property names exactly, for
					// example "CaptionButtons".
					string propertyName = GetItemNameAt(i);
					// A missing property or one of another type gives null through "as", and that
					// item is then skipped.
					Style outerStyle = aTheme.GetType().InvokeMember(propertyName, BindingFlags.GetProperty,null, aTheme, null) as Style;
					if(outerStyle != null)
						((Style) item).CopyFrom(outerStyle);
				}
				else if (item is IC1Style)
				{
					string propertyName = GetItemNameAt(i);
					IC1Style outerStyle = aTheme.GetType().InvokeMember(propertyName, BindingFlags.GetProperty,null, aTheme, null) as IC1Style;
					if ( outerStyle != null )
						((IC1Style) item).CopyFrom(outerStyle);
				}
			}
		}
		#endregion

		#region ** MergeWith
		/// <summary>
		/// Merges the theme object into the current theme.  It does not
		/// overwrite any existing styles.
		/// </summary>
		/// <param name="aStyleTheme">Theme to merge.</param>
		public void MergeWith(object aStyleTheme)
		{
			// Same casting and reflection rules as CopyFrom. Only the merge semantics of each item
			// differ.
			Component aTheme = (Component)aStyleTheme;
			for (int i = 0; i < GetItemCount(); i++)
			{
				object item = GetItem(i, true);
				if(item is Style)
				{
					string propertyName = GetItemNameAt(i);
					Style outerStyle = aTheme.GetType().InvokeMember(propertyName, BindingFlags.GetProperty,null, aTheme, null) as Style;
					if(outerStyle != null)
						((Style) item).MergeWith(outerStyle);
				}
				else if (item is IC1Style)
				{
					string propertyName = GetItemNameAt(i);
					IC1Style outerStyle = aTheme.GetType().InvokeMember(propertyName, BindingFlags.GetProperty,null, aTheme, null) as IC1Style;
					if ( outerStyle != null )
						((IC1Style) item).MergeWith(outerStyle);
				}
			}
		}
		#endregion

		#region ** GetItem
		/// <summary>
		/// Gets theme item with the specified index.
		/// </summary>
		/// <param name="Index">Index of item.</param>
		/// <param name="forceCreation">Item will be created, if it does not exist.</param>
		/// <returns>Item</returns>
		private object	GetItem(int Index, bool forceCreation)
		{
			return GetItem(Index, forceCreation, false);
		}
		#endregion

		#region ** GetItem
		/// <summary>
		/// Gets theme item with the specified index.
		/// </summary>
		/// <param name="Index">Index of item.</param>
		/// <param name="forceCreation">Item will be created, if it does not exist.</param>
		/// <param name="getNameOnly">Returns just name of the item.</param>
		/// <returns>if getNameOnly parameter is not set to <c>true</c>
		/// the in item will be returned, otherwise will be returned
		/// string - item name.</returns>
		private object	GetItem(int Index, bool forceCreation, bool getNameOnly)
		{
			// Index order: 0 CaptionButtons, 1 DialogBorder, 2 ContentStyle, 3 CaptionStyle. View
			// state slots depend on this order. Any other index returns null.
			switch(Index)
			{
				case 0:
					// The name is returned only together with forceCreation. With forceCreation
					// false the raw field is returned, which may be null.
					if(forceCreation)
						return getNameOnly ? "CaptionButtons" : (object)this.CaptionButtons;
					else
						return this.m_captionButtons;
				case 1:
					if(forceCreation)
						return getNameOnly ? "DialogBorder" : (object)this.DialogBorder;
					else
						return this.m_dialogBorder;
				case 2:
					if(forceCreation)
						return getNameOnly ? "ContentStyle" : (object)this.ContentStyle;
					else
						return this.m_contentStyle;
				case 3:
					if(forceCreation)
						return getNameOnly ? "CaptionStyle" : (object)this.CaptionStyle;
					else
						return this.m_captionStyle;
			}
			return null;
		}
		#endregion

		#region ** GetItemNameAt
		/// <summary>
		/// Gets item name at the specified index.
		/// </summary>
		/// <param name="Index">Index of item.</param>
		/// <returns>Item name.</returns>
		private string	GetItemNameAt(int Index)
		{
			// Passes forceCreation true because GetItem returns the name only on that path.
			return (string)GetItem(Index, true, true);
		}
		#endregion

		#region ** GetItemCount
		/// <summary>
		/// Gets total count of items in the theme.
		/// </summary>
		/// <returns>Count of items.</returns>
		private int GetItemCount()
		{
			// Must equal the number of cases in GetItem. It also fixes the length of the saved
			// view state array.
			return 4;
		}
		#endregion

		#endregion
		#region IC1UrlResolutionService Members

		/// <summary>
		/// Resolves the cleint URL or resource path by returning the relativeUrl non-modified.
		/// </summary>
		/// <param name="relativeUrl"></param>
		/// <returns></returns>
		public string ResolveClientUrlOrResource(string relativeUrl)
		{
			return relativeUrl;
		}

		#endregion
	}
	#endregion

	#region ** ViewStateClass Class
	/// <summary>
	/// A custom state interface that contains a protected <see cref="P:ViewStateClass.ViewState"/> property, which is a shareable <see cref="T:System.Web.UI.StateBag"/>
	/// data structure. The class implements <see cref="T:System.Web.UI.IStateManager"/>. The <see cref="P:ViewStateClass.ViewState"/> property is a <see cref="T:System.Web.UI.StateBag"/> through which you can access the interface inheriting from
	/// <see cref="T:ViewStateClass"/>.
	/// </summary>
	/// <remarks>This class inherits from <see cref="T:System.Web.UI.IStateManager"/>.
	/// Use this class if you do not use ViewState for state management.</remarks>
	[EditorBrowsable(EditorBrowsableState.Never)]
	public abstract class ViewStateClass : IStateManager
	{
		#region ** fields
		private StateBag  _stateBag;
		private bool      _marked;
		#endregion

		#region ** ctor

		#region overloads
		/// <summary>
		/// Initializes a new instance of the <see cref="ViewStateClass"/> class.
		/// </summary>
		internal ViewStateClass(bool track)
		{
			// Tracking starts at construction by default, so values set right after creation are
			// already saved.
			if(track)
				TrackViewState();
		}
		/// <summary>
		/// Initializes a new instance of the <see cref="ViewStateClass"/> class.
		/// </summary>
		internal ViewStateClass() : this(true)
		{
			
		}
		#endregion
		#endregion

		#region ViewState-like behavior


		#region public
		/// <summary>
		/// Resets value of the class.
		/// </summary>
		internal virtual void Reset()
		{
			// Clearing removes every stored value, so each property getter falls back to its
			// default.
			ViewState.Clear();
		}

		/// <summary>
		/// Marks the target dirty.
		/// </summary>
		protected virtual internal void SetDirty()
		{
			// With no bag yet there is nothing stored to mark dirty.
			if (_stateBag != null)
			{
				_stateBag.SetDirty(true);
			}
		}
		#endregion

		#region protected

		/// <summary>
		/// Gets a value indicating whether this class instance is tracking ViewState changes.
		/// </summary>
		protected bool IsTrackingViewState
		{
			get { return _marked; }
		}

		/// <summary>
		/// Gets a <see cref="T:System.Web.UI.StateBag"/>
		/// </summary>
		protected StateBag ViewState
		{
			get
			{
				if (_stateBag == null)
				{
					// Created on first use. If tracking started earlier, the new bag tracks
					// immediately, so its first values are saved.
					_stateBag = new StateBag();
					if (IsTrackingViewState)
						((IStateManager) _stateBag).TrackViewState();
				}
				return _stateBag;
			}
		}
		
		/// <summary>
		/// Load ViewState as part of <see cref="T:System.Web.UI.IStateManager">IStateManager</see>
		/// implementation.
		/// </summary>
		/// <param name="savedState">Previously saved ViewState.</param>
		protected virtual void LoadViewState(object savedState)
		{
			if (savedState != null)
            {
                ((IStateManager)ViewState).LoadViewState(savedState);
            }
        }
		
		/// <summary>
		/// Save ViewState as part of <see cref="T:System.Web.UI.IStateManager">IStateManager</see>
		/// implementation.
		/// </summary>
		protected virtual object SaveViewState()
        {
            // Returns null when no value was ever set. LoadViewState treats null as "nothing to
            // restore".
            if (_stateBag == null)
            {
                return null;
            }
            return ((IStateManager)_stateBag).SaveViewState();
        }

		/// <summary>
		/// Sets "dirty" flag as part of <see cref="T:System.Web.UI.IStateManager">IStateManager</see>
		/// implementation.
		/// </summary>
		protected virtual void TrackViewState()
        {
            // The flag is set even without a bag, so a bag created later still tracks through the
            // ViewState getter.
            _marked = true;
            if (_stateBag != null)
            {
                ((IStateManager)_stateBag).TrackViewState();
            }
        }
		#endregion

		#endregion

		#region IStateManager Members

		bool IStateManager.IsTrackingViewState
        {
            get { return IsTrackingViewState; }
        }

        void IStateManager.LoadViewState(object savedState)
        {
            LoadViewState(savedState);
        }

        object IStateManager.SaveViewState()
        {
            return SaveViewState();
        }

        void IStateManager.TrackViewState()
        {
            TrackViewState();
        }


		#endregion

		#region helpers
		/// <summary>
		/// True when every element is null, and also for an empty array.
		/// </summary>
		internal static bool AllIsNull(object[] values)
		{
			return Array.TrueForAll(values, delegate(object value) { return value == null; });
		}
		#endregion
	}
	#endregion

	#region ** DialogBorder Class
	/// <summary>
	/// Specifies the set of images defining the borders of the <see cref="T:C1.Web.Editor.T:C1WebDialog"/>.
	/// </summary>
	[TypeConverter(typeof(CaptionTypeConverter))]
	public class DialogBorder : ViewStateClass, IClientObjectProvider, IC1Style
	{
		private IC1UrlResolutionService _owner;
		/// <summary>
		/// The owner resolves border image URLs for the client object and must not be null.
		/// </summary>
		internal DialogBorder(IC1UrlResolutionService owner)
		{
			_owner = owner;
			System.Diagnostics.Trace.Assert(_owner != null);
		}

        #region object model
		/// <summary>
		/// Gets or sets the location of an image for the bottom border of <see cref="T:C1.Web.Editor.T:C1WebDialog"/>.
		/// </summary>
		[
		C1Description("DialogBorder.BottomUrl", "Gets or sets the location of an image for the bottom border of C1WebDialog."),
		DefaultValue(""),
		NotifyParentProperty(true), 
		Editor(typeof(System.Web.UI.Design.ImageUrlEditor), typeof(UITypeEditor))
		]
		public string BottomUrl
		{
			// A null or missing entry reads as an empty string, so "unset" and "" look the same to
			// callers and to MergeWith.
			get { return (string)ViewState["BottomUrl"] ?? string.Empty; }
			set { ViewState["BottomUrl"] = value; }
		}

		/// <summary>
		/// Gets or sets the location of an image for the left border of <see cref="T:C1.Web.Editor.T:C1WebDialog"/>.
		/// </summary>
		[
		C1Description("DialogBorder.LeftUrl", "Gets or sets the location of an image for the left border of C1WebDialog."),
		DefaultValue(""),
		NotifyParentProperty(true), 
		Editor(typeof(System.Web.UI.Design.ImageUrlEditor), typeof(UITypeEditor))
		]
		public string LeftUrl
		{
			get { return (string)ViewState["LeftUrl"] ?? string.Empty; }
			set { ViewState["LeftUrl"] = value; }
		}

		/// <summary>
		/// Gets or sets the location of an image for the left bottom border of <see cref="T:C1.Web.Editor.T:C1WebDialog"/>.
		/// </summary>
		[
		C1Description("DialogBorder.LeftBottomUrl", "Gets or sets the location of an image for the left bottom border of C1WebDialog."),
		DefaultValue(""),
		NotifyParentProperty(true), 
		Editor(typeof(System.Web.UI.Design.ImageUrlEditor), typeof(UITypeEditor))
		]
		public string LeftBottomUrl
		{
			get { return (string)ViewState["LeftBottomUrl"] ?? string.Empty; }
			set { ViewState["LeftBottomUrl"] = value; }
		}
	
		/// <summary>
		/// Gets or sets the location of an image for the left top border of <see cref="T:C1.Web.Editor.T:C1WebDialog"/>.
		/// </summary>
		[
		C1Description("DialogBorder.LeftTopUrl", "Gets or sets the location of an image for the left top border of C1WebDialog."),
		DefaultValue(""),
		NotifyParentProperty(true), 
		Editor(typeof(System.Web.UI.Design.ImageUrlEditor), typeof(UITypeEditor))
		]
		public string LeftTopUrl
		{
			get { return (string)ViewState["LeftTopUrl"] ?? string.Empty; }
			set { ViewState["LeftTopUrl"] = value; }
		}
	
		/// <summary>
		/// Gets or sets the location of an image for the right border of <see cref="T:C1.Web.Editor.T:C1WebDialog"/>.
		/// </summary>
		[
		C1Description("DialogBorder.RightUrl", "Gets or sets the location of an image for the right border of C1WebDialog."),
		DefaultValue(""),
		NotifyParentProperty(true), 
		Editor(typeof(System.Web.UI.Design.ImageUrlEditor), typeof(UITypeEditor))
		]
		public string RightUrl
		{
			get { return (string)ViewState["RightUrl"] ?? string.Empty; }
			set { ViewState["RightUrl"] = value; }
		}

		/// <summary>
		/// Gets or sets the location of an image for the right bottom border of <see cref="T:C1.Web.Editor.T:C1WebDialog"/>.
		/// </summary>
		[
		C1Description("DialogBorder.RightBottomUrl", "Gets or sets the location of an image for the right bottom border of C1WebDialog."),
		DefaultValue(""),
		NotifyParentProperty(true), 
		Editor(typeof(System.Web.UI.Design.ImageUrlEditor), typeof(UITypeEditor))
		]
		public string RightBottomUrl
		{
			get { return (string)ViewState["RightBottomUrl"] ?? string.Empty; }
			set { ViewState["RightBottomUrl"] = value; }
		}
	
		/// <summary>
		/// Gets or sets the location of an image for the right top border of <see cref="T:C1.Web.Editor.T:C1WebDialog"/>.
		/// </summary>
		[
		C1Description("DialogBorder.RightTopUrl", "Gets or sets the location of an image for the right top border of C1WebDialog."),
		DefaultValue(""),
		NotifyParentProperty(true), 
		Editor(typeof(System.Web.UI.Design.ImageUrlEditor), typeof(UITypeEditor))
		]
		public string RightTopUrl
		{
			get { return (string)ViewState["RightTopUrl"] ?? string.Empty; }
			set { ViewState["RightTopUrl"] = value; }
		}

		/// <summary>
		/// Gets or sets the location of an image for the top border of <see cref="T:C1.Web.Editor.T:C1WebDialog"/>.
		/// </summary>
		[
		C1Description("DialogBorder.TopUrl", "Gets or sets the location of an image for the top border of C1WebDialog."),
		DefaultValue(""),
		NotifyParentProperty(true), 
		Editor(typeof(System.Web.UI.Design.ImageUrlEditor), typeof(UITypeEditor))
		]
		public string TopUrl
		{
			get { return (string)ViewState["TopUrl"] ?? string.Empty; }
			set { ViewState["TopUrl"] = value; }
		}
		#endregion

		#region IClientObjectProvider Members
		object IClientObjectProvider.Value()
        {
            // Each call builds a new wrapper. The URLs are resolved when its properties are read,
            // not here.
            return new _DialogBorder(this, _owner);
        }
		#endregion

		/// <summary>
		/// Copies the specified style object and overwrites it with the style
		/// specified in the Style parameter.
		/// </summary>
		/// <param name="aStyle">Style information to merge into the Style. The Style to
		/// overwrite.</param>
		public void CopyFrom(object aStyle)
		{
			// Any argument that is not a DialogBorder, including null, is ignored. Every URL is
			// overwritten, empty values included.
			if(aStyle is DialogBorder)
			{
				DialogBorder border = aStyle as DialogBorder;
				BottomUrl = border.BottomUrl;
				LeftBottomUrl = border.LeftBottomUrl;
				LeftTopUrl = border.LeftTopUrl;
				LeftUrl = border.LeftUrl;
				RightBottomUrl = border.RightBottomUrl;
				RightTopUrl = border.RightTopUrl;
				RightUrl = border.RightUrl;
				TopUrl = border.TopUrl;
			}
		}

		/// <summary>
		/// Merges an empty <see cref="C1.Web.Editor.DialogBorder"/> into the current <see cref="C1.Web.Editor.DialogBorder"/>.        
		/// This method does not overwrite any existing styles and it is useful for merging <see cref="C1.Web.Editor.DialogBorder"/> 
		/// loaded from file to another <see cref="C1.Web.Editor.DialogBorder"/>. 
		/// Use <see cref="C1.Web.Editor.DialogBorder.CopyFrom"/> to overwrite existing styles.
		/// </summary>
		/// <param name="aStyle">Contains information to merge into the Style.</param>
		public void MergeWith(object aStyle)
		{
			// Only URLs that are empty here are filled from aStyle, so values that are already set
			// win. Arguments that are not a DialogBorder are ignored.
			if(aStyle is DialogBorder)
			{
				DialogBorder border = aStyle as DialogBorder;
				if (BottomUrl == string.Empty)
					BottomUrl = border.BottomUrl;
				if (LeftBottomUrl == string.Empty)
					LeftBottomUrl = border.LeftBottomUrl;
				if (LeftTopUrl == string.Empty)
					LeftTopUrl = border.LeftTopUrl;
				if (LeftUrl == string.Empty)
					LeftUrl = border.LeftUrl;
				if (RightBottomUrl == string.Empty)
					RightBottomUrl = border.RightBottomUrl;
				if (RightTopUrl == string.Empty)
					RightTopUrl = border.RightTopUrl;
				if (RightUrl == string.Empty)
					RightUrl = border.RightUrl;
				if (TopUrl == string.Empty)
					TopUrl = border.TopUrl;
			}
		}

		/// <summary>
		/// Resets the properties of this derived <see cref="System.Web.UI.WebControls.Style"/> to their default values.
		/// </summary>
		public void Reset()
		{
			// This stores empty strings instead of removing the keys. The getters read them the
			// same way as unset values.
			BottomUrl = string.Empty;
			LeftBottomUrl = string.Empty;
			LeftTopUrl = string.Empty;
			LeftUrl = string.Empty;
			RightBottomUrl = string.Empty;
			RightTopUrl = string.Empty;
			RightUrl = string.Empty;
			TopUrl = string.Empty;
		}
		
		/// <summary>
		/// Client-side view of the border. The camel-case property names are the names the client
		/// sees, and every URL passes through the resolver.
		/// </summary>
		private class _DialogBorder
        {
            private DialogBorder _root;
            private IC1UrlResolutionService _resolver;
			public _DialogBorder(DialogBorder root, IC1UrlResolutionService resolver)
            {
                this._root = root;
                this._resolver = resolver;
				System.Diagnostics.Trace.Assert(this._root != null);
				System.Diagnostics.Trace.Assert(this._resolver != null);
            }

            /// <summary>
            /// An empty URL is also passed to the resolver, and the default resolver returns it
            /// unchanged.
            /// </summary>
            public string bottomUrl
            {
				get { return this._resolver.ResolveClientUrlOrResource(this._root.BottomUrl); }
            }

            public string leftUrl
            {
				get { return this._resolver.ResolveClientUrlOrResource(this._root.LeftUrl); }
            }

            public string leftBottomUrl
            {
				get { return this._resolver.ResolveClientUrlOrResource(this._root.LeftBottomUrl); }
            }

            public string leftTopUrl
            {
				get { return this._resolver.ResolveClientUrlOrResource(this._root.LeftTopUrl); }
            }

            public string rightUrl
            {
				get { return this._resolver.ResolveClientUrlOrResource(this._root.RightUrl); }
            }
	
            public string rightBottomUrl
            {
				get { return this._resolver.ResolveClientUrlOrResource(this._root.RightBottomUrl); }
            }

            public string rightTopUrl
            {
				get { return this._resolver.ResolveClientUrlOrResource(this._root.RightTopUrl); }
            }

            public string topUrl
            {
				get { return this._resolver.ResolveClientUrlOrResource(this._root.TopUrl); }
            }
        }
	}
	#endregion

	#region ** CursorStyleConverter Class
	/// <summary>
	/// Converts the CursorStyle enumeration to string and vice versa.
	/// </summary>
	public class CursorStyleConverter : TypeConverter
	{
		#region ** ctor

		/// <summary>
		/// Initializes a new instance of the <see cref="CursorStyleConverter"/> class.
		/// </summary>
		public CursorStyleConverter() : base()
		{
		}
		#endregion

		#region ** overrides
		/// <summary>
		/// Converts the given object to the type of this converter, using the specified context and culture information.
		/// </summary>
		/// <param name="context">An ITypeDescriptorContext that provides a format context. </param>
		/// <param name="culture">A CultureInfo. If null is passed, the current culture is assumed.</param>
		/// <param name="value">The Object to convert. </param>
		/// <returns>An Object that represents the converted value. </returns>
		public override object ConvertFrom(ITypeDescriptorContext context, System.Globalization.CultureInfo culture, object value)
		{
			// Any conversion failure returns null instead of throwing.
			try
			{
				return base.ConvertFrom (context, culture, value);
			}
			catch(Exception)
			{
				return null;
			}
		}
	
		/// <summary>
		/// Converts the given value object to the specified type, using the specified context and culture information.
		/// </summary>
		/// <param name="context">An ITypeDescriptorContext that provides a format context.</param>
		/// <param name="culture">A CultureInfo. If null is passed, the current culture is assumed.</param>
		/// <param name="value">The Object to convert. </param>
		/// <param name="destinationType">The Type to convert the value parameter to. </param>
		/// <returns>An Object that represents the converted value.</returns>
		public override Object ConvertTo(ITypeDescriptorContext context, System.Globalization.CultureInfo culture, Object value, Type destinationType)
		{
			// Any conversion failure returns null instead of throwing.
			try
			{
				return base.ConvertTo (context, culture, value, destinationType);
			}
			catch(Exception)
			{
				return null;
			}
		}
		#endregion

		#region ** implementation
		/// <summary>
		/// Maps each enum value to its CSS cursor keyword, turning the underscore into a hyphen;
		/// for example ne_resize becomes "ne-resize".
		/// </summary>
		internal static string ToCssValue(CursorStyleEnum value)
		{
			switch(value)
			{
				// NotSet gives an empty string, meaning no cursor declaration.
				case CursorStyleEnum.NotSet: return "";
				case CursorStyleEnum.Default: return "default";
				case CursorStyleEnum.crosshair: return "crosshair";
				case CursorStyleEnum.e_resize: return "e-resize";
				case CursorStyleEnum.help: return "help";
				case CursorStyleEnum.move: return "move";
				case CursorStyleEnum.n_resize: return "n-resize";
				case CursorStyleEnum.ne_resize: return "ne-resize";
				case CursorStyleEnum.nw_resize: return "nw-resize";
				case CursorStyleEnum.pointer: return "pointer";
				case CursorStyleEnum.progress: return "progress";
				case CursorStyleEnum.s_resize: return "s-resize";
				case CursorStyleEnum.se_resize: return "se-resize";
				case CursorStyleEnum.sw_resize: return "sw-resize";
				case CursorStyleEnum.text: return "text";
				case CursorStyleEnum.w_resize: return "w-resize";
				case CursorStyleEnum.wait: return "wait";
			}
			// A value with no matching case also gives an empty string, the same result as NotSet.
			return "";
		}
		#endregion

	}
	#endregion

}
