namespace ValvoTra
{
	[global::Microsoft.VisualBasic.CompilerServices.DesignerGenerated()]
	public partial class frmPrint : System.Windows.Forms.Form
	{
		//Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
		[System.Diagnostics.DebuggerNonUserCode()]
		protected override void Dispose(bool disposing)
		{
			try {
				if (disposing && components != null) {
					components.Dispose();
				}
			} finally {
				base.Dispose(disposing);
			}
		}

		//Wird vom Windows Form-Designer benötigt.
		private System.ComponentModel.IContainer components;


		internal System.Windows.Forms.GroupBox grpPrint {
			get { return _grpPrint; }
			set { _grpPrint = value; }
		}
		private System.Windows.Forms.GroupBox _grpPrint;

		internal System.Windows.Forms.CheckBox chkHTML {
			get { return _chkHTML; }
			set { _chkHTML = value; }
		}
		private System.Windows.Forms.CheckBox _chkHTML;

		internal System.Windows.Forms.CheckBox chkInfotexte {
			get { return _chkInfotexte; }
			set { _chkInfotexte = value; }
		}
		private System.Windows.Forms.CheckBox _chkInfotexte;
		internal System.Windows.Forms.CheckBox chkMeldungen {
			get { return _chkMeldungen; }
			set { _chkMeldungen = value; }
		}
		private System.Windows.Forms.CheckBox _chkMeldungen;
		internal System.Windows.Forms.CheckBox chkProtokollierung {
			get { return _chkProtokollierung; }
			set { _chkProtokollierung = value; }
		}
		private System.Windows.Forms.CheckBox _chkProtokollierung;
		internal System.Windows.Forms.CheckBox chkRezeptur {
			get { return _chkRezeptur; }
			set { _chkRezeptur = value; }
		}
		private System.Windows.Forms.CheckBox _chkRezeptur;

		internal System.Windows.Forms.CheckBox chkVDF {
			get { return _chkVDF; }
			set { _chkVDF = value; }
		}
		private System.Windows.Forms.CheckBox _chkVDF;
		internal System.Windows.Forms.CheckBox chkKanäle {
			get { return _chkKanäle; }
			set { _chkKanäle = value; }
		}
		private System.Windows.Forms.CheckBox _chkKanäle;

		internal System.Windows.Forms.CheckBox chkFeldTexte {
			get { return _chkFeldTexte; }
			set { _chkFeldTexte = value; }
		}
		private System.Windows.Forms.CheckBox _chkFeldTexte;
		internal System.Windows.Forms.CheckBox chkFeldEigenschaften {
			get { return _chkFeldEigenschaften; }
			set { _chkFeldEigenschaften = value; }
		}
		private System.Windows.Forms.CheckBox _chkFeldEigenschaften;
		internal System.Windows.Forms.CheckBox chkBild {
			get { return _chkBild; }
			set { _chkBild = value; }
		}
		private System.Windows.Forms.CheckBox _chkBild;

		internal System.Windows.Forms.CheckBox chkBildverzeichnis {
			get { return _chkBildverzeichnis; }
			set { _chkBildverzeichnis = value; }
		}
		private System.Windows.Forms.CheckBox _chkBildverzeichnis;
		internal System.Windows.Forms.CheckBox chkEigenschaften {
			get { return _chkEigenschaften; }
			set { _chkEigenschaften = value; }
		}
		private System.Windows.Forms.CheckBox _chkEigenschaften;
		internal System.Windows.Forms.CheckBox chkVerwendet {
			get { return _chkVerwendet; }
			set { _chkVerwendet = value; }
		}
		private System.Windows.Forms.CheckBox _chkVerwendet;

