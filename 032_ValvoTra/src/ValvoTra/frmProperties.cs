/*
 * Shows and edits the properties of one or more Feld objects in a dockable window with a
 * PropertyGrid. SetProperties and SetMultiProperties wrap each field in a
 * cPropertyDescriptorWrapper, hand the wrappers to the grid, relabel numbered categories with
 * SortCategories and hook mouse-up handlers. A second click on the same row within the system
 * double-click time reaches editPropertyOnClick, which steps the selected value to its next state
 * or opens its editor, writes it through the row's PropertyDescriptor and rebuilds the wrappers
 * with reloadObjects. Selection changes snapshot old values for undo, value changes push undo
 * entries and update the main form, and F1 maps the row label to a help topic.
 */
using global::System;
using global::System.CodeDom.Compiler;
using global::System.Collections;
using global::System.ComponentModel;
using global::System.Data;
using global::System.Diagnostics;
using global::System.IO;
using global::System.Linq;
using global::System.Windows.Forms;
using global::System.Reflection;
using global::Microsoft.VisualBasic;
using global::Microsoft.VisualBasic.CompilerServices;

namespace ValvoTra
{
    
    public partial class frmProperties : WeifenLuo.WinFormsUI.Docking.DockContent
    {
        /// <summary>
        /// Handlers are attached before InitializeComponent, so they are in place once the designer
        /// sets up the grid and form. Because the designer sets KeyPreview, the form's own key
        /// handlers also see keys pressed while the grid has focus.
        /// </summary>
        public frmProperties()
        {
            this.KeyDown += frmProperties_KeyDown;
            this.KeyPress += frmProperties_KeyPress;
            this.KeyUp += frmProperties_KeyUp;
            this.Load += frmProperties_Load;
            this.DockStateChanged += frmProperties_DockStateChanged;
            this.FormClosing += frmProperties_FormClosing;

            // Two label slots read and written by editonclick and cleared by SetProperties and
            // SetMultiProperties; creating the array here lets those methods index it without a
            // null check.
            _currentGridItem = new string[2];

            // Dieser Aufruf ist für den Windows Form-Designer erforderlich.
            InitializeComponent();
            // The tab caption comes from the language table, so it follows the current UI language
            // rather than the designer's "frmProperties" text.
            TabText = GlobalFile.Language.GetString("*Field_Properties");
            // The window icon is built from the HICON of a bitmap resource, so the docked tab and
            // the floating window both show the field symbol.
            this.Icon = global::System.Drawing.Icon.FromHandle(ValvoTra.My.Resources.Resources._16x16_Feld_Neu.GetHicon());
            // This is a second KeyDown subscription next to frmProperties_KeyDown, so on each key
            // press both handlers run, in the order they were attached.
            this.KeyDown += EditOnEnterOrF2;
        }

        /// <summary>
        /// Slot 0 holds the previously clicked row label and slot 1 the currently remembered one;
        /// editonclick compares the clicked row with slot 1 to tell a second click from a first
        /// one.
        /// </summary>
        private string[] _currentGridItem;
        /// <summary>
        /// Double-click interval in milliseconds, read from SystemInformation in the Load handler;
        /// until Load runs it is 0, so only clicks with no elapsed ticks between them would count
        /// as a double click.
        /// </summary>
        private int _DblClickTime;
        /// <summary>
        /// The smallest short side, in the fields' Width/Height units, of the currently shown field
        /// or fields, or int.MaxValue when nothing was measured. Only the RoundedCorners step in
        /// editPropertyOnClick reads it, to limit how far the rounding may be stepped.
        /// </summary>
        private int _maxRounding;
        /// <summary>
        /// Values of one property taken from every selected field before an edit, in
        /// SelectedObjects order; a field lacking the property contributes no entry, so positions
        /// can shift. Only PushChangesToUndoStack consumes it, and only for multi-selections.
        /// </summary>
        private global::System.Collections.Generic.List<object> _oldValues;

        /// <summary>
        /// TickCount of the last handled mouse-up in the grid, kept as double so the subtraction in
        /// editonclick is done in floating point.
        /// </summary>
        private double _lastClick;

        /// <summary>
        /// Labels such as "3/Anzeige" become "Anzeige" once the text before the slash parses as an
        /// integer. A label like "A/B" gets its full text written back unchanged, and labels
        /// without a slash are skipped. Splitting at the first slash only, "1/a/b" becomes "a/b". A
        /// relabelled category no longer contains a slash, so running the method again, as the
        /// Invalidated handler does, leaves it alone.
        /// </summary>
        private void SortCategories()
        {
            // das ist notwendig wegen der Kategorien in der MULTI-Legend
            if (this.PropertyGrid != null)
            {
                // Waehrend der Schleife keine goTo und Exit Sub, es wird sonst 'ne Exception verursacht
                object root = PropertyGrid.GetType().GetField("gridView", BindingFlags.Instance | BindingFlags.NonPublic)?.GetValue(PropertyGrid);
                // SortCategories reads the grid's non-public "gridView" field and then its
                // "allGridEntries" field through reflection, so the code depends on the internal
                // layout of the Windows Forms PropertyGrid; a grid without them (Mono) keeps its
                // labels as they are.
                System.Windows.Forms.GridItemCollection gridItems = root == null ? null : (System.Windows.Forms.GridItemCollection)root.GetType().InvokeMember("allGridEntries", BindingFlags.Instance | BindingFlags.NonPublic | BindingFlags.GetField, null, root, null);
                // The collection is null when either reflection lookup finds nothing; then the
                // grid keeps its labels untouched.
                if (gridItems != null)
                {
                    // allGridEntries holds every row, not only categories, so the type check below
                    // filters property rows out.
                    for (int i = 0; i <= gridItems.Count - 1; i++)
                    {
                        // Only category rows containing a slash are rewritten; other categories
                        // and all property rows pass through unchanged.
                        if (gridItems[i].GridItemType == System.Windows.Forms.GridItemType.Category && gridItems[i].Label.IndexOf("/") != -1)
                        {
                            // The count of 2 keeps any further slashes inside the second part
                            // instead of splitting them off.
                            string[] splitted = gridItems[i].Label.Split(new char[] { '/' }, 2);
                            if (splitted.Length == 2)
                            {
                                int index;
                                // A numeric prefix is dropped by storing only the part after the
                                // slash in the entry's private "name" field, which the grid
                                // displays as the label; a non-numeric prefix leaves the full
                                // label in place.
                                if (int.TryParse(splitted[0], out index))
                                    gridItems[i].GetType().InvokeMember("name", BindingFlags.SetField | BindingFlags.NonPublic | BindingFlags.Instance, null, gridItems[i], new string[] { splitted[1] });
                                else
                                    gridItems[i].GetType().InvokeMember("name", BindingFlags.SetField | BindingFlags.NonPublic | BindingFlags.Instance, null, gridItems[i], new string[] { gridItems[i].Label });
                            }
                            else
                                gridItems[i].GetType().InvokeMember("name", BindingFlags.SetField | BindingFlags.NonPublic | BindingFlags.Instance, null, gridItems[i], new string[] { gridItems[i].Label });
                        }
                    }
                }
            }
        }

        // Fügt dem Fenster Properties den Inhalt des Feldes AField hinzu
        public void SetProperties(ref Feld o)
        {
            // Setting SelectedObject replaces any earlier single or multi-selection and makes the
            // grid rebuild its rows, so the category relabelling has to follow this assignment
            // rather than precede it.
            PropertyGrid.SelectedObject = new ValvoTra.CustomPropertyGrid.cPropertyDescriptorWrapper(o);
            SortCategories();
            // Forgetting the clicked labels means the first click in the newly shown object is
            // never paired with a click made on the previous object.
            _currentGridItem[0] = null;
            _currentGridItem[1] = null;
            // Stays at int.MaxValue when o is null, which puts the RoundedCorners stepping into
            // its widest range.
            _maxRounding = int.MaxValue;
            if (o != null)
            {
                // Takes the shorter side; for a field 40 wide and 100 high the result is 40, and
                // for equal sides the Height is used.
                if (o.Height > o.Width)
                {
                    _maxRounding = o.Width;
                }
                else
                {
                    _maxRounding = o.Height;
                }

                // The grid's direct children are its internal parts, and their children include
                // the in-place edit controls; every non-button grandchild gets editonclick, while
                // drop-down and ellipsis buttons are excluded so pressing them is never counted as
                // a row click.
                foreach (Control ctrl in PropertyGrid.Controls)
                {
                    foreach (Control subCtrl in ctrl.Controls)
                    {
                        if (!(subCtrl is Button))
                        {
                            // Removing before adding keeps one subscription per control even
                            // though SetProperties runs again for every newly selected field.
                            subCtrl.MouseUp -= editonclick;
                            subCtrl.MouseUp += editonclick;
                        }
                    }
                }
            }

            {
                string currentItemName = null;
                try
                {
                    // No row may be selected, and a category row has no PropertyDescriptor, so
                    // each link is checked before the name is read.
                    if (PropertyGrid != null && PropertyGrid.SelectedGridItem != null && PropertyGrid.SelectedGridItem.PropertyDescriptor != null)
                    {
                        currentItemName = PropertyGrid.SelectedGridItem.PropertyDescriptor.Name;
                        // Records the current values of the selected property before any edit, so
                        // an undo entry can restore them; SaveOldValues stores nothing unless more
                        // than one object is selected.
                        SaveOldValues(currentItemName);
                    }
                }
                catch (System.Exception ex)
                {
                    // Failures here are written to the error log and also shown to the user in a
                    // message box.
                    GlobalFile.WriteToErrorLog(ex.ToString());
                    Interaction.MsgBox(ex.ToString());
                }
                finally
                {
                    currentItemName = null;
                }
            }
        }

        /// <summary>
        /// Set for the duration of SetMultiProperties so a call that arrives while one is already
        /// running is dropped.
        /// </summary>
        private bool _isSettingMultiProperties;

        public void SetMultiProperties(System.Collections.Generic.List<Feld> fList)
        {
            // A nested call, for example one triggered from a grid event raised by the assignment
            // below, returns immediately instead of rebuilding the selection twice.
            if (_isSettingMultiProperties)
            {
                return;
            }
            _isSettingMultiProperties = true;
            try
            {
                // Reset before the null and empty checks, so an empty or null list leaves
                // int.MaxValue behind while the grid keeps whatever it showed before.
                _maxRounding = int.MaxValue;
                if (fList == null)
                {
                    return;
                }

                // Count - 1 < 0 means the list is empty; the grid selection is left unchanged and
                // the finally block still clears the guard flag.
                if (fList.Count - 1 < 0)
                    return;
                // The array length works out to fList.Count, one wrapper slot per field.
                CustomPropertyGrid.cPropertyDescriptorWrapper[] cpdWrapperList = new CustomPropertyGrid.cPropertyDescriptorWrapper[fList.Count - 1 + 1];
                for (int i = 0; i <= fList.Count - 1; i++)
                {
                    // Keeps the smallest short side over all fields. Example: a field 30 wide and
                    // 80 high gives 30; a following field 50 wide and 20 high compares its Height
                    // 20 and lowers the value to 20.
                    if (fList[i].Height > fList[i].Width)
                    {
                        if (fList[i].Width < _maxRounding)
                        {
                            _maxRounding = fList[i].Width;
                        }
                    }
                    else if (fList[i].Height < _maxRounding)
                    {
                        _maxRounding = fList[i].Height;
                    }
                    cpdWrapperList[i] = new CustomPropertyGrid.cPropertyDescriptorWrapper(fList[i]);
                }
                // Assigning an array of wrappers makes the grid show the properties they share and
                // edit them together.
                PropertyGrid.SelectedObjects = cpdWrapperList;
                SortCategories();
                _currentGridItem[0] = null;
                _currentGridItem[1] = null;
                if (fList != null)
                {
                    // Same hooking of editonclick as in SetProperties, plus a Click handler on the
                    // internal grid view control.
                    foreach (Control ctrl in PropertyGrid.Controls)
                    {
                        // The internal view control is recognised by the text its ToString
                        // returns, which is its full type name; SelectPVEntry is then called
                        // whenever that view is clicked.
                        if ((ctrl.ToString()== "System.Windows.Forms.PropertyGridInternal.PropertyGridView"))
                        {
                            ctrl.Click += SelectPVEntry;
                        }
                        foreach (Control subCtrl in ctrl.Controls)
                        {
                            if (!(subCtrl is Button))
                            {
                                // Removing before adding keeps a single editonclick subscription
                                // per control across repeated calls.
                                subCtrl.MouseUp -= editonclick;
                                subCtrl.MouseUp += editonclick;
                            }
                        }
                    }
                }
                {
                    string currentItemName = null;
                    try
                    {
                        // Snapshots the selected property's value on every field of the new
                        // multi-selection, so the first edit can be undone for each field.
                        if (PropertyGrid != null && PropertyGrid.SelectedGridItem != null && PropertyGrid.SelectedGridItem.PropertyDescriptor != null)
                        {
                            currentItemName = PropertyGrid.SelectedGridItem.PropertyDescriptor.Name;
                            SaveOldValues(currentItemName);
                        }
                    }
                    catch (System.Exception ex)
                    {
                        GlobalFile.WriteToErrorLog(ex.ToString());
                        Interaction.MsgBox(ex.ToString());
                    }
                    finally
                    {
                        currentItemName = null;
                    }
                }
            }
            catch (System.Exception ex)
            {
                // The outer handler only logs, unlike the inner block which also shows a message
                // box.
                GlobalFile.WriteToErrorLog(ex.ToString());
            }
            finally
            {
                // Runs on every exit, including the early returns for a null or empty list, so the
                // guard never stays set.
                _isSettingMultiProperties = false;
            }

        }

        /// <summary>
        /// When the grid view is clicked on a row whose property type is PVADR, focuses the first
        /// TextBox found among the grid's grandchild controls and selects its whole text, so typing
        /// replaces the address at once. Any exception, such as a row without a PropertyDescriptor,
        /// is ignored.
        /// </summary>
        private void SelectPVEntry(object sender, System.EventArgs e)
        {
            try
            {
                // The ToString text of a grid entry starts with its internal class name; only
                // single-object property rows match, so categories and merged multi-selection rows
                // are skipped.
                if (PropertyGrid.SelectedGridItem != null && PropertyGrid.SelectedGridItem.ToString().StartsWith("System.Windows.Forms.PropertyGridInternal.PropertyDescriptorGridEntry") && PropertyGrid.SelectedGridItem.PropertyDescriptor.PropertyType == typeof(PVADR))
                {
                    foreach (System.Windows.Forms.Control ctrl in PropertyGrid.Controls)
                    {
                        {
                            foreach (System.Windows.Forms.Control subCtrl in ctrl.Controls)
                            {
                                if (subCtrl is System.Windows.Forms.TextBox)
                                {
                                    subCtrl.Focus();
                                    (subCtrl as System.Windows.Forms.TextBox).SelectAll();
                                    // Stops after the first TextBox so only one control receives
                                    // focus.
                                    return;
                                }

                            }
                        }
                    }
                }
            }
            catch (System.Exception)
            {
            }
        }

