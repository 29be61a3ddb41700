/*
 * Holds one numbered container of a project: its field list, a background image, and a field image
 * that shows the fields drawn over that background. The constructor records the number in a static
 * list shared by all instances, then loads everything from the project folder. LoadData falls back
 * to images in the tmpImg subfolder and, if those are missing too, generates them and caches them
 * there. SaveData writes the field records and both images back through temporary files, and
 * RefreshData redraws the field image from the current fields. The static deleteData removes a
 * container's files and every reference to it in the open project and its windows.
 */
using System;
using System.IO;
using System.Collections.Generic;
using System.Text;
using System.Windows.Forms;
using System.Drawing;
using System.Drawing.Imaging;
using System.Drawing.Drawing2D;
using WeifenLuo.WinFormsUI.Docking;

namespace ValvoTra
{

    public class ContainerData
    {
        // Lädt Container nr (Felder und Bilder); w x h ist die Größe, wenn er noch kein Bild hat.
        public ContainerData(int nr, int w, int h)
        {
            _nr = nr;
            // Each side is at least 1 so the generated placeholder bitmap in LoadData can be
            // created; for example, w = 0 and h = 300 gives 1 x 300. LoadData later replaces this
            // size with the size of the field image.
            _size = new Size(Math.Max(1, w), Math.Max(1, h));
            _fieldList = new List<Feld>();
            if (_usedList == null) _usedList = new List<int>();
            // The number is recorded before loading, so isLoaded reports it even if LoadData
            // throws; a repeated number is stored only once.
            if (!_usedList.Contains(nr)) _usedList.Add(nr);
            LoadData(nr);
        }
        private int _nr;
        private Size _size;
        private Image _BackgrndImg;
        private Image _fieldImg;
        private List<Feld> _fieldList;

        /// <summary>
        /// Shared by all instances: the numbers of every container constructed since the last
        /// ClearUsed, queried by isLoaded.
        /// </summary>
        private static List<int> _usedList;

        /// <summary>
        /// Disposes the fields from last to first, empties the list and disposes both images;
        /// afterwards the instance holds no usable images.
        /// </summary>
        public void Clear_and_Dispose()
        {
            if (_fieldList != null)
            {
                for (int i = (_fieldList.Count - 1); i >= 0; i--)
                {
                    Feld f = _fieldList[i];  // local variable
                    f.Dispose();
                    f = null; // set to null!
                }

                _fieldList.Clear();
                _BackgrndImg.Dispose();
                _fieldImg.Dispose();
            }
        }


        /// <summary>
        /// True only for numbers passed to the constructor since the last ClearUsed; false when no
        /// container has been created yet.
        /// </summary>
        public static bool isLoaded(int nr)
        {
            if (_usedList != null && _usedList.Contains(nr))
            {
                return true;
            }

            return false;
        }

