/// <summary>
/// Web control that renders a fixed 250-pixel-wide HTML table with the id IdPrefix +
/// "_PropertiesEditor". The prefix, stored in ViewState under "IDPrefix", is the only value the
/// control supplies. A "General" header row leads five rows for align, bgcolor, link, text and
/// vlink. A "CSS/Accessibility" header row leads three rows for class, id and title. Each row holds
/// a label cell, a 1px divider cell and an empty text input. Input names run textfield8 down to
/// textfield4 in the first section, then textfield, textfield2 and textfield3. It renders in design
/// mode too.
/// </summary>
internal class PropertiesEditor : System.Web.UI.WebControls.WebControl
{
	internal PropertiesEditor(string idPrefix)
	{
		this.IdPrefix = idPrefix;
	}

	internal string IdPrefix
	{
		get { return (string)this.ViewState["IDPrefix"]; }
		set { this.ViewState["IDPrefix"] = value; }
	}

	protected override void Render(System.Web.UI.HtmlTextWriter writer)
	{
		writer.Write
			(
			  "<table width=\"250\" id=\"" + this.IdPrefix + "_PropertiesEditor\" " +
			  "border=\"0\" cellpadding=\"0\" cellspacing=\"0\" style=\"border:solid" +
			  " #999999 1px; font-family:Verdana, Arial, Helvetica, sans-serif;fo" +
			  "nt-size:10px;\"> " +
			  "  <tr> " +
			  "    <td style=\"width:95px;\" bgcolor=\"#CCCCCC\">General</td> " +
			  "    <td  style=\"width:1px;background-color:#333333;\" bgcolor=\"#CCCCCC\">&nbsp;</td> " +
			  "    <td style=\"width:100px;\"bgcolor=\"#CCCCCC\">&nbsp;</td> " +
			  "  </tr> " +
			  "  <tr> " +
			  "    <td style=\"border-top:solid #999999 1px;\">align</td> " +
			  "    <td style=\"background-color:#333333;\">&nbsp;</td> " +
			  "    <td style=\"border-top:solid #999999 1px;\"><input style=\"width:100%;" +
			  "border-style:none;font-family:Verdana, Arial, Helvetica, sans-serif;font-size:10px;\"" +
			  " type=\"text\" name=\"textfield8\" /></td> " +
			  "  </tr> " +
			  "  <tr> " +
			  "    <td style=\"border-top:solid #999999 1px;\">bgcolor</td> " +
			  "    <td style=\"background-color:#333333;\">&nbsp;</td> " +
			  "    <td style=\"border-top:solid #999999 1px;\"><input style=\"width:100%;" +
			  "border-style:none;font-family:Verdana, Arial, Helvetica, sans-serif;font-size:10px;\"" +
			  " type=\"text\" name=\"textfield7\" /></td> " +
			  "  </tr> " +
			  "  <tr> " +
			  "    <td style=\"border-top:solid #999999 1px;\">link</td> " +
			  "    <td style=\"background-color:#333333;\">&nbsp;</td> " +
			  "    <td style=\"border-top:solid #999999 1px;\"><input style=\"width:100%;" +
			  "border-style:none;font-family:Verdana, Arial, Helvetica, sans-serif;font-size:10px;\"" +
			  " type=\"text\" name=\"textfield6\" /></td> " +
			  "  </tr> " +
			  "  <tr> " +
			  "    <td style=\"border-top:solid #999999 1px;\">text</td> " +
			  "    <td style=\"background-color:#333333;\">&nbsp;</td> " +
			  "    <td style=\"border-top:solid #999999 1px;\"><input style=\"width:100%;" +
			  "border-style:none;font-family:Verdana, Arial, Helvetica, sans-serif;font-size:10px;\"" +
			  " type=\"text\" name=\"textfield5\" /></td> " +
			  "  </tr> " +
			  "  <tr> " +
			  "    <td style=\"border-top:solid #999999 1px;\">vlink</td> " +
			  "    <td style=\"background-color:#333333;\">&nbsp;</td> " +
			  "    <td style=\"border-top:solid #999999 1px;\"><input style=\"width:100%;" +
			  "border-style:none;font-family:Verdana, Arial, Helvetica, sans-serif;font-size:10px;\"" +
			  " type=\"text\" name=\"textfield4\" /></td> " +
			  "  </tr> " +
			  "  <tr> " +
			  "    <td bgcolor=\"#CCCCCC\" style=\"border-top:solid #999999 1px;\">CSS" +
			  "/Accessibility</td> " +
			  "    <td style=\"background-color:#333333;\" bgcolor=\"#CCCCCC\">&nbsp;</td> " +
			  "    <td bgcolor=\"#CCCCCC\" style=\"border-top:solid #999999 1px;\">&n" +
			  "bsp;</td> " +
			  "  </tr> " +
			  "  <tr> " +
			  "    <td style=\"border-top:solid #999999 1px;\">class</td> " +
			  "    <td style=\"background-color:#333333;\">&nbsp;</td> " +
			  "    <td style=\"border-top:solid #999999 1px;\"><input style=\"width:100%;" +
			  "border-style:none;font-family:Verdana, Arial, Helvetica, sans-serif;font-size:10px;\"" +
			  " type=\"text\" name=\"textfield\" /></td> " +
			  "  </tr> " +
			  "  <tr> " +
			  "    <td style=\"border-top:solid #999999 1px;\">id</td> " +
			  "    <td style=\"background-color:#333333;\">&nbsp;</td> " +
			  "    <td style=\"border-top:solid #999999 1px;\"><input style=\"width:100%;" +
			  "border-style:none;font-family:Verdana, Arial, Helvetica, sans-serif;font-size:10px;\"" +
			  " type=\"text\" name=\"textfield2\" /></td> " +
			  "  </tr> " +
			  "  <tr> " +
			  "    <td style=\"border-top:solid #999999 1px;\">title</td> " +
			  "    <td style=\"background-color:#333333;\">&nbsp;</td> " +
			  "    <td style=\"border-top:solid #999999 1px;\"><input style=\"width:100%;" +
			  "border-style:none;font-family:Verdana, Arial, Helvetica, sans-serif;font-size:10px;\"" +
			  " type=\"text\" name=\"textfield3\" /></td> " +
			  "  </tr> " +
			  "</table>"
			  );
	}
}
