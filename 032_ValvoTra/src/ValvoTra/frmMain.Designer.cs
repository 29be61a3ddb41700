using Microsoft.VisualBasic;
using System;
using System.Runtime.CompilerServices;
using System.Windows.Forms;


namespace ValvoTra
{
	public partial class frmMain : System.Windows.Forms.Form
	{
		internal virtual System.Windows.Forms.Panel ToolbarPanel {
			get { return _ToolbarPanel; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _ToolbarPanel = value; }
		}
		private System.Windows.Forms.Panel _ToolbarPanel;
		internal virtual System.Windows.Forms.ToolStripSeparator ToolStripSeparator3 {
			get { return _ToolStripSeparator3; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _ToolStripSeparator3 = value; }
		}
		private System.Windows.Forms.ToolStripSeparator _ToolStripSeparator3;
		internal virtual System.Windows.Forms.ToolStripSeparator ToolStripSeparator1 {
			get { return _ToolStripSeparator1; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _ToolStripSeparator1 = value; }
		}
		private System.Windows.Forms.ToolStripSeparator _ToolStripSeparator1;
		internal virtual System.Windows.Forms.ToolStripSeparator ToolStripSeparator2 {
			get { return _ToolStripSeparator2; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _ToolStripSeparator2 = value; }
		}
		private System.Windows.Forms.ToolStripSeparator _ToolStripSeparator2;
		internal virtual System.Windows.Forms.ToolStripSeparator ToolStripSeparator4 {
			get { return _ToolStripSeparator4; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _ToolStripSeparator4 = value; }
		}
		private System.Windows.Forms.ToolStripSeparator _ToolStripSeparator4;
		internal virtual System.Windows.Forms.ToolStripSeparator ToolStripSeparator5 {
			get { return _ToolStripSeparator5; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _ToolStripSeparator5 = value; }
		}
		private System.Windows.Forms.ToolStripSeparator _ToolStripSeparator5;
		internal virtual System.Windows.Forms.ToolStripSeparator ToolStripSeparator7 {
			get { return _ToolStripSeparator7; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _ToolStripSeparator7 = value; }
		}
		private System.Windows.Forms.ToolStripSeparator _ToolStripSeparator7;
		internal virtual System.Windows.Forms.ToolStripSeparator ToolStripSeparator6 {
			get { return _ToolStripSeparator6; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _ToolStripSeparator6 = value; }
		}
		private System.Windows.Forms.ToolStripSeparator _ToolStripSeparator6;
		internal virtual System.Windows.Forms.SaveFileDialog SaveFileDialog1 {
			get { return _SaveFileDialog1; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _SaveFileDialog1 = value; }
		}
		private System.Windows.Forms.SaveFileDialog _SaveFileDialog1;
		internal virtual LanneTecMenuStrip MainMenu {
			get { return _MainMenu; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set {
				System.Windows.Forms.ToolStripItemClickedEventHandler value_MainMenu_ItemClicked = MainMenu_ItemClicked;
				if (_MainMenu != null) {
					_MainMenu.ItemClicked -= value_MainMenu_ItemClicked;
				}
				_MainMenu = value;
				if (_MainMenu != null) {
					_MainMenu.ItemClicked += value_MainMenu_ItemClicked;
				}
			}
		}
		private LanneTecMenuStrip _MainMenu;
		internal virtual System.Windows.Forms.ToolStripMenuItem ProjectGenerellToolStripMenuItem {
			get { return _ProjectGenerellToolStripMenuItem; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _ProjectGenerellToolStripMenuItem = value; }
		}
		private System.Windows.Forms.ToolStripMenuItem _ProjectGenerellToolStripMenuItem;
		internal virtual System.Windows.Forms.ToolStripMenuItem ProjectNewToolStripMenuItem {
			get { return _ProjectNewToolStripMenuItem; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set {
				System.Windows.Forms.MouseEventHandler value_ProjectNewToolStripMenuItem_MouseMove = ProjectNewToolStripMenuItem_MouseMove;
				System.EventHandler value_ProjectNewToolStripMenuItem_Click = ProjectNewToolStripMenuItem_Click;
				if (_ProjectNewToolStripMenuItem != null) {
					_ProjectNewToolStripMenuItem.MouseMove -= value_ProjectNewToolStripMenuItem_MouseMove;
					_ProjectNewToolStripMenuItem.Click -= value_ProjectNewToolStripMenuItem_Click;
				}
				_ProjectNewToolStripMenuItem = value;
				if (_ProjectNewToolStripMenuItem != null) {
					_ProjectNewToolStripMenuItem.MouseMove += value_ProjectNewToolStripMenuItem_MouseMove;
					_ProjectNewToolStripMenuItem.Click += value_ProjectNewToolStripMenuItem_Click;
				}
			}
		}
		private System.Windows.Forms.ToolStripMenuItem _ProjectNewToolStripMenuItem;
		internal virtual System.Windows.Forms.ToolStripMenuItem ProjectOpenToolStripMenuItem {
			get { return _ProjectOpenToolStripMenuItem; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set {
				System.Windows.Forms.MouseEventHandler value_ProjectOpenToolStripMenuItem_MouseMove = ProjectOpenToolStripMenuItem_MouseMove;
				System.EventHandler value_ProjectOpenToolStripMenuItem_Click = ProjectOpenToolStripMenuItem_Click;
				if (_ProjectOpenToolStripMenuItem != null) {
					_ProjectOpenToolStripMenuItem.MouseMove -= value_ProjectOpenToolStripMenuItem_MouseMove;
					_ProjectOpenToolStripMenuItem.Click -= value_ProjectOpenToolStripMenuItem_Click;
				}
				_ProjectOpenToolStripMenuItem = value;
				if (_ProjectOpenToolStripMenuItem != null) {
					_ProjectOpenToolStripMenuItem.MouseMove += value_ProjectOpenToolStripMenuItem_MouseMove;
					_ProjectOpenToolStripMenuItem.Click += value_ProjectOpenToolStripMenuItem_Click;
				}
			}
		}
		private System.Windows.Forms.ToolStripMenuItem _ProjectOpenToolStripMenuItem;
		internal virtual System.Windows.Forms.ToolStripMenuItem ProjectSaveToolStripMenuItem {
			get { return _ProjectSaveToolStripMenuItem; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set {
				System.Windows.Forms.MouseEventHandler value_ProjectSaveToolStripMenuItem_MouseMove = ProjectSaveToolStripMenuItem_MouseMove;
				System.EventHandler value_ProjectSaveToolStripMenuItem_Click = ProjectSaveToolStripMenuItem_Click;
				if (_ProjectSaveToolStripMenuItem != null) {
					_ProjectSaveToolStripMenuItem.MouseMove -= value_ProjectSaveToolStripMenuItem_MouseMove;
					_ProjectSaveToolStripMenuItem.Click -= value_ProjectSaveToolStripMenuItem_Click;
				}
				_ProjectSaveToolStripMenuItem = value;
				if (_ProjectSaveToolStripMenuItem != null) {
					_ProjectSaveToolStripMenuItem.MouseMove += value_ProjectSaveToolStripMenuItem_MouseMove;
					_ProjectSaveToolStripMenuItem.Click += value_ProjectSaveToolStripMenuItem_Click;
				}
			}
		}
		private System.Windows.Forms.ToolStripMenuItem _ProjectSaveToolStripMenuItem;
		internal virtual System.Windows.Forms.ToolStripMenuItem ProjectSaveAsToolStripMenuItem {
			get { return _ProjectSaveAsToolStripMenuItem; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set {
				System.Windows.Forms.MouseEventHandler value_ProjectSaveAsToolStripMenuItem_MouseMove = ProjectSaveAsToolStripMenuItem_MouseMove;
				System.EventHandler value_ProjectSaveAsToolStripMenuItem_Click = ProjectSaveAsToolStripMenuItem_Click;
				if (_ProjectSaveAsToolStripMenuItem != null) {
					_ProjectSaveAsToolStripMenuItem.MouseMove -= value_ProjectSaveAsToolStripMenuItem_MouseMove;
					_ProjectSaveAsToolStripMenuItem.Click -= value_ProjectSaveAsToolStripMenuItem_Click;
				}
				_ProjectSaveAsToolStripMenuItem = value;
				if (_ProjectSaveAsToolStripMenuItem != null) {
					_ProjectSaveAsToolStripMenuItem.MouseMove += value_ProjectSaveAsToolStripMenuItem_MouseMove;
					_ProjectSaveAsToolStripMenuItem.Click += value_ProjectSaveAsToolStripMenuItem_Click;
				}
			}
		}
		private System.Windows.Forms.ToolStripMenuItem _ProjectSaveAsToolStripMenuItem;
		internal virtual System.Windows.Forms.ToolStripMenuItem ProjectDeleteToolStripMenuItem {
			get { return _ProjectDeleteToolStripMenuItem; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set {
				System.Windows.Forms.MouseEventHandler value_ProjectDeleteToolStripMenuItem_MouseMove = ProjectDeleteToolStripMenuItem_MouseMove;
				System.EventHandler value_ProjectDeleteToolStripMenuItem_Click = ProjectDeleteToolStripMenuItem_Click;
				if (_ProjectDeleteToolStripMenuItem != null) {
					_ProjectDeleteToolStripMenuItem.MouseMove -= value_ProjectDeleteToolStripMenuItem_MouseMove;
					_ProjectDeleteToolStripMenuItem.Click -= value_ProjectDeleteToolStripMenuItem_Click;
				}
				_ProjectDeleteToolStripMenuItem = value;
				if (_ProjectDeleteToolStripMenuItem != null) {
					_ProjectDeleteToolStripMenuItem.MouseMove += value_ProjectDeleteToolStripMenuItem_MouseMove;
					_ProjectDeleteToolStripMenuItem.Click += value_ProjectDeleteToolStripMenuItem_Click;
				}
			}
		}
		private System.Windows.Forms.ToolStripMenuItem _ProjectDeleteToolStripMenuItem;
		internal virtual System.Windows.Forms.ToolStripMenuItem ProjectImportToolStripMenuItem {
			get { return _ProjectImportToolStripMenuItem; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set {
				System.Windows.Forms.MouseEventHandler value_ProjectImportToolStripMenuItem_MouseMove = ProjectImportToolStripMenuItem_MouseMove;
				System.EventHandler value_ProjectImportToolStripMenuItem_Click = ProjectImportToolStripMenuItem_Click;
				if (_ProjectImportToolStripMenuItem != null) {
					_ProjectImportToolStripMenuItem.MouseMove -= value_ProjectImportToolStripMenuItem_MouseMove;
					_ProjectImportToolStripMenuItem.Click -= value_ProjectImportToolStripMenuItem_Click;
				}
				_ProjectImportToolStripMenuItem = value;
				if (_ProjectImportToolStripMenuItem != null) {
					_ProjectImportToolStripMenuItem.MouseMove += value_ProjectImportToolStripMenuItem_MouseMove;
					_ProjectImportToolStripMenuItem.Click += value_ProjectImportToolStripMenuItem_Click;
				}
			}
		}
		private System.Windows.Forms.ToolStripMenuItem _ProjectImportToolStripMenuItem;
		internal virtual System.Windows.Forms.ToolStripMenuItem ProjectExportToolStripMenuItem {
			get { return _ProjectExportToolStripMenuItem; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set {
				System.Windows.Forms.MouseEventHandler value_ProjectExportToolStripMenuItem_MouseMove = ProjectexportToolStripMenuItem_MouseMove;
				System.EventHandler value_ProjectExportToolStripMenuItem_Click = ProjectExportToolStripMenuItem_Click;
				if (_ProjectExportToolStripMenuItem != null) {
					_ProjectExportToolStripMenuItem.MouseMove -= value_ProjectExportToolStripMenuItem_MouseMove;
					_ProjectExportToolStripMenuItem.Click -= value_ProjectExportToolStripMenuItem_Click;
				}
				_ProjectExportToolStripMenuItem = value;
				if (_ProjectExportToolStripMenuItem != null) {
					_ProjectExportToolStripMenuItem.MouseMove += value_ProjectExportToolStripMenuItem_MouseMove;
					_ProjectExportToolStripMenuItem.Click += value_ProjectExportToolStripMenuItem_Click;
				}
			}
		}
		private System.Windows.Forms.ToolStripMenuItem _ProjectExportToolStripMenuItem;
		internal virtual System.Windows.Forms.ToolStripMenuItem ProjectPropertiesMenuToolStripMenuItem {
			get { return _ProjectPropertiesMenuToolStripMenuItem; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set {
				System.Windows.Forms.MouseEventHandler value_ProjectPropertiesMenuToolStripMenuItem_MouseMove = ProjectPropertiesMenuToolStripMenuItem_MouseMove;
				System.EventHandler value_ProjectPropertiesMenuToolStripMenuItem_Click = ProjectPropertiesMenuToolStripMenuItem_Click;
				if (_ProjectPropertiesMenuToolStripMenuItem != null) {
					_ProjectPropertiesMenuToolStripMenuItem.MouseMove -= value_ProjectPropertiesMenuToolStripMenuItem_MouseMove;
					_ProjectPropertiesMenuToolStripMenuItem.Click -= value_ProjectPropertiesMenuToolStripMenuItem_Click;
				}
				_ProjectPropertiesMenuToolStripMenuItem = value;
				if (_ProjectPropertiesMenuToolStripMenuItem != null) {
					_ProjectPropertiesMenuToolStripMenuItem.MouseMove += value_ProjectPropertiesMenuToolStripMenuItem_MouseMove;
					_ProjectPropertiesMenuToolStripMenuItem.Click += value_ProjectPropertiesMenuToolStripMenuItem_Click;
				}
			}
		}
		private System.Windows.Forms.ToolStripMenuItem _ProjectPropertiesMenuToolStripMenuItem;
		internal virtual System.Windows.Forms.ToolStripMenuItem ProjectExitToolStripMenuItem {
			get { return _ProjectExitToolStripMenuItem; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set {
				System.Windows.Forms.MouseEventHandler value_ProjectExitToolStripMenuItem_MouseMove = ProjectExitToolStripMenuItem_MouseMove;
				System.EventHandler value_ProjectExitToolStripMenuItem_Click = ProjectExitToolStripMenuItem_Click;
				if (_ProjectExitToolStripMenuItem != null) {
					_ProjectExitToolStripMenuItem.MouseMove -= value_ProjectExitToolStripMenuItem_MouseMove;
					_ProjectExitToolStripMenuItem.Click -= value_ProjectExitToolStripMenuItem_Click;
				}
				_ProjectExitToolStripMenuItem = value;
				if (_ProjectExitToolStripMenuItem != null) {
					_ProjectExitToolStripMenuItem.MouseMove += value_ProjectExitToolStripMenuItem_MouseMove;
					_ProjectExitToolStripMenuItem.Click += value_ProjectExitToolStripMenuItem_Click;
				}
			}
		}
		private System.Windows.Forms.ToolStripMenuItem _ProjectExitToolStripMenuItem;
		internal virtual System.Windows.Forms.ToolStripMenuItem PictureGenerellToolStripMenuItem {
			get { return _PictureGenerellToolStripMenuItem; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set {
				System.Windows.Forms.MouseEventHandler value_PictureGenerellToolStripMenuItem_MouseMove = PictureGenerellToolStripMenuItem_MouseMove;
				System.EventHandler value_PictureGenerellToolStripMenuItem_Click = PictureGenerellToolStripMenuItem_Click;
				System.EventHandler value_PictureGenerellToolStripMenuItem_DropDownOpening = PictureGenerellToolStripMenuItem_DropDownOpening;
				if (_PictureGenerellToolStripMenuItem != null) {
					_PictureGenerellToolStripMenuItem.MouseMove -= value_PictureGenerellToolStripMenuItem_MouseMove;
					_PictureGenerellToolStripMenuItem.Click -= value_PictureGenerellToolStripMenuItem_Click;
					_PictureGenerellToolStripMenuItem.DropDownOpening -= value_PictureGenerellToolStripMenuItem_DropDownOpening;
				}
				_PictureGenerellToolStripMenuItem = value;
				if (_PictureGenerellToolStripMenuItem != null) {
					_PictureGenerellToolStripMenuItem.MouseMove += value_PictureGenerellToolStripMenuItem_MouseMove;
					_PictureGenerellToolStripMenuItem.Click += value_PictureGenerellToolStripMenuItem_Click;
					_PictureGenerellToolStripMenuItem.DropDownOpening += value_PictureGenerellToolStripMenuItem_DropDownOpening;
				}
			}
		}
		private System.Windows.Forms.ToolStripMenuItem _PictureGenerellToolStripMenuItem;
		internal virtual System.Windows.Forms.ToolStripMenuItem PictureNewToolStripMenuItem {
			get { return _PictureNewToolStripMenuItem; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set {
				System.Windows.Forms.MouseEventHandler value_PictureNewToolStripMenuItem_MouseMove = PictureNewToolStripMenuItem_MouseMove;
				System.EventHandler value_PictureNewToolStripMenuItem_Click = PictureNewToolStripMenuItem_Click;
				if (_PictureNewToolStripMenuItem != null) {
					_PictureNewToolStripMenuItem.MouseMove -= value_PictureNewToolStripMenuItem_MouseMove;
					_PictureNewToolStripMenuItem.Click -= value_PictureNewToolStripMenuItem_Click;
				}
				_PictureNewToolStripMenuItem = value;
				if (_PictureNewToolStripMenuItem != null) {
					_PictureNewToolStripMenuItem.MouseMove += value_PictureNewToolStripMenuItem_MouseMove;
					_PictureNewToolStripMenuItem.Click += value_PictureNewToolStripMenuItem_Click;
				}
			}
		}
		private System.Windows.Forms.ToolStripMenuItem _PictureNewToolStripMenuItem;
		internal virtual System.Windows.Forms.ToolStripMenuItem PictureEditToolStripMenuItem {
			get { return _PictureEditToolStripMenuItem; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set {
				System.Windows.Forms.MouseEventHandler value_PictureEditToolStripMenuItem_MouseMove = PictureEditToolStripMenuItem_MouseMove;
				System.EventHandler value_PictureEditToolStripMenuItem_Click = PictureEditToolStripMenuItem_Click;
				if (_PictureEditToolStripMenuItem != null) {
					_PictureEditToolStripMenuItem.MouseMove -= value_PictureEditToolStripMenuItem_MouseMove;
					_PictureEditToolStripMenuItem.Click -= value_PictureEditToolStripMenuItem_Click;
				}
				_PictureEditToolStripMenuItem = value;
				if (_PictureEditToolStripMenuItem != null) {
					_PictureEditToolStripMenuItem.MouseMove += value_PictureEditToolStripMenuItem_MouseMove;
					_PictureEditToolStripMenuItem.Click += value_PictureEditToolStripMenuItem_Click;
				}
			}
		}
		private System.Windows.Forms.ToolStripMenuItem _PictureEditToolStripMenuItem;
		internal virtual System.Windows.Forms.ToolStripMenuItem PictureListToolStripMenuItem {
			get { return _PictureListToolStripMenuItem; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set {
				System.Windows.Forms.MouseEventHandler value_PictureListToolStripMenuItem_MouseMove = PictureListToolStripMenuItem_MouseMove;
				System.EventHandler value_PictureListToolStripMenuItem_Click = PictureListToolStripMenuItem_Click;
				if (_PictureListToolStripMenuItem != null) {
					_PictureListToolStripMenuItem.MouseMove -= value_PictureListToolStripMenuItem_MouseMove;
					_PictureListToolStripMenuItem.Click -= value_PictureListToolStripMenuItem_Click;
				}
				_PictureListToolStripMenuItem = value;
				if (_PictureListToolStripMenuItem != null) {
					_PictureListToolStripMenuItem.MouseMove += value_PictureListToolStripMenuItem_MouseMove;
					_PictureListToolStripMenuItem.Click += value_PictureListToolStripMenuItem_Click;
				}
			}
		}
		private System.Windows.Forms.ToolStripMenuItem _PictureListToolStripMenuItem;
		internal virtual System.Windows.Forms.ToolStripMenuItem PictureChangeNameToolStripMenuItem {
			get { return _PictureChangeNameToolStripMenuItem; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set {
				System.Windows.Forms.MouseEventHandler value_PictureChangeNameToolStripMenuItem_MouseMove = PictureChangeNameToolStripMenuItem_MouseMove;
				if (_PictureChangeNameToolStripMenuItem != null) {
					_PictureChangeNameToolStripMenuItem.MouseMove -= value_PictureChangeNameToolStripMenuItem_MouseMove;
				}
				_PictureChangeNameToolStripMenuItem = value;
				if (_PictureChangeNameToolStripMenuItem != null) {
					_PictureChangeNameToolStripMenuItem.MouseMove += value_PictureChangeNameToolStripMenuItem_MouseMove;
				}
			}
		}
		private System.Windows.Forms.ToolStripMenuItem _PictureChangeNameToolStripMenuItem;
		internal virtual System.Windows.Forms.ToolStripMenuItem PictureCopyToolStripMenuItem {
			get { return _PictureCopyToolStripMenuItem; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set {
				System.Windows.Forms.MouseEventHandler value_PictureCopyToolStripMenuItem_MouseMove = PictureCopyToolStripMenuItem_MouseMove;
				System.EventHandler value_PictureCopyToolStripMenuItem_Click = PictureCopyToolStripMenuItem_Click;
				if (_PictureCopyToolStripMenuItem != null) {
					_PictureCopyToolStripMenuItem.MouseMove -= value_PictureCopyToolStripMenuItem_MouseMove;
					_PictureCopyToolStripMenuItem.Click -= value_PictureCopyToolStripMenuItem_Click;
				}
				_PictureCopyToolStripMenuItem = value;
				if (_PictureCopyToolStripMenuItem != null) {
					_PictureCopyToolStripMenuItem.MouseMove += value_PictureCopyToolStripMenuItem_MouseMove;
					_PictureCopyToolStripMenuItem.Click += value_PictureCopyToolStripMenuItem_Click;
				}
			}
		}
		private System.Windows.Forms.ToolStripMenuItem _PictureCopyToolStripMenuItem;
		internal virtual System.Windows.Forms.ToolStripMenuItem PictureDeleteToolStripMenuItem {
			get { return _PictureDeleteToolStripMenuItem; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set {
				System.Windows.Forms.MouseEventHandler value_PictureDeleteToolStripMenuItem_MouseMove = PictureDeleteToolStripMenuItem_MouseMove;
				System.EventHandler value_PictureDeleteToolStripMenuItem_Click = PictureDeleteToolStripMenuItem_Click;
				if (_PictureDeleteToolStripMenuItem != null) {
					_PictureDeleteToolStripMenuItem.MouseMove -= value_PictureDeleteToolStripMenuItem_MouseMove;
					_PictureDeleteToolStripMenuItem.Click -= value_PictureDeleteToolStripMenuItem_Click;
				}
				_PictureDeleteToolStripMenuItem = value;
				if (_PictureDeleteToolStripMenuItem != null) {
					_PictureDeleteToolStripMenuItem.MouseMove += value_PictureDeleteToolStripMenuItem_MouseMove;
					_PictureDeleteToolStripMenuItem.Click += value_PictureDeleteToolStripMenuItem_Click;
				}
			}
		}
		private System.Windows.Forms.ToolStripMenuItem _PictureDeleteToolStripMenuItem;
		internal virtual System.Windows.Forms.ToolStripMenuItem PictureChangeSizeToolStripMenuItem {
			get { return _PictureChangeSizeToolStripMenuItem; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set {
				System.Windows.Forms.MouseEventHandler value_PictureChangeSizeToolStripMenuItem_MouseMove = PictureChangeSizeToolStripMenuItem_MouseMove;
				System.EventHandler value_PictureChangeSizeToolStripMenuItem_Click = PictureChangeSizeToolStripMenuItem_Click;
				if (_PictureChangeSizeToolStripMenuItem != null) {
					_PictureChangeSizeToolStripMenuItem.MouseMove -= value_PictureChangeSizeToolStripMenuItem_MouseMove;
					_PictureChangeSizeToolStripMenuItem.Click -= value_PictureChangeSizeToolStripMenuItem_Click;
				}
				_PictureChangeSizeToolStripMenuItem = value;
				if (_PictureChangeSizeToolStripMenuItem != null) {
					_PictureChangeSizeToolStripMenuItem.MouseMove += value_PictureChangeSizeToolStripMenuItem_MouseMove;
					_PictureChangeSizeToolStripMenuItem.Click += value_PictureChangeSizeToolStripMenuItem_Click;
				}
			}
		}
		private System.Windows.Forms.ToolStripMenuItem _PictureChangeSizeToolStripMenuItem;
		internal virtual System.Windows.Forms.ToolStripMenuItem PictureFixFieldsToolStripMenuItem {
			get { return _PictureFixFieldsToolStripMenuItem; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set {
				System.Windows.Forms.MouseEventHandler value_PictureFixFieldsToolStripMenuItem_MouseMove = PictureFixFieldsToolStripMenuItem_MouseMove;
				System.EventHandler value_PictureFixFieldsToolStripMenuItem_Click = PictureFixFieldsToolStripMenuItem_Click;
				if (_PictureFixFieldsToolStripMenuItem != null) {
					_PictureFixFieldsToolStripMenuItem.MouseMove -= value_PictureFixFieldsToolStripMenuItem_MouseMove;
					_PictureFixFieldsToolStripMenuItem.Click -= value_PictureFixFieldsToolStripMenuItem_Click;
				}
				_PictureFixFieldsToolStripMenuItem = value;
				if (_PictureFixFieldsToolStripMenuItem != null) {
					_PictureFixFieldsToolStripMenuItem.MouseMove += value_PictureFixFieldsToolStripMenuItem_MouseMove;
					_PictureFixFieldsToolStripMenuItem.Click += value_PictureFixFieldsToolStripMenuItem_Click;
				}
			}
		}
		private System.Windows.Forms.ToolStripMenuItem _PictureFixFieldsToolStripMenuItem;
		internal virtual System.Windows.Forms.ToolStripMenuItem PictureMirrorVerticalToolStripMenuItem {
			get { return _PictureMirrorVerticalToolStripMenuItem; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set {
				System.Windows.Forms.MouseEventHandler value_PictureMirrorVerticalToolStripMenuItem_MouseMove = PictureMirrorVerticalToolStripMenuItem_MouseMove;
				System.EventHandler value_PictureMirrorVerticalToolStripMenuItem_Click = PictureMirrorVerticalToolStripMenuItem_Click;
				if (_PictureMirrorVerticalToolStripMenuItem != null) {
					_PictureMirrorVerticalToolStripMenuItem.MouseMove -= value_PictureMirrorVerticalToolStripMenuItem_MouseMove;
					_PictureMirrorVerticalToolStripMenuItem.Click -= value_PictureMirrorVerticalToolStripMenuItem_Click;
				}
				_PictureMirrorVerticalToolStripMenuItem = value;
				if (_PictureMirrorVerticalToolStripMenuItem != null) {
					_PictureMirrorVerticalToolStripMenuItem.MouseMove += value_PictureMirrorVerticalToolStripMenuItem_MouseMove;
					_PictureMirrorVerticalToolStripMenuItem.Click += value_PictureMirrorVerticalToolStripMenuItem_Click;
				}
			}
		}
		private System.Windows.Forms.ToolStripMenuItem _PictureMirrorVerticalToolStripMenuItem;
		internal virtual System.Windows.Forms.ToolStripMenuItem PictureMirrorHorizontalToolStripMenuItem {
			get { return _PictureMirrorHorizontalToolStripMenuItem; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set {
				System.Windows.Forms.MouseEventHandler value_PictureMirrorHorizontalToolStripMenuItem_MouseMove = PictureMirrorHorizontalToolStripMenuItem_MouseMove;
				System.EventHandler value_PictureMirrorHorizontalToolStripMenuItem_Click = PictureMirrorHorizontalToolStripMenuItem_Click;
				if (_PictureMirrorHorizontalToolStripMenuItem != null) {
					_PictureMirrorHorizontalToolStripMenuItem.MouseMove -= value_PictureMirrorHorizontalToolStripMenuItem_MouseMove;
					_PictureMirrorHorizontalToolStripMenuItem.Click -= value_PictureMirrorHorizontalToolStripMenuItem_Click;
				}
				_PictureMirrorHorizontalToolStripMenuItem = value;
				if (_PictureMirrorHorizontalToolStripMenuItem != null) {
					_PictureMirrorHorizontalToolStripMenuItem.MouseMove += value_PictureMirrorHorizontalToolStripMenuItem_MouseMove;
					_PictureMirrorHorizontalToolStripMenuItem.Click += value_PictureMirrorHorizontalToolStripMenuItem_Click;
				}
			}
		}
		private System.Windows.Forms.ToolStripMenuItem _PictureMirrorHorizontalToolStripMenuItem;
		internal virtual System.Windows.Forms.ToolStripMenuItem ContainerGenerellToolStripMenuItem {
			get { return _ContainerGenerellToolStripMenuItem; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set {
				System.Windows.Forms.MouseEventHandler value_ContainerGenerellToolStripMenuItem_MouseMove = ContainerGenerellToolStripMenuItem_MouseMove;
				System.EventHandler value_ContainerGenerellToolStripMenuItem_Click = ContainerGenerellToolStripMenuItem_Click;
				System.EventHandler value_ContainerGenerellToolStripMenuItem_DropDownOpening = ContainerGenerellToolStripMenuItem_DropDownOpening;
				if (_ContainerGenerellToolStripMenuItem != null) {
					_ContainerGenerellToolStripMenuItem.MouseMove -= value_ContainerGenerellToolStripMenuItem_MouseMove;
					_ContainerGenerellToolStripMenuItem.Click -= value_ContainerGenerellToolStripMenuItem_Click;
					_ContainerGenerellToolStripMenuItem.DropDownOpening -= value_ContainerGenerellToolStripMenuItem_DropDownOpening;
				}
				_ContainerGenerellToolStripMenuItem = value;
				if (_ContainerGenerellToolStripMenuItem != null) {
					_ContainerGenerellToolStripMenuItem.MouseMove += value_ContainerGenerellToolStripMenuItem_MouseMove;
					_ContainerGenerellToolStripMenuItem.Click += value_ContainerGenerellToolStripMenuItem_Click;
					_ContainerGenerellToolStripMenuItem.DropDownOpening += value_ContainerGenerellToolStripMenuItem_DropDownOpening;
				}
			}
		}
		private System.Windows.Forms.ToolStripMenuItem _ContainerGenerellToolStripMenuItem;
		internal virtual System.Windows.Forms.ToolStripMenuItem ContainerInsertInPictureToolStripMenuItem {
			get { return _ContainerInsertInPictureToolStripMenuItem; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set {
				System.Windows.Forms.MouseEventHandler value_ContainerInsertInPictureToolStripMenuItem_MouseMove = ContainerInsertInPictureToolStripMenuItem_MouseMove;
				if (_ContainerInsertInPictureToolStripMenuItem != null) {
					_ContainerInsertInPictureToolStripMenuItem.MouseMove -= value_ContainerInsertInPictureToolStripMenuItem_MouseMove;
				}
				_ContainerInsertInPictureToolStripMenuItem = value;
				if (_ContainerInsertInPictureToolStripMenuItem != null) {
					_ContainerInsertInPictureToolStripMenuItem.MouseMove += value_ContainerInsertInPictureToolStripMenuItem_MouseMove;
				}
			}
		}
		private System.Windows.Forms.ToolStripMenuItem _ContainerInsertInPictureToolStripMenuItem;
		internal virtual System.Windows.Forms.ToolStripMenuItem ContainerRemovefromPictureToolStripMenuItem {
			get { return _ContainerRemovefromPictureToolStripMenuItem; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set {
				System.Windows.Forms.MouseEventHandler value_ContainerRemovefromPictureToolStripMenuItem_MouseMove = ContainerRemovefromPictureToolStripMenuItem_MouseMove;
				if (_ContainerRemovefromPictureToolStripMenuItem != null) {
					_ContainerRemovefromPictureToolStripMenuItem.MouseMove -= value_ContainerRemovefromPictureToolStripMenuItem_MouseMove;
				}
				_ContainerRemovefromPictureToolStripMenuItem = value;
				if (_ContainerRemovefromPictureToolStripMenuItem != null) {
					_ContainerRemovefromPictureToolStripMenuItem.MouseMove += value_ContainerRemovefromPictureToolStripMenuItem_MouseMove;
				}
			}
		}
		private System.Windows.Forms.ToolStripMenuItem _ContainerRemovefromPictureToolStripMenuItem;
		internal virtual System.Windows.Forms.ToolStripMenuItem ContainerEditBackGroundPictureToolStripMenuItem {
			get { return _ContainerEditBackGroundPictureToolStripMenuItem; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set {
				System.Windows.Forms.MouseEventHandler value_ContainerEditBackGroundPictureToolStripMenuItem_MouseMove = ContainerEditBackGroundPictureToolStripMenuItem_MouseMove;
				System.EventHandler value_ContainerEditBackGroundPictureToolStripMenuItem_Click = ContainerEditBackGroundPictureToolStripMenuItem_Click;
				if (_ContainerEditBackGroundPictureToolStripMenuItem != null) {
					_ContainerEditBackGroundPictureToolStripMenuItem.MouseMove -= value_ContainerEditBackGroundPictureToolStripMenuItem_MouseMove;
					_ContainerEditBackGroundPictureToolStripMenuItem.Click -= value_ContainerEditBackGroundPictureToolStripMenuItem_Click;
				}
				_ContainerEditBackGroundPictureToolStripMenuItem = value;
				if (_ContainerEditBackGroundPictureToolStripMenuItem != null) {
					_ContainerEditBackGroundPictureToolStripMenuItem.MouseMove += value_ContainerEditBackGroundPictureToolStripMenuItem_MouseMove;
					_ContainerEditBackGroundPictureToolStripMenuItem.Click += value_ContainerEditBackGroundPictureToolStripMenuItem_Click;
				}
			}
		}
		private System.Windows.Forms.ToolStripMenuItem _ContainerEditBackGroundPictureToolStripMenuItem;
		internal virtual System.Windows.Forms.ToolStripMenuItem ContainerListToolStripMenuItem {
			get { return _ContainerListToolStripMenuItem; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set {
				System.Windows.Forms.MouseEventHandler value_ContainerListToolStripMenuItem_MouseMove = ContainerListToolStripMenuItem_MouseMove;
				System.EventHandler value_ContainerListToolStripMenuItem_Click = ContainerListToolStripMenuItem_Click;
				if (_ContainerListToolStripMenuItem != null) {
					_ContainerListToolStripMenuItem.MouseMove -= value_ContainerListToolStripMenuItem_MouseMove;
					_ContainerListToolStripMenuItem.Click -= value_ContainerListToolStripMenuItem_Click;
				}
				_ContainerListToolStripMenuItem = value;
				if (_ContainerListToolStripMenuItem != null) {
					_ContainerListToolStripMenuItem.MouseMove += value_ContainerListToolStripMenuItem_MouseMove;
					_ContainerListToolStripMenuItem.Click += value_ContainerListToolStripMenuItem_Click;
				}
			}
		}
		private System.Windows.Forms.ToolStripMenuItem _ContainerListToolStripMenuItem;
		internal virtual System.Windows.Forms.ToolStripMenuItem ContainerChangeNameToolStripMenuItem {
			get { return _ContainerChangeNameToolStripMenuItem; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set {
				System.Windows.Forms.MouseEventHandler value_ContainerChangeNameToolStripMenuItem_MouseMove = ContainerChangeNameToolStripMenuItem_MouseMove;
				if (_ContainerChangeNameToolStripMenuItem != null) {
					_ContainerChangeNameToolStripMenuItem.MouseMove -= value_ContainerChangeNameToolStripMenuItem_MouseMove;
				}
				_ContainerChangeNameToolStripMenuItem = value;
				if (_ContainerChangeNameToolStripMenuItem != null) {
					_ContainerChangeNameToolStripMenuItem.MouseMove += value_ContainerChangeNameToolStripMenuItem_MouseMove;
				}
			}
		}
		private System.Windows.Forms.ToolStripMenuItem _ContainerChangeNameToolStripMenuItem;
	}
}
