/*
 * Loads a macro from the VisMakro folder, made of a bitmap and optional field records, and shows
 * it as one flattened image control. On mouse-up it lets the user either merge it into the FrmBild
 * picture or discard it. The constructor reads name.bmp, builds child fields from name.Mkr and
 * name.Mke through GlobalFile.setFieldProperties, paints them into DrawBitmap and hides them, so
 * OnPaint shows only that composite. Makro_MouseUp needs the control to sit in a PictureBox inside
 * a Panel inside a FrmBild, burns the image into that form's tmpImg bitmap, passes the child
 * fields to the form at picture coordinates and removes the macro. Delete removes a macro's files
 * after a confirmation.
 */
using System;
using System.Drawing;
using System.Drawing.Imaging;
using System.IO;
using System.Windows.Forms;
using System.Collections.Generic;
using Microsoft.VisualBasic;

namespace ValvoTra
{
    public class Makro : Feld
    {
        /// <summary>
        /// The macro bitmap with every child field drawn onto it. It stays null unless a .Mkr file
        /// was loaded, and OnPaint then falls back to Image.
        /// </summary>
        private Bitmap DrawBitmap = null;
        /// <summary>
        /// Layer given to the fields when the macro is placed. It is clamped to 0–15 with 0 as
        /// fallback, while the Layer property keeps the raw layerNo.
        /// </summary>
        private int _fieldLayer;

        public Makro(string name, int layerNo)
        {
            // Any exception while loading is written to the error log and the constructor goes on,
            // so the MouseUp handler is still attached to a partly loaded macro.
            try
            {
                string InpPath = System.IO.Path.Combine(GlobalFile.AppPath, "VisMakro");

                Layer = layerNo;

                // Without a .bmp, Image stays unset and Width and Height are not taken from it.
                if (File.Exists(InpPath + "/" + name + ".bmp") == true)
                {
                    var _fs = File.OpenRead(InpPath + "/" + name + ".bmp");
                    // GDI+ needs the stream open for as long as the image lives, so the image is
                    // read from a memory copy and the file stream is closed.
                    var _ms = new MemoryStream();
                    _fs.CopyTo(_ms);
                    _ms.Position = 0;
                    Image = Image.FromStream(_ms);
                    _fs.Close();
                }
                if (Image != null)
                {
                    Width = Image.Width;
                    Height = Image.Height;
                }

                // Field records are only read when name.Mkr exists. The .Mke file is optional and
                // is passed as null when absent.
                if (File.Exists(InpPath + "/" + name + ".Mkr") == true)
                {
                    FileStream fs = new FileStream(InpPath + "/" + name + ".Mkr", FileMode.Open, FileAccess.Read);
                    // Length - 1 + 1 is just the file length: a 120-byte file gives a 120-byte
                    // buffer, filled by one Read call.
                    var Mkr = new byte[Convert.ToInt32(fs.Length - 1) + 1];
                    fs.Read(Mkr, 0, Convert.ToInt32(fs.Length));
                    fs.Close();
                    fs.Dispose();
                    fs = null;
                    byte[] Mke = null;
                    if (File.Exists(InpPath + "/" + name + ".Mke") == true)
                    {
                        fs = new FileStream(InpPath + "/" + name + ".Mke", FileMode.Open, FileAccess.Read);
                        Mke = new byte[Convert.ToInt32(fs.Length - 1) + 1];
                        fs.Read(Mke, 0, Mke.Length);
                        fs.Close();
                        fs.Dispose();
                        fs = null;
                    }
                    var fieldList = new List<Feld>();
                    fieldList = GlobalFile.setFieldProperties(Mkr, Mke, null, 0);
                    foreach (Feld field in fieldList)
                    {
                        // Each field becomes a child control so its position is relative to the
                        // macro, and it takes the caller's layerNo unclamped.
                        Controls.Add(field);
                        field.Layer = layerNo;
                    }
                    fieldList = null;
                    DrawBitmap = new Bitmap(Image);
                    // Each child is painted into DrawBitmap at its own bounds and then hidden. The
                    // macro shows as one image, but the fields stay in Controls for placement in
                    // Makro_MouseUp.
                    foreach (Feld field in Controls) // entferne die zuvor hinzugefügt Fields vom Makro
                    {
                        field.DrawToBitmap(DrawBitmap, Rectangle.FromLTRB(field.Left, field.Top, field.Left + field.Width, field.Top + field.Height));
                        field.Visible = false;
                    }

                    // For example, layerNo 7 is kept, while 20 or -1 both give _fieldLayer 0.
                    if (layerNo >= 0 && layerNo <= 15)
                    {
                        _fieldLayer = layerNo;
                    }
                    else
                    {
                        _fieldLayer = 0;
                    }
                }
            }
            catch (Exception ex)
            {
                GlobalFile.WriteToErrorLog(ex.ToString());
            }

            MouseUp += Makro_MouseUp;
        }

