namespace ValvoTra {
    public partial class frmOption_MeldeSystem : System.Windows.Forms.Form
    {
        private System.Windows.Forms.ColorDialog _ColorDialog;
        private System.Windows.Forms.Label _Label1;
        private System.Windows.Forms.Label _Label10;
        private System.Windows.Forms.Label _Label11;
        private System.Windows.Forms.Label _Label12;
        private System.Windows.Forms.Label _Label13;
        private System.Windows.Forms.Label _Label14;
        private System.Windows.Forms.Label _Label15;
        private System.Windows.Forms.Label _Label16;
        private System.Windows.Forms.Label _Label17;
        private System.Windows.Forms.Label _Label18;
        private System.Windows.Forms.Label _Label19;
        private System.Windows.Forms.Label _Label2;
        private System.Windows.Forms.Label _Label20;
        private System.Windows.Forms.Label _Label21;
        private System.Windows.Forms.Label _Label22;
        private System.Windows.Forms.Label _Label23;
        private System.Windows.Forms.Label _Label24;
        private System.Windows.Forms.Label _Label25;
        private System.Windows.Forms.Label _Label26;
        private System.Windows.Forms.Label _Label27;
        private System.Windows.Forms.Label _Label28;
        private System.Windows.Forms.Label _Label29;
        private System.Windows.Forms.Label _Label3;
        private System.Windows.Forms.Label _Label30;
        private System.Windows.Forms.Label _Label31;
        private System.Windows.Forms.Label _Label32;
        private System.Windows.Forms.Label _Label33;
        private System.Windows.Forms.Label _Label34;
        private System.Windows.Forms.Label _Label35;
        private System.Windows.Forms.Label _Label36;
        private System.Windows.Forms.Label _Label37;
        private System.Windows.Forms.Label _Label38;
        private System.Windows.Forms.Label _Label39;
        private System.Windows.Forms.Label _Label4;
        private System.Windows.Forms.Label _Label40;
        private System.Windows.Forms.Label _Label41;
        private System.Windows.Forms.Label _Label42;
        private System.Windows.Forms.Label _Label43;
        private System.Windows.Forms.Label _Label44;
        private System.Windows.Forms.Label _Label45;
        private System.Windows.Forms.Label _Label46;
        private System.Windows.Forms.Label _Label5;
        private System.Windows.Forms.Label _Label6;
        private System.Windows.Forms.Label _Label7;
        private System.Windows.Forms.Panel _Panel1;
        private System.Windows.Forms.Button _btnArchiv;
        private System.Windows.Forms.Button _btnCancel;
        private System.Windows.Forms.Button _btnOK;
        private System.Windows.Forms.GroupBox _grpMeld;
        private System.Windows.Forms.Label _lblAkMeldung;
        private System.Windows.Forms.Label _lblArchivOrdner;
        private System.Windows.Forms.Label _lblBildMeldung;
        private System.Windows.Forms.TabPage _tabPage1To4;
        private System.Windows.Forms.TabPage _tabPage5To8;
        private System.Windows.Forms.TabPage _tabPage9To12;

        internal virtual System.Windows.Forms.Button btnOK
        {
            get
            {
                return this._btnOK;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                System.EventHandler OK_EventHandler = this.btnOK_Click;
                if ((this._btnOK != null))
                {
                    this._btnOK.Click -= OK_EventHandler;
                }

                this._btnOK = value;
                if ((this._btnOK != null))
                {
                    this._btnOK.Click += OK_EventHandler;
                }
            }
        }

        internal virtual System.Windows.Forms.Button btnCancel
        {
            get
            {
                return this._btnCancel;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                System.EventHandler CancelEventHandler = this.btnCancel_Click;
                if ((this._btnCancel != null))
                {
                    this._btnCancel.Click -= CancelEventHandler;
                }

                this._btnCancel = value;
                if ((this._btnCancel != null))
                {
                    this._btnCancel.Click += CancelEventHandler;
                }
            }
        }

        internal virtual System.Windows.Forms.FolderBrowserDialog fbdMeldeOrdner
        {
            get
            {
                return this._fbdMeldeOrdner;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                this._fbdMeldeOrdner = value;
            }
        }

