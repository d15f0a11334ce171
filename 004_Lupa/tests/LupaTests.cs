/*
 * Checks the Lupa's painting against a known screen. Paint shows a borderless red 40 x 40 square,
 * moves the pointer to its centre, and pumps messages for about half a second so the square is
 * drawn. It then renders a 200 x 200 Lupa into a bitmap.
 */
using System.Collections.Generic;
using System.Drawing;
using System.Threading;
using System.Windows.Forms;
using Xunit;

public class LupaTests
{
    // Paints a 200 x 200 Lupa with the pointer on the middle of a red square of 40 x 40.
    private static Bitmap Paint(int nivelZoom, bool suavizar)
    {
        using (Form square = new Form())
        using (Lupa.Lupa lupa = new Lupa.Lupa())
        {
            Bitmap painted = new Bitmap(200, 200);
            square.FormBorderStyle = FormBorderStyle.None;
            square.StartPosition = FormStartPosition.Manual;
            square.BackColor = Color.Red;
            square.Bounds = new Rectangle(900, 700, 40, 40);
            square.Show();
            Cursor.Position = new Point(920, 720);
            for (int i = 0; i < 50; i++)
            {
                Application.DoEvents();
                Thread.Sleep(10);
            }

            lupa.Size = painted.Size;
            lupa.NivelZoom = nivelZoom;
            lupa.Suavizar = suavizar;
            lupa.DrawToBitmap(painted, new Rectangle(Point.Empty, painted.Size));
            return painted;
        }
    }

    private static bool IsRed(Bitmap painted, int x, int y)
    {
        return painted.GetPixel(x, y).ToArgb() == Color.Red.ToArgb();
    }

    [Theory]
    [InlineData(8, true)]
    [InlineData(1, false)]
    public void PaintsTheScreenAroundThePointerMagnified(int nivelZoom, bool cornersRed)
    {
        // At zoom 8 the 200-pixel view covers 25 screen pixels, all inside the square, so the
        // corners are red. At zoom 1 it covers 200, and a corner 95 pixels from the centre lies
        // outside the square's 20-pixel half-width.
        using (Bitmap painted = Paint(nivelZoom, false))
        {
            Assert.True(IsRed(painted, 100, 100));
            Assert.Equal(cornersRed, IsRed(painted, 5, 5));
            Assert.Equal(cornersRed, IsRed(painted, 194, 194));
        }
    }

    [Fact]
    public void SuavizarBlendsTheEdgesThatStaySharpWithoutIt()
    {
        foreach (bool suavizar in new[] { false, true })
        {
            using (Bitmap painted = Paint(3, suavizar))
            {
                HashSet<int> colours = new HashSet<int>();
                for (int x = 0; x < 200; x++)
                {
                    colours.Add(painted.GetPixel(x, 100).ToArgb());
                }
                // At zoom 3 the square is 120 pixels wide, so row 100 crosses both edges.
                // Unsmoothed, the test expects only red and one other colour; smoothed, it expects
                // blended ones as well.
                Assert.Equal(suavizar, colours.Count > 2);
            }
        }
    }
}
