/*
 * Exposes the print dialog's controls through properties and handles its form events and selection
 * buttons. Each property keeps its control in a backing field. For the range spinners, the buttons
 * and the PrintDocument, the setter also moves the event handlers from the old instance to the new
 * one, so only the object assigned last stays wired. On load the form translates captions,
 * restores saved state, fills Kanal_Stringfield, sets the default picture range from which picture
 * files exist in the project folder, copies that range to the field range, clamps the VDF range
 * and copies channel data from glbProject into ch_type. The select, deselect and invert buttons
 * act on the check boxes that getCheckBoxes collects from grpPrint.
 */
using System;
using System.Diagnostics;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System.Drawing.Printing;
using System.Windows.Forms;

namespace ValvoTra
{
    public partial class frmPrint : System.Windows.Forms.Form
    {
        /// <summary>
        /// Group box whose direct child check boxes form the set that getCheckBoxes returns. A
        /// check box placed outside it, or nested one level deeper, is ignored by the select,
        /// deselect and invert buttons.
        /// </summary>
        internal virtual System.Windows.Forms.GroupBox grpPrint
        {
            [System.Diagnostics.DebuggerNonUserCode()]
            get
            {
                return _grpPrint;
            }

            // DebuggerNonUserCode lets the debugger step over these accessors. The Synchronized
            // option makes each setter lock on the form instance, so assignments made through any
            // synchronized setter of this form run one at a time.
            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _grpPrint = value;
            }
        }

        /// <summary>
        /// Check box properties like this one only store the control and attach no handler, so
        /// changing their state starts no code in this file.
        /// </summary>
        internal virtual System.Windows.Forms.CheckBox chkHTML
        {
            [System.Diagnostics.DebuggerNonUserCode()]
            get
            {
                return _chkHTML;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _chkHTML = value;
            }
        }

        internal virtual System.Windows.Forms.CheckBox chkInfotexte
        {
            [System.Diagnostics.DebuggerNonUserCode()]
            get
            {
                return _chkInfotexte;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _chkInfotexte = value;
            }
        }

        internal virtual System.Windows.Forms.CheckBox chkMeldungen
        {
            [System.Diagnostics.DebuggerNonUserCode()]
            get
            {
                return _chkMeldungen;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _chkMeldungen = value;
            }
        }

        internal virtual System.Windows.Forms.CheckBox chkProtokollierung
        {
            [System.Diagnostics.DebuggerNonUserCode()]
            get
            {
                return _chkProtokollierung;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _chkProtokollierung = value;
            }
        }

        internal virtual System.Windows.Forms.CheckBox chkRezeptur
        {
            [System.Diagnostics.DebuggerNonUserCode()]
            get
            {
                return _chkRezeptur;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _chkRezeptur = value;
            }
        }

        internal virtual System.Windows.Forms.CheckBox chkVDF
        {
            [System.Diagnostics.DebuggerNonUserCode()]
            get
            {
                return _chkVDF;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _chkVDF = value;
            }
        }

        internal virtual System.Windows.Forms.CheckBox chkKanäle
        {
            [System.Diagnostics.DebuggerNonUserCode()]
            get
            {
                return _chkKanäle;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _chkKanäle = value;
            }
        }

        internal virtual System.Windows.Forms.CheckBox chkFeldTexte
        {
            [System.Diagnostics.DebuggerNonUserCode()]
            get
            {
                return _chkFeldTexte;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _chkFeldTexte = value;
            }
        }

        internal virtual System.Windows.Forms.CheckBox chkFeldEigenschaften
        {
            [System.Diagnostics.DebuggerNonUserCode()]
            get
            {
                return _chkFeldEigenschaften;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _chkFeldEigenschaften = value;
            }
        }

        internal virtual System.Windows.Forms.CheckBox chkBild
        {
            [System.Diagnostics.DebuggerNonUserCode()]
            get
            {
                return _chkBild;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _chkBild = value;
            }
        }

