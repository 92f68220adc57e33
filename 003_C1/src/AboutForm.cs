using System;
using System.Drawing;
using System.Windows.Forms;
using C1.Util.Licensing;

/// <summary>
/// About box of a licensed type: its name and version and, when a licence result is given, the
/// licence state; an unlicensed copy shows the days it has been in evaluation.
/// </summary>
internal class AboutForm : Form
{
	internal AboutForm(Type type, LicenseResult result)
	{
		string name = type.Name;
		foreach (C1AboutNameAttribute attr in type.GetCustomAttributes(typeof(C1AboutNameAttribute), false))
		{
			name = attr.AboutName;
		}
		string text = name + Environment.NewLine + "Version " + type.Assembly.GetName().Version;
		if (result != null)
		{
			if (result.IsValid())
				text += Environment.NewLine + "Licensed";
			else if (result.IsRestricted())
				text += Environment.NewLine + "Restricted licence";
			else
				text += Environment.NewLine + string.Format("Evaluation version, day {0}", result.GetUsageDays());
		}

		Label label = new Label();
		label.Text = text;
		label.Dock = DockStyle.Fill;
		label.TextAlign = ContentAlignment.MiddleCenter;
		Button okButton = new Button();
		okButton.Text = "OK";
		okButton.DialogResult = DialogResult.OK;
		okButton.Dock = DockStyle.Bottom;

		this.Text = "About " + name;
		this.ClientSize = new Size(300, 140);
		this.FormBorderStyle = FormBorderStyle.FixedDialog;
		this.StartPosition = FormStartPosition.CenterScreen;
		this.MaximizeBox = false;
		this.MinimizeBox = false;
		this.AcceptButton = okButton;
		this.Controls.Add(label);
		this.Controls.Add(okButton);
	}
}