        /// <summary>
        /// On Enter or F2 over a property row, focuses and selects all text in every TextBox and
        /// presses every Button found among the grid's grandchild controls, which opens the
        /// in-place editor and any drop-down or dialog the row offers. Exceptions are swallowed, so
        /// a key press never surfaces an error.
        /// </summary>
        private void EditOnEnterOrF2(object sender, KeyEventArgs e)
        {
            Keys pressedKey = e.KeyCode;
            if (pressedKey == Keys.Return || pressedKey == Keys.F2)
            {
                try
                {
                    // Only rows whose entry text names the single-object property entry class
                    // react; category rows and merged multi-selection rows do nothing.
                    if (PropertyGrid.SelectedGridItem != null && PropertyGrid.SelectedGridItem.ToString().StartsWith("System.Windows.Forms.PropertyGridInternal.PropertyDescriptorGridEntry"))
                    {
                        foreach (System.Windows.Forms.Control ctrl in PropertyGrid.Controls)
                        {
                            foreach (System.Windows.Forms.Control subCtrl in ctrl.Controls)
                            {
                                // Unlike SelectPVEntry the loop does not stop at the first hit, so
                                // when both a text box and a button exist the button is pressed
                                // after the text box got focus.
                                if (subCtrl is System.Windows.Forms.TextBox)
                                {
                                    subCtrl.Focus();
                                    (subCtrl as System.Windows.Forms.TextBox).SelectAll();
                                }
                                else if (subCtrl is System.Windows.Forms.Button)
                                {
                                    subCtrl.Focus();
                                    (subCtrl as System.Windows.Forms.Button).PerformClick();
                                }
                            }
                        }
                    }
                }
                catch (System.Exception)
                {
                }
            }
        }

        /// <summary>
        /// Ermöglich es einen Aufruf der gewünschten Seite in der Hilfe zu generieren, wenn die 'F1'-Taste im PropertyGrid gedrückt wird 
        /// </summary>
        private void PropertyGrid_HelpRequested(object sender, System.Windows.Forms.HelpEventArgs hlpevent)
        {
            // Marking the event handled keeps the grid's default help behaviour from running as
            // well.
            hlpevent.Handled = true;
            // The row label is the translated text the user sees; its parent is the category row,
            // whose label decides the topic for the address properties.
            string SelectedItem = PropertyGrid.SelectedGridItem.Label.ToString();
            string categoryName = new string(PropertyGrid.SelectedGridItem.Parent.Label.ToCharArray());
            // Fallback topic used when the label matches none of the cases.
            int helpTopic = 2200;
            
            
            // Each case compares the label with the GetL result for a language key, which drops
            // any numeric "n/" prefix so it matches the text shown in the grid; the guards are
            // tried in order and the first match wins.
            switch (SelectedItem)
            {
                // Example: if GetL("*BackgrndTransparent") returns the label of the selected row,
                // the topic becomes 2315.
                case var @case when @case == GetL("*BackgrndTransparent"):
                    {
                        helpTopic = 2315;
                        break;
                    }
                case var case1 when case1 == GetL("*FieldEffect"):
                    {
                        helpTopic = 2312;
                        break;
                    }
                case var case2 when case2 == GetL("*RoundedCorners"):
                    {
                        helpTopic = 2313;
                        break;
                    }
                case var case3 when case3 == GetL("*LeadingZeros"):
                    {
                        helpTopic = 2425;
                        break;
                    }
                case var case4 when case4 == GetL("*FeldXPos"):
                    {
                        helpTopic = 2240;
                        break;
                    }
                case var case5 when case5 == GetL("*FeldYPos"):
                    {
                        helpTopic = 2240;
                        break;
                    }
                case var case6 when case6 == GetL("*FeldBreite"):
                    {
                        helpTopic = 2240;
                        break;
                    }
                case var case7 when case7 == GetL("*FeldHöhe"):
                    {
                        helpTopic = 2240;
                        break;
                    }
                case var case8 when case8 == GetL("*Eingabefeld"):
                    {
                        helpTopic = 2440;
                        break;
                    }
                case var case9 when case9 == GetL("*AnzeigeAls"):
                    {
                        helpTopic = 2270;
                        break;
                    }
                case var case10 when case10 == GetL("*Feldtyp"):
                    {
                        helpTopic = 2230;
                        break;
                    }
                case var case11 when case11 == GetL("*Feldname"):
                    {
                        helpTopic = 2220;
                        break;
                    }
                case var case12 when case12 == GetL("*Feldnummer"):
                    {
                        helpTopic = 2210;
                        break;
                    }
                case var case13 when case13 == GetL("*InfoText"):
                    {
                        helpTopic = 2260;
                        break;
                    }
                // Three address labels share one nested switch on the category name; when the
                // category matches none of its cases, helpTopic keeps 2200.
                case var case14 when case14 == GetL("*Adresse"):
                case var case15 when case15 == GetL("*GlbName"):
                case var case16 when case16 == GetL("*VDFInfo"):
                    {
                        switch (categoryName)
                        {
                            // Category names also go through GetL, because categories are shown
                            // without their numeric prefix after SortCategories.
                            case var case17 when case17 == GetL("*AdressInfo"):
                                {
                                    helpTopic = 2320;
                                    break;
                                }
                            case var case18 when case18 == GetL("*AdressInfoMin"):
                                {
                                    helpTopic = 2330;
                                    break;
                                }
                            case var case19 when case19 == GetL("*AdressInfoMax"):
                                {
                                    helpTopic = 2340;
                                    break;
                                }
                            case var case20 when case20 == GetL("*AdressInfoMinGW"):
                                {
                                    helpTopic = 2350;
                                    break;
                                }
                            case var case21 when case21 == GetL("*AdressInfoMaxGW"):
                                {
                                    helpTopic = 2360;
                                    break;
                                }
                            // Five symbol-related address categories share one topic.
                            case var case22 when case22 == GetL("*AdressInfoSymbol"):
                            case var case23 when case23 == GetL("*AdressInfoSymbolX"):
                            case var case24 when case24 == GetL("*AdressInfoSymbolY"):
                            case var case25 when case25 == GetL("*AdressInfoSymbolWidth"):
                            case var case26 when case26 == GetL("*AdressInfoSymbolHeigth"):
                                {
                                    helpTopic = 3254;
                                    break;
                                }
                        }

                        // Ends the outer case after the inner switch has chosen a topic or left
                        // the default.
                        break;
                    }
                case var case27 when case27 == GetL("*Layer"):
                    {
                        helpTopic = 2250;
                        break;
                    }
                case var case28 when case28 == GetL("*DezimalAnzeige"):
                    {
                        helpTopic = 2410;
                        break;
                    }
                case var case29 when case29 == GetL("*Rotation"):
                    {
                        helpTopic = 2310;
                        break;
                    }
                case var case30 when case30 == GetL("*Visible"):
                    {
                        helpTopic = 3238;
                        break;
                    }
                case var case31 when case31 == GetL("*Funktion"):
                    {
                        // Starts from the general topic for this label and then inspects every
                        // selected field.
                        helpTopic = 2420;

                        // nur wenn das Feld vom typ Systemfeld ist
                        foreach (ValvoTra.CustomPropertyGrid.cPropertyDescriptorWrapper cpdWrap in PropertyGrid.SelectedObjects)
                        {
                            // The comparison relies on the wrapped object's ToString returning one
                            // of the localized field type names; a decimal field keeps the current
                            // topic, a system field switches to 3370, and once switched no later
                            // field resets it.
                            string fieldType = cpdWrap.Unwrap.ToString();
                            if (fieldType == GlobalFile.Language.GetString("*field_type_dezimal"))
                            {
                                continue;
                            }
                            else if (fieldType == GlobalFile.Language.GetString("*field_type_systemfeld"))
                            {
                                helpTopic = 3370;
                            }
                        }

                        break;
                    }
                case var case32 when case32 == GetL("*Darstellung"):
                    {
                        helpTopic = 2290;
                        break;
                    }
                case var case33 when case33 == GetL("*Bildaufruf"):
                    {
                        helpTopic = 2470;
                        break;
                    }
                case var case34 when case34 == GetL("*AufrufLink"):
                    {
                        helpTopic = 2480;
                        break;
                    }
                case var case35 when case35 == GetL("*Passwort"):
                    {
                        helpTopic = 2450;
                        break;
                    }
                case var case36 when case36 == GetL("*Nachkomma"):
                    {
                        helpTopic = 2430;
                        break;
                    }
                case var case37 when case37 == GetL("*Faktor"):
                    {
                        helpTopic = 2390;
                        break;
                    }
                case var case38 when case38 == GetL("*3DRahmen"):
                    {
                        helpTopic = 2280;
                        break;
                    }
                case var case39 when case39 == GetL("*ZeitTeilung"):
                    {
                        helpTopic = 3170;
                        break;
                    }
                case var case40 when case40 == GetL("*Datenbankauswahlnach"):
                    {
                        helpTopic = 3248;
                        break;
                    }
                case var case41 when case41 == GetL("*BildFormatBreite"):
                    {
                        helpTopic = 3240;
                        break;
                    }
                case var case42 when case42 == GetL("*BildFormatHöhe"):
                    {
                        helpTopic = 3240;
                        break;
                    }
                case var case43 when case43 == GetL("*ShutdownWin"):
                    {
                        helpTopic = 3222;
                        break;
                    }
                case var case44 when case44 == GetL("*Überschreiben"):
                    {
                        helpTopic = 3228;
                        break;
                    }
                case var case45 when case45 == GetL("*Linienbreite"):
                    {
                        helpTopic = 3234;
                        break;
                    }
                case var case46 when case46 == GetL("*Linientyp"):
                    {
                        helpTopic = 3234;
                        break;
                    }
                case var case47 when case47 == GetL("*TransparenterHintergrund"):
                    {
                        helpTopic = 1700;
                        break;
                    }
                case var case48 when case48 == GetL("*Fixiert"):
                    {
                        helpTopic = 2487;
                        break;
                    }
                case var case49 when case49 == GetL("*Ausrichtung"):
                    {
                        helpTopic = 2275;
                        break;
                    }
                case var case50 when case50 == GetL("*Offset"):
                    {
                        helpTopic = 2380;
                        break;
                    }
                case var case51 when case51 == GetL("*Funktionstaste"):
                    {
                        helpTopic = 2460;
                        break;
                    }
                case var case52 when case52 == GetL("*RezeptSegment"):
                    {
                        helpTopic = 3228;
                        break;
                    }
                // All sixteen ffs_pv labels share one help topic.
                case var case53 when case53 == GetL("*ffs_pv0"):
                case var case54 when case54 == GetL("*ffs_pv1"):
                case var case55 when case55 == GetL("*ffs_pv2"):
                case var case56 when case56 == GetL("*ffs_pv3"):
                case var case57 when case57 == GetL("*ffs_pv4"):
                case var case58 when case58 == GetL("*ffs_pv5"):
                case var case59 when case59 == GetL("*ffs_pv6"):
                case var case60 when case60 == GetL("*ffs_pv7"):
                case var case61 when case61 == GetL("*ffs_pv8"):
                case var case62 when case62 == GetL("*ffs_pv9"):
                case var case63 when case63 == GetL("*ffs_pv10"):
                case var case64 when case64 == GetL("*ffs_pv11"):
                case var case65 when case65 == GetL("*ffs_pv12"):
                case var case66 when case66 == GetL("*ffs_pv13"):
                case var case67 when case67 == GetL("*ffs_pv14"):
                case var case68 when case68 == GetL("*ffs_pv15"):
                    {
                        helpTopic = 3252;
                        break;
                    }
                // Single-label cases below each map one more property text to its own topic
                // number.
                case var case69 when case69 == GetL("*VarString"):
                    {
                        helpTopic = 3258;
                        break;
                    }
                case var case70 when case70 == GetL("*MediaModus"):
                case var case71 when case71 == GetL("*MediaName"):
                    {
                        helpTopic = 3300;
                        break;
                    }
                case var case72 when case72 == GetL("*AppName"):
                case var case73 when case73 == GetL("*Tastencodes"):
                    {
                        helpTopic = 3238;
                        break;
                    }
                case var case74 when case74 == GetL("*Zeigerbreite"):
                case var case75 when case75 == GetL("*Zeigerlänge"):
                case var case76 when case76 == GetL("*Unsichtbarer_Bereich"):
                case var case77 when case77 == GetL("*Symbol"):
                    {
                        helpTopic = 3200;
                        break;
                    }
                // The five colour labels share one topic.
                case var case78 when case78 == GetL("*BackColor"):
                case var case79 when case79 == GetL("*ForeColor"):
                case var case80 when case80 == GetL("*SkalaFarbe1"):
                case var case81 when case81 == GetL("*SkalaFarbe2"):
                case var case82 when case82 == GetL("*DBReport_AxisColor"):
                    {
                        helpTopic = 2412;
                        break;
                    }
                case var case83 when case83 == GetL("*SkalaGradientFill"):
                    {
                        helpTopic = 2416;
                        break;
                    }
                case var case84 when case84 == GetL("*SkalaHintergrundBild"):
                    {
                        helpTopic = 2418;
                        break;
                    }
                case var case85 when case85 == GetL("*DBReport_DateFormatString"):
                    {
                        helpTopic = 80450;
                        break;
                    }
                // Fourteen DBReport labels share one topic; the date format string label above has
                // its own.
                case var case86 when case86 == GetL("*DBReport_Antialiasing"):
                case var case87 when case87 == GetL("*DBReport_View"):
                case var case88 when case88 == GetL("*DBReport_MaxValues"):
                case var case89 when case89 == GetL("*DBReport_ShowGrid"):
                case var case90 when case90 == GetL("*DBReport_GridSize"):
                case var case91 when case91 == GetL("*DBReport_viewAuthorization"):
                case var case92 when case92 == GetL("*DBReport_settingsAuthorization"):
                case var case93 when case93 == GetL("*DBReport_DBName"):
                case var case94 when case94 == GetL("*DBReport_Segment"):
                case var case95 when case95 == GetL("*DBReport_AutoRefresh"):
                case var case96 when case96 == GetL("*DBReport_Mode"):
                case var case97 when case97 == GetL("*DBReport_Orientation"):
                case var case98 when case98 == GetL("*DBReport_Scales"):
                case var case99 when case99 == GetL("*DBReport_MenuPosition"):
                    {
                        helpTopic = 3233;
                        break;
                    }
                case var case100 when case100 == GetL("*SkalaCurrentValuePic"):
                case var case101 when case101 == GetL("*SkalaTextAlign"):
                case var case102 when case102 == GetL("*SkalaPosition"):
                    {
                        helpTopic = 3350;
                        break;
                    }
                case var case103 when case103 == GetL("*Bild_Offset_verwenden"):
                    {
                        helpTopic = 2324;
                        break;
                    }
                case var case104 when case104 == GetL("*ArrayItem"):
                    {
                        helpTopic = 2326;
                        break;
                    }
                case var case105 when case105 == GetL("*Array_Offset_verwenden"):
                    {
                        helpTopic = 2327;
                        break;
                    }
                // Seven offset labels share one topic.
                case var case106 when case106 == GetL("*BildOffset"):
                case var case107 when case107 == GetL("*Offset_GR"):
                case var case108 when case108 == GetL("*Offset_PV"):
                case var case109 when case109 == GetL("*Offset_Array"):
                case var case110 when case110 == GetL("*Offset_Station"):
                case var case111 when case111 == GetL("*Offset_Datenbereich"):
                case var case112 when case112 == GetL("*Offset_Offset"):
                    {
                        helpTopic = 2490;
                        break;
                    }
                case var case113 when case113 == GetL("*Auto_Size"):
                case var case114 when case114 == GetL("*Auto_Size_desc"):
                    {
                        helpTopic = 2277;
                        break;
                    }
                case var case115 when case115 == GetL("*SysFeldModus"):
                    {
                        helpTopic = 3370;
                        break;
                    }
                case var case116 when case116 == GetL("*FeldGruppierungWriteMode"):
                    {
                        helpTopic = 20683;
                        break;
                    }
            }
            // Opens help for the chosen topic, or for 2200 when nothing matched.
            GlobalFile.CallHelp(this, helpTopic);
        }