        internal virtual System.Windows.Forms.ColorDialog ColorDialog
        {
            get
            {
                return this._ColorDialog;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                this._ColorDialog = value;
            }
        }

        internal virtual System.Windows.Forms.FolderBrowserDialog fbdArchivOrdner
        {
            get
            {
                return this._fbdArchivOrdner;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                this._fbdArchivOrdner = value;
            }
        }

        internal virtual System.Windows.Forms.Panel Panel1
        {
            get
            {
                return this._Panel1;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                this._Panel1 = value;
            }
        }

        internal virtual System.Windows.Forms.GroupBox grpMeld
        {
            get
            {
                return this._grpMeld;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                this._grpMeld = value;
            }
        }

        internal virtual System.Windows.Forms.Label lblArchivOrdner
        {
            get
            {
                return this._lblArchivOrdner;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                this._lblArchivOrdner = value;
            }
        }

        internal virtual System.Windows.Forms.TextBox txtArchivOrdner
        {
            get
            {
                return this._txtArchivOrdner;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                this._txtArchivOrdner = value;
            }
        }

        internal virtual System.Windows.Forms.Button btnArchiv
        {
            get
            {
                return this._btnArchiv;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                System.EventHandler btnArchiv_Click_EventHandler = this.btnArchiv_Click;
                if ((this._btnArchiv != null))
                {
                    this._btnArchiv.Click -= btnArchiv_Click_EventHandler;
                }

                this._btnArchiv = value;
                if ((this._btnArchiv != null))
                {
                    this._btnArchiv.Click += btnArchiv_Click_EventHandler;
                }
            }
        }

        internal virtual System.Windows.Forms.Label lblBildMeldung
        {
            get
            {
                return this._lblBildMeldung;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                this._lblBildMeldung = value;
            }
        }

        internal virtual System.Windows.Forms.Label lblAkMeldung
        {
            get
            {
                return this._lblAkMeldung;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                this._lblAkMeldung = value;
            }
        }

        internal virtual System.Windows.Forms.CheckBox chkBildMeldung
        {
            get
            {
                return this._chkBildMeldung;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                this._chkBildMeldung = value;
            }
        }

        internal virtual System.Windows.Forms.CheckBox chkAkMeldung
        {
            get
            {
                return this._chkAkMeldung;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                this._chkAkMeldung = value;
            }
        }

        internal virtual System.Windows.Forms.TextBox txtBildMeldung
        {
            get
            {
                return this._txtBildMeldung;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                this._txtBildMeldung = value;
            }
        }

        internal virtual System.Windows.Forms.TextBox txtAkMeldung
        {
            get
            {
                return this._txtAkMeldung;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                this._txtAkMeldung = value;
            }
        }

        internal virtual System.Windows.Forms.TabControl tabAreas
        {
            get
            {
                return this._tabAreas;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                this._tabAreas = value;
            }
        }

        internal virtual System.Windows.Forms.TabPage tabPage1To4
        {
            get
            {
                return this._tabPage1To4;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                this._tabPage1To4 = value;
            }
        }

        internal virtual System.Windows.Forms.Button btnHg4
        {
            get
            {
                return this._btnHg4;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                this._btnHg4 = value;
            }
        }

        internal virtual System.Windows.Forms.Button btnHg3
        {
            get
            {
                return this._btnHg3;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                this._btnHg3 = value;
            }
        }

        internal virtual System.Windows.Forms.Button btnHg2
        {
            get
            {
                return this._btnHg2;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                this._btnHg2 = value;
            }
        }

        internal virtual System.Windows.Forms.Button btnHg1
        {
            get
            {
                return this._btnHg1;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                this._btnHg1 = value;
            }
        }

        internal virtual System.Windows.Forms.Label Label24
        {
            get
            {
                return this._Label24;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                this._Label24 = value;
            }
        }

        internal virtual System.Windows.Forms.Label Label25
        {
            get
            {
                return this._Label25;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                this._Label25 = value;
            }
        }

        internal virtual System.Windows.Forms.Label Label26
        {
            get
            {
                return this._Label26;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                this._Label26 = value;
            }
        }

        internal virtual System.Windows.Forms.Label Label27
        {
            get
            {
                return this._Label27;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                this._Label27 = value;
            }
        }

