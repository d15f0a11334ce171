/*
 * Shows a screensaver preview inside this control: loading the control or setting ScreensaverPath
 * launches the .scr file with "/p" and the control's window handle as arguments. The single
 * running preview is kept in screenSaverProc, which each launch replaces and which Dispose kills.
 * An empty path hides the control. A path outside the system folder, or one without a .scr
 * extension, is rejected.
 */
using System;
using System.Windows.Forms;
using System.Runtime.InteropServices;
using System.Diagnostics;
using System.IO;

namespace ScreenSaverGadget
{
    [Guid("8C1A6E7A-2E38-45b1-A74D-75EA959E0A79")]
    [ComVisible(true)]
    public partial class ScreenSaver_SidebarGadgetControl : UserControl
    {
        public ScreenSaver_SidebarGadgetControl()
        {
            InitializeComponent();
        }

        #region Properties

        public string ScreensaverPath
        {
            get { return screenSaverPath; }
            set
            { 
                // LaunchScreensaver hides the control again when the new value is null or empty.
                this.Visible = true;
                screenSaverPath = value;
                LaunchScreensaver();
            }
        }


        #endregion

        #region Events Methods


        private void ScreenSaver_SidebarGadgetControl_Load(object sender, EventArgs e)
        {
            LaunchScreensaver();
        }


        #endregion

        #region Private Methods

        private void LaunchScreensaver()
        {
            try
            {
                // Only one preview runs at a time; the previous process, unless it has exited
                // already, is killed before the new path is checked.
                if (screenSaverProc != null)
                {
                    if (!screenSaverProc.HasExited)
                    {
                        screenSaverProc.Kill();
                    }
                    screenSaverProc = null;
                }

                if (!string.IsNullOrEmpty(screenSaverPath))
                {
                    this.Visible = true;
                    if (!IsSystemScreensaver(screenSaverPath))
                    {
                        throw new ArgumentException("Not a screensaver in the system folder.");
                    }
                    // The handle is written as a decimal number, so a handle of 1234 gives the
                    // arguments "/p 1234".
                    ProcessStartInfo nfo = new ProcessStartInfo(screenSaverPath, "/p " + this.Handle.ToString());
                    nfo.UseShellExecute = false;
                    screenSaverProc = Process.Start(nfo);
                }
                else
                {
                    this.Visible = false;
                }
            }
            catch (Exception ex)
            {
                // Every failure, including the rejected-path ArgumentException, surfaces as a
                // general Exception that names the path and carries the original as
                // InnerException.
                throw new Exception("Could not launch screensaver:" + screenSaverPath, ex);
            }
        }

        /// <summary>
        /// Both paths are normalized before comparison, so ".." segments that lead back into the
        /// system folder still pass. Only the direct parent is compared, which rejects files in
        /// subfolders. Trailing separators are trimmed to match GetDirectoryName output.
        /// </summary>
        private static bool IsSystemScreensaver(string path)
        {
            string fullPath = Path.GetFullPath(path);
            string systemDir = Path.GetFullPath(Environment.GetFolderPath(Environment.SpecialFolder.System))
                .TrimEnd(Path.DirectorySeparatorChar, Path.AltDirectorySeparatorChar);
            return string.Equals(Path.GetDirectoryName(fullPath), systemDir, StringComparison.OrdinalIgnoreCase)
                && string.Equals(Path.GetExtension(fullPath), ".scr", StringComparison.OrdinalIgnoreCase)
                && File.Exists(fullPath);
        }

        #endregion

        private string screenSaverPath;
        private Process screenSaverProc;

    }
}