        /// <summary>
        /// Resizes the control to the image on every paint and calls SendToBack, so the macro stays
        /// behind the sibling controls in z-order.
        /// </summary>
        protected override void OnPaint(PaintEventArgs pe)
        {
            if (DrawBitmap != null)
                pe.Graphics.DrawImage(DrawBitmap, new Point(0, 0));
            else if (Image != null)
                pe.Graphics.DrawImage(Image, new Point(0, 0));
            if (Image != null)
            {
                Width = Image.Width;
                Height = Image.Height;
            }

            SendToBack();
        }

        /// <summary>
        /// Returns the localized text for the key *Makro instead of the type name.
        /// </summary>
        public override string ToString()
        {
            return GlobalFile.Language.GetString("*Makro");
        }

        /// <summary>
        /// Returns 0 after deleting, 1 when the user answers No, and -1 when a delete throws. The
        /// four known extensions are removed in order and missing files are skipped, so a failure
        /// can leave earlier files already deleted.
        /// </summary>
        public static int Delete(string name)
        {
            int Functionreturnvalue = -1;
            if (Microsoft.VisualBasic.Interaction.MsgBox(GlobalFile.Language.GetString("*reallyDeleteMakro") + " " + name, MsgBoxStyle.YesNo | MsgBoxStyle.Question, null) == MsgBoxResult.Yes)
            {
                string OutPfad = Application.StartupPath + "/" + "VisMakro";
                try
                {
                    if (File.Exists(OutPfad + "/" + name + ".bmp") == true)
                    {
                        File.Delete(OutPfad + "/" + name + ".bmp");
                    }

                    if (File.Exists(OutPfad + "/" + name + ".Mko") == true)
                    {
                        File.Delete(OutPfad + "/" + name + ".Mko");
                    }

                    if (File.Exists(OutPfad + "/" + name + ".Mkr") == true)
                    {
                        File.Delete(OutPfad + "/" + name + ".Mkr");
                    }

                    if (File.Exists(OutPfad + "/" + name + ".Mke") == true)
                    {
                        File.Delete(OutPfad + "/" + name + ".Mke");
                    }
                }
                catch (Exception ex)
                {
                    GlobalFile.WriteToErrorLog(ex.ToString());
                    return Functionreturnvalue;
                }

                return 0;
            }
            else
            {
                return 1;
            }
        }

