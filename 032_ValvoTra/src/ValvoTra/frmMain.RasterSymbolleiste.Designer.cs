using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System;
using System.Runtime.CompilerServices;
using System.Windows.Forms;
using System.Xml.Xsl;
using WeifenLuo.WinFormsUI.Docking;

namespace ValvoTra
{
	public partial class frmMain : Form
	{
		internal virtual ToolStripMenuItem RasterAbstand10ToolStripMenuItem {
			get { return _RasterAbstand10ToolStripMenuItem; }
			set {
				EventHandler value_Click = RasterAbstand10ToolStripMenuItem_Click;
				if (_RasterAbstand10ToolStripMenuItem != null) {
					_RasterAbstand10ToolStripMenuItem.Click -= value_Click;
				}
				_RasterAbstand10ToolStripMenuItem = value;
				if (_RasterAbstand10ToolStripMenuItem != null) {
					_RasterAbstand10ToolStripMenuItem.Click += value_Click;
				}
			}
		}


		internal virtual ToolStripMenuItem RasterAbstand15ToolStripMenuItem {
			get { return _RasterAbstand15ToolStripMenuItem; }
			set {
				EventHandler value_Click = RasterAbstand15ToolStripMenuItem_Click;
				if (_RasterAbstand15ToolStripMenuItem != null) {
					_RasterAbstand15ToolStripMenuItem.Click -= value_Click;
				}
				_RasterAbstand15ToolStripMenuItem = value;
				if (_RasterAbstand15ToolStripMenuItem != null) {
					_RasterAbstand15ToolStripMenuItem.Click += value_Click;
				}
			}
		}


		internal virtual ToolStripMenuItem RasterAbstand20ToolStripMenuItem {
			get { return _RasterAbstand20ToolStripMenuItem; }
			set {
				EventHandler value_Click = RasterAbstand20ToolStripMenuItem_Click;
				if (_RasterAbstand20ToolStripMenuItem != null) {
					_RasterAbstand20ToolStripMenuItem.Click -= value_Click;
				}
				_RasterAbstand20ToolStripMenuItem = value;
				if (_RasterAbstand20ToolStripMenuItem != null) {
					_RasterAbstand20ToolStripMenuItem.Click += value_Click;
				}
			}
		}


		internal virtual ToolStripMenuItem RasterAbstand25ToolStripMenuItem {
			get { return _RasterAbstand25ToolStripMenuItem; }
			set {
				EventHandler value_Click = RasterAbstand25ToolStripMenuItem_Click;
				if (_RasterAbstand25ToolStripMenuItem != null) {
					_RasterAbstand25ToolStripMenuItem.Click -= value_Click;
				}
				_RasterAbstand25ToolStripMenuItem = value;
				if (_RasterAbstand25ToolStripMenuItem != null) {
					_RasterAbstand25ToolStripMenuItem.Click += value_Click;
				}
			}
		}


		internal virtual LanneTecToolStripMenuItem LayereigenschaftenToolStripMenuItem {
			get { return _LayereigenschaftenToolStripMenuItem; }
			set {
				MouseEventHandler value_MouseMove = LayereigenschaftenToolStripMenuItem_MouseMove;
				EventHandler value_Click = LayereigenschaftenToolStripMenuItem_Click;
				if (_LayereigenschaftenToolStripMenuItem != null) {
					_LayereigenschaftenToolStripMenuItem.MouseMove -= value_MouseMove;
					_LayereigenschaftenToolStripMenuItem.Click -= value_Click;
				}
				_LayereigenschaftenToolStripMenuItem = value;
				if (_LayereigenschaftenToolStripMenuItem != null) {
					_LayereigenschaftenToolStripMenuItem.MouseMove += value_MouseMove;
					_LayereigenschaftenToolStripMenuItem.Click += value_Click;
				}
			}
		}


		internal virtual StatusStrip Status {
			get { return _Status; }
			set { _Status = value; }
		}


		internal virtual ToolStripStatusLabel Label1 {
			get { return _Label1; }
			set { _Label1 = value; }
		}


		internal virtual ToolStripStatusLabel Label2 {
			get { return _Label2; }
			set { _Label2 = value; }
		}


