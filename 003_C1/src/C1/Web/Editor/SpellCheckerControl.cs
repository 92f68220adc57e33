#region imports
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.HtmlControls;
using System.Collections.Generic;
using System;
using System.ComponentModel;
using System.Collections.Specialized;
using System.Drawing;
using System.IO;
using System.Reflection;


#endregion

namespace C1.Web.Editor
{
	#region SpellCheckerControl class


	///<summary>
	///Control that checks text and suggests spelling suggestions.
	///</summary>
	[ToolboxData("<{0}:C1WebSpellChecker runat=\"server\" Width=\"515px\" Height=\"280px\"></{0}:C1WebSpellChecker>")]
	public class SpellCheckerControl : PalominoAjaxControlBase, IC1UrlResolutionService
	{
		#region 'Constants'

		/// <summary>
		/// Embedded dictionary read by WordHashDictionary.LoadDictionary when no dictionary file
		/// name is set or the configured file does not exist.
		/// </summary>
		internal static string DictionaryResourceName =
			"C1.Web.Editor.Resources.C1Spell_en-US.dct";

		#endregion //constants

		#region ** fields
		internal C1WebSpellCheckerTheme ThemeCache;

		/// <summary>
		/// Root of the dialog's layout tree. BuildCanvas replaces it, and RegisterStyles registers
		/// the CSS classes on it, so child controls must exist before styles are registered.
		/// </summary>
		private UIElement _content;
		private C1WebDialog _dialog;
		internal static string ScriptAssemblyKey = "C1.Web.Editor.3";
		internal static string ResourcePrefix = "C1.Web.Editor.Resources.";
		/// <summary>
		/// While false, PalominoGetScriptReferences returns an empty list and no client script
		/// reference is registered.
		/// </summary>
		internal static bool ScriptReferenceEnabled = false;

		internal static string ScriptResourcePath = "C1.Web.SpellChecker.Resources.C1.JS.WebSpellChecker.js";
		internal static string ClientScriptClassName = "C1.JS.WebEditor.C1WebSpellChecker";

		private static readonly Guid CLSID_ApplicationObject = new Guid("04a72314-32e9-48e2-9b87-a63603454f3e");
		/// <summary>
		/// Page of the last successful "res:" resolution. ResolveClientUrlOrResource reuses it for
		/// instances that have no Page yet, such as at design time.
		/// </summary>
		internal static Page LastPage;

		private C1WebSpellCheckerTheme _ownTheme;
		#endregion

		#region ** Properties

		///<summary>
		///Gets the control width.
		///</summary>
		public Unit GetControlWidth()
		{
			// An empty Width falls back to the same 515px as the toolbox markup.
			Unit width = Width;
			if (width.IsEmpty)
			{
				return Unit.Parse("515px");
			}
			return width;
		}

		///<summary>
		///Sets the control width.
		///</summary>
		public void SetControlWidth(Unit value)
		{
			base.Width = value;
		}

		///<summary>
		///Gets the control height.
		///</summary>
		public Unit GetControlHeight()
		{
			// An empty Height falls back to the same 280px as the toolbox markup.
			Unit height = Height;
			if (height.IsEmpty)
			{
				return Unit.Parse("280px");
			}
			return height;
		}

		///<summary>
		///Sets the control height.
		///</summary>
		public void SetControlHeight(Unit value)
		{
			base.Height = value;
		}

		/// <summary>
		/// Gets the path of the dictionary to be used by the web spell checker.
		/// </summary>
		public virtual string GetDictionaryPath()
		{
			object stored = ViewState["DictionaryPath"];
			if (stored != null)
			{
				return ((string)(ViewState["DictionaryPath"]));
			}

			// An empty path makes CheckTextToJson fail File.Exists, so the embedded dictionary
			// resource is used.
			return string.Empty;
		}

		/// <summary>
		/// Sets the path of the dictionary to be used by the web spell checker.
		/// </summary>
		public virtual void SetDictionaryPath(string value)
		{
			ViewState["DictionaryPath"] = value;
		}

