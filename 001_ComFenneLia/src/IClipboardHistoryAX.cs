using System.Runtime.InteropServices;

namespace Com.FenneLia
{
	public delegate void ClipboardChangedHandler(int currentNumberOfItems,
	                                             string shortenedConcatString);

	// Interface for the exported ActiveX class. This interface defines all the
	// methods that can be invoked from scripts
	[Guid("C9FF5E54-388B-3AA9-9CBB-AD900AFE5CBF")]
	[InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
	public interface IClipboardHistoryAX
	{
		/// <summary>
		/// Script-visible methods; the order and signatures form the IDispatch contract callers
		/// rely on.
		/// </summary>
		string CheckExistence();

		void Initialize(string workingDirectory);

		void Close();

		void SetCharsPerItem(int charsPerItem);

		void ItemClicked(int itemId);
		
		void SendStringToClipboard(string text);

		void ClearClipboard();
	}

	// Event interface all handlers must implement in some way
	// We append OnEvent after the event name
	// handlers must implement these methods
	[InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
	[Guid("96535B0C-62B5-4ad9-B2E6-31AD042A9F87")]
	public interface IClipboardHistoryAXEvents
	{
		/// <summary>
		/// DispId 1 is the identifier script handlers are bound to; keep it stable.
		/// </summary>
		[DispId(1)]
		void OnClipboardChanged(int currentNumberOfItems,
		                        string shortenedConcatString);
	}
}
