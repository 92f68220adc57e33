/*
 * Defines the design-time dialog themes. Each DialogTheme fills a lazily created C1WebDialogTheme
 * with caption-button tooltips, alignments and image URLs taken from embedded resources under its
 * scheme name. Subclasses then set their own content background and caption text colors.
 * ThemeFactory builds the named instances, and ThemeAutoFormat exposes a theme as a designer
 * auto-format whose Apply hands the control to DialogTheme.Apply. Construction does the filling:
 * the base constructor reloads the shared, sorted resource-name list and then calls the two
 * virtual fill steps, tooltips before images, so subclass overrides run inside the base
 * constructor.
 */
#pragma warning disable 1591
using System;
using System.Collections.Generic;
using System.Reflection;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.Design;

namespace C1.Web.Editor
{
	/// <summary>
	/// Wraps one DialogTheme so the designer lists it under the theme's Name and applies it through
	/// the theme itself.
	/// </summary>
	internal class ThemeAutoFormat : DesignerAutoFormat
	{
		private DialogTheme theme;

		/// <summary>
		/// The theme must not be null, because its Name is read in the base call before the field
		/// is stored.
		/// </summary>
		internal ThemeAutoFormat(DialogTheme theme)
			: base(theme.Name)
		{
			this.theme = theme;
		}

		public override void Apply(Control control)
		{
			theme.Apply(control);
		}
	}

	internal class DialogTheme : StyleSetBase, IC1UrlResolutionService
	{
		/// <summary>
		/// Shared by every DialogTheme and replaced on each construction, so every instance looks
		/// up images in the list built by the most recently constructed theme.
		/// </summary>
		private static List<string> resourceNames;
		/// <summary>
		/// Created on first use by GetDialogTheme, so the constructor's fill steps and all later
		/// callers work on the same object.
		/// </summary>
		private C1WebDialogTheme dialogTheme;

		internal static DesignerAutoFormat CreateAutoFormat(DialogTheme theme)
		{
			return new ThemeAutoFormat(theme);
		}

		/// <summary>
		/// Resource folder for this theme's images; it forms the middle segment of every resource
		/// name GetResourceUrl builds.
		/// </summary>
		internal readonly string schemeName = string.Empty;

		internal DialogTheme(string name, string schemeName)
			: base(name)
		{
			Assembly assembly = Assembly.GetExecutingAssembly();
			resourceNames = new List<string>(assembly.GetManifestResourceNames());
			// BinarySearch in GetResourceUrl needs a list sorted with its same default comparer;
			// an unsorted list could make it miss images that are embedded.
			resourceNames.Sort();
			this.schemeName = schemeName;
			// Tooltips and alignment are set before images. Both methods are virtual, so a
			// subclass override runs here, before that subclass's own constructor body, and must
			// not rely on anything that body sets.
			this.ApplyCaptionTooltips();
			this.ApplyCaptionImages();
		}

		public override Control CreateControl(Control control)
		{
			// The cast comes before the try, so a control that is not a C1WebDialog throws here.
			// Only failures inside base.CreateControl are swallowed, and in that case the
			// passed-in dialog is kept.
			C1WebDialog dialog = (C1WebDialog)control;
			try
			{
				dialog = (C1WebDialog)base.CreateControl(control);
			}
			catch
			{
			}
			// Whichever dialog is kept is set to fill its parent.
			dialog.SetFillParent(true);
			return dialog;
		}

		public override void Apply(Control control)
		{
			C1WebDialog dialog = (C1WebDialog)control;
			// Styles are reset first, then the theme values are copied, and this set's Style is
			// applied last, on top of the theme values.
			dialog.ResetStyles();
			dialog.GetTheme().CopyFrom(this.GetDialogTheme());
			dialog.ApplyStyle(this.Style);
		}