		/// <summary>
		/// Gets the client ID of the text control the web spell checker to work with.
		/// </summary>
		public virtual String GetTextControlClientId()
		{
			object stored = ViewState["TextControlClientId"];
			if (stored != null)
			{
				return ((string)(ViewState["TextControlClientId"]));
			}
			return "";
		}

		/// <summary>
		/// Sets the client ID of the text control the web spell checker to work with.
		/// </summary>
		public virtual void SetTextControlClientId(String value)
		{
			ViewState["TextControlClientId"] = value;
		}

		/// <summary>
		/// Determines the theme for the spell checker.
		/// </summary>
		public C1WebSpellCheckerTheme GetOwnTheme()
		{
			// The theme is created lazily. It starts tracking immediately if view state tracking
			// has already begun, so later changes are still saved.
			if (_ownTheme == null)
			{
				_ownTheme = new C1WebSpellCheckerTheme();
				if (IsTrackingViewState)
					((IStateManager)_ownTheme).TrackViewState();
			}
			return _ownTheme;
		}

		/// <summary>
		/// Gets a value indicating whether the current theme should be customized.
		/// </summary>
		/// <remarks>
		/// If set to true then current user/control theme is merged with default theme.
		/// </remarks>
		public bool GetUseDefaultStyle()
		{
			object stored = ViewState["UseDefaultStyle"];
			if (stored == null)
			{
				// Defaults to true when never set, so user settings are merged over a fresh
				// default theme.
				return true;
			}
			return ((bool)stored);
		}

		/// <summary>
		/// Sets a value indicating whether the current theme should be customized.
		/// </summary>
		public void SetUseDefaultStyle(bool value)
		{
			ViewState["UseDefaultStyle"] = value;
		}

		/// <summary>
		/// Cached until BuildCanvas or RegisterStyles clears ThemeCache. With UseDefaultStyle
		/// false, the cache is the own theme itself, not a copy.
		/// </summary>
		internal C1WebSpellCheckerTheme GetEffectiveTheme()
		{
			if (ThemeCache == null)
			{
				//copies user theme settings.
				ThemeCache = GetOwnTheme();
				if (GetUseDefaultStyle())
				{

					//applies default theme settings and modifies it with user theme
					ThemeCache = new C1WebSpellCheckerTheme();
					ThemeCache.CopyFrom(GetOwnTheme());
				}
			}
			return ThemeCache;
		}
		#endregion

		#region PalominoControlBase

		#region PalominoControlBase.Client

		#region PalominoGetScriptReferences
		/// <summary>
		/// The reference is loaded from an embedded resource under ScriptAssemblyKey.
		/// NotifyScriptLoaded is set on it as well.
		/// </summary>
		protected override IEnumerable<ScriptReference> PalominoGetScriptReferences()
		{
			List<ScriptReference> references = new List<ScriptReference>();
			if (ScriptReferenceEnabled)
			{
				ScriptReference reference = new ScriptReference(ScriptResourcePath, ScriptAssemblyKey);
				reference.NotifyScriptLoaded = true;
				references.Add(reference);
			}
			return references;
		}
		#endregion

		#region PalominoGetClientControlClassScript
		protected override string GetFullQualifiedClientScriptClassName()
		{
			return ClientScriptClassName;
		}
		#endregion

		#region PalominoAddClientProperties
		///<summary>
		///Adds the client properties of the control.
		///</summary>
		///<param name="descriptor"></param>
		protected override void AddProperties(ScriptControlDescriptor descriptor)
		{
			// _dialog is only created in PalominoCreateChildControls, so the child controls must
			// exist before its ClientID is read.
			EnsureChildControls();
			descriptor.AddProperty("textControlClientId", this.GetTextControlClientId());
			descriptor.AddProperty("webDialogId", _dialog.ClientID);
		}
		#endregion

		#endregion

		#endregion class

		#region Rendering

		///<summary>
		///Adds the attributes of the control to render.
		///</summary>
		///<param name="writer"></param>
		protected override void PalominoAddAttributesForRender(HtmlTextWriter writer)
		{
			writer.AddAttribute(HtmlTextWriterAttribute.Id, ClientID);
		}


