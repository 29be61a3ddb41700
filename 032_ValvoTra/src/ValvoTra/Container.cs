/*
 * Shows a numbered container of fields as one field, keeping its shared state in a ContainerData
 * entry in the project's loadedContainers list, which getData finds by number. The constructor
 * registers that entry if none exists, and OnPaint draws either the entry's cached FieldImage or,
 * when transparent, a fresh render of each child field. Edit opens the contents in a FrmBild
 * numbered with the negated container number and hooks its control events so FieldList follows
 * edits there. Mirror and ChangeSize change the fields and background, write both images under
 * tmpImg and reload any open editor. The static helpers find container numbers from Cntr_ files on
 * disk.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using System.Drawing;
using System.IO;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using WeifenLuo.WinFormsUI.Docking;
using System.ComponentModel;
using ValvoTra.CustomPropertyGrid;

namespace ValvoTra
{
	public class Container : Feld
	{
		/// <summary>
		/// Keys the ContainerData lookup, the ContainerNames slot and the file names, which are
		/// formatted with at least three digits, e.g. 7 becomes "007" and 1234 stays "1234".
		/// </summary>
		int nr;	//Containernummer
		string container_name;
		private bool _transparent = false;
		private bool _forceSize = false;
		PVADR pr_statusAdresse;	//Statusadresse
		StatusBits pr_statusBits;	//Statusbits

		/// <summary>
		/// Example: a stored value of 3 means (3 - 1) * 90 = 180 degrees.
		/// </summary>
		int pr_Winkel = 0;			//Rotation 0 = kein Winkel, sonst: Winkel = (pr_Winkel - 1) * 90 Grad
		int pr_Passwort = 0; // Passwort für Containerbedienung
		/// <summary>
		/// Initialisiert einen neuen Container
		/// </summary>
		/// <param name="nr">Die gewünschte Containernummer</param>
		public Container(int nr, bool OriginalSize = false)
		{
			this.nr = nr;
			// Grows the name array so index nr is valid while keeping the old names, e.g. length 5
			// and nr 7 gives length 8.
			if (GlobalFile.glbProject.ContainerNames.Length <= nr)
			{
				GlobalFile.glbProject.ContainerNames = (string[])Utils.CopyArray(GlobalFile.glbProject.ContainerNames, new string[nr + 1]);
			}
			// If the slot is empty, container_name stays null and ContainerName returns null.
			if (GlobalFile.glbProject.ContainerNames[nr] != null)
			{
				container_name = GlobalFile.glbProject.ContainerNames[nr];
			}


			if (GlobalFile.glbProject.loadedContainers == null)
				GlobalFile.glbProject.loadedContainers = new List<ContainerData>();

			// Only one ContainerData per number is added, so a second Container with the same
			// number shares the existing entry and its stored data.
			bool exist = false;
			foreach (ContainerData t in GlobalFile.glbProject.loadedContainers)
			{
				if (t.ContainerNr == nr)
				{
					exist = true;
					break;
				}
			}

			if (!exist)
				GlobalFile.glbProject.loadedContainers.Add(new ContainerData(nr, this.Width, this.Height));

			// getData finds an entry here because one was ensured above.
			this.Image = getData().FieldImage;

			// Without OriginalSize the control keeps its own size, and OnPaint scales the stored
			// contents to fit it.
			if (OriginalSize)
			{
				this.Width = getData().ContainerSize.Width;
				this.Height = getData().ContainerSize.Height;
			}

			pr_statusAdresse = new PVADR(0, 0, 0, 0, 0);
			pr_statusBits = new StatusBits(0, 0);


		}

		#region Properties

		[System.ComponentModel.Browsable(false)]
		public virtual bool Auto_Size
		{
			// Reads and writes the inherited pr_Autosize field.
			get { return pr_Autosize; }
			set { pr_Autosize = value; }
		}

		[CustomPropertyGrid.DisplayName("*Passwort")]
		[TypeConverter(typeof(ValvoTra.PasswortConverter))]
		[customCategory("*Verhalten")]
		[customDescription("*Berechtigung_desc")]
		[PropertyOrder(9)]
		public int Passwort
		{
			get
			{
				return pr_Passwort;
			}
			set
			{
				// Marks the project changed on every assignment, even when the value is the same.
				pr_Passwort = value;
				GlobalFile.SetChangeFlag(true);
			}
		}

		[CustomPropertyGrid.DisplayName("*TransparenterHintergrund")]
		[PropertyOrder(99)]
		[customDescription("*TransparenterHintergrund_desc")]
		[customCategory("*Darstellung")]
		[TypeConverter(typeof(BooleanConverter))]
		public bool IsTransparent
		{
			get
			{
				return _transparent;
			}
			set
			{
				// Only a real change sets the change flag.
				if (value != _transparent)
				{
					_transparent = value;
					GlobalFile.SetChangeFlag(true);
				}
			}
		}

		[TypeConverter(typeof(RotationConverter))]
		[customCategory("*Darstellung")]
		[CustomPropertyGrid.DisplayName("*Rotation")]
		[PropertyOrder(18)]
		[System.ComponentModel.Browsable(false)]
		[customDescription("*Rotation_desc")]
		public int Winkel
		{
			get
			{
				return pr_Winkel;
			}
			set
			{
				pr_Winkel = value;
				GlobalFile.SetChangeFlag(true);
			}
		}

		[PropertyOrder(3)]
		[customCategory("*Container_Offset")]
		[customDescription("*Container_Offset_GR_desc")]
		[CustomPropertyGrid.DisplayName("*Container_Offset_GR")]
		public int Offset_GR
		{
			get
			{
				return pr_Offset_GR;
			}
			set
			{
				// Clamps the value into 0..255, e.g. 300 is stored as 255 and -4 as 0. No change
				// flag is set here.
				if (value < 0)
				{
					value = 0;
				}

				if (value > 255)
				{
					value = 255;
				}

				pr_Offset_GR = value;
			}
		}

		[CustomPropertyGrid.DisplayName("*Container_Offset_PV")]
		[customCategory("*Container_Offset")]
		[PropertyOrder(4)]
		[customDescription("*Container_Offset_PV_desc")]
		public int Offset_PV
		{
			get
			{
				return pr_Offset_PV;
			}
			set
			{
				// Same 0..255 clamp as Offset_GR.
				if (value < 0)
				{
					value = 0;
				}

				if (value > 255)
				{
					value = 255;
				}

				pr_Offset_PV = value;
			}
		}

		[PropertyOrder(5)]
		[customDescription("*Container_Offset_Array_desc")]
		[customCategory("*Container_Offset")]
		[CustomPropertyGrid.DisplayName("*Container_Offset_Array")]
		public int Offset_Array
		{
			get
			{
				return pr_Offset_Array;
			}
			set
			{
				// Only negative values are raised to 0. There is no upper limit here, unlike the
				// other two offsets.
				if (value < 0)
				{
					value = 0;
				}
				pr_Offset_Array = value;
			}
		}

		[TypeConverter(typeof(ValvoTra.LayerConverter))]
		[customCategory("*Allgemein")]
		[CustomPropertyGrid.DisplayName("*Layer")]
		[customDescription("*LayerCntr_desc")]
		[PropertyOrder(8)]
		public override int Layer
		{
			get
			{
				return base.Layer;
			}
			set
			{
				base.Layer = value;
			}
		}

		[CustomPropertyGrid.ReadOnly(true)]
		public override string Feldtyp
		{
			get
			{
				return base.Feldtyp;
			}
		}

		/// <summary>
		/// Liefert die Containernummer
		/// </summary>

		[PropertyOrder(0)]
		[CustomPropertyGrid.DisplayName("*Container_Nr")]
		[CustomPropertyGrid.ReadOnly(true)]
		[customDescription("*Container_NR_desc")]
		[customCategory("*ContainerInfo")]
		public int Nummer
		{
			get
			{
				return nr;
			}
		}

		/// <summary>
		/// Liefert den Namen des Containers
		/// </summary>
		[customCategory("*ContainerInfo")]
		[customDescription("*Container_Name_desc")]
		[CustomPropertyGrid.DisplayName("*Container_Name")]
		[CustomPropertyGrid.ReadOnly(true)]
		[PropertyOrder(1)]
		public string ContainerName
		{
			get
			{
				return container_name;
			}
		}

		[System.ComponentModel.Browsable(false)]
		public override int RoundCorners
		{
			// Always 0, and the setter also forces the base value to 0.
			get { return 0; }
			set { base.RoundCorners = 0; }
		}

		[System.ComponentModel.Browsable(false)]
		public override FieldEffect Effect
		{
			// Always reads as None.
			get { return FieldEffect.None; }
			set { base.RoundCorners = 0; }
		}

		#endregion

		public void EnableResize()
		{
			_forceSize = true;
		}
		public void DisableResize()
		{
			_forceSize = false;
		}

		#region Methods

		protected override void OnPaint(PaintEventArgs pe)
		{
			try
			{
				if (_transparent)
				{
					// Transparent mode builds an off-screen image of the child fields rather than
					// using the cached FieldImage.
					this.BackColor = Color.Transparent;
					using (Bitmap dummy = new Bitmap(Width, Height))
					using (Graphics gr = Graphics.FromImage(dummy))
					{
					gr.FillRectangle(Brushes.Transparent, 0, 0, dummy.Width, dummy.Height);
					foreach (Feld tmp in getData().FieldList)
					{
						bool marked = false;
						// The marked flag is cleared while the field is rendered, so it draws
						// unmarked, and it is restored afterwards.
						if (tmp.isMarkiert == true)
						{
							tmp.isMarkiert = false;
							marked = true;
						}
						if (tmp.Region == null)
						{
							// The scale maps stored container coordinates to the control size. For
							// example, stored width 200 and control width 100 give wMult 0.5, so a
							// field at Left 40 with Width 60 is drawn at 20 with width 30.
							float wMult = 1;
							float hMult = 1;
							if (getData().ContainerSize.Width != this.Width)
							{
								wMult = (float)(this.Width / (double)getData().ContainerSize.Width);
							}
							if (getData().ContainerSize.Height != this.Height)
							{
								hMult = (float)(this.Height / (double)getData().ContainerSize.Height);
							}
							Bitmap myBitmap = new Bitmap(tmp.Width, tmp.Height);
							tmp.DrawToBitmap(myBitmap, new Rectangle(0, 0, tmp.Width, tmp.Height));
							gr.DrawImage(myBitmap, new Rectangle((int)Math.Round(tmp.Left * wMult), (int)Math.Round(tmp.Top * hMult),
																	(int)Math.Round(tmp.Width * wMult), (int)Math.Round(tmp.Height * hMult)));
							myBitmap.Dispose();
							myBitmap = null;
						}
						else
						{
							// Fields with a region are drawn at their unscaled Left and Top. They
							// are clipped to their region, shifted by the field's offset.
							Graphics graph = Graphics.FromImage(dummy);
							Bitmap myBitmap = new Bitmap(tmp.Width, tmp.Height);
							tmp.DrawToBitmap(myBitmap, new Rectangle(0, 0, tmp.Width, tmp.Height));
							graph.TranslateTransform(tmp.Left, tmp.Top);
							graph.SetClip(tmp.Region, System.Drawing.Drawing2D.CombineMode.Replace);
							graph.DrawImage(myBitmap, new Point(0, 0));
							graph.ResetTransform();
							graph.ResetClip();
							myBitmap.Dispose();
							myBitmap = null;
							graph.Dispose();
							graph = null;
						}
						if (marked == true)
						{
							tmp.isMarkiert = true;
						}
					}
					gr.Dispose();
					// The composed image is drawn onto the control at its current size.
					pe.Graphics.DrawImage(dummy, 0, 0, Width, Height);
					}
				}
				else
				{
					// The normal path stretches the cached FieldImage to the control's width and
					// height.
					pe.Graphics.DrawImage(getData().FieldImage, 0, 0, Width, Height);
				}
			}
			catch (Exception ex)
			{
				// Painting errors are swallowed so that base.OnPaint still runs.
				string e = ex.ToString();
			}
			base.OnPaint(pe);
		}

		/// <summary>
		/// Liefert die ContainerDaten des Containers
		/// </summary>
		public ContainerData getData()
		{
			// Linear search by number that returns the first match, or null when the list is
			// missing or has no entry for nr.
			if (GlobalFile.glbProject.loadedContainers != null)
				foreach (ContainerData t in GlobalFile.glbProject.loadedContainers)
				{
					if (t.ContainerNr == this.nr)
						return t;
				}

			// wenn container nr nicht vorhanden
			return null;
		}

		// aktualisiert die Hintergrundgrafik im Container
		public static void refreshData(int containerNr, FrmBild frm)
		{
			if (GlobalFile.glbProject.loadedContainers != null)
				foreach (ContainerData t in GlobalFile.glbProject.loadedContainers)
				{
					if (t.ContainerNr == containerNr)
					{
						bool removeRaster = false;
						// The raster is hidden while the picture is copied into the background,
						// then shown again if it was visible before.
						if (GlobalFile.RasterVisible)
						{
							removeRaster = true;
							frm.setRaster(false);
						}
						t.BackgroundImage = frm.MyPicture.Image;
						t.RefreshData();

						if (removeRaster)
						{
							frm.setRaster(true);
						}
					}
				}
		}
		public void Edit()
		{
			try
			{
				// Switches the picture list to container mode and empties the property grid before
				// the editor opens.
				if (GlobalFile.frmPictureListe0 != null)
				{
					GlobalFile.frmPictureListe0.setEditingMode(EditingMode.Container);
				}
				if (GlobalFile.frmProperties0 != null)
				{
					Feld noField = null;
					GlobalFile.frmProperties0.SetProperties(ref noField);
				}
				// Prefers the tmpImg copy that Mirror and ChangeSize write, and falls back to the
				// project folder. If neither exists, Edit returns without doing anything.
				string cntrPath = Path.Combine(GlobalFile.glbProject.Path, @"tmpImg/Cntr_" + Strings.Format(this.nr, "000") + ".bmp");
				if (File.Exists(cntrPath) == false)
				{
					cntrPath = Path.Combine(GlobalFile.glbProject.Path, "Cntr_" + Strings.Format(this.nr, "000") + ".bmp");
					if (File.Exists(cntrPath) == false)
					{
						return;
					}
				}
				// An editor already docked for -nr is shown again, moved back to Document if
				// hidden, and fields are not added a second time.
				foreach (Form f in GlobalFile.frmMain0.dockPanel.Contents)
				{
					if (f is FrmBild && ((FrmBild)f).Nr == (-this.nr))
					{
						if (((FrmBild)f).DockState == DockState.Hidden || ((FrmBild)f).DockState == DockState.Unknown)
						{
							((FrmBild)f).DockState = DockState.Document;
						}
						((FrmBild)f).Mode = EditingMode.Container;
						f.Show();
						f.Activate();
						return;
					}
				}

				// The change flag is saved here and restored at the end, so opening the editor and
				// adding the fields does not mark the project changed.
				bool changeFlag = GlobalFile.ChangeFlag();
				FrmBild frm = new FrmBild(cntrPath, -this.nr, true);
				frm.Tag = cntrPath;
				// Tab text is the padded number plus the name when one is set, e.g. "007 - "
				// followed by the container name.
				frm.TabText = Strings.Format(this.nr, "000");

				if (container_name != null && Operators.CompareString(container_name, "", false) != 0)
				{
					frm.TabText = frm.TabText + " - " + container_name;
				}

				frm.Show(GlobalFile.frmMain0.dockPanel);
				frm.Activate();

				// Existing fields are added before the event handlers are attached, so these
				// additions do not go through FieldAdded and get appended to FieldList again.
				foreach (Feld tmp in getData().FieldList)
				{
					frm.addExistingField(tmp);
				}

				frm.MyPicture.ControlAdded += FieldAdded;
				frm.MyPicture.ControlRemoved += FieldRemoved;

				frm.Visible = true;
				frm.AktualisiereFeldListe();
				frm.Refresh();

				GlobalFile.SetChangeFlag(changeFlag);
			}
			catch (Exception ex)
			{
				Interaction.MsgBox("Error edit Container \r\n\r\n" + ex.ToString(), MsgBoxStyle.Critical, null);
			}
		}

		private void FieldAdded(object sender, ControlEventArgs e)
		{
			// A field placed in the container editor is appended to this container's FieldList and
			// removed from the project's fieldProperties.
			getData().FieldList.Add((Feld)e.Control);

			GlobalFile.glbProject.fieldProperties.Remove((Feld)e.Control);
		}

		private void FieldRemoved(object sender, ControlEventArgs e)
		{
			// A missing ContainerData entry is tolerated here.
			if (getData() == null)
				return;

			getData().FieldList.Remove((Feld)e.Control);
		}

		public override string ToString()
		{
			// Display text comes from the language table.
			return GlobalFile.Language.GetString("*Container_Instanz");
		}

		public void Mirror(char axis)
		{
			switch (axis)
			{
				// 'x' flips vertically, using new Top = image height - Top - Height; e.g. height
				// 100, Top 10 and Height 20 give 70. Rotate180FlipX is the same as a vertical
				// flip.
				case 'x':
					foreach (Feld fld in getData().FieldList)
					{
						fld.Top = (getData().BackgroundImage.Height - fld.Top) - fld.Height;
					}

					Image tmpY = new Bitmap(getData().BackgroundImage);
					tmpY.RotateFlip(RotateFlipType.Rotate180FlipX);
					getData().BackgroundImage = tmpY;
					break;
				case 'y':
					foreach (Feld fld in getData().FieldList)
					{
						// 'y' mirrors horizontally in the same way, using the width.
						fld.Left = (getData().BackgroundImage.Width - fld.Left) - fld.Width;
					}
					Image tmpX = new Bitmap(getData().BackgroundImage);
					tmpX.RotateFlip(RotateFlipType.RotateNoneFlipX);
					getData().BackgroundImage = tmpX;

					break;
				// Any other axis returns before anything is refreshed or saved.
				default:
					//nothing to do
					return;
			}
			// The tmpImg folder is created so the saves below have a target.
			if (!Directory.Exists(GlobalFile.glbProject.Path + "/tmpImg"))
			{
				Directory.CreateDirectory(GlobalFile.glbProject.Path + "/tmpImg");
			}

			// RefreshData runs before both images are written.
			getData().RefreshData();

			getData().BackgroundImage.Save(GlobalFile.glbProject.Path + "/tmpImg/Cntr_" + Strings.Format(this.nr, "000") + ".bmp");
			getData().FieldImage.Save(GlobalFile.glbProject.Path + "/tmpImg/CntrV" + Strings.Format(this.nr, "000") + ".bmp");

			// FrmBild found and loaded ?
			FrmBild loadedFrm = GlobalFile.frmMain0.getLoadedPicture(-this.nr);
			if (loadedFrm != null)
			{
				// reload image
				loadedFrm.CreatePicture(GlobalFile.glbProject.Path + "/tmpImg/Cntr_" + Strings.Format(this.nr, "000") + ".bmp");
			}

		}

		public void ChangeSize(Size sz, bool convertFields, bool stretchImage)
		{
			// Nothing happens when the size is unchanged. Otherwise, growing a width from 200 to
			// 300 gives wMult 1.5, so a field at Left 40 with Width 30 becomes 60 and 45.
			if (sz.Width != this.Width || sz.Height != this.Height)
			{
				double wMult, hMult;
				wMult = ((double)sz.Width / (double)this.Width);
				hMult = ((double)sz.Height / (double)this.Height);
				// The stored ContainerSize is updated before the fields and images, and it changes
				// even when convertFields is false.
				this.getData().ContainerSize = sz;
				if (convertFields)
				{
					foreach (Feld tmp in getData().FieldList)
					{
						tmp.Left = (int)Math.Round(tmp.Left * wMult);
						tmp.Width = (int)Math.Round(tmp.Width * wMult);
						tmp.Top = (int)Math.Round(tmp.Top * hMult);
						tmp.Height = (int)Math.Round(tmp.Height * hMult);
						// Fonts are scaled by the height factor only.
						tmp.ResizeFont(hMult);
					}
				}

				ContainerData tmpData = this.getData();
				Bitmap tmpImage = (Bitmap)tmpData.BackgroundImage;
				// ResizeImage replaces the bitmap through ref, and stretchImage is passed through
				// to it.
				frmMain.ResizeImage(sz, ref tmpImage, stretchImage);
				tmpData.BackgroundImage = tmpImage;
				// FieldImage is reset to a copy of the resized background before RefreshData runs.
				this.getData().FieldImage = new Bitmap(this.getData().BackgroundImage);

				this.getData().RefreshData();
				if (!Directory.Exists(GlobalFile.glbProject.Path + "/tmpImg"))
				{
					Directory.CreateDirectory(GlobalFile.glbProject.Path + "/tmpImg");
				}

				this.getData().BackgroundImage.Save(GlobalFile.glbProject.Path + "/tmpImg/Cntr_" + Strings.Format(this.nr, "000") + ".bmp");
				this.getData().FieldImage.Save(GlobalFile.glbProject.Path + "/tmpImg/CntrV" + Strings.Format(this.nr, "000") + ".bmp");

				// FrmBild found and loaded ?
				FrmBild loadedFrm = GlobalFile.frmMain0.getLoadedPicture(-this.nr);
				if (loadedFrm != null)
				{
					// reload image
					loadedFrm.CreatePicture(GlobalFile.glbProject.Path + "/tmpImg/Cntr_" + Strings.Format(this.nr, "000") + ".bmp");
				}
			}
		}

		static public int getFirstFreeContainer()
		{
			// we have max 4 digits
			for (int i = 0; i <= 9999; i++)
			{
				string path = Path.Combine(GlobalFile.glbProject.Path, "Cntr_" + Strings.Format(i, "000") + ".bmp");
				string tmppath = Path.Combine(GlobalFile.glbProject.Path, @"tmpImg/Cntr_" + Strings.Format(i, "000") + ".bmp");
				if (!File.Exists(path) && !File.Exists(tmppath))
				{
					return i;
				}
			}
			return -1;
		}

		static public List<int> getUsedContainers()
		{
			string path = GlobalFile.glbProject.Path;
			// A trailing slash is added because the tmpImg path below is built by string
			// concatenation.
			if (!path .EndsWith("/")) 
				path += "/";

			List<int> used = new List<int>();
			// get all Container files
			string[] usedCntrFiles = Directory.GetFiles(path, "Cntr_*");
			string[] usedTmpCntrFiles = null;
			// get all from temp
			if (Directory.Exists(path + @"tmpImg"))
			{
				usedTmpCntrFiles = Directory.GetFiles(path + @"tmpImg", "Cntr_*");
			}
			// extract container numbers
			foreach (string file in usedCntrFiles)
			{
				try
				{
					// The number is taken from the text after the five-character "Cntr_" prefix,
					// e.g. "Cntr_012.bmp" gives 12. Names in the project folder that do not
					// convert are skipped.
					int Nr = Conversions.ToInteger(Path.GetFileNameWithoutExtension(file).Substring(5));
					// A number found in both folders is listed once.
					if (used.Contains(Nr) == false)
						used.Add(Nr);
				}
				catch (Exception ex)
				{
					string ex1 = ex.ToString();
				}
			}
			// add from temp
			if (usedTmpCntrFiles != null)
			{
				foreach (string file in usedTmpCntrFiles)
				{
					int Nr = Conversions.ToInteger(Path.GetFileNameWithoutExtension(file).Substring(5));
					if (used.Contains(Nr) == false)
						used.Add(Nr);
				}
			}
			return used;
		}


		/// <summary>
		/// Intentionally empty, so view settings are not applied to a container.
		/// </summary>
		public override void setViewSettings(Feld tmp, bool existingField = false)
		{
		}

		#endregion

		private void Container_DoubleClick(Object sender, MouseEventArgs e)
		{
			// A left double-click closes the paint window if one is open, and otherwise opens the
			// container editor.
			if (e.Button == MouseButtons.Left)
			{
				if (frmLanneTecPaint.HasInstance() != null)
				{
					frmLanneTecPaint.HasInstance().Close();
				}
				else
				{
					Edit();
				}
			}
		}
	}
}
