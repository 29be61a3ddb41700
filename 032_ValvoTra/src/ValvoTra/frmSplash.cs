/*
 * Runs as a minimized window kept out of the taskbar: its timer starts enabled as soon as
 * InitializeComponent creates it. The first tick stops the timer, hides the form, calls
 * GlobalFile.Main synchronously and then closes the form. If Main throws, the exception message
 * appears in a message box and the form is closed all the same.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Runtime.CompilerServices;
using System.Windows.Forms;
using Microsoft.VisualBasic.CompilerServices;

namespace ValvoTra
{
    [DesignerGenerated()]
    public partial class frmSplash : Form
    {
        private IContainer components;
        [AccessedThroughProperty("Timer1")]
        private Timer _Timer1;

        internal virtual Timer Timer1
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _Timer1;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                // Moving the handler from the old timer to the new one keeps Timer1_Tick attached
                // exactly once, to whichever timer the property currently holds.
                EventHandler handler = this.Timer1_Tick;
                if (_Timer1 != null)
                {
                    _Timer1.Tick -= handler;
                }

                _Timer1 = value;
                if (_Timer1 != null)
                {
                    _Timer1.Tick += handler;
                }
            }
        }

        public frmSplash()
        {
            InitializeComponent();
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
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(frmSplash));
            this.Timer1 = new Timer(this.components);
            this.SuspendLayout();
            // 
            // Timer1
            // 
            this.Timer1.Enabled = true;
            // 
            // frmSplash
            // 
            this.AutoScaleDimensions = new SizeF(6f, 13f);
            this.AutoScaleMode = AutoScaleMode.Font;
            this.ClientSize = new Size(228, 35);
            this.ControlBox = false;
            this.Icon = ((Icon)(resources.GetObject("$this.Icon")));
            this.Name = "frmSplash";
            this.ShowInTaskbar = false;
            this.Text = "please wait.....";
            this.WindowState = FormWindowState.Minimized;
            this.ResumeLayout(false);

        }

        private void Timer1_Tick(object sender, EventArgs e)
        {
            try
            {
                // Stopping the timer first keeps later ticks from calling Main again while it is
                // still running or while its message box is open.
                _Timer1.Enabled = false;
                this.Visible = false;
                GlobalFile.Main();
                this.Close();
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message);
                this.Close();
            }
        }
    }
}