		internal virtual ToolStripStatusLabel Label3 {
			get { return _Label3; }
			set { _Label3 = value; }
		}


		internal virtual LanneTecToolStrip ToolStrip1 {
			get { return _ToolStrip1; }
			set { _ToolStrip1 = value; }
		}


		internal virtual ToolStripButton Projekt_Neuanlegen {
			get { return _Projekt_Neuanlegen; }
			set {
				MouseEventHandler value_MouseMove = Projekt_Neuanlegen_MouseMove;
				EventHandler value_Click = Projekt_Neuanlegen_Click;
				if (_Projekt_Neuanlegen != null) {
					_Projekt_Neuanlegen.MouseMove -= value_MouseMove;
					_Projekt_Neuanlegen.Click -= value_Click;
				}
				_Projekt_Neuanlegen = value;
				if (_Projekt_Neuanlegen != null) {
					_Projekt_Neuanlegen.MouseMove += value_MouseMove;
					_Projekt_Neuanlegen.Click += value_Click;
				}
			}
		}


		internal virtual ToolStripButton Projekt_Öffnen {
			get { return _Projekt_Öffnen; }
			set {
				MouseEventHandler value_MouseMove = Projekt_Öffnen_MouseMove;
				EventHandler value_Click = ToolStripButton21_Click;
				if (_Projekt_Öffnen != null) {
					_Projekt_Öffnen.MouseMove -= value_MouseMove;
					_Projekt_Öffnen.Click -= value_Click;
				}
				_Projekt_Öffnen = value;
				if (_Projekt_Öffnen != null) {
					_Projekt_Öffnen.MouseMove += value_MouseMove;
					_Projekt_Öffnen.Click += value_Click;
				}
			}
		}


		internal virtual ToolStripButton Projekt_Speichern {
			get { return _Projekt_Speichern; }
			set {
				MouseEventHandler value_MouseMove = Projekt_Speichern_MouseMove;
				EventHandler value_Click = Projekt_Speichern_Click;
				if (_Projekt_Speichern != null) {
					_Projekt_Speichern.MouseMove -= value_MouseMove;
					_Projekt_Speichern.Click -= value_Click;
				}
				_Projekt_Speichern = value;
				if (_Projekt_Speichern != null) {
					_Projekt_Speichern.MouseMove += value_MouseMove;
					_Projekt_Speichern.Click += value_Click;
				}
			}
		}


		internal virtual ToolStripSeparator ToolStripSeparator8 {
			get { return _ToolStripSeparator8; }
			set { _ToolStripSeparator8 = value; }
		}


		internal virtual ToolStripButton Projekt_Test {
			get { return _Projekt_Test; }
			set {
				MouseEventHandler value_MouseMove = Projekt_Test_MouseMove;
				EventHandler value_Click = Projekt_Test_Click;
				if (_Projekt_Test != null) {
					_Projekt_Test.MouseMove -= value_MouseMove;
					_Projekt_Test.Click -= value_Click;
				}
				_Projekt_Test = value;
				if (_Projekt_Test != null) {
					_Projekt_Test.MouseMove += value_MouseMove;
					_Projekt_Test.Click += value_Click;
				}
			}
		}


		internal virtual ToolStripSeparator ToolStripSeparator9 {
			get { return _ToolStripSeparator9; }
			set { _ToolStripSeparator9 = value; }
		}


		internal virtual ToolStripButton Bild_Neu {
			get { return _Bild_Neu; }
			set {
				MouseEventHandler value_MouseMove = Bild_Neu_MouseMove;
				EventHandler value_Click = ToolStripButton1_Click2;
				if (_Bild_Neu != null) {
					_Bild_Neu.MouseMove -= value_MouseMove;
					_Bild_Neu.Click -= value_Click;
				}
				_Bild_Neu = value;
				if (_Bild_Neu != null) {
					_Bild_Neu.MouseMove += value_MouseMove;
					_Bild_Neu.Click += value_Click;
				}
			}
		}


