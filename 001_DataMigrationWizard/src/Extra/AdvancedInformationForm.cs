/*
 * Shows an exception's details in a read-only text box. It walks the exception and then each
 * InnerException in turn, with an "Inner exception:" heading before every one after the first.
 */
using System;
using System.Drawing;
using System.Text;
using System.Windows.Forms;

namespace Extra
{
	/// <summary>
	/// The technical details of an exception: for it and each inner exception, its type, message
	/// and stack trace.
	/// </summary>
	public class AdvancedInformationForm : Form
	{
		internal readonly TextBox textDetails = new TextBox { Multiline = true, ReadOnly = true, ScrollBars = ScrollBars.Both, WordWrap = false, Dock = DockStyle.Fill };

		public AdvancedInformationForm(Exception ex)
		{
			Text = "Technical Details";
			ClientSize = new Size(640, 400);
			StartPosition = FormStartPosition.CenterParent;
			var close = new Button { Text = "Close", DialogResult = DialogResult.OK, Dock = DockStyle.Bottom };
			Controls.AddRange(new Control[] { textDetails, close });
			// One button is both the accept and the cancel button, so Enter and Esc close the
			// form, and its DialogResult ends a modal showing.
			AcceptButton = CancelButton = close;
			var text = new StringBuilder();
			for (Exception e = ex; e != null; e = e.InnerException)
			{
				if (e != ex) text.AppendLine().AppendLine("Inner exception:");
				text.AppendLine("Type: " + e.GetType().FullName);
				text.AppendLine("Message: " + e.Message);
				text.AppendLine("Stack trace:").AppendLine(e.StackTrace);
			}
			textDetails.Text = text.ToString();
		}
	}
}
