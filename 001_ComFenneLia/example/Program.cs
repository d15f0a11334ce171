/*
 * Shows the clipboard history in a small form. The control's change event refills a list box, and
 * the list, text box, number box and buttons call the control's methods. Handlers are attached
 * before Initialize, so the saved history reaches the list at once, and closing the form calls
 * Close.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using Com.FenneLia;

// Plays the gadget script's part: creates the control, shows its history and calls its methods.
static class Program
{
	[STAThread]
	static void Main(string[] args)
	{
		ClipboardHistoryAX history = new ClipboardHistoryAX();
		Form form = new Form();
		form.Text = "Clipboard history " + history.CheckExistence();
		form.ClientSize = new Size(360, 300);
		ListBox entries = new ListBox();
		entries.SetBounds(8, 8, 344, 200);
		TextBox text = new TextBox();
		text.SetBounds(8, 216, 260, 24);
		Button send = new Button();
		send.Text = "Send";
		send.SetBounds(276, 214, 76, 26);
		Label label = new Label();
		label.Text = "Chars per item:";
		label.SetBounds(8, 256, 100, 24);
		NumericUpDown charsPerItem = new NumericUpDown();
		charsPerItem.SetBounds(110, 252, 60, 24);
		charsPerItem.Minimum = 4;
		charsPerItem.Value = 52;
		Button clear = new Button();
		clear.Text = "Clear";
		clear.SetBounds(276, 250, 76, 26);
		form.Controls.AddRange(new Control[] { entries, text, send, label, charsPerItem, clear });

		history.OnClipboardChanged += delegate(int count, string concat)
		{
			entries.Items.Clear();
			// The history arrives as one string of labels joined by a fixed separator, and empty
			// pieces are dropped, so an empty string gives an empty list.
			entries.Items.AddRange(concat.Split(new string[] { "_x_PAP_DC60B718_x_" }, StringSplitOptions.RemoveEmptyEntries));
		};
		// The list keeps the history's newest-first order, so the selected index is the position
		// ItemClicked expects; -1 (nothing selected) is skipped.
		entries.Click += delegate { if (entries.SelectedIndex >= 0) history.ItemClicked(entries.SelectedIndex); };
		send.Click += delegate { history.SendStringToClipboard(text.Text); };
		clear.Click += delegate { history.ClearClipboard(); };
		charsPerItem.ValueChanged += delegate { history.SetCharsPerItem((int)charsPerItem.Value); };
		form.FormClosed += delegate { history.Close(); };

		history.Initialize(args.Length > 0 ? args[0] : Environment.CurrentDirectory);
		Application.Run(form);
	}
}
