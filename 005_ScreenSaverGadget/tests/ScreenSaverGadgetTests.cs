using System;
using System.IO;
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
    public void APathOutsideTheSystemFolderIsRefused()
    {
        string path = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName() + ".scr");
        File.WriteAllText(path, "");
        using (ScreenSaver_SidebarGadgetControl control = new ScreenSaver_SidebarGadgetControl())
        {
            Exception refused = Assert.Throws<Exception>(delegate { control.ScreensaverPath = path; });
            Assert.Equal("Could not launch screensaver:" + path, refused.Message);
        }
    }
}
