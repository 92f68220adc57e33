/*
 * Supplies the grid designer's smart-tag panel. GetSortedActionItems lists four commands, and the
 * host calls the public method named in each item when the user picks it. Every command except the
 * About box forwards to the owning C1WebGridDesigner, which holds the dialogs and layout logic.
 */
using System;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.Windows.Forms;
using System.Web.UI.Design;
using C1.Util.Localization;
using C1.Util.Licensing;
using System.Reflection;

namespace C1.Web.C1WebGrid.Design
{
	#region C1WebGridActionList
	internal class C1WebGridActionList : DesignerActionList
	{
		private C1WebGridDesigner designer;

		public C1WebGridActionList(C1WebGridDesigner designer) : base(designer.Component)
		{
			this.designer = designer;
		}

		public override DesignerActionItemCollection GetSortedActionItems()
		{
            DesignerActionItemCollection items = new DesignerActionItemCollection();
            // The About caption takes the product name from this assembly's
            // AssemblyProductAttribute. The final true argument also lists the item among the
            // designer verbs.
            items.Add(new DesignerActionMethodItem(this, "AboutBox", string.Format(LocalizationHelper.GetString("About {0}"), ((AssemblyProductAttribute)Attribute.GetCustomAttribute(Assembly.GetExecutingAssembly(), typeof(AssemblyProductAttribute))).Product) + "...", true));
            items.Add(new DesignerActionMethodItem(this, "LoadLayout", LocalizationHelper.GetString("Load layout..."), "Behavior", String.Empty));
            items.Add(new DesignerActionMethodItem(this, "SaveLayout", LocalizationHelper.GetString("Save layout..."), "Behavior", String.Empty));
            items.Add(new DesignerActionMethodItem(this, "PropertyBuilder", LocalizationHelper.GetString("Property builder"), "Action", String.Empty));
            return items;
		}

		public void AboutBox()
		{
            LicenseChecker.ShowAboutDialog(base.Component);
		}

        public void LoadLayout()
        {
            designer.LoadLayoutFile();
        }

        public void PropertyBuilder()
        {
            // Zero selects the builder's first tab.
            designer.OpenPropertyBuilder(0);
        }

        public void SaveLayout()
        {
            designer.SaveLayoutFile();
        }
	}
	#endregion C1WebGridActionList
}
