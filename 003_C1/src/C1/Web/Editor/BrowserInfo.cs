/*
 * Reads the requesting browser's name and major version from the page request and sets at most one
 * of three flags, for IE, Firefox or Safari. With no current HttpContext, it assumes IE 6.
 */
using System.Web;
using System.Web.UI;

namespace C1.Web.Editor
{
    public sealed class BrowserInfo
    {
        private bool isIE;
        private bool isFF;
        private bool isSafari;
        private int majorVersion;
        private string browser;
        /// <summary>
        /// This field initializer runs before the constructor body, so the check below already sees
        /// it.
        /// </summary>
        internal bool IsStandalone = HttpContext.Current == null;

        internal BrowserInfo(Control control)
        {
            if (!IsStandalone)
            {
                browser = control.Page.Request.Browser.Browser;
                majorVersion = control.Page.Request.Browser.MajorVersion;
            }
            else
            {
                browser = "IE";
                majorVersion = 6;
            }
            // Only exact name matches set a flag, and any other browser name leaves all three
            // flags false.
            if (browser == "IE")
            {
                isIE = true;
                return;
            }
            if (browser == "Firefox")
            {
                isFF = true;
                return;
            }
            if (browser == "AppleMAC-Safari")
            {
                isSafari = true;
            }
        }

        public bool IsIE
        {
            get { return isIE; }
        }

        public bool IsFF
        {
            get { return isFF; }
        }

        public bool IsSafari
        {
            get { return isSafari; }
        }

        public int MajorVersion
        {
            get { return majorVersion; }
        }
    }
}
