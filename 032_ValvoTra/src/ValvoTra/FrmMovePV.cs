/*
 * Lets the user queue replacements of process-variable addresses in a grid and then applies them
 * to the loaded project on a worker thread. A queue row comes from one of two inputs. The range
 * input maps a source group and PV range onto an equally wide target range and stores it as an
 * int[6] tag. The single input takes two typed four-part addresses and stores them as a PVADR[2]
 * tag. btnStart_Click runs MovePVAddresses on a thread and pumps messages until it ends; the
 * worker calls MovePVBlock once per address of a range row, or MoveSinglePV once per single row,
 * and each rewrites matching addresses in picture fields, optionally the VDF table, and
 * project-level settings. The worker talks to the UI only through Invoke, handing over text in
 * _notification and each row's result in _status and _currentRowIndex.
 */
using System;
using System.ComponentModel;
using System.IO;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

namespace ValvoTra
{
    public partial class frmMovePV
    {
        /// <summary>
        /// 16x16 status icons created in frmMovePV_Load and shown in the third grid column by
        /// ThreadSetStatus. imgOK means the row replaced at least one address; imgFailure means it
        /// replaced none.
        /// </summary>
        private System.Drawing.Image imgOK;
        private System.Drawing.Image imgFailure;
        /// <summary>
        /// Set by the worker only after it has gone through every queue row without being aborted.
        /// While it is true, btnStart stays disabled after the run, and the next add through btnAdd
        /// or btnAddSingle first empties the grid, so a finished batch is not run a second time.
        /// </summary>
        private bool runFinished;
        /// <summary>
        /// Holds 0, 1 or 2, taken from the option radio buttons by MovePVAddresses before the first
        /// row and passed to Move_VDF. Only mode 2 clears the source VDF entry after copying it.
        /// </summary>
        private int VDF_Mode;
        /// <summary>
        /// Worker thread that runs MovePVAddresses. btnCancel_Click aborts it, and btnStart_Click
        /// polls IsAlive to know when the run is over.
        /// </summary>
        private System.Threading.Thread _thr;
        /// <summary>
        /// True from the moment a run starts until btnStart_Click has restored the controls.
        /// frmMovePV_FormClosing refuses to close the form while it is set.
        /// </summary>
        private bool _working;
        /// <summary>
        /// Grid reference given to ThreadSetStatus for the length of a run. It is null outside a
        /// run, so a late status call changes nothing.
        /// </summary>
        private System.Windows.Forms.DataGridView _dgv;
        /// <summary>
        /// Hand-off fields between the worker and the UI thread. The worker sets them and then
        /// calls OnThreadSetOutput or OnThreadSetStatus. Invoke waits until the UI handler has
        /// finished, so each value is read before the worker overwrites it with the next one.
        /// </summary>
        private bool _status;
        private int _currentRowIndex;
        private string _notification;

        /// <summary>
        /// The form's own handlers are attached here; the control events are attached by the
        /// designer property setters when InitializeComponent assigns each control. _notification
        /// starts empty, so ThreadSetOutput appends nothing until the worker writes a message.
        /// </summary>
        public frmMovePV()
        {
            FormClosing += frmMovePV_FormClosing;
            KeyUp += frmMovePV_KeyUp;
            Load += frmMovePV_Load;
            _working = false;
            _notification = string.Empty;
            InitializeComponent();
        }

        /// <summary>
        /// Closing is refused with a message while a run is in progress, because the worker still
        /// writes into this form's controls through Invoke. Otherwise the window state is saved for
        /// the next LoadFormState.
        /// </summary>
        private void frmMovePV_FormClosing(object sender, System.Windows.Forms.FormClosingEventArgs e)
        {
            if (_working)
            {
                Interaction.MsgBox(GlobalFile.Language.GetString("*frmMovePV_PleaseWait"), Constants.vbInformation);
                e.Cancel = true;
                return;
            }

            GlobalFile.SaveFormState(this);
        }

        /// <summary>
        /// The form receives keys first because KeyPreview is set in the designer, so Escape closes
        /// the window from any control. Close still passes through frmMovePV_FormClosing, so Escape
        /// cannot end the form during a run.
        /// </summary>
        private void frmMovePV_KeyUp(object sender, System.Windows.Forms.KeyEventArgs e)
        {
            if (e.KeyCode == System.Windows.Forms.Keys.Escape)
            {
                Close();
            }
        }

        /// <summary>
        /// Restores the saved window state, replaces every caption with its translation, prepares
        /// the status column and fills both group lists. It must run before any row is added,
        /// because imgOK and imgFailure are created here.
        /// </summary>
        private void frmMovePV_Load(object sender, EventArgs e)
        {
            GlobalFile.LoadFormState(this);
            Text = GlobalFile.Language.GetString(Text);
            // The captions set in the designer serve as keys for GetString. The nested loops reach
            // controls up to five levels below the form. The deepest nesting here is three levels,
            // for example lblPVSrcTo inside grpPVSource inside grpBlock.
            foreach (System.Windows.Forms.Control ctl in Controls)
            {
                ctl.Text = GlobalFile.Language.GetString(ctl.Text);
                foreach (System.Windows.Forms.Control ctlInner in ctl.Controls)
                {
                    ctlInner.Text = GlobalFile.Language.GetString(ctlInner.Text);
                    foreach (System.Windows.Forms.Control ctlInrInner in ctlInner.Controls)
                    {
                        ctlInrInner.Text = GlobalFile.Language.GetString(ctlInrInner.Text);
                        foreach (System.Windows.Forms.Control ctlInrInrInner in ctlInrInner.Controls)
                        {
                            ctlInrInrInner.Text = GlobalFile.Language.GetString(ctlInrInrInner.Text);
                            foreach (System.Windows.Forms.Control ctlInrInrInrInner in ctlInrInrInner.Controls)
                                ctlInrInrInrInner.Text = GlobalFile.Language.GetString(ctlInrInrInrInner.Text);
                        }
                    }
                }
            }

            // Column headers are not controls, so the loop above does not reach them. Columns 0
            // and 1 are translated here; the image column has an empty header and is left as it
            // is.
            dgvPVBlock.Columns[0].HeaderText = GlobalFile.Language.GetString(dgvPVBlock.Columns[0].HeaderText);
            dgvPVBlock.Columns[1].HeaderText = GlobalFile.Language.GetString(dgvPVBlock.Columns[1].HeaderText);
            // Both icons are scaled from resource images to 16x16 so that they fit the row height
            // of the status column.
            imgOK = new System.Drawing.Bitmap(ValvoTra.My.Resources.Resources.button_ok, 16, 16);
            imgFailure = new System.Drawing.Bitmap(ValvoTra.My.Resources.Resources._24_em_cross, 16, 16);
            // The status column stays hidden until btnStart_Click shows it. With NullValue set to
            // null, a cell without a result stays blank instead of showing the grid's default
            // missing-image picture.
            dgvPVBlock.Columns[2].Visible = false;
            dgvPVBlock.Columns[2].DefaultCellStyle.NullValue = null;
            // GetVDFGroups adds exactly 256 entries in group order, so SelectedIndex equals the
            // group number that btnAdd_Click reads. Selecting index 0 up front keeps a fresh form
            // from failing the add check with an index of -1.
            GetVDFGroups();
            if (cmbSourceGroup.Items.Count > 0)
                cmbSourceGroup.SelectedIndex = 0;
            if (cmbTargetGroup.Items.Count > 0)
                cmbTargetGroup.SelectedIndex = 0;
        }

        /// <summary>
        /// Builds one entry per group from 0 to 255, made of the three-digit number plus the group
        /// name when one is set. For example, group 7 named Pumps gives "007 - Pumps", and an
        /// unnamed group 12 gives "012". Both combo boxes get the same list, which keeps each list
        /// index equal to its group number. GruppenNamen must have at least 256 entries.
        /// </summary>
        private void GetVDFGroups()
        {
            string vDFGruppe = string.Empty;
            for (int i = 0, loopTo = 255; i <= loopTo; i++)
            {
                vDFGruppe = Strings.Format(i, "000");
                // A null or empty name leaves the entry as the bare number.
                if (GlobalFile.glbProject.GruppenNamen[i] is not null && (GlobalFile.glbProject.GruppenNamen[i] ?? "") != (string.Empty ?? ""))
                {
                    vDFGruppe = vDFGruppe + " - " + GlobalFile.glbProject.GruppenNamen[i];
                }

                cmbSourceGroup.Items.Add(vDFGruppe);
                cmbTargetGroup.Items.Add(vDFGruppe);
            }

            vDFGruppe = null;
        }

