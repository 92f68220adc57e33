/*
 * Dialog styles that keep their settings in ViewState and can emit them as CSS text or as small
 * client-side wrapper objects. C1BaseStyle builds CSS text by running FillStyleAttributes against
 * a throwaway div, and it hands out a wrapper through IClientObjectProvider.
 * C1WebDialogContentStyle adds a background image URL and horizontal and vertical alignment, with
 * its own copy, merge, reset and empty rules. CaptionElement stores an image URL and a vertical
 * alignment, and its wrapper resolves the image URL through the owner given at construction. Each
 * wrapper reads its style live, so it reflects later changes.
 */
using System.ComponentModel;
using System.Web.UI;
using System.Web.UI.Design;
using System.Web.UI.WebControls;
using C1.Util.Localization;
using System.Diagnostics;
using System.Drawing.Design;

namespace C1.Web.Editor
{
	public class C1BaseStyle : Style, IStateManager, IClientObjectProvider
	{
		/// <summary>
		/// Used by the content style to resolve its background image URL. When this is null, the
		/// URL resolver passed to FillStyleAttributes is used instead.
		/// </summary>
		internal IC1UrlResolutionService _owner;

		public C1BaseStyle(StateBag state)
			: base(state)
		{ }

		public C1BaseStyle()
			: base()
		{ }

		internal string CssText
		{
			get
			{
				// A temporary div control serves as the URL resolver. The collection's serialized
				// Value becomes the text, and null becomes an empty string.
				WebControl c = new WebControl(HtmlTextWriterTag.Div);

				this.FillStyleAttributes(c.Style, c);

				if (c.Style.Value != null)
				{
					return c.Style.Value;
				}
				else
				{
					return string.Empty;
				}
			}
		}

		/// <summary>
		/// Returns a new wrapper on every call. Derived styles override this so
		/// IClientObjectProvider.Value exposes their extra properties.
		/// </summary>
		internal virtual object ClientObj
		{
			get
			{
				return new _C1BaseStyle(this);
			}
		}

		/// <summary>
		/// A key counts as set whenever ViewState holds a non-null entry for it, even if that entry
		/// equals the property's default.
		/// </summary>
		protected internal virtual bool IsSet(string key)
		{
			return ViewState[key] != null;
		}

		protected internal virtual void Remove(string key)
		{
			ViewState.Remove(key);
		}

		/// <summary>
		/// The explicit IStateManager.LoadViewState routes through this virtual member so a derived
		/// style can change how state is loaded.
		/// </summary>
		internal virtual void _LoadViewState(object state)
		{
			this.LoadViewState(state);
		}

		void IStateManager.LoadViewState(object state)
		{
			this._LoadViewState(state);
		}

		#region IClientObjectProvider Members

		object IClientObjectProvider.Value()
		{
			return this.ClientObj;
		}

		#endregion

		/// <summary>
		/// Client-side view of a style with lowercase property names. Each property reads the node
		/// again on every access.
		/// </summary>
		internal class _C1BaseStyle
		{
			private C1BaseStyle _node;

			public _C1BaseStyle(C1BaseStyle node)
			{
				this._node = node;

				System.Diagnostics.Trace.Assert(this._node != null);
			}

			public string cssClass
			{
				get
				{
					return this._node.CssClass;
				}
			}

			public string cssText
			{
				get
				{
					return this._node.CssText;
				}
			}

			protected C1BaseStyle Node
			{
				get
				{
					return this._node;
				}
			}
		}
	}

	public class C1WebDialogContentStyle : C1BaseStyle
	{
		/// <summary>
		/// ViewState keys shared by the properties and by IsEmpty, CopyFrom, MergeWith and Reset.
		/// </summary>
		const string sBackUrl = "BackUrl";
		const string sHorizontalAlign = "HorizontalAlign";
		const string sVerticalAlign = "VerticalAlign";

		public C1WebDialogContentStyle()
			: base()
		{ }

