/*
 * Supplies shared behaviour for the abstract Feld base, a PictureBox subclass. OnPaint layers
 * lock, multi-selection and IntelliVDF overlays over the control and then calls SetRegion, while
 * RoundingInvalid decides whether a rounding level fits the field's shorter side. ConvertTo and
 * Copy build new field objects, mostly by passing the snapshot from toOldFeldDaten to the
 * constructor of the chosen concrete class. Extra copying covers Schalter/Taster conversions,
 * Container copies, language fonts and the status address. getTypeProperties, GetTypeProperty and
 * numericValue map a field to reflection data or to an integer code by runtime class or display
 * text. GetHTML gives subclasses an empty default.
 */
using System;
using System.Drawing;
using System.Text;
using System.Windows.Forms;
using ValvoTra.My;
using Microsoft.VisualBasic;

namespace ValvoTra
{
    // Basisklasse für alle Grafik-Komponenten
    public abstract partial class Feld : PictureBox
    {
        /// <summary>
        /// Paints the state overlays in a fixed order so that later layers sit on top of earlier
        /// ones: first the lock frame and icon, then the hatched multi-selection tint, then the
        /// IntelliVDF gradient and check mark, and last the SetRegion call. Every step runs inside
        /// one try block. An exception from any drawing call or from SetRegion is written to the
        /// error log and swallowed. Whatever was drawn before the failure stays on screen, and the
        /// remaining layers are skipped for that paint.
        /// </summary>
        protected override void OnPaint(PaintEventArgs pe)
        {
            try
            {
                // The lock decoration only adds drawing on top of the control. It changes no field
                // state, so isFixed can be toggled freely and takes effect on the next repaint.
                if (isFixed)
                {
                    // The Graphics object belongs to the paint event and is only borrowed here.
                    // rect spans the whole control from (0,0) with the current Width and Height,
                    // so the locked frame follows every resize.
                    Graphics g = pe.Graphics;
                    Rectangle rect = new Rectangle(0, 0, Width, Height);

                    // Fixiert (Lock)
                    ControlPaint.DrawLockedFrame(g, rect, true);
                    // The lock icon is drawn into the bottom-right 16×16 corner. For a 100×40
                    // field it covers x 84 to 99 and y 24 to 39. On a field narrower or lower than
                    // 16 pixels the origin becomes negative, and the part outside the control is
                    // clipped away.
                    g.DrawIcon(My.Resources.Resources.Lock, new Rectangle(Width - 16, Height - 16, 16, 16));
                }

                // Multi-Markierung
                if (isMarkiert)
                {
                    // An alpha of 120 out of 255 makes the hatch lines a little under half opaque,
                    // so the field content stays readable beneath them. The Transparent background
                    // colour leaves the gaps between the diagonal lines unpainted instead of
                    // filling them.
                    Color c = Color.FromArgb(120, 123, 180, 217);
                    Color c2 = Color.Transparent;
                    System.Drawing.Drawing2D.HatchStyle hs = System.Drawing.Drawing2D.HatchStyle.WideUpwardDiagonal;

                    // A new HatchBrush is created on every paint that shows the multi-selection
                    // mark. It uses wide upward diagonal lines in the tinted foreground colour
                    // over the transparent background.
                    System.Drawing.Drawing2D.HatchBrush b = new System.Drawing.Drawing2D.HatchBrush(hs, c, c2);

                    // The hatch covers the full Width×Height from the origin, so it lies over the
                    // lock frame and icon when both states are active at once.
                    pe.Graphics.FillRectangle(b, 0, 0, Width, Height);

                    // The brush is released right after its single fill because it holds a native
                    // GDI+ handle, and a fresh one is created on the next paint. Setting the local
                    // to null afterwards has no further effect.
                    b.Dispose();
                    b = null;
                }

                // The IntelliVDF flag is cleared, not merely hidden, whenever the global switch is
                // off during a paint. Because this runs on every repaint, any field repainted
                // while the feature is off loses its mark. Switching GlobalFile.IntelliVDFActive
                // back on later does not restore the mark; it must be set again.
                if (!GlobalFile.IntelliVDFActive)
                {
                    IsIntelliVDFMarked = false;
                }

                // IntelliVDF Markierung
                if (IsIntelliVDFMarked)
                {
                    // The four corners trace the control's outline clockwise. The
                    // PathGradientBrush uses this closed path as its outer boundary and the centre
                    // of the path as the gradient's centre.
                    Point[] points =
                    {
                        new Point(0, 0),
                        new Point(Width, 0),
                        new Point(Width, Height),
                        new Point(0, Height)
                    };

                    // The using block disposes the gradient brush when the block ends. This also
                    // happens when FillRectangle throws and control jumps to the catch at the end
                    // of OnPaint.
                    using (System.Drawing.Drawing2D.PathGradientBrush pgb = new System.Drawing.Drawing2D.PathGradientBrush(points))
                    {
                        // For a PathGradientBrush, position 0.0 in InterpolationColors is the
                        // boundary and 1.0 is the centre. The two positions therefore fade from
                        // the edge colour straight to the centre colour with no stops in between.
                        System.Drawing.Drawing2D.ColorBlend blend = new System.Drawing.Drawing2D.ColorBlend(2);
                        blend.Positions[0] = 0.0F;
                        blend.Positions[1] = 1.0F;

                        // The Colors array must hold as many entries as Positions, here two.
                        // LightBlue at alpha 150 shades the edges and Transparent leaves the
                        // middle clear, so the field looks lit from its border inwards.
                        blend.Colors = new Color[] { Color.FromArgb(150, Color.LightBlue), Color.Transparent };

                        pgb.InterpolationColors = blend;

                        // FocusScales of 0.3 stretches the centre colour over an inner area 30
                        // percent of the path's width and height instead of a single point. On a
                        // 100×60 field roughly a 30×18 core around the centre stays fully
                        // transparent, and the tint builds up only across the outer band.
                        pgb.FocusScales = new PointF(0.3f, 0.3f);

                        // The gradient is drawn over ClientRectangle. It lies above both the lock
                        // decoration and the hatch when those are present.
                        pe.Graphics.FillRectangle(pgb, ClientRectangle);
                    }
                    // Markierung NUR anzeigen, wenn das Feld größeer als 16 Pixel ist
                    if (this.Width >= 18 & this.Height >= 18)
                    {
                        // The 16×16 check mark sits two pixels in from the right and bottom edges,
                        // at (Width−18, Height−18). The 18-pixel test keeps both coordinates at
                        // zero or above. Example: a 40×30 field gets the icon at (22,12), while a
                        // 17-pixel-wide field gets the gradient but no icon.
                        pe.Graphics.DrawImage(My.Resources.Resources.btnOK_24, Width - 18, Height - 18, 16, 16);
                    }
                }

                // SetRegion runs at the end of every paint that gets this far, after all overlays
                // are drawn, so its work is redone on each repaint. If an earlier step throws,
                // SetRegion is skipped for that paint.
                SetRegion();
            }
            catch (Exception ex)
            {
                // The full exception text, including the stack trace, goes to the error log and
                // nothing is rethrown. A paint error therefore never reaches the WinForms message
                // loop, and the field simply shows whatever was drawn before the failure.
                GlobalFile.WriteToErrorLog(ex.ToString());
            }
        }

