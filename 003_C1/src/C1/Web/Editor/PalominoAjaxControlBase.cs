using System;
using System.Web.UI;				  
using System.Collections;
using System.Collections.Generic;
using System.Web.UI.WebControls;
using System.Diagnostics;
using System.Collections.Specialized;
using System.Web;
using System.ComponentModel;
using System.Drawing.Design;

namespace C1.Web.Editor
{
    // Summary:
    //     Define a base class for Palomino ASP.NET AJAX controls.
    public abstract class PalominoAjaxControlBase : CompositeControl, IPostBackDataHandler, System.Web.UI.IScriptControl, System.Web.UI.ICallbackEventHandler
    {
        private const string DEFAULT_AJAXREQUEST_IMAGEURL = "res:progress.gif";

        private BrowserInfo _browserInfo = null;

        /// <summary>
        /// The ScriptManager of the current page.
        /// </summary>
        protected ScriptManager _scriptManager;

        private string ClientCallbackText;

        /// <summary>
        /// Create a new instance of the control.
        /// </summary>
        public PalominoAjaxControlBase()
        {
        }

        /// <summary>
        /// Get the BrowserInfo, this object contains information about the browser client who has _requested the page.
        /// </summary>
        public BrowserInfo BrowserInfo
        {
            get
            {
                // Created on first access and then reused for the life of the control.
                if (_browserInfo == null)
                {
                    _browserInfo = new BrowserInfo(this);
                }
                return _browserInfo;
            }
        }

        #region Public properties
        /// <summary>
        /// Get or set the URL for the image that will be displayed during AJAX requests.
        /// This image is displayed on the Header and InnerHeader during AJAX requests until server responses.
        /// If you want to hide the image, please set AjaxRequestImageUrl to empty string ("").
        /// </summary>
        [System.ComponentModel.Description("URL to the image that will be displayed on AJAX requests.")]
        [System.ComponentModel.DefaultValue(PalominoAjaxControlBase.DEFAULT_AJAXREQUEST_IMAGEURL)]
        public virtual string AjaxRequestImageUrl
        {
            get
            {
                // A null in ViewState means no value was set, so the default is returned; an empty
                // string is stored and returned as it is.
                object obj = ViewState["AjaxRequestImageUrl"];
                if (obj != null)
                {
                    return (string)ViewState["AjaxRequestImageUrl"];
                }
                else
                {
                    return DEFAULT_AJAXREQUEST_IMAGEURL;
                }
            }
            set
            {
                ViewState["AjaxRequestImageUrl"] = value;
            }
        }
        #endregion Public properties

        #region Protected actions
        #endregion Protected actions

        #region Internal objects

        #region Sub Controls
        /// <summary>
        /// Get the control used as the internal database for all client state json strings used for searializing settings to JavaScript
        /// </summary>
        /// <remarks>
        /// The actual JSON client state is hidden in this HTML hidden input control.
        /// This value is set by JavaScript on the client in order to persist control state before a post to the server.
        /// </remarks>
        protected HiddenField ClientStateField;

        /// <summary>
        /// Attach a control to be displayed as part of this web control.
        /// </summary>

        protected override void CreateChildControls()
        {
            base.CreateChildControls();

            // call the derived class for doing the sub control instantiation within the page
            PalominoCreateChildControls();

            // add in extra controls
            {
                // client state field that is used to retrieve any returned client state by the java script
                ClientStateField = new HiddenField();
                ClientStateField.ID = "ClientState";
                ClientStateField.Value = "";
                this.Controls.Add(ClientStateField);
            }
        }
        #endregion Sub Controls

        #region Scripting
        private IC1UrlResolutionService UrlResolver
        {
            get
            {
                if (this is IC1UrlResolutionService)
                {
                    return (IC1UrlResolutionService)this;
                }

                return null;
            }
        }

        /// <summary>
        /// Set once when the instance is created: with no current HttpContext the control is taken
        /// to be hosted by a designer, and every script, ScriptManager and style path below is
        /// switched on this flag.
        /// </summary>
        internal bool isDesignTime = HttpContext.Current == null;

