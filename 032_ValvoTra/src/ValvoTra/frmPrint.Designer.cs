namespace ValvoTra
{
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


		private System.Windows.Forms.GroupBox _grpPrint;

		private System.Windows.Forms.CheckBox _chkHTML;

		private System.Windows.Forms.CheckBox _chkInfotexte;
		private System.Windows.Forms.CheckBox _chkMeldungen;
		private System.Windows.Forms.CheckBox _chkProtokollierung;
		private System.Windows.Forms.CheckBox _chkRezeptur;

		private System.Windows.Forms.CheckBox _chkVDF;
		private System.Windows.Forms.CheckBox _chkKanäle;

		private System.Windows.Forms.CheckBox _chkFeldTexte;
		private System.Windows.Forms.CheckBox _chkFeldEigenschaften;
		private System.Windows.Forms.CheckBox _chkBild;

		private System.Windows.Forms.CheckBox _chkBildverzeichnis;
		private System.Windows.Forms.CheckBox _chkEigenschaften;
		private System.Windows.Forms.CheckBox _chkVerwendet;

		private System.Windows.Forms.NumericUpDown _nudVDFBis;
		private System.Windows.Forms.Label _lblVDFBis;
		private System.Windows.Forms.NumericUpDown _nudVDFVon;
		private System.Windows.Forms.Label _lblVDFVon;
		private System.Windows.Forms.CheckBox _chkPV;
		private System.Windows.Forms.CheckBox _chkFeldNr;
		private System.Windows.Forms.NumericUpDown _nudFeldBis;
		private System.Windows.Forms.NumericUpDown _nudBildBis;
		private System.Windows.Forms.Label _lblFeldBis;
		private System.Windows.Forms.Label _lblBildBis;
		private System.Windows.Forms.NumericUpDown _nudFeldVon;
		private System.Windows.Forms.NumericUpDown _nudBildVon;
		private System.Windows.Forms.Label _lblFeldVon;
		private System.Windows.Forms.Label _lblBildVon;
		private System.Windows.Forms.Button _btnSelectAll;
		private System.Windows.Forms.Button _btnInvertSelection;
		private System.Windows.Forms.Button _btnDeselectAll;
		private System.Windows.Forms.Button _btnClose;
		private System.Windows.Forms.Button _btnHelp;
		private System.Windows.Forms.Button _btnPrinterSettings;
		private System.Windows.Forms.Button _btnPrint;
		private System.Drawing.Printing.PrintDocument _Document;
		private System.Windows.Forms.PrintPreviewDialog _PrintPreviewDialog1;
		private System.Windows.Forms.CheckBox _chkScript;

		private System.Windows.Forms.CheckBox _chkNamelist;
		private System.Windows.Forms.CheckBox _chkNamelistSorted;
		private System.Windows.Forms.CheckBox _chkSymbole;

		private System.Windows.Forms.CheckBox _chkInhaltsverzeichnis;

		private System.Windows.Forms.CheckBox _chkSeitenNummerierung;
		private System.Windows.Forms.CheckBox _chkFB;
		private System.Windows.Forms.CheckBox _chkStruktur;

	}

}