        /// <summary>
        /// Replaces every use of one address, given only as group and PV, with the target group and
        /// PV, and returns how many uses it changed. Offset and bit count are not compared, so a
        /// use of any part of the source PV matches, and each replacement keeps its own offset and
        /// bit count. MovePVAddresses calls it once per address of a range row. The option
        /// checkboxes decide which places are searched, and every change is reported through
        /// _notification.
        /// </summary>
        private int MovePVBlock(int srcGroup, int srcPV, int tarGroup, int tarPV)
        {
            int Anzahl = 0;
            foreach (Feld fld in GlobalFile.glbProject.fieldProperties)
            {
                // Fields are searched only when Chk_Pictures is checked and the field's picture
                // number lies between nudPicFrom and nudPicTo, inclusive. With a range of 10 to
                // 20, a field on picture 15 is searched and one on picture 21 is not. When the box
                // is unchecked, no field is searched at all.
                if (Chk_Pictures.Checked && Conversions.ToDecimal(fld.BildNr) >= nudPicFrom.Value && Conversions.ToDecimal(fld.BildNr) <= nudPicTo.Value)
                {
                    // Reflection picks every property whose type name contains PVADR, so each
                    // address property of a field is covered without naming them one by one.
                    var properties = TypeDescriptor.GetProperties(fld);
                    foreach (PropertyDescriptor property in properties)
                    {
                        if (property.PropertyType.ToString().Contains("PVADR"))
                        {
                            var pv = (PVADR)property.GetValue(fld);
                            if (pv.GR == srcGroup && pv.PV == srcPV)
                            {
                                // A new PVADR is built instead of editing pv, and it keeps the old
                                // Offset and BitAnzahl. For example, a use at group 3, PV 10,
                                // offset 4, bit count 8, moved to group 5, PV 20, becomes group 5,
                                // PV 20, offset 4, bit count 8. The message is built before
                                // SetValue, so it shows the old and the new address.
                                var newPV = new PVADR(tarGroup, tarPV, pv.Offset, pv.BitAnzahl, 0);
                                _notification = GlobalFile.Language.GetString("*frmMovePV_ReplacingPV") + ": " + pv.ToString() + " -> " + newPV.ToString() + " (" + GlobalFile.Language.GetString("*Picture_Generell") + " " + fld.BildNr + ", " + GlobalFile.Language.GetString("*Field_Generell") + ": " + fld.FeldNummer + ")\r\n";
                                OnThreadSetOutput();
                                property.SetValue(fld, newPV);
                                Anzahl += 1;
                            }
                        }
                    }
                }
            }

            // The VDF entry is moved once per address, whether or not any field matched, and the
            // move is not counted in Anzahl.
            if (Chk_VDF.Checked)
            {
                Move_VDF(VDF_Mode, srcGroup, srcPV, tarGroup, tarPV, 1);
            }

            // With Chk_Project unchecked the method returns here. Project settings, message PVs
            // and FB parameters are then left alone, and the "not in use" message below is never
            // written, even when nothing matched.
            if (!Chk_Project.Checked)
            {
                return Anzahl;
            }

            // The 16 recipe segments are kept as four parallel arrays. Rezept1 holds the group and
            // Rezept2 the PV, and those two are compared and rewritten here. Rezept3 and Rezept4
            // are printed in the message and kept unchanged. The byte casts limit the target
            // values to 0 to 255.
            for (int i = 0; i <= 15; i++)
            {
                if (GlobalFile.glbProject.Rezept1[i] == srcGroup && GlobalFile.glbProject.Rezept2[i] == srcPV)
                {
                    _notification = GlobalFile.Language.GetString("*frmMovePV_ReplacingPV") + ": " + Conversions.ToString(srcGroup) + "/" + Conversions.ToString(srcPV) + "/" + GlobalFile.glbProject.Rezept3[i].ToString() + "/" + GlobalFile.glbProject.Rezept4[i].ToString() + " -> " + Conversions.ToString(tarGroup) + "/" + Conversions.ToString(tarPV) + "/" + GlobalFile.glbProject.Rezept3[i].ToString() + "/" + GlobalFile.glbProject.Rezept4[i].ToString() + " (" + GlobalFile.Language.GetString("*RezeptSegment") + " " + i.ToString() + ")\r\n";
                    OnThreadSetOutput();
                    Anzahl += 1;
                    GlobalFile.glbProject.Rezept1[i] = (byte)tarGroup;
                    GlobalFile.glbProject.Rezept2[i] = (byte)tarPV;
                }
            }

            // ProtokollPV is skipped while its string form is "0/0/0/0", so moving group 0, PV 0
            // does not change an unset protocol address. None of the settings below has this
            // guard.
            if (Operators.CompareString(GlobalFile.MakeStringFromPV(GlobalFile.glbProject.ProtokollPV), "0/0/0/0", false) != 0 && GlobalFile.glbProject.ProtokollPV.GR == srcGroup && GlobalFile.glbProject.ProtokollPV.PV == srcPV)
            {
                _notification = GlobalFile.Language.GetString("*frmMovePV_ReplacingPV") + ": " + GlobalFile.glbProject.ProtokollPV.ToString() + " -> " + tarGroup + "/" + tarPV + "/" + GlobalFile.glbProject.ProtokollPV.Offset + "/" + GlobalFile.glbProject.ProtokollPV.BitAnzahl + " (" + GlobalFile.Language.GetString("*frmMovePV_ProtokollPV") + ")\r\n";
                OnThreadSetOutput();
                Anzahl += 1;
                GlobalFile.glbProject.ProtokollPV.GR = (short)tarGroup;
                GlobalFile.glbProject.ProtokollPV.PV = (short)tarPV;
            }

            // Each of the following project settings gets the same treatment. A match on group and
            // PV is logged, counted, and has only GR and PV overwritten, with its offset and bit
            // count kept. The casts to short fit the target values into these fields.
            if (GlobalFile.glbProject.MeldeBits_PV.GR == srcGroup && GlobalFile.glbProject.MeldeBits_PV.PV == srcPV)
            {
                _notification = GlobalFile.Language.GetString("*frmMovePV_ReplacingPV") + ": " + GlobalFile.glbProject.MeldeBits_PV.ToString() + " -> " + tarGroup + "/" + tarPV + "/" + GlobalFile.glbProject.MeldeBits_PV.Offset + "/" + GlobalFile.glbProject.MeldeBits_PV.BitAnzahl + " (" + GlobalFile.Language.GetString("*frmOption_MeldeSystem_lblMeldeBits") + ")\r\n";
                OnThreadSetOutput();
                Anzahl += 1;
                GlobalFile.glbProject.MeldeBits_PV.GR = (short)tarGroup;
                GlobalFile.glbProject.MeldeBits_PV.PV = (short)tarPV;
            }

            if (GlobalFile.glbProject.MeldeQuittierung_PV.GR == srcGroup && GlobalFile.glbProject.MeldeQuittierung_PV.PV == srcPV)
            {
                _notification = GlobalFile.Language.GetString("*frmMovePV_ReplacingPV") + ": " + GlobalFile.glbProject.MeldeQuittierung_PV.ToString() + " -> " + tarGroup + "/" + tarPV + "/" + GlobalFile.glbProject.MeldeQuittierung_PV.Offset + "/" + GlobalFile.glbProject.MeldeQuittierung_PV.BitAnzahl + " (" + GlobalFile.Language.GetString("*frmOption_MeldeSystem_lblQuittBits") + ")\r\n";
                OnThreadSetOutput();
                Anzahl += 1;
                GlobalFile.glbProject.MeldeQuittierung_PV.GR = (short)tarGroup;
                GlobalFile.glbProject.MeldeQuittierung_PV.PV = (short)tarPV;
            }

            if (GlobalFile.glbProject.MeldeRückmeldung_PV.GR == srcGroup && GlobalFile.glbProject.MeldeRückmeldung_PV.PV == srcPV)
            {
                _notification = GlobalFile.Language.GetString("*frmMovePV_ReplacingPV") + ": " + GlobalFile.glbProject.MeldeRückmeldung_PV.ToString() + " -> " + tarGroup + "/" + tarPV + "/" + GlobalFile.glbProject.MeldeRückmeldung_PV.Offset + "/" + GlobalFile.glbProject.MeldeRückmeldung_PV.BitAnzahl + " (" + GlobalFile.Language.GetString("*frmOption_MeldeSystem_lblRückBits") + ")\r\n";
                OnThreadSetOutput();
                Anzahl += 1;
                GlobalFile.glbProject.MeldeRückmeldung_PV.GR = (short)tarGroup;
                GlobalFile.glbProject.MeldeRückmeldung_PV.PV = (short)tarPV;
            }

            if (GlobalFile.glbProject.MeldeSammelMeldung_PV.GR == srcGroup && GlobalFile.glbProject.MeldeSammelMeldung_PV.PV == srcPV)
            {
                _notification = GlobalFile.Language.GetString("*frmMovePV_ReplacingPV") + ": " + GlobalFile.glbProject.MeldeSammelMeldung_PV.ToString() + " -> " + tarGroup + "/" + tarPV + "/" + GlobalFile.glbProject.MeldeSammelMeldung_PV.Offset + "/" + GlobalFile.glbProject.MeldeSammelMeldung_PV.BitAnzahl + " (" + GlobalFile.Language.GetString("*frmOption_MeldeSystem_lblSammelAddrVon") + ")\r\n";
                OnThreadSetOutput();
                Anzahl += 1;
                GlobalFile.glbProject.MeldeSammelMeldung_PV.GR = (short)tarGroup;
                GlobalFile.glbProject.MeldeSammelMeldung_PV.PV = (short)tarPV;
            }

            if (GlobalFile.glbProject.MeldeFernSammelquittierung_PV.GR == srcGroup && GlobalFile.glbProject.MeldeFernSammelquittierung_PV.PV == srcPV)
            {
                _notification = GlobalFile.Language.GetString("*frmMovePV_ReplacingPV") + ": " + GlobalFile.glbProject.MeldeFernSammelquittierung_PV.ToString() + " -> " + tarGroup + "/" + tarPV + "/" + GlobalFile.glbProject.MeldeFernSammelquittierung_PV.Offset + "/" + GlobalFile.glbProject.MeldeFernSammelquittierung_PV.BitAnzahl + " (" + GlobalFile.Language.GetString("*frmOption_MeldeSystem_lblFernSammel") + ")\r\n";
                OnThreadSetOutput();
                Anzahl += 1;
                GlobalFile.glbProject.MeldeFernSammelquittierung_PV.GR = (short)tarGroup;
                GlobalFile.glbProject.MeldeFernSammelquittierung_PV.PV = (short)tarPV;
            }

            if (GlobalFile.glbProject.MeldeBildMeldung_PV.GR == srcGroup && GlobalFile.glbProject.MeldeBildMeldung_PV.PV == srcPV)
            {
                _notification = GlobalFile.Language.GetString("*frmMovePV_ReplacingPV") + ": " + GlobalFile.glbProject.MeldeBildMeldung_PV.ToString() + " -> " + tarGroup + "/" + tarPV + "/" + GlobalFile.glbProject.MeldeBildMeldung_PV.Offset + "/" + GlobalFile.glbProject.MeldeBildMeldung_PV.BitAnzahl + " (" + GlobalFile.Language.GetString("*frmOption_MeldeSystem_lblBildMeld") + ")\r\n";
                OnThreadSetOutput();
                Anzahl += 1;
                GlobalFile.glbProject.MeldeBildMeldung_PV.GR = (short)tarGroup;
                GlobalFile.glbProject.MeldeBildMeldung_PV.PV = (short)tarPV;
            }

            if (GlobalFile.glbProject.MeldeAkustikMeldung_PV.GR == srcGroup && GlobalFile.glbProject.MeldeAkustikMeldung_PV.PV == srcPV)
            {
                _notification = GlobalFile.Language.GetString("*frmMovePV_ReplacingPV") + ": " + GlobalFile.glbProject.MeldeAkustikMeldung_PV.ToString() + " -> " + tarGroup + "/" + tarPV + "/" + GlobalFile.glbProject.MeldeAkustikMeldung_PV.Offset + "/" + GlobalFile.glbProject.MeldeAkustikMeldung_PV.BitAnzahl + " (" + GlobalFile.Language.GetString("*frmOption_MeldeSystem_lblAkMeld") + ")\r\n";
                OnThreadSetOutput();
                Anzahl += 1;
                GlobalFile.glbProject.MeldeAkustikMeldung_PV.GR = (short)tarGroup;
                GlobalFile.glbProject.MeldeAkustikMeldung_PV.PV = (short)tarPV;
            }

            if (GlobalFile.glbProject.Sprache_PV.GR == srcGroup && GlobalFile.glbProject.Sprache_PV.PV == srcPV)
            {
                _notification = GlobalFile.Language.GetString("*frmMovePV_ReplacingPV") + ": " + GlobalFile.glbProject.Sprache_PV.ToString() + " -> " + tarGroup + "/" + tarPV + "/" + GlobalFile.glbProject.Sprache_PV.Offset + "/" + GlobalFile.glbProject.Sprache_PV.BitAnzahl + " (" + GlobalFile.Language.GetString("*Project_Properties_Sprachsteuerung") + ")\r\n";
                OnThreadSetOutput();
                Anzahl += 1;
                GlobalFile.glbProject.Sprache_PV.GR = (short)tarGroup;
                GlobalFile.glbProject.Sprache_PV.PV = (short)tarPV;
            }

            // TagMon and StdMin are plain project fields rather than names ending in _PV, but they
            // are handled the same way as the settings above.
            if (GlobalFile.glbProject.TagMon.GR == srcGroup && GlobalFile.glbProject.TagMon.PV == srcPV)
            {
                _notification = GlobalFile.Language.GetString("*frmMovePV_ReplacingPV") + ": " + GlobalFile.glbProject.TagMon.ToString() + " -> " + tarGroup + "/" + tarPV + "/" + GlobalFile.glbProject.TagMon.Offset + "/" + GlobalFile.glbProject.TagMon.BitAnzahl + " (" + GlobalFile.Language.GetString("*Project_Properties_Projekt_Zeit_Tag_Monat") + ")\r\n";
                OnThreadSetOutput();
                Anzahl += 1;
                GlobalFile.glbProject.TagMon.GR = (short)tarGroup;
                GlobalFile.glbProject.TagMon.PV = (short)tarPV;
            }

            if (GlobalFile.glbProject.StdMin.GR == srcGroup && GlobalFile.glbProject.StdMin.PV == srcPV)
            {
                _notification = GlobalFile.Language.GetString("*frmMovePV_ReplacingPV") + ": " + GlobalFile.glbProject.StdMin.ToString() + " -> " + tarGroup + "/" + tarPV + "/" + GlobalFile.glbProject.StdMin.Offset + "/" + GlobalFile.glbProject.StdMin.BitAnzahl + " (" + GlobalFile.Language.GetString("*Project_Properties_Projekt_Zeit_Stunde_Minute") + ")\r\n";
                OnThreadSetOutput();
                Anzahl += 1;
                GlobalFile.glbProject.StdMin.GR = (short)tarGroup;
                GlobalFile.glbProject.StdMin.PV = (short)tarPV;
            }

            if (GlobalFile.glbProject.BildNr_PV.GR == srcGroup && GlobalFile.glbProject.BildNr_PV.PV == srcPV)
            {
                _notification = GlobalFile.Language.GetString("*frmMovePV_ReplacingPV") + ": " + GlobalFile.glbProject.BildNr_PV.ToString() + " -> " + tarGroup + "/" + tarPV + "/" + GlobalFile.glbProject.BildNr_PV.Offset + "/" + GlobalFile.glbProject.BildNr_PV.BitAnzahl + " (" + GlobalFile.Language.GetString("*Project_Properties_Steuerwort_BildNR") + ")\r\n";
                OnThreadSetOutput();
                Anzahl += 1;
                GlobalFile.glbProject.BildNr_PV.GR = (short)tarGroup;
                GlobalFile.glbProject.BildNr_PV.PV = (short)tarPV;
            }

            if (GlobalFile.glbProject.RemoteBildNr_PV.GR == srcGroup && GlobalFile.glbProject.RemoteBildNr_PV.PV == srcPV)
            {
                _notification = GlobalFile.Language.GetString("*frmMovePV_ReplacingPV") + ": " + GlobalFile.glbProject.RemoteBildNr_PV.ToString() + " -> " + tarGroup + "/" + tarPV + "/" + GlobalFile.glbProject.RemoteBildNr_PV.Offset + "/" + GlobalFile.glbProject.RemoteBildNr_PV.BitAnzahl + " (" + GlobalFile.Language.GetString("*Project_Properties_Steuerwort_RemoteBild") + ")\r\n";
                OnThreadSetOutput();
                Anzahl += 1;
                GlobalFile.glbProject.RemoteBildNr_PV.GR = (short)tarGroup;
                GlobalFile.glbProject.RemoteBildNr_PV.PV = (short)tarPV;
            }

            if (GlobalFile.glbProject.FeldNR_PV.GR == srcGroup && GlobalFile.glbProject.FeldNR_PV.PV == srcPV)
            {
                _notification = GlobalFile.Language.GetString("*frmMovePV_ReplacingPV") + ": " + GlobalFile.glbProject.FeldNR_PV.ToString() + " -> " + tarGroup + "/" + tarPV + "/" + GlobalFile.glbProject.FeldNR_PV.Offset + "/" + GlobalFile.glbProject.FeldNR_PV.BitAnzahl + " (" + GlobalFile.Language.GetString("*Project_Properties_Steuerwort_FeldNR") + ")\r\n";
                OnThreadSetOutput();
                Anzahl += 1;
                GlobalFile.glbProject.FeldNR_PV.GR = (short)tarGroup;
                GlobalFile.glbProject.FeldNR_PV.PV = (short)tarPV;
            }

            if (GlobalFile.glbProject.SystemTimer_PV.GR == srcGroup && GlobalFile.glbProject.SystemTimer_PV.PV == srcPV)
            {
                _notification = GlobalFile.Language.GetString("*frmMovePV_ReplacingPV") + ": " + GlobalFile.glbProject.SystemTimer_PV.ToString() + " -> " + tarGroup + "/" + tarPV + "/" + GlobalFile.glbProject.SystemTimer_PV.Offset + "/" + GlobalFile.glbProject.SystemTimer_PV.BitAnzahl + " (" + GlobalFile.Language.GetString("*Project_Properties_Steuerwort_SystemTimer") + ")\r\n";
                OnThreadSetOutput();
                Anzahl += 1;
                GlobalFile.glbProject.SystemTimer_PV.GR = (short)tarGroup;
                GlobalFile.glbProject.SystemTimer_PV.PV = (short)tarPV;
            }

            if (GlobalFile.glbProject.VDF_Auffrischen_PV.GR == srcGroup && GlobalFile.glbProject.VDF_Auffrischen_PV.PV == srcPV)
            {
                _notification = GlobalFile.Language.GetString("*frmMovePV_ReplacingPV") + ": " + GlobalFile.glbProject.VDF_Auffrischen_PV.ToString() + " -> " + tarGroup + "/" + tarPV + "/" + GlobalFile.glbProject.VDF_Auffrischen_PV.Offset + "/" + GlobalFile.glbProject.VDF_Auffrischen_PV.BitAnzahl + " (" + GlobalFile.Language.GetString("*Project_Properties_Steuerwort_VDFRefresh") + ")\r\n";
                OnThreadSetOutput();
                Anzahl += 1;
                GlobalFile.glbProject.VDF_Auffrischen_PV.GR = (short)tarGroup;
                GlobalFile.glbProject.VDF_Auffrischen_PV.PV = (short)tarPV;
            }

            if (GlobalFile.glbProject.Systemereignisse_PV.GR == srcGroup && GlobalFile.glbProject.Systemereignisse_PV.PV == srcPV)
            {
                _notification = GlobalFile.Language.GetString("*frmMovePV_ReplacingPV") + ": " + GlobalFile.glbProject.Systemereignisse_PV.ToString() + " -> " + tarGroup + "/" + tarPV + "/" + GlobalFile.glbProject.Systemereignisse_PV.Offset + "/" + GlobalFile.glbProject.Systemereignisse_PV.BitAnzahl + " (" + GlobalFile.Language.GetString("*Project_Properties_Steuerwort_SystemEreignisse") + ")\r\n";
                OnThreadSetOutput();
                Anzahl += 1;
                GlobalFile.glbProject.Systemereignisse_PV.GR = (short)tarGroup;
                GlobalFile.glbProject.Systemereignisse_PV.PV = (short)tarPV;
            }

            if (GlobalFile.glbProject.Layer_PV.GR == srcGroup && GlobalFile.glbProject.Layer_PV.PV == srcPV)
            {
                _notification = GlobalFile.Language.GetString("*frmMovePV_ReplacingPV") + ": " + GlobalFile.glbProject.Layer_PV.ToString() + " -> " + tarGroup + "/" + tarPV + "/" + GlobalFile.glbProject.Layer_PV.Offset + "/" + GlobalFile.glbProject.Layer_PV.BitAnzahl + " (" + GlobalFile.Language.GetString("*Project_Properties_Steuerwort_Layer") + ")\r\n";
                OnThreadSetOutput();
                Anzahl += 1;
                GlobalFile.glbProject.Layer_PV.GR = (short)tarGroup;
                GlobalFile.glbProject.Layer_PV.PV = (short)tarPV;
            }

            // MeldePV is walked in both dimensions, and null slots are skipped. pv refers to the
            // object stored in the slot, so setting pv.GR and pv.PV changes the table entry
            // itself; setting pv to null afterwards only drops the local reference. The message
            // numbers both indices from 1, with j + 1 as the text number and i + 1 as the PV.
            if (GlobalFile.glbProject.MeldePV is not null)
            {
                for (int i = 0, loopTo = GlobalFile.glbProject.MeldePV.GetLength(0) - 1; i <= loopTo; i++)
                {
                    for (int j = 0, loopTo1 = GlobalFile.glbProject.MeldePV.GetLength(1) - 1; j <= loopTo1; j++)
                    {
                        if (GlobalFile.glbProject.MeldePV[i, j] is not null)
                        {
                            var pv = GlobalFile.glbProject.MeldePV[i, j];
                            if (pv.GR == srcGroup && pv.PV == srcPV)
                            {
                                _notification = GlobalFile.Language.GetString("*frmMovePV_ReplacingPV") + ": " + pv.ToString() + " -> " + tarGroup + "/" + tarPV + "/" + pv.Offset + "/" + pv.BitAnzahl + " (" + GlobalFile.Language.GetString("*NotificationTextNr") + " " + Conversions.ToString(j + 1) + ", " + GlobalFile.Language.GetString("*VDFPV") + " " + Conversions.ToString(i + 1) + ")\r\n";
                                OnThreadSetOutput();
                                Anzahl += 1;
                                pv.GR = (short)tarGroup;
                                pv.PV = (short)tarPV;
                            }

                            pv = null;
                        }
                    }
                }
            }

            // FB parameters are searched only when the project's FB value is non-zero and
            // GLB_FB_LIST has entries. A parameter whose Anzahl is 0 or less counts as unused and
            // is skipped.
            if (GlobalFile.glbProject.FB != 0)
            {
                bool projektChanged = false;
                if (GlobalFile.GLB_FB_LIST.Count > 0)
                {
                    int i;
                    for (int i1 = 0, loopTo2 = GlobalFile.GLB_FB_LIST.Count - 1; i1 <= loopTo2; i1++)
                    {
                        // An exception inside one FB entry is swallowed, and the loop goes on with
                        // the next entry. Parameters already changed in that entry stay changed.
                        try
                        {
                            // The message starts with the FB number and the type's file name
                            // without extension. Each match in the same block appends its
                            // parameter description, so a second match reports both descriptions.
                            string strMessage = "FB " + ((structFB)GlobalFile.GLB_FB_LIST[i1]).NR + " " + Path.GetFileNameWithoutExtension(((structFB)GlobalFile.GLB_FB_LIST[i1]).Typ);
                            var loopTo3 = ((structFB)GlobalFile.GLB_FB_LIST[i1]).In_ParameterLength - 1;
                            for (i = 0; i <= loopTo3; i++)
                            {
                                var pv = ((structFB)GlobalFile.GLB_FB_LIST[i1]).In_Parameter[i];
                                if (pv.Anzahl > 0)
                                {
                                    if (pv.GR == srcGroup && pv.PV == srcPV)
                                    {
                                        // After GR and PV are changed, pv is written back into its
                                        // In_Parameter slot, and the parameter's other members
                                        // keep their values. The byte casts limit the target
                                        // values to 0 to 255.
                                        pv.GR = (byte)tarGroup;
                                        pv.PV = (byte)tarPV;
                                        ((structFB)GlobalFile.GLB_FB_LIST[i1]).In_Parameter[i] = pv;
                                        strMessage = strMessage + " -[ " + ((structFB)GlobalFile.GLB_FB_LIST[i1]).In_Parameter_Description[i] + " ] ";
                                        _notification = GlobalFile.Language.GetString("*frmMovePV_ReplacingPV") + ": " + strMessage + " -> " + tarGroup + "/" + tarPV + ", " + GlobalFile.Language.GetString("*VDFPV") + " " + Conversions.ToString(i1 + 1) + ")\r\n";
                                        OnThreadSetOutput();
                                        Anzahl += 1;
                                        projektChanged = true;
                                    }
                                }
                            }

                            var loopTo4 = ((structFB)GlobalFile.GLB_FB_LIST[i1]).Out_ParameterLength - 1;
                            for (i = 0; i <= loopTo4; i++)
                            {
                                var pv = ((structFB)GlobalFile.GLB_FB_LIST[i1]).Out_Parameter[i];
                                if (pv.Anzahl > 0)
                                {
                                    if (pv.GR == srcGroup && pv.PV == srcPV)
                                    {
                                        // Same write-back as for the input parameters, here into
                                        // Out_Parameter.
                                        pv.GR = (byte)tarGroup;
                                        pv.PV = (byte)tarPV;
                                        ((structFB)GlobalFile.GLB_FB_LIST[i1]).Out_Parameter[i] = pv;
                                        strMessage = strMessage + "-[ " + ((structFB)GlobalFile.GLB_FB_LIST[i1]).Out_Parameter_Description[i] + " ] ";
                                        _notification = GlobalFile.Language.GetString("*frmMovePV_ReplacingPV") + ": " + strMessage + " -> " + tarGroup + "/" + tarPV + ", " + GlobalFile.Language.GetString("*VDFPV") + " " + Conversions.ToString(i1 + 1) + ")\r\n";
                                        OnThreadSetOutput();
                                        Anzahl += 1;
                                        projektChanged = true;
                                    }
                                }
                            }
                        }
                        catch (Exception)
                        {
                        }
                    }
                }

                // The project change flag is set here only for FB parameter edits; the other edits
                // in this method do not call SetChangeFlag.
                if (projektChanged)
                {
                    GlobalFile.SetChangeFlag(true);
                }
            }

            // A source address with no match produces one "not in use" line, so an empty result is
            // visible in the details box.
            if (Anzahl <= 0)
            {
                _notification = GlobalFile.Language.GetString("*frmMovePV_PVNotInUse") + ": " + srcGroup + "/" + srcPV + "\r\n";
                OnThreadSetOutput();
            }

            return Anzahl;
        }