        /// <summary>
        /// Makes the run-time licence check for the control's type with this request: an
        /// unlicensed copy runs in evaluation, and an unlicensed request from localhost is blocked.
        /// </summary>
        protected override void OnInit(EventArgs e)
        {
            base.OnInit(e);
            LicenseValidator.GetLicense(GetType(), this);
        }

        /// <summary>
        /// Raise the PreRender event.
        /// </summary>
        /// <param name="e"></param>
        protected override void OnPreRender(EventArgs e)
        {
            // Styles are registered before base.OnPreRender so they are in place before the rest
            // of pre-render runs; in the designer this happens in Render instead.
            if (!isDesignTime)
            {
                // Excute styles logic
                RegisterStyles();
            }

            base.OnPreRender(e);

            if (!isDesignTime)
            {
                //
                // If this is design time,
                // we do not have to any JavaScript

                // add the javascript callback logic
                ScriptManager scriptManager = ScriptManager.GetCurrent(this.Page);
                _scriptManager = scriptManager;

                // ScriptManager must exist on the calling Page.
                if (scriptManager == null)
                {
                    // Cannot find the ScriptManager control.
                    throw new HttpException("A ScriptManager control must exist on the current page.");
                }

                scriptManager.RegisterScriptControl(this);

                // Builds the client call that sends the value of getCallbackValueForServer() to
                // the server; the final true makes the callback asynchronous, and the two
                // "a"+ClientID function names must match those registered just below.
                string cbRef = Page.ClientScript.GetCallbackEventReference(this, FindScriptObject + ".getCallbackValueForServer()", "a" + ClientID + "__onCallbackComplete", null, "a" + ClientID + "__onCallbackError", true);

                // Keys include ClientID so several instances on one page each register their own
                // DoClientCallBack function instead of the later one being dropped as a duplicate
                // key.
                ScriptManagerProxy.RegisterClientScriptBlock(this, this.GetType(), this.ClientID + "CallBack", "function DoClientCallBack" + ClientID + "() { " + cbRef + "} ", true);

                string sFuncCallbackComplete = "function a" + ClientID + "__onCallbackComplete(rvalue, context) {";
                sFuncCallbackComplete += FindScriptObject + ".onCallbackComplete(rvalue, context);";
                sFuncCallbackComplete += "}";

                string sFuncCallbackError = "function a" + ClientID + "__onCallbackError(arg) {";
                sFuncCallbackError += FindScriptObject + ".onCallbackError(arg);";
                sFuncCallbackError += "}";

                ScriptManagerProxy.RegisterClientScriptBlock(this, this.GetType(), this.ClientID + "sFuncCallbackComplete", sFuncCallbackComplete, true);
                ScriptManagerProxy.RegisterClientScriptBlock(this, this.GetType(), this.ClientID + "sFuncCallbackError", sFuncCallbackError, true);

                // Without this registration LoadPostData would not be called on postbacks, because
                // no posted field carries this control's UniqueID as its name.
                this.Page.RegisterRequiresPostBack(this);
            }
        }

        /// <summary>
        /// Gets the client expression that finds this control's script object.
        /// </summary>
        protected string FindScriptObject
        {
            get
            {
                // Client expression that resolves this control's client component by its ClientID,
                // for example $find('Editor1').
                return "$find('" + this.ClientID + "')";
            }
        }

        /// <summary>
        /// Output control contents.
        /// </summary>
        /// <param name="writer">
        /// An HtmlTextWriter that represents the output stream to render HTML content on the client.
        /// </param>
        protected override void Render(HtmlTextWriter writer)
        {
            if (isDesignTime)
            {
                RegisterStyles();
            }

            PalominoAddAttributesForRender(writer);
            PalominoRenderBegin(writer);

            // render the sub controls always for both runtime and designtime
            if (!isDesignTime)
            {
                // At run time the children render through RenderContents; in the designer each
                // child is rendered directly between the begin and end markup.
                RenderContents(writer);
            }
            else
            {
                foreach (Control child in Controls)
                {
                    child.RenderControl(writer);
                }
            }
            PalominoRenderEnd(writer);

            if (!isDesignTime)
            {
                // Must run during Render for a control that was registered with
                // RegisterScriptControl in OnPreRender; in the designer no ScriptManager was
                // looked up, so this is skipped.
                _scriptManager.RegisterScriptDescriptors(this);
            }
        }