        /// <summary>
        /// Reads the field records and both images for containerNr from the project folder, always
        /// leaving both images set and _size equal to the field image's size.
        /// </summary>
        public void LoadData(int containerNr)
        {
            string pPath = GlobalFile.glbProject.Path;
            // File names below are appended directly to this path, so it must end in a slash.
            if (!(pPath.EndsWith("/")))
            {
                pPath += "/";
            }

            string numStr = "";
            // The "000" format pads to at least three digits, so 7 gives "007" and 42 gives "042";
            // numbers above 9999 are written without a format.
            if (containerNr > 9999)
            {
                numStr = containerNr.ToString();
            }
            else
            {
                numStr = containerNr.ToString("000");
            }

            FileStream fl;
            byte[] data;
            // Fields are read only when the main record file exists; without it, _fieldList keeps
            // its current content, which after the constructor is the empty list.
            if (File.Exists(pPath + "FeldC" + numStr))
            {
                // Container Properties laden:
                fl = new FileStream(pPath + "FeldC" + numStr, FileMode.Open, FileAccess.Read);
                // The buffer is one byte longer than the file, but only the file's length is read
                // into it, so the last byte stays zero.
                data = new byte[((int)fl.Length + 1)];
                fl.Read(data, 0, (int)fl.Length);
                fl.Close();
                //-Feldliste eingelesen.

                // Extended properties now is an optional file
                byte[] data2 = null;
                if (File.Exists(pPath + "FeldF" + numStr))
                {
                    fl = new FileStream(pPath + "FeldF" + numStr, FileMode.Open, FileAccess.Read);
                    data2 = new byte[((int)(fl.Length - 1) + 1)];
                    fl.Read(data2, 0, data2.Length);
                    fl.Close();
                }

                byte[] data3 = null;
                // The third file is read only when the project has more than three languages;
                // otherwise null is passed on.
                if (File.Exists(pPath + "FeldH" + numStr) && (GlobalFile.glbProject.LanguageCount > 3))
                {
                    fl = new FileStream(pPath + "FeldH" + numStr, FileMode.Open, FileAccess.Read);
                    data3 = new byte[((int)(fl.Length - 1) + 1)];
                    fl.Read(data3, 0, data3.Length);
                    fl.Close();
                }

                // The container number is passed negated; deleteData also looks up a container's
                // window in the main form by the negated number.
                _fieldList = GlobalFile.setFieldProperties(data, data2, data3, -containerNr);

                foreach (Feld f in _fieldList)
                {
                    // Field numbers of 10000 or more are cut to their last two digits; for
                    // example, 10203 % 100 = 3.
                    if (f.FeldNummer >= 10000)
                    {
                        int tmp = f.FeldNummer;
                        tmp %= 100;
                        f.FeldNummer = (UInt16)tmp;
                    }
                }

                //Hintergrundbild laden:
            }

            if (File.Exists(pPath + "Cntr_" + numStr + ".bmp"))
            {
                fl = new FileStream(pPath + "Cntr_" + numStr + ".bmp", FileMode.Open, FileAccess.Read);
                // The image is copied into a new Bitmap so the stream can be closed, because an
                // image from Image.FromStream needs its stream open for as long as it lives.
                _BackgrndImg = new Bitmap(Image.FromStream(fl));
                fl.Close();
            }
            else if (File.Exists(pPath + "tmpImg/Cntr_" + numStr + ".bmp"))
            {
                fl = new FileStream(pPath + "/tmpImg/Cntr_" + numStr + ".bmp", FileMode.Open, FileAccess.Read);
                _BackgrndImg = new Bitmap(Image.FromStream(fl));
                fl.Close();
            }
            else
            {
                // No stored image exists, so a white placeholder of _size is drawn with the
                // container caption and cached in tmpImg, where later loads find it.
                _BackgrndImg = new Bitmap(_size.Width, _size.Height, PixelFormat.Format24bppRgb);
                Graphics g = Graphics.FromImage(_BackgrndImg);
                g.Clear(Color.White);
                g.DrawString(GlobalFile.Language.GetString("*Container_Generell") + " " + _nr.ToString("000"), new System.Drawing.Font(FontFamily.GenericSerif, 10, FontStyle.Regular, GraphicsUnit.Pixel), Brushes.Black, 0, 0);

                g.Dispose();
                try
                {
                    if (!(Directory.Exists(Path.Combine(GlobalFile.glbProject.Path, "tmpImg"))))
                    {
                        Directory.CreateDirectory(Path.Combine(GlobalFile.glbProject.Path, "tmpImg"));
                    }

                    _BackgrndImg.Save(Path.Combine(GlobalFile.glbProject.Path, "tmpImg/Cntr_" + numStr + ".bmp"));
                }
                catch (Exception ex)
                {
                    // A failure to cache the placeholder is only logged; the in-memory placeholder
                    // is still used.
                    GlobalFile.WriteToErrorLog(ex.ToString());
                }
            }

            //Bild mit den Feldern laden:
            if (File.Exists(pPath + "CntrV" + numStr + ".bmp"))
            {
                fl = new FileStream(pPath + "CntrV" + numStr + ".bmp", FileMode.Open, FileAccess.Read);
                _fieldImg = new Bitmap(Image.FromStream(fl));
                fl.Close();
            }
            else if (File.Exists(pPath + "tmpImg/CntrV" + numStr + ".bmp"))
            {
                fl = new FileStream(pPath + "tmpImg/CntrV" + numStr + ".bmp", FileMode.Open, FileAccess.Read);
                _fieldImg = new Bitmap(Image.FromStream(fl));
                fl.Close();
            }
            else
            {
                // With no stored field image, one is composed from the background and the fields;
                // if composing fails, a plain copy of the background is used instead.
                _fieldImg = CreateCntrV();
                if (_fieldImg == null)
                {
                    _fieldImg = new Bitmap(_BackgrndImg);
                }

                try
                {
                    Path.Combine(GlobalFile.glbProject.Path, "tmpImg");
                    _fieldImg.Save(Path.Combine(GlobalFile.glbProject.Path, "tmpImg/CntrV" + numStr + ".bmp"));
                }
                catch (Exception ex)
                {
                    GlobalFile.WriteToErrorLog(ex.ToString());
                }
            }

            // The field image's size becomes the container size, overriding the w x h given to the
            // constructor.
            _size = _fieldImg.Size;
        }