        private void Makro_MouseUp(object sender, MouseEventArgs e)
        {
            // The style flags OkCancel (1) and AbortRetryIgnore (2) combine to 3, the
            // Yes/No/Cancel button set. Yes places the macro, Cancel removes it, and No leaves it
            // where it is.
            var result = Microsoft.VisualBasic.Interaction.MsgBox(GlobalFile.Language.GetString("*placeMakroHere"), MsgBoxStyle.OkCancel | MsgBoxStyle.AbortRetryIgnore | MsgBoxStyle.Question, GlobalFile.Language.GetString("*placeMakro"));
            if (result == MsgBoxResult.Yes)             // OK - Delete Makroparts
            {
                // Only acts when the parent chain is PictureBox, then Panel, then FrmBild;
                // otherwise the click does nothing.
                if (Parent is PictureBox && Parent.Parent is Panel && Parent.Parent.Parent is FrmBild)
                {
                    // Bilder aufrüsten und Felder darüberlegen
                    var fB = (FrmBild)Parent.Parent.Parent;
                    if (!Directory.Exists(GlobalFile.glbProject.Path + @"/tmpImg"))
                        Directory.CreateDirectory(GlobalFile.glbProject.Path + @"/tmpImg");
                    string Pfad = GlobalFile.glbProject.Path;
                    if (!Pfad.EndsWith("/"))
                        Pfad += "/";
                    // Strings.Format pads the picture number to three digits, so BildNr 7 gives
                    // ".../tmpImg/BILD_007".
                    Pfad += @"tmpImg/BILD_" + Strings.Format(BildNr, "000");
                    // The first placement on a picture snapshots the form's current image into a
                    // 24bpp bitmap. When RasterVisible is set, the raster is switched off during
                    // the capture and switched back on afterwards.
                    if (!File.Exists(Pfad + ".bmp"))
                    {
                        bool isRaster = false;
                        if (GlobalFile.RasterVisible)
                        {
                            isRaster = true;
                            fB.setRaster(false);
                        }
                        Bitmap bmp = new Bitmap(fB.MyPicture.Image.Width, fB.MyPicture.Image.Height, PixelFormat.Format24bppRgb);
                        Graphics g = Graphics.FromImage(bmp);
                        g.DrawImage(fB.MyPicture.Image, 0, 0, bmp.Width, bmp.Height);
                        bmp.Save(Pfad + ".bmp");
                        g = null;
                        bmp = null;
                        if (isRaster)
                        {
                            fB.setRaster(true);
                        }
                    }
                    if (File.Exists(Pfad + ".bmp"))
                    {
                        var _fs = new FileStream(Pfad + ".bmp", FileMode.Open, FileAccess.Read);
                        var _ms = new MemoryStream();
                        _fs.CopyTo(_ms);
                        _ms.Position = 0;
                        // The bitmap is read through a memory copy so the file can be closed and
                        // later overwritten by Save.
                        var oldImage = (Bitmap)Image.FromStream(_ms);
                        _fs.Close();
                        // Graphics.FromImage cannot draw on indexed pixel formats, so 4bpp and
                        // 8bpp images are redrawn into a 24bpp bitmap first.
                        if (oldImage.PixelFormat == PixelFormat.Format4bppIndexed || oldImage.PixelFormat == PixelFormat.Format8bppIndexed)
                        {
                            var _bmp = new Bitmap(oldImage.Width, oldImage.Height, PixelFormat.Format24bppRgb);
                            var g = Graphics.FromImage(_bmp);
                            // Matching the resolution makes DrawImage at (0,0) copy pixels 1:1
                            // instead of scaling by DPI.
                            oldImage.SetResolution(_bmp.HorizontalResolution, _bmp.VerticalResolution);
                            g.DrawImage(oldImage, 0, 0);
                            g.Dispose();
                            oldImage = _bmp;
                        }
                        var gPic = Graphics.FromImage(oldImage);
                        // The macro image is drawn at the macro's own Left and Top, which are
                        // picture coordinates because the PictureBox is its parent.
                        gPic.DrawImage(Image, Left, Top);
                        oldImage.Save(Pfad + ".bmp", ImageFormat.Bmp);
                        oldImage.Save(Pfad + ".png", ImageFormat.Png);
                        fB.Tag = Pfad + ".bmp";
                        ((PictureBox)Parent).Image = oldImage;
                        if (GlobalFile.RasterVisible && GlobalFile.RasterAbstand > 1)
                            fB.setRaster(true);

                        // Kopie der Feldliste erstellen
                        var copyFields = new List<Feld>();
                        // Iterating a copy keeps the loop valid if addNewField moves a field out
                        // of this macro's Controls.
                        foreach (Feld f in Controls)
                            copyFields.Add(f);
                        // Child coordinates are relative to the macro, so the macro's position is
                        // added: a field at (10,5) in a macro at (100,40) goes to (110,45).
                        foreach (var f in copyFields)
                            fB.addNewField(f, new Point(f.Left + Left, f.Top + Top), true);

                        // Selektion löschen
                        if (fB.selectedFields == null)
                        {
                            fB.selectedFields = new List<Feld>();
                        }
                        else
                        {
                            foreach (Feld fl in fB.selectedFields)
                            {
                                fl.isMarkiert = false;
                                fl.Refresh();
                            }
                            fB.selectedFields.Clear();
                        }

                        // A null field is passed first to clear the properties form before the new
                        // multi-selection is shown.
                        if (GlobalFile.frmProperties0 != null)
                        {
                            Feld noField = null;
                            GlobalFile.frmProperties0.SetProperties(ref noField);
                        }

                        // Felder in die Auswahlliste schreiben
                        foreach (Feld fl in copyFields)
                        {
                            fB.selectedFields.Add(fl);
                            fl.isMarkiert = true;
                            fl.Refresh();
                            fl.Layer = _fieldLayer;
                        }

                        // Eigenschaften abspeichern
                        if (GlobalFile.frmProperties0 != null)
                            GlobalFile.frmProperties0.SetMultiProperties(fB.selectedFields);

                        // Makro löschen
                        fB.SetMouseDownFlag(false);
                        // The macro control is removed once its image and fields are transferred,
                        // and the mouse-down flag is cleared before that.
                        fB.deleteObject(this, true);
                        fB.ResetFieldMoveBoundaries();
                        fB = null;
                    }
                }
            }
            else if (result == MsgBoxResult.Cancel)     // Cancel Delete Makropart
            {
                if (Parent is PictureBox && Parent.Parent is Panel && Parent.Parent.Parent is FrmBild)
                {
                    FrmBild fB = (FrmBild)Parent.Parent.Parent;
                    fB.SetMouseDownFlag(false);
                    fB.deleteObject(this, true);
                }
            }
        }

        /// <summary>
        /// The override has an empty body, so calls on a macro change nothing.
        /// </summary>
        public override void setViewSettings(Feld tmp, bool existingField = false)
        {
        }
    }
}