        // Fängt Fehler im Falle zu schmaler oder zu breiter Felder ab
        protected bool RoundingInvalid(int rounding)
        {
            // Measures against the shorter side: Width when the field is taller than it is wide,
            // otherwise Height. Level 1 needs at least 16 pixels, level 2 needs 32 and level 3
            // needs 60; below that the method returns true. Level 4 is accepted for any size.
            // Every other value, including 0 and negatives, counts as invalid. Example: a 40×100
            // field with level 3 gives 40 < 60, so true; with level 2, 40 ≥ 32 gives false.
            if (this.Height > this.Width)
            {
                switch (rounding)
                {
                    case 1:
                        return this.Width < 16 ? true : false;
                    case 2:
                        return this.Width < 32 ? true : false;
                    case 3:
                        return this.Width < 60 ? true : false;
                    case 4:
                        // Level 4 never reports a problem, even for a field only one pixel wide.
                        return false;
                    default:
                        // Any level outside 1 to 4 is reported as invalid whatever the size, so
                        // callers cannot use an unknown level on any field.
                        return true;
                }
            }
            else
            {
                // This branch also covers square fields, where Height equals Width. A 50×50 field
                // passes level 2 (50 ≥ 32) but fails level 3 (50 < 60).
                switch (rounding)
                {
                    case 1:
                        return this.Height < 16 ? true : false;
                    case 2:
                        return this.Height < 32 ? true : false;
                    case 3:
                        return this.Height < 60 ? true : false;
                    case 4:
                        return false;
                    default:
                        return true;
                }
            }
        }

        /// <summary>
        /// Returns a new field of the requested type built from this field's toOldFeldDaten
        /// snapshot. This instance is not replaced, so the caller has to put the returned object in
        /// its place. Most cases pass the snapshot straight to the target constructor, so only what
        /// that snapshot carries survives the conversion. Between Taster and Schalter, Farbwahl is
        /// also copied and Ausrichtung remapped. Asking for the field's own type still yields a
        /// fresh instance.
        /// </summary>
        public Feld ConvertTo(Feldtypen fType)
        {
            // Nf is only a second name for this, used for the type tests and casts in the Schalter
            // and Taster cases.
            Feld Nf = this;
            switch (fType)
            {
                // Each snapshot-based case calls toOldFeldDaten only inside the branch taken, so
                // exactly one snapshot is made per conversion.
                case Feldtypen.FormFarbSchalter:
                    return new Feld_FormFarbSchalter(this.toOldFeldDaten());
                case Feldtypen.Schalter:
                    // Only a Feld_Taster source gets the extra Farbwahl and Ausrichtung handling.
                    // Any other source converting to Schalter goes through the plain snapshot
                    // constructor in the else branch.
                    if (Nf is Feld_Taster)
                    {
                        Feld_Schalter NfS = new Feld_Schalter(this.toOldFeldDaten());
                        // The loop length comes from the new Schalter's Farbwahl list, and each
                        // entry is read from the Taster's list at the same index. The source must
                        // therefore hold at least as many colour entries as the freshly built
                        // Schalter; otherwise the indexer throws and no field is returned.
                        for (int Index = 0, loopTo = NfS.Farbwahl.Count - 1; Index <= loopTo; Index++)
                            NfS.Farbwahl[Index] = ((Feld_Taster)Nf).Farbwahl[Index];
                        // After construction, Eingabefeld is forced to true and Faktor to 1. This
                        // overrides whatever values the snapshot gave these two properties.
                        NfS.Eingabefeld = true;
                        NfS.Faktor = 1f;
                        // Ausrichtung values 0 and 1 are swapped between the two types, 2 is kept,
                        // and any other value becomes 1. Example: a Taster with Ausrichtung 0
                        // becomes a Schalter with 1, and a Taster with 5 also becomes a Schalter
                        // with 1.
                        switch (((Feld_Taster)Nf).Ausrichtung)
                        {
                            case 0:
                                {
                                    NfS.Ausrichtung = 1;
                                    break;
                                }
                            case 1:
                                {
                                    NfS.Ausrichtung = 0;
                                    break;
                                }
                            case 2:
                                {
                                    NfS.Ausrichtung = 2;
                                    break;
                                }
                            default:
                                {
                                    NfS.Ausrichtung = 1;
                                    break;
                                }
                        }
                        return NfS;
                    }
                    else
                        return new Feld_Schalter(this.toOldFeldDaten());
                case Feldtypen.BitSchalter:
                    return new Feld_BitSchalter(this.toOldFeldDaten());
                case Feldtypen.Dezimal:
                    return new Feld_Dezimal(this.toOldFeldDaten());
                case Feldtypen.Analog_Balken:
                    return new Feld_AnalogBalken(this.toOldFeldDaten());
                case Feldtypen.MeldeText:
                    return new Feld_MeldeText(this.toOldFeldDaten());
                case Feldtypen.Menü:
                    return new Feld_Menü(this.toOldFeldDaten());
                case Feldtypen.Aufruf:
                    return new Feld_Aufruf(this.toOldFeldDaten());
                case Feldtypen.Applikation_Ende:
                    return new Feld_ApplikationEnde(this.toOldFeldDaten());
                case Feldtypen.TextReport:
                    return new Feld_TextReport(this.toOldFeldDaten());
                case Feldtypen.Rezept_Speichern:
                    return new Feld_RezeptSpeichern(this.toOldFeldDaten());
                case Feldtypen.Rezept_Laden:
                    return new Feld_RezeptLaden(this.toOldFeldDaten());
                case Feldtypen.Rezept_Löschen:
                    return new Feld_RezeptLöschen(this.toOldFeldDaten());
                case Feldtypen.Zeit:
                    return new Feld_Zeit(this.toOldFeldDaten());
                case Feldtypen.Datum:
                    return new Feld_Datum(this.toOldFeldDaten());
                case Feldtypen.Ascii:
                    return new Feld_ASCII(this.toOldFeldDaten());
                case Feldtypen.Linien_Animation:
                    return new Feld_LinienAnimation(this.toOldFeldDaten());
                case Feldtypen.Taster:
                    // This mirrors the Schalter case. A Feld_Schalter source gets its Farbwahl
                    // entries copied by index into the new Taster, and its Ausrichtung is remapped
                    // with the same 0↔1 swap. Eingabefeld and Faktor are not changed in this
                    // direction.
                    if (Nf is Feld_Schalter)
                    {
                        // Feld_Taster's constructor takes the snapshot by ref, so the snapshot is
                        // held in a local first. The constructor may overwrite that local, which
                        // is discarded afterwards.
                        cOldFeldDaten FD = this.toOldFeldDaten();
                        Feld_Taster NfT = new Feld_Taster(ref FD);
                        // As in the Schalter case, the bound comes from the new Taster's Farbwahl
                        // count. The source Schalter must provide an entry at every one of those
                        // indexes.
                        for (int Index = 0, loopTo1 = NfT.Farbwahl.Count - 1; Index <= loopTo1; Index++)
                            NfT.Farbwahl[Index] = ((Feld_Schalter)Nf).Farbwahl[Index];
                        // Ausrichtung is read here through a cast of this instead of Nf; both
                        // names refer to the same object.
                        switch (((Feld_Schalter)this).Ausrichtung)
                        {
                            case 0:
                                {
                                    NfT.Ausrichtung = 1;
                                    break;
                                }
                            case 1:
                                {
                                    NfT.Ausrichtung = 0;
                                    break;
                                }
                            case 2:
                                {
                                    NfT.Ausrichtung = 2;
                                    break;
                                }
                            default:
                                {
                                    NfT.Ausrichtung = 1;
                                    break;
                                }
                        }
                        return NfT;
                    }
                    else
                    {
                        // The by-ref constructor parameter again needs a variable, so the snapshot
                        // cannot be passed inline as in the other cases.
                        cOldFeldDaten FD = this.toOldFeldDaten();
                        return new Feld_Taster(ref FD);
                    }
                case Feldtypen.ProFormat:
                    return new Feld_ProFormat(this.toOldFeldDaten());
                case Feldtypen.Linien_Diagramm:
                    return new Feld_LinienDiagramm(this.toOldFeldDaten());
                case Feldtypen.Symbol_animation:
                    return new Feld_SymbolAnimation(this.toOldFeldDaten());
                case Feldtypen.BildFormat:
                    return new Feld_BildFormat(this.toOldFeldDaten());
                case Feldtypen.Tastentransfer:
                    return new Feld_Tastentransfer(this.toOldFeldDaten());
                case Feldtypen.DBReport:
                    return new Feld_DBReport(this.toOldFeldDaten());
                case Feldtypen.ProtokollBlock:
                    return new Feld_Protokollblock(this.toOldFeldDaten());
                case Feldtypen.KreisZeiger:
                    return new Feld_KreisZeiger(this.toOldFeldDaten());
                case Feldtypen.Meldestatistik:
                    return new Feld_MeldeStatistik(this.toOldFeldDaten());
                case Feldtypen.Tabelle:
                    return new Feld_Tabelle(this.toOldFeldDaten());
                case Feldtypen.Bezeichnung:
                    return new Feld_Bezeichnung(this.toOldFeldDaten());
                case Feldtypen.MenüSchalter:
                    return new Feld_MenüSchalter(this.toOldFeldDaten());
                case Feldtypen.MediaFeld:
                    return new Feld_Media(this.toOldFeldDaten());
                // DBReportPro, Skala, DBDataProvider, Systemfeld and LogView are class names
                // without the Feld_ prefix, but they are built in the same way from the snapshot.
                case Feldtypen.DBReportPro:
                    return new DBReportPro(this.toOldFeldDaten());
                case Feldtypen.Skala:
                    return new Skala(this.toOldFeldDaten());
                case Feldtypen.DBDataProvider:
                    return new DBDataProvider(this.toOldFeldDaten());
                case Feldtypen.Systemfeld:
                    return new Systemfeld(this.toOldFeldDaten());
                case Feldtypen.LogView:
                    return new LogView(this.toOldFeldDaten());
                case Feldtypen.Chart:
                    return new Feld_Chart(this.toOldFeldDaten());
                case Feldtypen.TimeLine:
                    return new Feld_TimeLine(this.toOldFeldDaten());
            }
            // Any Feldtypen value without a case above ends here. A localized warning box is
            // shown, and because MsgBox is modal the call blocks until the user closes it. The
            // method then returns null, which callers must check before using the result.
            Interaction.MsgBox(GlobalFile.Language.GetString("*fieldNotConverted"), MsgBoxStyle.Exclamation, null);
            return null;
        }