        /// <summary>
        /// Assigns VDF[srcGroup, srcPV] to VDF[tarGroup, tarPV] Anzahl times; both callers pass 1.
        /// In mode 2 it then resets every listed field of the source entry, gives it a new
        /// 16-element BitNamen array of empty strings and sets GeändertFlag. Modes 0 and 1 leave
        /// the source entry unchanged. The report line is written once, after the loop, in every
        /// mode.
        /// </summary>
        private void Move_VDF(int VDF_MODE, int srcGroup, int srcPV, int tarGroup, int tarPV, int Anzahl)
        {
            for (int i = 0, loopTo = Anzahl - 1; i <= loopTo; i++)
            {
                // The target entry is replaced, whatever it held before.
                GlobalFile.glbProject.VDF[tarGroup, tarPV] = GlobalFile.glbProject.VDF[srcGroup, srcPV];
                if (VDF_MODE == 2)
                {
                    GlobalFile.glbProject.VDF[srcGroup, srcPV].Anzahl = 0;
                    GlobalFile.glbProject.VDF[srcGroup, srcPV].DatenBereich = 0;
                    GlobalFile.glbProject.VDF[srcGroup, srcPV].FB = 0;
                    GlobalFile.glbProject.VDF[srcGroup, srcPV].StationsNR = 0;
                    GlobalFile.glbProject.VDF[srcGroup, srcPV].Kopplung = 0;
                    GlobalFile.glbProject.VDF[srcGroup, srcPV].Offset = 0;
                    GlobalFile.glbProject.VDF[srcGroup, srcPV].VariablenTyp = 0;
                    GlobalFile.glbProject.VDF[srcGroup, srcPV].sVorgabe = "";
                    GlobalFile.glbProject.VDF[srcGroup, srcPV].Vorgabe = 0;
                    GlobalFile.glbProject.VDF[srcGroup, srcPV].GlobalName = "";
                    GlobalFile.glbProject.VDF[srcGroup, srcPV].BitNamen = new string[16];
                    for (int j = 0; j <= 15; j++)
                        GlobalFile.glbProject.VDF[srcGroup, srcPV].BitNamen[j] = "";
                    GlobalFile.glbProject.VDF[srcGroup, srcPV].Intervall = 0;
                    GlobalFile.glbProject.VDF[srcGroup, srcPV].Modus = 0;
                    GlobalFile.glbProject.VDF[srcGroup, srcPV].MPI_NR = 0;
                    GlobalFile.glbProject.VDF[srcGroup, srcPV].Reserve = 0;
                    GlobalFile.glbProject.VDF[srcGroup, srcPV].SchreibenFlag = false;
                    GlobalFile.glbProject.VDF[srcGroup, srcPV].Wert = 0;
                    GlobalFile.glbProject.VDF[srcGroup, srcPV].GR = 0;
                    GlobalFile.glbProject.VDF[srcGroup, srcPV].PV = 0;
                    GlobalFile.glbProject.VDF[srcGroup, srcPV].GeändertFlag = true;
                }
            }

            _notification = GlobalFile.Language.GetString("*frmMovePV_ReplacingVDF") + ": " + srcGroup + "/" + srcPV + " -> " + tarGroup + "/" + tarPV + "\r\n";
            OnThreadSetOutput();
        }

