/*
 * Builds named sets of editor appearance settings. Each preset method creates an AutoFormatFactory
 * with a display name. Every preset except the empty one then passes that factory to SetStyles,
 * together with three toolbar image paths, fifteen HTML color strings, a dialog theme from
 * ThemeFactory and two spell-check button images. SetStyles writes these values, plus fixed
 * borders, fonts, cursors and transparency, into the factory's toolbar, panel, path selector,
 * drop-down and spell-checker styles. SetSmallFont gives the toolbar item states their 11px font.
 * Each call builds a new factory instance.
 */
using System;
using System.Drawing;
using System.Web;
using System.Web.SessionState;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.HtmlControls;
using C1.Web.Editor;

internal class AutoFormatPresets
{
	/// <summary>
	/// Returns a factory that carries only its display name. SetStyles is not called, so none of
	/// the styles the other presets fill in are set here.
	/// </summary>
	internal static AutoFormatFactory EmptyTheme()
	{
		AutoFormatFactory t = new AutoFormatFactory( "Empty");

		return t;
	}

	/// <summary>
	/// Example of the color flow: #d3d7e1, the first color of the second row, is topPanelBackColor.
	/// It becomes the top panel and toolbar back color and the normal and disabled item border
	/// color. #7c7c94, next to it, is topPanelBorderColor and becomes both the top panel's bottom
	/// border and the outer Style border.
	/// </summary>
	internal static AutoFormatFactory Office2007SilverTheme()
	{
		AutoFormatFactory t = new AutoFormatFactory( "Office 2007 Silver");

		// The arguments are positional and nearly all are strings, so their order must match
		// SetStyles exactly. The order is: images, then toolbar border and hot colors, top and
		// bottom panel colors, path selector and pressed border colors, pressed and selected
		// colors, and drop-down colors. A swapped pair still compiles and restyles the wrong
		// element.
		SetStyles( t,
			"res:af_toolbar_bg_o07silver.gif", "res:af_dragholder_sep_o07silver.gif", "res:af_sep_o07silver.gif", 
			"#7c7c94", "#ffbd69", "#fff5cc",
			"#d3d7e1", "#7c7c94", "#d3d7e1", "#7c7c94",
			"#b1b0c6", "#b1b0c6", "#ffbd69",
			"#fea43e", "#ffbd69", "#ffc57b",
			"#ffbd69", "#fdfaff",
			ThemeFactory.CreateOffice2007SilverTheme().GetDialogTheme(),
			"res:af_spelldlg_button_o07silver.gif",
			"res:af_spelldlg_button_hover_o07silver.gif" );

		return t;
	}

	internal static AutoFormatFactory Office2007BlueTheme()
	{
		AutoFormatFactory t = new AutoFormatFactory( "Office 2007 Blue");

		SetStyles( t,
			"res:af_toolbar_bg_o07blue.gif", "res:af_dragholder_sep_o07blue.gif", "res:af_sep_o07blue.gif", 
			"#6f9dd9", "#ffbd69", "#fff5cc",
			"#bfdbff", "#6591cd", "#bfdbff", "#6591cd",
			"#618bc5", "#618bc5", "#ffbd69",
			"#fea43e", "#ffbd69", "#ffc57b",
			"#ffbd69", "#f6f6f6",
			ThemeFactory.CreateOffice2007BlueTheme().GetDialogTheme(),
			"res:af_spelldlg_button_o07blue.gif",
			"res:af_spelldlg_button_hover_o07blue.gif" );

		return t;
	}

	internal static AutoFormatFactory Office2007BlackTheme()
	{
		AutoFormatFactory t = new AutoFormatFactory( "Office 2007 Black");

		SetStyles( t,
			"res:af_toolbar_bg_o07black.gif", "res:af_dragholder_sep_o07black.gif", "res:af_sep_o07black.gif", 
			"#4c535c", "#ffbd69", "#fff5cc",
			"#535353", "#373c43", "#535353", "#373c43",
			"#0a0a0a", "#0a0a0a", "#ffbd69",
			"#fea43e", "#ffbd69", "#ffc57b",
			"#ffbd69", "#f6f6f6",
			ThemeFactory.CreateOffice2007BlackTheme().GetDialogTheme(),
			"res:af_spelldlg_button_o07black.gif",
			"res:af_spelldlg_button_hover_o07black.gif" );

		return t;
	}

