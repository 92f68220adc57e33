#region Using directives

using System;
using System.Drawing;
using System.Windows.Forms;

#endregion

#region Setup usings

#if ASPNET2
using System.Security.Permissions;
#endif

#endregion

namespace C1.Web.C1WebGrid.Design
{
	internal class LinedLabel : Label
	{
		public LinedLabel()
		{
		}
		protected override void OnPaint(PaintEventArgs pe)
		{
			base.OnPaint (pe);	
			int x = ClientRectangle.X;
			int y = 0;
			if ( Text.Length != 0 )
			{
				Size size = Size.Ceiling( pe.Graphics.MeasureString( Text.Replace( "&", "" ), Font ) );
				x += 4 + size.Width;
				y = size.Height/2;
			}
			pe.Graphics.DrawLine(SystemPens.ControlDark, x, y, ClientRectangle.Width, y);
			pe.Graphics.DrawLine(SystemPens.ControlLightLight, x, y + 1, ClientRectangle.Width, y + 1);
		}
	}
}
