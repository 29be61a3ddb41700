/*
 * Handles the main window's container, picture, appearance and drag-and-drop menu events, mostly
 * by toggling global settings or handing work to the active picture window in currentPicture.
 * ContainerDatei resolves container image files and prefers a working copy in the project's tmpImg
 * folder over the project file. ResizePicture takes each selected background image from the open
 * window, else from tmpImg, else from the project, and scales it through ResizeImage. It saves the
 * result into tmpImg, can scale fields by the same ratios, and then sets the global change flag.
 * SetToolbarItems derives toolbar states from the active picture and its selected field.
 */
using System;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using WeifenLuo.WinFormsUI.Docking;

namespace ValvoTra
{
	// Menüpunkte und DockPanel-Ereignisse des Hauptfensters.
	public partial class frmMain : Form
	{
		private void ContainerMirrorHorizontalToolStripMenuItem_Click(object sender, EventArgs e)
		{
			MirrorHorizontally_Container();
		}

		private void ContainerMirrorVerticalToolStripMenuItem_Click(object sender, EventArgs e)
		{
			// Container an der X-Achse spiegeln
			if (currentPicture != null)
			{
				// Fields are mirrored about the image's horizontal centre: with image height 600,
				// a field at Top 100 and Height 50 moves to 600 - 100 - 50 = 450.
				foreach (Feld atField in currentPicture.MyPicture.Controls.OfType<Feld>())
					atField.Top = currentPicture.MyPicture.Image.Height - atField.Top - atField.Height;
				// The picture number is negated to build the three-digit file suffix, so Nr -7
				// gives "007".
				string nr = Strings.Format(-currentPicture.Nr, "000");
				// Rotate180FlipX equals a vertical flip; both the Cntr_ and CntrV images get it,
				// and only the CntrV file is reloaded into the window.
				FlipPicture(ContainerDatei("Cntr_" + nr + ".bmp"), RotateFlipType.Rotate180FlipX);
				string fp = ContainerDatei("CntrV" + nr + ".bmp");
				FlipPicture(fp, RotateFlipType.Rotate180FlipX);
				currentPicture.CreatePicture(fp);
			}
		}

		// Bilddatei eines Containers: die Arbeitskopie in tmpImg (neuer oder geänderter Container), sonst die des Projekts.
		private static string ContainerDatei(string name)
		{
			string kopie = Path.Combine(GlobalFile.glbProject.Path, "tmpImg", name);
			return File.Exists(kopie) ? kopie : Path.Combine(GlobalFile.glbProject.Path, name);
		}

		private void ContainerChangeSizeToolStripMenuItem_Click(object sender, EventArgs e)
		{
			ResizeContainer();
		}

		private void ContainerListToolStripMenuItem_Click(object sender, EventArgs e)
		{
			// Containerliste anzeigen
			if (GlobalFile.frmPictureListe0 != null)
			{
				// The mode is switched only when it differs.
				if (GlobalFile.frmPictureListe0.CurrentMode != EditingMode.Container)
					GlobalFile.frmPictureListe0.setEditingMode(EditingMode.Container);
				if (!GlobalFile.frmPictureListe0.Visible)
					GlobalFile.frmPictureListe0.Show();
				AppearancePictureBarToolStripMenuItem.Checked = true;
			}
		}

		private void ContainerEditBackGroundPictureToolStripMenuItem_Click(object sender, EventArgs e)
		{
			// Background editing from the container menu applies only to pictures numbered zero or
			// below.
			if (currentPicture != null && currentPicture.Nr <= 0)
				currentPicture.editPicture();
		}

		private void Project_ChangePicSizeToolStripMenuItem_Click(object sender, EventArgs e)
		{
			ResizePicture(true);
		}

		private void CommunicationPVMoveToolStripMenuItem_Click(object sender, EventArgs e)
		{
			frmMovePV frm = new frmMovePV();
			frm.ShowDialog();
			frm.Dispose();
		}

