/*
 * Creates a new, default-constructed field of the same concrete type as a given field, giving a
 * blank counterpart of an existing element. The single static method tests the argument against a
 * fixed list of field classes in order and builds an instance of the first match. It reads only
 * the argument's type, except for a Container, whose Nummer it also reads.
 */
using System.Windows.Forms;
using System.Xml.Serialization;

namespace ValvoTra
{
	public abstract partial class Feld : PictureBox
	{
		/**
		 * Elementtyp eines gegebenen Objektes bestimmen 
		 */
		public static Feld ofType(ref Feld f) {
			// Because is also matches subclasses, the first true test decides, so a class derived
			// from another listed class must be tested before its base or it would get an instance
			// of the base. The ref argument is never reassigned.
			if (f is Feld_FormFarbSchalter) {
				return new Feld_FormFarbSchalter();
			} else if (f is Feld_Schalter) {
				return new Feld_Schalter();
			} else if (f is Feld_BitSchalter) {
				return new Feld_BitSchalter();
			} else if (f is Feld_Dezimal) {
				return new Feld_Dezimal();
			} else if (f is Feld_AnalogBalken) {
				return new Feld_AnalogBalken();
			} else if (f is Feld_MeldeText) {
				return new Feld_MeldeText();
			} else if (f is Feld_Menü) {
				return new Feld_Menü();
			} else if (f is Feld_Aufruf) {
				return new Feld_Aufruf();
			} else if (f is Feld_ApplikationEnde) {
				return new Feld_ApplikationEnde();
			} else if (f is Feld_TextReport) {
				return new Feld_TextReport();
			} else if (f is Feld_RezeptSpeichern) {
				return new Feld_RezeptSpeichern();
			} else if (f is Feld_RezeptLaden) {
				return new Feld_RezeptLaden();
			} else if (f is Feld_RezeptLöschen) {
				return new Feld_RezeptLöschen();
			} else if (f is Feld_Zeit) {
				return new Feld_Zeit();
			} else if (f is Feld_Datum) {
				return new Feld_Datum();
			} else if (f is Feld_ASCII) {
				return new Feld_ASCII();
			} else if (f is Feld_LinienAnimation) {
				return new Feld_LinienAnimation();
			} else if (f is Feld_Taster) {
				return new Feld_Taster();
			} else if (f is Feld_ProFormat) {
				return new Feld_ProFormat();
			} else if (f is Feld_LinienDiagramm) {
				return new Feld_LinienDiagramm();
			} else if (f is Feld_SymbolAnimation) {
				return new Feld_SymbolAnimation();
			} else if (f is Feld_BildFormat) {
				return new Feld_BildFormat();
			} else if (f is Feld_Tastentransfer) {
				return new Feld_Tastentransfer();
			} else if (f is Feld_DBReport) {
				return new Feld_DBReport();
			} else if (f is Feld_Protokollblock) {
				return new Feld_Protokollblock();
			} else if (f is Feld_KreisZeiger) {
				return new Feld_KreisZeiger();
			} else if (f is Feld_MeldeStatistik) {
				return new Feld_MeldeStatistik();
			} else if (f is Feld_Tabelle) {
				return new Feld_Tabelle();
			} else if (f is Feld_Bezeichnung) {
				return new Feld_Bezeichnung();
			} else if (f is Feld_MenüSchalter) {
				return new Feld_MenüSchalter();
			} else if (f is Feld_Media) {
				return new Feld_Media();
			} else if (f is Container) {
				return new Container(((Container)f).Nummer, false);
			} else if (f is Skala) {
				return new Skala();
			} else if (f is DBReportPro) {
				return new DBReportPro();
			} else if (f is DBDataProvider) {
				return new DBDataProvider();
			} else if (f is Systemfeld) {
				return new Systemfeld();
			} else if (f is LogView) {
				return new LogView();
			} else if (f is Feld_Chart) {
				return new Feld_Chart();
			} else if (f is Feld_TimeLine) {
				return new Feld_TimeLine();
			} else {
				return null;
			}
		}
	}
}