        internal virtual System.Windows.Forms.CheckBox chkBildverzeichnis
        {
            [System.Diagnostics.DebuggerNonUserCode()]
            get
            {
                return _chkBildverzeichnis;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _chkBildverzeichnis = value;
            }
        }

        internal virtual System.Windows.Forms.CheckBox chkEigenschaften
        {
            [System.Diagnostics.DebuggerNonUserCode()]
            get
            {
                return _chkEigenschaften;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _chkEigenschaften = value;
            }
        }

        internal virtual System.Windows.Forms.CheckBox chkVerwendet
        {
            [System.Diagnostics.DebuggerNonUserCode()]
            get
            {
                return _chkVerwendet;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _chkVerwendet = value;
            }
        }

        /// <summary>
        /// Upper VDF bound. frmPrint_Load keeps it at or above nudVDFVon, and btnSelectAll_Click
        /// sets it to 255.
        /// </summary>
        internal virtual System.Windows.Forms.NumericUpDown nudVDFBis
        {
            [System.Diagnostics.DebuggerNonUserCode()]
            get
            {
                return _nudVDFBis;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                // New delegates are built on every set. The -= below still removes the earlier
                // handler because delegates to the same method on the same instance compare equal.
                var EventHandler = new System.EventHandler(nudVDFBis_ValueChanged);
                var MouseEventHandler = new System.Windows.Forms.MouseEventHandler(nudVDFBis_MouseUp);
                // Skipped on the first assignment, when no spinner has been stored yet, so only a
                // replaced spinner loses its handlers.
                if (_nudVDFBis is object)
                {
                    _nudVDFBis.ValueChanged -= EventHandler;
                    _nudVDFBis.MouseUp -= MouseEventHandler;
                }

                // Assigning null leaves the form with no spinner and attaches nothing, so the old
                // spinner no longer raises either handler.
                _nudVDFBis = value;
                if (_nudVDFBis is object)
                {
                    // ValueChanged also fires for assignments made in code, such as those in
                    // frmPrint_Load and btnSelectAll_Click, not only for edits made by the user.
                    _nudVDFBis.ValueChanged += EventHandler;
                    _nudVDFBis.MouseUp += MouseEventHandler;
                }
            }
        }

        internal virtual System.Windows.Forms.Label lblVDFBis
        {
            [System.Diagnostics.DebuggerNonUserCode()]
            get
            {
                return _lblVDFBis;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _lblVDFBis = value;
            }
        }

        /// <summary>
        /// Lower VDF bound. It is clamped to at least 0 on load and reset to 0 by
        /// btnSelectAll_Click.
        /// </summary>
        internal virtual System.Windows.Forms.NumericUpDown nudVDFVon
        {
            [System.Diagnostics.DebuggerNonUserCode()]
            get
            {
                return _nudVDFVon;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                // Same handler swap as for nudVDFBis, here for the lower VDF bound's ValueChanged
                // and MouseUp handlers.
                var EventHandler = new System.EventHandler(nudVDFVon_ValueChanged);
                var MouseEventHandler = new System.Windows.Forms.MouseEventHandler(nudVDFVon_MouseUp);
                if (_nudVDFVon is object)
                {
                    _nudVDFVon.ValueChanged -= EventHandler;
                    _nudVDFVon.MouseUp -= MouseEventHandler;
                }

                _nudVDFVon = value;
                if (_nudVDFVon is object)
                {
                    _nudVDFVon.ValueChanged += EventHandler;
                    _nudVDFVon.MouseUp += MouseEventHandler;
                }
            }
        }

        internal virtual System.Windows.Forms.Label lblVDFVon
        {
            [System.Diagnostics.DebuggerNonUserCode()]
            get
            {
                return _lblVDFVon;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _lblVDFVon = value;
            }
        }

        /// <summary>
        /// Excluded by name in getCheckBoxes, so select all, deselect all and invert never change
        /// this box.
        /// </summary>
        internal virtual System.Windows.Forms.CheckBox chkPV
        {
            [System.Diagnostics.DebuggerNonUserCode()]
            get
            {
                return _chkPV;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _chkPV = value;
            }
        }