        /// <summary>
        /// Draws every field over a copy of the background as a full rectangle, without region
        /// clipping or flag handling; for example, Left 10, Top 20, Width 50, Height 30 covers
        /// 10,20 to 60,50. Any exception yields null instead of a partial image.
        /// </summary>
        private Bitmap CreateCntrV()
        {
            Bitmap bmp;

            try
            {
                bmp = new Bitmap(_BackgrndImg);

                foreach (Feld f in _fieldList)
                {
                    f.DrawToBitmap(bmp, Rectangle.FromLTRB(f.Left, f.Top, f.Left + f.Width, f.Top + f.Height));
                }

                return bmp;
            }
            catch (Exception ex)
            {
                return null;
            }
        }

        /// <summary>
        /// Writes the field records and both images of this container into the project folder. Each
        /// file is first written to a system temporary file and then copied over its target, so a
        /// target is replaced only after its content is complete. Any exception is logged and
        /// shown, and files already copied stay replaced.
        /// </summary>
        public void SaveData()
        {
            int ticks = Environment.TickCount;

            try
            {
                string targPath = GlobalFile.glbProject.Path;
                if (!(targPath.EndsWith("/")))
                {
                    targPath += "/";
                }

                string numStr = "";
                // Numbers up to 999 are padded to three digits; for example, 5 gives "005".
                if (ContainerNr > 999)
                {
                    numStr = _nr.ToString();
                }
                else
                {
                    numStr = _nr.ToString("000");
                }

                // props --> tempfile
                string tmp = Path.GetTempFileName();
                string targetFile = targPath + "FeldC" + numStr;

                //'FILE SPEICHERN:
                //'Feldeigenschaften schreiben:
                //'-----------------------------------

                //Felefile öffnen:
                // props --> tempfile
                FileStream fl = new FileStream(tmp, FileMode.Create, FileAccess.Write);

                string tmp2 = Path.GetTempFileName();
                string targetFile2 = targPath + "FeldF" + numStr;
                FileStream fl2 = new FileStream(tmp2, FileMode.Create, FileAccess.Write);

                byte[] data = new byte[316]; // with version

                // Both files receive one entry per field, in the same list order.
                foreach (Feld f in _fieldList)
                {
                    int feldNo = f.FeldNummer;
                    int bildNr = f.BildNr;

                    // field properties
                    data = GlobalFile.getFieldProperties(f);
                    // Exactly 316 bytes are written per field, so getFieldProperties must return
                    // at least that many.
                    fl.Write(data, 0, 316);

                    // extended field properties
                    // can be resized
                    byte[] data2 = f.GetExtendedFieldProperties();
                    // Extended entries are written at whatever length each field returns, so they
                    // can vary from field to field.
                    fl2.Write(data2, 0, data2.Length);
                }

                fl.Close();
                fl2.Close();

                fl.Dispose();
                fl = null;
                fl2.Dispose();
                fl2 = null;

                //-Temporaeres File in das Projektverzeichnis kopieren
                if (File.Exists(tmp))
                {
                    File.Copy(tmp, targetFile, true);
                    File.Delete(tmp);
                }
                if (File.Exists(tmp2))
                {
                    File.Copy(tmp2, targetFile2, true);
                    File.Delete(tmp2);
                }

                //'HINTERGRUNDBILD SPEICHERN:
                tmp = Path.GetTempFileName();
                targetFile = targPath + "Cntr_" + numStr + ".bmp";
                // The background is redrawn onto a new bitmap of the same size, and that copy is
                // saved as BMP.
                Bitmap bmp = new Bitmap(_BackgrndImg.Width, _BackgrndImg.Height);
                var g = Graphics.FromImage(bmp);
                g.DrawImage(_BackgrndImg, 0, 0, bmp.Width, bmp.Height);
                bmp.Save(tmp, ImageFormat.Bmp);
                bmp.Dispose();
                bmp = null;

                //-Temporaeres File in das Projektverzeichnis kopieren
                if (File.Exists(tmp))
                {
                    // Overwriting is allowed, so an existing image is replaced.
                    File.Copy(tmp, targetFile, true);
                    File.Delete(tmp);
                }

                // FELDERBILD SPEICHERN:
                tmp = Path.GetTempFileName();
                targetFile = targPath + "CntrV" + numStr + ".bmp";
                bmp = new Bitmap(_fieldImg.Width, _fieldImg.Height);
                g = Graphics.FromImage(bmp);
                g.DrawImage(_fieldImg, 0, 0, bmp.Width, bmp.Height);
                bmp.Save(tmp, ImageFormat.Bmp);
                bmp.Dispose();
                bmp = null;
                g.Dispose();
                g = null;

                //-Temporaeres File in das Projektverzeichnis kopieren
                if (File.Exists(tmp))
                {
                    File.Copy(tmp, targetFile, true);
                    File.Delete(tmp);
                }

                ticks = Environment.TickCount;

            }
            catch (Exception ex)
            {
                GlobalFile.WriteToErrorLog(ex.ToString());
                MessageBox.Show(ex.ToString());
            }
        }