		internal virtual ToolStripButton Bild_Editieren {
			get { return _Bild_Editieren; }
			set {
				MouseEventHandler value_MouseMove = Bild_Editieren_MouseMove;
				EventHandler value_Click = Bild_Editieren_Click;
				if (_Bild_Editieren != null) {
					_Bild_Editieren.MouseMove -= value_MouseMove;
					_Bild_Editieren.Click -= value_Click;
				}
				_Bild_Editieren = value;
				if (_Bild_Editieren != null) {
					_Bild_Editieren.MouseMove += value_MouseMove;
					_Bild_Editieren.Click += value_Click;
				}
			}
		}


		internal virtual ToolStripButton Bild_Liste {
			get { return _Bild_Liste; }
			set {
				MouseEventHandler value_MouseMove = Bild_Liste_MouseMove;
				EventHandler value_Click = Bild_Liste_Click;
				if (_Bild_Liste != null) {
					_Bild_Liste.MouseMove -= value_MouseMove;
					_Bild_Liste.Click -= value_Click;
				}
				_Bild_Liste = value;
				if (_Bild_Liste != null) {
					_Bild_Liste.MouseMove += value_MouseMove;
					_Bild_Liste.Click += value_Click;
				}
			}
		}


		internal virtual ToolStripSeparator ToolStripSeparator10 {
			get { return _ToolStripSeparator10; }
			set { _ToolStripSeparator10 = value; }
		}


		internal virtual ToolStripDropDownButton Feld_Neu {
			get { return _Feld_Neu; }
			set {
				EventHandler value_Click = Feld_Neu_Click;
				MouseEventHandler value_MouseMove = Feld_Neu_MouseMove;
				if (_Feld_Neu != null) {
					_Feld_Neu.Click -= value_Click;
					_Feld_Neu.MouseMove -= value_MouseMove;
				}
				_Feld_Neu = value;
				if (_Feld_Neu != null) {
					_Feld_Neu.Click += value_Click;
					_Feld_Neu.MouseMove += value_MouseMove;
				}
			}
		}


		internal virtual ToolStripButton Feld_Editieren {
			get { return _Feld_Editieren; }
			set {
				MouseEventHandler value_MouseMove = Feld_Editieren_MouseMove;
				EventHandler value_Click = Feld_Editieren_Click;
				if (_Feld_Editieren != null) {
					_Feld_Editieren.MouseMove -= value_MouseMove;
					_Feld_Editieren.Click -= value_Click;
				}
				_Feld_Editieren = value;
				if (_Feld_Editieren != null) {
					_Feld_Editieren.MouseMove += value_MouseMove;
					_Feld_Editieren.Click += value_Click;
				}
			}
		}


		internal virtual ToolStripButton Feld_kopieren {
			get { return _Feld_kopieren; }
			set {
				MouseEventHandler value_MouseMove = Feld_kopieren_MouseMove;
				EventHandler value_Click = Feld_kopieren_Click;
				if (_Feld_kopieren != null) {
					_Feld_kopieren.MouseMove -= value_MouseMove;
					_Feld_kopieren.Click -= value_Click;
				}
				_Feld_kopieren = value;
				if (_Feld_kopieren != null) {
					_Feld_kopieren.MouseMove += value_MouseMove;
					_Feld_kopieren.Click += value_Click;
				}
			}
		}


		internal virtual ToolStripButton Feld_Cut {
			get { return _Feld_Cut; }
			set {
				MouseEventHandler value_MouseMove = Feld_Cut_MouseMove;
				EventHandler value_Click = Feld_Cut_Click;
				if (_Feld_Cut != null) {
					_Feld_Cut.MouseMove -= value_MouseMove;
					_Feld_Cut.Click -= value_Click;
				}
				_Feld_Cut = value;
				if (_Feld_Cut != null) {
					_Feld_Cut.MouseMove += value_MouseMove;
					_Feld_Cut.Click += value_Click;
				}
			}
		}


		internal virtual ToolStripButton Feld_Paste {
			get { return _Feld_Paste; }
			set {
				MouseEventHandler value_MouseMove = Feld_Paste_MouseMove;
				EventHandler value_Click = Feld_Paste_Click;
				if (_Feld_Paste != null) {
					_Feld_Paste.MouseMove -= value_MouseMove;
					_Feld_Paste.Click -= value_Click;
				}
				_Feld_Paste = value;
				if (_Feld_Paste != null) {
					_Feld_Paste.MouseMove += value_MouseMove;
					_Feld_Paste.Click += value_Click;
				}
			}
		}