		#region Custom JS Rendering handling
		/// <summary>
		/// Renders the opening HTML tag of the control to the specified writer.
		/// </summary>
		/// <param name="writer">An HtmlTextWriter that represents the output stream to render HTML content on the client.</param>
		/// <remarks>This method is applied internally in render method</remarks>
		protected override void PalominoRenderBegin(HtmlTextWriter writer)
		{
			writer.RenderBeginTag(HtmlTextWriterTag.Span);
		}

		/// <summary>
		/// Renders the closing HTML tag of the control into the specified writer.
		/// </summary>
		/// <param name="writer">An <see cref="T:System.Web.UI.HtmlTextWriter"
		/// /> that represents the output stream to render HTML content on the client.</param>
		/// <remarks>This method is applied internally in Render method</remarks>
		protected override void PalominoRenderEnd(HtmlTextWriter writer)
		{
			writer.RenderEndTag();
		}
		#endregion class
		#endregion

		#region ** View/Dialog creation

		///<summary>
		///Gets the default web spell checker UI.				
		///</summary>
		///<remarks>Do not use this method in web application code.</remarks>				
		internal UIElement BuildCanvas()
		{
			// Clears the theme cache so that CSS class names are resolved against the current
			// theme settings.
			ThemeCache = null;
			_content = new UIElement("");
			_content.resourcePrefix = ResourcePrefix;
			_content.ownerType = typeof(SpellCheckerControl);
			_content.ID = "Canvas";
			_content.Height = Unit.Pixel(180);
			_content.Width = Unit.Pixel(450);

			_content.SetDropGroup("C1WebSpellChecker");
			if (!isDesignTime)
			{
				// At run time the canvas starts hidden, and the client dialog shows it. In the
				// designer it stays visible for layout.
				_content.SetDisplayVisible(false);
			}


			UIElement mainPanel = new UIElement("");
			mainPanel.ID = "LeftPanel";
			mainPanel.SetFloatValue("left");

			UIElement leftSpace = new UIElement(new Rectangle(0, 0, 10, 20), "");
			leftSpace.SetFloatValue("left");
			_content.GetChildren().Add(leftSpace);

			_content.GetChildren().Add(mainPanel);

			UIElement rightSpace = new UIElement(new Rectangle(0, 0, 10, 20), "");
			rightSpace.SetFloatValue("right");
			_content.GetChildren().Add(rightSpace);

			UIElement rightPanel = new UIElement("");
			rightPanel.ID = "RightPanel";
			rightPanel.SetFloatValue("right");
			_content.GetChildren().Add(rightPanel);


			// CSS class names carry the control's ClientID as a prefix. This keeps the styles of
			// several spell checkers on one page apart. RegisterStyles registers the same names.
			TextElement txt = new TextElement(new Rectangle(5, 5, 150, 20), this.ClientID + "TextStyle",
				"Not in Dictionary:");
			mainPanel.GetChildren().Add(txt);

			// Create and add the TextBox Form objects to the Controls
			// collection of the Panel object.
			TextInputElement textInput = new TextInputElement(new Rectangle(150, 5, 300, 18), this.ClientID + "TextInput", "");
			textInput.SetCssClassDisabled(this.ClientID + "TextInputDisabled");
			textInput.ID = "NotInDictField";
			textInput.Enabled = false;
			mainPanel.GetChildren().Add(textInput);

			txt = new TextElement(new Rectangle(0, 0, 100, 18), this.ClientID + "TextStyle", "Change To:");
			mainPanel.GetChildren().Add(txt);

			textInput = new TextInputElement(new Rectangle(150, 30, 300, 18), this.ClientID + "TextInput", "");
			textInput.ID = "ChangeToField";
			mainPanel.GetChildren().Add(textInput);

			txt = new TextElement(new Rectangle(0, 0, 100, 18), this.ClientID + "TextStyle", "Suggestions:");
			mainPanel.GetChildren().Add(txt);

			ContentElement suggestions = new ContentElement(new Rectangle(150, 55, 305, 20), this.ClientID + "TextInput");
			suggestions.ID = "SuggestionsCombo";
			HtmlSelect suggestionsList = new HtmlSelect();
			suggestionsList.Style.Add("width", "305px");
			suggestionsList.ID = "SuggestionsComboDropdown";
			suggestions.GetChildControls().Add(suggestionsList);
			mainPanel.GetChildren().Add(suggestions);


			// Create and add the button objects to the Controls
			// collection of the Panel object.
			UIElement topSpace = new UIElement(new Rectangle(0, 0, 3, 15), "");
			rightPanel.GetChildren().Add(topSpace);


			TextElement ignore = new TextElement(new Rectangle(0, 0, 103, 23),
											this.ClientID + "ButtonStyle", "Ignore");
			ignore.ID = "Ignore";
			ignore.SetCssClassPressed(this.ClientID + "ButtonStylePressed");
			ignore.SetCssClassHot(this.ClientID + "ButtonStyleHot");
			ignore.SetHitTestable(true);
			rightPanel.GetChildren().Add(ignore);

			topSpace = new UIElement(new Rectangle(0, 0, 10, 3), "");

			rightPanel.GetChildren().Add(topSpace);

			TextElement change = new TextElement(new Rectangle(0, 0, 103, 23),
											this.ClientID + "ButtonStyle", "Change");
			change.ID = "Change";
			change.SetCssClassPressed(this.ClientID + "ButtonStylePressed");
			change.SetCssClassHot(this.ClientID + "ButtonStyleHot");

			change.SetCssClassDisabled(this.ClientID + "ButtonsDisabled");

			change.SetHitTestable(true);
			rightPanel.GetChildren().Add(change);


			topSpace = new UIElement(new Rectangle(0, 0, 10, 3), "");

			rightPanel.GetChildren().Add(topSpace);


			// This button is built but never added to rightPanel, so it is not rendered.
			TextElement add = new TextElement(new Rectangle(0, 0, 103, 23),
											this.ClientID + "ButtonStyle", "Add");
			add.ID = "Add";

			add.SetCssClassPressed(this.ClientID + "ButtonStylePressed");
			add.SetCssClassHot(this.ClientID + "ButtonStyleHot");
			add.SetCssClassDisabled(this.ClientID + "ButtonsDisabled");
			add.SetHitTestable(true);


			TextElement ignoreall = new TextElement(new Rectangle(0, 0, 103, 23),
											this.ClientID + "ButtonStyle", "Ignore All");
			ignoreall.ID = "IgnoreAll";

			ignoreall.SetCssClassPressed(this.ClientID + "ButtonStylePressed");
			ignoreall.SetCssClassHot(this.ClientID + "ButtonStyleHot");
			ignoreall.SetHitTestable(true);
			rightPanel.GetChildren().Add(ignoreall);

			topSpace = new UIElement(new Rectangle(0, 0, 10, 3), "");

			rightPanel.GetChildren().Add(topSpace);


			TextElement changeall = new TextElement(new Rectangle(0, 0, 103, 23),
											this.ClientID + "ButtonStyle", "Change All");
			changeall.ID = "ChangeAll";

			changeall.SetCssClassPressed(this.ClientID + "ButtonStylePressed");
			changeall.SetCssClassHot(this.ClientID + "ButtonStyleHot");

			changeall.SetCssClassDisabled(this.ClientID + "ButtonsDisabled");

			changeall.SetHitTestable(true);
			rightPanel.GetChildren().Add(changeall);


			topSpace = new UIElement(new Rectangle(0, 0, 10, 3), "");

			rightPanel.GetChildren().Add(topSpace);

			// This button is disabled and never added to rightPanel, so it is not rendered.
			TextElement suggest = new TextElement(new Rectangle(0, 0, 103, 23),
											this.ClientID + "ButtonStyle", "Suggest");
			suggest.Enabled = false;
			suggest.ID = "Suggest";

			suggest.SetCssClassPressed(this.ClientID + "ButtonStylePressed");
			suggest.SetCssClassHot(this.ClientID + "ButtonStyleHot");
			suggest.SetCssClassDisabled(this.ClientID + "ButtonsDisabled");
			suggest.SetHitTestable(true);

			topSpace = new UIElement(new Rectangle(0, 0, 10, 20), "");

			rightPanel.GetChildren().Add(topSpace);


			TextElement cancel = new TextElement(new Rectangle(0, 0, 103, 23),
											this.ClientID + "ButtonStyle", "Cancel");
			cancel.ID = "Cancel";

			cancel.SetCssClassPressed(this.ClientID + "ButtonStylePressed");
			cancel.SetCssClassHot(this.ClientID + "ButtonStyleHot");
			cancel.SetCssClassDisabled(this.ClientID + "ButtonsDisabled");

			cancel.SetHitTestable(true);
			rightPanel.GetChildren().Add(cancel);



			if (isDesignTime)
			{
				// At design time the left panel gets a fixed 310px width so it sits beside the
				// right panel.
				mainPanel.SetFixedWidth(310);
			}
			return _content;
		}

