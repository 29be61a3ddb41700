using System;
using Microsoft.VisualBasic.CompilerServices;

namespace ValvoTra
{
    [DesignerGenerated()]
    public partial class frmOption_MeldeSystem : System.Windows.Forms.Form
    {
        internal virtual System.Windows.Forms.Label Label47 { get; set; }
        internal virtual System.Windows.Forms.Label Label48 { get; set; }
        internal virtual System.Windows.Forms.Label Label49 { get; set; }
        internal virtual System.Windows.Forms.Label Label50 { get; set; }
        internal virtual System.Windows.Forms.Label Label51 { get; set; }
        internal virtual System.Windows.Forms.Label Label52 { get; set; }
        internal virtual System.Windows.Forms.Label Label53 { get; set; }
        internal virtual System.Windows.Forms.Label Label54 { get; set; }
        internal virtual System.Windows.Forms.Label Label55 { get; set; }
        internal virtual System.Windows.Forms.Label Label56 { get; set; }
        internal virtual System.Windows.Forms.Label Label57 { get; set; }
        internal virtual System.Windows.Forms.Label Label58 { get; set; }
        internal virtual System.Windows.Forms.Label Label59 { get; set; }
        internal virtual System.Windows.Forms.Label Label60 { get; set; }
        internal virtual System.Windows.Forms.Label Label61 { get; set; }
        internal virtual System.Windows.Forms.Label Label62 { get; set; }
        internal virtual System.Windows.Forms.TabPage tabPage13To16 { get; set; }
        internal virtual System.Windows.Forms.Label Label63 { get; set; }
        internal virtual System.Windows.Forms.Label Label64 { get; set; }
        internal virtual System.Windows.Forms.Label Label65 { get; set; }
        internal virtual System.Windows.Forms.Label Label66 { get; set; }
        internal virtual System.Windows.Forms.Label Label67 { get; set; }
        internal virtual System.Windows.Forms.Label Label68 { get; set; }
        internal virtual System.Windows.Forms.Label Label69 { get; set; }
        internal virtual System.Windows.Forms.Label Label70 { get; set; }
        internal virtual System.Windows.Forms.Label Label71 { get; set; }
        internal virtual System.Windows.Forms.Label Label72 { get; set; }
        internal virtual System.Windows.Forms.Label Label73 { get; set; }
        internal virtual System.Windows.Forms.Label Label74 { get; set; }
        internal virtual System.Windows.Forms.Label Label75 { get; set; }
        internal virtual System.Windows.Forms.Label Label76 { get; set; }
        internal virtual System.Windows.Forms.Label Label77 { get; set; }
        internal virtual System.Windows.Forms.Label Label78 { get; set; }
        internal virtual System.Windows.Forms.Label Label79 { get; set; }
        internal virtual System.Windows.Forms.Label Label80 { get; set; }
        internal virtual System.Windows.Forms.Label Label81 { get; set; }
        internal virtual System.Windows.Forms.Label Label82 { get; set; }
        internal virtual System.Windows.Forms.Label lblAreasCollide { get; set; }
        internal virtual System.Windows.Forms.GroupBox grpAdr { get; set; }
        internal virtual System.Windows.Forms.Label lblMeldeBits { get; set; }
        internal virtual System.Windows.Forms.Label lblQuitBits { get; set; }
        internal virtual System.Windows.Forms.Label lblRückAddr { get; set; }
        internal virtual System.Windows.Forms.Label lblSammelMeldung { get; set; }
        internal virtual System.Windows.Forms.Label lblSammelAddr { get; set; }
        private System.Windows.Forms.TextBox _txtMeldeBits;

        internal virtual System.Windows.Forms.TextBox txtMeldeBits
        {
            get
            {
                return _txtMeldeBits;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                EventHandler handler = txtMeldeBits_TextChanged;
                if (_txtMeldeBits != null)
                {
                    _txtMeldeBits.TextChanged -= handler;
                }

                _txtMeldeBits = value;
                if (_txtMeldeBits != null)
                {
                    _txtMeldeBits.TextChanged += handler;
                }
            }
        }

        internal virtual System.Windows.Forms.Label Label8 { get; set; }
        internal virtual System.Windows.Forms.Label Label9 { get; set; }
        internal virtual System.Windows.Forms.Label lblAnzahl { get; set; }
        internal virtual System.Windows.Forms.GroupBox grpProtokollierung { get; set; }
        private System.Windows.Forms.TextBox _txtMeldeOrdner;

        internal virtual System.Windows.Forms.TextBox txtMeldeOrdner
        {
            get
            {
                return _txtMeldeOrdner;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _txtMeldeOrdner = value;
            }
        }

        private System.Windows.Forms.Button _btnMeldeOrdner;

        internal virtual System.Windows.Forms.Button btnMeldeOrdner
        {
            get
            {
                return _btnMeldeOrdner;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                EventHandler handler = btnMeldeOrdner_Click;
                if (_btnMeldeOrdner != null)
                {
                    _btnMeldeOrdner.Click -= handler;
                }

                _btnMeldeOrdner = value;
                if (_btnMeldeOrdner != null)
                {
                    _btnMeldeOrdner.Click += handler;
                }
            }
        }

        internal virtual System.Windows.Forms.Label lblMeldeOrdner { get; set; }
        private System.Windows.Forms.CheckBox _chkDatabase;

        internal virtual System.Windows.Forms.CheckBox chkDatabase
        {
            get
            {
                return _chkDatabase;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                EventHandler handler = chkDatabase_CheckedChanged;
                if (_chkDatabase != null)
                {
                    _chkDatabase.CheckedChanged -= handler;
                }

                _chkDatabase = value;
                if (_chkDatabase != null)
                {
                    _chkDatabase.CheckedChanged += handler;
                }
            }
        }

        internal virtual System.Windows.Forms.Label lblSprache { get; set; }
        private System.Windows.Forms.CheckBox _chkMGD;

        internal virtual System.Windows.Forms.CheckBox chkMGD
        {
            get
            {
                return _chkMGD;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                EventHandler handler = chkMGD_CheckedChanged;
                if (_chkMGD != null)
                {
                    _chkMGD.CheckedChanged -= handler;
                }

                _chkMGD = value;
                if (_chkMGD != null)
                {
                    _chkMGD.CheckedChanged += handler;
                }
            }
        }

        private System.Windows.Forms.CheckBox _chkASCII;

        internal virtual System.Windows.Forms.CheckBox chkASCII
        {
            get
            {
                return _chkASCII;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                EventHandler handler = chkASCII_CheckedChanged;
                if (_chkASCII != null)
                {
                    _chkASCII.CheckedChanged -= handler;
                }

                _chkASCII = value;
                if (_chkASCII != null)
                {
                    _chkASCII.CheckedChanged += handler;
                }
            }
        }

    }
}