		/// <summary>
		/// Gets the resource URL of a scheme image, or an empty string when the scheme has no such image.
		/// </summary>
		internal string GetResourceUrl(string fileName)
		{
			if (!string.IsNullOrEmpty(fileName))
			{
				// For scheme "WinXPBlue" and "Close.gif" this yields
				// "DialogWindowSchemes.WinXPBlue.Close.gif".
				string resourceName = string.Format("DialogWindowSchemes.{0}.{1}", schemeName, fileName);
				// The lookup uses the name as converted by C1WebDialog.BuildResourceName, but the
				// returned URL carries the unconverted name after the "res:" prefix, e.g.
				// "res:DialogWindowSchemes.WinXPBlue.Close.gif".
				if (resourceNames.BinarySearch(C1WebDialog.BuildResourceName(resourceName)) >= 0)
				{
					return "res:" + resourceName;
				}
			}
			// Reached for a null or empty file name and for any image not embedded for this
			// scheme, so a missing image leaves an empty URL instead of failing.
			return string.Empty;
		}

		/// <summary>
		/// Assigns normal and hover images for the five caption buttons and the eight border pieces
		/// (corners and edges of the title, content and status rows). Each URL is empty where the
		/// scheme has no matching file.
		/// </summary>
		protected virtual void ApplyCaptionImages()
		{
			C1WebDialogTheme theme = this.GetDialogTheme();
			CaptionButtons buttons = theme.CaptionButtons;
			buttons.CloseButton.ImageUrl = GetResourceUrl("Close.gif");
			buttons.CloseButton.HoverImageUrl = GetResourceUrl("CloseOver.gif");
			buttons.MaximizeButton.ImageUrl = GetResourceUrl("Maximize.gif");
			buttons.MaximizeButton.HoverImageUrl = GetResourceUrl("MaximizeOver.gif");
			buttons.MinimizeButton.ImageUrl = GetResourceUrl("Minimize.gif");
			buttons.MinimizeButton.HoverImageUrl = GetResourceUrl("MinimizeOver.gif");
			buttons.RestoreButton.ImageUrl = GetResourceUrl("Normalize.gif");
			buttons.RestoreButton.HoverImageUrl = GetResourceUrl("NormalizeOver.gif");
			buttons.ReloadButton.ImageUrl = GetResourceUrl("Reload.gif");
			buttons.ReloadButton.HoverImageUrl = GetResourceUrl("ReloadOver.gif");

			theme.DialogBorder.LeftTopUrl = GetResourceUrl("TitleLeft.gif");
			theme.DialogBorder.TopUrl = GetResourceUrl("TitleCenter.gif");
			theme.DialogBorder.RightTopUrl = GetResourceUrl("TitleRight.gif");
			theme.DialogBorder.LeftUrl = GetResourceUrl("ContentLeft.gif");
			theme.DialogBorder.RightUrl = GetResourceUrl("ContentRight.gif");
			theme.DialogBorder.LeftBottomUrl = GetResourceUrl("StatusLeft.gif");
			theme.DialogBorder.BottomUrl = GetResourceUrl("StatusCenter.gif");
			theme.DialogBorder.RightBottomUrl = GetResourceUrl("StatusRight.gif");
		}

		/// <summary>
		/// Gives each of the five caption buttons an English tooltip and middle vertical alignment;
		/// the icon gets only the alignment.
		/// </summary>
		protected virtual void ApplyCaptionTooltips()
		{
			CaptionButtons buttons = this.GetDialogTheme().CaptionButtons;
			buttons.CloseButton.Tooltip = "Close";
			buttons.CloseButton.VerticalAlign = VerticalAlign.Middle;
			buttons.Icon.VerticalAlign = VerticalAlign.Middle;
			buttons.MaximizeButton.Tooltip = "Maximize";
			buttons.MaximizeButton.VerticalAlign = VerticalAlign.Middle;
			buttons.MinimizeButton.Tooltip = "Minimize";
			buttons.MinimizeButton.VerticalAlign = VerticalAlign.Middle;
			buttons.RestoreButton.Tooltip = "Restore";
			buttons.RestoreButton.VerticalAlign = VerticalAlign.Middle;
			buttons.ReloadButton.Tooltip = "Reload";
			buttons.ReloadButton.VerticalAlign = VerticalAlign.Middle;
		}