		protected override void PalominoCreateChildControls()
		{
			_dialog = new C1WebDialog();
			_dialog.ID = "C1WebDialog";
			_dialog.Height = Unit.Pixel(180);
			_dialog.Width = Unit.Pixel(450);
			// The theme is copied at creation. RegisterStyles copies it again later, so theme
			// changes made after child creation still reach the dialog.
			_dialog.GetTheme().CopyFrom(GetEffectiveTheme().DialogTheme);
			_dialog.SetText("Spell Checker");
			_dialog.GetTheme().CaptionButtons.Icon.ImageUrl =
				ResolveClientUrlOrResource("res:spellcheck.gif");

			DialogCaptionControlsSet captionControlsSet = DialogCaptionControlsSet.None;
			captionControlsSet |= DialogCaptionControlsSet.CloseButton;
			captionControlsSet |= DialogCaptionControlsSet.Icon;

			_dialog.SetCaptionControlsSet(captionControlsSet);

			_dialog.GetContentContainer().Controls.Add(BuildCanvas());
			Controls.Add(_dialog);
		}
		#endregion

		#region ** PalominoAjaxControlBase

		/// <summary>
		/// Processes Ajax request.
		/// </summary>
		/// <param name="param"></param>
		protected override string OnAjaxRequestReceived(string param)
		{
			// The split is capped at 2 parts, so any '|' in the encoded text stays in args[1]. For
			// example, "CheckText|a|b" gives "a|b".
			string[] args = param.Split(new char[] { '|' }, 2);
			if (args.Length == 2 && args[0] == "CheckText")
			{
				string text = UTFSupport.DecodeString(args[1]);
				// Each "&nbsp;" (6 characters) becomes 6 spaces. The text length stays the same,
				// so the start and end offsets still match the client's text.
				text = text.Replace("&nbsp;", "      ");
				return CheckTextToJson(text);
			}
			else
			{
				return "[{type_name:'error',message:'wrong request'}]";
			}
		}

