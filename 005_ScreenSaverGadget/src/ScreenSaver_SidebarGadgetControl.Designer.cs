namespace ScreenSaverGadget
{
    partial class ScreenSaver_SidebarGadgetControl
    {
        /// <summary> 
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        /// <summary> 
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            // A running preview is stopped with the control.
            if (disposing && screenSaverProc != null)
            {
                if (!screenSaverProc.HasExited)
                {
                    screenSaverProc.Kill();
                }
                screenSaverProc.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Component Designer generated code

        /// <summary> 
        /// Required method for Designer support - do not modify 
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.SuspendLayout();
            // 
            // ScreenSaver_SidebarGadgetControl
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.AutoValidate = System.Windows.Forms.AutoValidate.Disable;
            this.CausesValidation = false;
            this.DoubleBuffered = true;
            this.Name = "ScreenSaver_SidebarGadgetControl";
            this.Load += new System.EventHandler(this.ScreenSaver_SidebarGadgetControl_Load);
            this.ResumeLayout(false);

        }

        #endregion
    }
}
