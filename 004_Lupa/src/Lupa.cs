    using System;
    using System.Runtime.InteropServices;
    using System.ComponentModel;
    using System.Windows.Forms;
using System.Drawing.Drawing2D;
using System.Drawing;

namespace Lupa
{
    /// <summary>
    /// Only ILupa is exposed to COM clients, because ClassInterfaceType.None generates no class
    /// interface. New public members reach COM only if they are added to ILupa.
    /// </summary>
    [ComVisibleAttribute(true)]
    [ProgId("Lupa.Lupa")]
    [
        GuidAttribute("EDBDBF0E-8DEB-4001-AC70-FA40E956FB77"),
        ClassInterfaceAttribute(ClassInterfaceType.None),
        ComDefaultInterfaceAttribute(typeof(ILupa))
    ]
    public class Lupa : UserControl, ILupa
    {
        #region Código generado por el Diseñador de Windows Forms

        /// <summary>
        /// Variable del diseñador requerida.
        /// </summary>
        private System.ComponentModel.IContainer components;

        private System.Windows.Forms.Timer Refresco;
        private int _nivelZoom;
        private bool _suavizar;

        /// <summary>
        /// Limpiar los recursos que se estén usando.
        /// </summary>
        /// <param name="disposing">true si los recursos administrados se deben eliminar; false en caso contrario, false.</param>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Código generado por el Diseñador de componentes

        /// <summary>
        /// Método necesario para admitir el Diseñador. No se puede modificar
        /// el contenido de este método con el editor de código.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            this.Refresco = new System.Windows.Forms.Timer(this.components);
            this.SuspendLayout();
            // 
            // Refresco
            // 
            this.Refresco.Enabled = true;
            this.Refresco.Tick += new System.EventHandler(this.Refresco_Tick);
            // 
            // Lupa
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.DoubleBuffered = true;
            this.Name = "Lupa";
            this.ResumeLayout(false);

        }

        #endregion

        #endregion

        public Lupa()
        {
            InitializeComponent();
            _nivelZoom = 2;
            _suavizar = true;
        }

        #region Manejadores de eventos

        private void Refresco_Tick(object sender, EventArgs e)
        {
            // Each tick forces OnPaint, which captures the screen again. DoubleBuffered keeps this
            // repaint from flickering.
            this.Invalidate();
        }

        protected override void OnPaint(PaintEventArgs e)
        {
            // Any failure ends this paint silently, and the next tick tries again. One such
            // failure is a zoom of 0 dividing by zero in ObtenerSeccionZoom.
            try
            {
                Graphics grafico = e.Graphics;
                if (_suavizar)
                {
                    grafico.InterpolationMode = InterpolationMode.Default;
                }
                else
                {
                    grafico.InterpolationMode = InterpolationMode.NearestNeighbor;
                }
                // Example: a visible area of 300x200 at zoom 2 gives a destination of 302x202 and
                // a source of 151x101.
                Rectangle recdestino = new Rectangle(0, 0, (int)grafico.VisibleClipBounds.Width + _nivelZoom, (int)grafico.VisibleClipBounds.Height + _nivelZoom);
                Rectangle recFuente = ObtenerSeccionZoom(recdestino, _nivelZoom);
                // A bitmap and a Graphics are created on every paint, so both are disposed, also
                // when the copy or the draw fails.
                using (Bitmap miBitmap = new Bitmap(recFuente.Width, recFuente.Height, grafico))
                using (Graphics otrografico = Graphics.FromImage(miBitmap))
                {
                    otrografico.CopyFromScreen(recFuente.X, recFuente.Y, 0, 0, new Size(recFuente.Width, recFuente.Height));
                    grafico.DrawImage(miBitmap, recdestino);
                }
            }
            catch
            {
            }
        }
        #endregion



        /// <summary>
        /// The source section is centred on the pointer and held inside the virtual screen, whose
        /// left and top are negative when a monitor lies left of or above the primary one.
        /// </summary>
        private Rectangle ObtenerSeccionZoom(Rectangle recdest, int nivelZoom)
        {
            int x = 0;
            int y = 0;
            int recwidth = recdest.Width / nivelZoom;
            int recheight = recdest.Height / nivelZoom;
            Rectangle screen = SystemInformation.VirtualScreen;
            // With the pointer at 0,0, the section stays at the top-left corner.
            if (!Control.MousePosition.IsEmpty)
            {
                x = Control.MousePosition.X - recwidth / 2;
                if (x + recwidth > screen.Right ) 
                { 
                    x = screen.Right - recwidth; 
                }
                // This runs after the right-edge clamp, so a section wider than the screen starts
                // at its left edge. Example: pointer X 10 and width 151 give -65, which is clamped
                // to 0 on a screen that starts at 0.
                if (x < screen.Left)
                {
                    x = screen.Left;
                }
                y = Control.MousePosition.Y - recheight / 2;
                if (y + recheight > screen.Bottom) 
                {
                    y = screen.Bottom - recheight;
                }
                if (y < screen.Top)
                {
                    y = screen.Top;
                }
            }

            return new Rectangle(x, y, recwidth, recheight);
        }

        public int NivelZoom
        {
            get
            {
                return _nivelZoom;
            }
            set
            {
                _nivelZoom = value;
            }
        }

        public bool Suavizar
        {
            get
            {
                return _suavizar;
            }
            set
            {
                _suavizar = value;
            }
        }
    }
}