		internal System.Windows.Forms.NumericUpDown nudVDFBis {
			get { return _nudVDFBis; }
			set { _nudVDFBis = value; }
		}
		private System.Windows.Forms.NumericUpDown _nudVDFBis;
		internal System.Windows.Forms.Label lblVDFBis {
			get { return _lblVDFBis; }
			set { _lblVDFBis = value; }
		}
		private System.Windows.Forms.Label _lblVDFBis;
		internal System.Windows.Forms.NumericUpDown nudVDFVon {
			get { return _nudVDFVon; }
			set { _nudVDFVon = value; }
		}
		private System.Windows.Forms.NumericUpDown _nudVDFVon;
		internal System.Windows.Forms.Label lblVDFVon {
			get { return _lblVDFVon; }
			set { _lblVDFVon = value; }
		}
		private System.Windows.Forms.Label _lblVDFVon;
		internal System.Windows.Forms.CheckBox chkPV {
			get { return _chkPV; }
			set { _chkPV = value; }
		}
		private System.Windows.Forms.CheckBox _chkPV;
		internal System.Windows.Forms.CheckBox chkFeldNr {
			get { return _chkFeldNr; }
			set { _chkFeldNr = value; }
		}
		private System.Windows.Forms.CheckBox _chkFeldNr;
		internal System.Windows.Forms.NumericUpDown nudFeldBis {
			get { return _nudFeldBis; }
			set { _nudFeldBis = value; }
		}
		private System.Windows.Forms.NumericUpDown _nudFeldBis;
		internal System.Windows.Forms.NumericUpDown nudBildBis {
			get { return _nudBildBis; }
			set { _nudBildBis = value; }
		}
		private System.Windows.Forms.NumericUpDown _nudBildBis;
		internal System.Windows.Forms.Label lblFeldBis {
			get { return _lblFeldBis; }
			set { _lblFeldBis = value; }
		}
		private System.Windows.Forms.Label _lblFeldBis;
		internal System.Windows.Forms.Label lblBildBis {
			get { return _lblBildBis; }
			set { _lblBildBis = value; }
		}
		private System.Windows.Forms.Label _lblBildBis;
		internal System.Windows.Forms.NumericUpDown nudFeldVon {
			get { return _nudFeldVon; }
			set { _nudFeldVon = value; }
		}
		private System.Windows.Forms.NumericUpDown _nudFeldVon;
		internal System.Windows.Forms.NumericUpDown nudBildVon {
			get { return _nudBildVon; }
			set { _nudBildVon = value; }
		}
		private System.Windows.Forms.NumericUpDown _nudBildVon;
		internal System.Windows.Forms.Label lblFeldVon {
			get { return _lblFeldVon; }
			set { _lblFeldVon = value; }
		}
		private System.Windows.Forms.Label _lblFeldVon;
		internal System.Windows.Forms.Label lblBildVon {
			get { return _lblBildVon; }
			set { _lblBildVon = value; }
		}
		private System.Windows.Forms.Label _lblBildVon;
		internal System.Windows.Forms.Button btnSelectAll {
			get { return _btnSelectAll; }
			set {
				if (_btnSelectAll != null) {
					_btnSelectAll.Click -= btnSelectAll_Click_1;
				}
				_btnSelectAll = value;
				if (_btnSelectAll != null) {
					_btnSelectAll.Click += btnSelectAll_Click_1;
				}
			}
		}
		private System.Windows.Forms.Button _btnSelectAll;
		internal System.Windows.Forms.Button btnInvertSelection {
			get { return _btnInvertSelection; }
			set {
				if (_btnInvertSelection != null) {
					_btnInvertSelection.Click -= btnInvertSelection_Click_1;
				}
				_btnInvertSelection = value;
				if (_btnInvertSelection != null) {
					_btnInvertSelection.Click += btnInvertSelection_Click_1;
				}
			}
		}
		private System.Windows.Forms.Button _btnInvertSelection;
		internal System.Windows.Forms.Button btnDeselectAll {
			get { return _btnDeselectAll; }
			set {
				if (_btnDeselectAll != null) {
					_btnDeselectAll.Click -= btnDeselectAll_Click_1;
				}
				_btnDeselectAll = value;
				if (_btnDeselectAll != null) {
					_btnDeselectAll.Click += btnDeselectAll_Click_1;
				}
			}
		}
		private System.Windows.Forms.Button _btnDeselectAll;
		internal System.Windows.Forms.Button btnClose {
			get { return _btnClose; }
			set {
				if (_btnClose != null) {
					_btnClose.Click -= btnClose_Click;
				}
				_btnClose = value;
				if (_btnClose != null) {
					_btnClose.Click += btnClose_Click;
				}
			}
		}
		private System.Windows.Forms.Button _btnClose;
		internal System.Windows.Forms.Button btnHelp {
			get { return _btnHelp; }
			set {
				if (_btnHelp != null) {
					_btnHelp.Click -= btnHelp_Click_1;
				}
				_btnHelp = value;
				if (_btnHelp != null) {
					_btnHelp.Click += btnHelp_Click_1;
				}
			}
		}
		private System.Windows.Forms.Button _btnHelp;
		internal System.Windows.Forms.Button btnPrinterSettings {
			get { return _btnPrinterSettings; }
			set {
				if (_btnPrinterSettings != null) {
					_btnPrinterSettings.Click -= btnPrinterSettings_Click;
				}
				_btnPrinterSettings = value;
				if (_btnPrinterSettings != null) {
					_btnPrinterSettings.Click += btnPrinterSettings_Click;
				}
			}
		}
		private System.Windows.Forms.Button _btnPrinterSettings;
		internal System.Windows.Forms.Button btnPrint {
			get { return _btnPrint; }
			set {
				if (_btnPrint != null) {
					_btnPrint.Click -= btnPrint_Click;
				}
				_btnPrint = value;
				if (_btnPrint != null) {
					_btnPrint.Click += btnPrint_Click;
				}
			}
		}
		private System.Windows.Forms.Button _btnPrint;
		internal System.Drawing.Printing.PrintDocument Document {
			get { return _Document; }
			set {

				if (_Document != null) {
					_Document.BeginPrint -= Document_BeginPrint;
					_Document.PrintPage -= Document_PrintPage;
					_Document.EndPrint -= Document_EndPrint;
				}
				_Document = value;
				if (_Document != null) {
					_Document.BeginPrint += Document_BeginPrint;
					_Document.PrintPage += Document_PrintPage;
					_Document.EndPrint += Document_EndPrint;
				}
			}
		}
		private System.Drawing.Printing.PrintDocument _Document;
		internal System.Windows.Forms.PrintPreviewDialog PrintPreviewDialog1 {
			get { return _PrintPreviewDialog1; }
			set { _PrintPreviewDialog1 = value; }
		}
		private System.Windows.Forms.PrintPreviewDialog _PrintPreviewDialog1;
		internal System.Windows.Forms.CheckBox chkScript {
			get { return _chkScript; }
			set { _chkScript = value; }
		}
		private System.Windows.Forms.CheckBox _chkScript;