        /// <summary>
        /// Renders one field onto bmp at the field's position. The marked and fixed flags are
        /// switched off while drawing and restored afterwards. A field with a region is first drawn
        /// into its own bitmap, then copied with the region as clip and the origin moved to the
        /// field's top-left corner, so only pixels inside the region reach bmp. A field without a
        /// region is drawn as a whole rectangle.
        /// </summary>
        private void DrawFieldToBitmap(ref Feld f, ref Bitmap bmp)
        {
            try
            {
                bool bFixed = false;
                bool bMarked = false;

                if (f.isMarkiert)
                {
                    bMarked = true;
                    f.isMarkiert = false;
                }

                if (f.isFixed)
                {
                    bFixed = true;
                    f.isFixed = false;
                }

                Region r = f.GetRegion();
                if (r != null)
                {
                    Graphics g = Graphics.FromImage(bmp);
                    Bitmap bmp2 = new Bitmap(f.Width, f.Height);
                    Rectangle tmpR = new Rectangle(0, 0, f.Width, f.Height);
                    f.DrawToBitmap(bmp2, tmpR);
                    tmpR = new Rectangle();
                    // The translation lines up the region, which is in field coordinates, with the
                    // field's place on bmp; for example, Left 40 and Top 15 move pixel 0,0 of bmp2
                    // to 40,15.
                    g.TranslateTransform(f.Left, f.Top);

                    g.SetClip(r, CombineMode.Replace);
                    g.DrawImage(bmp2, 0, 0);
                    g.ResetTransform();
                    g.ResetClip();

                    bmp2.Dispose();
                    bmp2 = null;
                    g.Dispose();
                    g = null;
                }
                else
                {
                    f.DrawToBitmap(bmp, new Rectangle(f.Left, f.Top, f.Width, f.Height));
                }

                if (bMarked == true)
                {
                    f.isMarkiert = true;
                }

                if (bFixed == true)
                {
                    f.isFixed = true;
                }

                if (r != null)
                {
                    r.Dispose();
                    r = null;
                }
            }
            catch (Exception ex)
            {
                GlobalFile.WriteToErrorLog(ex.ToString());
                MessageBox.Show(ex.ToString());
            }
        }