        /// <summary>
        /// Builds a double click out of two separate mouse-ups on the same row. Example with an
        /// interval of 500 ms: a click on "Layer" at tick 1000 stores "Layer" in slot 1 and 1000 as
        /// the time; a second click at 1300 is 300 ms later, so the edit runs. Had it come at 1700
        /// nothing happens, but the time becomes 1700, so a further click at 1900 would trigger the
        /// edit.
        /// </summary>
        private void editonclick(object sender, System.Windows.Forms.MouseEventArgs e)
        {
            if (PropertyGrid.SelectedGridItem != null)
            {
                //Prüfen ob derselbe Grid-Item ausgewählt ist, wie im letzen Durchgang
                if (Operators.CompareString(PropertyGrid.SelectedGridItem.Label, _currentGridItem[1], false) == 0)
                {
                    // TickCount counts milliseconds, so the difference is compared directly with
                    // the double-click interval.
                    if (System.Environment.TickCount - _lastClick <= _DblClickTime)
                    {
                        //Ein zweiter Mausklick auf einen bereits markierten Menüpunkt im Eigenschaftenfenster wird als Doppelklick erfasst
                        editPropertyOnClick();
                        // After an action the current slot is cleared, so a third fast click starts
                        // a new pair instead of firing again.
                        _currentGridItem[0] = PropertyGrid.SelectedGridItem.Label;
                        _currentGridItem[1] = null;
                    }
                    else
                    {
                        //Der erste Mausklick auf einen Menüpunkt im Eigenschaftenfenster wird als Einzelklick erfasst und bewirkt keine Änderungen in Properties
                    }
                }
                else
                {
                    //Grid-Item merken für folgende Schleifendurchläufe
                    _currentGridItem[0] = _currentGridItem[1];
                    // The two slots hold the previous and current row labels. A click on a new row
                    // shifts them, so the next click on the same row can match slot 1.
                    _currentGridItem[1] = PropertyGrid.SelectedGridItem.Label;
                }
                // Stored after both branches, so every click, paired or not, becomes the reference
                // for the next one.
                _lastClick = System.Environment.TickCount;
            }

        }