		internal System.Windows.Forms.CheckBox chkNamelist {
			get { return _chkNamelist; }
			set { _chkNamelist = value; }
		}
		private System.Windows.Forms.CheckBox _chkNamelist;
		internal System.Windows.Forms.CheckBox chkNamelistSorted {
			get { return _chkNamelistSorted; }
			set { _chkNamelistSorted = value; }
		}
		private System.Windows.Forms.CheckBox _chkNamelistSorted;
		internal System.Windows.Forms.CheckBox chkSymbole {
			get { return _chkSymbole; }
			set { _chkSymbole = value; }
		}
		private System.Windows.Forms.CheckBox _chkSymbole;

		internal System.Windows.Forms.CheckBox chkInhaltsverzeichnis {
			get { return _chkInhaltsverzeichnis; }
			set { _chkInhaltsverzeichnis = value; }
		}
		private System.Windows.Forms.CheckBox _chkInhaltsverzeichnis;

		internal System.Windows.Forms.CheckBox chkSeitenNummerierung {
			get { return _chkSeitenNummerierung; }
			set { _chkSeitenNummerierung = value; }
		}
		private System.Windows.Forms.CheckBox _chkSeitenNummerierung;
		internal System.Windows.Forms.CheckBox chkFB {
			get { return _chkFB; }
			set { _chkFB = value; }
		}
		private System.Windows.Forms.CheckBox _chkFB;
		internal System.Windows.Forms.CheckBox chkStruktur {
			get { return _chkStruktur; }
			set { _chkStruktur = value; }
		}
		private System.Windows.Forms.CheckBox _chkStruktur;

	}

}
