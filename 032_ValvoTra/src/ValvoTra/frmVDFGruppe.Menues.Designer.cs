using System;
using System.Runtime.CompilerServices;
using System.Windows.Forms;
using Microsoft.VisualBasic;

using System.Data.OleDb;

namespace ValvoTra
{
    public partial class frmVDFGruppe : System.Windows.Forms.Form
    {
        internal virtual ToolStripMenuItem FrmVDFGruppeDatabaseToolStripMenuItem {
			get { return _FrmVDFGruppeDatabaseToolStripMenuItem; }

			[MethodImpl(MethodImplOptions.Synchronized)]
			set {
                EventHandler handler = DatabaseToolStripMenuItem_Click;
				if (_FrmVDFGruppeDatabaseToolStripMenuItem != null) {
					_FrmVDFGruppeDatabaseToolStripMenuItem.Click -= handler;
				}
				_FrmVDFGruppeDatabaseToolStripMenuItem = value;
				if (_FrmVDFGruppeDatabaseToolStripMenuItem != null) {
					_FrmVDFGruppeDatabaseToolStripMenuItem.Click += handler;
				}
			}
		}

        internal virtual ToolStripMenuItem SearchToolStripMenuItem {
            get => _SearchToolStripMenuItem;

            [MethodImpl(MethodImplOptions.Synchronized)]
            set {
                EventHandler handler = SearchToolStripMenuItem_Click;
                if (_SearchToolStripMenuItem != null) {
                    _SearchToolStripMenuItem.Click -= handler;
                }

                _SearchToolStripMenuItem = value;
                if (_SearchToolStripMenuItem != null) {
                    _SearchToolStripMenuItem.Click += handler;
                }
            }
        }

        internal virtual ToolStripMenuItem FrmVDFGruppeBeckhofToolStripMenuItem {
			get { return _FrmVDFGruppeBeckhofToolStripMenuItem; }

			[MethodImpl(MethodImplOptions.Synchronized)]
			set {
                EventHandler handler = FrmVDFGruppeBeckhofToolStripMenuItem_Click;
				if (_FrmVDFGruppeBeckhofToolStripMenuItem != null) {
					_FrmVDFGruppeBeckhofToolStripMenuItem.Click -= handler;
				}
				_FrmVDFGruppeBeckhofToolStripMenuItem = value;
				if (_FrmVDFGruppeBeckhofToolStripMenuItem != null) {
					_FrmVDFGruppeBeckhofToolStripMenuItem.Click += handler;
				}
			}
		}

        internal virtual ToolStripSeparator ToolStripSeparator4 {
			get { return _ToolStripSeparator4; }

			[MethodImpl(MethodImplOptions.Synchronized)]
			set {
				_ToolStripSeparator4 = value;
			}
		}

        internal virtual ToolStripMenuItem FrmVDFGruppeTwinCatToolStripMenuItem {
			get { return _FrmVDFGruppeTwinCatToolStripMenuItem; }

			[MethodImpl(MethodImplOptions.Synchronized)]
			set {
                EventHandler handler = FrmVDFGruppeBeckhofToolStripMenuItem_Click;
				if (_FrmVDFGruppeTwinCatToolStripMenuItem != null) {
					_FrmVDFGruppeTwinCatToolStripMenuItem.Click -= handler;
				}
				_FrmVDFGruppeTwinCatToolStripMenuItem = value;
				if (_FrmVDFGruppeTwinCatToolStripMenuItem != null) {
					_FrmVDFGruppeTwinCatToolStripMenuItem.Click += handler;
				}
			}
		}