		internal string CheckTextToJson(string text)
		{
			string dictionaryPath = ResolveAppPath(GetDictionaryPath());

			CharRangeList spellErrors = null;

			try
			{
				// A missing or unresolved file falls back to the embedded dictionary, which is
				// selected by an empty FileName.
				if (!File.Exists(dictionaryPath))
				{
					dictionaryPath = string.Empty;
				}
				SpellChecker.MainDictionary.FileName = dictionaryPath;
				spellErrors = SpellChecker.CheckText(text);
			}
			catch (Exception e)
			{
				// Any load or check failure is returned to the client as an error item instead of
				// as an HTTP failure.
				return "[{type_name:'error', message:'" + UTFSupport.EncodeString(e.Message) + "'}]";
			}


			if (spellErrors.Count == 0)
			{
				return "[{type_name:'no_spell_errors'}]";
			}


			string resultList = "[";
			for (int i = 0; i < spellErrors.Count; i++)
			{
				// Each error becomes a JS object literal with offsets into the decoded text. For
				// example,
				// {type_name:'word_error',duplicate:false,start:4,end:7,length:3,text:'teh',suggestions:['the']}.
				bool duplicate = spellErrors[i].Duplicate;
				int start = spellErrors[i].Start;
				int end = spellErrors[i].End;
				int length = spellErrors[i].Length;
				string spellErrorString = spellErrors[i].Text;
				string[] suggestions = SpellChecker.GetSuggestions(spellErrorString);


				// passes data to javascript in the form of array with fields.
				string suggestionsStr = "[";
				for (int j = 0; j < suggestions.Length; j++)
				{
					if (j > 0) { suggestionsStr += ","; }
					suggestionsStr += "'" + UTFSupport.EncodeString(suggestions[j]) + "'";
				}
				suggestionsStr += "]";


				string item = @"{type_name:'word_error',duplicate:" + duplicate.ToString().ToLower() + ",start:" + start + ",end:" + end + ",length:" + length + ",text:'" + UTFSupport.EncodeString(spellErrorString) + "',suggestions:" + suggestionsStr + "}";

				if (i > 0) { resultList += ","; }
				resultList += item;
			}
			resultList += "]";


			return resultList;
		}