        /// <summary>
        /// Close goes through frmMovePV_FormClosing, so the window state is saved. During a run
        /// this button is disabled.
        /// </summary>
        private void btnClose_Click(object sender, EventArgs e)
        {
            Close();
        }

        /// <summary>
        /// After a confirmation, locks the inputs, shows the status column and runs MovePVAddresses
        /// on a new thread, then loops on Application.DoEvents until that thread ends. The handler
        /// does not return until the run is over. Afterwards it restores the controls and resets
        /// the hand-off fields.
        /// </summary>
        private void btnStart_Click(object sender, EventArgs e)
        {
            // The details box is cleared before the question, so it is empty even when the user
            // answers No.
            rtbDetails.Text = string.Empty;
            var msgResult = Interaction.MsgBox(GlobalFile.Language.GetString("*MovePVWarning"), MsgBoxStyle.YesNo | MsgBoxStyle.Critical | MsgBoxStyle.Question);
            if (msgResult == MsgBoxResult.Yes)
            {
                btnClear.Enabled = false;
                btnStart.Enabled = false;
                btnClose.Enabled = false;
                btnAdd.Enabled = false;
                btnCancel.Enabled = true;
                grpPVSource.Enabled = false;
                grpPVTarget.Enabled = false;
                grpSingle.Enabled = false;
                grpOptions.Enabled = false;
                _working = true;
                // A marquee is used because the number of steps in a run is not counted in
                // advance.
                pgrProgress.Style = System.Windows.Forms.ProgressBarStyle.Marquee;
                pgrProgress.MarqueeAnimationSpeed = 30;
                dgvPVBlock.Columns[2].Visible = true;
                _working = true;
                // _dgv is set before the thread starts, so the first ThreadSetStatus call already
                // finds the grid.
                _dgv = dgvPVBlock;
                _thr = new System.Threading.Thread(MovePVAddresses);
                _thr.Start();
                // Pumping messages here lets the worker's Invoke calls run on this thread. It also
                // keeps the form painting and lets btnCancel's Click be handled while the worker
                // runs.
                while (_thr.IsAlive)
                {
                    System.Windows.Forms.Application.DoEvents();
                }

                pgrProgress.Style = System.Windows.Forms.ProgressBarStyle.Continuous;
                pgrProgress.MarqueeAnimationSpeed = 0;
                btnClear.Enabled = true;
                // After a complete run Start stays disabled until new rows are added. After a
                // cancelled run runFinished is still false, so Start is enabled again.
                btnStart.Enabled = !runFinished;
                btnClose.Enabled = true;
                btnAdd.Enabled = true;
                btnCancel.Enabled = false;
                grpPVSource.Enabled = true;
                grpPVTarget.Enabled = true;
                grpSingle.Enabled = true;
                grpOptions.Enabled = true;
                _working = false;
                // With _dgv null, ThreadSetStatus ignores any later call. Clearing _notification
                // and _currentRowIndex leaves no value from this run for the next one.
                _dgv = null;
                _status = false;
                _notification = string.Empty;
                _currentRowIndex = 0;
            }
        }

        /// <summary>
        /// Empties the queue and hides the status column until the next run.
        /// </summary>
        private void btnClear_Click(object sender, EventArgs e)
        {
            dgvPVBlock.Columns[2].Visible = false;
            dgvPVBlock.Rows.Clear();
        }

        /// <summary>
        /// Checks the range inputs and appends one queue row. The first two columns get readable
        /// text. The row's tag gets six numbers, read back by MovePVAddresses in this order: source
        /// group, source minimum, source maximum, target group, target minimum, target maximum.
        /// </summary>
        private void btnAdd_Click(object sender, EventArgs e)
        {
            try
            {
                // The first add after a finished run starts a new batch, so the old rows and their
                // status icons are removed.
                if (runFinished)
                {
                    dgvPVBlock.Rows.Clear();
                    runFinished = false;
                }

                // SelectedIndex equals the group number because of how GetVDFGroups fills the
                // lists. An index of -1, when nothing is selected, fails the range check below.
                int sourceGroup =cmbSourceGroup.SelectedIndex;
                int sourcePVMin = Conversions.ToInteger(nudSourcePV1.Value);
                int sourcePVMax = Conversions.ToInteger(nudSourcePV2.Value);
                int targetGroup = cmbTargetGroup.SelectedIndex;
                int targetPVMin = Conversions.ToInteger(nudTargetPV1.Value);
                int targetPVMax = Conversions.ToInteger(nudTargetPV2.Value);
                bool addOk = false;
                if (sourceGroup >= 0 && sourceGroup <= 255)
                {
                    if (targetGroup >= 0 && targetGroup <= 255)
                    {
                        // A row that would map a range onto itself, with the same group, minimum
                        // and maximum, is rejected.
                        if (sourceGroup != targetGroup || sourcePVMin != targetPVMin || sourcePVMax != targetPVMax)
                        {
                            if (sourcePVMin <= sourcePVMax && targetPVMin <= targetPVMax)
                            {
                                int diffSrc = sourcePVMax - sourcePVMin;
                                int diffTar = targetPVMax - targetPVMin;
                                // Both ranges must have the same width. Source 10 to 12 and target
                                // 20 to 22 both have a difference of 2 and are accepted; target 20
                                // to 23 is rejected. nudTargetPV2 is read-only and set by
                                // nudSourcePV1_ValueChanged, so a mismatch comes from a value that
                                // handler could not set.
                                if (diffSrc == diffTar)
                                {
                                    addOk = true;
                                    dgvPVBlock.Rows.Add();
                                    int indx = dgvPVBlock.RowCount - 1;
                                    // The row header shows a 1-based row number.
                                    dgvPVBlock.Rows[indx].HeaderCell.Value = Conversions.ToString(indx + 1);
                                    var dgv = dgvPVBlock;
                                    // A range row reads "PV 10-12"; a one-address row, where the
                                    // difference is 0, reads just "PV 10".
                                    if (diffSrc > 0)
                                    {
                                        dgv[0, indx].Value = GlobalFile.Language.GetString("*VDFGruppe") + " " + sourceGroup + ", " + GlobalFile.Language.GetString("*VDFPV") + " " + sourcePVMin + "-" + sourcePVMax;
                                        dgv[1, indx].Value = GlobalFile.Language.GetString("*VDFGruppe") + " " + targetGroup + ", " + GlobalFile.Language.GetString("*VDFPV") + " " + targetPVMin + "-" + targetPVMax;
                                    }
                                    else
                                    {
                                        dgv[0, indx].Value = GlobalFile.Language.GetString("*VDFGruppe") + " " + sourceGroup + ", " + GlobalFile.Language.GetString("*VDFPV") + " " + sourcePVMin;
                                        dgv[1, indx].Value = GlobalFile.Language.GetString("*VDFGruppe") + " " + targetGroup + ", " + GlobalFile.Language.GetString("*VDFPV") + " " + targetPVMin;
                                    }

                                    // A null status cell stays blank because of the NullValue
                                    // setting in frmMovePV_Load.
                                    dgv[2, indx].Value = null;
                                    dgv.Rows[indx].Tag = new[] { sourceGroup, sourcePVMin, sourcePVMax, targetGroup, targetPVMin, targetPVMax };
                                    // Making the new row current scrolls it into view.
                                    dgvPVBlock.CurrentCell = dgvPVBlock[0, indx];
                                }
                            }
                        }
                    }
                }

                // Any failed check gives one common "invalid input" message and adds no row.
                if (!addOk)
                {
                    Interaction.MsgBox(GlobalFile.Language.GetString("*frmMovePV_InvalidInput"), MsgBoxStyle.Exclamation);
                }
            }
            catch (Exception ex)
            {
                GlobalFile.WriteToErrorLog(ex.ToString());
                Interaction.MsgBox(ex.ToString(), MsgBoxStyle.OkOnly);
            }
        }