		internal virtual ToolStripButton Feld_Löschen {
			get { return _Feld_Löschen; }
			set {
				MouseEventHandler value_MouseMove = Feld_Löschen_MouseMove;
				EventHandler value_Click = Feld_Löschen_Click;
				if (_Feld_Löschen != null) {
					_Feld_Löschen.MouseMove -= value_MouseMove;
					_Feld_Löschen.Click -= value_Click;
				}
				_Feld_Löschen = value;
				if (_Feld_Löschen != null) {
					_Feld_Löschen.MouseMove += value_MouseMove;
					_Feld_Löschen.Click += value_Click;
				}
			}
		}


		internal virtual ToolStripSeparator ToolStripSeparator11 {
			get { return _ToolStripSeparator11; }
			set { _ToolStripSeparator11 = value; }
		}


		internal virtual ToolStripButton Kommunikation_einstellen {
			get { return _Kommunikation_einstellen; }
			set {
				MouseEventHandler value_MouseMove = Kommunikation_einstellen_MouseMove;
				EventHandler value_Click = Kommunikation_einstellen_Click;
				if (_Kommunikation_einstellen != null) {
					_Kommunikation_einstellen.MouseMove -= value_MouseMove;
					_Kommunikation_einstellen.Click -= value_Click;
				}
				_Kommunikation_einstellen = value;
				if (_Kommunikation_einstellen != null) {
					_Kommunikation_einstellen.MouseMove += value_MouseMove;
					_Kommunikation_einstellen.Click += value_Click;
				}
			}
		}


		internal virtual ToolStripButton VDF_Bearbeiten {
			get { return _VDF_Bearbeiten; }
			set {
				MouseEventHandler value_MouseMove = VDF_Bearbeiten_MouseMove;
				EventHandler value_Click = VDF_Bearbeiten_Click;
				if (_VDF_Bearbeiten != null) {
					_VDF_Bearbeiten.MouseMove -= value_MouseMove;
					_VDF_Bearbeiten.Click -= value_Click;
				}
				_VDF_Bearbeiten = value;
				if (_VDF_Bearbeiten != null) {
					_VDF_Bearbeiten.MouseMove += value_MouseMove;
					_VDF_Bearbeiten.Click += value_Click;
				}
			}
		}


		internal virtual ToolStripSeparator ToolStripSeparator12 {
			get { return _ToolStripSeparator12; }
			set { _ToolStripSeparator12 = value; }
		}


		internal virtual ToolStripButton HTML_Bearbeiten {
			get { return _HTML_Bearbeiten; }
			set {
				MouseEventHandler value_MouseMove = HTML_Bearbeiten_MouseMove;
				EventHandler value_Click = HTML_Bearbeiten_Click;
				if (_HTML_Bearbeiten != null) {
					_HTML_Bearbeiten.MouseMove -= value_MouseMove;
					_HTML_Bearbeiten.Click -= value_Click;
				}
				_HTML_Bearbeiten = value;
				if (_HTML_Bearbeiten != null) {
					_HTML_Bearbeiten.MouseMove += value_MouseMove;
					_HTML_Bearbeiten.Click += value_Click;
				}
			}
		}


		internal virtual ToolStripButton Rezeptur_Bearbeiten {
			get { return _Rezeptur_Bearbeiten; }
			set {
				MouseEventHandler value_MouseMove = Rezeptur_Bearbeiten_MouseMove;
				EventHandler value_Click = Rezeptur_Bearbeiten_Click;
				if (_Rezeptur_Bearbeiten != null) {
					_Rezeptur_Bearbeiten.MouseMove -= value_MouseMove;
					_Rezeptur_Bearbeiten.Click -= value_Click;
				}
				_Rezeptur_Bearbeiten = value;
				if (_Rezeptur_Bearbeiten != null) {
					_Rezeptur_Bearbeiten.MouseMove += value_MouseMove;
					_Rezeptur_Bearbeiten.Click += value_Click;
				}
			}
		}