		[
		NotifyParentProperty(true),
		DefaultValue(""),
		C1Category("Appearance"),
		C1Description("C1WebDialogContentStyle.BackgroundImageUrl", "Gets or sets the URL of the background image for the area of a C1WebDialog."),
		Editor(typeof(System.Web.UI.Design.ImageUrlEditor), typeof(System.Drawing.Design.UITypeEditor))
		]
		public string BackgroundImageUrl
		{
			get
			{
				return (ViewState[sBackUrl] != null ? (string)ViewState[sBackUrl] : string.Empty);
			}
			set
			{
				ViewState[sBackUrl] = value;
			}
		}

		/// <summary>
		/// The getter always reports Unit.Empty and assignments are discarded, so no height can be
		/// set through this property.
		/// </summary>
		[
		Browsable(false),
		EditorBrowsable(EditorBrowsableState.Never),
		DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)
		]
		public new Unit Height
		{
			get
			{
				return Unit.Empty;
			}
			set
			{ }
		}

		/// <summary>
		/// An unset value reads as Left, which matches the DefaultValue attribute.
		/// </summary>
		[
		NotifyParentProperty(true),
		DefaultValue(HorizontalAlign.Left),
		C1Description("C1WebDialogContentStyle.HorizontalAlign", "Gets or sets the horizontal alignment of the elements within its container.")
		]
		public HorizontalAlign HorizontalAlign
		{
			get
			{
				return (ViewState[sHorizontalAlign] != null ? (HorizontalAlign)ViewState[sHorizontalAlign] : HorizontalAlign.Left);
			}
			set
			{
				ViewState[sHorizontalAlign] = value;
			}
		}

		[
		NotifyParentProperty(true),
		DefaultValue(VerticalAlign.Top),
		C1Description("C1WebDialogContentStyle.VerticalAlign", "Gets or sets the vertical alignment of the elements within its container.")
		]
		public VerticalAlign VerticalAlign
		{
			get
			{
				return (ViewState[sVerticalAlign] != null ? (VerticalAlign)ViewState[sVerticalAlign] : VerticalAlign.Top);
			}
			set
			{
				ViewState[sVerticalAlign] = value;
			}
		}