        /// <summary>
        /// Chooses an action by the visible label of the selected row, compared with translated
        /// texts, so matching depends on the current language table. Most branches compute the next
        /// value in a fixed cycle, write it through the row's PropertyDescriptor to the single
        /// object or to all selected objects, invalidate each Feld so it repaints and call
        /// reloadObjects so the grid shows the new value; colour and text-like rows open their
        /// editor button instead. Any exception is logged and shown.
        /// </summary>
        private void editPropertyOnClick()
        {
            // Shared result variables; status, ul and qt start at 0, so a current value that no
            // branch recognises writes 0. Example: AnzeigeAls holding 5 falls through both tests
            // and is set to 0.
            int status = 0;
            int ul = 0;
            int lt;
            int qt = 0;

            try
            {

                string str = PropertyGrid.SelectedGridItem.Label;
                // Every label in this list is treated as a boolean that a double click toggles.
                if (Operators.CompareString(str, GlobalFile.Language.GetString("*3DRahmen"), false) == 0
                    || Operators.CompareString(str, GlobalFile.Language.GetString("*Fixiert"), false) == 0
                    || Operators.CompareString(str, GlobalFile.Language.GetString("*Eingabefeld"), false) == 0
                    || Operators.CompareString(str, GlobalFile.Language.GetString("*ShutdownWin"), false) == 0
                    || Operators.CompareString(str, GlobalFile.Language.GetString("*Überschreiben"), false) == 0
                    || Operators.CompareString(str, GlobalFile.Language.GetString("*Visible"), false) == 0
                    || Operators.CompareString(str, GlobalFile.Language.GetString("*TransparenterHintergrund"), false) == 0
                    || Operators.CompareString(str, GlobalFile.Language.GetString("*BackgrndTransparent"), false) == 0
                    || Operators.CompareString(str, GlobalFile.Language.GetString("*GWFactor"), false) == 0
                    || Operators.CompareString(str, GlobalFile.Language.GetString("*SkalaGradientFill"), false) == 0
                    || Operators.CompareString(str, GlobalFile.Language.GetString("*DBReport_Antialiasing"), false) == 0
                    || Operators.CompareString(str, GlobalFile.Language.GetString("*DBReport_ShowGrid"), false) == 0
                    || Operators.CompareString(str, GlobalFile.Language.GetString("*DBReport_AutoRefresh"), false) == 0
                    || Operators.CompareString(str, GlobalFile.Language.GetString("*IndicateMinMax"), false) == 0
                    || Operators.CompareString(str, GlobalFile.Language.GetString("*SingleClickPV"), false) == 0
                    || Operators.CompareString(str, GlobalFile.Language.GetString("*LogViewDBMode"), false) == 0
                    || Operators.CompareString(str, GlobalFile.Language.GetString("*TasterSelbstverriegelung"), false) == 0
                    || Operators.CompareString(str, GlobalFile.Language.GetString("*TasterInverted"), false) == 0
                    || Operators.CompareString(str, GlobalFile.Language.GetString("*DisabledBit"), false) == 0
                    || Operators.CompareString(str, GlobalFile.Language.GetString("*ActivateBit"), false) == 0
                    || Operators.CompareString(str, GlobalFile.Language.GetString("*InvisibleBit"), false) == 0
                    || Operators.CompareString(str, GlobalFile.Language.GetString("*InactiveBit"), false) == 0
                    || Operators.CompareString(str, GlobalFile.Language.GetString("*DisabledAndInactiveBit"), false) == 0
                    || Operators.CompareString(str, GlobalFile.Language.GetString("*KeepCurrentRow"), false) == 0
                    || Operators.CompareString(str, GlobalFile.Language.GetString("*Bild_Offset_verwenden"), false) == 0
                    || Operators.CompareString(str, GlobalFile.Language.GetString("*Array_Offset_verwenden"), false) == 0
                    || Operators.CompareString(str, GlobalFile.Language.GetString("*ShowActTime_timeline"), false) == 0
                    || Operators.CompareString(str, GlobalFile.Language.GetString("*Auto_Size"), false) == 0
                    || Operators.CompareString(str, GlobalFile.Language.GetString("*Feldgruppierbargesperrt"), false) == 0)
                {
                    // Read-only rows are left unchanged; the double click then only selects them.
                    if (!PropertyGrid.SelectedGridItem.PropertyDescriptor.IsReadOnly)
                    {
                        // A null value gives false; otherwise the current value is converted to
                        // Boolean and negated, so True becomes False and False becomes True.
                        bool b = false;
                        if (PropertyGrid.SelectedGridItem.Value != null)
                        {
                            b = !Conversions.ToBoolean(PropertyGrid.SelectedGridItem.Value);
                        }

                        // For a multi-selection the grid's descriptor is handed the
                        // SelectedObjects array itself, so one call covers every selected wrapper;
                        // a single selection passes the one wrapper.
                        if (PropertyGrid.SelectedObjects.Length > 1)
                        {
                            // Multieditor
                            PropertyGrid.SelectedGridItem.PropertyDescriptor.SetValue(PropertyGrid.SelectedObjects, b);
                        }
                        else
                        {
                            PropertyGrid.SelectedGridItem.PropertyDescriptor.SetValue(PropertyGrid.SelectedObject, b);
                        }

                        // Each underlying field is invalidated so its appearance on the picture is
                        // redrawn with the new value.
                        foreach (CustomPropertyGrid.cPropertyDescriptorWrapper cpdwrap in PropertyGrid.SelectedObjects)
                        {
                            ((Feld)cpdwrap.Unwrap).Invalidate();
                        }
                        // Rebuilds the wrappers so the grid rereads values and any properties
                        // whose visibility depends on the changed one.
                        reloadObjects();
                    }

                }
                else if (Operators.CompareString(PropertyGrid.SelectedGridItem.Label, GlobalFile.Language.GetString("*AnzeigeAls"), false) == 0 || Operators.CompareString(PropertyGrid.SelectedGridItem.Label, GlobalFile.Language.GetString("*Datenbankauswahlnach"), false) == 0)
                {
                    // AnzeigeAls and Datenbankauswahlnach swap between 0 and 1; any other value
                    // becomes 0. This branch writes without checking IsReadOnly.
                    if (Operators.ConditionalCompareObjectEqual(PropertyGrid.SelectedGridItem.Value, 0, false))
                    {
                        status = 1;
                    }
                    else if (Operators.ConditionalCompareObjectEqual(PropertyGrid.SelectedGridItem.Value, 1, false))
                    {
                        status = 0;
                    }

                    if (PropertyGrid.SelectedObjects.Length > 1)
                    {
                        // Multieditor
                        PropertyGrid.SelectedGridItem.PropertyDescriptor.SetValue(PropertyGrid.SelectedObjects, status);
                    }
                    else
                    {
                        PropertyGrid.SelectedGridItem.PropertyDescriptor.SetValue(PropertyGrid.SelectedObject, status);
                    }

                    foreach (CustomPropertyGrid.cPropertyDescriptorWrapper cpdwrap in PropertyGrid.SelectedObjects)
                    {
                        ((Feld)cpdwrap.Unwrap).Invalidate();
                    }
                    reloadObjects();

                }
                else if (Operators.CompareString(PropertyGrid.SelectedGridItem.Label, GlobalFile.Language.GetString("*DezimalAnzeige"), false) == 0 || Operators.CompareString(PropertyGrid.SelectedGridItem.Label, GlobalFile.Language.GetString("*Funktion"), false) == 0)
                {
                    // The descriptor name, not the label, picks the system field mode rule,
                    // because that label can belong to different properties.
                    string propertyName = PropertyGrid.SelectedGridItem.PropertyDescriptor.Name;
                    int p;
                    if (propertyName == "SysFeldMode")
                    {
                        p = Conversions.ToInteger(PropertyGrid.SelectedGridItem.Value);
                        // The system field mode steps through 0 to 16: a value of 15 becomes 16,
                        // and 16, being outside 0..15, wraps to 0.
                        if (p >= 0 && p < 16)
                        {
                            ul = p + 1;
                        }
                        else
                        {
                            ul = 0;
                        }
                    }
                    else if (Operators.ConditionalCompareObjectEqual(PropertyGrid.SelectedGridItem.Value, 0, false))
                    {
                        ul = 1;
                    }
                    else if (Operators.ConditionalCompareObjectEqual(PropertyGrid.SelectedGridItem.Value, 1, false))
                    {
                        ul = 2;
                    }
                    else if (Operators.ConditionalCompareObjectEqual(PropertyGrid.SelectedGridItem.Value, 2, false))
                    {
                        ul = 0;
                    }

                    if (PropertyGrid.SelectedObjects.Length > 1)
                    {
                        // Multieditor
                        PropertyGrid.SelectedGridItem.PropertyDescriptor.SetValue(PropertyGrid.SelectedObjects, ul);
                    }
                    else
                    {
                        PropertyGrid.SelectedGridItem.PropertyDescriptor.SetValue(PropertyGrid.SelectedObject, ul);
                    }

                    foreach (CustomPropertyGrid.cPropertyDescriptorWrapper cpdwrap in PropertyGrid.SelectedObjects)
                    {
                        ((Feld)cpdwrap.Unwrap).Invalidate();
                    }
                    reloadObjects();

                }
                else if (Operators.CompareString(PropertyGrid.SelectedGridItem.Label, GlobalFile.Language.GetString("*TextOrder"), false) == 0 || Operators.CompareString(PropertyGrid.SelectedGridItem.Label, GlobalFile.Language.GetString("*Linienbreite"), false) == 0)
                {
                    // TextOrder and Linienbreite cycle 0 → 1 → 2 → 0 when writable; an unknown
                    // value becomes 0 because qt starts at 0.
                    if (!PropertyGrid.SelectedGridItem.PropertyDescriptor.IsReadOnly)
                    {
                        if (Operators.ConditionalCompareObjectEqual(PropertyGrid.SelectedGridItem.Value, 0, false))
                        {
                            qt = 1;
                        }
                        else if (Operators.ConditionalCompareObjectEqual(PropertyGrid.SelectedGridItem.Value, 1, false))
                        {
                            qt = 2;
                        }
                        else if (Operators.ConditionalCompareObjectEqual(PropertyGrid.SelectedGridItem.Value, 2, false))
                        {
                            qt = 0;
                        }

                        if (PropertyGrid.SelectedObjects.Length > 1)
                        {
                            // Multieditor
                            PropertyGrid.SelectedGridItem.PropertyDescriptor.SetValue(PropertyGrid.SelectedObjects, qt);
                        }
                        else
                        {
                            PropertyGrid.SelectedGridItem.PropertyDescriptor.SetValue(PropertyGrid.SelectedObject, qt);
                        }

                        foreach (CustomPropertyGrid.cPropertyDescriptorWrapper cpdwrap in PropertyGrid.SelectedObjects)
                        {
                            ((Feld)cpdwrap.Unwrap).Invalidate();
                        }
                        reloadObjects();
                    }

                }
                else if (Operators.CompareString(PropertyGrid.SelectedGridItem.Label, GlobalFile.Language.GetString("*Rotation"), false) == 0 || Operators.CompareString(PropertyGrid.SelectedGridItem.Label, GlobalFile.Language.GetString("*Linientyp"), false) == 0)
                {
                    // Rotation and Linientyp cycle 0 → 1 → 2 → 3 → 0; an unknown value becomes 0
                    // because ul starts at 0.
                    if (!PropertyGrid.SelectedGridItem.PropertyDescriptor.IsReadOnly)
                    {
                        if (Operators.ConditionalCompareObjectEqual(PropertyGrid.SelectedGridItem.Value, 0, false))
                        {
                            ul = 1;
                        }
                        else if (Operators.ConditionalCompareObjectEqual(PropertyGrid.SelectedGridItem.Value, 1, false))
                        {
                            ul = 2;
                        }
                        else if (Operators.ConditionalCompareObjectEqual(PropertyGrid.SelectedGridItem.Value, 2, false))
                        {
                            ul = 3;
                        }
                        else if (Operators.ConditionalCompareObjectEqual(PropertyGrid.SelectedGridItem.Value, 3, false))
                        {
                            ul = 0;
                        }

                        if (PropertyGrid.SelectedObjects.Length > 1)
                        {
                            // Multieditor
                            PropertyGrid.SelectedGridItem.PropertyDescriptor.SetValue(PropertyGrid.SelectedObjects, ul);
                        }
                        else
                        {
                            PropertyGrid.SelectedGridItem.PropertyDescriptor.SetValue(PropertyGrid.SelectedObject, ul);
                        }

                        foreach (CustomPropertyGrid.cPropertyDescriptorWrapper cpdwrap in PropertyGrid.SelectedObjects)
                        {
                            ((Feld)cpdwrap.Unwrap).Invalidate();
                        }
                        reloadObjects();
                    }

                }
                else if (Operators.CompareString(PropertyGrid.SelectedGridItem.Label, GlobalFile.Language.GetString("*ZeitTeilung"), false) == 0)
                {
                    // ZeitTeilung switches between 0 and 128: 0 becomes 128 and any nonzero value,
                    // 128 included, becomes 0.
                    if (Operators.ConditionalCompareObjectNotEqual(PropertyGrid.SelectedGridItem.Value, 0, false))
                    {
                        lt = 0;
                    }
                    else
                    {
                        lt = 128;
                    }

                    if (PropertyGrid.SelectedObjects.Length > 1)
                    {
                        // Multieditor
                        PropertyGrid.SelectedGridItem.PropertyDescriptor.SetValue(PropertyGrid.SelectedObjects, lt);
                    }
                    else
                    {
                        PropertyGrid.SelectedGridItem.PropertyDescriptor.SetValue(PropertyGrid.SelectedObject, lt);
                    }

                    foreach (CustomPropertyGrid.cPropertyDescriptorWrapper cpdwrap in PropertyGrid.SelectedObjects)
                    {
                        ((Feld)cpdwrap.Unwrap).Invalidate();
                    }
                    reloadObjects();

                }
                else if (Operators.CompareString(PropertyGrid.SelectedGridItem.Label, GlobalFile.Language.GetString("*GlbName"), false) == 0)
                {
                }
                else if ((Operators.CompareString(str, GlobalFile.Language.GetString("*ForeColor"), false) == 0
                    || Operators.CompareString(str, GlobalFile.Language.GetString("*BackColor"), false) == 0
                    || Operators.CompareString(str, GlobalFile.Language.GetString("*Zeigerfarbe"), false) == 0
                    || Operators.CompareString(str, GlobalFile.Language.GetString("*Farbe_wert1"), false) == 0
                    || Operators.CompareString(str, GlobalFile.Language.GetString("*Farbe_wert2"), false) == 0
                    || Operators.CompareString(str, GlobalFile.Language.GetString("*Farbe_wert3"), false) == 0
                    || Operators.CompareString(str, GlobalFile.Language.GetString("*Farbe_wert4"), false) == 0
                    || Operators.CompareString(str, GlobalFile.Language.GetString("*Farbe_wert5"), false) == 0
                    || Operators.CompareString(str, GlobalFile.Language.GetString("*Farbe_wert6"), false) == 0
                    || Operators.CompareString(str, GlobalFile.Language.GetString("*Farbe_wert7"), false) == 0
                    || Operators.CompareString(str, GlobalFile.Language.GetString("*Farbe_wert8"), false) == 0
                    || Operators.CompareString(str, GlobalFile.Language.GetString("*Farbe_wert8"), false) == 0
                    || Operators.CompareString(str, GlobalFile.Language.GetString("*Farbe_wert9"), false) == 0
                    || Operators.CompareString(str, GlobalFile.Language.GetString("*Farbe_wert10"), false) == 0
                    || Operators.CompareString(str, GlobalFile.Language.GetString("*Farbe_wert11"), false) == 0
                    || Operators.CompareString(str, GlobalFile.Language.GetString("*Farbe_wert12"), false) == 0
                    || Operators.CompareString(str, GlobalFile.Language.GetString("*Farbe_wert13"), false) == 0
                    || Operators.CompareString(str, GlobalFile.Language.GetString("*Farbe_wert14"), false) == 0) && PropertyGrid.SelectedGridItem != null)
                {
                    // For colour rows, every Button among the grid's grandchildren is focused and
                    // pressed, which opens the colour drop-down of the row; both single and merged
                    // multi-selection rows qualify.
                    if (PropertyGrid.SelectedGridItem.ToString().StartsWith("System.Windows.Forms.PropertyGridInternal.PropertyDescriptorGridEntry") || PropertyGrid.SelectedGridItem.ToString().StartsWith("System.Windows.Forms.PropertyGridInternal.MultiPropertyDescriptorGridEntry"))
                    {
                        foreach (System.Windows.Forms.Control c in PropertyGrid.Controls)
                        {
                            {
                                foreach (System.Windows.Forms.Control subC in c.Controls)
                                {
                                    if (subC is System.Windows.Forms.Button)
                                    {
                                        subC.Focus();
                                        (subC as System.Windows.Forms.Button).PerformClick();
                                    }

                                }
                            }
                        }
                    }
                }
                else if ((Operators.CompareString(str, GlobalFile.Language.GetString("*Dars"), false) == 0
                    || Operators.CompareString(str, GlobalFile.Language.GetString("*AnzeigeText"), false) == 0
                    || Operators.CompareString(str, GlobalFile.Language.GetString("*Font"), false) == 0
                    || Operators.CompareString(str, GlobalFile.Language.GetString("*Infotext"), false) == 0
                    || Operators.CompareString(str, GlobalFile.Language.GetString("*Symbol"), false) == 0) && PropertyGrid.SelectedGridItem != null)
                {
                    // Text, font, info text and symbol rows are handled the same way: the row's
                    // editor button is pressed instead of stepping a value.
                    if (PropertyGrid.SelectedGridItem.ToString().StartsWith("System.Windows.Forms.PropertyGridInternal.PropertyDescriptorGridEntry") || PropertyGrid.SelectedGridItem.ToString().StartsWith("System.Windows.Forms.PropertyGridInternal.MultiPropertyDescriptorGridEntry"))
                    {
                        foreach (System.Windows.Forms.Control c in PropertyGrid.Controls)
                        {
                            {
                                foreach (System.Windows.Forms.Control subC in c.Controls)
                                {
                                    if (subC is System.Windows.Forms.Button)
                                    {
                                        subC.Focus();
                                        (subC as System.Windows.Forms.Button).PerformClick();
                                    }

                                }
                            }
                        }
                    }
                }
                else if (Operators.CompareString(PropertyGrid.SelectedGridItem.Label, GlobalFile.Language.GetString("*Legend_Show"), false) == 0 || Operators.CompareString(PropertyGrid.SelectedGridItem.Label, GlobalFile.Language.GetString("*DatenTypAnzeige"), false) == 0)
                {
                    if (!PropertyGrid.SelectedGridItem.PropertyDescriptor.IsReadOnly)
                    {
                        // The value plus one wraps to 0 above 2, giving 0 → 1 → 2 → 0; for example
                        // 2 + 1 = 3 becomes 0.
                        int nextValue = Conversions.ToInteger(Operators.AddObject(PropertyGrid.SelectedGridItem.Value, 1));
                        if (nextValue > 2)
                        {
                            nextValue = 0;
                        }

                        if (PropertyGrid.SelectedObjects.Length > 1)
                        {
                            // Multieditor
                            PropertyGrid.SelectedGridItem.PropertyDescriptor.SetValue(PropertyGrid.SelectedObjects, nextValue);
                        }
                        else
                        {
                            PropertyGrid.SelectedGridItem.PropertyDescriptor.SetValue(PropertyGrid.SelectedObject, nextValue);
                        }

                        foreach (CustomPropertyGrid.cPropertyDescriptorWrapper cpdwrap in PropertyGrid.SelectedObjects)
                        {
                            ((Feld)cpdwrap.Unwrap).Invalidate();
                        }
                        reloadObjects();
                    }
                }
                else if (Operators.CompareString(PropertyGrid.SelectedGridItem.Label, GlobalFile.Language.GetString("*Anzeigetyp"), false) == 0)
                {
                    if (!PropertyGrid.SelectedGridItem.PropertyDescriptor.IsReadOnly)
                    {
                        // Anzeigetyp steps through 0 to 5; 5 + 1 = 6 wraps to 0.
                        int nextValue = Conversions.ToInteger(Operators.AddObject(PropertyGrid.SelectedGridItem.Value, 1));
                        if (nextValue > 5)
                        {
                            nextValue = 0;
                        }

                        if (PropertyGrid.SelectedObjects.Length > 1)
                        {
                            // Multieditor
                            PropertyGrid.SelectedGridItem.PropertyDescriptor.SetValue(PropertyGrid.SelectedObjects, nextValue);
                        }
                        else
                        {
                            PropertyGrid.SelectedGridItem.PropertyDescriptor.SetValue(PropertyGrid.SelectedObject, nextValue);
                        }

                        foreach (CustomPropertyGrid.cPropertyDescriptorWrapper cpdwrap in PropertyGrid.SelectedObjects)
                        {
                            ((Feld)cpdwrap.Unwrap).Invalidate();
                        }
                        reloadObjects();
                    }
                }
                else if (Operators.CompareString(PropertyGrid.SelectedGridItem.Label, GlobalFile.Language.GetString("*Aktion"), false) == 0)
                {
                    if (!PropertyGrid.SelectedGridItem.PropertyDescriptor.IsReadOnly)
                    {
                        // Aktion steps through 0 to 5 the same way.
                        int nextValue = Conversions.ToInteger(Operators.AddObject(PropertyGrid.SelectedGridItem.Value, 1));
                        if (nextValue > 5)
                        {
                            nextValue = 0;
                        }

                        if (PropertyGrid.SelectedObjects.Length > 1)
                        {
                            // Multieditor
                            PropertyGrid.SelectedGridItem.PropertyDescriptor.SetValue(PropertyGrid.SelectedObjects, nextValue);
                        }
                        else
                        {
                            PropertyGrid.SelectedGridItem.PropertyDescriptor.SetValue(PropertyGrid.SelectedObject, nextValue);
                        }

                        foreach (CustomPropertyGrid.cPropertyDescriptorWrapper cpdwrap in PropertyGrid.SelectedObjects)
                        {
                            ((Feld)cpdwrap.Unwrap).Invalidate();
                        }
                        reloadObjects();
                    }
                }
                else if (Operators.CompareString(PropertyGrid.SelectedGridItem.Label, GlobalFile.Language.GetString("*Passwort"), false) == 0)
                {
                    if (!PropertyGrid.SelectedGridItem.PropertyDescriptor.IsReadOnly)
                    {
                        // Passwort steps through 0 to 32; 32 + 1 = 33 wraps to 0.
                        int nextValue = Conversions.ToInteger(Operators.AddObject(PropertyGrid.SelectedGridItem.Value, 1));
                        if (nextValue > 32)
                        {
                            nextValue = 0;
                        }

                        if (PropertyGrid.SelectedObjects.Length > 1)
                        {
                            // Multieditor
                            PropertyGrid.SelectedGridItem.PropertyDescriptor.SetValue(PropertyGrid.SelectedObjects, nextValue);
                        }
                        else
                        {
                            PropertyGrid.SelectedGridItem.PropertyDescriptor.SetValue(PropertyGrid.SelectedObject, nextValue);
                        }

                        foreach (CustomPropertyGrid.cPropertyDescriptorWrapper cpdwrap in PropertyGrid.SelectedObjects)
                        {
                            ((Feld)cpdwrap.Unwrap).Invalidate();
                        }
                        reloadObjects();
                    }
                }
                else if (Operators.CompareString(PropertyGrid.SelectedGridItem.Label, GlobalFile.Language.GetString("*Legend_timeline"), false) == 0)
                {
                    if (!PropertyGrid.SelectedGridItem.PropertyDescriptor.IsReadOnly)
                    {
                        // Legend_timeline steps through 0 to 4.
                        int nextValue = Conversions.ToInteger(Operators.AddObject(PropertyGrid.SelectedGridItem.Value, 1));
                        if (nextValue > 4)
                        {
                            nextValue = 0;
                        }

                        if (PropertyGrid.SelectedObjects.Length > 1)
                        {
                            // Multieditor
                            PropertyGrid.SelectedGridItem.PropertyDescriptor.SetValue(PropertyGrid.SelectedObjects, nextValue);
                        }
                        else
                        {
                            PropertyGrid.SelectedGridItem.PropertyDescriptor.SetValue(PropertyGrid.SelectedObject, nextValue);
                        }

                        foreach (CustomPropertyGrid.cPropertyDescriptorWrapper cpdwrap in PropertyGrid.SelectedObjects)
                        {
                            ((Feld)cpdwrap.Unwrap).Invalidate();
                        }
                        reloadObjects();
                    }
                }
                else if (Operators.CompareString(PropertyGrid.SelectedGridItem.Label, GlobalFile.Language.GetString("*ChartType"), false) == 0)
                {
                    if (!PropertyGrid.SelectedGridItem.PropertyDescriptor.IsReadOnly)
                    {
                        // ChartType steps through 0 to 7.
                        int nextValue = Conversions.ToInteger(Operators.AddObject(PropertyGrid.SelectedGridItem.Value, 1));
                        if (nextValue > 7)
                        {
                            nextValue = 0;
                        }

                        if (PropertyGrid.SelectedObjects.Length > 1)
                        {
                            // Multieditor
                            PropertyGrid.SelectedGridItem.PropertyDescriptor.SetValue(PropertyGrid.SelectedObjects, nextValue);
                        }
                        else
                        {
                            PropertyGrid.SelectedGridItem.PropertyDescriptor.SetValue(PropertyGrid.SelectedObject, nextValue);
                        }

                        foreach (CustomPropertyGrid.cPropertyDescriptorWrapper cpdwrap in PropertyGrid.SelectedObjects)
                        {
                            ((Feld)cpdwrap.Unwrap).Invalidate();
                        }
                        reloadObjects();
                    }
                }
                else if (Operators.CompareString(PropertyGrid.SelectedGridItem.Label, GlobalFile.Language.GetString("*RoundedCorners"), false) == 0)
                {
                    if (PropertyGrid.SelectedGridItem == null)
                    {
                        return;
                    }
                    if (!PropertyGrid.SelectedGridItem.PropertyDescriptor.IsReadOnly)
                    {
                        if (PropertyGrid.SelectedGridItem.Value != null)
                        {
                            // The allowed rounding steps depend on the smallest short side stored
                            // by SetProperties or SetMultiProperties; the current value is
                            // compared as text, so only values whose text is "0" to "3" advance
                            // and anything else becomes 0.
                            int ec = _maxRounding;
                            // Below 16 the value only switches between 0 and 4: "0" becomes 4 and
                            // everything else becomes 0.
                            if (ec < 16)
                            {
                                string s;
                                s = PropertyGrid.SelectedGridItem.Value.ToString();
                                if (Operators.CompareString(s, "0", false) == 0)
                                {
                                    qt = 4;
                                }
                                else
                                {
                                    qt = 0;
                                }
                            }
                            else if (ec >= 16 && ec <= 31)
                            {
                                // From 16 to 31 the cycle is 0 → 1 → 4 → 0; values 1, 2 and 3 all
                                // jump to 4.
                                string s;
                                s = PropertyGrid.SelectedGridItem.Value.ToString();
                                if (Operators.CompareString(s, "0", false) == 0)
                                {
                                    qt = 1;
                                }
                                else if (Operators.CompareString(s, "1", false) == 0 || Operators.CompareString(s, "2", false) == 0 || Operators.CompareString(s, "3", false) == 0)
                                {
                                    qt = 4;
                                }
                                else
                                {
                                    qt = 0;
                                }
                            }
                            else if (ec >= 32 && ec <= 59)
                            {
                                // From 32 to 59 the cycle is 0 → 1 → 2 → 4 → 0. Example: a field
                                // 40 wide and 100 high gives 40, so a value of 2 becomes 4.
                                string s;
                                s = PropertyGrid.SelectedGridItem.Value.ToString();
                                if (Operators.CompareString(s, "0", false) == 0)
                                {
                                    qt = 1;
                                }
                                else if (Operators.CompareString(s, "1", false) == 0)
                                {
                                    qt = 2;
                                }
                                else if (Operators.CompareString(s, "2", false) == 0 || Operators.CompareString(s, "3", false) == 0)
                                {
                                    qt = 4;
                                }
                                else
                                {
                                    qt = 0;
                                }
                            }
                            else
                            {
                                // From 60 upward, and also with int.MaxValue when nothing was
                                // measured, the full cycle 0 → 1 → 2 → 3 → 4 → 0 applies.
                                string s;
                                s = PropertyGrid.SelectedGridItem.Value.ToString();
                                if (Operators.CompareString(s, "0", false) == 0)
                                {
                                    qt = 1;
                                }
                                else if (Operators.CompareString(s, "1", false) == 0)
                                {
                                    qt = 2;
                                }
                                else if (Operators.CompareString(s, "2", false) == 0)
                                {
                                    qt = 3;
                                }
                                else if (Operators.CompareString(s, "3", false) == 0)
                                {
                                    qt = 4;
                                }
                                else
                                {
                                    qt = 0;
                                }
                            }
                        }
                        else
                        {
                            // A null value restarts the cycle at 0.
                            qt = 0;
                        }

                        if (PropertyGrid.SelectedObjects.Length > 1)
                        {
                            // Multieditor
                            PropertyGrid.SelectedGridItem.PropertyDescriptor.SetValue(PropertyGrid.SelectedObjects, qt);
                        }
                        else
                        {
                            PropertyGrid.SelectedGridItem.PropertyDescriptor.SetValue(PropertyGrid.SelectedObject, qt);
                        }

                        foreach (CustomPropertyGrid.cPropertyDescriptorWrapper cpdwrap in PropertyGrid.SelectedObjects)
                        {
                            ((Feld)cpdwrap.Unwrap).Invalidate();
                        }
                        reloadObjects();
                    }
                }
                else if (Operators.CompareString(PropertyGrid.SelectedGridItem.Label, GlobalFile.Language.GetString("*FieldEffect"), false) == 0)
                {
                    if (PropertyGrid.SelectedGridItem == null)
                    {
                        return;
                    }
                    if (!PropertyGrid.SelectedGridItem.PropertyDescriptor.IsReadOnly)
                    {
                        // The effect is matched by its name text: None → Metallic_1 → Metallic_2 →
                        // Metallic_3 → Metallic_4 → Glass → None. An unknown name keeps
                        // default(FieldEffect), and a null value gives None.
                        FieldEffect eff = default(FieldEffect);
                        if (PropertyGrid.SelectedGridItem.Value != null)
                        {
                            string tmpVal = PropertyGrid.SelectedGridItem.Value.ToString();
                            if (Operators.CompareString(tmpVal, "None", false) == 0)
                            {
                                eff = FieldEffect.Metallic_1;
                            }
                            else if (Operators.CompareString(tmpVal, "Metallic_1", false) == 0)
                            {
                                eff = FieldEffect.Metallic_2;
                            }
                            else if (Operators.CompareString(tmpVal, "Metallic_2", false) == 0)
                            {
                                eff = FieldEffect.Metallic_3;
                            }
                            else if (Operators.CompareString(tmpVal, "Metallic_3", false) == 0)
                            {
                                eff = FieldEffect.Metallic_4;
                            }
                            else if (Operators.CompareString(tmpVal, "Metallic_4", false) == 0)
                            {
                                eff = FieldEffect.Glass;
                            }
                            else if (Operators.CompareString(tmpVal, "Glass", false) == 0)
                            {
                                eff = FieldEffect.None;
                            }
                        }
                        else
                        {
                            eff = FieldEffect.None;
                        }
                        if (PropertyGrid.SelectedObjects.Length > 1)
                        {
                            // Multieditor
                            PropertyGrid.SelectedGridItem.PropertyDescriptor.SetValue(PropertyGrid.SelectedObjects, eff);
                        }
                        else
                        {
                            PropertyGrid.SelectedGridItem.PropertyDescriptor.SetValue(PropertyGrid.SelectedObject, eff);
                        }

                        foreach (CustomPropertyGrid.cPropertyDescriptorWrapper cpdwrap in PropertyGrid.SelectedObjects)
                        {
                            ((Feld)cpdwrap.Unwrap).Invalidate();
                        }
                        reloadObjects();
                    }
                }
                else if (Operators.CompareString(PropertyGrid.SelectedGridItem.Label, GlobalFile.Language.GetString("*InputMethod"), false) == 0)
                {
                    if (PropertyGrid.SelectedGridItem == null)
                    {
                        return;
                    }
                    if (!PropertyGrid.SelectedGridItem.PropertyDescriptor.IsReadOnly)
                    {
                        // Eight input methods are cycled by name, from NoInput through Dialog and
                        // the six slider variants back to NoInput; an unknown name keeps
                        // default(InputMethod), and a null value gives NoInput.
                        InputMethod method = default(InputMethod);
                        if (PropertyGrid.SelectedGridItem.Value != null)
                        {
                            string tmpVal = PropertyGrid.SelectedGridItem.Value.ToString();
                            if (Operators.CompareString(tmpVal, "NoInput", false) == 0)
                            {
                                method = InputMethod.Dialog;
                            }
                            else if (Operators.CompareString(tmpVal, "Dialog", false) == 0)
                            {
                                method = InputMethod.Slider_Rectangle_AutoHide;
                            }
                            else if (Operators.CompareString(tmpVal, "Slider_Rectangle_AutoHide", false) == 0)
                            {
                                method = InputMethod.Slider_Rectangle_AlwaysVisible;
                            }
                            else if (Operators.CompareString(tmpVal, "Slider_Rectangle_AlwaysVisible", false) == 0)
                            {
                                method = InputMethod.Slider_Triangle_AutoHide;
                            }
                            else if (Operators.CompareString(tmpVal, "Slider_Triangle_AutoHide", false) == 0)
                            {
                                method = InputMethod.Slider_Triangle_AlwaysVisible;
                            }
                            else if (Operators.CompareString(tmpVal, "Slider_Triangle_AlwaysVisible", false) == 0)
                            {
                                method = InputMethod.Slider_Square_AutoHide;
                            }
                            else if (Operators.CompareString(tmpVal, "Slider_Square_AutoHide", false) == 0)
                            {
                                method = InputMethod.Slider_Square_AlwaysVisible;
                            }
                            else if (Operators.CompareString(tmpVal, "Slider_Square_AlwaysVisible", false) == 0)
                            {
                                method = InputMethod.NoInput;
                            }
                        }
                        else
                        {
                            method = InputMethod.NoInput;
                        }
                        if (PropertyGrid.SelectedObjects.Length > 1)
                        {
                            // Multieditor
                            PropertyGrid.SelectedGridItem.PropertyDescriptor.SetValue(PropertyGrid.SelectedObjects, method);
                        }
                        else
                        {
                            PropertyGrid.SelectedGridItem.PropertyDescriptor.SetValue(PropertyGrid.SelectedObject, method);
                        }
                        // This branch refreshes the grid but does not invalidate the fields.
                        reloadObjects();
                    }

                }
                else if (Operators.CompareString(PropertyGrid.SelectedGridItem.Label, GlobalFile.Language.GetString("*SkalaTextAlign"), false) == 0)
                {
                    if (PropertyGrid.SelectedGridItem == null)
                    {
                        return;
                    }
                    if (!PropertyGrid.SelectedGridItem.PropertyDescriptor.IsReadOnly)
                    {
                        // Text alignment cycles LeftTop → Center → RightBottom → LeftTop; an
                        // unknown name or a null value gives LeftTop.
                        SkalaTextAlign align;
                        if (PropertyGrid.SelectedGridItem.Value != null)
                        {
                            string tmpVal = PropertyGrid.SelectedGridItem.Value.ToString();
                            if (Operators.CompareString(tmpVal, "LeftTop", false) == 0)
                            {
                                align = SkalaTextAlign.Center;
                            }
                            else if (Operators.CompareString(tmpVal, "Center", false) == 0)
                            {
                                align = SkalaTextAlign.RightBottom;
                            }
                            else if (Operators.CompareString(tmpVal, "RightBottom", false) == 0)
                            {
                                align = SkalaTextAlign.LeftTop;
                            }
                            else
                            {
                                align = SkalaTextAlign.LeftTop;
                            }
                        }
                        else
                        {
                            align = SkalaTextAlign.LeftTop;
                        }

                        if (PropertyGrid.SelectedObjects.Length > 1)
                        {
                            // Multieditor
                            PropertyGrid.SelectedGridItem.PropertyDescriptor.SetValue(PropertyGrid.SelectedObjects, align);
                        }
                        else
                        {
                            PropertyGrid.SelectedGridItem.PropertyDescriptor.SetValue(PropertyGrid.SelectedObject, align);
                        }

                        foreach (CustomPropertyGrid.cPropertyDescriptorWrapper cpdwrap in PropertyGrid.SelectedObjects)
                        {
                            ((Feld)cpdwrap.Unwrap).Invalidate();
                        }
                        reloadObjects();
                    }
                }
                else if (Operators.CompareString(PropertyGrid.SelectedGridItem.Label, GlobalFile.Language.GetString("*SkalaShowCurrentValue"), false) == 0 || Operators.CompareString(PropertyGrid.SelectedGridItem.Label, GlobalFile.Language.GetString("*DBReport_ShowCurrentValue"), false) == 0)
                {
                    if (PropertyGrid.SelectedGridItem == null)
                    {
                        return;
                    }
                    if (!PropertyGrid.SelectedGridItem.PropertyDescriptor.IsReadOnly)
                    {
                        // Both current-value labels share this cycle: None → Symbol → NumericValue
                        // → SymbolAndNumericValue → None; unknown or null gives None.
                        LineWriterBehaviour lB;
                        if (PropertyGrid.SelectedGridItem.Value != null)
                        {
                            string tmpVal = PropertyGrid.SelectedGridItem.Value.ToString();
                            if (Operators.CompareString(tmpVal, "None", false) == 0)
                            {
                                lB = LineWriterBehaviour.Symbol;
                            }
                            else if (Operators.CompareString(tmpVal, "Symbol", false) == 0)
                            {
                                lB = LineWriterBehaviour.NumericValue;
                            }
                            else if (Operators.CompareString(tmpVal, "NumericValue", false) == 0)
                            {
                                lB = LineWriterBehaviour.SymbolAndNumericValue;
                            }
                            else if (Operators.CompareString(tmpVal, "SymbolAndNumericValue", false) == 0)
                            {
                                lB = LineWriterBehaviour.None;
                            }
                            else
                            {
                                lB = LineWriterBehaviour.None;
                            }
                        }
                        else
                        {
                            lB = LineWriterBehaviour.None;
                        }

                        if (PropertyGrid.SelectedObjects.Length > 1)
                        {
                            // Multieditor
                            PropertyGrid.SelectedGridItem.PropertyDescriptor.SetValue(PropertyGrid.SelectedObjects, lB);
                        }
                        else
                        {
                            PropertyGrid.SelectedGridItem.PropertyDescriptor.SetValue(PropertyGrid.SelectedObject, lB);
                        }

                        foreach (CustomPropertyGrid.cPropertyDescriptorWrapper cpdwrap in PropertyGrid.SelectedObjects)
                        {
                            ((Feld)cpdwrap.Unwrap).Invalidate();
                        }
                        reloadObjects();
                    }
                }
                else if (Operators.CompareString(PropertyGrid.SelectedGridItem.Label, GlobalFile.Language.GetString("*SkalaPosition"), false) == 0)
                {
                    if (PropertyGrid.SelectedGridItem == null)
                    {
                        return;
                    }
                    if (!PropertyGrid.SelectedGridItem.PropertyDescriptor.IsReadOnly)
                    {
                        // Position cycles Left → Right → Top → Bottom → Left; an unknown name
                        // gives Right, while a null value gives Left.
                        SkalaPosition pos;
                        if (PropertyGrid.SelectedGridItem.Value != null)
                        {
                            string tmpVal = PropertyGrid.SelectedGridItem.Value.ToString();
                            if (Operators.CompareString(tmpVal, "Left", false) == 0)
                            {
                                pos = SkalaPosition.Right;
                            }
                            else if (Operators.CompareString(tmpVal, "Right", false) == 0)
                            {
                                pos = SkalaPosition.Top;
                            }
                            else if (Operators.CompareString(tmpVal, "Top", false) == 0)
                            {
                                pos = SkalaPosition.Bottom;
                            }
                            else if (Operators.CompareString(tmpVal, "Bottom", false) == 0)
                            {
                                pos = SkalaPosition.Left;
                            }
                            else
                            {
                                pos = SkalaPosition.Right;
                            }
                        }
                        else
                        {
                            pos = SkalaPosition.Left;
                        }

                        if (PropertyGrid.SelectedObjects.Length > 1)
                        {
                            // Multieditor
                            PropertyGrid.SelectedGridItem.PropertyDescriptor.SetValue(PropertyGrid.SelectedObjects, pos);
                        }
                        else
                        {
                            PropertyGrid.SelectedGridItem.PropertyDescriptor.SetValue(PropertyGrid.SelectedObject, pos);
                        }

                        foreach (CustomPropertyGrid.cPropertyDescriptorWrapper cpdwrap in PropertyGrid.SelectedObjects)
                        {
                            ((Feld)cpdwrap.Unwrap).Invalidate();
                        }
                        reloadObjects();
                    }
                }
                else if (Operators.CompareString(PropertyGrid.SelectedGridItem.Label, GlobalFile.Language.GetString("*DBReport_View"), false) == 0)
                {
                    if (PropertyGrid.SelectedGridItem == null)
                    {
                        return;
                    }
                    if (!PropertyGrid.SelectedGridItem.PropertyDescriptor.IsReadOnly)
                    {
                        // The view switches between Table and Diagram; unknown or null gives
                        // Diagram. The fields are not invalidated here, only the grid is rebuilt.
                        DBReportView viewMode;
                        if (PropertyGrid.SelectedGridItem.Value != null)
                        {
                            string tmpVal = PropertyGrid.SelectedGridItem.Value.ToString();
                            if (Operators.CompareString(tmpVal, "Table", false) == 0)
                            {
                                viewMode = DBReportView.Diagram;
                            }
                            else if (Operators.CompareString(tmpVal, "Diagram", false) == 0)
                            {
                                viewMode = DBReportView.Table;
                            }
                            else
                            {
                                viewMode = DBReportView.Diagram;
                            }
                        }
                        else
                        {
                            viewMode = DBReportView.Diagram;
                        }
                        if (PropertyGrid.SelectedObjects.Length > 1)
                        {
                            // Multieditor
                            PropertyGrid.SelectedGridItem.PropertyDescriptor.SetValue(PropertyGrid.SelectedObjects, viewMode);
                        }
                        else
                        {
                            PropertyGrid.SelectedGridItem.PropertyDescriptor.SetValue(PropertyGrid.SelectedObject, viewMode);
                        }
                        reloadObjects();
                    }
                }
                else if (Operators.CompareString(PropertyGrid.SelectedGridItem.Label, GlobalFile.Language.GetString("*DBReport_Mode"), false) == 0)
                {
                    if (PropertyGrid.SelectedGridItem == null)
                    {
                        return;
                    }
                    if (!PropertyGrid.SelectedGridItem.PropertyDescriptor.IsReadOnly)
                    {
                        // Report mode cycles ByDate → ByName → Database → ByDate; unknown or null
                        // gives ByDate.
                        DBReportMode mode;
                        if (PropertyGrid.SelectedGridItem.Value != null)
                        {
                            string tmpVal = PropertyGrid.SelectedGridItem.Value.ToString();
                            if (Operators.CompareString(tmpVal, "ByDate", false) == 0)
                            {
                                mode = DBReportMode.ByName;
                            }
                            else if (Operators.CompareString(tmpVal, "ByName", false) == 0)
                            {
                                mode = DBReportMode.Database;
                            }
                            else if (Operators.CompareString(tmpVal, "Database", false) == 0)
                            {
                                mode = DBReportMode.ByDate;
                            }
                            else
                            {
                                mode = DBReportMode.ByDate;
                            }
                        }
                        else
                        {
                            mode = DBReportMode.ByDate;
                        }
                        if (PropertyGrid.SelectedObjects.Length > 1)
                        {
                            // Multieditor
                            PropertyGrid.SelectedGridItem.PropertyDescriptor.SetValue(PropertyGrid.SelectedObjects, mode);
                        }
                        else
                        {
                            PropertyGrid.SelectedGridItem.PropertyDescriptor.SetValue(PropertyGrid.SelectedObject, mode);
                        }
                        reloadObjects();
                    }
                }
                else if (Operators.CompareString(PropertyGrid.SelectedGridItem.Label, GlobalFile.Language.GetString("*DBReport_MenuPosition"), false) == 0)
                {
                    if (PropertyGrid.SelectedGridItem == null)
                    {
                        return;
                    }
                    if (!PropertyGrid.SelectedGridItem.PropertyDescriptor.IsReadOnly)
                    {
                        // Menu position cycles Middle → Left → Top → Right → Bottom → Positionable
                        // → Middle; unknown or null gives Positionable.
                        MenuPosition menuPos;
                        if (PropertyGrid.SelectedGridItem.Value != null)
                        {
                            string tmpVal = PropertyGrid.SelectedGridItem.Value.ToString();
                            if (Operators.CompareString(tmpVal, "Middle", false) == 0)
                            {
                                menuPos = MenuPosition.Left;
                            }
                            else if (Operators.CompareString(tmpVal, "Left", false) == 0)
                            {
                                menuPos = MenuPosition.Top;
                            }
                            else if (Operators.CompareString(tmpVal, "Top", false) == 0)
                            {
                                menuPos = MenuPosition.Right;
                            }
                            else if (Operators.CompareString(tmpVal, "Right", false) == 0)
                            {
                                menuPos = MenuPosition.Bottom;
                            }
                            else if (Operators.CompareString(tmpVal, "Bottom", false) == 0)
                            {
                                menuPos = MenuPosition.Positionable;
                            }
                            else if (Operators.CompareString(tmpVal, "Positionable", false) == 0)
                            {
                                menuPos = MenuPosition.Middle;
                            }
                            else
                            {
                                menuPos = MenuPosition.Positionable;
                            }
                        }
                        else
                        {
                            menuPos = MenuPosition.Positionable;
                        }

                        if (PropertyGrid.SelectedObjects.Length > 1)
                        {
                            // Multieditor
                            PropertyGrid.SelectedGridItem.PropertyDescriptor.SetValue(PropertyGrid.SelectedObjects, menuPos);
                        }
                        else
                        {
                            PropertyGrid.SelectedGridItem.PropertyDescriptor.SetValue(PropertyGrid.SelectedObject, menuPos);
                        }
                        reloadObjects();
                    }
                }
                else if (Operators.CompareString(PropertyGrid.SelectedGridItem.Label, GlobalFile.Language.GetString("*DBReport_Orientation"), false) == 0)
                {
                    if (PropertyGrid.SelectedGridItem == null)
                    {
                        return;
                    }
                    if (!PropertyGrid.SelectedGridItem.PropertyDescriptor.IsReadOnly)
                    {
                        // Orientation cycles Horizontal_LeftToRight → Horizontal_RightToLeft →
                        // Vertical_TopDown → Vertical_BottomUp → Horizontal_LeftToRight; unknown
                        // or null gives Horizontal_LeftToRight.
                        DiagramOrientation orientation;
                        if (PropertyGrid.SelectedGridItem.Value != null)
                        {
                            string tmpVal = PropertyGrid.SelectedGridItem.Value.ToString();
                            if (Operators.CompareString(tmpVal, "Horizontal_LeftToRight", false) == 0)
                            {
                                orientation = DiagramOrientation.Horizontal_RightToLeft;
                            }
                            else if (Operators.CompareString(tmpVal, "Horizontal_RightToLeft", false) == 0)
                            {
                                orientation = DiagramOrientation.Vertical_TopDown;
                            }
                            else if (Operators.CompareString(tmpVal, "Vertical_TopDown", false) == 0)
                            {
                                orientation = DiagramOrientation.Vertical_BottomUp;
                            }
                            else if (Operators.CompareString(tmpVal, "Vertical_BottomUp", false) == 0)
                            {
                                orientation = DiagramOrientation.Horizontal_LeftToRight;
                            }
                            else
                            {
                                orientation = DiagramOrientation.Horizontal_LeftToRight;
                            }
                        }
                        else
                        {
                            orientation = DiagramOrientation.Horizontal_LeftToRight;
                        }
                        if (PropertyGrid.SelectedObjects.Length > 1)
                        {
                            // Multieditor
                            PropertyGrid.SelectedGridItem.PropertyDescriptor.SetValue(PropertyGrid.SelectedObjects, orientation);
                        }
                        else
                        {
                            PropertyGrid.SelectedGridItem.PropertyDescriptor.SetValue(PropertyGrid.SelectedObject, orientation);
                        }

                        foreach (CustomPropertyGrid.cPropertyDescriptorWrapper cpdwrap in PropertyGrid.SelectedObjects)
                        {
                            ((Feld)cpdwrap.Unwrap).Invalidate();
                        }
                        reloadObjects();
                    }
                }
                else if (Operators.CompareString(PropertyGrid.SelectedGridItem.Label, GlobalFile.Language.GetString("*DBReport_GWModus"), false) == 0)
                {
                    if (PropertyGrid.SelectedGridItem == null)
                    {
                        return;
                    }
                    if (!PropertyGrid.SelectedGridItem.PropertyDescriptor.IsReadOnly)
                    {
                        // Limit mode cycles Indicate → Fill → Gradient → Indicate; unknown or null
                        // gives Indicate.
                        GWModus mode;
                        if (PropertyGrid.SelectedGridItem.Value != null)
                        {
                            string tmpVal = PropertyGrid.SelectedGridItem.Value.ToString();
                            if (Operators.CompareString(tmpVal, "Indicate", false) == 0)
                            {
                                mode = GWModus.Fill;
                            }
                            else if (Operators.CompareString(tmpVal, "Fill", false) == 0)
                            {
                                mode = GWModus.Gradient;
                            }
                            else if (Operators.CompareString(tmpVal, "Gradient", false) == 0)
                            {
                                mode = GWModus.Indicate;
                            }
                            else
                            {
                                mode = GWModus.Indicate;
                            }
                        }
                        else
                        {
                            mode = GWModus.Indicate;
                        }
                        if (PropertyGrid.SelectedObjects.Length > 1)
                        {
                            // Multieditor
                            PropertyGrid.SelectedGridItem.PropertyDescriptor.SetValue(PropertyGrid.SelectedObjects, mode);
                        }
                        else
                        {
                            PropertyGrid.SelectedGridItem.PropertyDescriptor.SetValue(PropertyGrid.SelectedObject, mode);
                        }

                        foreach (CustomPropertyGrid.cPropertyDescriptorWrapper cpdwrap in PropertyGrid.SelectedObjects)
                        {
                            ((Feld)cpdwrap.Unwrap).Invalidate();
                        }
                        reloadObjects();
                    }
                }
                else if (Operators.CompareString(PropertyGrid.SelectedGridItem.Label, GlobalFile.Language.GetString("*LogViewMenuMode"), false) == 0)
                {
                    if (PropertyGrid.SelectedGridItem == null)
                    {
                        return;
                    }
                    if (!PropertyGrid.SelectedGridItem.PropertyDescriptor.IsReadOnly)
                    {
                        // Menu mode switches between CompactMenu and FullMenu; unknown or null
                        // gives FullMenu.
                        MenuMode mode;
                        if (PropertyGrid.SelectedGridItem.Value != null)
                        {
                            string tmpVal = PropertyGrid.SelectedGridItem.Value.ToString();
                            if (Operators.CompareString(tmpVal, "CompactMenu", false) == 0)
                            {
                                mode = MenuMode.FullMenu;
                            }
                            else if (Operators.CompareString(tmpVal, "FullMenu", false) == 0)
                            {
                                mode = MenuMode.CompactMenu;
                            }
                            else
                            {
                                mode = MenuMode.FullMenu;
                            }
                        }
                        else
                        {
                            mode = MenuMode.FullMenu;
                        }

                        if (PropertyGrid.SelectedObjects.Length > 1)
                        {
                            // Multieditor
                            PropertyGrid.SelectedGridItem.PropertyDescriptor.SetValue(PropertyGrid.SelectedObjects, mode);
                        }
                        else
                        {
                            PropertyGrid.SelectedGridItem.PropertyDescriptor.SetValue(PropertyGrid.SelectedObject, mode);
                        }

                        foreach (CustomPropertyGrid.cPropertyDescriptorWrapper cpdwrap in PropertyGrid.SelectedObjects)
                        {
                            ((Feld)cpdwrap.Unwrap).Invalidate();
                        }
                        reloadObjects();
                    }
                }
                else if (Operators.CompareString(PropertyGrid.SelectedGridItem.Label, GlobalFile.Language.GetString("*LogViewMode"), false) == 0)
                {
                    if (PropertyGrid.SelectedGridItem == null)
                    {
                        return;
                    }
                    if (!PropertyGrid.SelectedGridItem.PropertyDescriptor.IsReadOnly)
                    {
                        // Log mode switches between SysLOG and NotificationLOG; unknown or null
                        // gives SysLOG.
                        LogViewMode mode;
                        if (PropertyGrid.SelectedGridItem.Value != null)
                        {
                            string tmpVal = PropertyGrid.SelectedGridItem.Value.ToString();
                            if (Operators.CompareString(tmpVal, "SysLOG", false) == 0)
                            {
                                mode = LogViewMode.NotificationLOG;
                            }
                            else if (Operators.CompareString(tmpVal, "NotificationLOG", false) == 0)
                            {
                                mode = LogViewMode.SysLOG;
                            }
                            else
                            {
                                mode = LogViewMode.SysLOG;
                            }
                        }
                        else
                        {
                            mode = LogViewMode.SysLOG;
                        }
                        if (PropertyGrid.SelectedObjects.Length > 1)
                        {
                            // Multieditor
                            PropertyGrid.SelectedGridItem.PropertyDescriptor.SetValue(PropertyGrid.SelectedObjects, mode);
                        }
                        else
                        {
                            PropertyGrid.SelectedGridItem.PropertyDescriptor.SetValue(PropertyGrid.SelectedObject, mode);
                        }

                        foreach (CustomPropertyGrid.cPropertyDescriptorWrapper cpdwrap in PropertyGrid.SelectedObjects)
                        {
                            ((Feld)cpdwrap.Unwrap).Invalidate();
                        }
                        reloadObjects();
                    }
                }
                else if (Operators.CompareString(PropertyGrid.SelectedGridItem.Label, GlobalFile.Language.GetString("*FeldGruppierungWriteMode"), false) == 0)
                {
                    // The grouping write mode switches 0 → 1 → 0; any other number becomes 0, and
                    // a null value leaves mode at its initial 0.
                    if (PropertyGrid.SelectedGridItem != null && !PropertyGrid.SelectedGridItem.PropertyDescriptor.IsReadOnly)
                    {
                        int mode = 0;
                        if (PropertyGrid.SelectedGridItem.Value != null)
                        {
                            switch (Conversions.ToInteger(PropertyGrid.SelectedGridItem.Value))
                            {
                                case 0:
                                    {
                                        mode = 1;
                                        break;
                                    }
                                case 1:
                                    {
                                        mode = 0;
                                        break;
                                    }
                                default:
                                    {
                                        mode = 0;
                                        break;
                                    }
                            }
                        }
                        
                        if (PropertyGrid.SelectedObjects.Length > 1)
                        {
                            // Multieditor
                            PropertyGrid.SelectedGridItem.PropertyDescriptor.SetValue(PropertyGrid.SelectedObjects, mode);
                        }
                        else
                        {
                            PropertyGrid.SelectedGridItem.PropertyDescriptor.SetValue(PropertyGrid.SelectedObject, mode);
                        }
                        reloadObjects();
                    }
                }
            }
            catch (Exception ex)
            {
                // Any failure in the branches above, including a missing PropertyDescriptor, is
                // logged and shown to the user.
                GlobalFile.WriteToErrorLog(ex.ToString());
                Interaction.MsgBox(ex.ToString());
            }
        }

