namespace ValvoTra.My.Resources {
    
    
    /// <summary>
    ///   A strongly-typed resource class, for looking up localized strings, etc.
    /// </summary>
    // Diese Klasse wurde von der StronglyTypedResourceBuilder automatisch generiert
    // -Klasse über ein Tool wie ResGen oder Visual Studio automatisch generiert.
    // Um einen Member hinzuzufügen oder zu entfernen, bearbeiten Sie die .ResX-Datei und führen Sie dann ResGen
    // mit der /str-Option erneut aus, oder Sie erstellen Ihr VS-Projekt v. Neuem.
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "2.0.0.0")]
    [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
    [global::Microsoft.VisualBasic.CompilerServices.StandardModuleAttribute()]
    [global::Microsoft.VisualBasic.HideModuleNameAttribute()]
    internal sealed class Resources {
        
        private static global::System.Resources.ResourceManager resourceMan;
        
        private static global::System.Globalization.CultureInfo resourceCulture;
        
        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
        internal static global::System.Resources.ResourceManager ResourceManager {
            get {
                if (object.ReferenceEquals(resourceMan, null)) {
                    global::System.Resources.ResourceManager temp = new PlatzhalterResourceManager(typeof(Resources));
                    resourceMan = temp;
                }
                return resourceMan;
            }
        }
        
        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
        internal static global::System.Globalization.CultureInfo Culture {
            get {
                return resourceCulture;
            }
            set {
                resourceCulture = value;
            }
        }

        internal static System.Drawing.Bitmap _16_16_Analogbalken {
            get {
                object obj = ResourceManager.GetObject("_16_16_Analogbalken", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap _16_16_Applikation_Ende {
            get {
                object obj = ResourceManager.GetObject("_16_16_Applikation_Ende", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap _16_16_ASCII_Zeichenkette {
            get {
                object obj = ResourceManager.GetObject("_16_16_ASCII_Zeichenkette", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap _16_16_Aufruf {
            get {
                object obj = ResourceManager.GetObject("_16_16_Aufruf", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap _16_16_Bezeichnung {
            get {
                object obj = ResourceManager.GetObject("_16_16_Bezeichnung", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap _16_16_Bildformat {
            get {
                object obj = ResourceManager.GetObject("_16_16_Bildformat", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap _16_16_Bitschalter {
            get {
                object obj = ResourceManager.GetObject("_16_16_Bitschalter", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap _16_16_Datum {
            get {
                object obj = ResourceManager.GetObject("_16_16_Datum", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap _16_16_DB_Report {
            get {
                object obj = ResourceManager.GetObject("_16_16_DB_Report", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap _16_16_DBProvider {
            get {
                object obj = ResourceManager.GetObject("_16_16_DBProvider", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap _16_16_Dezimalfeld {
            get {
                object obj = ResourceManager.GetObject("_16_16_Dezimalfeld", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap _16_16_Form_Farbschalter {
            get {
                object obj = ResourceManager.GetObject("_16_16_Form_Farbschalter", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap _16_16_Kreiszeiger {
            get {
                object obj = ResourceManager.GetObject("_16_16_Kreiszeiger", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap _16_16_Linienanimation {
            get {
                object obj = ResourceManager.GetObject("_16_16_Linienanimation", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap _16_16_Liniendiagramm {
            get {
                object obj = ResourceManager.GetObject("_16_16_Liniendiagramm", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap _16_16_Linienschreiber {
            get {
                object obj = ResourceManager.GetObject("_16_16_Linienschreiber", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap _16_16_Media_Feld {
            get {
                object obj = ResourceManager.GetObject("_16_16_Media_Feld", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap _16_16_Meldereport {
            get {
                object obj = ResourceManager.GetObject("_16_16_Meldereport", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap _16_16_Meldestatistik {
            get {
                object obj = ResourceManager.GetObject("_16_16_Meldestatistik", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap _16_16_Meldetext {
            get {
                object obj = ResourceManager.GetObject("_16_16_Meldetext", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap _16_16_Menüfeld {
            get {
                object obj = ResourceManager.GetObject("_16_16_Menüfeld", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap _16_16_Menüschalter {
            get {
                object obj = ResourceManager.GetObject("_16_16_Menüschalter", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap _16_16_Pro_Format {
            get {
                object obj = ResourceManager.GetObject("_16_16_Pro_Format", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap _16_16_Protokollblock {
            get {
                object obj = ResourceManager.GetObject("_16_16_Protokollblock", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap _16_16_Rezept_laden {
            get {
                object obj = ResourceManager.GetObject("_16_16_Rezept_laden", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap _16_16_Rezept_löschen {
            get {
                object obj = ResourceManager.GetObject("_16_16_Rezept_löschen", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap _16_16_Rezept_speichern {
            get {
                object obj = ResourceManager.GetObject("_16_16_Rezept_speichern", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap _16_16_Schalter {
            get {
                object obj = ResourceManager.GetObject("_16_16_Schalter", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap _16_16_Skala {
            get {
                object obj = ResourceManager.GetObject("_16_16_Skala", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap _16_16_Symbolanimation {
            get {
                object obj = ResourceManager.GetObject("_16_16_Symbolanimation", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap _16_16_Systemfeld {
            get {
                object obj = ResourceManager.GetObject("_16_16_Systemfeld", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap _16_16_Tabelle {
            get {
                object obj = ResourceManager.GetObject("_16_16_Tabelle", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap _16_16_Tasten_Transfer {
            get {
                object obj = ResourceManager.GetObject("_16_16_Tasten_Transfer", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap _16_16_Taster {
            get {
                object obj = ResourceManager.GetObject("_16_16_Taster", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap _16_16_Zeit {
            get {
                object obj = ResourceManager.GetObject("_16_16_Zeit", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap _16x16_0012_Feld_suchen_3 {
            get {
                object obj = ResourceManager.GetObject("16x16_0012_Feld-suchen-3", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap _16x16_0013_Feld_suchen_2 {
            get {
                object obj = ResourceManager.GetObject("16x16_0013_Feld-suchen-2", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap _16x16_0014_Feld_suchen_1 {
            get {
                object obj = ResourceManager.GetObject("16x16_0014_Feld-suchen-1", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap _16x16_0020_Vertikal_spiegeln_1 {
            get {
                object obj = ResourceManager.GetObject("_16x16_0020_Vertikal_spiegeln_1", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap _16x16_0021_Horizontal_spiegeln_1 {
            get {
                object obj = ResourceManager.GetObject("_16x16_0021_Horizontal_spiegeln_1", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap _16x16_0026_Symbolbibliothek_2 {
            get {
                object obj = ResourceManager.GetObject("_16x16_0026_Symbolbibliothek_2", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap _16x16_0027_Symbolbibliothek_1 {
            get {
                object obj = ResourceManager.GetObject("_16x16_0027_Symbolbibliothek_1", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap _16x16_0031_Zeichnen_Textfeld {
            get {
                object obj = ResourceManager.GetObject("_16x16_0031_Zeichnen_Textfeld", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap _16x16_0032_Zeichnen_Freihand {
            get {
                object obj = ResourceManager.GetObject("_16x16_0032_Zeichnen_Freihand", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap _16x16_0033_Zeichnen_Kreis {
            get {
                object obj = ResourceManager.GetObject("_16x16_0033_Zeichnen_Kreis", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap _16x16_0034_Zeichnen_Rechteck {
            get {
                object obj = ResourceManager.GetObject("_16x16_0034_Zeichnen_Rechteck", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap _16x16_0035_Zeichnen_Linie {
            get {
                object obj = ResourceManager.GetObject("_16x16_0035_Zeichnen_Linie", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap _16x16_Ausrichten_Horizontal_Links {
            get {
                object obj = ResourceManager.GetObject("_16x16_Ausrichten_Horizontal_Links", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap _16x16_Ausrichten_Horizontal_Rechts {
            get {
                object obj = ResourceManager.GetObject("_16x16_Ausrichten_Horizontal_Rechts", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap _16x16_Ausrichten_Horizontal_Zentriert {
            get {
                object obj = ResourceManager.GetObject("_16x16_Ausrichten_Horizontal_Zentriert", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap _16x16_Ausrichten_Vertikal_Oben {
            get {
                object obj = ResourceManager.GetObject("_16x16_Ausrichten_Vertikal_Oben", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap _16x16_Ausrichten_Vertikal_Unten {
            get {
                object obj = ResourceManager.GetObject("_16x16_Ausrichten_Vertikal_Unten", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap _16x16_Ausrichten_Vertikal_Zentriert {
            get {
                object obj = ResourceManager.GetObject("_16x16_Ausrichten_Vertikal_Zentriert", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap _16x16_Feld_Eigenschaften {
            get {
                object obj = ResourceManager.GetObject("_16x16_Feld_Eigenschaften", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap _16x16_Feld_Eigenschaften_2 {
            get {
                object obj = ResourceManager.GetObject("_16x16_Feld_Eigenschaften_2", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap _16x16_Feld_Neu {
            get {
                object obj = ResourceManager.GetObject("16x16 Feld Neu", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap _16x16_Größe_Anpassen_Breite {
            get {
                object obj = ResourceManager.GetObject("_16x16_Größe_Anpassen_Breite", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap _16x16_Größe_Anpassen_Breite1 {
            get {
                object obj = ResourceManager.GetObject("_16x16_Größe_Anpassen_Breite1", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap _16x16_Größe_Anpassen_Diagonale {
            get {
                object obj = ResourceManager.GetObject("_16x16_Größe_Anpassen_Diagonale", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap _16x16_Größe_Anpassen_Diagonale1 {
            get {
                object obj = ResourceManager.GetObject("_16x16_Größe_Anpassen_Diagonale1", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap _16x16_Größe_Anpassen_Höhe {
            get {
                object obj = ResourceManager.GetObject("_16x16_Größe_Anpassen_Höhe", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap _16x16_Größe_Anpassen_Höhe1 {
            get {
                object obj = ResourceManager.GetObject("_16x16_Größe_Anpassen_Höhe1", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap _16x16_Kein_Symbol {
            get {
                object obj = ResourceManager.GetObject("_16x16_Kein_Symbol", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap _16x16_Layer {
            get {
                object obj = ResourceManager.GetObject("_16x16_Layer", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap _16x16_Projekt_Öffnen {
            get {
                object obj = ResourceManager.GetObject("_16x16_Projekt_Öffnen", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap _16x16_Projekt_Speichern {
            get {
                object obj = ResourceManager.GetObject("_16x16_Projekt_Speichern", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap _16x16_Projekt_Speichern_Unter {
            get {
                object obj = ResourceManager.GetObject("_16x16_Projekt_Speichern_Unter", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap _16x16_Refresh {
            get {
                object obj = ResourceManager.GetObject("16x16 Refresh", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap _16x16_Reportfeld {
            get {
                object obj = ResourceManager.GetObject("_16x16_Reportfeld", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap _16x16_Sync {
            get {
                object obj = ResourceManager.GetObject("_16x16_Sync", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap _16x16_Sync_Reverse {
            get {
                object obj = ResourceManager.GetObject("_16x16_Sync_Reverse", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap _16x16_Update {
            get {
                object obj = ResourceManager.GetObject("_16x16_Update", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap _16x16_VDF_Wizard {
            get {
                object obj = ResourceManager.GetObject("16x16 VDF Wizard", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap _16x16_LANNETEC_Website {
            get {
                object obj = ResourceManager.GetObject("_16x16_LANNETEC_Website", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap _20x20_Farbfüller {
            get {
                object obj = ResourceManager.GetObject("_20x20_Farbfüller", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap _20x20_Markieren_Freihand {
            get {
                object obj = ResourceManager.GetObject("_20x20_Markieren_Freihand", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap _20x20_Markieren_Polygon {
            get {
                object obj = ResourceManager.GetObject("_20x20_Markieren_Polygon", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap _20x20_Markieren_Rechteck {
            get {
                object obj = ResourceManager.GetObject("_20x20_Markieren_Rechteck", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap _20x20_Pipette {
            get {
                object obj = ResourceManager.GetObject("_20x20_Pipette", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap _20x20_Radiergummi {
            get {
                object obj = ResourceManager.GetObject("_20x20_Radiergummi", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap _20x20_Redo {
            get {
                object obj = ResourceManager.GetObject("_20x20_Redo", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap _20x20_Stift {
            get {
                object obj = ResourceManager.GetObject("_20x20_Stift", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap _20x20_Undo {
            get {
                object obj = ResourceManager.GetObject("_20x20_Undo", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap _20x20_Zoom16x {
            get {
                object obj = ResourceManager.GetObject("_20x20_Zoom16x", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap _20x20_Zoom1x {
            get {
                object obj = ResourceManager.GetObject("_20x20_Zoom1x", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap _20x20_Zoom2x {
            get {
                object obj = ResourceManager.GetObject("_20x20_Zoom2x", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap _20x20_Zoom4x {
            get {
                object obj = ResourceManager.GetObject("_20x20_Zoom4x", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap _20x20_Zoom8x {
            get {
                object obj = ResourceManager.GetObject("_20x20_Zoom8x", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap _24_em_cross {
            get {
                object obj = ResourceManager.GetObject("24-em-cross", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap _32x32_0007_Zeichnen_Modus_1 {
            get {
                object obj = ResourceManager.GetObject("_32x32_0007_Zeichnen_Modus_1", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap _32x32_0028_Bild_Neu_3 {
            get {
                object obj = ResourceManager.GetObject("32x32_0028_Bild-Neu-3", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap _32x32_0029_Bild_Neu_2 {
            get {
                object obj = ResourceManager.GetObject("32x32_0029_Bild-Neu-2", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap _32x32_0030_Bild_Neu_1 {
            get {
                object obj = ResourceManager.GetObject("32x32_0030_Bild-Neu-1", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap _32x32_0031_Hilfe {
            get {
                object obj = ResourceManager.GetObject("_32x32_0031_Hilfe", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap _32x32_Container_Neu {
            get {
                object obj = ResourceManager.GetObject("_32x32_Container_Neu", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap _32x32_Datenbank_Refresh {
            get {
                object obj = ResourceManager.GetObject("_32x32_Datenbank_Refresh", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap _32x32_Feld_Löschen {
            get {
                object obj = ResourceManager.GetObject("_32x32_Feld_Löschen", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap _32x32_Kein_Symbol {
            get {
                object obj = ResourceManager.GetObject("_32x32_Kein_Symbol", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap _32x32_Refresh {
            get {
                object obj = ResourceManager.GetObject("32x32 Refresh", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap _32x32_Save_Question {
            get {
                object obj = ResourceManager.GetObject("_32x32_Save_Question", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap Abort {
            get {
                object obj = ResourceManager.GetObject("Abort", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap AddLanguage {
            get {
                object obj = ResourceManager.GetObject("AddLanguage", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap alarm_ack {
            get {
                object obj = ResourceManager.GetObject("alarm_ack", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap alarm_new {
            get {
                object obj = ResourceManager.GetObject("alarm_new", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static string alarms_table {
            get {
                return ResourceManager.GetString("alarms_table", resourceCulture);
            }
        }
        
        internal static System.Drawing.Bitmap Analog_Balken {
            get {
                object obj = ResourceManager.GetObject("Analog_Balken", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap apple_touch_icon_precomposed {
            get {
                object obj = ResourceManager.GetObject("apple_touch_icon_precomposed", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap Applikation_Ende {
            get {
                object obj = ResourceManager.GetObject("Applikation_Ende", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap arrow_down_default_noreflection {
            get {
                object obj = ResourceManager.GetObject("arrow_down_default_noreflection", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap arrow_rotate_clockwise {
            get {
                object obj = ResourceManager.GetObject("arrow_rotate_clockwise", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }

        internal static System.Drawing.Bitmap arrow_up_default_noreflection {
            get {
                object obj = ResourceManager.GetObject("arrow_up_default_noreflection", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap ASCII_Zeichenkette {
            get {
                object obj = ResourceManager.GetObject("ASCII_Zeichenkette", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }

        internal static System.Drawing.Bitmap Aufruf {
            get {
                object obj = ResourceManager.GetObject("Aufruf", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap authError {
            get {
                object obj = ResourceManager.GetObject("authError", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap Bezeichnung {
            get {
                object obj = ResourceManager.GetObject("Bezeichnung", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap Bild_Editieren_16_16 {
            get {
                object obj = ResourceManager.GetObject("Bild_Editieren_16_16", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap Bild_Liste_16_16 {
            get {
                object obj = ResourceManager.GetObject("Bild_Liste_16_16", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }

        internal static System.Drawing.Bitmap Bild_Liste_32_32 {
            get {
                object obj = ResourceManager.GetObject("Bild_Liste_32_32", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap Bild_löschen_32x32 {
            get {
                object obj = ResourceManager.GetObject("Bild_löschen_32x32", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap Bild_Neu_16_16 {
            get {
                object obj = ResourceManager.GetObject("Bild_Neu_16_16", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap Bildformat {
            get {
                object obj = ResourceManager.GetObject("Bildformat", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap BINOCULR {
            get {
                object obj = ResourceManager.GetObject("BINOCULR", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap Bitschalter {
            get {
                object obj = ResourceManager.GetObject("Bitschalter", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap btnCancel_24 {
            get {
                object obj = ResourceManager.GetObject("btnCancel_24", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap btnOK_24 {
            get {
                object obj = ResourceManager.GetObject("btnOK_24", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap button_links_24 {
            get {
                object obj = ResourceManager.GetObject("button_links_24", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap button_links1 {
            get {
                object obj = ResourceManager.GetObject("button_links1", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap button_ok {
            get {
                object obj = ResourceManager.GetObject("button_ok", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap button_rechts {
            get {
                object obj = ResourceManager.GetObject("button_rechts", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap button_rechts1 {
            get {
                object obj = ResourceManager.GetObject("button_rechts1", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static string client_error {
            get {
                return ResourceManager.GetString("client_error", resourceCulture);
            }
        }
        
        internal static System.Drawing.Bitmap colorSelection {
            get {
                object obj = ResourceManager.GetObject("colorSelection", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap connecting_bubble {
            get {
                object obj = ResourceManager.GetObject("connecting_bubble", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static string connection_error {
            get {
                return ResourceManager.GetString("connection_error", resourceCulture);
            }
        }
        
        internal static System.Drawing.Bitmap Container_16_16 {
            get {
                object obj = ResourceManager.GetObject("Container_16_16", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap Container_Liste_16_16 {
            get {
                object obj = ResourceManager.GetObject("Container_Liste_16_16", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap Container_Liste_32_32 {
            get {
                object obj = ResourceManager.GetObject("Container_Liste_32_32", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap Container_Löschen_16_16 {
            get {
                object obj = ResourceManager.GetObject("Container_Löschen_16_16", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap Container_löschen_32x32 {
            get {
                object obj = ResourceManager.GetObject("Container_löschen_32x32", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap Container_Neu_16_16 {
            get {
                object obj = ResourceManager.GetObject("Container_Neu_16_16", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap CopyHS {
            get {
                object obj = ResourceManager.GetObject("CopyHS", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap Cursor_16_16 {
            get {
                object obj = ResourceManager.GetObject("Cursor_16_16", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap CutHS {
            get {
                object obj = ResourceManager.GetObject("CutHS", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap database {
            get {
                object obj = ResourceManager.GetObject("database", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap Datum {
            get {
                object obj = ResourceManager.GetObject("Datum", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap DB_Report {
            get {
                object obj = ResourceManager.GetObject("DB_Report", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }

        internal static System.Drawing.Bitmap DBPRO_Diagram {
            get {
                object obj = ResourceManager.GetObject("DBPRO_Diagram", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap DBPRO_Diagram_highlight {
            get {
                object obj = ResourceManager.GetObject("DBPRO_Diagram_highlight", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap DBPRO_Settings {
            get {
                object obj = ResourceManager.GetObject("DBPRO_Settings", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap DBPRO_Settings_highlight {
            get {
                object obj = ResourceManager.GetObject("DBPRO_Settings_highlight", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap DBPRO_Table {
            get {
                object obj = ResourceManager.GetObject("DBPRO_Table", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap DBPRO_Table_highlight {
            get {
                object obj = ResourceManager.GetObject("DBPRO_Table_highlight", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }

        internal static System.Drawing.Bitmap DBProvider {
            get {
                object obj = ResourceManager.GetObject("DBProvider", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap Delete {
            get {
                object obj = ResourceManager.GetObject("Delete", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap Dezimal {
            get {
                object obj = ResourceManager.GetObject("Dezimal", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap error_bubble {
            get {
                object obj = ResourceManager.GetObject("error_bubble", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap error_client_limit {
            get {
                object obj = ResourceManager.GetObject("error_client_limit", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap error_logout {
            get {
                object obj = ResourceManager.GetObject("error_logout", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap error_session_id {
            get {
                object obj = ResourceManager.GetObject("error_session_id", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap error_websockets {
            get {
                object obj = ResourceManager.GetObject("error_websockets", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap Farbe_ersetzen {
            get {
                object obj = ResourceManager.GetObject("Farbe_ersetzen", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap Farbverlauf_kein {
            get {
                object obj = ResourceManager.GetObject("Farbverlauf_kein", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Icon favicon {
            get {
                object obj = ResourceManager.GetObject("favicon", resourceCulture);
                return ((System.Drawing.Icon)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap FeatureUnavailable {
            get {
                object obj = ResourceManager.GetObject("FeatureUnavailable", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap firewall2 {
            get {
                object obj = ResourceManager.GetObject("firewall2", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap firewall21 {
            get {
                object obj = ResourceManager.GetObject("firewall21", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }

        internal static System.Drawing.Bitmap folder_home {
            get {
                object obj = ResourceManager.GetObject("folder_home", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap form_bg_password {
            get {
                object obj = ResourceManager.GetObject("form_bg_password", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap form_bg_username {
            get {
                object obj = ResourceManager.GetObject("form_bg_username", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap Form_Farbschalter {
            get {
                object obj = ResourceManager.GetObject("Form_Farbschalter", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }

        internal static System.Drawing.Bitmap Fragezeichen {
            get {
                object obj = ResourceManager.GetObject("Fragezeichen", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap Funktionsbaustein_e_32 {
            get {
                object obj = ResourceManager.GetObject("Funktionsbaustein_e_32", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap gesture_pan_bottom {
            get {
                object obj = ResourceManager.GetObject("gesture_pan_bottom", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap gesture_pan_left {
            get {
                object obj = ResourceManager.GetObject("gesture_pan_left", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap gesture_pan_right {
            get {
                object obj = ResourceManager.GetObject("gesture_pan_right", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap gesture_pan_top {
            get {
                object obj = ResourceManager.GetObject("gesture_pan_top", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap gesture_rotate {
            get {
                object obj = ResourceManager.GetObject("gesture_rotate", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap gesture_zoom {
            get {
                object obj = ResourceManager.GetObject("gesture_zoom", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap Get_Info {
            get {
                object obj = ResourceManager.GetObject("Get_Info", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap Hand {
            get {
                object obj = ResourceManager.GetObject("Hand", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap HandPointer {
            get {
                object obj = ResourceManager.GetObject("HandPointer", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }

        internal static System.Drawing.Bitmap Handsqueezed {
            get {
                object obj = ResourceManager.GetObject("Handsqueezed", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static string index {
            get {
                return ResourceManager.GetString("index", resourceCulture);
            }
        }
        
        internal static string jquery_min {
            get {
                return ResourceManager.GetString("jquery_min", resourceCulture);
            }
        }
        
        internal static string jquery_ui {
            get {
                return ResourceManager.GetString("jquery_ui", resourceCulture);
            }
        }
        
        internal static System.Drawing.Bitmap jquery_ui_bg_flat_0_aaaaaa_40x100 {
            get {
                object obj = ResourceManager.GetObject("jquery_ui_bg_flat_0_aaaaaa_40x100", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap jquery_ui_bg_flat_75_ffffff_40x100 {
            get {
                object obj = ResourceManager.GetObject("jquery_ui_bg_flat_75_ffffff_40x100", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap jquery_ui_bg_glass_65_ffffff_1x400 {
            get {
                object obj = ResourceManager.GetObject("jquery_ui_bg_glass_65_ffffff_1x400", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap jquery_ui_bg_glass_75_dadada_1x400 {
            get {
                object obj = ResourceManager.GetObject("jquery_ui_bg_glass_75_dadada_1x400", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap jquery_ui_bg_glass_75_e6e6e6_1x400 {
            get {
                object obj = ResourceManager.GetObject("jquery_ui_bg_glass_75_e6e6e6_1x400", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap jquery_ui_bg_highlight_soft_75_cccccc_1x100 {
            get {
                object obj = ResourceManager.GetObject("jquery_ui_bg_highlight_soft_75_cccccc_1x100", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap jquery_ui_icons_222222_256x240 {
            get {
                object obj = ResourceManager.GetObject("jquery_ui_icons_222222_256x240", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap jquery_ui_icons_454545_256x240 {
            get {
                object obj = ResourceManager.GetObject("jquery_ui_icons_454545_256x240", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap jquery_ui_icons_888888_256x240 {
            get {
                object obj = ResourceManager.GetObject("jquery_ui_icons_888888_256x240", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static string jquery_ui_min {
            get {
                return ResourceManager.GetString("jquery_ui_min", resourceCulture);
            }
        }
        
        internal static System.Drawing.Bitmap Kreiszeiger {
            get {
                object obj = ResourceManager.GetObject("Kreiszeiger", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap Liniendiagramm {
            get {
                object obj = ResourceManager.GetObject("Liniendiagramm", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap Linienformat {
            get {
                object obj = ResourceManager.GetObject("Linienformat", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap Linienschreiber {
            get {
                object obj = ResourceManager.GetObject("Linienschreiber", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }

        internal static string loading {
            get {
                return ResourceManager.GetString("loading", resourceCulture);
            }
        }
        
        internal static System.Drawing.Icon Lock {
            get {
                object obj = ResourceManager.GetObject("Lock", resourceCulture);
                return ((System.Drawing.Icon)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap login_key {
            get {
                object obj = ResourceManager.GetObject("login_key", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static string logout {
            get {
                return ResourceManager.GetString("logout", resourceCulture);
            }
        }
        
        internal static System.Drawing.Bitmap LogView_Menu_Left {
            get {
                object obj = ResourceManager.GetObject("LogView_Menu_Left", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap LogView_Menu_Left_CE {
            get {
                object obj = ResourceManager.GetObject("LogView_Menu_Left_CE", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap LogView_Menu_NotificationLog_2 {
            get {
                object obj = ResourceManager.GetObject("LogView_Menu_NotificationLog_2", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap LogView_Menu_NotificationLog_CE_2 {
            get {
                object obj = ResourceManager.GetObject("LogView_Menu_NotificationLog_CE_2", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap LogView_Menu_SysLog_2 {
            get {
                object obj = ResourceManager.GetObject("LogView_Menu_SysLog_2", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap LogView_Menu_SysLog_CE_2 {
            get {
                object obj = ResourceManager.GetObject("LogView_Menu_SysLog_CE_2", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap LogView_TableHeader {
            get {
                object obj = ResourceManager.GetObject("LogView_TableHeader", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap Lupe {
            get {
                object obj = ResourceManager.GetObject("Lupe", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap Mediafeld {
            get {
                object obj = ResourceManager.GetObject("Mediafeld", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap Meldestatistik {
            get {
                object obj = ResourceManager.GetObject("Meldestatistik", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }

        internal static System.Drawing.Bitmap Meldetext {
            get {
                object obj = ResourceManager.GetObject("Meldetext", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap Menüfeld {
            get {
                object obj = ResourceManager.GetObject("Menüfeld", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }

        internal static System.Drawing.Bitmap Menüschalter {
            get {
                object obj = ResourceManager.GetObject("Menüschalter", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static string moment_min {
            get {
                return ResourceManager.GetString("moment_min", resourceCulture);
            }
        }
        
        internal static System.Drawing.Bitmap move {
            get {
                object obj = ResourceManager.GetObject("move", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap NameList_Edit {
            get {
                object obj = ResourceManager.GetObject("NameList_Edit", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap NameList_Select {
            get {
                object obj = ResourceManager.GetObject("NameList_Select", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap Network_Client_2_schwarz_32px {
            get {
                object obj = ResourceManager.GetObject("Network-Client-2_schwarz_32px", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap Network_Client_2_weiss_32px {
            get {
                object obj = ResourceManager.GetObject("Network-Client-2_weiss_32px", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap NEU {
            get {
                object obj = ResourceManager.GetObject("NEU", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap no {
            get {
                object obj = ResourceManager.GetObject("no", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap node_tree_16 {
            get {
                object obj = ResourceManager.GetObject("node_tree_16", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }

        internal static string normalize {
            get {
                return ResourceManager.GetString("normalize", resourceCulture);
            }
        }
        
        internal static System.Drawing.Bitmap NoSymbol {
            get {
                object obj = ResourceManager.GetObject("NoSymbol", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap NOTE07 {
            get {
                object obj = ResourceManager.GetObject("NOTE07", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }

        internal static System.Drawing.Bitmap PasteHS {
            get {
                object obj = ResourceManager.GetObject("PasteHS", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap Pictures_FormFarbschalter_pfeil {
            get {
                object obj = ResourceManager.GetObject("Pictures_FormFarbschalter_pfeil", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap plus {
            get {
                object obj = ResourceManager.GetObject("plus", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap Pro_Format {
            get {
                object obj = ResourceManager.GetObject("Pro_Format", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap ProgressAnimated {
            get {
                object obj = ResourceManager.GetObject("ProgressAnimated", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap Projekt_löschen {
            get {
                object obj = ResourceManager.GetObject("Projekt_löschen", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap Protokoll_Block {
            get {
                object obj = ResourceManager.GetObject("Protokoll_Block", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap Redo_32_32 {
            get {
                object obj = ResourceManager.GetObject("Redo_32_32", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap RemoveLanguage {
            get {
                object obj = ResourceManager.GetObject("RemoveLanguage", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }

        internal static System.Drawing.Bitmap rename {
            get {
                object obj = ResourceManager.GetObject("rename", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap ReportFeld {
            get {
                object obj = ResourceManager.GetObject("ReportFeld", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap Rezept_Laden {
            get {
                object obj = ResourceManager.GetObject("Rezept_Laden", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap Rezept_Löschen {
            get {
                object obj = ResourceManager.GetObject("Rezept_Löschen", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap Rezept_Speichern {
            get {
                object obj = ResourceManager.GetObject("Rezept_Speichern", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap rotate {
            get {
                object obj = ResourceManager.GetObject("rotate", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap Rubberband1 {
            get {
                object obj = ResourceManager.GetObject("Rubberband1", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap Rubberband2 {
            get {
                object obj = ResourceManager.GetObject("Rubberband2", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap RunProject_24 {
            get {
                object obj = ResourceManager.GetObject("RunProject_24", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }

        internal static System.Drawing.Bitmap Schalter {
            get {
                object obj = ResourceManager.GetObject("Schalter", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static string session_invalid {
            get {
                return ResourceManager.GetString("session_invalid", resourceCulture);
            }
        }
        
        internal static System.Drawing.Bitmap settings_default {
            get {
                object obj = ResourceManager.GetObject("settings_default", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap shaperotateclockwise {
            get {
                object obj = ResourceManager.GetObject("shaperotateclockwise", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }

        internal static System.Drawing.Bitmap Skala {
            get {
                object obj = ResourceManager.GetObject("Skala", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }

        internal static string style {
            get {
                return ResourceManager.GetString("style", resourceCulture);
            }
        }
        
        internal static string style_ie {
            get {
                return ResourceManager.GetString("style_ie", resourceCulture);
            }
        }
        
        internal static System.Drawing.Bitmap Symbolanimation {
            get {
                object obj = ResourceManager.GetObject("Symbolanimation", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap Symbolleiste_Verlauf {
            get {
                object obj = ResourceManager.GetObject("Symbolleiste_Verlauf", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap Symbolmanager_32 {
            get {
                object obj = ResourceManager.GetObject("Symbolmanager_32", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap Systemfeld {
            get {
                object obj = ResourceManager.GetObject("Systemfeld", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap Tabelle {
            get {
                object obj = ResourceManager.GetObject("Tabelle", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap Tastentransfer {
            get {
                object obj = ResourceManager.GetObject("Tastentransfer", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap Taster {
            get {
                object obj = ResourceManager.GetObject("Taster", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap text_columns_16 {
            get {
                object obj = ResourceManager.GetObject("text_columns_16", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap text_export {
            get {
                object obj = ResourceManager.GetObject("text_export", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap text_import {
            get {
                object obj = ResourceManager.GetObject("text_import", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap text_markused {
            get {
                object obj = ResourceManager.GetObject("text_markused", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }

        internal static System.Drawing.Bitmap Textformat_übertragen {
            get {
                object obj = ResourceManager.GetObject("Textformat_übertragen", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap Textreport {
            get {
                object obj = ResourceManager.GetObject("Textreport", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap Undo_32_32 {
            get {
                object obj = ResourceManager.GetObject("Undo_32_32", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap VarWiz_Add {
            get {
                object obj = ResourceManager.GetObject("VarWiz_Add", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap VarWiz_Add2 {
            get {
                object obj = ResourceManager.GetObject("VarWiz_Add2", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap callaro_background_blue1 {
            get {
                object obj = ResourceManager.GetObject("callaro_background_blue1", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }

        internal static System.Drawing.Bitmap callaro_logo_trans {
            get {
                object obj = ResourceManager.GetObject("callaro_logo_trans", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }

        internal static System.Drawing.Bitmap CALLARO_SplashScreen {
            get {
                object obj = ResourceManager.GetObject("CALLARO_SplashScreen", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap Verhaeltnis_Diagramm_20 {
            get {
                object obj = ResourceManager.GetObject("Verhaeltnis_Diagramm_20", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap LANNETEC_Logo_2008 {
            get {
                object obj = ResourceManager.GetObject("LANNETEC_Logo_2008", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }

        internal static System.Drawing.Bitmap LANNETEC_Logo_2008_weiss {
            get {
                object obj = ResourceManager.GetObject("LANNETEC_Logo_2008_weiss", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }

        internal static System.Drawing.Bitmap LANNETEC_Logo_2020_90 {
            get {
                object obj = ResourceManager.GetObject("LANNETEC-Logo-2020_90", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap LanneTecPaint_Discard {
            get {
                object obj = ResourceManager.GetObject("LanneTecPaint_Discard", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap LanneTecPaint_Farbverlauf_diagonal1 {
            get {
                object obj = ResourceManager.GetObject("LanneTecPaint_Farbverlauf_diagonal1", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap LanneTecPaint_Farbverlauf_diagonal2 {
            get {
                object obj = ResourceManager.GetObject("LanneTecPaint_Farbverlauf_diagonal2", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap LanneTecPaint_Farbverlauf_horizontal {
            get {
                object obj = ResourceManager.GetObject("LanneTecPaint_Farbverlauf_horizontal", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap LanneTecPaint_Farbverlauf_vertikal {
            get {
                object obj = ResourceManager.GetObject("LanneTecPaint_Farbverlauf_vertikal", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap LanneTecPaint_Füllung {
            get {
                object obj = ResourceManager.GetObject("LanneTecPaint_Füllung", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap LanneTecPaint_FüllungRahmen {
            get {
                object obj = ResourceManager.GetObject("LanneTecPaint_FüllungRahmen", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap LanneTecPaint_Rahmen {
            get {
                object obj = ResourceManager.GetObject("LanneTecPaint_Rahmen", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }

        internal static System.Drawing.Bitmap warning {
            get {
                object obj = ResourceManager.GetObject("warning", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap Web {
            get {
                object obj = ResourceManager.GetObject("Web", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }

        internal static System.Drawing.Bitmap wrench_16_16 {
            get {
                object obj = ResourceManager.GetObject("wrench_16_16", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }

        internal static string ws_error {
            get {
                return ResourceManager.GetString("ws_error", resourceCulture);
            }
        }
        
        internal static System.Drawing.Bitmap Zeit {
            get {
                object obj = ResourceManager.GetObject("Zeit", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap Zeitleiste_a_20 {
            get {
                object obj = ResourceManager.GetObject("Zeitleiste_a_20", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
    }
}