        /// <summary>
        /// Body of the worker thread. It picks the VDF mode, walks the queue rows in order, handles
        /// each by the type of its tag, marks each handled row with its result, and at the end
        /// reports the total. Range tags are checked again with the rules of btnAdd_Click. Rows
        /// that fail, or whose tag is neither int[] nor PVADR[], are skipped without a status icon.
        /// Only a run that gets through every row sets runFinished.
        /// </summary>
        private void MovePVAddresses()
        {
            try
            {
                int movePVs = 0;
                if (dgvPVBlock.RowCount > 0)
                {
                    // VDF_Mode stays 0 only when neither radio button is checked. The mode stays
                    // fixed for the whole run because grpOptions is disabled while the run lasts.
                    VDF_Mode = 0;
                    if (RadioButton2.Checked)
                    {
                        VDF_Mode = 1;
                    }

                    if (RadioButton3.Checked)
                    {
                        VDF_Mode = 2;
                    }

                    for (int idxRow = 0, loopTo = dgvPVBlock.RowCount - 1; idxRow <= loopTo; idxRow++)
                    {
                        // _currentRowIndex is set before the row is processed, so
                        // OnThreadSetStatus marks this row and not the previous one.
                        _currentRowIndex = idxRow;
                        if (dgvPVBlock.Rows[idxRow].Tag is not null)
                        {
                            if (dgvPVBlock.Rows[idxRow].Tag is int[])
                            {
                                var varArray = (int[])dgvPVBlock.Rows[idxRow].Tag;
                                if (varArray is not null && varArray.Length == 6)
                                {
                                    int sourceGroup = varArray[0];
                                    int sourcePVMin = varArray[1];
                                    int sourcePVMax = varArray[2];
                                    int targetGroup = varArray[3];
                                    int targetPVMin = varArray[4];
                                    int targetPVMax = varArray[5];
                                    // Same checks as in btnAdd_Click: both groups from 0 to 255,
                                    // ranges not identical, minimum not above maximum, and equal
                                    // width.
                                    if (sourceGroup >= 0 && sourceGroup <= 255 && targetGroup >= 0 && targetGroup <= 255)
                                    {
                                        if (sourceGroup != targetGroup || sourcePVMin != targetPVMin || sourcePVMax != targetPVMax)
                                        {
                                            if (sourcePVMin <= sourcePVMax && targetPVMin <= targetPVMax && sourcePVMax - sourcePVMin == targetPVMax - targetPVMin)
                                            {
                                                int diff = sourcePVMax - sourcePVMin;
                                                int numReplaced = 0;
                                                // Inclusive loop, so diff + 1 addresses are moved
                                                // pairwise. Example: source 10..12 and target 20..22
                                                // give three calls: 10→20, 11→21, 12→22. Within one
                                                // group an upward shift runs from the top address down.
                                                for (int i = 0, loopTo1 = diff; i <= loopTo1; i++)
                                                {
                                                    // Without this reversal, a shift by one within a
                                                    // group would move addresses twice. With group 1, PV
                                                    // 10 to 11 moved to 11 to 12, going upward would
                                                    // first move 10 to 11 and then move 11 to 12,
                                                    // catching both the original PV 11 uses and the ones
                                                    // just moved. Going top-down moves 11 to 12 first,
                                                    // then 10 to 11. A downward shift is safe going
                                                    // upward.
                                                    int k = sourceGroup == targetGroup && targetPVMin > sourcePVMin ? diff - i : i;
                                                    numReplaced += MovePVBlock(sourceGroup, sourcePVMin + k, targetGroup, targetPVMin + k);
                                                }

                                                // A row counts as successful when any address in its
                                                // range was replaced. The per-row count is added to
                                                // the run total.
                                                _status = numReplaced > 0;
                                                OnThreadSetStatus();
                                                movePVs += numReplaced;
                                            }
                                        }
                                    }
                                }
                            }
                            else if (dgvPVBlock.Rows[idxRow].Tag is PVADR[])
                            {
                                // Rows from btnAddSingle carry the old and the new address as a
                                // two-element PVADR array.
                                var varArray = (PVADR[])dgvPVBlock.Rows[idxRow].Tag;
                                if (varArray is not null && varArray.Length == 2)
                                {
                                    if (varArray[0] is not null && varArray[1] is not null)
                                    {
                                        int numReplaced = MoveSinglePV(varArray[0], varArray[1]);
                                        _status = numReplaced > 0;
                                        OnThreadSetStatus();
                                        movePVs += numReplaced;
                                    }
                                }
                            }
                        }
                    }

                    // The leading line break separates the total from the per-address lines.
                    _notification = "\r\n" + movePVs + " " + GlobalFile.Language.GetString("*frmMovePV_replaceCount");
                    OnThreadSetOutput();
                    runFinished = true;
                }
            }
            catch (System.Threading.ThreadAbortException)
            {
                // ignore
            }
            catch (Exception ex)
            {
                // Any other error ends the run with runFinished still false. The error is logged
                // and shown in a message box.
                GlobalFile.WriteToErrorLog(ex.ToString());
                Interaction.MsgBox(ex.ToString(), MsgBoxStyle.OkOnly);
            }
        }