        /// <summary>
        /// Creates a new field of the same concrete class and stores it in the caller's variable
        /// through ref. The object previously held there is neither disposed nor changed. Most
        /// classes are rebuilt from one toOldFeldDaten snapshot, while Container is copied property
        /// by property. Afterwards the extra language fonts, BackupPosition and a newly built
        /// StatusAdresse are applied on top of what the constructor produced. For a class that no
        /// test matches, the method returns before that step.
        /// </summary>
        public void Copy(ref Feld tarField)
        {
            // The snapshot is taken up front for every class, including a Container, whose branch
            // does not use it.
            cOldFeldDaten feldD = this.toOldFeldDaten();
            bool classType = true;
            // classType is always true, so each comparison of the form "classType == this is X" is
            // simply "this is X". The is test also matches subclasses, so the first listed class
            // that this equals or derives from decides the branch. If one listed class inherits
            // from another, the order of these tests matters.
            if (classType == this is Feld_FormFarbSchalter)
            {
                tarField = new Feld_FormFarbSchalter(feldD);
            }
            else
            {
                if (classType == this is Feld_Schalter)
                {
                    tarField = new Feld_Schalter(feldD);
                }
                else
                {
                    if (classType == this is Feld_BitSchalter)
                    {
                        tarField = new Feld_BitSchalter(feldD);
                    }
                    else
                    {
                        if (classType == this is Feld_Dezimal)
                        {
                            tarField = new Feld_Dezimal(feldD);
                        }
                        else
                        {
                            if (classType == this is Feld_AnalogBalken)
                            {
                                tarField = new Feld_AnalogBalken(feldD);
                            }
                            else
                            {
                                if (classType == this is Feld_MeldeText)
                                {
                                    tarField = new Feld_MeldeText(feldD);
                                }
                                else
                                {
                                    if (classType == this is Feld_Menü)
                                    {
                                        tarField = new Feld_Menü(feldD);
                                    }
                                    else
                                    {
                                        if (classType == this is Feld_Aufruf)
                                        {
                                            tarField = new Feld_Aufruf(feldD);
                                        }
                                        else
                                        {
                                            if (classType == this is Feld_ApplikationEnde)
                                            {
                                                tarField = new Feld_ApplikationEnde(feldD);
                                            }
                                            else
                                            {
                                                if (classType == this is Feld_TextReport)
                                                {
                                                    tarField = new Feld_TextReport(feldD);
                                                }
                                                else
                                                {
                                                    if (classType == this is Feld_Zeit)
                                                    {
                                                        tarField = new Feld_Zeit(feldD);
                                                    }
                                                    else
                                                    {
                                                        if (classType == this is Feld_Datum)
                                                        {
                                                            tarField = new Feld_Datum(feldD);
                                                        }
                                                        else
                                                        {
                                                            if (classType == this is Feld_ASCII)
                                                            {
                                                                tarField = new Feld_ASCII(feldD);
                                                            }
                                                            else
                                                            {
                                                                if (classType == this is Feld_LinienAnimation)
                                                                {
                                                                    tarField = new Feld_LinienAnimation(feldD);
                                                                }
                                                                else
                                                                {
                                                                    // Feld_Taster is the only class in this chain whose
                                                                    // constructor takes the snapshot by ref. feldD may
                                                                    // be changed by that call, but it is not read again
                                                                    // afterwards.
                                                                    if (classType == this is Feld_Taster)
                                                                    {
                                                                        tarField = new Feld_Taster(ref feldD);
                                                                    }
                                                                    else
                                                                    {
                                                                        if (classType == this is Feld_LinienDiagramm)
                                                                        {
                                                                            tarField = new Feld_LinienDiagramm(feldD);
                                                                        }
                                                                        else
                                                                        {
                                                                            if (classType == this is Feld_SymbolAnimation)
                                                                            {
                                                                                tarField = new Feld_SymbolAnimation(feldD);
                                                                            }
                                                                            else
                                                                            {
                                                                                if (classType == this is Feld_BildFormat)
                                                                                {
                                                                                    tarField = new Feld_BildFormat(feldD);
                                                                                }
                                                                                else
                                                                                {
                                                                                    if (classType == this is Feld_Tastentransfer)
                                                                                    {
                                                                                        tarField = new Feld_Tastentransfer(feldD);
                                                                                    }
                                                                                    else
                                                                                    {
                                                                                        if (classType == this is Feld_DBReport)
                                                                                        {
                                                                                            tarField = new Feld_DBReport(feldD);
                                                                                        }
                                                                                        else
                                                                                        {
                                                                                            if (classType == this is Feld_Protokollblock)
                                                                                            {
                                                                                                tarField = new Feld_Protokollblock(feldD);
                                                                                            }
                                                                                            else
                                                                                            {
                                                                                                if (classType == this is Feld_KreisZeiger)
                                                                                                {
                                                                                                    tarField = new Feld_KreisZeiger(feldD);
                                                                                                }
                                                                                                else
                                                                                                {
                                                                                                    if (classType == this is Feld_MeldeStatistik)
                                                                                                    {
                                                                                                        tarField = new Feld_MeldeStatistik(feldD);
                                                                                                    }
                                                                                                    else
                                                                                                    {
                                                                                                        if (classType == this is Feld_Tabelle)
                                                                                                        {
                                                                                                            tarField = new Feld_Tabelle(feldD);
                                                                                                        }
                                                                                                        else
                                                                                                        {
                                                                                                            if (classType == this is Feld_MenüSchalter)
                                                                                                            {
                                                                                                                tarField = new Feld_MenüSchalter(feldD);
                                                                                                            }
                                                                                                            else
                                                                                                            {
                                                                                                                if (classType == this is Feld_Media)
                                                                                                                {
                                                                                                                    tarField = new Feld_Media(feldD);
                                                                                                                }
                                                                                                                else
                                                                                                                {
                                                                                                                    if (classType == this is Feld_Bezeichnung)
                                                                                                                    {
                                                                                                                        tarField = new Feld_Bezeichnung(feldD);
                                                                                                                    }
                                                                                                                    else
                                                                                                                    {
                                                                                                                        if (classType == this is Feld_ProFormat)
                                                                                                                        {
                                                                                                                            tarField = new Feld_ProFormat(feldD);
                                                                                                                        }
                                                                                                                        else
                                                                                                                        {
                                                                                                                            if (classType == this is Feld_RezeptSpeichern)
                                                                                                                            {
                                                                                                                                tarField = new Feld_RezeptSpeichern(feldD);
                                                                                                                            }
                                                                                                                            else
                                                                                                                            {
                                                                                                                                if (classType == this is Feld_RezeptLaden)
                                                                                                                                {
                                                                                                                                    tarField = new Feld_RezeptLaden(feldD);
                                                                                                                                }
                                                                                                                                else
                                                                                                                                {
                                                                                                                                    if (classType == this is Feld_RezeptLöschen)
                                                                                                                                    {
                                                                                                                                        tarField = new Feld_RezeptLöschen(feldD);
                                                                                                                                    }
                                                                                                                                    else
                                                                                                                                    {
                                                                                                                                        if (classType == this is Container)
                                                                                                                                        {
                                                                                                                                            // A Container is not rebuilt from the snapshot. A
                                                                                                                                            // new one is made from this one's Nummer with false
                                                                                                                                            // as the second argument. Field number, position,
                                                                                                                                            // name, layer, lock and grouping flags, size,
                                                                                                                                            // picture number, info text, angle, password, status
                                                                                                                                            // address and the three offsets are then assigned
                                                                                                                                            // one by one. Any Container property not listed here
                                                                                                                                            // keeps the value the constructor gave it.
                                                                                                                                            Container con = (Container)this;
                                                                                                                                            tarField = new Container(con.Nummer, false);
                                                                                                                                            // In this branch the copy keeps the same FeldNummer
                                                                                                                                            // and FeldName as the source. A caller that needs
                                                                                                                                            // distinct numbers or names has to assign them after
                                                                                                                                            // Copy returns.
                                                                                                                                            tarField.FeldNummer = con.FeldNummer;
                                                                                                                                            ((Container)tarField).IsTransparent = con.IsTransparent;
                                                                                                                                            tarField.Location = con.Location;
                                                                                                                                            tarField.FeldName = con.FeldName;
                                                                                                                                            tarField.Layer = con.Layer;
                                                                                                                                            // isFixed and FieldgroupableBlocked are carried
                                                                                                                                            // over, so a copy of a locked Container is locked as
                                                                                                                                            // well and shows the lock frame on its next paint.
                                                                                                                                            tarField.isFixed = con.isFixed;
                                                                                                                                            tarField.FieldgroupableBlocked = con.FieldgroupableBlocked;
                                                                                                                                            tarField.Height = con.Height;
                                                                                                                                            tarField.Width = con.Width;
                                                                                                                                            tarField.BildNr = con.BildNr;
                                                                                                                                            tarField.InfoText = con.InfoText;
                                                                                                                                            ((Container)tarField).Winkel = con.Winkel;
                                                                                                                                            ((Container)tarField).Passwort = con.Passwort;
                                                                                                                                            // This StatusAdresse assignment is replaced after
                                                                                                                                            // the chain by a newly built PVADR. It only matters
                                                                                                                                            // in between, for example to the Container setters
                                                                                                                                            // that run next.
                                                                                                                                            tarField.StatusAdresse = con.StatusAdresse;
                                                                                                                                            ((Container)tarField).Offset_Array = con.Offset_Array;
                                                                                                                                            ((Container)tarField).Offset_GR = con.Offset_GR;
                                                                                                                                            ((Container)tarField).Offset_PV = con.Offset_PV;
                                                                                                                                        }
                                                                                                                                        else
                                                                                                                                        {
                                                                                                                                            // Skala through Feld_TimeLine follow the same
                                                                                                                                            // snapshot pattern as the classes tested before
                                                                                                                                            // Container.
                                                                                                                                            if (classType == this is Skala)
                                                                                                                                            {
                                                                                                                                                tarField = new Skala(feldD);
                                                                                                                                            }
                                                                                                                                            else
                                                                                                                                            {
                                                                                                                                                if (classType == this is DBReportPro)
                                                                                                                                                {
                                                                                                                                                    tarField = new DBReportPro(feldD);
                                                                                                                                                }
                                                                                                                                                else
                                                                                                                                                {
                                                                                                                                                    if (classType == this is DBDataProvider)
                                                                                                                                                    {
                                                                                                                                                        tarField = new DBDataProvider(feldD);
                                                                                                                                                    }
                                                                                                                                                    else
                                                                                                                                                    {
                                                                                                                                                        if (classType == this is Systemfeld)
                                                                                                                                                        {
                                                                                                                                                            tarField = new Systemfeld(feldD);
                                                                                                                                                        }
                                                                                                                                                        else
                                                                                                                                                        {
                                                                                                                                                            if (classType == this is LogView)
                                                                                                                                                            {
                                                                                                                                                                tarField = new LogView(feldD);
                                                                                                                                                            }
                                                                                                                                                            else
                                                                                                                                                            {
                                                                                                                                                                if (classType == this is Feld_Chart)
                                                                                                                                                                {
                                                                                                                                                                    tarField = new Feld_Chart(feldD);
                                                                                                                                                                }
                                                                                                                                                                else
                                                                                                                                                                {
                                                                                                                                                                    if (classType == this is Feld_TimeLine)
                                                                                                                                                                    {
                                                                                                                                                                        tarField = new Feld_TimeLine(feldD);
                                                                                                                                                                    }
                                                                                                                                                                    else
                                                                                                                                                                    {
                                                                                                                                                                        // An unmatched class leaves tarField exactly as the
                                                                                                                                                                        // caller passed it and skips the font,
                                                                                                                                                                        // BackupPosition and StatusAdresse steps. If the
                                                                                                                                                                        // caller passed null, the variable is still null
                                                                                                                                                                        // afterwards.
                                                                                                                                                                        return;
                                                                                                                                                                    }
                                                                                                                                                                }
                                                                                                                                                            }
                                                                                                                                                        }
                                                                                                                                                    }
                                                                                                                                                }
                                                                                                                                            }
                                                                                                                                        }
                                                                                                                                    }
                                                                                                                                }
                                                                                                                            }
                                                                                                                        }
                                                                                                                    }
                                                                                                                }
                                                                                                            }
                                                                                                        }
                                                                                                    }
                                                                                                }
                                                                                            }
                                                                                        }
                                                                                    }
                                                                                }
                                                                            }
                                                                        }
                                                                    }
                                                                }
                                                            }
                                                        }
                                                    }
                                                }
                                            }
                                        }
                                    }
                                }
                            }
                        }
                    }
                }
            }
            // Any exception in the font copy is swallowed by the empty catch. A failure part-way
            // through can leave some language fonts copied and others not, and Copy still
            // continues with BackupPosition and the address.
            try
            {
                // Extra language fonts are copied only when the project has more than three
                // languages and both font lists already hold exactly one entry per language.
                // Entries 0 to 2 keep whatever the constructor set. Example: with LanguageCount 5
                // and both lists holding 5 fonts, entries 3 and 4 are replaced.
                if (GlobalFile.glbProject.LanguageCount > 3 && tarField.pr_Sprache.Count == GlobalFile.glbProject.LanguageCount && pr_Sprache.Count == GlobalFile.glbProject.LanguageCount)
                {
                    // Each font is rebuilt with new Font(prototype, style). The target gets its
                    // own Font object with the same family, size and style instead of sharing the
                    // source's instance.
                    for (int i = 3, loopTo = GlobalFile.glbProject.LanguageCount - 1; i <= loopTo; i++)
                        tarField.pr_Sprache[i] = new Font(this.pr_Sprache[i], this.pr_Sprache[i].Style);
                }
            }
            catch (Exception)
            {
            }
            // BackupPosition is assigned for every matched class, including Container, after the
            // constructor and the font step.
            tarField.BackupPosition = this.BackupPosition;
            // StatusAdresse is rebuilt as a new PVADR from GR, PV, Offset and BitAnzahl, each cast
            // to int, with 0 as the fifth argument, so source and copy never share one address
            // object. When the source has no address, the copy gets an all-zero PVADR. After a
            // completed Copy, the target's StatusAdresse is therefore never null.
            if (StatusAdresse != null)
            {
                tarField.StatusAdresse = new PVADR((int)StatusAdresse.GR, (int)StatusAdresse.PV, (int)StatusAdresse.Offset, (int)StatusAdresse.BitAnzahl, 0);
            }
            else
            {
                tarField.StatusAdresse = new PVADR(0, 0, 0, 0, 0);
            }
            // ArrayIndex is not a constructor argument and is copied separately. In the null case
            // the all-zero address keeps whatever ArrayIndex the PVADR constructor gives it.
            if (StatusAdresse != null)
            {
                tarField.StatusAdresse.ArrayIndex = StatusAdresse.ArrayIndex;
            }
        }