		/// <summary>
		/// Creates the theme on first call, passing this object to it, and returns that same
		/// instance on every later call.
		/// </summary>
		public C1WebDialogTheme GetDialogTheme()
		{
			if (dialogTheme == null)
			{
				dialogTheme = new C1WebDialogTheme(this);
			}
			return dialogTheme;
		}

		/// <summary>
		/// Returns the URL unchanged, including the "res:" URLs built by GetResourceUrl.
		/// </summary>
		public string ResolveClientUrlOrResource(string url)
		{
			return url;
		}
	}

	/// <summary>
	/// Each method builds a new theme, which also reloads the shared resource list. The first
	/// argument is the display name and the second the resource scheme folder.
	/// </summary>
	internal class ThemeFactory
	{
		internal static DialogTheme CreateEmptyTheme()
		{
			return new DialogTheme("Empty", string.Empty);
		}
				
		internal static DialogTheme CreateOffice2007BlueTheme()
		{
			return new Office2007BlueTheme("Office 2007 Blue", "Office2007Blue");
		}

		internal static DialogTheme CreateOffice2007BlackTheme()
		{
			return new Office2007BlackTheme("Office 2007 Black", "Office2007Black");
		}
		
		internal static DialogTheme CreateOffice2007SilverTheme()
		{
			return new Office2007SilverTheme("Office 2007 Silver", "Office2007Silver");
		}

		internal static DialogTheme CreateWinXPBlueTheme()
		{
			return new WinXPBlueTheme("Windows XP Blue", "WinXPBlue");
		}

		internal static DialogTheme CreateWindowsClassicTheme()
		{
			return new WindowsClassicTheme("Windows Classic", "WinClassic");
		}

		/// <summary>
		/// Gives the same theme type, display name and scheme as CreateWinXPBlueTheme, as a
		/// separate instance.
		/// </summary>
		internal static DialogTheme CreateDefaultTheme()
		{
			return new WinXPBlueTheme("Windows XP Blue", "WinXPBlue");
		}
		
		internal static DialogTheme CreateWinXPSilverTheme()
		{
			return new WinXPSilverTheme("Windows XP Silver", "WinXPSilver");
		}

		internal static DialogTheme CreateWinXPOliveTheme()
		{
			return new WinXPOliveTheme("Windows XP Olive", "WinXPOlive");
		}

		internal static DialogTheme CreateWinXPRoyaleTheme()
		{
			return new WinXPRoyaleTheme("Windows XP Royale/ Energy Blue", "WinXPRoyale");
		}

		internal static DialogTheme CreateWinXPZuneTheme()
		{
			return new WinXPZuneTheme("Windows XP Zune", "WinXPZune");
		}
	}

	/// <summary>
	/// This and the colored themes below run the base image step first and then overwrite the
	/// content background and caption text color on the same C1WebDialogTheme. Because the step
	/// runs from the base constructor, these colors are in place once construction ends.
	/// </summary>
	class Office2007BlueTheme : DialogTheme
	{
		public Office2007BlueTheme(string name, string schemeName) : base(name, schemeName)
		{

		}

		protected override void ApplyCaptionImages()
		{
			base.ApplyCaptionImages();
			GetDialogTheme().ContentStyle.BackColor = System.Drawing.Color.FromArgb(191, 219, 255);
			GetDialogTheme().CaptionStyle.ForeColor = System.Drawing.Color.FromArgb(62, 106, 170);
		}
	}

	class Office2007BlackTheme : DialogTheme
	{
		public Office2007BlackTheme(string name, string schemeName)
			: base(name, schemeName)
		{

		}

		protected override void ApplyCaptionImages()
		{
			base.ApplyCaptionImages();
			GetDialogTheme().ContentStyle.BackColor = System.Drawing.Color.FromArgb(83, 83, 83);
			GetDialogTheme().CaptionStyle.ForeColor = System.Drawing.Color.FromArgb(137, 209, 255);
		}
	}
	class Office2007SilverTheme : DialogTheme
	{
		public Office2007SilverTheme(string name, string schemeName)
			: base(name, schemeName)
		{

		}