		private void UpdateToolStripMenuItem_Click(object sender, EventArgs e)
		{
			frmUpdate frm = new frmUpdate();
			frm.ShowDialog();
			frm.Dispose();
		}

		private void Appearance_IntelliVDF_Click(object sender, EventArgs e)
		{
			GlobalFile.IntelliVDFActive = !GlobalFile.IntelliVDFActive;
			Appearance_IntelliVDF.Checked = GlobalFile.IntelliVDFActive;
		}

		private void AppearanceRasterVisibleToolStripMenuItem_Click(object sender, EventArgs e)
		{
			GlobalFile.RasterVisible = !GlobalFile.RasterVisible;
			AppearanceRasterVisibleToolStripMenuItem.Checked = GlobalFile.RasterVisible;
			// The new setting is persisted before the open pictures are redrawn.
			SaveGridSettings();
			foreach (Form frm in dockPanel.Contents.OfType<FrmBild>())
				((FrmBild)frm).setRaster(GlobalFile.RasterVisible);
		}

		// Am Raster ausrichten (Fang) ein/aus.
		private void AppearanceRasterInactiveToolStripMenuItem_Click(object sender, EventArgs e)
		{
			GlobalFile.SnapToGrid = !GlobalFile.SnapToGrid;
			AppearanceRasterInactiveToolStripMenuItem.Checked = GlobalFile.SnapToGrid;
			SaveGridSettings();
		}

		// Eine auf das Fenster gezogene .prj-Datei wird geöffnet.
		private void dockPanel_DragEnter(object sender, DragEventArgs e)
		{
			// Copy is offered only if at least one dropped path ends in .prj, compared in lower
			// case.
			e.Effect = e.Data.GetDataPresent(DataFormats.FileDrop) && ((string[])e.Data.GetData(DataFormats.FileDrop)).Any(f => f.ToLower().EndsWith(".prj")) ? DragDropEffects.Copy : DragDropEffects.None;
		}

		private void dockPanel_DragDrop(object sender, DragEventArgs e)
		{
			// Only the first .prj file is opened; any further dropped files are ignored.
			string prj = ((string[])e.Data.GetData(DataFormats.FileDrop)).FirstOrDefault(f => f.ToLower().EndsWith(".prj"));
			if (prj != null)
				openProjectFile(prj);
		}

		private void dockPanel_ActivePaneChanged(object sender, EventArgs e)
		{
			FrmBild bild = dockPanel.ActiveDocument as FrmBild;
			// SetActive runs only for a different picture document, so the current one is not
			// activated again.
			if (bild != null && bild != currentPicture)
				bild.SetActive();
		}

		// Projekte ohne DotNet-Ordner stammen aus den alten Editoren.
		private bool Is_Old_LANNETEC_Project(string prjPath)
		{
			// For a file X.prj in folder D, the folder D\X\DotNet is checked.
			string ordner = Path.Combine(Path.GetDirectoryName(prjPath), Path.GetFileNameWithoutExtension(prjPath));
			return !Directory.Exists(Path.Combine(ordner, "DotNet"));
		}