        /// <summary>
        /// Translates a descriptor name to the name of the Feld property holding the PVADR, opens
        /// the address dialog preset with the current address and, on OK, writes the chosen address
        /// into that property. For a multi-selection all fields must produce an equal
        /// PVRestrictions for the address type, otherwise the method returns without showing
        /// anything.
        /// </summary>
        private void EditPVName(string pDescriptorName)
        {
            string propName;
            // Descriptor names not listed leave propName empty; no property then matches, so the
            // dialog starts with zeros and OK writes nothing.
            switch (pDescriptorName)
            {
                case "AdressInfo":
                    {
                        propName = "Adresse";
                        break;
                    }
                case "AdressInfoMin":
                    {
                        propName = "MinWertAdresse";
                        break;
                    }
                case "AdressInfoMax":
                    {
                        propName = "MaxWertAdresse";
                        break;
                    }
                case "AdressInfoMinGW":
                    {
                        propName = "MinGWAdresse";
                        break;
                    }
                case "AdressInfoMaxGW":
                    {
                        propName = "MaxGWAdresse";
                        break;
                    }
                case "DarstAdressInfo":
                    {
                        propName = "DarstellungAdresse";
                        break;
                    }
                case "AnzahlMesswerteInfo":
                    {
                        propName = "AnzahlMesswerte";
                        break;
                    }
                case "AdressInfoSymbol":
                    {
                        propName = "Symbol";
                        break;
                    }
                case "AdressInfoSymbolX":
                    {
                        propName = "XPosition";
                        break;
                    }
                case "AdressInfoSymbolY":
                    {
                        propName = "YPosition";
                        break;
                    }
                case "AdressInfoSymbolWidth":
                    {
                        propName = "Breite";
                        break;
                    }
                case "AdressInfoSymbolHeight":
                    {
                        propName = "Höhe";
                        break;
                    }
                default:
                    {
                        propName = string.Empty;
                        break;
                    }
            }

            AdressTyp art;
            // Only "AdressInfo" is treated as the main address; every other descriptor name is a
            // secondary address.
            if (pDescriptorName == "AdressInfo")
            {
                art = AdressTyp.Hauptadresse;
            }
            else
            {
                art = AdressTyp.Nebenadresse;
            }
            // Starts at all zeros so the dialog shows zeros when the property is missing or not a
            // PVADR.
            PVADR nPV = new PVADR(0, 0, 0, 0, 0);
            Feld f = null;
            frmVDFGruppe vFrm = null;

            // The multi-selection path is taken only when more than one object is selected and the
            // first is a wrapper; the first field supplies the reference restrictions and the
            // dialog's preset.
            if (PropertyGrid.SelectedObjects != null && PropertyGrid.SelectedObjects.Length > 1 && PropertyGrid.SelectedObjects[0] is ValvoTra.CustomPropertyGrid.cPropertyDescriptorWrapper)
            {
                f = (Feld)((ValvoTra.CustomPropertyGrid.cPropertyDescriptorWrapper)PropertyGrid.SelectedObjects[0]).Unwrap;
                PVRestrictions pRestrict = new PVRestrictions(f, art);
                foreach (ValvoTra.CustomPropertyGrid.cPropertyDescriptorWrapper cpdwrap in PropertyGrid.SelectedObjects)
                {
                    // Each field's restrictions are compared with the first one's; a mismatch ends
                    // the method before the dialog is created.
                    if (new PVRestrictions((Feld)cpdwrap.Unwrap, art) != pRestrict)
                    {
                        return;
                    }
                }
                vFrm = new frmVDFGruppe(f, art, 1, true);
            }
            else if (PropertyGrid.SelectedObject != null && PropertyGrid.SelectedObject is ValvoTra.CustomPropertyGrid.cPropertyDescriptorWrapper)
            {
                f = (Feld)((ValvoTra.CustomPropertyGrid.cPropertyDescriptorWrapper)PropertyGrid.SelectedObject).Unwrap;
                vFrm = new frmVDFGruppe(f, art, 1, true);
            }
            if (f != null)
            {
                // The property is located by name among the field's type properties; only the
                // first match is used.
                PropertyInfo[] props = Feld.getTypeProperties(f);
                if (props != null)
                {
                    foreach (PropertyInfo prop in props)
                    {
                        if (prop.Name == propName)
                        {
                            // When the property holds no PVADR, the search stops and the preset
                            // stays at zeros.
                            if (!(prop.GetValue(f, null) is PVADR p))
                                break;
                            // Only GR, PV, Offset and BitAnzahl are copied into the preset; the
                            // fifth constructor value stays 0.
                            nPV.GR = p.GR;
                            nPV.PV = p.PV;
                            nPV.Offset = p.Offset;
                            nPV.BitAnzahl = p.BitAnzahl;
                            break;
                        }
                    }
                }
            }
            vFrm.ActualPV = nPV;
            // Nothing is written unless the dialog closes with OK.
            if (vFrm.ShowDialog() == System.Windows.Forms.DialogResult.OK)
            {
                // The same test as before the dialog decides whether every selected field or only
                // the single field is updated.
                if (PropertyGrid.SelectedObjects != null && PropertyGrid.SelectedObjects.Length > 1 && PropertyGrid.SelectedObjects[0] is ValvoTra.CustomPropertyGrid.cPropertyDescriptorWrapper)
                {
                    foreach (ValvoTra.CustomPropertyGrid.cPropertyDescriptorWrapper cpdwrap2 in PropertyGrid.SelectedObjects)
                    {                        
                        Feld field = (Feld)cpdwrap2.Unwrap;
                        if (field != null)
                        {
                            PropertyInfo[] fieldProps = Feld.getTypeProperties(field);
                            if (fieldProps != null)
                            {
                                foreach (PropertyInfo prop in fieldProps)
                                {
                                    if (prop.Name == propName)
                                    {
                                        // Fields whose property does not currently hold a PVADR
                                        // are skipped, and the loop moves on to the next field.
                                        if (!(prop.GetValue(field, null) is PVADR))
                                            break;
                                        PVADR nPV2 = vFrm.ActualPV;
                                        // Each field gets its own new PVADR instance, built from
                                        // the dialog's result with the last argument set to 0,
                                        // and keeps its own BildOffset_Verwenden.
                                        PVADR newADR = new PVADR(nPV2.GR, nPV2.PV, nPV2.Offset, nPV2.BitAnzahl, 0);
                                        // The property is read a second time only to carry its
                                        // BildOffset_Verwenden over into the new address.
                                        newADR.BildOffset_Verwenden = ((PVADR)prop.GetValue(field, null)).BildOffset_Verwenden;
                                        prop.SetValue(field, newADR, null);
                                        break;
                                    }
                                }
                            }
                        }
                    }
                }
                else if (f != null)
                {
                    PropertyInfo[] props = Feld.getTypeProperties(f);
                    if (props != null)
                    {
                        foreach (PropertyInfo prop in props)
                        {
                            if (prop.Name == propName)
                            {
                                if (!(prop.GetValue(f, null) is PVADR))
                                    break;
                                // Single-selection path: the same replacement as for each field of
                                // a multi-selection, applied to the one field.
                                PVADR nPV2 = vFrm.ActualPV;
                                PVADR newADR = new PVADR(nPV2.GR, nPV2.PV, nPV2.Offset, nPV2.BitAnzahl, 0);
                                newADR.BildOffset_Verwenden = ((PVADR)prop.GetValue(f, null)).BildOffset_Verwenden;
                                prop.SetValue(f, newADR, null);
                                break;
                            }
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Keeps two menu check marks in the main form in step with the window: unchecked when the
        /// window is Hidden or in an Unknown state, checked for any docked or floating state. Since
        /// the designer sets HideOnClose, closing the window only hides it, which lands in the
        /// Hidden branch.
        /// </summary>
        private void frmProperties_DockStateChanged(object sender, System.EventArgs e)
        {
            if (this.DockState == WeifenLuo.WinFormsUI.Docking.DockState.Hidden || this.DockState == WeifenLuo.WinFormsUI.Docking.DockState.Unknown)
            {
                GlobalFile.frmMain0.AppearanceFieldPropertiesToolStripMenuItem.Checked = false;
                GlobalFile.frmMain0.FieldPropertiesToolStripMenuItem.Checked = false;
            }
            else
            {
                GlobalFile.frmMain0.AppearanceFieldPropertiesToolStripMenuItem.Checked = true;
                GlobalFile.frmMain0.FieldPropertiesToolStripMenuItem.Checked = true;
            }
        }

        /// <summary>
        /// Saves the window layout under an empty key; the Load handler restores it with the same
        /// key, so both must use the same key.
        /// </summary>
        private void frmProperties_FormClosing(object sender, FormClosingEventArgs e)
        {
            GlobalFile.SaveFormState(this, "");
        }

        private void frmProperties_KeyDown(object sender, KeyEventArgs e)
        {
            if (e.KeyCode == Keys.Return)
            {
            }
        }

        private void frmProperties_KeyPress(object sender, KeyPressEventArgs e)
        {
            if (Operators.CompareString(Conversions.ToString(e.KeyChar), "\r", false) == 0)
            {
            }
        }

        /// <summary>
        /// F1 reaching the form's KeyUp opens the general properties help topic 2200.
        /// </summary>
        private void frmProperties_KeyUp(object sender, KeyEventArgs e)
        {
            if (e.KeyCode == Keys.F1)
                GlobalFile.CallHelp(this, 2200);
        }

        /// <summary>
        /// Refreshes the grid, restores the saved layout and reads the double-click interval that
        /// editonclick compares against.
        /// </summary>
        private void frmProperties_Load(object sender, EventArgs e)
        {
            PropertyGrid.Refresh();

            GlobalFile.LoadFormState(this, "");
            _DblClickTime = SystemInformation.DoubleClickTime;
        }

        //Objekt neu laden, damit grafische Änderungen stattfinden. Insbesondere wichtig im Zusammenhang mit den Get-Funktionen
        public void reloadObjects()
        {
            // Collects the underlying fields of the current selection in grid order; an empty
            // selection yields an empty list.
            global::System.Collections.Generic.List<Feld> fList = new global::System.Collections.Generic.List<Feld>();
            foreach (CustomPropertyGrid.cPropertyDescriptorWrapper cpdWrapper in PropertyGrid.SelectedObjects)
            {
                fList.Add((Feld)cpdWrapper.Unwrap);
            }
            // Fresh wrappers make the grid reread values and rebuild its rows, so changes made
            // through the fields, for example by their getters, become visible.
            global::System.Collections.Generic.List<CustomPropertyGrid.cPropertyDescriptorWrapper> cpdWrapperList = new global::System.Collections.Generic.List<CustomPropertyGrid.cPropertyDescriptorWrapper>();
            foreach (Feld f in fList)
            {
                cpdWrapperList.Add(new CustomPropertyGrid.cPropertyDescriptorWrapper(f));
            }
            // Always assigns SelectedObjects, also for a single field. Unlike SetProperties it
            // leaves _currentGridItem, _maxRounding and the mouse hooks as they are.
            PropertyGrid.SelectedObjects = cpdWrapperList.ToArray();
            // The rebuilt rows carry their numbered category labels again, so they are relabelled
            // once more.
            SortCategories();
        }

        /// <summary>
        /// Returns the translated text for a key without any numeric prefix, so it can be compared
        /// with the labels shown after SortCategories.
        /// </summary>
        private string GetL(string l)
        {
            string r = "";
            r = GlobalFile.Language.GetString(l);
            // InStr is 1-based and returns 0 when there is no slash. Example: for "12/Adresse" the
            // slash is at position 3, so the rightmost 10 - 3 = 7 characters, "Adresse", are kept.
            if (Strings.InStr(1, r, "/", CompareMethod.Binary) != 0)
            {
                r = Strings.Right(r, r.Length - Strings.InStr(1, r, "/", CompareMethod.Binary));
            }
            return r;
        }

        /// <summary>
        /// The grid can rebuild its entries and reset their labels, so the relabelling is repeated
        /// on every invalidation; it changes nothing for categories already relabelled.
        /// </summary>
        private void PropertyGrid_Invalidated(object sender, System.Windows.Forms.InvalidateEventArgs e)
        {
            SortCategories();
        }

        private void PropertyGrid_KeyUp(object sender, KeyEventArgs e)
        {
            // F1 released inside the grid also opens the general help topic 2200.
            if (e.KeyCode == Keys.F1)
                GlobalFile.CallHelp(this, 2200);
        }

        /// <summary>
        /// Puts a property change on the main form's undo stack. A single field uses the old value
        /// carried by the change event, while a multi-selection uses the per-field snapshot in
        /// _oldValues, which is refreshed only when SaveOldValues runs. Nothing is recorded when
        /// the main form is not available, and failures are only logged.
        /// </summary>
        private void PushChangesToUndoStack(string propertyName, object oldValue)
        {
            UndoRedoObject ref_undoObj = null;
            global::System.Collections.Generic.List<ValvoTra.Feld> fList = null;
            object[] oldValues = null;

            try
            {
                if (GlobalFile.frmMain0 != null)
                {
                    fList = new global::System.Collections.Generic.List<ValvoTra.Feld>();
                    // The undo entry covers the underlying fields of all selected wrappers, in
                    // grid order.
                    foreach (CustomPropertyGrid.cPropertyDescriptorWrapper cpdWrapper in PropertyGrid.SelectedObjects)
                    {
                        fList.Add((Feld)cpdWrapper.Unwrap);
                    }

                    // With several fields the old value is the snapshot array, whose order matches
                    // the order in which SaveOldValues read the fields.
                    if (fList.Count > 1)
                    {
                        // jetzt kann auch auf mehrere Fields zugegriffen werden
                        oldValues = _oldValues.ToArray();

                        ref_undoObj = new UndoRedoObject(fList, UndoRedoType.PropertyValueChanged, propertyName, (object)oldValues);
                    }
                    else
                    {
                        ref_undoObj = new UndoRedoObject(fList, UndoRedoType.PropertyValueChanged, propertyName, oldValue);
                    }

                    GlobalFile.frmMain0.PushToUndoStack(ref_undoObj);
                }
            }
            catch (System.Exception ex)
            {
                GlobalFile.WriteToErrorLog(ex.ToString());
            }
            finally
            {
                ref_undoObj = null;
                oldValues = null;
                if (fList != null)
                {
                    fList.Clear();
                    fList = null;
                }
            }
        }

        /// <summary>
        /// Stores the current value of the named property for each field of a multi-selection, so a
        /// later change can be undone per field. It does nothing for a null or empty name or when
        /// at most one object is selected, in which case _oldValues keeps its earlier content.
        /// </summary>
        private void SaveOldValues(string propertyName)
        {
            Feld field = null;
            global::System.Reflection.PropertyInfo prop = null;

            try
            {
                if (propertyName != null && string.Compare(propertyName, string.Empty) != 0)
                {
                    if (PropertyGrid.SelectedObjects != null && PropertyGrid.SelectedObjects.Length > 1)
                    {
                        // The existing list is reused and cleared, so it only ever holds values
                        // for the latest snapshot.
                        if (_oldValues != null)
                        {
                            _oldValues.Clear();
                        }
                        else
                        {
                            _oldValues = new global::System.Collections.Generic.List<object>();
                        }

                        foreach (CustomPropertyGrid.cPropertyDescriptorWrapper cpdWrapper in PropertyGrid.SelectedObjects)
                        {
                            field = (Feld)cpdWrapper.Unwrap;
                            // Fields lacking the property are skipped, so the list can be shorter
                            // than the selection.
                            prop = field.GetTypeProperty(propertyName);
                            if (prop != null)
                            {
                                _oldValues.Add(prop.GetValue(field, null));
                            }
                        }
                    }
                }

            }
            catch (System.Exception ex)
            {
                GlobalFile.WriteToErrorLog(ex.ToString());
            }
            finally
            {
                field = null;
                prop = null;
            }
        }

        /// <summary>
        /// Takes a new snapshot whenever the user moves to another row; category rows have no
        /// PropertyDescriptor and are skipped.
        /// </summary>
        private void PropertyGrid_SelectedGridItemChanged(object sender, System.Windows.Forms.SelectedGridItemChangedEventArgs e)
        {
            if (e.NewSelection != null && e.NewSelection.PropertyDescriptor != null)
            {
                SaveOldValues(e.NewSelection.PropertyDescriptor.Name);
            }
        }

        /// <summary>
        /// Reacts to an edit in the grid in a fixed order: the undo entry is recorded first, then
        /// the picture is flagged for saving as HTML when needed, every field is refreshed, address
        /// edits rebuild the grid, and finally the changed label selects further updates of the
        /// main form, the field explorer or the grid. Errors are logged and shown.
        /// </summary>
        private void PropertyGrid1_PropertyValueChanged(System.Object s, System.Windows.Forms.PropertyValueChangedEventArgs e)
        {
            bool visible;
            try
            {
                //Änderung im Undo-Stack speichern
                PushChangesToUndoStack(e.ChangedItem.PropertyDescriptor.Name, e.OldValue);



                try
                {
                    // Only the first selected field's picture number is checked; any failure in
                    // this test is ignored so the remaining updates still run.
                    if (PropertyGrid.SelectedObjects != null && PropertyGrid.SelectedObjects.Length > 0 && GlobalFile.isHTMLPicture(((Feld)((CustomPropertyGrid.cPropertyDescriptorWrapper)PropertyGrid.SelectedObjects[0]).Unwrap).BildNr))
                    {
                        GlobalFile.glb_saveHTML = true;
                    }
                }
                catch (Exception)
                {
                }

                // notwendig damit Änderungen im Feld sofort sichtbar sind (z.B. Darstellung)
                foreach (CustomPropertyGrid.cPropertyDescriptorWrapper cpdwrap in PropertyGrid.SelectedObjects)
                {
                    ((Feld)cpdwrap.Unwrap).Refresh();
                }

                // The type name is compared case-insensitively with the full name of PVADR; any
                // address change rebuilds the wrappers.
                if (string.Compare(e.ChangedItem.PropertyDescriptor.PropertyType.ToString(), "ValvoTra.PVADR", true) == 0)
                {
                    reloadObjects();
                }



                // The label is the translated text, so each comparison below is against the
                // current language's wording.
                string changedProperty = e.ChangedItem.Label;
                if (Operators.CompareString(changedProperty, GlobalFile.Language.GetString("*FeldXPos"), false) == 0 || Operators.CompareString(changedProperty, GlobalFile.Language.GetString("*FeldYPos"), false) == 0)
                {
                    // After a position change the current field of the current picture is set
                    // again, with false as the second argument.
                    if (GlobalFile.frmMain0.currentPicture != null)
                    {
                        if (GlobalFile.frmMain0.currentPicture.currentField != null)
                            GlobalFile.frmMain0.currentPicture.SetFeld(GlobalFile.frmMain0.currentPicture.currentField.FeldNummer, false);
                    }
                }
                else if (Operators.CompareString(changedProperty, GlobalFile.Language.GetString("*FeldBreite"), false) == 0 || Operators.CompareString(changedProperty, GlobalFile.Language.GetString("*FeldHöhe"), false) == 0)
                {
                    // Width and height changes set the current field again and then rebuild the
                    // grid.
                    if (GlobalFile.frmMain0.currentPicture != null && GlobalFile.frmMain0.currentPicture.currentField != null)
                    {
                        GlobalFile.frmMain0.currentPicture.SetFeld(GlobalFile.frmMain0.currentPicture.currentField.FeldNummer, false);
                    }

                    //Refresh View on selecteted Field; necessary becuase field width and field height can be changed
                    reloadObjects();
                }
                else if (Operators.CompareString(changedProperty, GlobalFile.Language.GetString("*Eingabefeld"), false) == 0)
                {
                    reloadObjects();
                }
                else if (Operators.CompareString(changedProperty, GlobalFile.Language.GetString("*AnzeigeAls"), false) == 0)
                {
                    reloadObjects();
                }
                else if (Operators.CompareString(changedProperty, GlobalFile.Language.GetString("*Dars"), false) == 0)
                {
                    reloadObjects();
                }
                else if (Operators.CompareString(changedProperty, GlobalFile.Language.GetString("*ChartType"), false) == 0)
                {
                    reloadObjects();
                }
                else if (Operators.CompareString(changedProperty, GlobalFile.Language.GetString("*SysFeldModus"), false) == 0)
                {
                    reloadObjects();
                }
                else if (Operators.CompareString(changedProperty, GlobalFile.Language.GetString("*Feldtyp"), false) == 0)
                {
                    reloadObjects();
                }
                else if (Operators.CompareString(changedProperty, GlobalFile.Language.GetString("*Feldname"), false) == 0 || Operators.CompareString(changedProperty, GlobalFile.Language.GetString("*Feldnummer"), false) == 0)
                {
                    //wenn der Feldnamen geändert wird, dann muss der Feldexplorer neu gezeichnet werden
                    if (GlobalFile.frmFeldExplorer0 != null)
                    {
                        int bNr;
                        int fNr;
                        // Picture and field numbers come from the first selected object, otherwise
                        // from SelectedObject; with neither, the method returns and the field
                        // number list below is not updated.
                        if (PropertyGrid.SelectedObjects.Length > 0 && PropertyGrid.SelectedObjects[0] != null)
                        {
                            bNr = ((Feld)((CustomPropertyGrid.cPropertyDescriptorWrapper)PropertyGrid.SelectedObjects[0]).Unwrap).BildNr;
                            fNr = ((Feld)((CustomPropertyGrid.cPropertyDescriptorWrapper)PropertyGrid.SelectedObjects[0]).Unwrap).FeldNummer;
                        }
                        else if (PropertyGrid.SelectedObject != null)
                        {
                            bNr = ((Feld)((CustomPropertyGrid.cPropertyDescriptorWrapper)PropertyGrid.SelectedObject).Unwrap).BildNr;
                            fNr = ((Feld)((CustomPropertyGrid.cPropertyDescriptorWrapper)PropertyGrid.SelectedObject).Unwrap).FeldNummer;
                        }
                        else
                        {
                            return;
                        }

                        // The explorer list is rebuilt from the loaded picture and the edited
                        // field is then selected in it.
                        FrmBild loadedPicture = GlobalFile.frmMain0.getLoadedPicture(bNr);
                        GlobalFile.frmFeldExplorer0.CreateListFromPicture(ref loadedPicture);
                        GlobalFile.frmFeldExplorer0.SetFeld(fNr);
                    }
                    // A new field number is added to the picture's used-number list only if
                    // absent, and the list is kept sorted; for example [1, 3, 7] plus 5 becomes
                    // [1, 3, 5, 7].
                    if (Operators.CompareString(e.ChangedItem.Label, GlobalFile.Language.GetString("*Feldnummer"), false) == 0)
                    {
                        if (GlobalFile.frmMain0.currentPicture != null)
                        {
                            if (!GlobalFile.frmMain0.currentPicture.UsedFieldNumberList.Contains(Conversions.ToInteger(e.ChangedItem.Value)))
                            {
                                GlobalFile.frmMain0.currentPicture.UsedFieldNumberList.Add(Conversions.ToInteger(e.ChangedItem.Value));
                                GlobalFile.frmMain0.currentPicture.UsedFieldNumberList.Sort();
                            }
                        }
                    }
                }
                else if (Operators.CompareString(changedProperty, GlobalFile.Language.GetString("*BildFormatBreite"), false) == 0)
                {
                    // The first field's Parent is treated as the PictureBox; a width larger than
                    // its image's width returns without refreshing it.
                    PictureBox ctrl = (PictureBox)(object)((Feld)((CustomPropertyGrid.cPropertyDescriptorWrapper)PropertyGrid.SelectedObjects[0]).Unwrap).Parent;
                    if (Operators.ConditionalCompareObjectGreater(e.ChangedItem.Value, ctrl.Image.Width, false))
                    {
                        return;
                    }
                    ctrl.Refresh();
                }
                else if (Operators.CompareString(changedProperty, GlobalFile.Language.GetString("*BildFormatHöhe"), false) == 0)
                {
                    // The same check for the height, against the image height.
                    PictureBox ctrl = (PictureBox)(object)((Feld)((CustomPropertyGrid.cPropertyDescriptorWrapper)PropertyGrid.SelectedObjects[0]).Unwrap).Parent;
                    if (Operators.ConditionalCompareObjectGreater(e.ChangedItem.Value, ctrl.Image.Height, false))
                    {
                        return;
                    }
                    ctrl.Refresh();
                }
                else if (Operators.CompareString(changedProperty, GlobalFile.Language.GetString("*Anzeigetyp"), false) == 0)
                {
                    // A display type change sets the current field again, as for position changes.
                    if (GlobalFile.frmMain0.currentPicture != null)
                    {
                        if (GlobalFile.frmMain0.currentPicture.currentField != null)
                            GlobalFile.frmMain0.currentPicture.SetFeld(GlobalFile.frmMain0.currentPicture.currentField.FeldNummer, false);
                    }
                }
                else if (Operators.CompareString(changedProperty, GlobalFile.Language.GetString("*Layer"), false) == 0)
                {
                    // Layer 0 is visible when any layer from index 1 upward is visible; any other
                    // layer follows its own visibility. Example: with four layers where 1 and 2
                    // are hidden and 3 is visible, a layer-0 field stays visible.
                    foreach (CustomPropertyGrid.cPropertyDescriptorWrapper cpdWrap in PropertyGrid.SelectedObjects)
                    {
                        Feld f = (Feld)cpdWrap.Unwrap;
                        if (f.Layer == 0)
                        {
                            visible = false;
                            for (int i = 1; i <= GlobalFile.Layers.Length - 1; i++)
                            {
                                if (GlobalFile.Layers[i].isVisible)
                                {
                                    visible = true;
                                    break;
                                }
                            }
                            f.Visible = visible;
                        }
                        else
                        {
                            f.Visible = GlobalFile.Layers[f.Layer].isVisible;
                            // A field that becomes hidden and is the picture's current field loses
                            // its selection marker and stops being current.
                            if (!f.Visible)
                            {
                                if (GlobalFile.frmMain0.currentPicture != null && GlobalFile.frmMain0.currentPicture.currentField != null)
                                {
                                    if (f == GlobalFile.frmMain0.currentPicture.currentField)
                                    {
                                        GlobalFile.frmMain0.currentPicture.Marker_Visible(false);
                                        GlobalFile.frmMain0.currentPicture.currentField = null;
                                    }
                                }
                            }
                        }
                    }
                    // The field explorer updates its layer display only while it exists and is not
                    // disposed.
                    if (GlobalFile.frmFeldExplorer0 != null && !GlobalFile.frmFeldExplorer0.IsDisposed)
                        GlobalFile.frmFeldExplorer0.UpdateLayers();
                }
                else if (Operators.CompareString(changedProperty, GlobalFile.Language.GetString("*DBReport_DBConnection"), false) == 0 || Operators.CompareString(changedProperty, GlobalFile.Language.GetString("*DBReport_DBName"), false) == 0 || Operators.CompareString(changedProperty, GlobalFile.Language.GetString("*DBReport_Mode"), false) == 0)
                {
                    // Changing the report's database or mode rebuilds the grid, so properties that
                    // depend on it are shown again.
                    reloadObjects();
                }
                else if (Operators.CompareString(changedProperty, GlobalFile.Language.GetString("*GlbName"), false) == 0)
                {
                    //(19.02.2010) Problem 3-0-1-68
                    reloadObjects();
                }
                else if (Operators.CompareString(changedProperty, GlobalFile.Language.GetString("*LogViewDBMode"), false) == 0)
                {
                    // The log database mode also rebuilds the grid.
                    reloadObjects();
                }
            }
            catch (System.Exception ex)
            {
                // Errors from any of the updates above are logged and shown to the user.
                GlobalFile.WriteToErrorLog(ex.ToString());
                Interaction.MsgBox(ex.ToString());
            }
        }

        // Enter als nutzlos deklariert und ausgelichtet
        private void PropertyGrid_KeyPress(System.Object sender, System.Windows.Forms.KeyPressEventArgs e)
        {
            if (Operators.CompareString(Conversions.ToString(e.KeyChar), "\r", false) == 0)
            {
            }
        }

        private void PropertyGrid_KeyDown(object sender, KeyEventArgs e)
        {
            if (e.KeyCode == Keys.Return)
            {
                //An sich sollte in der PropertyGrid bei [Enter] ein Update von F_Feld erzeugt werden,
                //dies passiert erst bei [TAB] oder mit der Maus.
                //Im alten LannetecCenter passiert nach dem Druck auf [Enter] überhaupt nichts.
            }
        }
    }
}