		protected override void ApplyCaptionImages()
		{
			base.ApplyCaptionImages();
			GetDialogTheme().ContentStyle.BackColor = System.Drawing.Color.FromArgb(215, 215, 229);
			GetDialogTheme().CaptionStyle.ForeColor = System.Drawing.Color.FromArgb(53, 110, 176);
		}
	}

	class SoftGreyTheme : DialogTheme
	{
		public SoftGreyTheme(string name, string schemeName)
			: base(name, schemeName)
		{
		}
		
		protected override void ApplyCaptionImages()
		{
			base.ApplyCaptionImages();
			GetDialogTheme().ContentStyle.BackColor = System.Drawing.Color.FromArgb(235, 233, 237);
			GetDialogTheme().CaptionStyle.ForeColor = System.Drawing.Color.FromArgb(0, 0, 0);
		}
	}
	
	
	class WhiteTheme : DialogTheme
	{
		public WhiteTheme(string name, string schemeName)
			: base(name, schemeName)
		{
		}
		
		protected override void ApplyCaptionImages()
		{
			base.ApplyCaptionImages();
			GetDialogTheme().ContentStyle.BackColor = System.Drawing.Color.FromArgb(  255, 255, 255 );
			GetDialogTheme().CaptionStyle.ForeColor = System.Drawing.Color.FromArgb(  64,  64,  64 );
		}
	}
	
	class LightGreyTheme : DialogTheme
	{
		public LightGreyTheme(string name, string schemeName)
			: base(name, schemeName)
		{
		}
	 
	 protected override void ApplyCaptionImages()
	 {
	  base.ApplyCaptionImages();
	  GetDialogTheme().ContentStyle.BackColor = System.Drawing.Color.FromArgb(240, 240, 240);
	  GetDialogTheme().CaptionStyle.ForeColor = System.Drawing.Color.FromArgb(0, 0, 0);
	 }
	}
	
	/// <summary>
	/// Keeps the base tooltips but moves the five caption buttons to top alignment.
	/// </summary>
	class ButtonAlignedTheme : DialogTheme
	{
		public ButtonAlignedTheme(string name, string schemeName)
			: base(name, schemeName)
		{
		}
	  
	 protected override void ApplyCaptionImages()
	 {
	  base.ApplyCaptionImages();
	  GetDialogTheme().ContentStyle.BackColor = System.Drawing.Color.FromArgb(240, 240, 240);
	  GetDialogTheme().CaptionStyle.ForeColor = System.Drawing.Color.FromArgb(0, 0, 0);
	 }

	 protected override void ApplyCaptionTooltips()
	 {
	  base.ApplyCaptionTooltips();
	  CaptionButton
	   closeButton = GetDialogTheme().CaptionButtons.CloseButton,
	   maximizeButton = GetDialogTheme().CaptionButtons.MaximizeButton,
	   minimizeButton = GetDialogTheme().CaptionButtons.MinimizeButton,
	   reloadButton = GetDialogTheme().CaptionButtons.ReloadButton,
	   restoreButton = GetDialogTheme().CaptionButtons.RestoreButton;
	  // Both variables hold Top, so every caption button ends up top-aligned, while the icon keeps
	  // the Middle alignment set by the base step.
	  VerticalAlign
	   buttonAlign = VerticalAlign.Top,
	   topAlign = VerticalAlign.Top;
	  restoreButton.VerticalAlign = topAlign;
	  closeButton.VerticalAlign = 
		  maximizeButton.VerticalAlign =
		  minimizeButton.VerticalAlign =
		  reloadButton.VerticalAlign = buttonAlign;
	 }  
	}

	class PlainButtonAlignedTheme : ButtonAlignedTheme
	{
		public PlainButtonAlignedTheme(string name, string schemeName)
			: base(name, schemeName)
		{
		}

		/// <summary>
		/// Only forwards to the ButtonAlignedTheme step, so it behaves exactly like the inherited
		/// override.
		/// </summary>
		protected override void ApplyCaptionTooltips()
		{
			base.ApplyCaptionTooltips();
		}
	}