        /// <summary>
        /// Replaces one exact address, matching group, PV, offset and bit count, with the complete
        /// new address, and returns the number of uses changed. Unlike MovePVBlock, offset and bit
        /// count are overwritten too. For example, replacing group 3, PV 10, offset 0, bit count 16
        /// changes only uses that have exactly those four values. Errors are logged, shown, and
        /// make the method return 0.
        /// </summary>
        private int MoveSinglePV(PVADR oldPV, PVADR newPV)
        {
            int movedCount = 0;
            try
            {
                // Null or identical addresses produce a message and return 0 without touching the
                // project.
                if (oldPV is null || newPV is null)
                {
                    _notification = GlobalFile.Language.GetString("*frmMovePV_NoPV") + "\r\n";
                    OnThreadSetOutput();
                    return movedCount;
                }

                if (oldPV.GR == newPV.GR && oldPV.PV == newPV.PV && oldPV.Offset == newPV.Offset && oldPV.BitAnzahl == newPV.BitAnzahl)
                {
                    _notification = GlobalFile.Language.GetString("*frmMovePV_PVEqual") + "\r\n";
                    OnThreadSetOutput();
                    return movedCount;
                }

                foreach (Feld fld in GlobalFile.glbProject.fieldProperties)
                {
                    // Same picture-range filter as in MovePVBlock. With Chk_Pictures unchecked, no
                    // field is searched.
                    if (Chk_Pictures.Checked && Conversions.ToDecimal(fld.BildNr) >= nudPicFrom.Value && Conversions.ToDecimal(fld.BildNr) <= nudPicTo.Value)
                    {
                        var properties = TypeDescriptor.GetProperties(fld);
                        foreach (PropertyDescriptor property in properties)
                        {
                            if (property.PropertyType.ToString().Contains("PVADR"))
                            {
                                var pv = (PVADR)property.GetValue(fld);
                                if (pv.GR == oldPV.GR && pv.PV == oldPV.PV && pv.Offset == oldPV.Offset && pv.BitAnzahl == oldPV.BitAnzahl)
                                {
                                    _notification = GlobalFile.Language.GetString("*frmMovePV_ReplacingPV") + ": " + oldPV.ToString() + " -> " + newPV.ToString() + " (" + GlobalFile.Language.GetString("*Picture_Generell") + " " + fld.BildNr + ", " + GlobalFile.Language.GetString("*Field_Generell") + ": " + fld.FeldNummer + ")\r\n";
                                    OnThreadSetOutput();
                                    property.SetValue(fld, newPV);
                                    movedCount += 1;
                                }
                            }
                        }
                    }
                }

                // The VDF table is indexed by group and PV only. An address that changes only its
                // offset or bit count leaves the VDF table alone.
                if (Chk_VDF.Checked && (oldPV.GR != newPV.GR || oldPV.PV != newPV.PV))
                {
                    Move_VDF(VDF_Mode, oldPV.GR, oldPV.PV, newPV.GR, newPV.PV, 1);
                }

                if (!Chk_Project.Checked)
                {
                    return movedCount;
                }

                // Here all four recipe arrays must match, and all four are rewritten. Group, PV
                // and offset are cast to byte, so values above 255 do not fit.
                for (int i = 0; i <= 15; i++)
                {
                    if (GlobalFile.glbProject.Rezept1[i] == oldPV.GR && GlobalFile.glbProject.Rezept2[i] == oldPV.PV && GlobalFile.glbProject.Rezept3[i] == oldPV.Offset && GlobalFile.glbProject.Rezept4[i] == oldPV.BitAnzahl)
                    {
                        _notification = GlobalFile.Language.GetString("*frmMovePV_ReplacingPV") + ": " + oldPV.ToString() + " -> " + newPV.ToString() + " (" + GlobalFile.Language.GetString("*RezeptSegment") + " " + i.ToString() + ")\r\n";
                        OnThreadSetOutput();
                        movedCount += 1;
                        GlobalFile.glbProject.Rezept1[i] = (byte)newPV.GR;
                        GlobalFile.glbProject.Rezept2[i] = (byte)newPV.PV;
                        GlobalFile.glbProject.Rezept3[i] = (byte)newPV.Offset;
                        GlobalFile.glbProject.Rezept4[i] = newPV.BitAnzahl;
                    }
                }

                // The unset protocol address "0/0/0/0" is skipped here as well.
                if (Operators.CompareString(GlobalFile.MakeStringFromPV(GlobalFile.glbProject.ProtokollPV), "0/0/0/0", false) != 0 && GlobalFile.glbProject.ProtokollPV.GR == oldPV.GR && GlobalFile.glbProject.ProtokollPV.PV == oldPV.PV && GlobalFile.glbProject.ProtokollPV.Offset == oldPV.Offset && GlobalFile.glbProject.ProtokollPV.BitAnzahl == oldPV.BitAnzahl)
                {
                    _notification = GlobalFile.Language.GetString("*frmMovePV_ReplacingPV") + ": " + oldPV.ToString() + " -> " + newPV.ToString() + " (" + GlobalFile.Language.GetString("*frmMovePV_ProtokollPV") + ")\r\n";
                    OnThreadSetOutput();
                    movedCount += 1;
                    GlobalFile.glbProject.ProtokollPV.GR = newPV.GR;
                    GlobalFile.glbProject.ProtokollPV.PV = newPV.PV;
                    GlobalFile.glbProject.ProtokollPV.Offset = newPV.Offset;
                    GlobalFile.glbProject.ProtokollPV.BitAnzahl = newPV.BitAnzahl;
                }

                // Each of the following settings must match in all four parts, and all four parts
                // are overwritten with newPV's values.
                if (GlobalFile.glbProject.MeldeBits_PV.GR == oldPV.GR && GlobalFile.glbProject.MeldeBits_PV.PV == oldPV.PV && GlobalFile.glbProject.MeldeBits_PV.Offset == oldPV.Offset && GlobalFile.glbProject.MeldeBits_PV.BitAnzahl == oldPV.BitAnzahl)
                {
                    _notification = GlobalFile.Language.GetString("*frmMovePV_ReplacingPV") + ": " + oldPV.ToString() + " -> " + newPV.ToString() + " (" + GlobalFile.Language.GetString("*frmOption_MeldeSystem_lblMeldeBits") + ")\r\n";
                    OnThreadSetOutput();
                    movedCount += 1;
                    GlobalFile.glbProject.MeldeBits_PV.GR = newPV.GR;
                    GlobalFile.glbProject.MeldeBits_PV.PV = newPV.PV;
                    GlobalFile.glbProject.MeldeBits_PV.Offset = newPV.Offset;
                    GlobalFile.glbProject.MeldeBits_PV.BitAnzahl = newPV.BitAnzahl;
                }

                if (GlobalFile.glbProject.MeldeQuittierung_PV.GR == oldPV.GR && GlobalFile.glbProject.MeldeQuittierung_PV.PV == oldPV.PV && GlobalFile.glbProject.MeldeQuittierung_PV.Offset == oldPV.Offset && GlobalFile.glbProject.MeldeQuittierung_PV.BitAnzahl == oldPV.BitAnzahl)
                {
                    _notification = GlobalFile.Language.GetString("*frmMovePV_ReplacingPV") + ": " + oldPV.ToString() + " -> " + newPV.ToString() + " (" + GlobalFile.Language.GetString("*frmOption_MeldeSystem_lblQuittBits") + ")\r\n";
                    OnThreadSetOutput();
                    movedCount += 1;
                    GlobalFile.glbProject.MeldeQuittierung_PV.GR = newPV.GR;
                    GlobalFile.glbProject.MeldeQuittierung_PV.PV = newPV.PV;
                    GlobalFile.glbProject.MeldeQuittierung_PV.Offset = newPV.Offset;
                    GlobalFile.glbProject.MeldeQuittierung_PV.BitAnzahl = newPV.BitAnzahl;
                }

                if (GlobalFile.glbProject.MeldeRückmeldung_PV.GR == oldPV.GR && GlobalFile.glbProject.MeldeRückmeldung_PV.PV == oldPV.PV && GlobalFile.glbProject.MeldeRückmeldung_PV.Offset == oldPV.Offset && GlobalFile.glbProject.MeldeRückmeldung_PV.BitAnzahl == oldPV.BitAnzahl)
                {
                    _notification = GlobalFile.Language.GetString("*frmMovePV_ReplacingPV") + ": " + oldPV.ToString() + " -> " + newPV.ToString() + " (" + GlobalFile.Language.GetString("*frmOption_MeldeSystem_lblRückBits") + ")\r\n";
                    OnThreadSetOutput();
                    movedCount += 1;
                    GlobalFile.glbProject.MeldeRückmeldung_PV.GR = newPV.GR;
                    GlobalFile.glbProject.MeldeRückmeldung_PV.PV = newPV.PV;
                    GlobalFile.glbProject.MeldeRückmeldung_PV.Offset = newPV.Offset;
                    GlobalFile.glbProject.MeldeRückmeldung_PV.BitAnzahl = newPV.BitAnzahl;
                }

                if (GlobalFile.glbProject.MeldeSammelMeldung_PV.GR == oldPV.GR && GlobalFile.glbProject.MeldeSammelMeldung_PV.PV == oldPV.PV && GlobalFile.glbProject.MeldeSammelMeldung_PV.Offset == oldPV.Offset && GlobalFile.glbProject.MeldeSammelMeldung_PV.BitAnzahl == oldPV.BitAnzahl)
                {
                    _notification = GlobalFile.Language.GetString("*frmMovePV_ReplacingPV") + ": " + oldPV.ToString() + " -> " + newPV.ToString() + " (" + GlobalFile.Language.GetString("*frmOption_MeldeSystem_lblSammelAddrVon") + ")\r\n";
                    OnThreadSetOutput();
                    movedCount += 1;
                    GlobalFile.glbProject.MeldeSammelMeldung_PV.GR = newPV.GR;
                    GlobalFile.glbProject.MeldeSammelMeldung_PV.PV = newPV.PV;
                    GlobalFile.glbProject.MeldeSammelMeldung_PV.Offset = newPV.Offset;
                    GlobalFile.glbProject.MeldeSammelMeldung_PV.BitAnzahl = newPV.BitAnzahl;
                }

                if (GlobalFile.glbProject.MeldeFernSammelquittierung_PV.GR == oldPV.GR && GlobalFile.glbProject.MeldeFernSammelquittierung_PV.PV == oldPV.PV && GlobalFile.glbProject.MeldeFernSammelquittierung_PV.Offset == oldPV.Offset && GlobalFile.glbProject.MeldeFernSammelquittierung_PV.BitAnzahl == oldPV.BitAnzahl)
                {
                    _notification = GlobalFile.Language.GetString("*frmMovePV_ReplacingPV") + ": " + oldPV.ToString() + " -> " + newPV.ToString() + " (" + GlobalFile.Language.GetString("*frmOption_MeldeSystem_lblFernSammel") + ")\r\n";
                    OnThreadSetOutput();
                    movedCount += 1;
                    GlobalFile.glbProject.MeldeFernSammelquittierung_PV.GR = newPV.GR;
                    GlobalFile.glbProject.MeldeFernSammelquittierung_PV.PV = newPV.PV;
                    GlobalFile.glbProject.MeldeFernSammelquittierung_PV.Offset = newPV.Offset;
                    GlobalFile.glbProject.MeldeFernSammelquittierung_PV.BitAnzahl = newPV.BitAnzahl;
                }

                if (GlobalFile.glbProject.MeldeBildMeldung_PV.GR == oldPV.GR && GlobalFile.glbProject.MeldeBildMeldung_PV.PV == oldPV.PV && GlobalFile.glbProject.MeldeBildMeldung_PV.Offset == oldPV.Offset && GlobalFile.glbProject.MeldeBildMeldung_PV.BitAnzahl == oldPV.BitAnzahl)
                {
                    _notification = GlobalFile.Language.GetString("*frmMovePV_ReplacingPV") + ": " + oldPV.ToString() + " -> " + newPV.ToString() + " (" + GlobalFile.Language.GetString("*frmOption_MeldeSystem_lblBildMeld") + ")\r\n";
                    OnThreadSetOutput();
                    movedCount += 1;
                    GlobalFile.glbProject.MeldeBildMeldung_PV.GR = newPV.GR;
                    GlobalFile.glbProject.MeldeBildMeldung_PV.PV = newPV.PV;
                    GlobalFile.glbProject.MeldeBildMeldung_PV.Offset = newPV.Offset;
                    GlobalFile.glbProject.MeldeBildMeldung_PV.BitAnzahl = newPV.BitAnzahl;
                }

                if (GlobalFile.glbProject.MeldeAkustikMeldung_PV.GR == oldPV.GR && GlobalFile.glbProject.MeldeAkustikMeldung_PV.PV == oldPV.PV && GlobalFile.glbProject.MeldeAkustikMeldung_PV.Offset == oldPV.Offset && GlobalFile.glbProject.MeldeAkustikMeldung_PV.BitAnzahl == oldPV.BitAnzahl)
                {
                    _notification = GlobalFile.Language.GetString("*frmMovePV_ReplacingPV") + ": " + oldPV.ToString() + " -> " + newPV.ToString() + " (" + GlobalFile.Language.GetString("*frmOption_MeldeSystem_lblAkMeld") + ")\r\n";
                    OnThreadSetOutput();
                    movedCount += 1;
                    GlobalFile.glbProject.MeldeAkustikMeldung_PV.GR = newPV.GR;
                    GlobalFile.glbProject.MeldeAkustikMeldung_PV.PV = newPV.PV;
                    GlobalFile.glbProject.MeldeAkustikMeldung_PV.Offset = newPV.Offset;
                    GlobalFile.glbProject.MeldeAkustikMeldung_PV.BitAnzahl = newPV.BitAnzahl;
                }
                if (GlobalFile.glbProject.Sprache_PV.GR == oldPV.GR && GlobalFile.glbProject.Sprache_PV.PV == oldPV.PV && GlobalFile.glbProject.Sprache_PV.Offset == oldPV.Offset && GlobalFile.glbProject.Sprache_PV.BitAnzahl == oldPV.BitAnzahl)
                {
                    _notification = GlobalFile.Language.GetString("*frmMovePV_ReplacingPV") + ": " + oldPV.ToString() + " -> " + newPV.ToString() + " (" + GlobalFile.Language.GetString("*Project_Properties_Sprachsteuerung") + ")\r\n";
                    OnThreadSetOutput();
                    movedCount += 1;
                    GlobalFile.glbProject.Sprache_PV.GR = newPV.GR;
                    GlobalFile.glbProject.Sprache_PV.PV = newPV.PV;
                    GlobalFile.glbProject.Sprache_PV.Offset = newPV.Offset;
                    GlobalFile.glbProject.Sprache_PV.BitAnzahl = newPV.BitAnzahl;
                }

                if (GlobalFile.glbProject.TagMon.GR == oldPV.GR && GlobalFile.glbProject.TagMon.PV == oldPV.PV && GlobalFile.glbProject.TagMon.Offset == oldPV.Offset && GlobalFile.glbProject.TagMon.BitAnzahl == oldPV.BitAnzahl)
                {
                    _notification = GlobalFile.Language.GetString("*frmMovePV_ReplacingPV") + ": " + oldPV.ToString() + " -> " + newPV.ToString() + " (" + GlobalFile.Language.GetString("*Project_Properties_Projekt_Zeit_Tag_Monat") + ")\r\n";
                    OnThreadSetOutput();
                    movedCount += 1;
                    GlobalFile.glbProject.TagMon.GR = newPV.GR;
                    GlobalFile.glbProject.TagMon.PV = newPV.PV;
                    GlobalFile.glbProject.TagMon.Offset = newPV.Offset;
                    GlobalFile.glbProject.TagMon.BitAnzahl = newPV.BitAnzahl;
                }

                if (GlobalFile.glbProject.StdMin.GR == oldPV.GR && GlobalFile.glbProject.StdMin.PV == oldPV.PV && GlobalFile.glbProject.StdMin.Offset == oldPV.Offset && GlobalFile.glbProject.StdMin.BitAnzahl == oldPV.BitAnzahl)
                {
                    _notification = GlobalFile.Language.GetString("*frmMovePV_ReplacingPV") + ": " + oldPV.ToString() + " -> " + newPV.ToString() + " (" + GlobalFile.Language.GetString("*Project_Properties_Projekt_Zeit_Stunde_Minute") + ")\r\n";
                    OnThreadSetOutput();
                    movedCount += 1;
                    GlobalFile.glbProject.StdMin.GR = newPV.GR;
                    GlobalFile.glbProject.StdMin.PV = newPV.PV;
                    GlobalFile.glbProject.StdMin.Offset = newPV.Offset;
                    GlobalFile.glbProject.StdMin.BitAnzahl = newPV.BitAnzahl;
                }

                if (GlobalFile.glbProject.BildNr_PV.GR == oldPV.GR && GlobalFile.glbProject.BildNr_PV.PV == oldPV.PV && GlobalFile.glbProject.BildNr_PV.Offset == oldPV.Offset && GlobalFile.glbProject.BildNr_PV.BitAnzahl == oldPV.BitAnzahl)
                {
                    _notification = GlobalFile.Language.GetString("*frmMovePV_ReplacingPV") + ": " + oldPV.ToString() + " -> " + newPV.ToString() + " (" + GlobalFile.Language.GetString("*Project_Properties_Steuerwort_BildNR") + ")\r\n";
                    OnThreadSetOutput();
                    movedCount += 1;
                    GlobalFile.glbProject.BildNr_PV.GR = newPV.GR;
                    GlobalFile.glbProject.BildNr_PV.PV = newPV.PV;
                    GlobalFile.glbProject.BildNr_PV.Offset = newPV.Offset;
                    GlobalFile.glbProject.BildNr_PV.BitAnzahl = newPV.BitAnzahl;
                }

                if (GlobalFile.glbProject.RemoteBildNr_PV.GR == oldPV.GR && GlobalFile.glbProject.RemoteBildNr_PV.PV == oldPV.PV && GlobalFile.glbProject.RemoteBildNr_PV.Offset == oldPV.Offset && GlobalFile.glbProject.RemoteBildNr_PV.BitAnzahl == oldPV.BitAnzahl)
                {
                    _notification = GlobalFile.Language.GetString("*frmMovePV_ReplacingPV") + ": " + oldPV.ToString() + " -> " + newPV.ToString() + " (" + GlobalFile.Language.GetString("*Project_Properties_Steuerwort_RemoteBild") + ")\r\n";
                    OnThreadSetOutput();
                    movedCount += 1;
                    GlobalFile.glbProject.RemoteBildNr_PV.GR = newPV.GR;
                    GlobalFile.glbProject.RemoteBildNr_PV.PV = newPV.PV;
                    GlobalFile.glbProject.RemoteBildNr_PV.Offset = newPV.Offset;
                    GlobalFile.glbProject.RemoteBildNr_PV.BitAnzahl = newPV.BitAnzahl;
                }

                if (GlobalFile.glbProject.FeldNR_PV.GR == oldPV.GR && GlobalFile.glbProject.FeldNR_PV.PV == oldPV.PV && GlobalFile.glbProject.FeldNR_PV.Offset == oldPV.Offset && GlobalFile.glbProject.FeldNR_PV.BitAnzahl == oldPV.BitAnzahl)
                {
                    _notification = GlobalFile.Language.GetString("*frmMovePV_ReplacingPV") + ": " + oldPV.ToString() + " -> " + newPV.ToString() + " (" + GlobalFile.Language.GetString("*Project_Properties_Steuerwort_FeldNR") + ")\r\n";
                    OnThreadSetOutput();
                    movedCount += 1;
                    GlobalFile.glbProject.FeldNR_PV.GR = newPV.GR;
                    GlobalFile.glbProject.FeldNR_PV.PV = newPV.PV;
                    GlobalFile.glbProject.FeldNR_PV.Offset = newPV.Offset;
                    GlobalFile.glbProject.FeldNR_PV.BitAnzahl = newPV.BitAnzahl;
                }

                if (GlobalFile.glbProject.SystemTimer_PV.GR == oldPV.GR && GlobalFile.glbProject.SystemTimer_PV.PV == oldPV.PV && GlobalFile.glbProject.SystemTimer_PV.Offset == oldPV.Offset && GlobalFile.glbProject.SystemTimer_PV.BitAnzahl == oldPV.BitAnzahl)
                {
                    _notification = GlobalFile.Language.GetString("*frmMovePV_ReplacingPV") + ": " + oldPV.ToString() + " -> " + newPV.ToString() + " (" + GlobalFile.Language.GetString("*Project_Properties_Steuerwort_SystemTimer") + ")\r\n";
                    OnThreadSetOutput();
                    movedCount += 1;
                    GlobalFile.glbProject.SystemTimer_PV.GR = newPV.GR;
                    GlobalFile.glbProject.SystemTimer_PV.PV = newPV.PV;
                    GlobalFile.glbProject.SystemTimer_PV.Offset = newPV.Offset;
                    GlobalFile.glbProject.SystemTimer_PV.BitAnzahl = newPV.BitAnzahl;
                }

                if (GlobalFile.glbProject.VDF_Auffrischen_PV.GR == oldPV.GR && GlobalFile.glbProject.VDF_Auffrischen_PV.PV == oldPV.PV && GlobalFile.glbProject.VDF_Auffrischen_PV.Offset == oldPV.Offset && GlobalFile.glbProject.VDF_Auffrischen_PV.BitAnzahl == oldPV.BitAnzahl)
                {
                    _notification = GlobalFile.Language.GetString("*frmMovePV_ReplacingPV") + ": " + oldPV.ToString() + " -> " + newPV.ToString() + " (" + GlobalFile.Language.GetString("*Project_Properties_Steuerwort_VDFRefresh") + ")\r\n";
                    OnThreadSetOutput();
                    movedCount += 1;
                    GlobalFile.glbProject.VDF_Auffrischen_PV.GR = newPV.GR;
                    GlobalFile.glbProject.VDF_Auffrischen_PV.PV = newPV.PV;
                    GlobalFile.glbProject.VDF_Auffrischen_PV.Offset = newPV.Offset;
                    GlobalFile.glbProject.VDF_Auffrischen_PV.BitAnzahl = newPV.BitAnzahl;
                }

                if (GlobalFile.glbProject.Systemereignisse_PV.GR == oldPV.GR && GlobalFile.glbProject.Systemereignisse_PV.PV == oldPV.PV && GlobalFile.glbProject.Systemereignisse_PV.Offset == oldPV.Offset && GlobalFile.glbProject.Systemereignisse_PV.BitAnzahl == oldPV.BitAnzahl)
                {
                    _notification = GlobalFile.Language.GetString("*frmMovePV_ReplacingPV") + ": " + oldPV.ToString() + " -> " + newPV.ToString() + " (" + GlobalFile.Language.GetString("*Project_Properties_Steuerwort_SystemEreignisse") + ")\r\n";
                    OnThreadSetOutput();
                    movedCount += 1;
                    GlobalFile.glbProject.Systemereignisse_PV.GR = newPV.GR;
                    GlobalFile.glbProject.Systemereignisse_PV.PV = newPV.PV;
                    GlobalFile.glbProject.Systemereignisse_PV.Offset = newPV.Offset;
                    GlobalFile.glbProject.Systemereignisse_PV.BitAnzahl = newPV.BitAnzahl;
                }
                if (GlobalFile.glbProject.Layer_PV.GR == oldPV.GR && GlobalFile.glbProject.Layer_PV.PV == oldPV.PV && GlobalFile.glbProject.Layer_PV.Offset == oldPV.Offset && GlobalFile.glbProject.Layer_PV.BitAnzahl == oldPV.BitAnzahl)
                {
                    _notification = GlobalFile.Language.GetString("*frmMovePV_ReplacingPV") + ": " + oldPV.ToString() + " -> " + newPV.ToString() + " (" + GlobalFile.Language.GetString("*Project_Properties_Steuerwort_Layer") + ")\r\n";
                    OnThreadSetOutput();
                    movedCount += 1;
                    GlobalFile.glbProject.Layer_PV.GR = newPV.GR;
                    GlobalFile.glbProject.Layer_PV.PV = newPV.PV;
                    GlobalFile.glbProject.Layer_PV.Offset = newPV.Offset;
                    GlobalFile.glbProject.Layer_PV.BitAnzahl = newPV.BitAnzahl;
                }

                // Same walk over MeldePV as in MovePVBlock, but with the full four-part
                // comparison, and all four fields are written into the slot's object.
                if (GlobalFile.glbProject.MeldePV is not null)
                {
                    for (int i = 0, loopTo = GlobalFile.glbProject.MeldePV.GetLength(0) - 1; i <= loopTo; i++)
                    {
                        for (int j = 0, loopTo1 = GlobalFile.glbProject.MeldePV.GetLength(1) - 1; j <= loopTo1; j++)
                        {
                            if (GlobalFile.glbProject.MeldePV[i, j] is not null)
                            {
                                var pv = GlobalFile.glbProject.MeldePV[i, j];
                                if (pv.GR == oldPV.GR && pv.PV == oldPV.PV && pv.Offset == oldPV.Offset && pv.BitAnzahl == oldPV.BitAnzahl)
                                {
                                    _notification = GlobalFile.Language.GetString("*frmMovePV_ReplacingPV") + ": " + oldPV.ToString() + " -> " + newPV.ToString() + " (" + GlobalFile.Language.GetString("*NotificationTextNr") + " " + Conversions.ToString(j + 1) + ", " + GlobalFile.Language.GetString("*VDFPV") + " " + Conversions.ToString(i + 1) + ")\r\n";
                                    OnThreadSetOutput();
                                    movedCount += 1;
                                    pv.GR = newPV.GR;
                                    pv.PV = newPV.PV;
                                    pv.Offset = newPV.Offset;
                                    pv.BitAnzahl = newPV.BitAnzahl;
                                }

                                pv = null;
                            }
                        }
                    }
                }

                if (GlobalFile.glbProject.FB != 0)
                {
                    bool projektChanged = false;
                    if (GlobalFile.GLB_FB_LIST.Count > 0)
                    {
                        int i;
                        for (int i1 = 0, loopTo2 = GlobalFile.GLB_FB_LIST.Count - 1; i1 <= loopTo2; i1++)
                        {
                            try
                            {
                                string strMessage = "FB " + ((structFB)GlobalFile.GLB_FB_LIST[i1]).NR + " " + Path.GetFileNameWithoutExtension(((structFB)GlobalFile.GLB_FB_LIST[i1]).Typ);
                                var loopTo3 = ((structFB)GlobalFile.GLB_FB_LIST[i1]).In_ParameterLength - 1;
                                for (i = 0; i <= loopTo3; i++)
                                {
                                    var pv = ((structFB)GlobalFile.GLB_FB_LIST[i1]).In_Parameter[i];
                                    if (pv.Anzahl > 0)
                                    {
                                        // FB parameters are compared on GR, PV and Offset only,
                                        // without the bit count. Only GR and PV are written back,
                                        // so a parameter keeps its offset even when newPV has a
                                        // different one.
                                        if (pv.GR == oldPV.GR && pv.PV == oldPV.PV && pv.Offset == oldPV.Offset)
                                        {
                                            pv.GR = (byte)newPV.GR;
                                            pv.PV = (byte)newPV.PV;
                                            ((structFB)GlobalFile.GLB_FB_LIST[i1]).In_Parameter[i] = pv;
                                            strMessage = strMessage + " -[ " + ((structFB)GlobalFile.GLB_FB_LIST[i1]).In_Parameter_Description[i] + " ] ";
                                            _notification = GlobalFile.Language.GetString("*frmMovePV_ReplacingPV") + ": " + strMessage + " -> " + newPV.GR + "/" + newPV.PV + ", " + GlobalFile.Language.GetString("*VDFPV") + " " + Conversions.ToString(i1 + 1) + ")\r\n";
                                            OnThreadSetOutput();
                                            movedCount += 1;
                                            projektChanged = true;
                                        }
                                    }
                                }

                                var loopTo4 = ((structFB)GlobalFile.GLB_FB_LIST[i1]).Out_ParameterLength - 1;
                                for (i = 0; i <= loopTo4; i++)
                                {
                                    var pv = ((structFB)GlobalFile.GLB_FB_LIST[i1]).Out_Parameter[i];
                                    if (pv.Anzahl > 0)
                                    {
                                        if (pv.GR == oldPV.GR && pv.PV == oldPV.PV && pv.Offset == oldPV.Offset)
                                        {
                                            pv.GR = (byte)newPV.GR;
                                            pv.PV = (byte)newPV.PV;
                                            ((structFB)GlobalFile.GLB_FB_LIST[i1]).Out_Parameter[i] = pv;
                                            strMessage = strMessage + " -[ " + ((structFB)GlobalFile.GLB_FB_LIST[i1]).Out_Parameter_Description[i] + " ] ";
                                            _notification = GlobalFile.Language.GetString("*frmMovePV_ReplacingPV") + ": " + strMessage + " -> " + newPV.GR + "/" + newPV.PV + ", " + GlobalFile.Language.GetString("*VDFPV") + " " + Conversions.ToString(i1 + 1) + ")\r\n";
                                            OnThreadSetOutput();
                                            movedCount += 1;
                                            projektChanged = true;
                                        }
                                    }
                                }
                            }
                            catch (Exception)
                            {
                            }
                        }
                    }

                    // As in MovePVBlock, only FB parameter edits set the project change flag.
                    if (projektChanged)
                    {
                        GlobalFile.SetChangeFlag(true);
                    }
                }

                // The "not in use" line names the complete old address.
                if (movedCount <= 0)
                {
                    _notification = GlobalFile.Language.GetString("*frmMovePV_PVNotInUse") + ": " + oldPV.ToString() + "\r\n";
                    OnThreadSetOutput();
                }
            }
            catch (System.Threading.ThreadAbortException)
            {
                // ignore
            }
            catch (Exception ex)
            {
                // Changes made before the error are kept, but the method reports 0, so the row
                // gets the failure icon.
                GlobalFile.WriteToErrorLog(ex.ToString());
                Interaction.MsgBox(ex.ToString(), MsgBoxStyle.OkOnly);
                movedCount = 0;
            }

            return movedCount;
        }