        /// <summary>
        /// Removes container containerNr from the project after an optional confirmation. It
        /// deletes the container's files in the project folder and tmpImg, blanks its name and
        /// marks the project changed. It then drops the container from the loaded list, the picture
        /// list, open pictures, the field properties and its loaded window, and saves the name
        /// list. Exceptions outside the file deletion are swallowed.
        /// </summary>
        public static void deleteData(int containerNr, bool confirm = true)
        {

            try
            {
                string numStr = "";
                if (containerNr > 999)
                {
                    numStr = containerNr.ToString();
                }
                else
                {
                    numStr = containerNr.ToString("000");
                }

                string caption = "";
                // The caption shows the stored name if there is one, as in "007 - Name", and a
                // bracketed generic label otherwise.
                if (!string.IsNullOrEmpty(GlobalFile.glbProject.ContainerNames[containerNr]))
                {
                    caption = numStr + " - " + GlobalFile.glbProject.ContainerNames[containerNr];
                }
                else
                {
                    caption = "[" + GlobalFile.Language.GetString("*Container_Generell") + " " + numStr + "]";
                }

                // Starts as Yes so that confirm = false deletes without asking.
                DialogResult result = DialogResult.Yes;

                if (confirm)
                {
                    frmDeleteDialog tmpDlg = new frmDeleteDialog(GlobalFile.Language.GetString("*reallyDeleteContainer").Replace("XXX", caption), DeleteMode.Container, "");
                    result = tmpDlg.ShowDialog();
                    tmpDlg.Dispose();
                    tmpDlg = null;
                }

                if (result == DialogResult.Yes)
                {
                    //'entsprechende Dateien löschen:
                    //'------------------------
                    try
                    {
                        // Only files that exist are deleted; a failure here is logged and shown,
                        // but the clean-up below still runs.
                        if (File.Exists(GlobalFile.glbProject.Path + "/CntrV" + numStr + ".bmp"))
                        {
                            File.Delete(GlobalFile.glbProject.Path + "/CntrV" + numStr + ".bmp");
                        }
                        if (File.Exists(GlobalFile.glbProject.Path + "/Cntr_" + numStr + ".bmp"))
                        {
                            File.Delete(GlobalFile.glbProject.Path + "/Cntr_" + numStr + ".bmp");
                        }
                        if (File.Exists(GlobalFile.glbProject.Path + "/FeldC" + numStr))
                        {
                            File.Delete(GlobalFile.glbProject.Path + "/FeldC" + numStr);
                        }
                        // extended properties
                        if (File.Exists(GlobalFile.glbProject.Path + "/FeldF" + numStr))
                        {
                            File.Delete(GlobalFile.glbProject.Path + "/FeldF" + numStr);
                        }
                        if (File.Exists(GlobalFile.glbProject.Path + "/tmpImg/CntrV" + numStr + ".bmp"))
                        {
                            File.Delete(GlobalFile.glbProject.Path + "/tmpImg/CntrV" + numStr + ".bmp");
                        }
                        if (File.Exists(GlobalFile.glbProject.Path + "/tmpImg/Cntr_" + numStr + ".bmp"))
                        {
                            File.Delete(GlobalFile.glbProject.Path + "/tmpImg/Cntr_" + numStr + ".bmp");
                        }

                        GlobalFile.glbProject.ContainerNames[containerNr] = "";
                        GlobalFile.SetChangeFlag(true);

                    }
                    catch (Exception ex)
                    {
                        GlobalFile.WriteToErrorLog(ex.ToString());
                        MessageBox.Show(ex.ToString());
                    }

                    //'Aufrufeliste bereinigen:
                    //'------------------------
                    if (GlobalFile.glbProject.loadedContainers != null)
                    {
                        // Only the first entry with this number is removed.
                        for (int i = 0; i <= (GlobalFile.glbProject.loadedContainers.Count - 1); i++)
                        {
                            if (GlobalFile.glbProject.loadedContainers[i].ContainerNr == containerNr)
                            {
                                GlobalFile.glbProject.loadedContainers.RemoveAt(i);
                                break;
                            }
                        }
                    }

                    //'im Picture-Object suchen
                    //'Objekte löschen:
                    //'----------------
                    if (GlobalFile.frmPictureListe0 != null)
                    {
                        // The picture list is rebuilt only while it is showing containers.
                        if (GlobalFile.frmPictureListe0.CurrentMode == EditingMode.Container)
                        {
                            GlobalFile.frmPictureListe0.AddContainers2List();
                        }
                    }

                    // clear the representation in LanneTec and enterprise studio
                    foreach (IDockContent dc in GlobalFile.frmMain0.dockPanel.Contents)
                    {
                        Form f = (Form)dc;
                        if (f is FrmBild)
                        {
                            FrmBild pic = (FrmBild)f;
                            // Only picture windows numbered above zero are searched for placed
                            // instances of this container.
                            if (pic.Nr > 0)
                            {
                                foreach (Feld child in pic.MyPicture.Controls)
                                {
                                    if ((child is Container) && (((Container)child).Nummer == containerNr))
                                    {
                                        pic.deleteObject(child, true);
                                    }
                                }
                            }
                        }
                    }

                    //'im Propertiesfile suchen
                    //'---------------------
                    //'alle Objekte diese Containers in der Objektliste suchen
                    //'Objekte löschen:
                    //'----------------

                    List<Feld> toDelete = new List<Feld>();
                    // Matches are collected first and removed in a second loop, because removing
                    // from a List during foreach makes the enumerator throw.
                    foreach (Feld f in GlobalFile.glbProject.fieldProperties)
                    {
                        if (f is Container)
                        {
                            if (((Container)f).Nummer == containerNr)
                            {
                                toDelete.Add(f);
                            }
                        }
                    }

                    foreach (Feld f in toDelete)
                    {
                        GlobalFile.glbProject.fieldProperties.Remove(f);
                    }
                    toDelete = null;

                    // im Memory des frmMain nach dem Container suchen:
                    FrmBild inForm = GlobalFile.frmMain0.getLoadedPicture(-containerNr);
                    if (inForm != null)
                    {
                        inForm.HideOnClose = false;
                        inForm.Close();
                    }

                    // die Namesliste neu wegschreiben:
                    GlobalFile.saveContainerNames();

                }
            }
            catch (Exception ex)
            {
                //do nothing
            }
        }