	class WindowsClassicTheme : DialogTheme
	{
		public WindowsClassicTheme(string name, string schemeName)
			: base(name, schemeName)
		{
		}

		protected override void ApplyCaptionImages()
		{
			base.ApplyCaptionImages();
			GetDialogTheme().ContentStyle.BackColor = System.Drawing.Color.FromArgb(212, 208, 200);
			GetDialogTheme().CaptionStyle.ForeColor = System.Drawing.Color.FromArgb(255, 255, 255);
		}
	}

	class WinXPBlueTheme : DialogTheme
	{
		public WinXPBlueTheme(string name, string schemeName)
			: base(name, schemeName)
		{
		}
		
		protected override void ApplyCaptionImages()
		{
			base.ApplyCaptionImages();
			GetDialogTheme().ContentStyle.BackColor = System.Drawing.Color.FromArgb(236, 233, 216);
			GetDialogTheme().CaptionStyle.ForeColor = System.Drawing.Color.FromArgb(255, 255, 255);
		}
	}

	class WinXPOliveTheme : DialogTheme
	{
		public WinXPOliveTheme(string name, string schemeName)
			: base(name, schemeName)
		{
		}
		
		protected override void ApplyCaptionImages()
		{
			base.ApplyCaptionImages();
			GetDialogTheme().ContentStyle.BackColor = System.Drawing.Color.FromArgb(236, 233, 216);
			GetDialogTheme().CaptionStyle.ForeColor = System.Drawing.Color.FromArgb(255, 255, 255);
		}
	}

	class WinXPRoyaleTheme : DialogTheme
	{
		public WinXPRoyaleTheme(string name, string schemeName)
			: base(name, schemeName)
		{
		}
		
		protected override void ApplyCaptionImages()
		{
			base.ApplyCaptionImages();
			GetDialogTheme().ContentStyle.BackColor = System.Drawing.Color.FromArgb(235, 233, 237);
			GetDialogTheme().CaptionStyle.ForeColor = System.Drawing.Color.FromArgb(255, 255, 255);
		}
	}

	class WinXPSilverTheme : DialogTheme
	{
		public WinXPSilverTheme(string name, string schemeName)
			: base(name, schemeName)
		{
		}
		
		protected override void ApplyCaptionImages()
		{
			base.ApplyCaptionImages();
			GetDialogTheme().ContentStyle.BackColor = System.Drawing.Color.FromArgb(224, 223, 227);
			GetDialogTheme().CaptionStyle.ForeColor = System.Drawing.Color.FromArgb(0, 0, 0);
		}
	}

	class WinXPZuneTheme : DialogTheme
	{
		public WinXPZuneTheme(string name, string schemeName)
			: base(name, schemeName)
		{
		}

		protected override void ApplyCaptionImages()
		{
			base.ApplyCaptionImages();
			GetDialogTheme().ContentStyle.BackColor = System.Drawing.Color.FromArgb(226, 226, 226);
			GetDialogTheme().CaptionStyle.ForeColor = System.Drawing.Color.FromArgb(255, 255, 255);
		}
	}

	class SlateTheme : DialogTheme
	{
		public SlateTheme(string name, string schemeName)
			: base(name, schemeName)
		{
		}
		
		protected override void ApplyCaptionImages()
		{
			base.ApplyCaptionImages();
			GetDialogTheme().ContentStyle.BackColor = System.Drawing.Color.FromArgb(92, 102, 127);
			GetDialogTheme().CaptionStyle.ForeColor = System.Drawing.Color.FromArgb(255, 255, 255);
		}
	}

	/// <summary>
	/// Both fill steps are empty, so this theme sets no tooltips, alignments or images at
	/// construction, and its C1WebDialogTheme is not created until GetDialogTheme is first called.
	/// </summary>
	class NoStyleTheme : DialogTheme
	{
		public NoStyleTheme(string name, string schemeName)
			: base(name, schemeName)
		{

		}

		protected override void ApplyCaptionImages()
		{
		}

		protected override void ApplyCaptionTooltips()
		{
		}
	}
}
#pragma warning restore 1591
