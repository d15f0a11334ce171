/*
 * Checks the clipboard history end to end. Each test gets a fresh temporary folder, an emptied
 * clipboard and a new control whose change event stores the last count and label string. Clipboard
 * notices arrive as window messages on the test thread, so Pump runs the message loop until a
 * condition holds or time runs out, and Copy waits for the copied text to reach the top label.
 * Further classes check the queue's order and capacity and the items' labels and equality.
 */
using System;
using System.Diagnostics;
using System.IO;
using System.Threading;
using System.Windows.Forms;
using Com.FenneLia;
using Com.FenneLia.DataStructures;
using Xunit;

// Drives ClipboardHistoryAX the way the gadget script does; copies reach it through the clipboard
// chain of the user32 stand-in.
public class ClipboardHistoryAXTests : IDisposable
{
	private readonly string folder = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName());
	private ClipboardHistoryAX history;
	/// <summary>
	/// -1 marks that no change event has arrived yet.
	/// </summary>
	private int count = -1;
	private string concat;

	public ClipboardHistoryAXTests()
	{
		Directory.CreateDirectory(folder);
		// Emptying the clipboard first keeps leftover content out of the history when Initialize
		// joins the chain.
		Clipboard.Clear();
		Start();
	}

	public void Dispose()
	{
		history.Close();
	}

	private void Start()
	{
		history = new ClipboardHistoryAX();
		history.OnClipboardChanged += delegate(int c, string s) { count = c; concat = s; };
		history.Initialize(folder);
		// Gives the messages from joining the chain time to be handled before the test starts.
		Pump(delegate { return false; }, 300);
	}

	private string[] Labels()
	{
		return concat.Split(new string[] { "_x_PAP_DC60B718_x_" }, StringSplitOptions.RemoveEmptyEntries);
	}

	private static void Pump(Func<bool> done, int milliseconds)
	{
		Stopwatch watch = Stopwatch.StartNew();
		while (!done() && watch.ElapsedMilliseconds < milliseconds)
		{
			Application.DoEvents();
			Thread.Sleep(10);
		}
	}

	private void WaitForTop(string text)
	{
		// count > 0 keeps Labels from indexing an empty list; the assert after the wait turns a
		// timeout into a failure that shows the top label.
		Pump(delegate { return count > 0 && Labels()[0] == text; }, 5000);
		Assert.Equal(text, Labels()[0]);
	}

	private void Copy(string text)
	{
		Clipboard.SetText(text);
		WaitForTop(text);
	}

	[Fact]
	public void CopiesLandNewestFirstAndRaiseTheEvent()
	{
		Copy("first");
		Copy("second");
		Assert.Equal(2, count);
		Assert.Equal(new[] { "second", "first" }, Labels());
	}

	[Fact]
	public void RecopiedTextJumpsToTheTop()
	{
		Copy("a");
		Copy("b");
		Copy("a");
		// A repeated copy moves its entry to the top instead of adding a second one.
		Assert.Equal(new[] { "a", "b" }, Labels());
	}

	[Fact]
	public void ItemClickedPutsTheEntryBackOnTheClipboardAndOnTop()
	{
		Copy("older");
		Copy("newer");
		history.ItemClicked(1);
		Assert.Equal(new[] { "older", "newer" }, Labels());
		Assert.Equal("older", Clipboard.GetText());
	}

	[Fact]
	public void SendStringToClipboardIsRecorded()
	{
		history.SendStringToClipboard("sent");
		WaitForTop("sent");
		Assert.Equal("sent", Clipboard.GetText());
	}

	[Fact]
	public void ClearClipboardEmptiesClipboardAndHistory()
	{
		Copy("gone");
		history.ClearClipboard();
		// Gives the notice from clearing time to arrive, so the test sees that it adds nothing.
		Pump(delegate { return false; }, 300);
		Assert.Equal(0, count);
		Assert.False(Clipboard.ContainsText());
	}

	[Fact]
	public void SetCharsPerItemShortensTheLabels()
	{
		Copy("abcdefghij");
		history.SetCharsPerItem(6);
		// Six characters leave three of the text and three dots.
		Assert.Equal("abc...", Labels()[0]);
	}

	[Fact]
	public void CloseThenInitializeBringsTheHistoryBack()
	{
		Copy("kept");
		history.Close();
		// Reset so the count seen comes from the new instance; Dispose later closes that one.
		count = -1;
		Start();
		Assert.Equal(new[] { "kept" }, Labels());
	}

	[Fact]
	public void CheckExistenceTellsTheVersion()
	{
		Assert.Equal(typeof(ClipboardHistoryAX).Assembly.GetName().Version.ToString(), history.CheckExistence());
	}
}

public class ReversedFixedQueueWithJumpingTests
{
	[Fact]
	public void AtCapacityTheOldestIsDropped()
	{
		ReversedFixedQueueWithJumping queue = new ReversedFixedQueueWithJumping(2);
		queue.Enqueue("a");
		queue.Enqueue("b");
		queue.Enqueue("c");
		// At capacity 2 the third Enqueue drops "a", the oldest.
		Assert.Equal(new[] { "c", "b" }, queue.StringArray);
	}

	[Fact]
	public void DequeueThrowsAndJumpToPeekOfTheNewestReturnsNull()
	{
		ReversedFixedQueueWithJumping queue = new ReversedFixedQueueWithJumping(3);
		queue.Enqueue("a");
		queue.Enqueue("b");
		Assert.Throws<Exception>(delegate { queue.Dequeue(); });
		Assert.Null(queue.JumpToPeek(0));
		Assert.Equal("a", queue.JumpToPeek(1));
		Assert.Equal(new[] { "a", "b" }, queue.StringArray);
	}
}

public class ClipboardHistoryItemTests
{
	[Fact]
	public void LabelsShowEmptyAndBlankTextAndSwapAngleBrackets()
	{
		Assert.Equal("{empty string}", new ClipboardHistoryItem("", DataFormats.Text).ToString());
		Assert.Equal("{non-visible}", new ClipboardHistoryItem(" \t\n", DataFormats.Text).ToString());
		Assert.Equal("‹b› x", new ClipboardHistoryItem("  <b> x", DataFormats.Text).ToString());
	}

	[Fact]
	public void TextItemsEqualByContentWithinOneFormatOnly()
	{
		ClipboardHistoryItem unformatted = new ClipboardHistoryItem("a", null);
		Assert.True(new ClipboardHistoryItem("a", DataFormats.UnicodeText).Equals(new ClipboardHistoryItem("a", DataFormats.UnicodeText)));
		Assert.False(new ClipboardHistoryItem("a", DataFormats.UnicodeText).Equals(new ClipboardHistoryItem("a", DataFormats.Text)));
		// An item whose format is null is not equal even to itself.
		Assert.False(unformatted.Equals(unformatted));
	}
}