	internal static AutoFormatFactory Office2003ZuneTheme()
	{
		AutoFormatFactory t = new AutoFormatFactory( "Office 2003 Zune");

		SetStyles( t,
			"res:af_toolbar_bg_o03zune.gif", "res:af_dragholder_sep_o03zune.gif", "res:af_sep_o03zune.gif", 
			"#e7e7e7", "#bebebe", "#cacaca",
			"#e2e2e2", "#b6b6b6", "#e2e2e2", "#b6b6b6",
			"#e2e2e2", "#e2e2e2", "#bebebe",
			"#d6d6d6", "#bebebe", "#ececec",
			"#bebebe", "#fbfbfb",
			ThemeFactory.CreateWinXPZuneTheme().GetDialogTheme(),
			"res:af_spelldlg_button_o03zune.gif",
			"res:af_spelldlg_button_hover_o03zune.gif" );

		return t;
	}

	internal static AutoFormatFactory Office2003RoyaleTheme()
	{
		AutoFormatFactory t = new AutoFormatFactory( "Office 2003 Royale");

		SetStyles( t,
			"res:af_toolbar_bg_o03royale.gif", "res:af_dragholder_sep_o03royale.gif", "res:af_sep_o03royale.gif", 
			"#eeedf0", "#335ea8", "#c2cfe5",
			"#ebe9ed", "#bdbcbf", "#ebe9ed", "#bdbcbf",
			"#ebe9ed", "#ebe9ed", "#335ea8",
			"#99afd4", "#335ea8", "#e2e5ee",
			"#335ea8", "#fcfcfc",
			ThemeFactory.CreateWinXPRoyaleTheme().GetDialogTheme(),
			"res:af_spelldlg_button_o03royale.gif",
			"res:af_spelldlg_button_hover_o03royale.gif" );

		return t;
	}

	internal static AutoFormatFactory Office2003OliveTheme()
	{
		AutoFormatFactory t = new AutoFormatFactory( "Office 2003 Olive");

		SetStyles( t,
			"res:af_toolbar_bg_o03olive.gif", "res:af_dragholder_sep_o03olive.gif", "res:af_sep_o03olive.gif", 
			"#608058", "#3f5d38", "#ffe9ba",
			"#d9d9a7", "#608058", "#d9d9a7", "#608058",
			"#d9d9a7", "#d9d9a7", "#3f5d38",
			"#feaa66", "#3f5d38", "#ffc374",
			"#3f5d38", "#f4f4ee",
			ThemeFactory.CreateWinXPOliveTheme().GetDialogTheme(),
			"res:af_spelldlg_button_o03olive.gif",
			"res:af_spelldlg_button_hover_o03olive.gif" );

		return t;
	}

	internal static AutoFormatFactory Office2003SilverTheme()
	{
		AutoFormatFactory t = new AutoFormatFactory( "Office 2003 Silver");

		SetStyles( t,
			"res:af_toolbar_bg_o03silver.gif", "res:af_dragholder_sep_o03silver.gif", "res:af_sep_o03silver.gif", 
			"#7c7c94", "#4b4b6f", "#ffe9ba",
			"#d8d8e6", "#7c7c94", "#d8d8e6", "#7c7c94",
			"#d8d8e6", "#d8d8e6", "#4b4b6f",
			"#feaa66", "#4b4b6f", "#ffc374",
			"#7c7c94", "#fdfaff",
			ThemeFactory.CreateWinXPSilverTheme().GetDialogTheme(),
			"res:af_spelldlg_button_o03silver.gif",
			"res:af_spelldlg_button_hover_o03silver.gif" );

		return t;
	}