		/// <summary>
		/// Größe des aktuellen Bildes (alleBilder: aller Bilder des Projekts) ändern; die Felder werden
		/// auf Wunsch mit skaliert, das Hintergrundbild gestreckt oder beschnitten.
		/// </summary>
		public void ResizePicture(bool alleBilder)
		{
			// With alleBilder set the method continues without an open picture, and the dialog
			// then starts from the screen size.
			if (currentPicture == null && !alleBilder) return;
			Size size = currentPicture != null && currentPicture.MyPicture.Image != null ? currentPicture.MyPicture.Image.Size : Screen.PrimaryScreen.Bounds.Size;
			frmPictureSize sizeDlg = new frmPictureSize(size, alleBilder);
			if (sizeDlg.ShowDialog() != DialogResult.OK) return;
			// Je Bild die Arbeitskopie in tmpImg, die das Speichern ins Projekt übernimmt; offene
			// Bilder zeigen sie gleich, die Felder der Bilder ziehen mit.
			string tmpImg = Path.Combine(GlobalFile.glbProject.Path, "tmpImg");
			Directory.CreateDirectory(tmpImg);
			for (int nr = 1; nr <= GlobalFile.glbProject.BildBackgroundPicture.Length; nr++)
			{
				string datei = GlobalFile.glbProject.BildBackgroundPicture[nr - 1];
				if (datei == null || !(alleBilder || nr == currentPicture.Nr)) continue;
				FrmBild bild = getLoadedPicture(nr);
				string kopie = Path.Combine(tmpImg, Path.GetFileName(datei));
				// A file is read into memory first, so the Bitmap holds no lock on it and the copy
				// can later be overwritten at the same path.
				Bitmap img = bild != null ? new Bitmap(bild.MyPicture.Image) : new Bitmap(new MemoryStream(File.ReadAllBytes(File.Exists(kopie) ? kopie : datei)));
				// The ratios are taken before ResizeImage replaces img; for example, a width of
				// 800 resized to 1024 gives 1.28.
				double wMult = (double)sizeDlg.getSize.Width / img.Width;
				double hMult = (double)sizeDlg.getSize.Height / img.Height;
				ResizeImage(sizeDlg.getSize, ref img, sizeDlg.StretchImage);
				// The format follows the extension: .png stays PNG, and anything else is saved as
				// BMP.
				img.Save(kopie, kopie.ToLower().EndsWith(".png") ? System.Drawing.Imaging.ImageFormat.Png : System.Drawing.Imaging.ImageFormat.Bmp);
				if (bild != null) bild.MyPicture.Image = img;
				if (sizeDlg.ConvertFields)
					foreach (Feld f in GlobalFile.glbProject.fieldProperties.Where(f => f.BildNr == nr && !f.IsDisposed))
					{
						// With wMult 1.28, a Left of 100 becomes 128; the font follows the height
						// ratio only.
						f.Left = (int)Math.Round(f.Left * wMult);
						f.Width = (int)Math.Round(f.Width * wMult);
						f.Top = (int)Math.Round(f.Top * hMult);
						f.Height = (int)Math.Round(f.Height * hMult);
						f.ResizeFont(hMult);
					}
				if (bild != null) bild.MyPicture.Refresh();
			}
			GlobalFile.SetChangeFlag(true);
		}

		/// <summary>
		/// Die Knöpfe der Symbolleiste, die ein Bild brauchen (Bild bearbeiten, Feld neu, einfügen)
		/// oder ein gewähltes Feld (bearbeiten, kopieren, ausschneiden, löschen), folgen dem aktiven
		/// Bild und seiner Wahl.
		/// </summary>
		public void SetToolbarItems()
		{
			bool bild = currentPicture != null && !currentPicture.IsDisposed;
			bool feld = bild && currentPicture.currentField != null;
			Bild_Editieren.Enabled = bild;
			Feld_Neu.Enabled = bild;
			// Paste also needs at least one field on the field clipboard.
			Feld_Paste.Enabled = bild && GlobalFile.FieldClipBoard.Count > 0;
			Feld_Editieren.Enabled = feld;
			Feld_kopieren.Enabled = feld;
			Feld_Cut.Enabled = feld;
			Feld_Löschen.Enabled = feld;
		}

		// Bringt das Bild auf die neue Größe: gestreckt, oder oben links stehend mit weißem Rand.
		public static void ResizeImage(Size sz, ref Bitmap img, bool stretchImage)
		{
			Bitmap neu = new Bitmap(sz.Width, sz.Height);
			using (Graphics g = Graphics.FromImage(neu))
			{
				// The white fill shows where the unstretched image is smaller than the new size; a
				// larger image is cut off at the right and bottom.
				g.Clear(Color.White);
				g.InterpolationMode = InterpolationMode.HighQualityBicubic;
				if (stretchImage)
					g.DrawImage(img, 0, 0, sz.Width, sz.Height);
				else
					g.DrawImage(img, 0, 0, img.Width, img.Height);
			}
			// The caller's reference now points to the new bitmap.
			img = neu;
		}
	}
}