        /// <summary>
        /// Called from ScriptManager as output JSON to the client.
        /// </summary>
        /// <returns></returns>
        System.Collections.Generic.IEnumerable<System.Web.UI.ScriptDescriptor> System.Web.UI.IScriptControl.GetScriptDescriptors()
        {
            List<ScriptDescriptor> descriptors = new List<ScriptDescriptor>();
            ScriptControlDescriptor ctlDescriptor =
                new ScriptControlDescriptor(GetFullQualifiedClientScriptClassName(), this.ClientID);

            ctlDescriptor.AddProperty("clientStateFieldClientID", ClientStateField.ClientID);
            // A control that implements IC1UrlResolutionService resolves the image URL itself,
            // which covers the "res:" form of the default; any other control uses the standard
            // ResolveClientUrl.
            string url = (UrlResolver != null) ? UrlResolver.ResolveClientUrlOrResource(AjaxRequestImageUrl) : this.ResolveClientUrl(AjaxRequestImageUrl);
            ctlDescriptor.AddProperty("ajaxRequestImageUrl", url);

            ctlDescriptor.AddProperty("visible", Visible);

            // Derived controls append their own properties after the base ones: client state
            // field, image URL and visibility.
            AddProperties(ctlDescriptor);

            descriptors.Add(ctlDescriptor);
            return descriptors;
        }
        /// <summary>
        /// Provide information that enables the ScriptManage to load the control's <see cref="PalominoAjaxControlBase"/> format.
        /// </summary>
        /// <returns></returns>
        System.Collections.Generic.IEnumerable<System.Web.UI.ScriptReference> System.Web.UI.IScriptControl.GetScriptReferences()
        {
            List<ScriptReference> scriptReferences = new List<ScriptReference>();
            ScriptReference clientObjectScriptRef = new ScriptReference("C1.Web.Editor.Resources.C1WebEditorClient.js", "C1.Web.Editor.3");
            // Asks the script loader to expect a load notification from this script.
            clientObjectScriptRef.NotifyScriptLoaded = true;

            scriptReferences.Add(clientObjectScriptRef);
            // The shared client script is listed first, so the derived control's scripts come
            // after it.
            scriptReferences.AddRange(PalominoGetScriptReferences());
            return scriptReferences;
        }
        #endregion Scripting

        #endregion Internal objects

        #region "Ajax" system 
        /// <summary>
        /// This method is used by the ASP.NET AJAX framework. It should be called on the server by using the GetCallbackResult method returned to the 
        /// client, and evaluated on the client in the Sys.CallbackComplete event handler. 
        /// </summary>
        /// <returns>Return result of ajax call on the server.</returns>
        string System.Web.UI.ICallbackEventHandler.GetCallbackResult()
        {
            string cArg = ClientCallbackText;
            // A callback with a null or empty argument returns an empty JSON object and does not
            // reach OnAjaxRequestReceived.
            if ((cArg == null) || (cArg == ""))
            {
                return "{}";
            }
            else
            {
                // Cleared before the derived handler runs, so the same argument is never processed
                // twice.
                this.ClientCallbackText = "";
                return OnAjaxRequestReceived(cArg);
            }
        }

        /// <summary>  
        /// This method is used by the ASP.NET AJAX framework. It should be called on the client by using the GetCallbackEventReference method returned 
        /// to the client. It is used to call the server and parse the input parameter. 
        /// </summary>
        /// <param name="eventArgument">
        /// A string that will be used as ClientCallbackText in GetCallbackResult method.
        /// </param>
        void System.Web.UI.ICallbackEventHandler.RaiseCallbackEvent(string eventArgument)
        {
            // Only stored here; the work is done later in GetCallbackResult, which ASP.NET calls
            // after this method.
            ClientCallbackText = eventArgument;
        }