        internal virtual System.Windows.Forms.Button btnVg4
        {
            get
            {
                return this._btnVg4;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                this._btnVg4 = value;
            }
        }

        internal virtual System.Windows.Forms.Button btnVg3
        {
            get
            {
                return this._btnVg3;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                this._btnVg3 = value;
            }
        }

        internal virtual System.Windows.Forms.Button btnVg2
        {
            get
            {
                return this._btnVg2;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                this._btnVg2 = value;
            }
        }

        internal virtual System.Windows.Forms.Button btnVg1
        {
            get
            {
                return this._btnVg1;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                this._btnVg1 = value;
            }
        }

        internal virtual System.Windows.Forms.Label Label20
        {
            get
            {
                return this._Label20;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                this._Label20 = value;
            }
        }

        internal virtual System.Windows.Forms.Label Label21
        {
            get
            {
                return this._Label21;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                this._Label21 = value;
            }
        }

        internal virtual System.Windows.Forms.Label Label22
        {
            get
            {
                return this._Label22;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                this._Label22 = value;
            }
        }

        internal virtual System.Windows.Forms.Label Label23
        {
            get
            {
                return this._Label23;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                this._Label23 = value;
            }
        }

        internal virtual System.Windows.Forms.TextBox txtBis4
        {
            get
            {
                return this._txtBis4;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                this._txtBis4 = value;
            }
        }

        internal virtual System.Windows.Forms.TextBox txtBis3
        {
            get
            {
                return this._txtBis3;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                this._txtBis3 = value;
            }
        }

        internal virtual System.Windows.Forms.TextBox txtBis2
        {
            get
            {
                return this._txtBis2;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                this._txtBis2 = value;
            }
        }

        internal virtual System.Windows.Forms.TextBox txtBis1
        {
            get
            {
                return this._txtBis1;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                this._txtBis1 = value;
            }
        }

        internal virtual System.Windows.Forms.Label Label16
        {
            get
            {
                return this._Label16;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                this._Label16 = value;
            }
        }

        internal virtual System.Windows.Forms.Label Label17
        {
            get
            {
                return this._Label17;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                this._Label17 = value;
            }
        }

        internal virtual System.Windows.Forms.Label Label18
        {
            get
            {
                return this._Label18;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                this._Label18 = value;
            }
        }

        internal virtual System.Windows.Forms.Label Label19
        {
            get
            {
                return this._Label19;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                this._Label19 = value;
            }
        }

        internal virtual System.Windows.Forms.TextBox txtVon4
        {
            get
            {
                return this._txtVon4;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                this._txtVon4 = value;
            }
        }

        internal virtual System.Windows.Forms.TextBox txtVon3
        {
            get
            {
                return this._txtVon3;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                this._txtVon3 = value;
            }
        }

        internal virtual System.Windows.Forms.TextBox txtVon2
        {
            get
            {
                return this._txtVon2;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                this._txtVon2 = value;
            }
        }

        internal virtual System.Windows.Forms.TextBox txtVon1
        {
            get
            {
                return this._txtVon1;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                this._txtVon1 = value;
            }
        }

        internal virtual System.Windows.Forms.Label Label12
        {
            get
            {
                return this._Label12;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                this._Label12 = value;
            }
        }

        internal virtual System.Windows.Forms.Label Label13
        {
            get
            {
                return this._Label13;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                this._Label13 = value;
            }
        }

        internal virtual System.Windows.Forms.Label Label14
        {
            get
            {
                return this._Label14;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                this._Label14 = value;
            }
        }

        internal virtual System.Windows.Forms.Label Label15
        {
            get
            {
                return this._Label15;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                this._Label15 = value;
            }
        }

        internal virtual System.Windows.Forms.TextBox txtBez4
        {
            get
            {
                return this._txtBez4;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                this._txtBez4 = value;
            }
        }

        internal virtual System.Windows.Forms.TextBox txtBez3
        {
            get
            {
                return this._txtBez3;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                this._txtBez3 = value;
            }
        }

        internal virtual System.Windows.Forms.TextBox txtBez2
        {
            get
            {
                return this._txtBez2;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                this._txtBez2 = value;
            }
        }

        internal virtual System.Windows.Forms.TextBox txtBez1
        {
            get
            {
                return this._txtBez1;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                this._txtBez1 = value;
            }
        }

