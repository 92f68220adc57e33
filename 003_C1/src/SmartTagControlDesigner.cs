/*
 * Designer for a composite web control that supplies smart tag actions, a fixed set of auto-format
 * themes and a property builder dialog. ShowFormatEditor records the requested page index, opens a
 * PropertyBuilderDialog through IUIService and refreshes the design-time HTML after the dialog
 * closes.
 */
using System;
using System.CodeDom;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.Drawing.Design;
using System.Drawing.Imaging;
using System.Windows.Forms;
using System.Windows.Forms.Design;
using System.Web;
using System.Web.UI;
using System.Web.UI.Design;
using System.Web.UI.Design.WebControls;
using System.Web.UI.HtmlControls;
using System.Web.UI.WebControls;
using C1.Web.Editor.Design;

[SupportsPreviewControl(true)]
internal class SmartTagControlDesigner :CompositeControlDesigner
{
	private PropertyBuilderDialog editor;
	private int selectedPageIndex;

	internal SmartTagControlDesigner()
	{
	}
	
	public override DesignerActionListCollection ActionLists
	{
		get 
		{
			// A new collection and a new DesignerSmartTags list are made on every read. The base
			// lists are added first, so the custom list comes last.
			DesignerActionListCollection actionLists = new DesignerActionListCollection();
			DesignerSmartTags actionList = new DesignerSmartTags(this.Component, this);

			if(base.ActionLists != null)
			{
				actionLists.AddRange(base.ActionLists);
			}
			actionLists.Add(actionList);
			actionList.AutoShow = true;

			return actionLists;           
		}
	}

	#region AutoFormat 
	private DesignerAutoFormatCollection autoFormats = null;
	public override DesignerAutoFormatCollection AutoFormats
	{
		get
		{
			// Built on first read and cached, so the eleven presets are created once per designer,
			// in order with the empty theme first.
			if(this.autoFormats == null)
			{
				this.autoFormats = new DesignerAutoFormatCollection();
				this.autoFormats.Add(AutoFormatFactory.CreateAutoFormat(AutoFormatPresets.EmptyTheme()));
				this.autoFormats.Add(AutoFormatFactory.CreateAutoFormat(AutoFormatPresets.Office2007SilverTheme()));
				this.autoFormats.Add(AutoFormatFactory.CreateAutoFormat(AutoFormatPresets.Office2007BlueTheme()));
				this.autoFormats.Add(AutoFormatFactory.CreateAutoFormat(AutoFormatPresets.Office2007BlackTheme()));
				this.autoFormats.Add(AutoFormatFactory.CreateAutoFormat(AutoFormatPresets.Office2003ZuneTheme()));
				this.autoFormats.Add(AutoFormatFactory.CreateAutoFormat(AutoFormatPresets.Office2003RoyaleTheme()));
				this.autoFormats.Add(AutoFormatFactory.CreateAutoFormat(AutoFormatPresets.Office2003OliveTheme()));
				this.autoFormats.Add(AutoFormatFactory.CreateAutoFormat(AutoFormatPresets.Office2003SilverTheme()));
				this.autoFormats.Add(AutoFormatFactory.CreateAutoFormat(AutoFormatPresets.Office2003BlueTheme()));
				this.autoFormats.Add(AutoFormatFactory.CreateAutoFormat(AutoFormatPresets.Office2003ClassicTheme()));
				this.autoFormats.Add(AutoFormatFactory.CreateAutoFormat(AutoFormatPresets.VisualStudio2005Theme()));
			}

			return this.autoFormats;
		}
	}
	#endregion


	protected override void CreateChildControls()
	{
		base.CreateChildControls ();
	}



	#region Shared UI by SmartTags and Context Menu >

	internal void ShowFormatEditor(int wizPageIndex)
	{
		this.selectedPageIndex = wizPageIndex;
		IComponentChangeService changeService = (IComponentChangeService)GetService(typeof(IComponentChangeService));
		IUIService uiService = (IUIService)GetService(typeof(IUIService));
		// Without an IUIService the method returns before creating the dialog or refreshing the
		// HTML, although selectedPageIndex has already been updated.
		if(uiService == null) return;

		this.editor = new PropertyBuilderDialog();
		// The finally block disposes the dialog and clears the field even if Attach or ShowDialog
		// throws, so editor is non-null only while the dialog is in use.
		try
		{
			this.editor.Attach(this, changeService);
			this.editor.Load += new EventHandler(FormatEditor_Load);
			uiService.ShowDialog(this.editor);
		}
		finally
		{
			this.editor.Dispose();
			this.editor = null;
		}
		// Runs after the dialog closes, whatever its result, so the design surface shows any
		// changes made through it.
		UpdateDesignTimeHtml();
	}

	void FormatEditor_Load(object sender, EventArgs e)
	{
	}
	#endregion Shared UI by SmartTags and Context Menu <
}