        /// <summary>
        /// Runs ThreadSetOutput on the UI thread through Control.Invoke, which blocks the worker
        /// until the text has been appended; that is why one shared _notification field is enough.
        /// It depends on the UI thread pumping messages, which the DoEvents loop in btnStart_Click
        /// does during a run.
        /// </summary>
        public void OnThreadSetOutput()
        {
            System.EventHandler updateProgress = ThreadSetOutput;
            Invoke(updateProgress);
        }

        /// <summary>
        /// Same blocking hand-off for the row status: _status and _currentRowIndex are read by
        /// ThreadSetStatus before the worker goes on to the next row.
        /// </summary>
        public void OnThreadSetStatus()
        {
            System.EventHandler updateProgress = ThreadSetStatus;
            Invoke(updateProgress);
        }

        /// <summary>
        /// Appends the current message to the details box. A null or empty message appends nothing.
        /// </summary>
        private void ThreadSetOutput(object sender, EventArgs e)
        {
            if (_notification is not null && (_notification ?? "") != (string.Empty ?? ""))
            {
                rtbDetails.AppendText(_notification);
            }
        }

        /// <summary>
        /// Writes the row's icon only while a run has set _dgv and the index lies inside the grid,
        /// so a row removed in the meantime is not addressed.
        /// </summary>
        private void ThreadSetStatus(object sender, EventArgs e)
        {
            if (_dgv is not null && _currentRowIndex >= 0 && _currentRowIndex < _dgv.RowCount)
            {
                if (_status)
                {
                    _dgv[2, _currentRowIndex].Value = imgOK;
                }
                else
                {
                    _dgv[2, _currentRowIndex].Value = imgFailure;
                }
            }
        }

