/*
 * Records clipboard changes in a capped, newest-first history by joining the Win32 clipboard
 * viewer chain through a hidden window. Initialize loads the saved history, raises the change
 * event, creates the window and registers it. WndProc then adds each new clipboard content and
 * passes chain messages on. Close leaves the chain and saves the history, using the handle, guard
 * and folder that Initialize set up. Each change is reported through OnClipboardChanged as a count
 * and a joined label string.
 */
using System;
using System.IO;
using System.Reflection;
using System.Runtime.InteropServices;
using System.Runtime.Serialization.Formatters.Binary;
using System.Windows.Forms;
using Com.FenneLia.DataStructures;

namespace Com.FenneLia
{
	// The exported ActiveX class: a viewer in the clipboard chain, through a hidden window of its
	// own, that keeps the history of what is copied.
	[ComVisible(true)]
	[Guid("5B0E2A6C-7D3F-4C1E-9A58-2F64B1C3D7E9")]
	[ProgId("Com.FenneLia.ClipboardHistoryAX")]
	[ClassInterface(ClassInterfaceType.None)]
	[ComSourceInterfaces(typeof(IClipboardHistoryAXEvents))]
	public class ClipboardHistoryAX : NativeWindow, IClipboardHistoryAX
	{
		private const int HISTORY_CAPACITY = 10;
		private const string HISTORY_FILE_NAME = "ClipboardHistory.dat";

		private const int WM_DRAWCLIPBOARD = 0x0308;
		private const int WM_CHANGECBCHAIN = 0x030D;

		[DllImport("user32.dll")]
		private static extern IntPtr SetClipboardViewer(IntPtr hWndNewViewer);

		[DllImport("user32.dll")]
		private static extern bool ChangeClipboardChain(IntPtr hWndRemove, IntPtr hWndNewNext);

		[DllImport("user32.dll")]
		private static extern IntPtr SendMessage(IntPtr hWnd, int Msg, IntPtr wParam, IntPtr lParam);

		private ReversedFixedQueueWithJumping history = new ReversedFixedQueueWithJumping(HISTORY_CAPACITY);
		private ClipboardChainDestroyedGuard guard;
		private IntPtr nextViewer = IntPtr.Zero;
		private string workingDirectory;

		public event ClipboardChangedHandler OnClipboardChanged;

		public string CheckExistence()
		{
			return Assembly.GetExecutingAssembly().GetName().Version.ToString();
		}

		public void Initialize(string workingDirectory)
		{
			this.workingDirectory = workingDirectory;
			string file = Path.Combine(workingDirectory, HISTORY_FILE_NAME);
			if (File.Exists(file))
			{
				using (FileStream stream = File.OpenRead(file))
				{
					this.history = (ReversedFixedQueueWithJumping)new BinaryFormatter().Deserialize(stream);
				}
			}
			this.RaiseClipboardChanged();

			CreateParams hiddenWindow = new CreateParams();
			hiddenWindow.Caption = "ClipboardHistoryAX";
			this.CreateHandle(hiddenWindow);
			// SetClipboardViewer returns the window that was first in the chain, which becomes
			// this window's next viewer; zero means there is none.
			this.nextViewer = SetClipboardViewer(this.Handle);
			this.guard = new ClipboardChainDestroyedGuard();
			this.guard.OnClipboardChainDestroyedBug += new ClipboardChainDestroyedGuardDelegate(this.RejoinClipboardChain);
		}

		public void Close()
		{
			this.guard.OnClipboardChainDestroyedBug -= new ClipboardChainDestroyedGuardDelegate(this.RejoinClipboardChain);
			// Passing nextViewer links the windows on either side, so the chain stays whole after
			// this window leaves.
			ChangeClipboardChain(this.Handle, this.nextViewer);
			using (FileStream stream = File.Create(Path.Combine(this.workingDirectory, HISTORY_FILE_NAME)))
			{
				new BinaryFormatter().Serialize(stream, this.history);
			}
		}

		public void SetCharsPerItem(int charsPerItem)
		{
			// Example: at 6, "abcdefghij" is labelled "abc...".
			this.history.MaxLengthOfShortenedString = charsPerItem;
			this.RaiseClipboardChanged();
		}

		public void ItemClicked(int itemId)
		{
			// JumpToPeek leaves the newest entry (0) where it is, so the clicked entry is on top.
			this.history.JumpToPeek(itemId);
			ClipboardHistoryItem item = (ClipboardHistoryItem)this.history.Peek();
			Clipboard.SetData(item.DataFormat, item.Data);
			this.RaiseClipboardChanged();
		}

		public void SendStringToClipboard(string text)
		{
			// The history is not touched here; the text is recorded when the resulting clipboard
			// change reaches WndProc.
			Clipboard.SetText(text);
		}

		public void ClearClipboard()
		{
			Clipboard.Clear();
			this.history.Clear();
			// A cleared clipboard offers no formats, so its change notice records nothing and the
			// history stays empty.
			this.RaiseClipboardChanged();
		}

		private void RaiseClipboardChanged()
		{
			if (this.OnClipboardChanged != null)
			{
				this.OnClipboardChanged(this.history.Count, this.history.ShortenedConcatString);
			}
		}

		private void RejoinClipboardChain()
		{
			ChangeClipboardChain(this.Handle, this.nextViewer);
			this.nextViewer = SetClipboardViewer(this.Handle);
		}

		private void AddClipboardContent()
		{
			IDataObject data = Clipboard.GetDataObject();
			string[] formats = data == null ? new string[0] : data.GetFormats();
			// A null data object, or one with no formats, records nothing.
			if (formats.Length == 0)
			{
				return;
			}
			// Text is preferred: UnicodeText, then Text, else the first format listed. A copy
			// offering both text formats is stored as UnicodeText.
			string format = formats[0];
			if (data.GetDataPresent(DataFormats.UnicodeText))
			{
				format = DataFormats.UnicodeText;
			}
			else if (data.GetDataPresent(DataFormats.Text))
			{
				format = DataFormats.Text;
			}
			this.history.Enqueue(new ClipboardHistoryItem(data.GetData(format), format));
			this.RaiseClipboardChanged();
		}

		protected override void WndProc(ref Message m)
		{
			switch (m.Msg)
			{
				case WM_DRAWCLIPBOARD:
					this.AddClipboardContent();
					if (this.nextViewer != IntPtr.Zero)
					{
						// WM_DRAWCLIPBOARD must be passed on, or windows later in the chain miss
						// the change.
						SendMessage(this.nextViewer, m.Msg, m.WParam, m.LParam);
					}
					break;
				case WM_CHANGECBCHAIN:
					// wParam is the window leaving the chain and lParam the one after it. If the
					// leaving window is our next viewer, we link to its successor; otherwise the
					// message goes on down the chain.
					if (m.WParam == this.nextViewer)
					{
						this.nextViewer = m.LParam;
					}
					else if (this.nextViewer != IntPtr.Zero)
					{
						SendMessage(this.nextViewer, m.Msg, m.WParam, m.LParam);
					}
					break;
				default:
					base.WndProc(ref m);
					break;
			}
		}
	}
}