	internal static AutoFormatFactory Office2003BlueTheme()
	{
		AutoFormatFactory t = new AutoFormatFactory( "Office 2003 Blue");

		SetStyles( t,
			"res:af_toolbar_bg_o03blue.gif", "res:af_dragholder_sep_o03blue.gif", "res:af_sep_o03blue.gif", 
			"#3b619c", "#000080", "#ffe9ba",
			"#9ebef5", "#3b619c", "#9ebef5", "#3b619c",
			"#c4d9f9", "#c4d9f9", "#000080",
			"#feaa66", "#000080", "#ffc374",
			"#000080", "#f6f6f6",
			ThemeFactory.CreateOffice2007BlueTheme().GetDialogTheme(),
			"res:af_spelldlg_button_o03blue.gif",
			"res:af_spelldlg_button_hover_o03blue.gif" );

		return t;
	}

	/// <summary>
	/// This is the only preset that passes different top and bottom panel back colors. The toolbar
	/// and item borders follow the top value, #d4d0c8.
	/// </summary>
	internal static AutoFormatFactory Office2003ClassicTheme()
	{
		AutoFormatFactory t = new AutoFormatFactory( "Office 2003 Classic");

		SetStyles( t,
			"res:af_toolbar_bg_o03classic.gif", "res:af_dragholder_sep_o03classic.gif", "res:af_sep_o03classic.gif", 
			"#dbd8d1", "#0a246a", "#d4d5d8",
			"#d4d0c8", "#a0a0a0", "#e2e2e2", "#a0a0a0",
			"#d4d0c8", "#d4d0c8", "#0a246a",
			"#8592b5", "#0a246a", "#d4d5d8",
			"#0a246a", "#f9f8f7",
			ThemeFactory.CreateWindowsClassicTheme().GetDialogTheme(),
			"res:af_spelldlg_button_o03classic.gif",
			"res:af_spelldlg_button_hover_o03classic.gif" );

		return t;
	}

	internal static AutoFormatFactory VisualStudio2005Theme()
	{
		AutoFormatFactory t = new AutoFormatFactory( "Visual Studio 2005");

		SetStyles( t,
			"res:af_toolbar_bg_vs05.gif", "res:af_dragholder_sep_vs05.gif", "res:af_sep_vs05.gif", 
			"#a3a37c", "#316ac5", "#c1d2ee",
			"#e5e5d7", "#a3a37c", "#e5e5d7", "#a3a37c",
			"#ccc7ba", "#ccc7ba", "#316ac5",
			"#98b5e2", "#316ac5", "#e1e6e8",
			"#316ac5", "#fcfcf9",
			ThemeFactory.CreateWinXPBlueTheme().GetDialogTheme(),
			"res:af_spelldlg_button_vs05.gif",
			"res:af_spelldlg_button_hover_vs05.gif" );

		return t;
	}

