using System.Windows.Forms;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

namespace ValvoTra
{
    [DesignerGenerated()]
    public class frmDeletePictures : System.Windows.Forms.Form
    {
        private System.ComponentModel.IContainer components;

        // Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
        [System.Diagnostics.DebuggerNonUserCode()]
        protected override void Dispose(bool disposing)
        {
            try
            {
                if (disposing && components is not null)
                {
                    components.Dispose();
                }
            }
            finally
            {
                base.Dispose(disposing);
            }
        }

        [System.Diagnostics.DebuggerStepThrough()]
        private void InitializeComponent()
        {
            this.lstPictures = new System.Windows.Forms.ListBox();
            this.btnDelete = new System.Windows.Forms.Button();
            this.SuspendLayout();
            //
            //lstPictures
            //
            this.lstPictures.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
            this.lstPictures.FormattingEnabled = true;
            this.lstPictures.Location = new System.Drawing.Point(0, 0);
            this.lstPictures.Name = "lstPictures";
            this.lstPictures.SelectionMode = SelectionMode.MultiExtended;
            this.lstPictures.Size = new System.Drawing.Size(208, 147);
            this.lstPictures.TabIndex = 0;
            //
            //btnDelete
            //
            this.btnDelete.Anchor = AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
            this.btnDelete.Enabled = false;
            this.btnDelete.Image = ValvoTra.My.Resources.Resources.Delete;
            this.btnDelete.Location = new System.Drawing.Point(0, 147);
            this.btnDelete.Name = "btnDelete";
            this.btnDelete.Size = new System.Drawing.Size(208, 33);
            this.btnDelete.TabIndex = 1;
            this.btnDelete.Text = "*Picture_Delete";
            this.btnDelete.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            this.btnDelete.TextImageRelation = TextImageRelation.ImageBeforeText;
            this.btnDelete.UseVisualStyleBackColor = true;
            //
            //frmDeletePictures
            //
            this.AutoScaleDimensions = new System.Drawing.SizeF(6.0f, 13.0f);
            this.AutoScaleMode = AutoScaleMode.Font;
            this.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(222)))), ((int)(((byte)(222)))), ((int)(((byte)(222)))));
            this.ClientSize = new System.Drawing.Size(208, 180);
            this.Controls.Add(this.btnDelete);
            this.Controls.Add(this.lstPictures);
            this.KeyPreview = true;
            this.MinimizeBox = false;
            this.Name = "frmDeletePictures";
            this.ShowInTaskbar = false;
            this.Text = "*frmDeletePictures";
            this.ResumeLayout(false);
        }

        private System.Windows.Forms.ListBox _lstPictures;

        internal virtual System.Windows.Forms.ListBox lstPictures
        {
            get
            {
                return _lstPictures;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _lstPictures = value;
            }
        }

        private System.Windows.Forms.Button _btnDelete;

        internal virtual System.Windows.Forms.Button btnDelete
        {
            get
            {
                return _btnDelete;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                System.EventHandler value_Click = btnDelete_Click;
                if (_btnDelete is not null)
                {
                    _btnDelete.Click -= value_Click;
                }

                _btnDelete = value;
                if (_btnDelete is not null)
                {
                    _btnDelete.Click += value_Click;
                }
            }
        }
        public frmDeletePictures()
        {
            SizeChanged += frmDeletePictures_SizeChanged;
            this.FormClosing += frmDeletePictures_FormClosing;
            this.KeyUp += frmDeletePictures_KeyUp;
            this.Load += frmDeletePictures_Load;
            this.InitializeComponent();
        }

        private void FitButton()
        {
            System.Windows.Forms.Button btn = this.btnDelete;
            btn.Height = checked(this.ClientSize.Height - this.lstPictures.Height);
            btn.Top = checked(this.ClientSize.Height - btn.Height);
        } // FitButton

        private void frmDeletePictures_FormClosing(object sender, System.Windows.Forms.FormClosingEventArgs e)
        {
            GlobalFile.SaveFormState(this, "");
        }

        private void frmDeletePictures_KeyUp(object sender, System.Windows.Forms.KeyEventArgs e)
        {
            if (e.KeyCode == System.Windows.Forms.Keys.Escape)
            {
                this.Close();
            }
        }

        private void frmDeletePictures_Load(object sender, System.EventArgs e)
        {
            GlobalFile.LoadFormState(this, "");
            Icon = System.Drawing.Icon.FromHandle(ValvoTra.My.Resources.Resources.Bild_Editieren_16_16.GetHicon());
            Text = GlobalFile.Language.GetString(Text);
            btnDelete.Text = GlobalFile.Language.GetString(btnDelete.Text);
            GetPictures();
        }

        private void GetPictures()
        {
            try
            {
                if (GlobalFile.glbProject.Projectname is not null)
                {
                    for (int i = 0, loopTo = 9998; i <= loopTo; i++)
                    {
                        if (GlobalFile.glbProject.BildBackgroundPicture[i] is not null)
                        {
                            string picText = Strings.Format(checked(i + 1), "0000");
                            if (GlobalFile.glbProject.BildNamen[i].Length > 0)
                                picText = picText + " " + GlobalFile.glbProject.BildNamen[i];
                            lstPictures.Items.Add(picText);
                        }
                    }
                }
            }
            catch (System.Exception ex)
            {
                GlobalFile.WriteToErrorLog(ex.ToString());
                Interaction.MsgBox(ex.Message, MsgBoxStyle.Exclamation);
            }

            if (lstPictures.Items.Count > 0)
                btnDelete.Enabled = true;
        }

        private void frmDeletePictures_SizeChanged(object sender, System.EventArgs e)
        {
            FitButton();
        }

        private void btnDelete_Click(object sender, System.EventArgs e)
        {
            if (lstPictures.SelectedItems is not null && lstPictures.SelectedItems.Count > 0)
            {
                string msg = "";
                if (lstPictures.SelectedItems.Count == 1)
                {
                    msg = GlobalFile.Language.GetString("*reallyDeletePicture").Replace("XXX", lstPictures.SelectedItems[0].ToString());
                }
                else
                {
                    msg = GlobalFile.Language.GetString("*reallyDeleteMultiplePictures").Replace("XXX", lstPictures.SelectedItems.Count.ToString());
                }

                var frmDelete = new frmDeleteDialog(msg, DeleteMode.Picture, "");
                var result = frmDelete.ShowDialog();
                frmDelete.Dispose();
                frmDelete = null;
                if (result == DialogResult.Yes)
                {
                    // Lösche alle ausgewählten Bilder
                    System.Collections.Generic.List<object> toBeRemovedPictures = null;
                    string currentText = null;
                    string[] currentSplit = null;
                    bool discardAll = false;
                    bool keepAll = false;
                    int currentPicNr = 0;

                    try
                    {
                        toBeRemovedPictures = new System.Collections.Generic.List<object>();
                        for (int i = 0, loopTo = checked(lstPictures.SelectedItems.Count - 1); i <= loopTo; i++)
                        {
                            if (lstPictures.SelectedItems[i] is not null)
                            {
                                currentText = lstPictures.SelectedItems[i].ToString();
                                currentSplit = currentText.Split(' ');
                                if (currentSplit is not null && currentSplit.Length >= 1)
                                {
                                    if (int.TryParse(currentSplit[0], out currentPicNr))
                                    {
                                        bool doDeletePicture = false;
                                        if (GlobalFile.IsActiveProtokollPicture(currentPicNr))
                                        {
                                            if (discardAll)
                                            {
                                                doDeletePicture = true;
                                            }
                                            else if (keepAll)
                                            {
                                                doDeletePicture = false;
                                            }
                                            else
                                            {
                                                // Das Bild ist immer noch aktiv. Sicherstellen, dass der Benutzer das Löschen wirklich will
                                                var frmOverwriteDialog = new frmOverwriteDialog(currentPicNr.ToString(), GlobalFile.Language.GetString("*ProtokollBildLöschen"));
                                                var resultOthers = frmOverwriteDialog.ShowDialog();
                                                switch (resultOthers)
                                                {
                                                    case DialogResult.Abort:
                                                        {
                                                            // Keep all
                                                            keepAll = true;
                                                            doDeletePicture = false;
                                                            break;
                                                        }

                                                    case DialogResult.Retry:
                                                        {
                                                            doDeletePicture = false;
                                                            break;
                                                        }

                                                    case DialogResult.Ignore:
                                                        {
                                                            // Discard all
                                                            discardAll = true;
                                                            doDeletePicture = true;
                                                            break;
                                                        }

                                                    case DialogResult.Yes:
                                                        {
                                                            doDeletePicture = true;
                                                            break;
                                                        }

                                                    case DialogResult.No:
                                                        {
                                                            doDeletePicture = false;
                                                            break;
                                                        }
                                                }

                                                frmOverwriteDialog.Dispose();
                                                frmOverwriteDialog = null;
                                            }
                                        }
                                        else
                                        {
                                            doDeletePicture = true;
                                        }

                                        if (doDeletePicture)
                                        {
                                            if (deletePicture(currentPicNr))
                                                toBeRemovedPictures.Add(lstPictures.SelectedItems[i]);
                                        }
                                    }
                                }
                            }
                        }

                        if (toBeRemovedPictures is not null && toBeRemovedPictures.Count > 0)
                        {
                            for (int i = 0, loopTo1 = checked(toBeRemovedPictures.Count - 1); i <= loopTo1; i++)
                            {
                                try
                                {
                                    lstPictures.Items.Remove(toBeRemovedPictures[i]);
                                }
                                catch (System.Exception)
                                {
                                }
                            }
                        }

                        if (lstPictures.Items.Count == 0)
                            btnDelete.Enabled = false;
                    }
                    catch (System.Exception ex)
                    {
                        GlobalFile.WriteToErrorLog(ex.ToString());
                        Interaction.MsgBox(ex.Message, MsgBoxStyle.Exclamation);
                    }
                    finally
                    {
                        currentText = null;
                        currentSplit = null;
                        if (toBeRemovedPictures is not null)
                        {
                            toBeRemovedPictures.Clear();
                            toBeRemovedPictures = null;
                        }
                    }
                }
            }
        }

        private bool deletePicture(int picNr)
        {
            FrmBild currentForm = null;
            System.Collections.Generic.List<Feld> fieldsToRemove = null;
            bool ret = false;
            string fileName = null;

            try
            {
                // Versuche die Bilddatei zu löschen
                if (picNr < 1000)
                    fileName = Strings.Format(picNr, "000");
                else
                    fileName = picNr.ToString();
                if (System.IO.File.Exists(System.IO.Path.Combine(GlobalFile.glbProject.Path, "FeldA" + fileName)))
                    System.IO.File.Delete(System.IO.Path.Combine(GlobalFile.glbProject.Path, "FeldA" + fileName));
                if (System.IO.File.Exists(System.IO.Path.Combine(GlobalFile.glbProject.Path, "FELDB" + fileName)))
                    System.IO.File.Delete(System.IO.Path.Combine(GlobalFile.glbProject.Path, "FELDB" + fileName));
                if (System.IO.File.Exists(System.IO.Path.Combine(GlobalFile.glbProject.Path, "FELDE" + fileName)))
                    System.IO.File.Delete(System.IO.Path.Combine(GlobalFile.glbProject.Path, "FELDE" + fileName));
                if (System.IO.File.Exists(System.IO.Path.Combine(GlobalFile.glbProject.Path, "BILD_" + fileName + ".bmp")))
                    System.IO.File.Delete(System.IO.Path.Combine(GlobalFile.glbProject.Path, "BILD_" + fileName + ".bmp"));
                if (System.IO.File.Exists(System.IO.Path.Combine(GlobalFile.glbProject.Path, "BILD_" + fileName + ".png")))
                    System.IO.File.Delete(System.IO.Path.Combine(GlobalFile.glbProject.Path, "BILD_" + fileName + ".png"));
                if (System.IO.File.Exists(System.IO.Path.Combine(GlobalFile.glbProject.Path, @"tmpImg/BILD_" + fileName + ".bmp")))
                    System.IO.File.Delete(System.IO.Path.Combine(GlobalFile.glbProject.Path, @"tmpImg/BILD_" + fileName + ".bmp"));
                if (System.IO.File.Exists(System.IO.Path.Combine(GlobalFile.glbProject.Path, @"tmpImg/BILD_" + fileName + ".png")))
                    System.IO.File.Delete(System.IO.Path.Combine(GlobalFile.glbProject.Path, @"tmpImg/BILD_" + fileName + ".png"));
                if (System.IO.File.Exists(System.IO.Path.Combine(GlobalFile.glbProject.Path, @"DotNet\FeldB" + fileName)))
                    System.IO.File.Delete(System.IO.Path.Combine(GlobalFile.glbProject.Path, @"DotNet\FeldB" + fileName));
                if (System.IO.File.Exists(System.IO.Path.Combine(GlobalFile.glbProject.Path, @"DotNet\FeldE" + fileName)))
                    System.IO.File.Delete(System.IO.Path.Combine(GlobalFile.glbProject.Path, @"DotNet\FeldE" + fileName));
                if (System.IO.File.Exists(System.IO.Path.Combine(GlobalFile.glbProject.Path, @"DotNet\Bild_" + fileName + ".png")))
                    System.IO.File.Delete(System.IO.Path.Combine(GlobalFile.glbProject.Path, @"DotNet\Bild_" + fileName + ".png"));

                // Entferne das Bild aus der Projektliste
                GlobalFile.glbProject.BildBackgroundPicture[checked(picNr - 1)] = null;
                GlobalFile.glbProject.BildNamen[checked(picNr - 1)] = null;

                // Aktualisiere die Liste
                if (GlobalFile.frmPictureListe0 is not null)
                    GlobalFile.frmPictureListe0.AddProjekt2List();
                currentForm = GlobalFile.frmMain0.getLoadedPicture(picNr);
                // Geöffnete Formularansichten schließen
                if (currentForm is not null)
                    currentForm.Close();

                // Versuche alle Felder auf dem Bild zu entfernen
                fieldsToRemove = new System.Collections.Generic.List<Feld>();
                foreach (Feld feld in GlobalFile.glbProject.fieldProperties)
                {
                    if (feld.BildNr == picNr)
                    {
                        fieldsToRemove.Add(feld);
                    }
                }

                foreach (Feld feldID in fieldsToRemove)
                {
                    GlobalFile.glbProject.fieldProperties.Remove(feldID);
                }

                ret = true;
            }
            catch (System.Exception ex)
            {
                ret = false;
                GlobalFile.WriteToErrorLog(ex.ToString());
                Interaction.MsgBox(ex.Message, MsgBoxStyle.Exclamation);
            }
            finally
            {
                fileName = null;
                currentForm = null;
                if (fieldsToRemove is not null)
                {
                    fieldsToRemove.Clear();
                    fieldsToRemove = null;
                }
            }

            return ret;
        } // deletePicture
    }
}