        /// <summary>
        /// Also excluded by name in getCheckBoxes. Only direct user clicks change its state.
        /// </summary>
        internal virtual System.Windows.Forms.CheckBox chkFeldNr
        {
            [System.Diagnostics.DebuggerNonUserCode()]
            get
            {
                return _chkFeldNr;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _chkFeldNr = value;
            }
        }

        /// <summary>
        /// Upper field bound. On load it takes the value of nudBildBis after that value has been
        /// clamped.
        /// </summary>
        internal virtual System.Windows.Forms.NumericUpDown nudFeldBis
        {
            [System.Diagnostics.DebuggerNonUserCode()]
            get
            {
                return _nudFeldBis;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                var EventHandler = new System.EventHandler(nudFeldBis_ValueChanged);
                var MouseEventHandler = new System.Windows.Forms.MouseEventHandler(nudFeldBis_MouseUp);
                if (_nudFeldBis is object)
                {
                    _nudFeldBis.ValueChanged -= EventHandler;
                    _nudFeldBis.MouseUp -= MouseEventHandler;
                }

                _nudFeldBis = value;
                if (_nudFeldBis is object)
                {
                    _nudFeldBis.ValueChanged += EventHandler;
                    _nudFeldBis.MouseUp += MouseEventHandler;
                }
            }
        }

        /// <summary>
        /// Upper picture bound. On load it is set from the highest picture index that has a name
        /// and an image file, and select all sets it to 9999.
        /// </summary>
        internal virtual System.Windows.Forms.NumericUpDown nudBildBis
        {
            [System.Diagnostics.DebuggerNonUserCode()]
            get
            {
                return _nudBildBis;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                var EventHandler = new System.EventHandler(nudBildBis_ValueChanged);
                var MouseEventHandler = new System.Windows.Forms.MouseEventHandler(nudBildBis_MouseUp);
                if (_nudBildBis is object)
                {
                    _nudBildBis.ValueChanged -= EventHandler;
                    _nudBildBis.MouseUp -= MouseEventHandler;
                }

                _nudBildBis = value;
                if (_nudBildBis is object)
                {
                    _nudBildBis.ValueChanged += EventHandler;
                    _nudBildBis.MouseUp += MouseEventHandler;
                }
            }
        }

        internal virtual System.Windows.Forms.Label lblFeldBis
        {
            [System.Diagnostics.DebuggerNonUserCode()]
            get
            {
                return _lblFeldBis;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _lblFeldBis = value;
            }
        }

        internal virtual System.Windows.Forms.Label lblBildBis
        {
            [System.Diagnostics.DebuggerNonUserCode()]
            get
            {
                return _lblBildBis;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _lblBildBis = value;
            }
        }

        /// <summary>
        /// Lower field bound. It is copied from nudBildVon on load and set to 1 by select all.
        /// </summary>
        internal virtual System.Windows.Forms.NumericUpDown nudFeldVon
        {
            [System.Diagnostics.DebuggerNonUserCode()]
            get
            {
                return _nudFeldVon;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                var EventHandler = new System.EventHandler(nudFeldVon_ValueChanged);
                var MouseEventHandler = new System.Windows.Forms.MouseEventHandler(nudFeldVon_MouseUp);
                if (_nudFeldVon is object)
                {
                    _nudFeldVon.ValueChanged -= EventHandler;
                    _nudFeldVon.MouseUp -= MouseEventHandler;
                }

                _nudFeldVon = value;
                if (_nudFeldVon is object)
                {
                    _nudFeldVon.ValueChanged += EventHandler;
                    _nudFeldVon.MouseUp += MouseEventHandler;
                }
            }
        }