        /// <summary>
        /// Looks up a public property of this field's runtime class by name through reflection, so
        /// properties declared on the concrete subclass are found as well as inherited ones.
        /// Matching is case-sensitive. Type.GetProperty returns null when nothing matches, and
        /// throws for a null name or an ambiguous match. The catch turns those exceptions into null
        /// too, so callers need only one null check.
        /// </summary>
        public System.Reflection.PropertyInfo GetTypeProperty(string propertyName)
        {
            System.Reflection.PropertyInfo propertyInfo;
            try
            {
                propertyInfo = this.GetType().GetProperty(propertyName);
                return propertyInfo;
            }
            catch (Exception)
            {
            }
            return null;
        }

        /// <summary>
        /// Returns the public properties of the first listed class that f is an instance of, tested
        /// in the order below. Because is also matches derived classes, a field whose class derives
        /// from a listed one receives the listed class's properties, not those of its own class. A
        /// null f, or a class that matches none of the tests, yields null rather than an empty
        /// array.
        /// </summary>
        public static System.Reflection.PropertyInfo[] getTypeProperties(Feld f)
        {
            // As in Copy, classType is always true and serves only as the left side of each
            // comparison.
            bool classType = true;
            if (classType == f is Feld_FormFarbSchalter)
            {
                return typeof(Feld_FormFarbSchalter).GetProperties();
            }
            else
            {
                if (classType == f is Feld_Schalter)
                {
                    return typeof(Feld_Schalter).GetProperties();
                }
                else
                {
                    if (classType == f is Feld_BitSchalter)
                    {
                        return typeof(Feld_BitSchalter).GetProperties();
                    }
                    else
                    {
                        if (classType == f is Feld_Dezimal)
                        {
                            return typeof(Feld_Dezimal).GetProperties();
                        }
                        else
                        {
                            if (classType == f is Feld_AnalogBalken)
                            {
                                return typeof(Feld_AnalogBalken).GetProperties();
                            }
                            else
                            {
                                if (classType == f is Feld_MeldeText)
                                {
                                    return typeof(Feld_MeldeText).GetProperties();
                                }
                                else
                                {
                                    if (classType == f is Feld_Menü)
                                    {
                                        return typeof(Feld_Menü).GetProperties();
                                    }
                                    else
                                    {
                                        if (classType == f is Feld_Aufruf)
                                        {
                                            return typeof(Feld_Aufruf).GetProperties();
                                        }
                                        else
                                        {
                                            if (classType == f is Feld_ApplikationEnde)
                                            {
                                                return typeof(Feld_ApplikationEnde).GetProperties();
                                            }
                                            else
                                            {
                                                if (classType == f is Feld_TextReport)
                                                {
                                                    return typeof(Feld_TextReport).GetProperties();
                                                }
                                                else
                                                {
                                                    if (classType == f is Feld_RezeptSpeichern)
                                                    {
                                                        return typeof(Feld_RezeptSpeichern).GetProperties();
                                                    }
                                                    else
                                                    {
                                                        if (classType == f is Feld_RezeptLaden)
                                                        {
                                                            return typeof(Feld_RezeptLaden).GetProperties();
                                                        }
                                                        else
                                                        {
                                                            if (classType == f is Feld_RezeptLöschen)
                                                            {
                                                                return typeof(Feld_RezeptLöschen).GetProperties();
                                                            }
                                                            else
                                                            {
                                                                if (classType == f is Feld_Zeit)
                                                                {
                                                                    return typeof(Feld_Zeit).GetProperties();
                                                                }
                                                                else
                                                                {
                                                                    if (classType == f is Feld_Datum)
                                                                    {
                                                                        return typeof(Feld_Datum).GetProperties();
                                                                    }
                                                                    else
                                                                    {
                                                                        if (classType == f is Feld_ASCII)
                                                                        {
                                                                            return typeof(Feld_ASCII).GetProperties();
                                                                        }
                                                                        else
                                                                        {
                                                                            if (classType == f is Feld_LinienAnimation)
                                                                            {
                                                                                return typeof(Feld_LinienAnimation).GetProperties();
                                                                            }
                                                                            else
                                                                            {
                                                                                if (classType == f is Feld_Taster)
                                                                                {
                                                                                    return typeof(Feld_Taster).GetProperties();
                                                                                }
                                                                                else
                                                                                {
                                                                                    if (classType == f is Feld_ProFormat)
                                                                                    {
                                                                                        return typeof(Feld_ProFormat).GetProperties();
                                                                                    }
                                                                                    else
                                                                                    {
                                                                                        if (classType == f is Feld_LinienDiagramm)
                                                                                        {
                                                                                            return typeof(Feld_LinienDiagramm).GetProperties();
                                                                                        }
                                                                                        else
                                                                                        {
                                                                                            if (classType == f is Feld_SymbolAnimation)
                                                                                            {
                                                                                                return typeof(Feld_SymbolAnimation).GetProperties();
                                                                                            }
                                                                                            else
                                                                                            {
                                                                                                if (classType == f is Feld_BildFormat)
                                                                                                {
                                                                                                    return typeof(Feld_BildFormat).GetProperties();
                                                                                                }
                                                                                                else
                                                                                                {
                                                                                                    if (classType == f is Feld_Tastentransfer)
                                                                                                    {
                                                                                                        return typeof(Feld_Tastentransfer).GetProperties();
                                                                                                    }
                                                                                                    else
                                                                                                    {
                                                                                                        if (classType == f is Feld_DBReport)
                                                                                                        {
                                                                                                            return typeof(Feld_DBReport).GetProperties();
                                                                                                        }
                                                                                                        else
                                                                                                        {
                                                                                                            if (classType == f is Feld_Protokollblock)
                                                                                                            {
                                                                                                                return typeof(Feld_Protokollblock).GetProperties();
                                                                                                            }
                                                                                                            else
                                                                                                            {
                                                                                                                if (classType == f is Feld_KreisZeiger)
                                                                                                                {
                                                                                                                    return typeof(Feld_KreisZeiger).GetProperties();
                                                                                                                }
                                                                                                                else
                                                                                                                {
                                                                                                                    if (classType == f is Feld_MeldeStatistik)
                                                                                                                    {
                                                                                                                        return typeof(Feld_MeldeStatistik).GetProperties();
                                                                                                                    }
                                                                                                                    else
                                                                                                                    {
                                                                                                                        if (classType == f is Feld_Tabelle)
                                                                                                                        {
                                                                                                                            return typeof(Feld_Tabelle).GetProperties();
                                                                                                                        }
                                                                                                                        else
                                                                                                                        {
                                                                                                                            if (classType == f is Feld_Bezeichnung)
                                                                                                                            {
                                                                                                                                return typeof(Feld_Bezeichnung).GetProperties();
                                                                                                                            }
                                                                                                                            else
                                                                                                                            {
                                                                                                                                if (classType == f is Feld_MenüSchalter)
                                                                                                                                {
                                                                                                                                    return typeof(Feld_MenüSchalter).GetProperties();
                                                                                                                                }
                                                                                                                                else
                                                                                                                                {
                                                                                                                                    if (classType == f is Feld_Media)
                                                                                                                                    {
                                                                                                                                        return typeof(Feld_Media).GetProperties();
                                                                                                                                    }
                                                                                                                                    else
                                                                                                                                    {
                                                                                                                                        if (classType == f is Container)
                                                                                                                                        {
                                                                                                                                            return typeof(Container).GetProperties();
                                                                                                                                        }
                                                                                                                                        else
                                                                                                                                        {
                                                                                                                                            // Makro is tested here, but Copy has no branch for
                                                                                                                                            // it. A Makro therefore gets its property list from
                                                                                                                                            // this method, while Copy leaves the target
                                                                                                                                            // untouched.
                                                                                                                                            if (classType == f is Makro)
                                                                                                                                            {
                                                                                                                                                return typeof(Makro).GetProperties();
                                                                                                                                            }
                                                                                                                                            else
                                                                                                                                            {
                                                                                                                                                if (classType == f is DBReportPro)
                                                                                                                                                {
                                                                                                                                                    return typeof(DBReportPro).GetProperties();
                                                                                                                                                }
                                                                                                                                                else
                                                                                                                                                {
                                                                                                                                                    if (classType == f is Skala)
                                                                                                                                                    {
                                                                                                                                                        return typeof(Skala).GetProperties();
                                                                                                                                                    }
                                                                                                                                                    else
                                                                                                                                                    {
                                                                                                                                                        if (classType == f is DBDataProvider)
                                                                                                                                                        {
                                                                                                                                                            return typeof(DBDataProvider).GetProperties();
                                                                                                                                                        }
                                                                                                                                                        else
                                                                                                                                                        {
                                                                                                                                                            if (classType == f is Systemfeld)
                                                                                                                                                            {
                                                                                                                                                                return typeof(Systemfeld).GetProperties();
                                                                                                                                                            }
                                                                                                                                                            else
                                                                                                                                                            {
                                                                                                                                                                if (classType == f is LogView)
                                                                                                                                                                {
                                                                                                                                                                    return typeof(LogView).GetProperties();
                                                                                                                                                                }
                                                                                                                                                                else
                                                                                                                                                                {
                                                                                                                                                                    if (classType == f is Feld_Chart)
                                                                                                                                                                    {
                                                                                                                                                                        return typeof(Feld_Chart).GetProperties();
                                                                                                                                                                    }
                                                                                                                                                                    else
                                                                                                                                                                    {
                                                                                                                                                                        if (classType == f is Feld_TimeLine)
                                                                                                                                                                        {
                                                                                                                                                                            return typeof(Feld_TimeLine).GetProperties();
                                                                                                                                                                        }
                                                                                                                                                                    }
                                                                                                                                                                }
                                                                                                                                                            }
                                                                                                                                                        }
                                                                                                                                                    }
                                                                                                                                                }
                                                                                                                                            }
                                                                                                                                        }
                                                                                                                                    }
                                                                                                                                }
                                                                                                                            }
                                                                                                                        }
                                                                                                                    }
                                                                                                                }
                                                                                                            }
                                                                                                        }
                                                                                                    }
                                                                                                }
                                                                                            }
                                                                                        }
                                                                                    }
                                                                                }
                                                                            }
                                                                        }
                                                                    }
                                                                }
                                                            }
                                                        }
                                                    }
                                                }
                                            }

                                        }
                                    }
                                }
                            }
                        }
                    }
                }
            }
            // Reached when no test matched. Callers that iterate over the result must handle null
            // before looping.
            return null;
        }

