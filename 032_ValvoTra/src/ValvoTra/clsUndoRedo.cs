/*
 * Keeps a history of editor changes and replays them. Each UndoRedoObject records one change to a
 * picture image, to the project tree, to a pair of strings or to a set of Feld controls on a
 * FrmBild. UndoRedoStack moves these records between an undo list and a redo list, and both lists
 * keep their newest entry at index 0. Every PerformAction call applies the stored state and then
 * keeps the state it replaced, so the same record undoes when taken from the undo list and redoes
 * when taken from the redo list. When a field is swapped for a converted instance,
 * ExchangeFieldReference lets the other stored records follow the new reference. PerformAction and
 * the stack operations catch their failures and either log them through GlobalFile.WriteToErrorLog
 * or drop them, so the failures do not reach the caller.
 */
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.IO;
using System.Reflection;
using System.Runtime.CompilerServices;
using System.Windows.Forms;

namespace ValvoTra
{
    /// <summary>
    /// One recorded change, plus the state needed to flip it back and forth. The constructor used
    /// decides which fields are set, and _undoRedoType decides which branch of PerformAction reads
    /// them.
    /// </summary>
    public class UndoRedoObject
    {
        /// <summary>
        /// Selects the PerformAction branch. For field insertions and deletions it flips between
        /// NewFieldsInserted and FieldsDeleted after each run that finds its form, so a record's
        /// type always tells what its next run will do.
        /// </summary>
        private UndoRedoType _undoRedoType;
        /// <summary>
        /// Name looked up on each field through GetTypeProperty for PropertyValueChanged. The name
        /// "f", compared ignoring case, also makes the form rebuild its field lists.
        /// </summary>
        private string _propertyName;
        /// <summary>
        /// Holds either one value meant for every field, or an object[] with one entry per field at
        /// the same index. FieldTypeChanged and ViewPropertiesChanged act only on the array form,
        /// and only on entries that are Feld objects.
        /// </summary>
        private object _oldValue;
        private object _NewValue;
        /// <summary>
        /// Root whose children replace the children of the project tree's first root. The two nodes
        /// trade places after each run.
        /// </summary>
        private TreeNode _oldTreenode;
        private TreeNode _NewTreenode;
        /// <summary>
        /// Only trade places in PerformAction; nothing else in this class reads them.
        /// </summary>
        private string _oldvb;
        private string _NewVB;
        /// <summary>
        /// The two images swap after each run. The one held in _OldImage is what the next run shows
        /// and writes to disk.
        /// </summary>
        private Image _OldImage;
        private Image _NewImage;
        /// <summary>
        /// Picture number that is matched against FrmBild.Nr. Its sign also picks the temp file
        /// name: positive gives BILD_, while zero or negative gives Cntr_.
        /// </summary>
        private int _BildNR;
        /// <summary>
        /// Fields touched by the change. The BildNr of the first entry picks the form for all of
        /// them, so they are expected to sit on one picture.
        /// </summary>
        private List<Feld> _fields;
        /// <summary>
        /// A null or empty fieldList leaves _fields null, and PerformAction then skips every field
        /// branch whatever the type.
        /// </summary>
        public UndoRedoObject(List<Feld> fieldList, UndoRedoType undoRedoType, string propertyName, object oldValue)
        {
            this._undoRedoType = undoRedoType;
            this._propertyName = propertyName;
            this._oldValue = RuntimeHelpers.GetObjectValue(oldValue);
            if (fieldList != null && fieldList.Count > 0)
            {
                // For deletions the record holds objects built from the live fields, not the live
                // controls themselves. Null or disposed entries are skipped, so _fields can be
                // shorter than fieldList, and its indexes need not match the caller's.
                if (undoRedoType == UndoRedoType.FieldsDeleted)
                {
                    this._fields = new List<Feld>();
                    int lastIndex = fieldList.Count - 1;
                    for (int i = 0; i <= lastIndex; i++)
                    {
                        if (fieldList[i] != null && !fieldList[i].IsDisposed)
                        {
                            Feld source = fieldList[i];
                            // ofType takes the field by reference, so whatever it leaves in source
                            // is written back into the caller's list. Copy is then called on that
                            // field with the object ofType returned, and that object is stored.
                            Feld feld = Feld.ofType(ref source);
                            fieldList[i] = source;
                            fieldList[i].Copy(ref feld);
                            this._fields.Add(feld);
                        }
                    }
                }
                else
                {
                    // For other types the record shares the Feld instances with the caller, and
                    // only the list itself is new. Adding or removing entries in fieldList later
                    // therefore does not change this record.
                    this._fields = new List<Feld>(fieldList);
                }
            }
        }
        /// <summary>
        /// Both images are copied into new Bitmaps, so later drawing on the caller's images does
        /// not reach the record.
        /// </summary>
        public UndoRedoObject(UndoRedoType undoRedoType, Image oldValue, Image NewValue, int BildNR)
        {
            this._undoRedoType = undoRedoType;
            this._OldImage = new Bitmap(oldValue);
            this._NewImage = new Bitmap(NewValue);
            this._BildNR = BildNR;
        }
        /// <summary>
        /// Stores both nodes by reference without cloning. PerformAction clones only the node it
        /// has just applied.
        /// </summary>
        public UndoRedoObject(UndoRedoType undoRedoType, TreeNode oldValue, TreeNode NewValue)
        {
            this._undoRedoType = undoRedoType;
            this._oldTreenode = oldValue;
            this._NewTreenode = NewValue;
        }
        public UndoRedoObject(UndoRedoType undoRedoType, string oldValue, string NewValue)
        {
            this._undoRedoType = undoRedoType;
            this._oldvb = oldValue;
            this._NewVB = NewValue;
        }
        /// <summary>
        /// Applies the stored "old" state and keeps the state it replaced as the new "old", so two
        /// runs in a row return to the start. Example with PropertyValueChanged on one field
        /// holding 10 and _oldValue 4: the first run sets 4 and keeps [10]. The second run finds a
        /// one-entry array, sets 10 and keeps [4].
        /// </summary>
        public void PerformAction()
        {
            PropertyInfo propertyInfo = null;
            object objectValue = null;
            try
            {
                // Integer arithmetic in this block throws on overflow, for example negating
                // _BildNR. Any such exception ends in one of the catch blocks below.
                checked
                {
                    UndoRedoType undoRedoType = this._undoRedoType;
                    if (undoRedoType == UndoRedoType.ImageChanged)
                    {
                        // Runs only when both images are present. The first open FrmBild whose Nr
                        // matches shows _OldImage. With no match, the image is still written to
                        // disk.
                        if (this._OldImage != null && this._NewImage != null)
                        {
                            try
                            {
                                if (GlobalFile.frmMain0 != null)
                                {
                                    foreach (object content in GlobalFile.frmMain0.dockPanel.Contents)
                                    {
                                        Form form = (Form)content;
                                        if (form != null && !form.IsDisposed && form is FrmBild)
                                        {
                                            FrmBild frmBild = (FrmBild)form;
                                            if (frmBild.Nr == this._BildNR)
                                            {
                                                frmBild.MyPicture.Image = this._OldImage;
                                                break;
                                            }
                                        }
                                    }
                                }
                                // Creates the tmpImg folder under the project path when it is
                                // missing, so the Save below has a folder to write into.
                                if (!Directory.Exists(Path.Combine(GlobalFile.glbProject.Path, "tmpImg")))
                                {
                                    Directory.CreateDirectory(Path.Combine(GlobalFile.glbProject.Path, "tmpImg"));
                                }
                                string imagePath = "";
                                // Worked names: 7 gives tmpImg/BILD_007, 1234 gives
                                // tmpImg/BILD_1234 because padding stops mattering past three
                                // digits, and -5 gives tmpImg/Cntr_005. Zero falls into the Cntr_
                                // case as Cntr_000.
                                if (this._BildNR > 0)
                                {
                                    if (this._BildNR < 1000)
                                    {
                                        imagePath = Path.Combine(GlobalFile.glbProject.Path, "tmpImg/BILD_" + Strings.Format(this._BildNR, "000"));
                                    }
                                    else
                                    {
                                        imagePath = Path.Combine(GlobalFile.glbProject.Path, "tmpImg/BILD_" + this._BildNR.ToString());
                                    }
                                }
                                else
                                {
                                    imagePath = Path.Combine(GlobalFile.glbProject.Path, "tmpImg/Cntr_" + Strings.Format(this._BildNR * -1, "000"));
                                }
                                // The image just shown is saved as .png before the swap, so the
                                // file on disk matches what the form displays.
                                this._OldImage.Save(imagePath + ".png", System.Drawing.Imaging.ImageFormat.Png);
                                // The swap goes through a temporary Bitmap. _OldImage takes the
                                // previous new image, which the next run shows, and _NewImage
                                // becomes a fresh copy of the image just applied. If anything in
                                // this try throws, the empty catch leaves the pair unswapped.
                                Image image = new Bitmap(this._OldImage);
                                this._OldImage = this._NewImage;
                                this._NewImage = new Bitmap(image);
                                image.Dispose();
                            }
                            catch (Exception)
                            {
                            }
                        }
                    }
                    else if (undoRedoType == UndoRedoType.TreeviewChanged)
                    {
                        // Needs a stored root and an open project tree form. After one run,
                        // _oldTreenode holds the former _NewTreenode, so if that node was null,
                        // later runs do nothing.
                        if (this._oldTreenode != null && GlobalFile.frm_ProjectTreeview0 != null)
                        {
                            TreeView treeView = GlobalFile.frm_ProjectTreeview0.TreeView2;
                            treeView.Visible = false;
                            treeView.Enabled = false;
                            treeView.SuspendLayout();
                            // Expects the tree to have a root at Nodes[0]. All of its children are
                            // dropped and replaced by the stored root's children, each added as
                            // the node itself rather than a copy.
                            treeView.Nodes[0].Nodes.Clear();
                            int lastIndex = this._oldTreenode.Nodes.Count - 1;
                            for (int i = 0; i <= lastIndex; i++)
                            {
                                treeView.Nodes[0].Nodes.Add(this._oldTreenode.Nodes[i]);
                                treeView.Nodes[0].ExpandAll();
                            }
                            // Visibility, enabled state and layout are restored only after every
                            // child has been added.
                            treeView.Visible = true;
                            treeView.Enabled = true;
                            treeView.ResumeLayout();
                            treeView.Invalidate();
                            // A clone of the applied root becomes _NewTreenode, so the next run
                            // rebuilds from nodes that are not attached to the tree.
                            TreeNode treeNode = (TreeNode)this._oldTreenode.Clone();
                            this._oldTreenode = this._NewTreenode;
                            this._NewTreenode = treeNode;
                        }
                    }
                    else if (undoRedoType == UndoRedoType.VBlibraryChanged)
                    {
                        // Swaps the two strings through a temporary.
                        string oldvb = this._oldvb;
                        this._oldvb = this._NewVB;
                        this._NewVB = oldvb;
                    }
                    else if (this._fields != null && this._fields.Count > 0)
                    {
                        // Every field case below finds its form the same way: it takes the BildNr
                        // of _fields[0] and looks for the first open, not-disposed FrmBild in the
                        // dock panel whose Nr equals it. If _fields[0] is null or no such form is
                        // open, no field is changed. When isHTMLPicture reports true for that
                        // number, GlobalFile.glb_saveHTML is set before the lookup, even if no
                        // form is found.
                        switch (this._undoRedoType)
                        {
                            case UndoRedoType.PropertyValueChanged:
                            {
                                FrmBild frmBild = null;
                                FrmBild targetBild = null;
                                try
                                {
                                    if (this._fields[0] != null)
                                    {
                                        int bildNr = this._fields[0].BildNr;
                                        if (GlobalFile.isHTMLPicture(bildNr))
                                        {
                                            GlobalFile.glb_saveHTML = true;
                                        }
                                        if (GlobalFile.frmMain0 != null)
                                        {
                                            foreach (object content in GlobalFile.frmMain0.dockPanel.Contents)
                                            {
                                                Form form = (Form)content;
                                                if (form != null && !form.IsDisposed && form is FrmBild)
                                                {
                                                    frmBild = (FrmBild)form;
                                                    if (frmBild.Nr == bildNr)
                                                    {
                                                        targetBild = frmBild;
                                                        break;
                                                    }
                                                }
                                            }
                                        }
                                        if (targetBild != null && !targetBild.IsDisposed)
                                        {
                                            // Per-field path: the array must have exactly one
                                            // entry per field. Otherwise the single-value path
                                            // below runs instead.
                                            if (this._oldValue != null && Information.IsArray(RuntimeHelpers.GetObjectValue(this._oldValue)) && ((object[])this._oldValue).Length == this._fields.Count)
                                            {
                                                int lastIndex = this._fields.Count - 1;
                                                for (int i = 0; i <= lastIndex; i++)
                                                {
                                                    if (this._fields[i] != null)
                                                    {
                                                        // Fields that are null, or whose type has no
                                                        // property of that name, are left alone and keep
                                                        // their slot as it was.
                                                        propertyInfo = this._fields[i].GetTypeProperty(this._propertyName);
                                                        if (propertyInfo != null)
                                                        {
                                                            // The current value is read before the stored one is
                                                            // set, so the slot can take the replaced value. This
                                                            // turns the array into the state for the next run.
                                                            objectValue = RuntimeHelpers.GetObjectValue(propertyInfo.GetValue(this._fields[i], null));
                                                            propertyInfo.SetValue(this._fields[i], RuntimeHelpers.GetObjectValue(((object[])this._oldValue)[i]), null);
                                                            ((object[])this._oldValue)[i] = RuntimeHelpers.GetObjectValue(objectValue);
                                                            this._fields[i].Invalidate();
                                                        }
                                                    }
                                                }
                                            }
                                            else
                                            {
                                                // Otherwise _oldValue is a single value that every
                                                // field receives. The values the fields had before
                                                // are kept as one value per field, so the next call
                                                // takes the per-field path above.
                                                int lastIndex = this._fields.Count - 1;
                                                object[] previousValues = new object[this._fields.Count];
                                                for (int i = 0; i <= lastIndex; i++)
                                                {
                                                    // Each slot starts as the single value, so a null
                                                    // field or one without the property still fills its
                                                    // slot. The array length then equals the field
                                                    // count, and the next run takes the per-field path.
                                                    previousValues[i] = RuntimeHelpers.GetObjectValue(this._oldValue);
                                                    if (this._fields[i] != null)
                                                    {
                                                        propertyInfo = this._fields[i].GetTypeProperty(this._propertyName);
                                                        if (propertyInfo != null)
                                                        {
                                                            objectValue = RuntimeHelpers.GetObjectValue(propertyInfo.GetValue(this._fields[i], null));
                                                            propertyInfo.SetValue(this._fields[i], RuntimeHelpers.GetObjectValue(this._oldValue), null);
                                                            previousValues[i] = RuntimeHelpers.GetObjectValue(objectValue);
                                                            this._fields[i].Invalidate();
                                                        }
                                                    }
                                                }
                                                this._oldValue = previousValues;
                                            }
                                            // After the values change, field markings are hidden,
                                            // the form is brought forward, and the properties
                                            // window is refreshed from the form's current
                                            // selection.
                                            targetBild.HideFieldMarkings();
                                            targetBild.Show();
                                            targetBild.Activate();
                                            // Changing the property named "f" also rebuilds the
                                            // form's field list and its field number list.
                                            if (string.Compare(this._propertyName, "f", true) == 0)
                                            {
                                                targetBild.AktualisiereFeldListe();
                                                targetBild.UpdateFieldNumberList();
                                            }
                                            if (GlobalFile.frmProperties0 != null)
                                            {
                                                GlobalFile.frmProperties0.SetMultiProperties(targetBild.selectedFields);
                                            }
                                        }
                                    }
                                }
                                catch (Exception ex)
                                {
                                    GlobalFile.WriteToErrorLog(ex.ToString());
                                }
                                break;
                            }
                            // Undoing an insertion removes each stored field from the form through
                            // deleteObject with false. The record is then relabelled
                            // FieldsDeleted, so the next run adds the same objects back.
                            case UndoRedoType.NewFieldsInserted:
                            {
                                FrmBild frmBild = null;
                                FrmBild targetBild = null;
                                try
                                {
                                    if (this._fields[0] != null)
                                    {
                                        int bildNr = this._fields[0].BildNr;
                                        if (GlobalFile.isHTMLPicture(bildNr))
                                        {
                                            GlobalFile.glb_saveHTML = true;
                                        }
                                        if (GlobalFile.frmMain0 != null)
                                        {
                                            foreach (object content in GlobalFile.frmMain0.dockPanel.Contents)
                                            {
                                                Form form = (Form)content;
                                                if (form != null && !form.IsDisposed && form is FrmBild)
                                                {
                                                    frmBild = (FrmBild)form;
                                                    if (frmBild.Nr == bildNr)
                                                    {
                                                        targetBild = frmBild;
                                                        break;
                                                    }
                                                }
                                            }
                                        }
                                        if (targetBild != null && !targetBild.IsDisposed)
                                        {
                                            targetBild.HideFieldMarkings();
                                            targetBild.Show();
                                            targetBild.Activate();
                                            int lastIndex = this._fields.Count - 1;
                                            for (int i = 0; i <= lastIndex; i++)
                                            {
                                                if (this._fields[i] != null)
                                                {
                                                    targetBild.deleteObject(this._fields[i], false);
                                                }
                                            }
                                            // The type flips only inside the found-form block.
                                            // When no form is open, the record keeps its type, and
                                            // the next run tries the removal again.
                                            this._undoRedoType = UndoRedoType.FieldsDeleted;
                                        }
                                    }
                                }
                                catch (Exception ex)
                                {
                                    GlobalFile.WriteToErrorLog(ex.ToString());
                                }
                                break;
                            }
                            // Re-adds each stored object at its own Location, then relabels the
                            // record NewFieldsInserted so the next run removes them again. For a
                            // record built as FieldsDeleted, the objects added are the ones the
                            // constructor built from the live fields.
                            case UndoRedoType.FieldsDeleted:
                            {
                                FrmBild frmBild = null;
                                FrmBild targetBild = null;
                                try
                                {
                                    if (this._fields[0] != null)
                                    {
                                        int bildNr = this._fields[0].BildNr;
                                        if (GlobalFile.isHTMLPicture(bildNr))
                                        {
                                            GlobalFile.glb_saveHTML = true;
                                        }
                                        if (GlobalFile.frmMain0 != null)
                                        {
                                            foreach (object content in GlobalFile.frmMain0.dockPanel.Contents)
                                            {
                                                Form form = (Form)content;
                                                if (form != null && !form.IsDisposed && form is FrmBild)
                                                {
                                                    frmBild = (FrmBild)form;
                                                    if (frmBild.Nr == bildNr)
                                                    {
                                                        targetBild = frmBild;
                                                        break;
                                                    }
                                                }
                                            }
                                        }
                                        if (targetBild != null && !targetBild.IsDisposed)
                                        {
                                            targetBild.HideFieldMarkings();
                                            targetBild.Show();
                                            targetBild.Activate();
                                            int lastIndex = this._fields.Count - 1;
                                            for (int i = 0; i <= lastIndex; i++)
                                            {
                                                if (this._fields[i] != null)
                                                {
                                                    // Each object is added at its own Location, in
                                                    // _fields order.
                                                    targetBild.addNewField(this._fields[i], this._fields[i].Location, false);
                                                }
                                            }
                                            this._undoRedoType = UndoRedoType.NewFieldsInserted;
                                        }
                                    }
                                }
                                catch (Exception ex)
                                {
                                    GlobalFile.WriteToErrorLog(ex.ToString());
                                }
                                break;
                            }
                            // Each field is replaced by an object converted from the Feld in the
                            // matching slot of _oldValue. The slot then receives an object built
                            // from the field being replaced, so running again converts back.
                            // Fields whose slot is null or not a Feld are left as they are.
                            case UndoRedoType.FieldTypeChanged:
                            case UndoRedoType.ViewPropertiesChanged:
                            {
                                FrmBild frmBild = null;
                                FrmBild targetBild = null;
                                Feld feld = null;
                                Feld convertedFeld = null;
                                object[] array = null;
                                try
                                {
                                    // Nothing changes unless _fields[0] is set and _oldValue is an
                                    // array with one entry per field.
                                    if (this._fields[0] != null && this._oldValue != null && Information.IsArray(RuntimeHelpers.GetObjectValue(this._oldValue)))
                                    {
                                        array = (object[])this._oldValue;
                                        if (array != null && array.Length == this._fields.Count)
                                        {
                                            int bildNr = this._fields[0].BildNr;
                                            if (GlobalFile.isHTMLPicture(bildNr))
                                            {
                                                GlobalFile.glb_saveHTML = true;
                                            }
                                            if (GlobalFile.frmMain0 != null)
                                            {
                                                foreach (object content in GlobalFile.frmMain0.dockPanel.Contents)
                                                {
                                                    Form form = (Form)content;
                                                    if (form != null && !form.IsDisposed && form is FrmBild)
                                                    {
                                                        frmBild = (FrmBild)form;
                                                        if (frmBild.Nr == bildNr)
                                                        {
                                                            targetBild = frmBild;
                                                            break;
                                                        }
                                                    }
                                                }
                                            }
                                            if (targetBild != null && !targetBild.IsDisposed)
                                            {
                                                targetBild.HideFieldMarkings();
                                                targetBild.Show();
                                                targetBild.Activate();
                                                int lastIndex = this._fields.Count - 1;
                                                for (int i = 0; i <= lastIndex; i++)
                                                {
                                                    if (this._fields[i] != null && array[i] != null && array[i] is Feld)
                                                    {
                                                        Feld current = this._fields[i];
                                                        // feld is built from the live field before the field
                                                        // is deleted. It ends up in the array slot below as
                                                        // the state to return to.
                                                        feld = Feld.ofType(ref current);
                                                        this._fields[i] = current;
                                                        this._fields[i].Copy(ref feld);
                                                        targetBild.deleteObject(this._fields[i], false);
                                                        // Feld.ofType is called late-bound with the slot's
                                                        // object as its only argument. When copyBack[0] is
                                                        // still true after the call, the argument as ofType
                                                        // left it is written back into array[i] before Copy
                                                        // is called on it.
                                                        object[] ofTypeArguments = new object[]
                                                        {
                                                            RuntimeHelpers.GetObjectValue(array[i])
                                                        };
                                                        bool[] copyBack = new bool[]
                                                        {
                                                            true
                                                        };
                                                        object converted = NewLateBinding.LateGet(null, typeof(Feld), "ofType", ofTypeArguments, null, null, copyBack);
                                                        if (copyBack[0])
                                                        {
                                                            array[i] = RuntimeHelpers.GetObjectValue(ofTypeArguments[0]);
                                                        }
                                                        // The converted object is filled through Copy,
                                                        // called on the slot's Feld, and marked isMarkiert
                                                        // before it is placed on the form.
                                                        convertedFeld = (Feld)converted;
                                                        ((Feld)array[i]).Copy(ref convertedFeld);
                                                        convertedFeld.isMarkiert = true;
                                                        // Other records that still point at the replaced
                                                        // field are redirected to the converted one. This
                                                        // record is passed along, and ExchangeFieldReference
                                                        // below ignores the record equal to that argument,
                                                        // because this record updates its own entry on the
                                                        // next line.
                                                        GlobalFile.frmMain0.ExchangeUndoRedoFieldReference(this._fields[i], convertedFeld, this);
                                                        this._fields[i] = convertedFeld;
                                                        targetBild.addConvertedField(this._fields[i]);
                                                        // The slot now holds the object built from the
                                                        // replaced field, which is what the next run
                                                        // converts back to.
                                                        array[i] = feld;
                                                        // Invalidate is called late-bound on whatever the
                                                        // slot now holds.
                                                        NewLateBinding.LateCall(array[i], null, "Invalidate", new object[0], null, null, null, true);
                                                    }
                                                }
                                                // The converted fields become the form's selection,
                                                // and that selection feeds the properties window.
                                                targetBild.selectedFields = this._fields;
                                                if (GlobalFile.frmProperties0 != null)
                                                {
                                                    GlobalFile.frmProperties0.SetMultiProperties(targetBild.selectedFields);
                                                }
                                            }
                                        }
                                    }
                                }
                                catch (Exception ex)
                                {
                                    GlobalFile.WriteToErrorLog(ex.ToString());
                                }
                                break;
                            }
                            // Every control on MyPicture whose FeldNummer matches a stored field
                            // receives each property whose DisplayName matches one of the stored
                            // field's properties, and is then repainted. The record itself is not
                            // changed, so every run, undo or redo, applies the same stored values.
                            // This case has no try of its own, so exceptions reach the outer catch
                            // of PerformAction.
                            case UndoRedoType.FieldComplete:
                            {
                                FrmBild frmBild = null;
                                FrmBild targetBild = null;
                                if (this._fields[0] != null)
                                {
                                    int bildNr = this._fields[0].BildNr;
                                    if (GlobalFile.isHTMLPicture(bildNr))
                                    {
                                        GlobalFile.glb_saveHTML = true;
                                    }
                                    if (GlobalFile.frmMain0 != null)
                                    {
                                        foreach (object content in GlobalFile.frmMain0.dockPanel.Contents)
                                        {
                                            Form form = (Form)content;
                                            if (form != null && !form.IsDisposed && form is FrmBild)
                                            {
                                                frmBild = (FrmBild)form;
                                                if (frmBild.Nr == bildNr)
                                                {
                                                    targetBild = frmBild;
                                                    break;
                                                }
                                            }
                                        }
                                    }
                                    if (targetBild != null && !targetBild.IsDisposed)
                                    {
                                        int lastIndex = this._fields.Count - 1;
                                        for (int i = 0; i <= lastIndex; i++)
                                        {
                                            if (this._fields[i] != null)
                                            {
                                                foreach (Control control in targetBild.MyPicture.Controls)
                                                {
                                                    if (control is Feld && ((Feld)control).FeldNummer == this._fields[i].FeldNummer)
                                                    {
                                                        PropertyDescriptorCollection properties = TypeDescriptor.GetProperties(control);
                                                        PropertyDescriptorCollection sourceProperties = TypeDescriptor.GetProperties(this._fields[i]);
                                                        foreach (PropertyDescriptor propertyDescriptor in properties)
                                                        {
                                                            foreach (PropertyDescriptor sourceDescriptor in sourceProperties)
                                                            {
                                                                // Names are compared with binary, case-sensitive
                                                                // comparison. With m descriptors on the control and
                                                                // n on the stored field, the inner check runs m
                                                                // times n for each matching control.
                                                                if (Operators.CompareString(propertyDescriptor.DisplayName, sourceDescriptor.DisplayName, false) == 0)
                                                                {
                                                                    propertyDescriptor.SetValue(control, RuntimeHelpers.GetObjectValue(sourceDescriptor.GetValue(this._fields[i])));
                                                                }
                                                            }
                                                        }
                                                        control.Invalidate();
                                                    }
                                                }
                                            }
                                        }
                                    }
                                }
                                break;
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                GlobalFile.WriteToErrorLog(ex.ToString());
            }
        }
        /// <summary>
        /// Replaces every entry of _fields that is refOld with refNew. Nothing happens when either
        /// reference is null, both are the same object, this record has no fields, or this record
        /// is undoRedoObject, the record doing the replacement.
        /// </summary>
        public void ExchangeFieldReference(Feld refOld, Feld refNew, UndoRedoObject undoRedoObject)
        {
            try
            {
                if (refOld != null && refNew != null && refOld != refNew && undoRedoObject != this && this._fields != null && this._fields.Count > 0)
                {
                    int lastIndex = this._fields.Count - 1;
                    for (int i = 0; i <= lastIndex; i++)
                    {
                        if (this._fields[i] == refOld)
                        {
                            this._fields[i] = refNew;
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                GlobalFile.WriteToErrorLog(ex.ToString());
            }
        }
        public override string ToString()
        {
            return base.ToString();
        }
    }
    /// <summary>
    /// Two lists with the newest entry at index 0. Undo and Redo each move one record across after
    /// calling PerformAction on it, which works because a second PerformAction reverses the first.
    /// </summary>
    public class UndoRedoStack
    {
        /// <summary>
        /// Limit used when trimming both lists before a push.
        /// </summary>
        private int _capacity;
        private List<UndoRedoObject> _undoStack;
        private List<UndoRedoObject> _redoStack;
        public int UndoCount
        {
            get
            {
                if (this._undoStack != null)
                {
                    return this._undoStack.Count;
                }
                return 0;
            }
        }
        public int RedoCount
        {
            get
            {
                if (this._redoStack != null)
                {
                    return this._redoStack.Count;
                }
                return 0;
            }
        }
        public UndoRedoStack(int capacity)
        {
            this._capacity = capacity;
            this._undoStack = new List<UndoRedoObject>();
            this._redoStack = new List<UndoRedoObject>();
        }
        public void Add(UndoRedoObject undoRedoObject)
        {
            // Clearing the redo list means records that were undone before this Add can no longer
            // be redone. After two undos and an Add, for example, the redo list is empty.
            if (this._redoStack != null)
            {
                this._redoStack.Clear();
            }
            this.PushToUndoStack(undoRedoObject);
        }
        public void Clear()
        {
            if (this._undoStack != null)
            {
                this._undoStack.Clear();
            }
            if (this._redoStack != null)
            {
                this._redoStack.Clear();
            }
        }
        /// <summary>
        /// Takes the record at index 0 of the undo list, runs it, and puts it at index 0 of the
        /// redo list. An empty undo list does nothing. PerformAction catches its own failures, so
        /// the record moves to the redo list even when it could not apply.
        /// </summary>
        public void Undo()
        {
            UndoRedoObject undoRedoObject = null;
            try
            {
                undoRedoObject = this.PopFromUndoStack();
                if (undoRedoObject != null)
                {
                    undoRedoObject.PerformAction();
                    this.PushToRedoStack(undoRedoObject);
                }
            }
            catch (Exception ex)
            {
                GlobalFile.WriteToErrorLog(ex.ToString());
            }
        }
        /// <summary>
        /// Mirror of Undo. The same record's next PerformAction reapplies the change, because the
        /// previous run kept the state it replaced.
        /// </summary>
        public void Redo()
        {
            UndoRedoObject undoRedoObject = null;
            try
            {
                undoRedoObject = this.PopFromRedoStack();
                if (undoRedoObject != null)
                {
                    undoRedoObject.PerformAction();
                    this.PushToUndoStack(undoRedoObject);
                }
            }
            catch (Exception ex)
            {
                GlobalFile.WriteToErrorLog(ex.ToString());
            }
        }
        /// <summary>
        /// Forwards the replacement to every record on both lists, undo list first. Each record
        /// ignores the call when it is undoRedoObject.
        /// </summary>
        public void ExchangeFieldReference(Feld refOld, Feld refNew, UndoRedoObject undoRedoObject)
        {
            try
            {
                if (refOld != null && refNew != null && refOld != refNew)
                {
                    if (this._undoStack != null && this._undoStack.Count > 0)
                    {
                        int lastIndex = this._undoStack.Count - 1;
                        for (int i = 0; i <= lastIndex; i++)
                        {
                            if (this._undoStack[i] != null)
                            {
                                this._undoStack[i].ExchangeFieldReference(refOld, refNew, undoRedoObject);
                            }
                        }
                    }
                    if (this._redoStack != null && this._redoStack.Count > 0)
                    {
                        int lastIndex = this._redoStack.Count - 1;
                        for (int i = 0; i <= lastIndex; i++)
                        {
                            if (this._redoStack[i] != null)
                            {
                                this._redoStack[i].ExchangeFieldReference(refOld, refNew, undoRedoObject);
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                GlobalFile.WriteToErrorLog(ex.ToString());
            }
        }
        /// <summary>
        /// Null records are not stored. Before the new record is inserted at index 0, the entries
        /// from index _capacity onward are cut from the end, and those are the oldest.
        /// </summary>
        private void PushToUndoStack(UndoRedoObject undoRedoObject)
        {
            try
            {
                if (this._undoStack != null && undoRedoObject != null)
                {
                    checked
                    {
                        if (this._undoStack.Count >= this._capacity)
                        {
                            this._undoStack.RemoveRange(this._capacity, this._undoStack.Count - this._capacity);
                        }
                        this._undoStack.Insert(0, undoRedoObject);
                    }
                }
            }
            catch (Exception ex)
            {
                GlobalFile.WriteToErrorLog(ex.ToString());
            }
        }
        /// <summary>
        /// Same trimming and insertion as the undo list, applied to the redo list.
        /// </summary>
        private void PushToRedoStack(UndoRedoObject undoRedoObject)
        {
            try
            {
                if (this._redoStack != null && undoRedoObject != null)
                {
                    checked
                    {
                        if (this._redoStack.Count >= this._capacity)
                        {
                            this._redoStack.RemoveRange(this._capacity, this._redoStack.Count - this._capacity);
                        }
                        this._redoStack.Insert(0, undoRedoObject);
                    }
                }
            }
            catch (Exception ex)
            {
                GlobalFile.WriteToErrorLog(ex.ToString());
            }
        }
        /// <summary>
        /// Returns and removes the newest undo record, or returns null when the list is empty.
        /// </summary>
        private UndoRedoObject PopFromUndoStack()
        {
            UndoRedoObject undoRedoObject = null;
            try
            {
                if (this._undoStack != null && this._undoStack.Count > 0)
                {
                    undoRedoObject = this._undoStack[0];
                    this._undoStack.RemoveAt(0);
                }
            }
            catch (Exception ex)
            {
                GlobalFile.WriteToErrorLog(ex.ToString());
            }
            return undoRedoObject;
        }
        /// <summary>
        /// Returns and removes the newest redo record, or returns null when the list is empty.
        /// </summary>
        private UndoRedoObject PopFromRedoStack()
        {
            UndoRedoObject undoRedoObject = null;
            try
            {
                if (this._redoStack != null && this._redoStack.Count > 0)
                {
                    undoRedoObject = this._redoStack[0];
                    this._redoStack.RemoveAt(0);
                }
            }
            catch (Exception ex)
            {
                GlobalFile.WriteToErrorLog(ex.ToString());
            }
            return undoRedoObject;
        }
    }
}
