/*
 * Resizable tool window that shows text in a RichTextBox filling its client area, with the title
 * given to the constructor. It restores the saved window state on Load, saves it when closing, and
 * closes when Escape is released.
 */
using System;
using System.Windows.Forms;
using System.ComponentModel;
using System.Diagnostics;
using System.Drawing;

namespace ValvoTra
{
    [global::Microsoft.VisualBasic.CompilerServices.DesignerGenerated()]
    public class frmHinweise : System.Windows.Forms.Form
    {
        // Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
        [DebuggerNonUserCode()]
        protected override void Dispose(bool disposing)
        {
            // The try/finally makes base.Dispose run even if disposing the component container
            // throws.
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

        // Wird vom Windows Form-Designer benötigt.
        private System.ComponentModel.IContainer components;

        // HINWEIS: Das folgende Verfahren ist für den Windows Form-Designer erforderlich.
        // Es kann mit dem Windows Form-Designer modifiziert werden.
        // Verwenden Sie nicht den Code-Editor zur Bearbeitung.
        [DebuggerStepThrough()]
        private void InitializeComponent()
        {
            this.RichTextBox1 = new System.Windows.Forms.RichTextBox();
            this.SuspendLayout();
            //
            // RichTextBox1
            //
            this.RichTextBox1.Anchor = (System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) | System.Windows.Forms.AnchorStyles.Left) | System.Windows.Forms.AnchorStyles.Right));
            this.RichTextBox1.Location = new System.Drawing.Point(0, 0);
            this.RichTextBox1.Name = "RichTextBox1";
            this.RichTextBox1.Size = new System.Drawing.Size(532, 264);
            this.RichTextBox1.TabIndex = 1;
            this.RichTextBox1.Text = "";
            //
            // frmHinweise
            //
            this.AutoScaleDimensions = new System.Drawing.SizeF(6.0f, 13.0f);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(532, 264);
            this.Controls.Add(this.RichTextBox1);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow;
            this.KeyPreview = true;
            this.Name = "frmHinweise";
            this.ShowIcon = false;
            this.ShowInTaskbar = false;
            this.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide;
            this.Text = "frmHinweise";
            this.ResumeLayout(false);
        }

        /// <summary>
        /// Anchored on all four sides in InitializeComponent, so it grows and shrinks with the
        /// form.
        /// </summary>
        internal virtual RichTextBox RichTextBox1 { get; set; }

        public frmHinweise(string title)
        {
            FormClosing += new System.Windows.Forms.FormClosingEventHandler(frmHinweise_FormClosing);
            KeyUp += new System.Windows.Forms.KeyEventHandler(frmHinweise_KeyUp);
            Load += new System.EventHandler(frmHinweise_Load);

            InitializeComponent();
            // Set after InitializeComponent because the designer code assigns "frmHinweise" as the
            // caption and would otherwise replace the title.
            base.Text = title;
        }

        private void frmHinweise_FormClosing(object sender, FormClosingEventArgs e)
        {
            GlobalFile.SaveFormState(this);
        }

        private void frmHinweise_KeyUp(object sender, KeyEventArgs e)
        {
            // KeyPreview is on, so Escape reaches the form even while the RichTextBox has focus.
            if (e.KeyCode == Keys.Escape)
            {
                Close();
            }
        }

        private void frmHinweise_Load(object sender, EventArgs e)
        {
            GlobalFile.LoadFormState(this);
        }
    }
}
