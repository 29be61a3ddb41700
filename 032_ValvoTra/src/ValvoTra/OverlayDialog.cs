using System;
using System.Drawing;
using System.Windows.Forms;
using Microsoft.VisualBasic.CompilerServices;

namespace ValvoTra
{

    /// <summary>
    /// Borderless half-transparent black form the size of the parent, with a centered column of
    /// buttons; the caller reads ClickedButton after ShowDialog.
    /// </summary>
    public class OverlayDialog : Form
    {

        private string _clickedButton;
        /// <summary>
        /// Holds the text of the button pressed, or null if the overlay background was clicked.
        /// </summary>
        public string ClickedButton
        {
            get
            {
                return _clickedButton;
            }
        }

        /// <summary>
        /// parentForm must not be null, because its size sets the overlay size.
        /// </summary>
        public OverlayDialog(Form parentForm, string[] buttons, int btnWidth, int btnHeight)
        {
            // default rückgabe
            _clickedButton = null;
            // überlagertes formular
            // KeyPreview erlaubt es, Ereignisse der Taste an das Formular zu senden, bevor es an das Steuerelement mit Fokus gesendet wird
            this.KeyPreview = true;
            // DoubleBuffered sorgt dafür, dass der Hintergrund nicht mehr flackert
            this.DoubleBuffered = true;
            // FormBorderStyle ändert die angezeigte Ansicht des Formular. Es ist möglich alle Buttons des Fensters zu entfernen und nur die nötigsten im neuen Formular hinzuzufügen.
            this.FormBorderStyle = FormBorderStyle.None;
            // ClientSize legt die Größe der Arbeitsoberfläche im overlay-Formular fest
            this.ClientSize = new Size(parentForm.Width, parentForm.Height);
            // Es ist wichtig den "eltern" Container so im Formular einzustellen, sodass der Startpunkt Mittig des Fensters liegt.
            this.StartPosition = FormStartPosition.CenterParent;
            // BackColor legt das Overlay im übergeordneten Formular fest.
            this.BackColor = Color.Black;
            // Der Container sollte so eingestellt sein, dass dieser nicht in der Taskleiste angezeigt wird
            this.ShowInTaskbar = false;
            // Opacity legt fest, wie Transparent der Container abgebildet werden soll. Es ist wichtig herauszufinden wie sehr es im übergeordneten Formular verblassen soll.
            this.Opacity = 0.5;
            // erstellen/hinzufügen des Klick-Ereignisses
            // für das Formular, welches einen Fenster-Pop-Up das Overlay erstellt
            CreateButtons(buttons, btnWidth, btnHeight);
        }

        /// <summary>
        /// Shared by the buttons and the form itself: a button gives OK with its text, a click on
        /// the background gives Cancel.
        /// </summary>
        private void btnClicked(object sender, EventArgs e)
        {
            if (sender != null && sender is Button)
            {
                _clickedButton = ((Button)sender).Text;
                // Setting DialogResult closes a modal form, so no explicit Close is needed.
                this.DialogResult = DialogResult.OK;
            }
            else
            {
                this.DialogResult = DialogResult.Cancel;
            }
        }

        /// <summary>
        /// Stacks the buttons centered with a gap of a quarter button height; with no buttons only
        /// the background click is wired up.
        /// </summary>
        private void CreateButtons(string[] buttons, int btnWidth, int btnHeight)
        {
            try
            {
                if (buttons != null && buttons.Length >= 1)
                {
                    int h, i, t, l, totalHeigt, y, x;
                    checked
                    {
                        // die gesamt Breite und Höhe der Buttons, die im Dialog erstellt werden
                        totalHeigt = (int)Math.Round(buttons.Length * btnHeight + ((double)buttons.Length - 1D) * (btnHeight / 4.0));
                        // BtnHeight ist der Zwischenraum zu den nächst höheren Buttons
                        y = (int)Math.Round(((double)this.Height) / 2.0 - ((double)totalHeigt) / 2.0);
                        // x bestimmt die Mittige Ausrichtung der Buttons
                        x = (int)Math.Round(((double)this.Width) / 2.0 - ((double)btnWidth) / 2.0);
                        // Erzeugen der Buttons im Formular
                        i = 0;
                        // Example: three buttons of height 40 need 3*40 + 2*10 = 140 pixels, so
                        // the first top is Height/2 - 70.
                        t = buttons.Length - 1;
                        for (h = i; h <= t; h++)
                        {
                            Button btn = new Button();
                            btn.Text = buttons[h];
                            btn.Width = btnWidth;
                            btn.Height = btnHeight;
                            btn.Left = x;
                            btn.Top = y;
                            // Moves down by one button height plus the gap of btnHeight/4.
                            y = (int)Math.Round(y + (btnHeight + btnHeight / 4.0));
                            btn.Cursor = Cursors.Hand;
                            // das Klick-Ereignis für die Buttons
                            btn.Click += btnClicked;
                            // fügt die Button ins overlay Fenster ein
                            this.Controls.Add(btn);
                        }
                    }
                }
                // verknüpft das Overlay-Container mit dem Klick-Ereignis
                this.Click += new EventHandler(btnClicked);
            }
            catch (Exception ex)
            {
                // Errors are only written to the error log; the dialog still opens, perhaps
                // without some buttons.
                ProjectData.SetProjectError(ex);
                Exception exc = ex;
                GlobalFile.WriteToErrorLog(exc.ToString());
                ProjectData.ClearProjectError();
            }
        }
    }
}