        internal virtual System.Windows.Forms.Label Label4
        {
            get
            {
                return this._Label4;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                this._Label4 = value;
            }
        }

        internal virtual System.Windows.Forms.Label Label3
        {
            get
            {
                return this._Label3;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                this._Label3 = value;
            }
        }

        internal virtual System.Windows.Forms.Label Label2
        {
            get
            {
                return this._Label2;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                this._Label2 = value;
            }
        }

        internal virtual System.Windows.Forms.Label Label1
        {
            get
            {
                return this._Label1;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                this._Label1 = value;
            }
        }

        internal virtual System.Windows.Forms.TabPage tabPage5To8
        {
            get
            {
                return this._tabPage5To8;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                this._tabPage5To8 = value;
            }
        }

        internal virtual System.Windows.Forms.Button btnHg8
        {
            get
            {
                return this._btnHg8;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                this._btnHg8 = value;
            }
        }

        internal virtual System.Windows.Forms.Button btnHg7
        {
            get
            {
                return this._btnHg7;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                this._btnHg7 = value;
            }
        }

        internal virtual System.Windows.Forms.Button btnHg6
        {
            get
            {
                return this._btnHg6;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                this._btnHg6 = value;
            }
        }

        internal virtual System.Windows.Forms.Button btnHg5
        {
            get
            {
                return this._btnHg5;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                this._btnHg5 = value;
            }
        }

        internal virtual System.Windows.Forms.Label Label5
        {
            get
            {
                return this._Label5;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                this._Label5 = value;
            }
        }

        internal virtual System.Windows.Forms.Label Label6
        {
            get
            {
                return this._Label6;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                this._Label6 = value;
            }
        }

        internal virtual System.Windows.Forms.Label Label7
        {
            get
            {
                return this._Label7;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                this._Label7 = value;
            }
        }

        internal virtual System.Windows.Forms.Label Label10
        {
            get
            {
                return this._Label10;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                this._Label10 = value;
            }
        }

        internal virtual System.Windows.Forms.Button btnVg8
        {
            get
            {
                return this._btnVg8;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                this._btnVg8 = value;
            }
        }

        internal virtual System.Windows.Forms.Button btnVg7
        {
            get
            {
                return this._btnVg7;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                this._btnVg7 = value;
            }
        }

        internal virtual System.Windows.Forms.Button btnVg6
        {
            get
            {
                return this._btnVg6;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                this._btnVg6 = value;
            }
        }

        internal virtual System.Windows.Forms.Button btnVg5
        {
            get
            {
                return this._btnVg5;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                this._btnVg5 = value;
            }
        }

        internal virtual System.Windows.Forms.Label Label11
        {
            get
            {
                return this._Label11;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                this._Label11 = value;
            }
        }

        internal virtual System.Windows.Forms.Label Label28
        {
            get
            {
                return this._Label28;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                this._Label28 = value;
            }
        }

        internal virtual System.Windows.Forms.Label Label29
        {
            get
            {
                return this._Label29;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                this._Label29 = value;
            }
        }

        internal virtual System.Windows.Forms.Label Label30
        {
            get
            {
                return this._Label30;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                this._Label30 = value;
            }
        }

        internal virtual System.Windows.Forms.TextBox txtBis8
        {
            get
            {
                return this._txtBis8;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                this._txtBis8 = value;
            }
        }

        internal virtual System.Windows.Forms.TextBox txtBis7
        {
            get
            {
                return this._txtBis7;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                this._txtBis7 = value;
            }
        }

        internal virtual System.Windows.Forms.TextBox txtBis6
        {
            get
            {
                return this._txtBis6;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                this._txtBis6 = value;
            }
        }

        internal virtual System.Windows.Forms.TextBox txtBis5
        {
            get
            {
                return this._txtBis5;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                this._txtBis5 = value;
            }
        }

        internal virtual System.Windows.Forms.Label Label31
        {
            get
            {
                return this._Label31;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                this._Label31 = value;
            }
        }

        internal virtual System.Windows.Forms.Label Label32
        {
            get
            {
                return this._Label32;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                this._Label32 = value;
            }
        }