		/// <summary>
		/// Created lazily and then reused by this instance for every check and suggestion request.
		/// </summary>
		private C1SpellChecker _spellChecker;

		private C1SpellChecker SpellChecker
		{
			get
			{
				if (_spellChecker == null) _spellChecker = new C1SpellChecker();
				return _spellChecker;
			}
		}
		#endregion

		#region ** IPostBackDataHandler Members

		/// <summary>
		/// Process posted data.
		/// </summary>
		/// <param name="postDataKey"></param>
		/// <param name="postCollection"></param>
		/// <returns></returns>
		protected override bool PalominoLoadPostData(string postDataKey, NameValueCollection
			postCollection)
		{
			return false;
		}

		/// <summary>
		/// Notifies the web control when data posted has changed.
		/// </summary>
		protected override void PalominoRaisePostDataChangedEvent()
		{
		}
		#endregion ***IPostBackDataHandler Members***

		#region ** RegisterStyles
		/// <summary>
		/// Collects themes data and registers the styles on the page.
		/// </summary>
		protected override void RegisterStyles()
		{
			EnsureChildControls();
			ThemeCache = null;
			if (_dialog != null)
			{
				_dialog.GetTheme().CopyFrom(GetEffectiveTheme().DialogTheme);
			}
			_content.RegisterStyle(GetEffectiveTheme().TextElementsStyle, this.ClientID + "TextStyle", Page);
			_content.RegisterStyle(GetEffectiveTheme().TextInputElementsStyle, this.ClientID + "TextInput", Page);
			_content.RegisterStyle(GetEffectiveTheme().TextInputElementsDisabledStyle,
										   this.ClientID + "TextInputDisabled", Page);
			_content.RegisterStyle(GetEffectiveTheme().ButtonsStyle,
													   this.ClientID + "ButtonStyle", Page);
			_content.RegisterStyle(GetEffectiveTheme().ButtonsHotStyle,
													   this.ClientID + "ButtonStyleHot", Page);
			_content.RegisterStyle(GetEffectiveTheme().ButtonsPressedStyle,
													   this.ClientID + "ButtonStylePressed", Page);
			_content.RegisterStyle(GetEffectiveTheme().ButtonsDisabledStyle,
														 this.ClientID + "ButtonsDisabled", Page);
		}

		#endregion

		#region ** Other Methods