	/// <summary>
	/// Applies one preset's values to t. Color strings go through
	/// C1WebColorConverter.ParseHtmlColor before assignment, while image paths and the dialog theme
	/// are passed on as given. Some parameters feed more than one style: topPanelBackColor is also
	/// the toolbar back color and item border color, topPanelBorderColor is also the outer border
	/// color, and buttonImgHot serves both hot and pressed spell buttons.
	/// </summary>
	private static void SetStyles( AutoFormatFactory t,
		 string toolBarBackImg,
		 string dragHolderSepImg,
		 string sepImg,
		 string toolBarBorderColor,
		 string hotBorderColor,
		 string hotBackColor,
		 string topPanelBackColor,
		 string topPanelBorderColor,
		 string bottomPanelBackColor,
		 string bottomPanelBorderColor,
		 string pathSelectorBackColor,
		 string pathSelectorBorderColor,
		 string pressedBorderColor,
		 string pressedBackColor,
		 string selectedBorderColor,
		 string selectedBackColor,
		 string dropDownBorderColor,
		 string dropDownBackColor,
		 C1WebDialogTheme dialogTheme,
		 string buttonImg,
		 string buttonImgHot )
	{
		// The toolbar and both separator kinds get background images. The drag-holder separator
		// also gets a move cursor, unlike items, which get the default cursor below.
		t.ToolBarStyle.BackgroundImage = toolBarBackImg;
		t.ToolBarSeparatorStyle.BackgroundImage = sepImg;
		t.ToolBarDragHolderSeparatorStyle.BackgroundImage = dragHolderSepImg;
		t.ToolBarDragHolderSeparatorStyle.Cursor = CursorStyleEnum.move;

		// Only the bottom edge of the toolbar gets a border, 1px solid in toolBarBorderColor.
		t.ToolBarStyle.BorderDetailed.BorderBottomWidth = Unit.Pixel( 1 );
		t.ToolBarStyle.BorderDetailed.BorderBottomStyle = BorderStyle.Solid;
		t.ToolBarStyle.BorderDetailed.BorderBottomColor = C1WebColorConverter.ParseHtmlColor( toolBarBorderColor );

		// Normal items reserve a 1px solid border. The hot, pressed and selected states also use
		// 1px, so a state change alters only the border color, not the item's size.
		t.ToolBarItemStyle.BorderWidth = Unit.Pixel( 1 );
		t.ToolBarItemStyle.BorderStyle = BorderStyle.Solid;

		// All five item states get the same 11px size, so switching state does not change the text
		// size.
		SetSmallFont( t.ToolBarItemStyle );
		SetSmallFont( t.ToolBarItemSelectedStyle );
		SetSmallFont( t.ToolBarItemPressedStyle );
		SetSmallFont( t.ToolBarItemHotStyle );
		SetSmallFont( t.ToolBarItemDisabledStyle );

		// Hot, pressed and selected states each take their own border and back color from the
		// arguments. Cursors are set further down for hot and pressed items, but the selected
		// state's cursor is left unset.
		t.ToolBarItemHotStyle.BorderColor = C1WebColorConverter.ParseHtmlColor( hotBorderColor );
		t.ToolBarItemHotStyle.BackColor = C1WebColorConverter.ParseHtmlColor( hotBackColor );
		t.ToolBarItemHotStyle.BorderStyle = BorderStyle.Solid;
		t.ToolBarItemHotStyle.BorderWidth = Unit.Pixel( 1 );
		t.ToolBarItemPressedStyle.BorderStyle = BorderStyle.Solid;
		t.ToolBarItemPressedStyle.BorderWidth = Unit.Pixel( 1 );
		t.ToolBarItemPressedStyle.BorderColor = C1WebColorConverter.ParseHtmlColor( pressedBorderColor );
		t.ToolBarItemPressedStyle.BackColor = C1WebColorConverter.ParseHtmlColor( pressedBackColor );
		t.ToolBarItemSelectedStyle.BorderStyle = BorderStyle.Solid;
		t.ToolBarItemSelectedStyle.BorderWidth = Unit.Pixel( 1 );
		t.ToolBarItemSelectedStyle.BorderColor = C1WebColorConverter.ParseHtmlColor( selectedBorderColor );
		t.ToolBarItemSelectedStyle.BackColor = C1WebColorConverter.ParseHtmlColor( selectedBackColor );

		// Disabled items keep the same 1px border and get Transparent = 50. There is no disabled
		// back color parameter.
		t.ToolBarItemDisabledStyle.BorderWidth = Unit.Pixel( 1 );
		t.ToolBarItemDisabledStyle.BorderStyle = BorderStyle.Solid;
		t.ToolBarItemDisabledStyle.Transparent = 50;

		// The top panel gets a bottom border and the bottom panel a top border, each 1px solid, so
		// both lines sit on the edges that face each other.
		t.TopToolBarPanelStyle.BackColor = C1WebColorConverter.ParseHtmlColor( topPanelBackColor );
		t.TopToolBarPanelStyle.BorderDetailed.BorderBottomColor = C1WebColorConverter.ParseHtmlColor( topPanelBorderColor );
		t.TopToolBarPanelStyle.BorderDetailed.BorderBottomWidth = Unit.Pixel( 1 );
		t.TopToolBarPanelStyle.BorderDetailed.BorderBottomStyle = BorderStyle.Solid;

		t.BottomToolBarPanelStyle.BackColor = C1WebColorConverter.ParseHtmlColor( bottomPanelBackColor );
		t.BottomToolBarPanelStyle.BorderDetailed.BorderTopColor = C1WebColorConverter.ParseHtmlColor( bottomPanelBorderColor );
		t.BottomToolBarPanelStyle.BorderDetailed.BorderTopWidth = Unit.Pixel( 1 );
		t.BottomToolBarPanelStyle.BorderDetailed.BorderTopStyle = BorderStyle.Solid;

		t.ToolBarItemStyle.Cursor = CursorStyleEnum.Default;
		t.ToolBarItemHotStyle.Cursor = CursorStyleEnum.Default;
		t.ToolBarItemPressedStyle.Cursor = CursorStyleEnum.Default;
		t.ToolBarItemDisabledStyle.Cursor = CursorStyleEnum.Default;

		// Every preset call passes the same value for pathSelectorBackColor and
		// pathSelectorBorderColor, so the 1px border matches the fill. The path selector alone
		// uses a fixed 10pt Courier New font.
		t.PathSelectorStyle.BorderColor = C1WebColorConverter.ParseHtmlColor( pathSelectorBorderColor );
		t.PathSelectorStyle.BorderStyle = BorderStyle.Solid;
		t.PathSelectorStyle.BorderWidth = Unit.Pixel(1);
		t.PathSelectorStyle.BackColor = C1WebColorConverter.ParseHtmlColor( pathSelectorBackColor );
		t.PathSelectorStyle.Font.Name = "Courier New";
		t.PathSelectorStyle.Font.Size = FontUnit.Point(10);

		// The outer Style gets its border style and width here. Its color is set later from
		// topPanelBorderColor.
		t.Style.BorderStyle = BorderStyle.Solid;
		t.Style.BorderWidth = Unit.Pixel(1);

		// Drop-down dialogs use a font list that falls back from Tahoma to generic sans-serif at
		// 11px. The spell-checker text and button styles below use the same list and size.
		t.DropDownDialogStyle.BorderStyle = BorderStyle.Solid;
		t.DropDownDialogStyle.BorderWidth = Unit.Pixel(1);
		t.DropDownDialogStyle.BorderColor = C1WebColorConverter.ParseHtmlColor( dropDownBorderColor );
		t.DropDownDialogStyle.BackColor = C1WebColorConverter.ParseHtmlColor( dropDownBackColor );
		t.DropDownDialogStyle.Font.Names = new string[]{ "Tahoma", "Verdana", "Arial", "Helvetica", "sans-serif"};
		t.DropDownDialogStyle.Font.Size = FontUnit.Parse("11px");

		// The outer border reuses topPanelBorderColor and the toolbar back color reuses
		// topPanelBackColor, so the toolbar and the top panel share one fill color.
		t.Style.BorderColor = C1WebColorConverter.ParseHtmlColor( topPanelBorderColor );
		t.ToolBarStyle.BackColor = C1WebColorConverter.ParseHtmlColor( topPanelBackColor );

		// Normal and disabled item borders are drawn in the toolbar's back color. The reserved 1px
		// border therefore blends in until an item turns hot, pressed or selected and takes its
		// own border color.
		t.ToolBarItemStyle.BorderColor = C1WebColorConverter.ParseHtmlColor( topPanelBackColor );
		t.ToolBarItemDisabledStyle.BorderColor = C1WebColorConverter.ParseHtmlColor( topPanelBackColor );

		// Each spell-checker text, input and button style gets the same font list and 11px size.
		// The four button styles are also centered horizontally and vertically.
		t.SpellCheckerTheme.TextElementsStyle.Font.Names = new string[]{ "Tahoma", "Verdana", "Arial", "Helvetica", "sans-serif" };
		t.SpellCheckerTheme.TextElementsStyle.Font.Size = FontUnit.Parse("11px");
		t.SpellCheckerTheme.TextInputElementsStyle.Font.Names = new string[]{ "Tahoma", "Verdana", "Arial", "Helvetica", "sans-serif" };
		t.SpellCheckerTheme.TextInputElementsStyle.Font.Size = FontUnit.Parse("11px");
		t.SpellCheckerTheme.ButtonsStyle.Font.Names = new string[]{ "Tahoma", "Verdana", "Arial", "Helvetica", "sans-serif" };
		t.SpellCheckerTheme.ButtonsStyle.Font.Size = FontUnit.Parse("11px");
		t.SpellCheckerTheme.ButtonsStyle.HorizontalAlign = HorizontalAlign.Center;
		t.SpellCheckerTheme.ButtonsStyle.VerticalAlign = VerticalAlign.Middle;
		t.SpellCheckerTheme.ButtonsHotStyle.Font.Names = new string[]{ "Tahoma", "Verdana", "Arial", "Helvetica", "sans-serif" };
		t.SpellCheckerTheme.ButtonsHotStyle.Font.Size = FontUnit.Parse("11px");
		t.SpellCheckerTheme.ButtonsHotStyle.HorizontalAlign = HorizontalAlign.Center;
		t.SpellCheckerTheme.ButtonsHotStyle.VerticalAlign = VerticalAlign.Middle;
		t.SpellCheckerTheme.ButtonsPressedStyle.Font.Names = new string[]{ "Tahoma", "Verdana", "Arial", "Helvetica", "sans-serif" };
		t.SpellCheckerTheme.ButtonsPressedStyle.Font.Size = FontUnit.Parse("11px");
		t.SpellCheckerTheme.ButtonsPressedStyle.HorizontalAlign = HorizontalAlign.Center;
		t.SpellCheckerTheme.ButtonsPressedStyle.VerticalAlign = VerticalAlign.Middle;
		t.SpellCheckerTheme.ButtonsDisabledStyle.Font.Names = new string[]{ "Tahoma", "Verdana", "Arial", "Helvetica", "sans-serif" };
		t.SpellCheckerTheme.ButtonsDisabledStyle.Font.Size = FontUnit.Parse("11px");
		t.SpellCheckerTheme.ButtonsDisabledStyle.HorizontalAlign = HorizontalAlign.Center;
		t.SpellCheckerTheme.ButtonsDisabledStyle.VerticalAlign = VerticalAlign.Middle;
		t.SpellCheckerTheme.ButtonsDisabledStyle.Transparent = 50;

		// Normal and disabled buttons share buttonImg, while hot and pressed buttons share
		// buttonImgHot. Disabled buttons therefore differ from normal ones only by the Transparent
		// = 50 set above.
		t.SpellCheckerTheme.ButtonsStyle.BackgroundImage = buttonImg;
		t.SpellCheckerTheme.ButtonsHotStyle.BackgroundImage = buttonImgHot;
		t.SpellCheckerTheme.ButtonsPressedStyle.BackgroundImage = buttonImgHot;
		t.SpellCheckerTheme.ButtonsDisabledStyle.BackgroundImage = buttonImg;

		t.SpellCheckerTheme.ButtonsStyle.Cursor = CursorStyleEnum.Default;
		t.SpellCheckerTheme.ButtonsHotStyle.Cursor = CursorStyleEnum.Default;
		t.SpellCheckerTheme.ButtonsPressedStyle.Cursor = CursorStyleEnum.Default;
		t.SpellCheckerTheme.ButtonsDisabledStyle.Cursor = CursorStyleEnum.Default;

		// The factory's existing DialogTheme object is kept and filled through CopyFrom from the
		// ThemeFactory theme, rather than being replaced by reference.
		t.SpellCheckerTheme.DialogTheme.CopyFrom( dialogTheme );
	}

	/// <summary>
	/// Sets an 11px font size on one item style. SetStyles calls it once for each of the five
	/// toolbar item states.
	/// </summary>
	private static void SetSmallFont( ExtendedItemStyle style )
	{
		// An exception while parsing or assigning the size is caught here, so SetStyles goes on to
		// the remaining styles.
		try
		{
			style.Font.Size = FontUnit.Parse("11px");
		}
		catch (Exception ex)
		{
			System.Windows.Forms.MessageBox.Show(ex.Message + "," + ex.StackTrace);
		}
	}
}
