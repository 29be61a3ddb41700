using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using Microsoft.VisualBasic.CompilerServices;
using ValvoTra.My;
using ValvoTra.My.Resources;

namespace ValvoTra
{
    [DesignerGenerated()]
    public partial class frmSplashScreen : Form
    {
        private IContainer components;

        public frmSplashScreen()
        {
            this.Load += this.frmSplashScreen_Load;
            this.InitializeComponent();
        }

        // Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
        [System.Diagnostics.DebuggerNonUserCode()]
        protected override void Dispose(bool disposing)
        {
            try
            {
                if (disposing && components != null)
                {
                    components.Dispose();
                }
            }
            finally
            {
                base.Dispose(disposing);
            }
        }

        // Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
        // Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
        // Das Bearbeiten mit dem Code-Editor ist nicht möglich.
        [System.Diagnostics.DebuggerStepThrough()]
        private void InitializeComponent()
        {
            this.SuspendLayout();
            // 
            // frmSplashScreen
            // 
            this.AutoScaleDimensions = new SizeF(6f, 13f);
            this.AutoScaleMode = AutoScaleMode.Font;
            this.ClientSize = new Size(580, 330);
            this.FormBorderStyle = FormBorderStyle.None;
            this.Name = "frmSplashScreen";
            this.ShowIcon = false;
            this.ShowInTaskbar = false;
            this.StartPosition = FormStartPosition.CenterScreen;
            this.Text = "frmSplashScreen";
            this.ResumeLayout(false);
        }

        /// <summary>
        /// Because base is not called here, handlers of the Paint event are never raised either.
        /// </summary>
        protected override void OnPaint(PaintEventArgs e)
        {
        }

        protected override void OnPaintBackground(PaintEventArgs e)
        {
            var font = new Font("Arial", 12F, FontStyle.Bold, GraphicsUnit.Pixel);
            // The image is scaled to the full form size; the two text lines follow at x 25, y 265
            // and 285, in 12-pixel bold Arial.
            e.Graphics.DrawImage(Resources.CALLARO_SplashScreen, new Rectangle(0, 0, this.Width, this.Height));
            e.Graphics.DrawString("V." + MyProject.Application.Info.Version.ToString(), font, Brushes.Black, 25f, 265f);
            e.Graphics.DrawString("Copyright © " + GlobalFile.GetCopyRightYear() + " LANNETEC GmbH", font, Brushes.Black, 25f, 285f);
        }

        private void frmSplashScreen_Load(object sender, EventArgs e)
        {
            // Centers on the primary screen's working area; a 1920 by 1040 area and a 580 by 330
            // form give (670, 355), while an odd difference such as 1341 halves to 670.5, which
            // Math.Round rounds to the even 670.
            this.Location = new Point((int)Math.Round((Screen.PrimaryScreen.WorkingArea.Width - this.Width) / 2d), (int)Math.Round((Screen.PrimaryScreen.WorkingArea.Height - this.Height) / 2d));
        }
    }
}
