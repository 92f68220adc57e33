/*
 * Draws an etched separator after the label's text: a dark line with a light line one pixel below
 * it. The lines run from 4 pixels past the text to the right edge, at half the text height.
 */
using System.Drawing;
using System.Windows.Forms;

/// <summary>
/// Label that draws a separator line after its text.
/// </summary>
internal class LinedLabel : Label
{
	public LinedLabel()
	{
	}

	protected override void OnPaint(PaintEventArgs e)
	{
		base.OnPaint(e);
		int x, y;
		Size textSize;
		Rectangle bounds = this.ClientRectangle;
		x = bounds.X;
		y = 0;
		if (this.Text.Length != 0)
		{
			// The ampersand is removed before measuring, because it is a mnemonic marker and is
			// not drawn. For example, a text 60 pixels wide starts the line at x = 64.
			textSize = Size.Ceiling(e.Graphics.MeasureString(this.Text.Replace("&", ""), this.Font));
			x += 4 + textSize.Width;
			y = textSize.Height / 2;
		}
		e.Graphics.DrawLine(SystemPens.ControlDark, x, y, this.ClientRectangle.Width, y);
		e.Graphics.DrawLine(SystemPens.ControlLightLight, x, y + 1, this.ClientRectangle.Width, y + 1);
	}
}
