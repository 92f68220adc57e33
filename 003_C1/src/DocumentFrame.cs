/// <summary>
/// Web control that, outside design mode, writes a hidden iframe with id IdPrefix + "_iframedoc"
/// and a blank source, then a hidden textarea with id IdPrefix + "_textarea". In design mode it
/// writes nothing. IdPrefix is stored in ViewState.
/// </summary>
internal class DocumentFrame : System.Web.UI.WebControls.WebControl
{
	internal DocumentFrame(string idPrefix)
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
		if (!this.DesignMode)
		{
			writer.Write
				(
				  "<iframe id=\"" + this.IdPrefix + "_iframedoc\" " +
				  "src=\"about:blank\" frameBorder=\"0\" style=\"display: none;\"" +
				  "></iframe>"
				  );
		}
		if (!this.DesignMode)
		{
			writer.Write
				(
				  "<textarea id=\"" + this.IdPrefix + "_textarea\"" +
				  " style=\"display: none;\"></textarea>"
				  );
		}
	}
}
