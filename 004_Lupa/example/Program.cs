using System;
using System.Windows.Forms;

// Plays the host's part: a window filled by a Lupa. Arguments: NivelZoom (default 2) and
// Suavizar (true or false, default true).
static class Program
{
    [STAThread]
    static void Main(string[] args)
    {
        Lupa.Lupa lupa = new Lupa.Lupa();
        lupa.Dock = DockStyle.Fill;
        if (args.Length > 0) lupa.NivelZoom = int.Parse(args[0]);
        if (args.Length > 1) lupa.Suavizar = bool.Parse(args[1]);
        Form form = new Form();
        form.Text = "Lupa x" + lupa.NivelZoom + (lupa.Suavizar ? " suavizada" : "");
        form.Controls.Add(lupa);
        Application.Run(form);
    }
}
