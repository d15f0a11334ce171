/*
 * Sets paths on the control without launching any screensaver. An empty path hides it, a recorded
 * preview that has already ended does not change that, and a .scr file in the temporary folder is
 * rejected with an exception.
 */
using System;
using System.Diagnostics;
using System.IO;
using System.Reflection;
using ScreenSaverGadget;
using Xunit;

// The paths that run without Windows' system folder.
public class ScreenSaverGadgetTests
{
    [Fact]
    public void AnEmptyPathHidesTheControl()
    {
        using (ScreenSaver_SidebarGadgetControl control = new ScreenSaver_SidebarGadgetControl())
        {
            control.ScreensaverPath = "";
            Assert.False(control.Visible);
        }
    }

    [Fact]
    public void APreviewThatHasExitedAlreadyIsLeftBehind()
    {
        using (ScreenSaver_SidebarGadgetControl control = new ScreenSaver_SidebarGadgetControl())
        {
            // No screensaver can start here, so a short process stands in for a preview that closed.
            Process preview = Process.Start(new ProcessStartInfo("true") { UseShellExecute = false });
            preview.WaitForExit();
            // Reflection puts the finished process into the private screenSaverProc field before
            // the path is set.
            typeof(ScreenSaver_SidebarGadgetControl).GetField("screenSaverProc", BindingFlags.NonPublic | BindingFlags.Instance)
                .SetValue(control, preview);
            control.ScreensaverPath = "";
            Assert.False(control.Visible);
        }
    }

    [Fact]
    public void APathOutsideTheSystemFolderIsRefused()
    {
        string path = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName() + ".scr");
        // An empty file is enough for the path to exist, so the test turns on the folder alone.
        File.WriteAllText(path, "");
        using (ScreenSaver_SidebarGadgetControl control = new ScreenSaver_SidebarGadgetControl())
        {
            Exception refused = Assert.Throws<Exception>(delegate { control.ScreensaverPath = path; });
            // The expected message joins the text and the path with no space between.
            Assert.Equal("Could not launch screensaver:" + path, refused.Message);
        }
    }
}