        /// <summary>
        /// Lower picture bound. On load it is set from the lowest qualifying picture index and then
        /// raised to at least 1.
        /// </summary>
        internal virtual System.Windows.Forms.NumericUpDown nudBildVon
        {
            [System.Diagnostics.DebuggerNonUserCode()]
            get
            {
                return _nudBildVon;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                var EventHandler = new System.EventHandler(nudBildVon_ValueChanged);
                var MouseEventHandler = new System.Windows.Forms.MouseEventHandler(nudBildVon_MouseUp);
                if (_nudBildVon is object)
                {
                    _nudBildVon.ValueChanged -= EventHandler;
                    _nudBildVon.MouseUp -= MouseEventHandler;
                }

                _nudBildVon = value;
                if (_nudBildVon is object)
                {
                    _nudBildVon.ValueChanged += EventHandler;
                    _nudBildVon.MouseUp += MouseEventHandler;
                }
            }
        }

        internal virtual System.Windows.Forms.Label lblFeldVon
        {
            [System.Diagnostics.DebuggerNonUserCode()]
            get
            {
                return _lblFeldVon;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _lblFeldVon = value;
            }
        }

        internal virtual System.Windows.Forms.Label lblBildVon
        {
            [System.Diagnostics.DebuggerNonUserCode()]
            get
            {
                return _lblBildVon;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _lblBildVon = value;
            }
        }

        /// <summary>
        /// Its Click handler checks every box from getCheckBoxes and also resets all three ranges,
        /// unlike the deselect and invert buttons.
        /// </summary>
        internal virtual System.Windows.Forms.Button btnSelectAll
        {
            [System.Diagnostics.DebuggerNonUserCode()]
            get
            {
                return _btnSelectAll;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                var EventHandler = new System.EventHandler(btnSelectAll_Click);
                if (_btnSelectAll is object)
                {
                    _btnSelectAll.Click -= EventHandler;
                }

                _btnSelectAll = value;
                if (_btnSelectAll is object)
                {
                    _btnSelectAll.Click += EventHandler;
                }
            }
        }

        /// <summary>
        /// Its Click handler flips each box from getCheckBoxes and leaves the range spinners
        /// untouched.
        /// </summary>
        internal virtual System.Windows.Forms.Button btnInvertSelection
        {
            [System.Diagnostics.DebuggerNonUserCode()]
            get
            {
                return _btnInvertSelection;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                var EventHandler = new System.EventHandler(btnInvertSelection_Click);
                if (_btnInvertSelection is object)
                {
                    _btnInvertSelection.Click -= EventHandler;
                }

                _btnInvertSelection = value;
                if (_btnInvertSelection is object)
                {
                    _btnInvertSelection.Click += EventHandler;
                }
            }
        }

        /// <summary>
        /// Its Click handler clears each box from getCheckBoxes and leaves the range spinners
        /// untouched.
        /// </summary>
        internal virtual System.Windows.Forms.Button btnDeselectAll
        {
            [System.Diagnostics.DebuggerNonUserCode()]
            get
            {
                return _btnDeselectAll;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                var EventHandler = new System.EventHandler(btnDeselectAll_Click);
                if (_btnDeselectAll is object)
                {
                    _btnDeselectAll.Click -= EventHandler;
                }

                _btnDeselectAll = value;
                if (_btnDeselectAll is object)
                {
                    _btnDeselectAll.Click += EventHandler;
                }
            }
        }

        /// <summary>
        /// Its Click handler closes the form, just as pressing Escape does in frmPrint_KeyUp.
        /// </summary>
        internal virtual System.Windows.Forms.Button btnClose
        {
            [System.Diagnostics.DebuggerNonUserCode()]
            get
            {
                return _btnClose;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                var EventHandler = new System.EventHandler(btnClose_Click);
                if (_btnClose is object)
                {
                    _btnClose.Click -= EventHandler;
                }

                _btnClose = value;
                if (_btnClose is object)
                {
                    _btnClose.Click += EventHandler;
                }
            }
        }

        internal virtual System.Windows.Forms.Button btnHelp
        {
            [System.Diagnostics.DebuggerNonUserCode()]
            get
            {
                return _btnHelp;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                var EventHandler = new System.EventHandler(btnHelp_Click);
                if (_btnHelp is object)
                {
                    _btnHelp.Click -= EventHandler;
                }

                _btnHelp = value;
                if (_btnHelp is object)
                {
                    _btnHelp.Click += EventHandler;
                }
            }
        }