        /// <summary>
        /// Rebuilds the field image from a copy of the background, drawing each field through
        /// DrawFieldToBitmap so region clipping and flag handling apply. On error the previous
        /// field image is kept, because _fieldImg is assigned only after the loop.
        /// </summary>
        public void RefreshData()
        {
            try
            {
                Bitmap bmp = new Bitmap(_BackgrndImg);

                foreach (Feld f in _fieldList)
                {
                    // A local copy is needed because a foreach variable cannot be passed by ref.
                    Feld fld = f;
                    DrawFieldToBitmap(ref fld, ref bmp);
                }

                _fieldImg = bmp;
            }
            catch (Exception ex)
            {
                GlobalFile.WriteToErrorLog(ex.ToString());
                MessageBox.Show(ex.ToString());
            }
        }

        public void ForceResize(int w, int h)
        {

        }


        ///========================================================================================
        public static void ClearUsed()
        {
            // Empties the shared number list, or creates it if no container was constructed yet,
            // so isLoaded returns false for every number afterwards.
            if (_usedList != null)
            {
                _usedList.Clear();
            }
            else
            {
                _usedList = new List<int>();
            }
        }

        public int ContainerNr
        {
            get { return _nr; }
        }

        /// <summary>
        /// Setting the size resizes neither image.
        /// </summary>
        public Size ContainerSize
        {
            get { return _size; }
            set { _size = value; }
        }

        public Image BackgroundImage
        {
            get { return _BackgrndImg; }
            set { _BackgrndImg = value; }
        }

        public Image FieldImage
        {
            get { return _fieldImg; }
            set { _fieldImg = value; }
        }

        /// <summary>
        /// The setter replaces the list that SaveData and RefreshData read.
        /// </summary>
        public List<Feld> FieldList
        {
            get { return _fieldList; }
            set { _fieldList = value; }
        }
    }
}