		[
		Browsable(false),
		EditorBrowsable(EditorBrowsableState.Never),
		DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)
		]
		public new Unit Width
		{
			get
			{
				return Unit.Empty;
			}
			set
			{ }
		}

		[
		Browsable(false),
		DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)
		]
		public override bool IsEmpty
		{
			get
			{
				// Empty only when the base style is empty and none of the three extra keys is
				// present in ViewState.
				return base.IsEmpty && !IsSet(sBackUrl) && !IsSet(sHorizontalAlign) && !IsSet(sVerticalAlign);
			}
		}

		/// <summary>
		/// Null or empty sources are ignored. If the source has a non-empty RegisteredCssClass,
		/// each key the source sets is removed here instead of copied. Otherwise each key the
		/// source sets is copied, and keys it leaves unset keep this style's values.
		/// </summary>
		public override void CopyFrom(Style s)
		{
			if (s != null && !s.IsEmpty)
			{
				base.CopyFrom(s);

				C1WebDialogContentStyle e = s as C1WebDialogContentStyle;
				if (e != null)
				{
					if (e.RegisteredCssClass.Length > 0)
					{
						if (e.IsSet(sBackUrl))
						{
							this.Remove(sBackUrl);
						}

						if (e.IsSet(sHorizontalAlign))
						{
							this.Remove(sHorizontalAlign);
						}

						if (e.IsSet(sVerticalAlign))
						{
							this.Remove(sVerticalAlign);
						}
					}
					else
					{
						if (e.IsSet(sBackUrl))
						{
							this.BackgroundImageUrl = e.BackgroundImageUrl;
						}

						if (e.IsSet(sHorizontalAlign))
						{
							this.HorizontalAlign = e.HorizontalAlign;
						}

						if (e.IsSet(sVerticalAlign))
						{
							this.VerticalAlign = e.VerticalAlign;
						}
					}
				}
			}
		}

		/// <summary>
		/// When this style is empty, the call becomes CopyFrom and returns, so the
		/// RegisteredCssClass removal rule applies. Otherwise a source without a registered class
		/// fills only the keys this style lacks. For example, if this style sets only VerticalAlign
		/// and the source sets all three keys, only BackgroundImageUrl and HorizontalAlign are
		/// taken.
		/// </summary>
		public override void MergeWith(Style s)
		{
			if (s != null && !s.IsEmpty)
			{
				if (this.IsEmpty)
				{
					this.CopyFrom(s);
					return;
				}

				base.MergeWith(s);

				C1WebDialogContentStyle e = s as C1WebDialogContentStyle;
				if (e != null && e.RegisteredCssClass.Length == 0)
				{
					if (e.IsSet(sBackUrl) && !IsSet(sBackUrl))
					{
						this.BackgroundImageUrl = e.BackgroundImageUrl;
					}

					if (e.IsSet(sHorizontalAlign) && !IsSet(sHorizontalAlign))
					{
						this.HorizontalAlign = e.HorizontalAlign;
					}

					if (e.IsSet(sVerticalAlign) && !IsSet(sVerticalAlign))
					{
						this.VerticalAlign = e.VerticalAlign;
					}
				}
			}
		}

		/// <summary>
		/// Removes the three extra keys rather than assigning defaults, so IsSet and IsEmpty treat
		/// them as unset afterward.
		/// </summary>
		public override void Reset()
		{
			base.Reset();

			Remove(sBackUrl);
			Remove(sHorizontalAlign);
			Remove(sVerticalAlign);
		}

		internal override object ClientObj
		{
			get
			{
				return new _C1WebDialogContentStyle(this);
			}
		}

		/// <summary>
		/// The background image URL is resolved through _owner when one is present, and otherwise
		/// through urlResolver; the CssText path supplies a div for that.
		/// </summary>
		protected override void FillStyleAttributes(CssStyleCollection attributes, IUrlResolutionService urlResolver)
		{
			base.FillStyleAttributes(attributes, urlResolver);

			if (!string.IsNullOrEmpty(this.BackgroundImageUrl))
			{
				IC1UrlResolutionService helper = this._owner;
				string url = "";
				if (helper != null)
				{
					url = helper.ResolveClientUrlOrResource(this.BackgroundImageUrl);
				}
				else
				{
					url = urlResolver.ResolveClientUrl(this.BackgroundImageUrl);
				}
				attributes.Add(HtmlTextWriterStyle.BackgroundImage, string.Format("url({0})", url));
			}
			// Because an unset value reads as Left, a text-align entry is written even when the
			// property was never assigned. Only an explicit NotSet suppresses it.
			if (HorizontalAlign != HorizontalAlign.NotSet)
			{
				// The enum's integer value indexes AlignmentNames.HorizontalAlignValues.
				attributes.Add(HtmlTextWriterStyle.TextAlign, AlignmentNames.HorizontalAlignValues[(int)HorizontalAlign]);
			}
			if (VerticalAlign != VerticalAlign.NotSet)
			{
				attributes.Add(HtmlTextWriterStyle.VerticalAlign, AlignmentNames.VerticalAlignValues[(int)VerticalAlign]);
			}
		}

		/// <summary>
		/// Keeps its own typed reference to the node so it can read HorizontalAlign, which the base
		/// wrapper cannot see.
		/// </summary>
		internal class _C1WebDialogContentStyle : _C1BaseStyle
		{
			private C1WebDialogContentStyle _node;

			public _C1WebDialogContentStyle(C1WebDialogContentStyle node)
				: base(node)
			{
				this._node = node;
			}

			public string horizontalAlign
			{
				get
				{
					return AlignmentNames.HorizontalAlignValues[(int)this._node.HorizontalAlign];
				}
			}
		}
	}

	/// <summary>
	/// Hides Width in the same way the content style does: reads return Unit.Empty and writes are
	/// dropped.
	/// </summary>
	public class C1WebDialogBarStyle : C1BaseStyle
	{
		[
		Browsable(false),
		EditorBrowsable(EditorBrowsableState.Never),
		DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)
		]
		public new Unit Width
		{
			get
			{
				return Unit.Empty;
			}
			set
			{ }
		}

	}

	/// <summary>
	/// Caption settings live in ViewState. The owner passed to the internal constructor resolves
	/// the image URL for the client wrapper.
	/// </summary>
	[
	TypeConverter(typeof(CaptionTypeConverter)),
	]
	public class CaptionElement : ViewStateClass, IClientObjectProvider, IC1Style
	{
		protected IC1UrlResolutionService _owner;

		internal CaptionElement(IC1UrlResolutionService owner)
		{
			this._owner = owner;
		}

		[
		RefreshProperties(RefreshProperties.All),
		NotifyParentProperty(true),
		DefaultValue(""),
		C1Description("CaptionElement.ImageUrl", "Gets or sets the location of an image to display in the caption box of the C1WebDialog."),
		Editor(typeof(System.Web.UI.Design.ImageUrlEditor), typeof(System.Drawing.Design.UITypeEditor))
		]
		public string ImageUrl
		{
			get
			{
				return (ViewState["ImageUrl"] != null) ? (string)ViewState["ImageUrl"] : string.Empty;
			}
			set
			{
				ViewState["ImageUrl"] = value;
			}
		}

		[
		NotifyParentProperty(true),
		DefaultValue(VerticalAlign.Middle),
		C1Description("CaptionElement.VerticalAlign", "Gets or sets the vertical alignment of the element within the caption box of the C1WebDialog."),
		RefreshProperties(RefreshProperties.All)
		]
		public VerticalAlign VerticalAlign
		{
			get
			{
				// An unset value reads as Middle.
				return (ViewState["VerticalAlign"] != null) ? (VerticalAlign)ViewState["VerticalAlign"] : VerticalAlign.Middle;
			}
			set
			{
				ViewState["VerticalAlign"] = value;
			}
		}

		/// <summary>
		/// Passes the owner as the wrapper's resolver.
		/// </summary>
		internal virtual object ClientObj
		{
			get
			{
				return new _CaptionElement(this._owner, this);
			}
		}

		#region IClientObjectProvider Members

		object IClientObjectProvider.Value()
		{
			return this.ClientObj;
		}

		#endregion

		#region IC1Style Members

		/// <summary>
		/// Null sources and non-CaptionElement sources are ignored. Both values are always written,
		/// so after a copy both keys are present even if the source only had defaults.
		/// </summary>
		public virtual void CopyFrom(object aStyle)
		{
			if (aStyle != null && aStyle is CaptionElement)
			{
				CaptionElement e = (CaptionElement)aStyle;
				this.ImageUrl = e.ImageUrl;
				this.VerticalAlign = e.VerticalAlign;
			}
		}

		/// <summary>
		/// ImageUrl is taken only when this one is the empty string. VerticalAlign is taken only
		/// when this one reads NotSet. An unset alignment reads as Middle, so it is not filled;
		/// only an explicit NotSet, such as the one left by Reset, accepts the other's value.
		/// </summary>
		public virtual void MergeWith(object aStyle)
		{
			if (aStyle != null && aStyle is CaptionElement)
			{
				CaptionElement e = (CaptionElement)aStyle;
				if (this.ImageUrl == string.Empty)
				{
					this.ImageUrl = e.ImageUrl;
				}
				if (this.VerticalAlign == VerticalAlign.NotSet)
				{
					this.VerticalAlign = e.VerticalAlign;
				}
			}
		}

		/// <summary>
		/// Writes explicit values instead of removing keys. Leaving VerticalAlign at NotSet lets a
		/// later MergeWith fill it.
		/// </summary>
		public virtual void Reset()
		{
			this.ImageUrl = string.Empty;
			this.VerticalAlign = VerticalAlign.NotSet;
		}

		#endregion

		internal class _CaptionElement
		{
			private CaptionElement _node;

			private IC1UrlResolutionService _resolver;

			public _CaptionElement(IC1UrlResolutionService aUrlResolver, CaptionElement node)
			{
				this._node = node;
				this._resolver = aUrlResolver;
			}

			public string imageUrl
			{
				get
				{
					// Resolved through the owner on every read, so the client always sees the
					// current ImageUrl.
					return this._resolver.ResolveClientUrlOrResource(this._node.ImageUrl);
				}
			}

			public string verticalAlign
			{
				get
				{
					// The enum's integer value indexes AlignmentNames.VerticalAlignValues.
					return AlignmentNames.VerticalAlignValues[(int)this._node.VerticalAlign];
				}
			}

			protected CaptionElement Node
			{
				get
				{
					return this._node;
				}
			}

			protected IC1UrlResolutionService Resolver
			{
				get
				{
					return this._resolver;
				}
			}
		}
	}
}
