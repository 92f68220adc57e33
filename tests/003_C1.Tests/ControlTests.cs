/*
 * Unit tests that create the editor's controls directly, with no page or server: a spell-check
 * callback round trip, the HTML of a themed dialog with chosen caption buttons, and applying and
 * then clearing a style preset on the editor.
 */
using System.IO;
using System.Web.UI;
using System.Web.UI.WebControls;
using Xunit;

namespace C1.Web.Editor.Tests
{
	public class ControlTests
	{
		[Fact]
		public void CheckTextCallbackAnswersCleanTextAndRefusesOtherRequests()
		{
			ICallbackEventHandler control = new SpellCheckerControl();
			// The callback argument is a command name, a bar and the payload; CheckText with a
			// UTFSupport-encoded text is expected to get an answer, and another command, such as
			// Suggest, gets the wrong-request error.
			control.RaiseCallbackEvent("CheckText|" + UTFSupport.EncodeString("the cat"));
			Assert.Equal("[{type_name:'no_spell_errors'}]", control.GetCallbackResult());
			control.RaiseCallbackEvent("Suggest|cat");
			Assert.Equal("[{type_name:'error',message:'wrong request'}]", control.GetCallbackResult());
		}

		[Fact]
		public void DialogRendersWithThemeAndCaptionButtons()
		{
			C1WebDialog dialog = new C1WebDialog();
			dialog.ID = "dlg";
			dialog.SetText("Spell Checker");
			// Only close and maximize are flagged, so the markup must hold those two images and
			// not the minimize one.
			dialog.SetCaptionControlsSet(DialogCaptionControlsSet.CloseButton | DialogCaptionControlsSet.MaximizeButton);
			ThemeFactory.CreateOffice2007BlueTheme().Apply(dialog);

			StringWriter html = new StringWriter();
			dialog.RenderControl(new HtmlTextWriter(html));
			string text = html.ToString();
			Assert.Contains("Spell Checker", text);
			Assert.Contains("<img src=\"res:DialogWindowSchemes.Office2007Blue.Close.gif\" />", text);
			Assert.Contains("Office2007Blue.Maximize.gif", text);
			Assert.DoesNotContain("Office2007Blue.Minimize.gif", text);
			Assert.Contains("Office2007Blue.TitleLeft.gif", text);
		}

		[Fact]
		public void AutoFormatPresetSetsTheEditorStyles()
		{
			C1WebEditor editor = new C1WebEditor();
			editor.Width = Unit.Pixel(600);
			AutoFormatFactory preset = AutoFormatPresets.Office2007BlueTheme();
			preset.Apply(editor);
			Assert.False(editor.UseDefaultStyle);
			Assert.Equal(Unit.Pixel(600), editor.Width);
			Assert.Equal(preset.ToolBarStyle.BackColor, editor.ToolBarStyle.BackColor);
			Assert.Equal(preset.DropDownDialogStyle.BorderColor, editor.DropDownDialogStyle.BorderColor);
			// At least one of the two style colors must have been set by the preset.
			Assert.False(editor.ToolBarStyle.BackColor.IsEmpty && editor.TopToolBarPanelStyle.BorderColor.IsEmpty);

			AutoFormatPresets.EmptyTheme().Apply(editor);
			Assert.True(editor.UseDefaultStyle);
			Assert.True(editor.ToolBarStyle.BackColor.IsEmpty);
		}
	}
}
