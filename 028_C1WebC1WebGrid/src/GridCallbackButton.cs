/*
 * Push button for grid columns that either runs a grid callback script on click or posts back
 * through the grid. SetCallbackScripts switches it to callback mode. Render then adds the callback
 * call to onclick, followed by return false, and GetPostBackOptions returns options without
 * validation. Without callback mode, postback options come from the container when one was given,
 * and otherwise from Button itself.
 */
namespace C1.Web.C1WebGrid
{
    using System;
    using System.Collections.Generic;
    using System.Web;
    using System.ComponentModel;
    using System.Web.UI;
    using System.Web.UI.HtmlControls;
    using System.Web.UI.WebControls;

    [ToolboxItem(false)]
    internal class GridCallbackButton : System.Web.UI.WebControls.Button
    {
        private C1WebGrid owner;
        private IPostBackContainer container;
        private bool usesCallback = false;
        private string clientString = String.Empty;
        private string callbackFunc = String.Empty, beforeFunc = String.Empty;

        public GridCallbackButton(C1WebGrid c1WebGrid, IPostBackContainer container)
        {
            this.owner = c1WebGrid;

            this.container = container;

        }
        /// <summary>
        /// Always false, and the setter ignores assignments, so the button renders as type=button
        /// and clicks go through script rather than form submission.
        /// </summary>
        public override bool UseSubmitBehavior
        {
            get
            {
                return false;
            }
            set
            {
            }
        }
        internal void SetCallbackScripts(string clientString, string before, string after)
        {
            this.clientString = clientString;
            this.callbackFunc = after;
            this.beforeFunc = before;
            this.usesCallback = true;
        }
        protected override void AddAttributesToRender(HtmlTextWriter writer)
        {
            // A disabled button, or a button in a disabled grid, drops any onclick script before
            // rendering.
            if (!this.Enabled || !this.owner.Enabled)
                if (!String.IsNullOrEmpty(this.Attributes["onclick"]))
                    this.Attributes.Remove("onclick");
            
            base.AddAttributesToRender(writer);
        }
        protected override void Render(HtmlTextWriter writer)
        {
            // This must run before base.Render, because base.Render writes out the attributes.
            RenderCallback();
            base.Render(writer);
        }
        protected override PostBackOptions GetPostBackOptions()
        {
            if (this.usesCallback)
            {
                return new PostBackOptions(this, String.Empty,
                    String.Empty, false, false, false, false, false, String.Empty);

            }
            else if (this.container != null)
            {
                return this.container.GetPostBackOptions(this);

            }
            else
                return base.GetPostBackOptions();
        }
        private void RenderCallback()
        {
            if (!String.IsNullOrEmpty(this.clientString))
            {
                // Appends to any existing onclick, separated by a semicolon.
                this.Attributes.Add("onclick", (this.Attributes["onclick"] == null ? String.Empty : this.Attributes["onclick"] + ";")
                    + owner.AddCallbackString(this.clientString, this.beforeFunc, this.callbackFunc) + "return false;");
            }
        }
    }

}