		internal virtual ToolStripButton Protokollierung_bearbeiten {
			get { return _Protokollierung_bearbeiten; }
			set {
				MouseEventHandler value_MouseMove = Protokollierung_bearbeiten_MouseMove;
				EventHandler value_Click = Protokollierung_bearbeiten_Click;
				if (_Protokollierung_bearbeiten != null) {
					_Protokollierung_bearbeiten.MouseMove -= value_MouseMove;
					_Protokollierung_bearbeiten.Click -= value_Click;
				}
				_Protokollierung_bearbeiten = value;
				if (_Protokollierung_bearbeiten != null) {
					_Protokollierung_bearbeiten.MouseMove += value_MouseMove;
					_Protokollierung_bearbeiten.Click += value_Click;
				}
			}
		}


		internal virtual ToolStripButton Meldesystem_Bearbeiten {
			get { return _Meldesystem_Bearbeiten; }
			set {
				MouseEventHandler value_MouseMove = Meldesystem_Bearbeiten_MouseMove;
				EventHandler value_Click = Meldesystem_Bearbeiten_Click;
				if (_Meldesystem_Bearbeiten != null) {
					_Meldesystem_Bearbeiten.MouseMove -= value_MouseMove;
					_Meldesystem_Bearbeiten.Click -= value_Click;
				}
				_Meldesystem_Bearbeiten = value;
				if (_Meldesystem_Bearbeiten != null) {
					_Meldesystem_Bearbeiten.MouseMove += value_MouseMove;
					_Meldesystem_Bearbeiten.Click += value_Click;
				}
			}
		}


		internal virtual ToolStripSeparator ToolStripSeparator13 {
			get { return _ToolStripSeparator13; }
			set { _ToolStripSeparator13 = value; }
		}


		internal virtual ToolStripButton ScriptEditor_Aufrufen {
			get { return _ScriptEditor_Aufrufen; }
			set {
				MouseEventHandler value_MouseMove = ScriptEditor_Aufrufen_MouseMove;
				EventHandler value_Click = ScriptEditor_Aufrufen_Click;
				if (_ScriptEditor_Aufrufen != null) {
					_ScriptEditor_Aufrufen.MouseMove -= value_MouseMove;
					_ScriptEditor_Aufrufen.Click -= value_Click;
				}
				_ScriptEditor_Aufrufen = value;
				if (_ScriptEditor_Aufrufen != null) {
					_ScriptEditor_Aufrufen.MouseMove += value_MouseMove;
					_ScriptEditor_Aufrufen.Click += value_Click;
				}
			}
		}


		internal virtual ToolStripMenuItem AppearanceRasterVisibleToolStripMenuItem {
			get { return _AppearanceRasterVisibleToolStripMenuItem; }
			set {
				MouseEventHandler value_MouseMove = AppearanceRasterVisibleToolStripMenuItem_MouseMove;
				EventHandler value_Click = AppearanceRasterVisibleToolStripMenuItem_Click;
				if (_AppearanceRasterVisibleToolStripMenuItem != null) {
					_AppearanceRasterVisibleToolStripMenuItem.MouseMove -= value_MouseMove;
					_AppearanceRasterVisibleToolStripMenuItem.Click -= value_Click;
				}
				_AppearanceRasterVisibleToolStripMenuItem = value;
				if (_AppearanceRasterVisibleToolStripMenuItem != null) {
					_AppearanceRasterVisibleToolStripMenuItem.MouseMove += value_MouseMove;
					_AppearanceRasterVisibleToolStripMenuItem.Click += value_Click;
				}
			}
		}


		internal virtual ToolStripMenuItem ProjectSendFilesToolStripMenuItem {
			get { return _ProjectSendFilesToolStripMenuItem; }
			set {
				MouseEventHandler value_MouseMove = ProjectSendFilesToolStripMenuItem_MouseMove;
				EventHandler value_Click = ProjectSendFilesToolStripMenuItem_Click;
				if (_ProjectSendFilesToolStripMenuItem != null) {
					_ProjectSendFilesToolStripMenuItem.MouseMove -= value_MouseMove;
					_ProjectSendFilesToolStripMenuItem.Click -= value_Click;
				}
				_ProjectSendFilesToolStripMenuItem = value;
				if (_ProjectSendFilesToolStripMenuItem != null) {
					_ProjectSendFilesToolStripMenuItem.MouseMove += value_MouseMove;
					_ProjectSendFilesToolStripMenuItem.Click += value_Click;
				}
			}
		}