        /// <summary>
        /// Maps the field to an integer code by comparing its ToString() text with localized type
        /// names. The result therefore depends on ToString returning exactly the text that
        /// GlobalFile.Language gives for the active language. The comparison is ordinal and
        /// case-sensitive. Each failed test fetches another string, so a late match costs up to 39
        /// lookups. The codes are not contiguous: 15, 18 and 32 are never returned.
        /// </summary>
        public int numericValue()
        {
            string fstr = this.ToString();
            // If two keys translate to the same text in the active language, the earlier test wins
            // and the later code is never returned.
            if (fstr == GlobalFile.Language.GetString("*field_type_formfarbschalter"))
            {
                return 0;
            }
            else
            {
                if (fstr == GlobalFile.Language.GetString("*field_type_schalter"))
                {
                    return 1;
                }
                else
                {
                    if (fstr == GlobalFile.Language.GetString("*field_type_dezimal"))
                    {
                        return 3;
                    }
                    else
                    {
                        if (fstr == GlobalFile.Language.GetString("*field_type_analogbalken"))
                        {
                            return 4;
                        }
                        else
                        {
                            if (fstr == GlobalFile.Language.GetString("*field_type_meldetext"))
                            {
                                return 5;
                            }
                            else
                            {
                                if (fstr == GlobalFile.Language.GetString("*field_type_menu"))
                                {
                                    return 6;
                                }
                                else
                                {
                                    if (fstr == GlobalFile.Language.GetString("*field_type_aufruf"))
                                    {
                                        return 7;
                                    }
                                    else
                                    {
                                        if (fstr == GlobalFile.Language.GetString("*field_type_applikationende"))
                                        {
                                            return 8;
                                        }
                                        else
                                        {
                                            if (fstr == GlobalFile.Language.GetString("*field_report_text"))
                                            {
                                                return 9;
                                            }
                                            else
                                            {
                                                if (fstr == GlobalFile.Language.GetString("*field_rezept_rezeptspeichern"))
                                                {
                                                    return 10;
                                                }
                                                else
                                                {
                                                    if (fstr == GlobalFile.Language.GetString("*field_rezept_rezeptladen"))
                                                    {
                                                        return 11;
                                                    }
                                                    else
                                                    {
                                                        if (fstr == GlobalFile.Language.GetString("*field_rezept_rezeptlöschen"))
                                                        {
                                                            return 12;
                                                        }
                                                        else
                                                        {
                                                            if (fstr == GlobalFile.Language.GetString("*field_type_zeit"))
                                                            {
                                                                return 13;
                                                            }
                                                            else
                                                            {
                                                                if (fstr == GlobalFile.Language.GetString("*field_type_datum"))
                                                                {
                                                                    return 14;
                                                                }
                                                                else
                                                                {
                                                                    if (fstr == GlobalFile.Language.GetString("*field_type_asciistring"))
                                                                    {
                                                                        return 16;
                                                                    }
                                                                    else
                                                                    {
                                                                        if (fstr == GlobalFile.Language.GetString("*field_type_linienanimation"))
                                                                        {
                                                                            return 17;
                                                                        }
                                                                        else
                                                                        {
                                                                            if (fstr == GlobalFile.Language.GetString("*field_type_taster"))
                                                                            {
                                                                                return 19;
                                                                            }
                                                                            else
                                                                            {
                                                                                if (fstr == GlobalFile.Language.GetString("*field_type_proformat"))
                                                                                {
                                                                                    return 20;
                                                                                }
                                                                                else
                                                                                {
                                                                                    if (fstr == GlobalFile.Language.GetString("*field_type_liniendiagramm"))
                                                                                    {
                                                                                        return 21;
                                                                                    }
                                                                                    else
                                                                                    {
                                                                                        if (fstr == GlobalFile.Language.GetString("*field_type_symbolanimation"))
                                                                                        {
                                                                                            return 22;
                                                                                        }
                                                                                        else
                                                                                        {
                                                                                            if (fstr == GlobalFile.Language.GetString("*field_type_bildformat"))
                                                                                            {
                                                                                                return 23;
                                                                                            }
                                                                                            else
                                                                                            {
                                                                                                if (fstr == GlobalFile.Language.GetString("*field_type_tastentransfer"))
                                                                                                {
                                                                                                    return 24;
                                                                                                }
                                                                                                else
                                                                                                {
                                                                                                    if (fstr == GlobalFile.Language.GetString("*field_report_db"))
                                                                                                    {
                                                                                                        return 25;
                                                                                                    }
                                                                                                    else
                                                                                                    {
                                                                                                        if (fstr == GlobalFile.Language.GetString("*field_type_protokollblock"))
                                                                                                        {
                                                                                                            return 26;
                                                                                                        }
                                                                                                        else
                                                                                                        {
                                                                                                            if (fstr == GlobalFile.Language.GetString("*field_type_kreiszeiger"))
                                                                                                            {
                                                                                                                return 27;
                                                                                                            }
                                                                                                            else
                                                                                                            {
                                                                                                                if (fstr == GlobalFile.Language.GetString("*field_type_tabelle"))
                                                                                                                {
                                                                                                                    return 29;
                                                                                                                }
                                                                                                                else
                                                                                                                {
                                                                                                                    if (fstr == GlobalFile.Language.GetString("*field_type_bezeichnung"))
                                                                                                                    {
                                                                                                                        return 30;
                                                                                                                    }
                                                                                                                    else
                                                                                                                    {
                                                                                                                        if (fstr == GlobalFile.Language.GetString("*field_type_menüschalter"))
                                                                                                                        {
                                                                                                                            return 31;
                                                                                                                        }
                                                                                                                        else
                                                                                                                        {
                                                                                                                            if (fstr == GlobalFile.Language.GetString("*field_type_media"))
                                                                                                                            {
                                                                                                                                return 33;
                                                                                                                            }
                                                                                                                            else
                                                                                                                            {
                                                                                                                                // The *field_type_bitschalter text is tested late
                                                                                                                                // but returns 2, and the next test returns 28, so
                                                                                                                                // the codes do not follow the order of the tests.
                                                                                                                                // Moving a test changes only the lookup cost, not
                                                                                                                                // the mapping, unless two texts coincide.
                                                                                                                                if (fstr == GlobalFile.Language.GetString("*field_type_bitschalter"))
                                                                                                                                {
                                                                                                                                    return 2;
                                                                                                                                }
                                                                                                                                else
                                                                                                                                {
                                                                                                                                    if (fstr == GlobalFile.Language.GetString("*field_type_meldestatistik"))
                                                                                                                                    {
                                                                                                                                        return 28;
                                                                                                                                    }
                                                                                                                                    else
                                                                                                                                    {
                                                                                                                                        // The *Container_Instanz text maps to 99, outside
                                                                                                                                        // the 0 to 40 range of the other codes.
                                                                                                                                        if (fstr == GlobalFile.Language.GetString("*Container_Instanz"))
                                                                                                                                        {
                                                                                                                                            return 99;
                                                                                                                                        }
                                                                                                                                        else
                                                                                                                                        {
                                                                                                                                            // This key and the Skala, DBDataProvider,
                                                                                                                                            // Systemfeld, LogView, Chart and TimeLine keys after
                                                                                                                                            // it return 34 to 40 in sequence.
                                                                                                                                            if (fstr == GlobalFile.Language.GetString("*field_type_linienschreiber"))
                                                                                                                                            {
                                                                                                                                                return 34;
                                                                                                                                            }
                                                                                                                                            else
                                                                                                                                            {
                                                                                                                                                if (fstr == GlobalFile.Language.GetString("*field_type_skala"))
                                                                                                                                                {
                                                                                                                                                    return 35;
                                                                                                                                                }
                                                                                                                                                else
                                                                                                                                                {
                                                                                                                                                    if (fstr == GlobalFile.Language.GetString("*field_type_dbdataprovider"))
                                                                                                                                                    {
                                                                                                                                                        return 36;
                                                                                                                                                    }
                                                                                                                                                    else
                                                                                                                                                    {
                                                                                                                                                        if (fstr == GlobalFile.Language.GetString("*field_type_systemfeld"))
                                                                                                                                                        {
                                                                                                                                                            return 37;
                                                                                                                                                        }
                                                                                                                                                        else
                                                                                                                                                        {
                                                                                                                                                            if (fstr == GlobalFile.Language.GetString("*field_type_logview"))
                                                                                                                                                            {
                                                                                                                                                                return 38;
                                                                                                                                                            }
                                                                                                                                                            else
                                                                                                                                                            {
                                                                                                                                                                if (fstr == GlobalFile.Language.GetString("*field_type_chart"))
                                                                                                                                                                {
                                                                                                                                                                    return 39;
                                                                                                                                                                }
                                                                                                                                                                else
                                                                                                                                                                {
                                                                                                                                                                    if (fstr == GlobalFile.Language.GetString("*field_type_timeline"))
                                                                                                                                                                    {
                                                                                                                                                                        return 40;
                                                                                                                                                                    }
                                                                                                                                                                }
                                                                                                                                                            }
                                                                                                                                                        }
                                                                                                                                                    }
                                                                                                                                                }
                                                                                                                                            }
                                                                                                                                        }
                                                                                                                                    }
                                                                                                                                }
                                                                                                                            }
                                                                                                                        }
                                                                                                                    }
                                                                                                                }
                                                                                                            }
                                                                                                        }
                                                                                                    }
                                                                                                }
                                                                                            }
                                                                                        }
                                                                                    }
                                                                                }
                                                                            }
                                                                        }
                                                                    }
                                                                }
                                                            }
                                                        }
                                                    }
                                                }
                                            }
                                        }
                                    }
                                }
                            }
                        }
                    }
                }
            }
            // Text that matches nothing also yields 0, the same code as the
            // *field_type_formfarbschalter match at the top. A result of 0 alone does not tell
            // these two cases apart.
            return 0;
        }

        /// <summary>
        /// The base implementation ignores all its parameters and returns an empty string. Any
        /// subclass that does not override it contributes no markup. All parameters after
        /// fieldIndex default to 0, so a caller may pass only the index, and overrides receive the
        /// same defaults.
        /// </summary>
        public virtual string GetHTML(int fieldIndex, int xOffset = 0, int yOffset = 0, int fillWidth = 0, int fillHeight = 0, int Offset_GR = 0, int Offset_PV = 0, int Offset_ArrayIndex = 0)
        {
            return string.Empty;
        }
    }
}
