/*
 * Supplies the design-time smart-tag panel for a web editor control. Each property reads or writes
 * the component's own property of the same name through TypeDescriptor, and GetSortedActionItems
 * builds the entries the panel shows, with labels from C1Localizer. The About entry opens the
 * about dialog; the property-builder entry opens the designer's format editor.
 */
using System;
using System.Text;
using System.ComponentModel.Design;
using System.Web.UI.Design;
using System.Web.UI;
using System.Drawing;
using C1.Util.Localization;
using System.ComponentModel;
using System.Drawing.Design;
using System.Windows.Forms.Design;
using System.Globalization;

namespace C1.Web.Editor.Design
{
	class DesignerSmartTags : DesignerActionList
	{
		/// <summary>
		/// Designer passed in by the creator; only PropertyBuilder uses it.
		/// </summary>
		System.Web.UI.Design.ControlDesigner _ControlDesigner;
		public DesignerSmartTags(
				IComponent Component,
				System.Web.UI.Design.ControlDesigner aControlDesigner
			)
			: base(Component)
		{
				_ControlDesigner = aControlDesigner;
			
		}



		public void About()
		{
			LicenseValidator.ShowAboutDialog(Component);
		}


		public void PropertyBuilder()
		{
			// Does nothing unless the designer is a SmartTagControlDesigner; the argument 0 is
			// passed through unchanged.
			if(_ControlDesigner is SmartTagControlDesigner)
				((SmartTagControlDesigner)_ControlDesigner).ShowFormatEditor(0);
		}

		
		public CultureInfo Culture
		{
			get
			{
				// Reads the value through the component's property descriptor. If the component
				// has no property named "Culture", the indexer returns null and this line throws
				// NullReferenceException; a value of another type throws InvalidCastException.
				return (CultureInfo) TypeDescriptor.GetProperties(Component)["Culture"].GetValue(Component); ;
			}
			set
			{
				TypeDescriptor.GetProperties(Component)["Culture"].SetValue(Component, value); ;
			}
		}




		
		public bool DisplayDialogStyles
		{
			get
			{

				return (bool)TypeDescriptor.GetProperties(Component)["DisplayDialogStyles"].GetValue(Component); ;
			}
			set
			{
				TypeDescriptor.GetProperties(Component)["DisplayDialogStyles"].SetValue(Component, value); ;
			}
		}


		public bool ShowPathSelector
		{
			get
			{
				return (bool)TypeDescriptor.GetProperties(Component)["ShowPathSelector"].GetValue(Component);
			}
			set
			{
				TypeDescriptor.GetProperties(Component)["ShowPathSelector"].SetValue(Component, value);
			}
		}

		

		[Editor(typeof(CheckedListBoxEditor), typeof(UITypeEditor))]
		public ToolBarsSet ToolBarsSet
		{
			get
			{
				return (ToolBarsSet)TypeDescriptor.GetProperties(Component)["ToolBarsSet"].GetValue(Component); ;
			}
			set
			{
				TypeDescriptor.GetProperties(Component)["ToolBarsSet"].SetValue(Component, value); ;
			}
		}



		public Color ColorScheme
		{
			get
			{
				return (Color)TypeDescriptor.GetProperties(Component)["ColorScheme"].GetValue(Component); ;
			}
			set
			{
				TypeDescriptor.GetProperties(Component)["ColorScheme"].SetValue(Component, value); ;
			}
		}


		/// <summary>
		/// Adds three entries in this order: the DisplayDialogStyles property under the localized
		/// "Properties" category, the PropertyBuilder method under "Action" with an empty
		/// description, and About under "About" with includeAsDesignerVerb set to true, so it is
		/// also offered as a designer verb.
		/// </summary>
		public override DesignerActionItemCollection GetSortedActionItems()
		{
			DesignerActionItemCollection actionItems = new DesignerActionItemCollection();


			
			DesignerActionPropertyItem dapiDisplayDialogStyles = new DesignerActionPropertyItem(
							"DisplayDialogStyles",
							C1Localizer.GetString("Display Dialog Styles"),
							C1Localizer.GetString("Properties"),
							C1Localizer.GetStringDescription("C1WebEditor.DisplayDialogStyles"));


			actionItems.Add(dapiDisplayDialogStyles);


			DesignerActionMethodItem dapiPropertyBuilder = new DesignerActionMethodItem(
				this,
				"PropertyBuilder",
				C1Localizer.GetString("Property builder"),
				"Action",
				""
				);

			actionItems.Add(dapiPropertyBuilder);


			DesignerActionMethodItem dapiAbout = new DesignerActionMethodItem(
				this,
				"About",
				C1Localizer.GetString("About..."),
				"About",
				true
				);

			actionItems.Add(dapiAbout);

			return actionItems;

		}
	}
}