        internal virtual System.Windows.Forms.Button btnPrinterSettings
        {
            [System.Diagnostics.DebuggerNonUserCode()]
            get
            {
                return _btnPrinterSettings;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                var EventHandler = new System.EventHandler(btnPrinterSettings_Click);
                if (_btnPrinterSettings is object)
                {
                    _btnPrinterSettings.Click -= EventHandler;
                }

                _btnPrinterSettings = value;
                if (_btnPrinterSettings is object)
                {
                    _btnPrinterSettings.Click += EventHandler;
                }
            }
        }

        internal virtual System.Windows.Forms.Button btnPrint
        {
            [System.Diagnostics.DebuggerNonUserCode()]
            get
            {
                return _btnPrint;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                var EventHandler = new System.EventHandler(btnPrint_Click);
                if (_btnPrint is object)
                {
                    _btnPrint.Click -= EventHandler;
                }

                _btnPrint = value;
                if (_btnPrint is object)
                {
                    _btnPrint.Click += EventHandler;
                }
            }
        }

        /// <summary>
        /// The PrintDocument whose BeginPrint, PrintPage and EndPrint events this form handles.
        /// Reassigning it moves all three handlers, so the earlier document stops reaching this
        /// form's handlers.
        /// </summary>
        internal virtual System.Drawing.Printing.PrintDocument Document
        {
            [System.Diagnostics.DebuggerNonUserCode()]
            get
            {
                return _Document;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                // One delegate per event, so the same three method bindings can be removed from
                // the old document and added to the new one.
                var PrintPageEventHandler = new System.Drawing.Printing.PrintPageEventHandler(Document_PrintPage);
                var PrintEventHandler = new System.Drawing.Printing.PrintEventHandler(Document_EndPrint);
                var PrintEventHandler1 = new System.Drawing.Printing.PrintEventHandler(Document_BeginPrint);
                // When there is no earlier document, nothing is detached. A null value afterwards
                // leaves no document wired.
                if (_Document is object)
                {
                    _Document.PrintPage -= PrintPageEventHandler;
                    _Document.EndPrint -= PrintEventHandler;
                    _Document.BeginPrint -= PrintEventHandler1;
                }

                _Document = value;
                if (_Document is object)
                {
                    _Document.PrintPage += PrintPageEventHandler;
                    _Document.EndPrint += PrintEventHandler;
                    _Document.BeginPrint += PrintEventHandler1;
                }
            }
        }

        /// <summary>
        /// Only stored. This setter attaches no handler and does not link the dialog to Document.
        /// </summary>
        internal virtual System.Windows.Forms.PrintPreviewDialog PrintPreviewDialog1
        {
            [System.Diagnostics.DebuggerNonUserCode()]
            get
            {
                return _PrintPreviewDialog1;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _PrintPreviewDialog1 = value;
            }
        }

        internal virtual System.Windows.Forms.CheckBox chkScript
        {
            [System.Diagnostics.DebuggerNonUserCode()]
            get
            {
                return _chkScript;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _chkScript = value;
            }
        }

        internal virtual System.Windows.Forms.CheckBox chkNamelist
        {
            [System.Diagnostics.DebuggerNonUserCode()]
            get
            {
                return _chkNamelist;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _chkNamelist = value;
            }
        }

        internal virtual System.Windows.Forms.CheckBox chkNamelistSorted
        {
            [System.Diagnostics.DebuggerNonUserCode()]
            get
            {
                return _chkNamelistSorted;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _chkNamelistSorted = value;
            }
        }

        internal virtual System.Windows.Forms.CheckBox chkSymbole
        {
            [System.Diagnostics.DebuggerNonUserCode()]
            get
            {
                return _chkSymbole;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _chkSymbole = value;
            }
        }