        /// <summary>
        /// Shared handler for nudSourcePV1, nudSourcePV2 and nudTargetPV1. It keeps the read-only
        /// target maximum at the target minimum plus the source width; source 10 to 12 with target
        /// minimum 20 gives target maximum 22. When the result falls outside 0 to 255, for example
        /// target minimum 250 with width 10, setting Value throws. The empty catch then leaves the
        /// old maximum, which btnAdd_Click usually rejects as a width mismatch.
        /// </summary>
        private void nudSourcePV1_ValueChanged(object sender, EventArgs e)
        {
            try
            {
                int difVal = Conversions.ToInteger(nudSourcePV2.Value - nudSourcePV1.Value);
                nudTargetPV2.Value = nudTargetPV1.Value + difVal;
            }
            catch (Exception)
            {
            }
        }

        /// <summary>
        /// After a confirmation, aborts the worker thread. MovePVAddresses catches the
        /// ThreadAbortException, so runFinished stays false and the loop in btnStart_Click ends
        /// once the thread has stopped. Replacements made before the abort stay in the project.
        /// </summary>
        private void btnCancel_Click(object sender, EventArgs e)
        {
            try
            {
                if (Interaction.MsgBox(GlobalFile.Language.GetString("*frmMovePV_CancelQuestion"), MsgBoxStyle.YesNo | MsgBoxStyle.Question) == MsgBoxResult.Yes)
                {
                    if (_thr is not null && _thr.IsAlive)
                    {
                        _thr.Abort();
                    }
                }
            }
            catch (Exception ex)
            {
                GlobalFile.WriteToErrorLog(ex.ToString());
            }
        }

        /// <summary>
        /// Reads two addresses typed as group/PV/offset/bit count and queues them as one row. For
        /// example, "3/10/0/16" gives group 3, PV 10, offset 0, bit count 16. Text with more or
        /// fewer than four parts is rejected. Source and target are not compared here; MoveSinglePV
        /// reports identical addresses when the row is run.
        /// </summary>
        private void btnAddSingle_Click(object sender, EventArgs e)
        {
            try
            {
                if (runFinished)
                {
                    dgvPVBlock.Rows.Clear();
                    runFinished = false;
                }

                bool addOk = false;
                if (txtPVFrom.Text is not null && txtPVTo.Text is not null)
                {
                    string[] tmpFromVar = txtPVFrom.Text.Split(Conversions.ToChar("/"));
                    string[] tmpToVar = txtPVTo.Text.Split(Conversions.ToChar("/"));
                    if (tmpFromVar is not null && tmpFromVar.Length == 4 && tmpToVar is not null && tmpToVar.Length == 4)
                    {
                        // Group and PV must parse as bytes, so 256 or a negative value is
                        // rejected. Offset and bit count accept any int.
                        if (byte.TryParse(tmpFromVar[0], out byte sourceGroup) && byte.TryParse(tmpFromVar[1], out byte sourcePV) && int.TryParse(tmpFromVar[2], out int sourceOffset) && int.TryParse(tmpFromVar[3], out int sourceBitCount) && byte.TryParse(tmpToVar[0], out byte targetGroup) && byte.TryParse(tmpToVar[1], out byte targetPV) && int.TryParse(tmpToVar[2], out int targetOffset) && int.TryParse(tmpToVar[3], out int targetBitCount))
                        {
                            addOk = true;
                            dgvPVBlock.Rows.Add();
                            int indx = dgvPVBlock.RowCount - 1;
                            dgvPVBlock.Rows[indx].HeaderCell.Value = Conversions.ToString(indx + 1);
                            // The fifth constructor argument is 0, as in MovePVBlock.
                            var sourcePVADR = new PVADR(sourceGroup, sourcePV, sourceOffset, sourceBitCount, 0);
                            var targetPVADR = new PVADR(targetGroup, targetPV, targetOffset, targetBitCount, 0);
                            var dgv = dgvPVBlock;
                            dgv[0, indx].Value = sourcePVADR.ToString();
                            dgv[1, indx].Value = targetPVADR.ToString();
                            // The row's tag keeps both PVADR objects, which MovePVAddresses
                            // recognises by type and passes to MoveSinglePV.
                            dgv.Rows[indx].Tag = new[] { sourcePVADR, targetPVADR };
                            dgvPVBlock.CurrentCell = dgvPVBlock[0, indx];
                        }
                    }
                }

                if (!addOk)
                {
                    Interaction.MsgBox(GlobalFile.Language.GetString("*frmMovePV_InvalidInput"), MsgBoxStyle.Exclamation);
                }
            }
            catch (Exception ex)
            {
                GlobalFile.WriteToErrorLog(ex.ToString());
                Interaction.MsgBox(ex.ToString(), MsgBoxStyle.OkOnly);
            }
        }

        /// <summary>
        /// Shared Click handler of btnPVFrom and btnPVTo; the two buttons are told apart by Name.
        /// It opens the frmVDFGruppe picker and, on OK, writes the chosen address's ToString text
        /// into the matching text box, which btnAddSingle_Click later splits on "/". On Cancel the
        /// text stays as it was, and the dialog is disposed in both cases.
        /// </summary>
        private void btnVDF_Click(object sender, EventArgs e)
        {
            if (sender is System.Windows.Forms.Button)
            {
                var button = (System.Windows.Forms.Button)sender;
                var vDFGruppe = new frmVDFGruppe(new PVRestrictions(OffsetMode.free, BitCountMode.BitCount16), 1);
                if (vDFGruppe.ShowDialog() == System.Windows.Forms.DialogResult.OK)
                {
                    string buttonName = button.Name;
                    if (Operators.CompareString(buttonName, btnPVFrom.Name, false) == 0)
                    {
                        txtPVFrom.Text = vDFGruppe.ActualPV.ToString();
                    }
                    else if (Operators.CompareString(buttonName, btnPVTo.Name, false) == 0)
                    {
                        txtPVTo.Text = vDFGruppe.ActualPV.ToString();
                    }
                }

                vDFGruppe.Dispose();
                vDFGruppe = null;
                button = null;
            }
        }

        /// <summary>
        /// Any added row makes Start and Clear available, including the first row of a new batch
        /// after runFinished was reset.
        /// </summary>
        private void dgvPVBlock_RowsAdded(object sender, System.Windows.Forms.DataGridViewRowsAddedEventArgs e)
        {
            if (!btnStart.Enabled)
            {
                btnStart.Enabled = true;
            }

            if (!btnClear.Enabled)
            {
                btnClear.Enabled = true;
            }
        }

        /// <summary>
        /// When the last row is removed, Start and Clear are disabled again, so an empty queue
        /// cannot be started.
        /// </summary>
        private void dgvPVBlock_RowsRemoved(object sender, System.Windows.Forms.DataGridViewRowsRemovedEventArgs e)
        {
            if (dgvPVBlock.RowCount == 0)
            {
                btnStart.Enabled = false;
                btnClear.Enabled = false;
            }
        }

        /// <summary>
        /// The menu item texts are passed through GetString each time the menu opens. Delete is
        /// enabled only while the grid has rows.
        /// </summary>
        private void conMenu_Opening(object sender, System.ComponentModel.CancelEventArgs e)
        {
            try
            {
                foreach (System.Windows.Forms.ToolStripItem item in conMenu.Items)
                {
                    if (item is System.Windows.Forms.ToolStripMenuItem)
                        item.Text = GlobalFile.Language.GetString(item.Text);
                }

                conMenu_Delete.Enabled = dgvPVBlock.RowCount > 0;
            }
            catch (Exception ex)
            {
                GlobalFile.WriteToErrorLog(ex.ToString());
            }
        }

        /// <summary>
        /// Removes the selected rows. When every row is selected, one Clear replaces the row-by-row
        /// removal. Rows that stay keep their old header numbers.
        /// </summary>
        private void conMenu_Delete_Click(object sender, EventArgs e)
        {
            if (dgvPVBlock.SelectedRows != null && dgvPVBlock.SelectedRows.Count > 0)
            {
                if (dgvPVBlock.SelectedRows.Count == dgvPVBlock.Rows.Count)
                {
                    dgvPVBlock.Rows.Clear();
                }
                else
                {
                    foreach (System.Windows.Forms.DataGridViewRow dgvRow in dgvPVBlock.SelectedRows)
                        dgvPVBlock.Rows.Remove(dgvRow);
                }
            }
        }

        /// <summary>
        /// The picture range controls are enabled only with Chk_Pictures checked. Unchecked, both
        /// replacement methods skip all fields, so the range has no effect.
        /// </summary>
        private void Chk_Pictures_CheckedChanged(object sender, EventArgs e)
        {
            nudPicFrom.Enabled = Chk_Pictures.Checked;
            nudPicTo.Enabled = Chk_Pictures.Checked;
            lblPicture.Enabled = Chk_Pictures.Checked;
        }

        /// <summary>
        /// Turning the VDF option on asks for confirmation. On Cancel the box is unchecked again,
        /// which runs this handler once more with Checked false, asks nothing and disables the
        /// radio buttons. The copy and move choice is offered only while VDF entries are included.
        /// </summary>
        private void Chk_VDF_CheckedChanged(object sender, EventArgs e)
        {
            if (Chk_VDF.Checked && Interaction.MsgBox(GlobalFile.Language.GetString("*frmMovePV_VDF_overwrite_Question"), MsgBoxStyle.OkCancel | MsgBoxStyle.Question | MsgBoxStyle.Critical) == MsgBoxResult.Cancel)
            {
                Chk_VDF.Checked = false;
            }

            RadioButton2.Enabled = Chk_VDF.Checked;
            RadioButton3.Enabled = Chk_VDF.Checked;
        }
    }
}
