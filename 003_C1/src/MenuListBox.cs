/*
 * Shows menu rows whose drawing is handed to ImageTextItem objects. Each row is the font height
 * plus 8 pixels tall, and the list has a static edge instead of the usual border.
 */
using System.Drawing;
using System.Windows.Forms;

/// <summary>
/// Owner-drawn list box used as the side menu of the property builder.
/// </summary>
internal class MenuListBox : ListBox
{
	private const int WS_EX_STATICEDGE = 0x20000;

	public MenuListBox()
	{
		this.BorderStyle = BorderStyle.None;
		this.BackColor = SystemColors.Control;
		this.DrawMode = DrawMode.OwnerDrawVariable;
	}

	protected override void OnDrawItem(DrawItemEventArgs e)
	{
		// The index is -1 when the list is empty or an empty area is drawn, and indexing Items
		// with it would throw.
		if (e.Index < 0 || e.Index >= this.Items.Count)
		{
			return;
		}
		// Rows that are not ImageTextItem objects are left undrawn.
		ImageTextItem item = this.Items[e.Index] as ImageTextItem;
		if (item != null)
		{
			item.DrawItem(this, e);
		}
	}

	protected override void OnMeasureItem(MeasureItemEventArgs e)
	{
		// The row height is based on the font, not fixed. For example, a letter that measures 13
		// pixels tall gives a row 21 pixels high.
		e.ItemHeight = (int)e.Graphics.MeasureString("X", this.Font).Height + 8;
		e.ItemWidth = this.ClientRectangle.Width;
	}

	protected override CreateParams CreateParams
	{
		get
		{
			CreateParams createParams = base.CreateParams;
			// Because BorderStyle is None, this extended style is what gives the list its thin
			// sunken edge.
			createParams.ExStyle |= WS_EX_STATICEDGE;
			return createParams;
		}
	}
}