        internal virtual System.Windows.Forms.CheckBox chkInhaltsverzeichnis
        {
            [System.Diagnostics.DebuggerNonUserCode()]
            get
            {
                return _chkInhaltsverzeichnis;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _chkInhaltsverzeichnis = value;
            }
        }

        internal virtual System.Windows.Forms.CheckBox chkSeitenNummerierung
        {
            [System.Diagnostics.DebuggerNonUserCode()]
            get
            {
                return _chkSeitenNummerierung;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _chkSeitenNummerierung = value;
            }
        }

        internal virtual System.Windows.Forms.CheckBox chkFB
        {
            [System.Diagnostics.DebuggerNonUserCode()]
            get
            {
                return _chkFB;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _chkFB = value;
            }
        }

        internal virtual System.Windows.Forms.CheckBox chkStruktur
        {
            [System.Diagnostics.DebuggerNonUserCode()]
            get
            {
                return _chkStruktur;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _chkStruktur = value;
            }
        }

        /// <summary>
        /// Saves the form's state through GlobalFile.SaveFormState with an empty second argument.
        /// frmPrint_Load passes the same empty argument to LoadFormState, so both calls use the
        /// same key.
        /// </summary>
        private void frmPrint_FormClosing(object sender, System.Windows.Forms.FormClosingEventArgs e)
        {
            GlobalFile.SaveFormState(this, "");
        }

        /// <summary>
        /// Passes this form and the fixed number 1270 to GlobalFile.CallHelp. The HelpEventArgs is
        /// not marked as handled here.
        /// </summary>
        private void frmPrint_HelpRequested(object sender, System.Windows.Forms.HelpEventArgs hlpevent)
        {
            GlobalFile.CallHelp(this, 1270);
        }

        /// <summary>
        /// Acts only on Escape; every other key passes through without effect.
        /// </summary>
        private void frmPrint_KeyUp(object sender, System.Windows.Forms.KeyEventArgs e)
        {
            if (e.KeyCode == System.Windows.Forms.Keys.Escape)
            {
                Close();
            }
        }

