using System;
using System.Windows.Forms;
using ScreenSaverGadget;

// Plays the gadget's part: a window holding the control. It lists the screensavers of the system
// folder and previews the path given on the command line, or else the first listed, printing any
// error.
static class Program
{
    [STAThread]
    static void Main(string[] args)
    {
        ScreenSaver_SidebarGadgetControl control = new ScreenSaver_SidebarGadgetControl();
        control.Dock = DockStyle.Fill;
        Form form = new Form();
        form.Text = "Screensaver preview";
        form.Controls.Add(control);
        form.Shown += delegate
        {
            ScreenSaverPathCollection paths = null;
            try
            {
                paths = new ScreenSaverPathCollection();
                for (int i = 0; i < paths.Count; i++)
                {
                    Console.WriteLine(paths.GetAt(i));
                }
            }
            catch (Exception e)
            {
                Print(e);
            }
            try
            {
                control.ScreensaverPath = args.Length > 0 ? args[0] : (paths != null && paths.Count > 0 ? paths.GetAt(0) : "");
            }
            catch (Exception e)
            {
                Print(e);
            }
        };
        Application.Run(form);
    }

    static void Print(Exception e)
    {
        Console.WriteLine(e.Message + (e.InnerException != null ? " (" + e.InnerException.Message + ")" : ""));
    }
}