		internal virtual ToolStripStatusLabel Label4 {
			get { return _Label4; }
			set { _Label4 = value; }
		}


		public virtual LanneTecDockPanel dockPanel {
			get { return _dockPanel; }
			set {
				MouseEventHandler value_MouseMove = dockPanel_MouseMove;
				DragEventHandler value_DragEnter = dockPanel_DragEnter;
				DragEventHandler value_DragDrop = dockPanel_DragDrop;
				EventHandler value_ActivePaneChanged = dockPanel_ActivePaneChanged;
				if (_dockPanel != null) {
					_dockPanel.MouseMove -= value_MouseMove;
					_dockPanel.DragEnter -= value_DragEnter;
					_dockPanel.DragDrop -= value_DragDrop;
					_dockPanel.ActivePaneChanged -= value_ActivePaneChanged;
					_dockPanel.ActiveDocumentChanged -= value_ActivePaneChanged;
				}
				_dockPanel = value;
				if (_dockPanel != null) {
					_dockPanel.MouseMove += value_MouseMove;
					_dockPanel.DragEnter += value_DragEnter;
					_dockPanel.DragDrop += value_DragDrop;
					_dockPanel.ActivePaneChanged += value_ActivePaneChanged;
					// a picture activated by the program (Activate) changes the active document only
					_dockPanel.ActiveDocumentChanged += value_ActivePaneChanged;
				}
			}
		}


		internal virtual ToolStripMenuItem PictureEditStdAppToolStripMenuItem {
			get { return _PictureEditStdAppToolStripMenuItem; }
			set {
				MouseEventHandler value_MouseMove = PictureEditStdAppToolStripMenuItem_MouseMove;
				EventHandler value_Click = PictureEditStdAppToolStripMenuItem_Click;
				if (_PictureEditStdAppToolStripMenuItem != null) {
					_PictureEditStdAppToolStripMenuItem.MouseMove -= value_MouseMove;
					_PictureEditStdAppToolStripMenuItem.Click -= value_Click;
				}
				_PictureEditStdAppToolStripMenuItem = value;
				if (_PictureEditStdAppToolStripMenuItem != null) {
					_PictureEditStdAppToolStripMenuItem.MouseMove += value_MouseMove;
					_PictureEditStdAppToolStripMenuItem.Click += value_Click;
				}
			}
		}


		internal virtual LanneTecToolStripMenuItem Layer0ToolStripMenuItem {
			get { return _Layer0ToolStripMenuItem; }
			set {
				MouseEventHandler value_MouseMove = Layer0ToolStripMenuItem_MouseMove;
				if (_Layer0ToolStripMenuItem != null) {
					_Layer0ToolStripMenuItem.MouseMove -= value_MouseMove;
				}
				_Layer0ToolStripMenuItem = value;
				if (_Layer0ToolStripMenuItem != null) {
					_Layer0ToolStripMenuItem.MouseMove += value_MouseMove;
				}
			}
		}


		internal virtual LanneTecToolStripMenuItem LayerAllOffToolStripMenuItem {
			get { return _LayerAllOffToolStripMenuItem; }
			set {
				MouseEventHandler value_MouseMove = LayerAllOffToolStripMenuItem_MouseMove;
				if (_LayerAllOffToolStripMenuItem != null) {
					_LayerAllOffToolStripMenuItem.MouseMove -= value_MouseMove;
				}
				_LayerAllOffToolStripMenuItem = value;
				if (_LayerAllOffToolStripMenuItem != null) {
					_LayerAllOffToolStripMenuItem.MouseMove += value_MouseMove;
				}
			}
		}


		internal virtual ToolStripSeparator ToolStripSeparator43 {
			get { return _ToolStripSeparator43; }
			set { _ToolStripSeparator43 = value; }
		}
	}
}