        internal virtual ToolStripSeparator ToolStripSeparator5 {
			get { return _ToolStripSeparator5; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set {
				_ToolStripSeparator5 = value;
			}
		}

        internal virtual ToolStripMenuItem FrmVDFGruppeKNXToolStripMenuItem {
			get { return _FrmVDFGruppeKNXToolStripMenuItem; }

			[MethodImpl(MethodImplOptions.Synchronized)]
			set {
                EventHandler handler = FrmVDFGruppeKNXToolStripMenuItem_Click;
				if (_FrmVDFGruppeKNXToolStripMenuItem != null) {
					_FrmVDFGruppeKNXToolStripMenuItem.Click -= handler;
				}
				_FrmVDFGruppeKNXToolStripMenuItem = value;
				if (_FrmVDFGruppeKNXToolStripMenuItem != null) {
					_FrmVDFGruppeKNXToolStripMenuItem.Click += handler;
				}
			}
		}

        internal virtual ToolStripMenuItem FBToolStripMenuItem {
			get { return _FBToolStripMenuItem; }

			[MethodImpl(MethodImplOptions.Synchronized)]
			set {
                EventHandler handler = FBToolStripMenuItem_Click;
				if (_FBToolStripMenuItem != null) {
					_FBToolStripMenuItem.Click -= handler;
				}
				_FBToolStripMenuItem = value;
				if (_FBToolStripMenuItem != null) {
					_FBToolStripMenuItem.Click += handler;
				}
			}
		}

        internal virtual ToolStripMenuItem PVQuerverweisToolStripMenuItem {
			get { return _PVQuerverweisToolStripMenuItem; }

			[MethodImpl(MethodImplOptions.Synchronized)]
			set {
                EventHandler handler = PVQuerverweisToolStripMenuItem_Click;
				if (_PVQuerverweisToolStripMenuItem != null) {
					_PVQuerverweisToolStripMenuItem.Click -= handler;
				}
				_PVQuerverweisToolStripMenuItem = value;
				if (_PVQuerverweisToolStripMenuItem != null) {
					_PVQuerverweisToolStripMenuItem.Click += handler;
				}
			}
		}

        internal virtual ToolStripMenuItem FrmVDFGruppebtnImportGroupToolStripMenuItem {
			get { return _FrmVDFGruppebtnImportGroupToolStripMenuItem; }

			[MethodImpl(MethodImplOptions.Synchronized)]
			set {
                EventHandler handler = FrmVDFGruppebtnImportGroupToolStripMenuItem_Click;
				if (_FrmVDFGruppebtnImportGroupToolStripMenuItem != null) {
					_FrmVDFGruppebtnImportGroupToolStripMenuItem.Click -= handler;
				}
				_FrmVDFGruppebtnImportGroupToolStripMenuItem = value;
				if (_FrmVDFGruppebtnImportGroupToolStripMenuItem != null) {
					_FrmVDFGruppebtnImportGroupToolStripMenuItem.Click += handler;
				}
			}
		}

        internal virtual ToolStripSeparator ToolStripSeparator6 {
			get { return _ToolStripSeparator6; }

			[MethodImpl(MethodImplOptions.Synchronized)]
			set {
				_ToolStripSeparator6 = value;
			}
		}

        internal virtual ToolStripMenuItem FrmVDFGruppeImportXLSToolStripMenuItem {
			get { return _FrmVDFGruppeImportXLSToolStripMenuItem; }

			[MethodImpl(MethodImplOptions.Synchronized)]
			set {
                EventHandler handler = FrmVDFGruppeImportXLSToolStripMenuItem_Click;
				if (_FrmVDFGruppeImportXLSToolStripMenuItem != null) {
					_FrmVDFGruppeImportXLSToolStripMenuItem.Click -= handler;
				}
				_FrmVDFGruppeImportXLSToolStripMenuItem = value;
				if (_FrmVDFGruppeImportXLSToolStripMenuItem != null) {
					_FrmVDFGruppeImportXLSToolStripMenuItem.Click += handler;
				}
			}
		}

        internal virtual ToolStripMenuItem FrmVDFGruppeImportCSVToolStripMenuItem {
			get { return _FrmVDFGruppeImportCSVToolStripMenuItem; }

			[MethodImpl(MethodImplOptions.Synchronized)]
			set {
				_FrmVDFGruppeImportCSVToolStripMenuItem = value;
			}
		}

        internal virtual ToolStripSeparator ToolStripSeparator7 {
			get { return _ToolStripSeparator7; }

			[MethodImpl(MethodImplOptions.Synchronized)]
			set {
				_ToolStripSeparator7 = value;
			}
		}

        internal virtual ToolStripMenuItem FrmVDFGruppeExportXLSToolStripMenuItem {
			get { return _FrmVDFGruppeExportXLSToolStripMenuItem; }

			[MethodImpl(MethodImplOptions.Synchronized)]
			set {
                EventHandler handler = FrmVDFGruppeExportXLSToolStripMenuItem_Click;
				if (_FrmVDFGruppeExportXLSToolStripMenuItem != null) {
					_FrmVDFGruppeExportXLSToolStripMenuItem.Click -= handler;
				}
				_FrmVDFGruppeExportXLSToolStripMenuItem = value;
				if (_FrmVDFGruppeExportXLSToolStripMenuItem != null) {
					_FrmVDFGruppeExportXLSToolStripMenuItem.Click += handler;
				}
			}
		}

        internal virtual ToolStripMenuItem FrmVDFGruppeExportCSVToolStripMenuItem {
			get { return _FrmVDFGruppeExportCSVToolStripMenuItem; }

			[MethodImpl(MethodImplOptions.Synchronized)]
			set {
				_FrmVDFGruppeExportCSVToolStripMenuItem = value;
			}
		}

        internal virtual ToolStripMenuItem FBEDITORNEUAnlegenToolStripMenuItem {
			get { return _FBEDITORNEUAnlegenToolStripMenuItem; }

			[MethodImpl(MethodImplOptions.Synchronized)]
			set {
                EventHandler handler = FBEDITORNEUAnlegenToolStripMenuItem_Click;
				if (_FBEDITORNEUAnlegenToolStripMenuItem != null) {
					_FBEDITORNEUAnlegenToolStripMenuItem.Click -= handler;
				}
				_FBEDITORNEUAnlegenToolStripMenuItem = value;
				if (_FBEDITORNEUAnlegenToolStripMenuItem != null) {
					_FBEDITORNEUAnlegenToolStripMenuItem.Click += handler;
				}
			}
		}

        internal virtual DataGridViewTextBoxColumn clmGlbName {
			get { return _clmGlbName; }

			[MethodImpl(MethodImplOptions.Synchronized)]
			set {
				_clmGlbName = value;
			}
		}

        internal virtual DataGridViewComboBoxColumn clmVarType {
			get { return _clmVarType; }

			[MethodImpl(MethodImplOptions.Synchronized)]
			set {
				_clmVarType = value;
			}
		}

        internal virtual DataGridViewComboBoxColumn clmKanal {
			get { return _clmKanal; }

			[MethodImpl(MethodImplOptions.Synchronized)]
			set {
				_clmKanal = value;
			}
		}

        internal virtual DataGridViewTextBoxColumn clmStation {
			get { return _clmStation; }

			[MethodImpl(MethodImplOptions.Synchronized)]
			set {
				_clmStation = value;
			}
		}

        internal virtual DataGridViewTextBoxColumn clmDatenbereich {
			get { return _clmDatenbereich; }

			[MethodImpl(MethodImplOptions.Synchronized)]
			set {
				_clmDatenbereich = value;
			}
		}

        internal virtual DataGridViewTextBoxColumn clmOffset {
			get { return _clmOffset; }

			[MethodImpl(MethodImplOptions.Synchronized)]
			set {
				_clmOffset = value;
			}
		}

        internal virtual DataGridViewTextBoxColumn clmAnzahl {
			get { return _clmAnzahl; }

			[MethodImpl(MethodImplOptions.Synchronized)]
			set {
				_clmAnzahl = value;
			}
		}

        internal virtual DataGridViewComboBoxColumn clmModus {
			get { return _clmModus; }

			[MethodImpl(MethodImplOptions.Synchronized)]
			set {
				_clmModus = value;
			}
		}

        internal virtual DataGridViewComboBoxColumn clmIntervall {
			get { return _clmIntervall; }

			[MethodImpl(MethodImplOptions.Synchronized)]
			set {
				_clmIntervall = value;
			}
		}

        internal virtual DataGridViewTextBoxColumn clmVorgabe {
			get { return _clmVorgabe; }

			[MethodImpl(MethodImplOptions.Synchronized)]
			set {
				_clmVorgabe = value;
			}
		}

        internal virtual DataGridViewTextBoxColumn clmZNr {
			get { return _clmZNr; }

			[MethodImpl(MethodImplOptions.Synchronized)]
			set {
				_clmZNr = value;
			}
		}

        internal virtual DataGridViewCheckBoxColumn clmRemanent {
			get { return _clmRemanent; }

			[MethodImpl(MethodImplOptions.Synchronized)]
			set {
				_clmRemanent = value;
			}
		}

        internal virtual ToolStripMenuItem FrmVDFGruppeBACnetToolStripMenuItem {
			get { return _FrmVDFGruppeBACnetToolStripMenuItem; }

			[MethodImpl(MethodImplOptions.Synchronized)]
			set {
                EventHandler handler = FrmVDFGruppeBACnetToolStripMenuItem_Click;
				if (_FrmVDFGruppeBACnetToolStripMenuItem != null) {
					_FrmVDFGruppeBACnetToolStripMenuItem.Click -= handler;
				}
				_FrmVDFGruppeBACnetToolStripMenuItem = value;
				if (_FrmVDFGruppeBACnetToolStripMenuItem != null) {
					_FrmVDFGruppeBACnetToolStripMenuItem.Click += handler;
				}
			}
		}

        internal virtual ToolStripMenuItem FrmVDFGruppeOPCUABrowserToolStripMenuItem {
			get { return _FrmVDFGruppeOPCUABrowserToolStripMenuItem; }

			[MethodImpl(MethodImplOptions.Synchronized)]
			set {
                EventHandler handler = FrmVDFGruppeOPCUABrowserToolStripMenuItem_Click;
				if (_FrmVDFGruppeOPCUABrowserToolStripMenuItem != null) {
					_FrmVDFGruppeOPCUABrowserToolStripMenuItem.Click -= handler;
				}
				_FrmVDFGruppeOPCUABrowserToolStripMenuItem = value;
				if (_FrmVDFGruppeOPCUABrowserToolStripMenuItem != null) {
					_FrmVDFGruppeOPCUABrowserToolStripMenuItem.Click += handler;
				}
			}
		}

        internal virtual ToolStripMenuItem FrmVDFGruppeSNMPToolStripMenuItem {
			get { return _FrmVDFGruppeSNMPToolStripMenuItem; }

			[MethodImpl(MethodImplOptions.Synchronized)]
			set {
                EventHandler handler = FrmVDFGruppeSNMPToolStripMenuItem_Click;
				if (_FrmVDFGruppeSNMPToolStripMenuItem != null) {
					_FrmVDFGruppeSNMPToolStripMenuItem.Click -= handler;
				}
				_FrmVDFGruppeSNMPToolStripMenuItem = value;
				if (_FrmVDFGruppeSNMPToolStripMenuItem != null) {
					_FrmVDFGruppeSNMPToolStripMenuItem.Click += handler;
				}
			}
		}

        internal virtual ToolStripMenuItem FrmZUMTOBELRESTBToolStripMenuItem {
			get { return _FrmZUMTOBELRESTBToolStripMenuItem; }

			[MethodImpl(MethodImplOptions.Synchronized)]
			set {
                EventHandler handler = FrmZUMTOBELRESTBToolStripMenuItem_Click;
				if (_FrmZUMTOBELRESTBToolStripMenuItem != null) {
					_FrmZUMTOBELRESTBToolStripMenuItem.Click -= handler;
				}
				_FrmZUMTOBELRESTBToolStripMenuItem = value;
				if (_FrmZUMTOBELRESTBToolStripMenuItem != null) {
					_FrmZUMTOBELRESTBToolStripMenuItem.Click += handler;
				}
			}
		}

        internal virtual ToolStripMenuItem FrmRDLCBrowserToolStripMenuItem {
			get { return _FrmRDLCBrowserToolStripMenuItem; }

			[MethodImpl(MethodImplOptions.Synchronized)]
			set {
                EventHandler handler = FrmRDLCBrowserToolStripMenuItem_Click;
				if (_FrmRDLCBrowserToolStripMenuItem != null) {
					_FrmRDLCBrowserToolStripMenuItem.Click -= handler;
				}
				_FrmRDLCBrowserToolStripMenuItem = value;
				if (_FrmRDLCBrowserToolStripMenuItem != null) {
					_FrmRDLCBrowserToolStripMenuItem.Click += handler;
				}
			}
		}

        internal virtual ContextMenuStrip ConMenu2 {
			get { return _ConMenu2; }

			[MethodImpl(MethodImplOptions.Synchronized)]
			set {
				_ConMenu2 = value;
			}
		}

        internal virtual ToolStripMenuItem GruppeKopierenToolStripMenuItem {
			get { return _GruppeKopierenToolStripMenuItem; }

			[MethodImpl(MethodImplOptions.Synchronized)]
			set {
                EventHandler handler = GruppeKopierenToolStripMenuItem_Click;
				if (_GruppeKopierenToolStripMenuItem != null) {
					_GruppeKopierenToolStripMenuItem.Click -= handler;
				}
				_GruppeKopierenToolStripMenuItem = value;
				if (_GruppeKopierenToolStripMenuItem != null) {
					_GruppeKopierenToolStripMenuItem.Click += handler;
				}
			}
		}

        internal virtual ToolStripMenuItem GruppeEinfügenToolStripMenuItem {
			get { return _GruppeEinfügenToolStripMenuItem; }

			[MethodImpl(MethodImplOptions.Synchronized)]
			set {
                EventHandler handler = GruppeEinfügenToolStripMenuItem_Click;
				if (_GruppeEinfügenToolStripMenuItem != null) {
					_GruppeEinfügenToolStripMenuItem.Click -= handler;
				}
				_GruppeEinfügenToolStripMenuItem = value;
				if (_GruppeEinfügenToolStripMenuItem != null) {
					_GruppeEinfügenToolStripMenuItem.Click += handler;
				}
			}
		}

        internal virtual ToolStripMenuItem GruppeRücksetzenToolStripMenuItem {
			get { return _GruppeRücksetzenToolStripMenuItem; }

			[MethodImpl(MethodImplOptions.Synchronized)]
			set {
                EventHandler handler = GruppeRücksetzenToolStripMenuItem_Click;
				if (_GruppeRücksetzenToolStripMenuItem != null) {
					_GruppeRücksetzenToolStripMenuItem.Click -= handler;
				}
				_GruppeRücksetzenToolStripMenuItem = value;
				if (_GruppeRücksetzenToolStripMenuItem != null) {
					_GruppeRücksetzenToolStripMenuItem.Click += handler;
				}
			}
		}

        internal virtual ToolStripMenuItem FrmVDFGruppeImportGroupToolStripMenuItem {
			get { return _FrmVDFGruppeImportGroupToolStripMenuItem; }

			[MethodImpl(MethodImplOptions.Synchronized)]
			set {
                EventHandler handler = FrmVDFGruppeImportGroupToolStripMenuItem_Click;
				if (_FrmVDFGruppeImportGroupToolStripMenuItem != null) {
					_FrmVDFGruppeImportGroupToolStripMenuItem.Click -= handler;
				}
				_FrmVDFGruppeImportGroupToolStripMenuItem = value;
				if (_FrmVDFGruppeImportGroupToolStripMenuItem != null) {
					_FrmVDFGruppeImportGroupToolStripMenuItem.Click += handler;
				}
			}
		}

        internal virtual ToolStripMenuItem FrmVDFGruppeCopyGroupNameToolStripMenuItem {
			get { return _FrmVDFGruppeCopyGroupNameToolStripMenuItem; }

			[MethodImpl(MethodImplOptions.Synchronized)]
			set {
                EventHandler handler = FrmVDFGruppeCopyGroupNameToolStripMenuItem_Click;
				if (_FrmVDFGruppeCopyGroupNameToolStripMenuItem != null) {
					_FrmVDFGruppeCopyGroupNameToolStripMenuItem.Click -= handler;
				}
				_FrmVDFGruppeCopyGroupNameToolStripMenuItem = value;
				if (_FrmVDFGruppeCopyGroupNameToolStripMenuItem != null) {
					_FrmVDFGruppeCopyGroupNameToolStripMenuItem.Click += handler;
				}
			}
		}

        internal virtual ToolStripMenuItem FrmVDFGruppePasteGroupNameToolStripMenuItem {
			get { return _FrmVDFGruppePasteGroupNameToolStripMenuItem; }

			[MethodImpl(MethodImplOptions.Synchronized)]
			set {
                EventHandler handler = FrmVDFGruppePasteGroupNameToolStripMenuItem_Click;
				if (_FrmVDFGruppePasteGroupNameToolStripMenuItem != null) {
					_FrmVDFGruppePasteGroupNameToolStripMenuItem.Click -= handler;
				}
				_FrmVDFGruppePasteGroupNameToolStripMenuItem = value;
				if (_FrmVDFGruppePasteGroupNameToolStripMenuItem != null) {
					_FrmVDFGruppePasteGroupNameToolStripMenuItem.Click += handler;
				}
			}
		}

        internal virtual ToolStripMenuItem FrmVDFGruppeResetGroupNameToolStripMenuItem {
			get { return _FrmVDFGruppeResetGroupNameToolStripMenuItem; }

			[MethodImpl(MethodImplOptions.Synchronized)]
			set {
                EventHandler handler = FrmVDFGruppeResetGroupNameToolStripMenuItem_Click;
				if (_FrmVDFGruppeResetGroupNameToolStripMenuItem != null) {
					_FrmVDFGruppeResetGroupNameToolStripMenuItem.Click -= handler;
				}
				_FrmVDFGruppeResetGroupNameToolStripMenuItem = value;
				if (_FrmVDFGruppeResetGroupNameToolStripMenuItem != null) {
					_FrmVDFGruppeResetGroupNameToolStripMenuItem.Click += handler;
				}
			}
		}

        internal virtual System.Windows.Forms.Timer TimerGridHelp {
			get { return _TimerGridHelp; }

			[MethodImpl(MethodImplOptions.Synchronized)]
			set {
                EventHandler handler = TimerGridHelp_Tick;
				if (_TimerGridHelp != null) {
					_TimerGridHelp.Tick -= handler;
				}
				_TimerGridHelp = value;
				if (_TimerGridHelp != null) {
					_TimerGridHelp.Tick += handler;
				}
			}
		}

        internal virtual ToolStripMenuItem ChannelexchangeToolStripMenuItem {
			get { return _ChannelexchangeToolStripMenuItem; }

			[MethodImpl(MethodImplOptions.Synchronized)]
			set {
                EventHandler handler = ChannelexchangeToolStripMenuItem_Click;
				if (_ChannelexchangeToolStripMenuItem != null) {
					_ChannelexchangeToolStripMenuItem.Click -= handler;
				}
				_ChannelexchangeToolStripMenuItem = value;
				if (_ChannelexchangeToolStripMenuItem != null) {
					_ChannelexchangeToolStripMenuItem.Click += handler;
				}
			}
		}

        internal virtual ToolStripMenuItem TextexchangeToolStripMenuItem {
			get { return _TextexchangeToolStripMenuItem; }

			[MethodImpl(MethodImplOptions.Synchronized)]
			set {
                EventHandler handler = TextexchangeToolStripMenuItem_Click;
				if (_TextexchangeToolStripMenuItem != null) {
					_TextexchangeToolStripMenuItem.Click -= handler;
				}
				_TextexchangeToolStripMenuItem = value;
				if (_TextexchangeToolStripMenuItem != null) {
					_TextexchangeToolStripMenuItem.Click += handler;
				}
			}
		}

public void Set_ActualPV(PVADR pv) {
			ActualPV = pv;
			if (ActualPV.BitAnzahl > 0)
			{
				try {
					dgvGroups.CurrentCell = dgvGroups[0, (int)ActualPV.GR];
				} catch (Exception ex) {
                    Exception exp = ex;
				}
				try {
					this.GruppenChange(ActualPV.GR);
				} catch (Exception ex) {
				}
				try {
				    Gruppe_Einzel.Rows[(int)ActualPV.PV].Selected = true;
                }
				catch (Exception ex) {
				}
				Gruppe_Einzel.CurrentCell = Gruppe_Einzel[0, (int)ActualPV.PV];
				Gruppe_Einzel.CurrentCell.Selected = true;
			    }
        }

		public void UpdateData()
		{
			try
            {
                if (Reserved_Backup == null || Reserved_Backup.Length != 256) 
                {
                    Reserved_Backup = new byte[256];
                }
		
				if (GroupNames_Backup == null || GroupNames_Backup.Length != 256) {
					GroupNames_Backup = new string[256];
				}

				CopyVDF(ref GlobalFile.glbProject.VDF, ref VDF_Backup);
				int i = 0;
				do {
					dgvGroups[0, i].Value = GlobalFile.glbProject.GruppenNamen[i];
                    GroupNames_Backup[i] = GlobalFile.glbProject.GruppenNamen[i];
                    Reserved_Backup[i] = GlobalFile.glbProject.GroupReserved[i];
					i = checked( i+1);
				} while (i <= 255);


				if (dgvGroups.CurrentCell != null) {
					FillGruppe(dgvGroups.CurrentCell.RowIndex);
				}
			} catch (Exception ex) {
				Exception exp = ex;

                GlobalFile.WriteToErrorLog(exp.ToString());
                Interaction.MsgBox(exp.ToString(), MsgBoxStyle.OkOnly, null);
			}
		}

		private void UpdateOtherVDF()
		{
			foreach (Form frm in Application.OpenForms)
			{
				if (frm is frmVDFGruppe & frm != this)
				{
					((frmVDFGruppe)frm).UpdateData();
					break;
				}
			}
		}

		public void EndEditMode()
		{
			if (Gruppe_Einzel.CurrentCell != null && Gruppe_Einzel.CurrentCell.IsInEditMode)
				Gruppe_Einzel.EndEdit();
			if (dgvGroups.CurrentCell != null && dgvGroups.CurrentCell.IsInEditMode)
				dgvGroups.EndEdit();
			if (Name_List.CurrentCell != null && Name_List.CurrentCell.IsInEditMode)
				Name_List.EndEdit();
		}
    }
}