        /// <summary>
        /// Prepares the dialog each time it loads. The steps run in this order: translate captions,
        /// restore state, force the size, build the channel string table, derive and clamp the
        /// picture, field and VDF ranges, then copy channel data into ch_type. Every spinner value
        /// set here raises that spinner's ValueChanged handler.
        /// </summary>
        private void frmPrint_Load(object sender, EventArgs e)
        {
            // Translates captions two levels deep, covering top-level controls and their direct
            // children such as the boxes in grpPrint. Controls nested further keep their designer
            // text. Each current Text is used as the key passed to GlobalFile.Language.GetString.
            foreach (Control Control1 in Controls)
            {
                Control1.Text = GlobalFile.Language.GetString(Control1.Text);
                foreach (Control Control2 in Control1.Controls)
                    Control2.Text = GlobalFile.Language.GetString(Control2.Text);
            }
            // Restores saved state after translation. The fixed size set on the next line replaces
            // any size the restore applied, so the dialog opens at 690 by 480.
            GlobalFile.LoadFormState(this, "");
            Size = new System.Drawing.Size(690, 480);
            {
                // CopyArray returns a new 256-element array with the existing entries copied into
                // it, so Kanal_Stringfield covers indexes 0 to 255 afterwards.
                Kanal_Stringfield = (string[])Microsoft.VisualBasic.CompilerServices.Utils.CopyArray(Kanal_Stringfield, new string[256]);
                // Entries from MaxDruckSchritte to 255 receive their own index as text. With
                // MaxDruckSchritte 200, index 200 gets "200" and index 255 gets "255", while lower
                // entries keep their copied values. The do-while runs once before its test, so
                // MaxDruckSchritte must lie between 0 and 255.
                int I = MaxDruckSchritte;
                do
                {
                    Kanal_Stringfield[I] = I.ToString();
                    I = I + 1;
                } while (I <= 255);
            }
            // Scans picture indexes from 9998 down to 0 and stops at the first one with a
            // non-blank name and a matching image file. The upper bound becomes that index plus
            // one, which is the number used in the file name.
            int I1 = 9998;
            do
            {
                // Trim() check: some names in the file consist of blank spaces only
                if (GlobalFile.glbProject.BildNamen[I1] is object && GlobalFile.glbProject.BildNamen[I1].Trim() != "")
                {
                    {
                        var withBlock1 = GlobalFile.glbProject;
                        string Path = withBlock1.Path;
                        // Adds a trailing backslash if the path lacks one, so a path ending in
                        // Proj becomes Proj\ before the file name is appended.
                        if (!Path.EndsWith(@"\"))
                            Path = Path + @"\";
                        // The "000" format pads the number to at least three digits: index 4 gives
                        // Bild_005.bmp or Bild_005.png, and index 999 gives Bild_1000. The
                        // non-short-circuit | tests both files every time, and either one is
                        // enough.
                        if (System.IO.File.Exists(Path + @"Bild_" + Strings.Format(I1 + 1, "000") + ".bmp") | System.IO.File.Exists(Path + @"Bild_" + Strings.Format(I1 + 1, "000") + ".png"))
                        {
                            // Setting Value raises nudBildBis_ValueChanged. A value outside the
                            // spinner's Minimum and Maximum throws ArgumentOutOfRangeException.
                            nudBildBis.Value = I1 + 1;
                            break;
                        }
                    }
                }
                // If no index qualifies, the loop ends after index 0 and nudBildBis keeps its
                // current value.
                I1 = I1 - 1;
            }
            while (I1 >= 0);
            // Scans upward from index 0 with the same name and file test. Unlike the downward
            // scan, it stores the index itself, not index plus one. If the first match is index 0
            // (Bild_001), nudBildVon becomes 0 and the clamp below raises it to 1.
            int I2 = 0;
            do
            {
                // Trim() check: some names in the file consist of blank spaces only
                if (GlobalFile.glbProject.BildNamen[I2] is object && GlobalFile.glbProject.BildNamen[I2].Trim() != "")
                {
                    {
                        var withBlock2 = GlobalFile.glbProject;
                        string Path = withBlock2.Path;
                        if (!Path.EndsWith(@"\"))
                            Path = Path + @"\";
                        if (System.IO.File.Exists(Path + @"Bild_" + Strings.Format(I2 + 1, "000") + ".bmp") | System.IO.File.Exists(Path + @"Bild_" + Strings.Format(I2 + 1, "000") + ".png"))
                        {
                            nudBildVon.Value = I2;
                            break;
                        }
                    }
                }
                I2 = I2 + 1;
            }
            while (I2 <= 9998);
            // Keeps the picture range ordered: the lower bound is at least 1 and the upper bound
            // is not below it. For example, Von 5 and Bis 3 become Von 5 and Bis 5.
            if (nudBildVon.Value < 1m)
                nudBildVon.Value = 1m;
            if (nudBildBis.Value < nudBildVon.Value)
                nudBildBis.Value = nudBildVon.Value;
            // The field range starts as a copy of the clamped picture range, so both ranges begin
            // equal.
            nudFeldVon.Value = nudBildVon.Value;
            nudFeldBis.Value = nudBildBis.Value;
            // The VDF bounds get the same ordering clamp, with 0 as the floor instead of 1.
            if (nudVDFVon.Value < 0m)
                nudVDFVon.Value = 0m;
            if (nudVDFBis.Value < nudVDFVon.Value)
                nudVDFBis.Value = nudVDFVon.Value;
            // A new PropertyGrid replaces any earlier one on every load. It is not added to
            // Controls here.
            pgrid = new PropertyGrid();

            // ch_type.Initialize() runs before the copy. The loop then fills only channel indexes
            // 0 to GetChannelCount() - 1, and a count of 0 skips the body entirely.
            ch_type.Initialize();
            int I3;
            {
                int loopTo = GlobalFile.GetChannelCount() - 1;
                I3 = 0;
                while (I3 <= loopTo)
                {
                    {
                        // For each channel, copies 20 Kanal entries (indexes 0 to 19), then
                        // RemoteName, RemotePort, RemoteZusatz and the alias from glbProject into
                        // ch_type.
                        int J = 0;
                        {
                            var withBlock6 = GlobalFile.glbProject;
                            do
                            {
                                ch_type.Kanal[I3, J] = withBlock6.Kanal[I3, J];
                                J = J + 1;
                            } while (J <= 19);
                            ch_type.RemoteName[I3] = withBlock6.RemoteName[I3];
                            ch_type.RemotePort[I3] = withBlock6.RemotePort[I3];
                            ch_type.RemoteZusatz[I3] = withBlock6.RemoteZusatz[I3];
                            // The source member is Channel_Alias_Names and the target is
                            // Channel_Alias_Name; both are indexed by channel.
                            ch_type.Channel_Alias_Name[I3] = withBlock6.Channel_Alias_Names[I3];
                        }
                    }

                    I3 = I3 + 1;
                }
            }
        }

        /// <summary>
        /// Closes the form, with the same effect as pressing Escape.
        /// </summary>
        private void btnClose_Click(object sender, EventArgs e)
        {
            Close();
        }

        /// <summary>
        /// Checks every box from getCheckBoxes and opens each range to its widest span: pictures
        /// and fields 1 to 9999, VDF 0 to 255. Each Value assignment raises that spinner's
        /// ValueChanged handler. A value beyond a spinner's Maximum throws
        /// ArgumentOutOfRangeException.
        /// </summary>
        private void btnSelectAll_Click(object sender, EventArgs e)
        {
            foreach (CheckBox Box in getCheckBoxes())
                Box.Checked = true;
            nudBildVon.Value = 1m;
            // The long literal 9999 converts implicitly to decimal for Value.
            nudBildBis.Value = 9999L;
            nudFeldVon.Value = 1m;
            nudFeldBis.Value = 9999L;
            nudVDFVon.Value = 0m;
            nudVDFBis.Value = 255L;
        }

        /// <summary>
        /// Returns a VB Collection of the direct children of grpPrint whose runtime type is exactly
        /// CheckBox, leaving out chkFeldNr, chkPV and chkFarbe. Boxes are added in the order of
        /// grpPrint.Controls. The select, deselect and invert handlers all rely on this list.
        /// </summary>
        private Microsoft.VisualBasic.Collection getCheckBoxes()
        {
            var lReturn = new Microsoft.VisualBasic.Collection();
            foreach (Control GroupControl in grpPrint.Controls)
            {
                // GetType().ToString() yields the exact type name, so a control derived from
                // CheckBox does not match. The name tests are case-sensitive because textCompare
                // is false. Since && binds looser than &, the name tests run only for controls
                // that pass the type test. A listed name that no child carries excludes nothing.
                if (Operators.CompareString(GroupControl.GetType().ToString(), "System.Windows.Forms.CheckBox", false) == 0 && !(Operators.CompareString(GroupControl.Name, "chkFeldNr", false) == 0) & !(Operators.CompareString(GroupControl.Name, "chkPV", false) == 0) & !(Operators.CompareString(GroupControl.Name, "chkFarbe", false) == 0))
                    lReturn.Add(GroupControl, null, null, null);
            }
            return lReturn;
        }

        /// <summary>
        /// Unchecks the same set that select all checks. Unlike select all, it leaves the range
        /// spinners as they are.
        /// </summary>
        private void btnDeselectAll_Click(object sender, EventArgs e)
        {
            foreach (CheckBox Box in getCheckBoxes())
                Box.Checked = false;
        }

        /// <summary>
        /// Flips each box in the set. Boxes that are checked, checked and unchecked become
        /// unchecked, unchecked and checked. chkFeldNr and chkPV are not in the set and keep their
        /// state.
        /// </summary>
        private void btnInvertSelection_Click(object sender, EventArgs e)
        {
            foreach (CheckBox Box in getCheckBoxes())
            {
                if (Box.Checked)
                {
                    Box.Checked = false;
                }
                else
                {
                    Box.Checked = true;
                }
            }
        }
    }
}