        internal virtual System.Windows.Forms.Label Label33
        {
            get
            {
                return this._Label33;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                this._Label33 = value;
            }
        }

        internal virtual System.Windows.Forms.Label Label34
        {
            get
            {
                return this._Label34;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                this._Label34 = value;
            }
        }

        internal virtual System.Windows.Forms.TextBox txtVon8
        {
            get
            {
                return this._txtVon8;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                this._txtVon8 = value;
            }
        }

        internal virtual System.Windows.Forms.TextBox txtVon7
        {
            get
            {
                return this._txtVon7;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                this._txtVon7 = value;
            }
        }

        internal virtual System.Windows.Forms.TextBox txtVon6
        {
            get
            {
                return this._txtVon6;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                this._txtVon6 = value;
            }
        }

        internal virtual System.Windows.Forms.TextBox txtVon5
        {
            get
            {
                return this._txtVon5;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                this._txtVon5 = value;
            }
        }

        internal virtual System.Windows.Forms.Label Label35
        {
            get
            {
                return this._Label35;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                this._Label35 = value;
            }
        }

        internal virtual System.Windows.Forms.Label Label36
        {
            get
            {
                return this._Label36;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                this._Label36 = value;
            }
        }

        internal virtual System.Windows.Forms.Label Label37
        {
            get
            {
                return this._Label37;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                this._Label37 = value;
            }
        }

        internal virtual System.Windows.Forms.Label Label38
        {
            get
            {
                return this._Label38;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                this._Label38 = value;
            }
        }

        internal virtual System.Windows.Forms.TextBox txtBez8
        {
            get
            {
                return this._txtBez8;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                this._txtBez8 = value;
            }
        }

        internal virtual System.Windows.Forms.TextBox txtBez7
        {
            get
            {
                return this._txtBez7;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                this._txtBez7 = value;
            }
        }

        internal virtual System.Windows.Forms.TextBox txtBez6
        {
            get
            {
                return this._txtBez6;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                this._txtBez6 = value;
            }
        }

        internal virtual System.Windows.Forms.TextBox txtBez5
        {
            get
            {
                return this._txtBez5;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                this._txtBez5 = value;
            }
        }

        internal virtual System.Windows.Forms.Label Label39
        {
            get
            {
                return this._Label39;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                this._Label39 = value;
            }
        }

        internal virtual System.Windows.Forms.Label Label40
        {
            get
            {
                return this._Label40;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                this._Label40 = value;
            }
        }

        internal virtual System.Windows.Forms.Label Label41
        {
            get
            {
                return this._Label41;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                this._Label41 = value;
            }
        }

        internal virtual System.Windows.Forms.Label Label42
        {
            get
            {
                return this._Label42;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                this._Label42 = value;
            }
        }

        internal virtual System.Windows.Forms.TabPage tabPage9To12
        {
            get
            {
                return this._tabPage9To12;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                this._tabPage9To12 = value;
            }
        }

        internal virtual System.Windows.Forms.Button btnHg12
        {
            get
            {
                return this._btnHg12;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                this._btnHg12 = value;
            }
        }

        internal virtual System.Windows.Forms.Button btnHg11
        {
            get
            {
                return this._btnHg11;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                this._btnHg11 = value;
            }
        }

        internal virtual System.Windows.Forms.Button btnHg10
        {
            get
            {
                return this._btnHg10;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                this._btnHg10 = value;
            }
        }

        internal virtual System.Windows.Forms.Button btnHg9
        {
            get
            {
                return this._btnHg9;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                this._btnHg9 = value;
            }
        }

        internal virtual System.Windows.Forms.Label Label43
        {
            get
            {
                return this._Label43;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                this._Label43 = value;
            }
        }

        internal virtual System.Windows.Forms.Label Label44
        {
            get
            {
                return this._Label44;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                this._Label44 = value;
            }
        }

        internal virtual System.Windows.Forms.Label Label45
        {
            get
            {
                return this._Label45;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                this._Label45 = value;
            }
        }

        internal virtual System.Windows.Forms.Label Label46
        {
            get
            {
                return this._Label46;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                this._Label46 = value;
            }
        }

        internal virtual System.Windows.Forms.Button btnVg12
        {
            get
            {
                return this._btnVg12;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                this._btnVg12 = value;
            }
        }
    }
}