		/// <summary>
		/// Finds the designer's active document path through late-bound COM reflection on the
		/// object registered under CLSID_ApplicationObject. It returns an empty string if the type
		/// is not registered or has no service or document.
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Never)]
		internal static string GetActiveDocumentPath(IServiceProvider serviceProvider)
		{
			BindingFlags flags = BindingFlags.Instance | BindingFlags.Public |
			  BindingFlags.GetProperty;

			//--------------------------------------------------------------------
			//              Get the ApplicationObject 
			//--------------------------------------------------------------------
			// Use the service provider to get an instance of the application object.
			System.Type dte2Type = System.Type.GetTypeFromCLSID(CLSID_ApplicationObject, false);

			if (dte2Type != null)
			{
				var dteObj = serviceProvider.GetService(dte2Type);
				if (dteObj != null)
				{
					object activeDoc = dte2Type.InvokeMember("ActiveDocument", flags,
						null, dteObj, null);

					if (activeDoc != null)
					{
						System.Type t = activeDoc.GetType();
						object path = t.InvokeMember("Path", flags, null, activeDoc, null);
						return path as string;
					}
				}
			}
			return string.Empty;
		}

		///<summary>
		/// Resolves relative server path, for example if string begins with "~/"
		///</summary>
		///<param name="path"></param>
		///<returns></returns>
		internal string ResolveAppPath(string path)
		{
			string serverPath = path;
			if (serverPath.IndexOf("~/") == 0)
			{
				// Substring(1) keeps the leading '/'. For example, "~/dict/en.dct" becomes root +
				// "/dict/en.dct".
				serverPath = this.GetApplicationRoot() + serverPath.Substring(1);
			}
			return serverPath;
		}

		///<summary>
		/// Gets server folder taking into account design mode.
		///</summary>
		///<remarks>Internal use only.</remarks>
		internal string GetApplicationRoot()
		{
			string path = "";
			if (this.DesignMode)
			{
				path = GetActiveDocumentPath(this.Site);
			}
			else
			{
				// At design time no HttpContext exists, so the root comes from the designer's
				// active document instead.
				path = Context.Server.MapPath("~/");
			}
			return path;
		}

		#region IC1UrlResolutionService Members


		public string ResolveClientUrlOrResource(string url)
		{
			if (url == null)
			{
				return url;
			}

			// Borrows the last known Page so that GetWebResourceUrl can still run for instances
			// not attached to a page.
			if (LastPage != null && this.Page == null)
			{
				this.Page = LastPage;
			}

			if (url.StartsWith("res:"))
			{
				string temp = url.Remove(0, 4);
				string resource = temp;
				// The prefix is added only when the name lacks it. For example,
				// "res:spellcheck.gif" becomes "C1.Web.Editor.Resources.spellcheck.gif".
				if (temp.IndexOf(ResourcePrefix) == -1)
				{
					resource = ResourcePrefix + string.Format("{0}",temp);
				}
				if (Page == null)
				{
					// Returns an empty string when no page is available to build a WebResource
					// URL.
					return "";
				}
				string resultUrl = Page.ClientScript.GetWebResourceUrl(typeof(C1WebEditor), resource);

				LastPage = Page;
				return resultUrl;
			}
			else
			{
				return this.ResolveClientUrl(url);
			}
		}



		#endregion
		#endregion

		#region ** State Management

		/// <summary>
		/// The state layout is [base state, sub-state 0 (own theme), ...]. Missing or shorter
		/// arrays are tolerated, and absent entries are skipped.
		/// </summary>
		protected override void LoadViewState(object state)
		{
			if (state != null)
			{
				object[] myState = (object[])state;
				int length = myState.Length;

				if (length > 0 && myState[0] != null)
					base.LoadViewState(myState[0]);

				int subStateCount = SubStateCount;
				for (int i = 0; i < subStateCount; i++)
				{
					if (length > i + 1)
					{
						if (myState[i + 1] != null)
						{
							// create=true makes the own theme exist before its saved state is
							// loaded into it.
							object state2Manage = GetSubState(i, true);
							((IStateManager)state2Manage).LoadViewState(myState[i + 1]);
						}
					}
					else break;
				}
			}
		}

		protected override object SaveViewState()
		{
			int subStateCount = SubStateCount;
			object[] allStates = new object[subStateCount + 1];

			allStates[0] = base.SaveViewState();

			for (int i = 0; i < subStateCount; i++)
			{
				// create=false avoids making a theme just to save nothing. An entry for an unused
				// theme stays null.
				object state2Manage = GetSubState(i, false);
				if (state2Manage != null)
				{
					allStates[i + 1] = ((IStateManager)state2Manage).SaveViewState();
				}
			}
			return allStates;
		}

		protected override void TrackViewState()
		{
			base.TrackViewState();
			int subStateCount = SubStateCount;
			for (int i = 0; i < subStateCount; i++)
			{
				object state2Manage = GetSubState(i, false);
				if (state2Manage != null)
				{
					((IStateManager)state2Manage).TrackViewState();
				}
			}
		}

		/// <summary>
		/// Index 0 maps to the own theme. All other indices return null, which matches
		/// SubStateCount of 1.
		/// </summary>
		private object GetSubState(int index, bool create)
		{
			if (index == 0)
			{
				if (create)
					return this.GetOwnTheme();
				else
					return _ownTheme;
			}
			return null;
		}

		private int SubStateCount
		{
			get { return 1; }
		}
		#endregion

	}

	#endregion
}