        /// <summary>
        /// Process data passed back from the client. This is similar to the server UI event handler. 
        /// View doc of IPostBackDataHandler.
        /// </summary>
        /// <param name="postDataKey"></param>
        /// <param name="postCollection"></param>
        /// <returns></returns>
        bool System.Web.UI.IPostBackDataHandler.LoadPostData(String postDataKey, NameValueCollection postCollection)
        {
            // The client state value read here is kept only in a local variable; derived controls
            // receive the full post collection and read what they need from it.
            if ((postDataKey == this.ClientID) || (postDataKey == this.UniqueID))
            {
                string clientState = postCollection.Get(ClientStateField.ClientID);
                if (clientState == null)
                {
                    // Falls back to the UniqueID name, which is the form name under which a
                    // HiddenField is normally posted.
                    clientState = postCollection.Get(ClientStateField.UniqueID);
                }
            }

            return PalominoLoadPostData(postDataKey, postCollection);
        }

        /// <summary>
        /// Raise 'CommandEvent' events, and other server events during a 
        /// PostBack, CallBack.
        /// </summary>
        void System.Web.UI.IPostBackDataHandler.RaisePostDataChangedEvent()
        {
            PalominoRaisePostDataChangedEvent();
        }
        #endregion "Ajax" system

        #region Abstract interface

        #region Abstract interface - View and render

        /// <summary>
        /// Called from ScriptManager as output JSON to the client.
        /// </summary>
        /// <returns></returns>
        protected abstract string OnAjaxRequestReceived(string sClientArgument);

        /// <summary>
        /// Attach a control to be displayed as part of this web control.
        /// </summary>
        protected abstract void PalominoCreateChildControls();

        /// <summary>
        /// Add all HTML attributes to be rendered as part of this web control.
        /// </summary>
        /// <param name="writer">
        /// An HtmlTextWriter that represents the output stream to render HTML content on the client.
        /// </param>
        protected abstract void PalominoAddAttributesForRender(HtmlTextWriter writer);


        /// <summary>
        /// Render the Palomino control's TABLE tag and content.
        /// </summary>
        /// <param name="writer">
        /// The html text writer that outputs the markup.
        /// </param>
        protected abstract void PalominoRenderBegin(HtmlTextWriter writer);

        /// <summary>
        /// Render the close TABLE control tag for the grid.
        /// </summary>
        /// <param name="writer">
        /// The html text writer that outputs the markup.
        /// </param> 
        protected abstract void PalominoRenderEnd(HtmlTextWriter writer);

        /// <summary>
        /// Register the styles used by the control.
        /// </summary>
        protected abstract void RegisterStyles();

        #endregion Abstract interface - View and render

        #region Abstract interface - _scriptManager part

        /// <summary>
        /// Get the full _class name of the equivalent client-side control to this type of server control.
        /// </summary>
        /// <returns></returns>
        protected abstract String GetFullQualifiedClientScriptClassName();

        /// <summary>
        /// This method is called from the GetScriptDescriptors method, which is called directly by ScriptManager.
        /// </summary>
        /// <param name="descriptor"></param>
        protected abstract void AddProperties(ScriptControlDescriptor descriptor);

        /// <summary>
        /// Called from ScriptManager.
        /// </summary>
        /// <returns>
        /// References to any script resource (.js, .css) files that a _class _derived from ScriptControl requires.
        /// </returns>
        protected abstract IEnumerable<System.Web.UI.ScriptReference> PalominoGetScriptReferences();

        /// <summary>
        /// Called on both client and server.
        /// This method is called during both server postback events and client AJAX callbacks.
        /// On the client, this is called during LoadState and UpdateState.
        /// On the server, this is called during control load and LoadClientState and UpdateClientState.  
        /// </summary>
        /// <param name="postDataKey"></param>
        /// <param name="postCollection"></param>
        /// <returns></returns>
        protected abstract bool PalominoLoadPostData(String postDataKey, NameValueCollection postCollection);

        /// <summary>
        /// Called on both client and server. This method is called during both server postback events and client AJAX callbacks.
        /// On the client, this is called during LoadState and UpdateState.
        /// On the server, this is called during control load and LoadClientState and UpdateClientState.  
        /// </summary>
        protected abstract void PalominoRaisePostDataChangedEvent();

        #endregion Abstract interface - _scriptManager part

        #endregion Abstract interface
    }
}
