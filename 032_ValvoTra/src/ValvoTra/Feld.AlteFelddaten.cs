/*
 * Turns any editor element into one record of the older field format, cOldFeldDaten, by way of
 * toOldFeldDaten, the only member here. The element names its type through ToString(), and the
 * matching case casts this to its concrete class before copying settings. Across the cases the
 * same building blocks recur: an address becomes three bytes, a bit count and an array index in
 * one of five address groups, a colour becomes an integer slot, a font becomes a name, a byte
 * height and style bits, and text numbers or indexed values go into TextVote slots 0 to 7. Later
 * writes to the same slot or bit win, so the order of steps inside a case matters.
 */
using System;
using System.Data;
using System.Drawing;
using System.Net.Mime;
using System.Windows.Forms;
using System.Windows.Forms.Design;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using JalneLia;
using FB_Interfaces;

namespace ValvoTra
{
    public abstract partial class Feld : PictureBox
    {
        /// <summary>
        /// Builds one fixed-size legacy field record from this element. Common geometry and
        /// identity are written first. The switch then fills the type-specific slots. Many slots
        /// are reused with meanings that depend on the type, so the same property name means
        /// different things per case.
        /// </summary>
        public cOldFeldDaten toOldFeldDaten()
        {
            // Each call builds a new record, so the caller owns the result and a later conversion
            // does not change an earlier one.
            var neu = new cOldFeldDaten() { };
            // textPara is scratch space for one TextPara byte; every bit change below loads it
            // fresh with get_TextPara first.
            short textPara;
            // init() must run before any assignment, so that the slots this type does not touch
            // have defined values.
            neu.init();
            // Number, autosize flag, name, type number, picture number, bounds, InfoText bytes,
            // layer, fixed flag, round corners and effect are written for every element before the
            // switch; a case may still overwrite one of them, as the container case does with
            // FeldNum and TextPara 4 and 5.
            neu.FeldNum = FeldNummer;
            neu.Auto_Size = pr_Autosize;
            if (FeldName != null)
            {
                // FeldNam always ends up exactly 30 characters: longer names are cut and shorter
                // ones are padded with spaces. A null name is stored as an empty string, not
                // padded.
                if (FeldName.Length > 30)
                    neu.FeldNam = FeldName.Substring(0, 30);
                else
                    neu.FeldNam = FeldName.PadRight(30);
            }
            else
                neu.FeldNam = "";
            // FeldTyp comes from numericValue(), independent of the case chosen below, so even an
            // element that matches no case carries its type number.
            neu.FeldTyp = numericValue();
            neu.BildNr = BildNr;
            // The four positions are the control's Left, Top, Width and Height in that order; for
            // example, a 120 by 40 element at (10, 20) gives 10, 20, 120 and 40.
            neu.Position1 = Left;
            neu.Position2 = Top;
            neu.Position3 = Width;
            neu.Position4 = Height;
            // InfoText is split into a low byte (TextPara 4) and a high byte (TextPara 5). For
            // example, 1000 gives 232 and 3. Values above 65535 lose their upper part.
            neu.set_TextPara(4, (byte)(InfoText % 256));
            neu.set_TextPara(5, (byte)(InfoText / 256));
            // Layer, fixed flag, round corners and effect are copied as they are, with no range
            // check.
            neu.Layer = Layer;
            neu.Fixed = isFixed;
            neu.RoundCorners = RoundCorners;
            neu.Effect = Effect;

            // The element type is found by comparing ToString() with localized type names.
            // ToString() must return exactly the string from GlobalFile.Language, or no case
            // matches. An element with no matching case is returned with only the common fields
            // set above.
            switch (ToString())
            {           // Type of Field

                // Form-colour switches. They use a main address and the Min and Max value
                // addresses, offset and factor, sixteen fill colours and the image-offset
                // settings. They write no font, password, hot key, 3D flag or TextPara byte, so
                // those keep their init() values, apart from the InfoText bytes 4 and 5 set above.
                case string a when a == GlobalFile.Language.GetString("*field_type_formfarbschalter"):
                    {
                        // The cast relies on ToString() naming only this class; if an element of
                        // another class returned this text, the cast would throw
                        // InvalidCastException.
                        var f = (Feld_FormFarbSchalter)this;
                        // Each address group is guarded on its own: a null address leaves its
                        // bytes and array index at their init() values.
                        if (f.Adresse != null)
                        {
                            // GR, PV and Offset are each cast to one byte, so only values 0 to 255
                            // arrive unchanged; BitAnzahl and ArrayIndex need no cast.
                            neu.Adresse1 = (byte)f.Adresse.GR;
                            neu.Adresse2 = (byte)f.Adresse.PV;
                            neu.Adresse3 = (byte)f.Adresse.Offset;
                            neu.Adresse4 = f.Adresse.BitAnzahl;
                            neu.ArrayItem = f.Adresse.ArrayIndex;
                        }
                        // Math.Round uses banker's rounding, so 2.5 becomes 2 and 3.5 becomes 4
                        // before the value is stored as a long.
                        neu.Offset = (long)Math.Round(f.Offset);
                        // Faktor is turned into text by GlobalFile.convertFaktor and kept in the
                        // string slot Formel, which several other types fill with different text.
                        neu.Formel = GlobalFile.convertFaktor(f.Faktor);
                        // The Min value address fills the MinAdr slots with the same byte split as
                        // the main address.
                        if (f.MinWertAdresse != null)
                        {
                            neu.MinAdr1 = (byte)f.MinWertAdresse.GR;
                            neu.MinAdr2 = (byte)f.MinWertAdresse.PV;
                            neu.MinAdr3 = (byte)f.MinWertAdresse.Offset;
                            neu.MinAdr4 = f.MinWertAdresse.BitAnzahl;
                            neu.MinAdr_ArrayIndex = f.MinWertAdresse.ArrayIndex;
                        }
                        // The Max value address fills MaxAdr the same way; either of the two may
                        // be null while the other is set.
                        if (f.MaxWertAdresse != null)
                        {
                            neu.MaxAdr1 = (byte)f.MaxWertAdresse.GR;
                            neu.MaxAdr2 = (byte)f.MaxWertAdresse.PV;
                            neu.MaxAdr3 = (byte)f.MaxWertAdresse.Offset;
                            neu.MaxAdr4 = f.MaxWertAdresse.BitAnzahl;
                            neu.MaxAdr_ArrayIndex = f.MaxWertAdresse.ArrayIndex;
                        }

                        // Füllfarbe supplies all sixteen colour slots 0 to 15, so it needs at
                        // least sixteen entries. A further example of the swapped layout: (10, 20,
                        // 30) is stored as 0x001E140A, which is 1971210.
                        for (var i = 0; i <= 15; i++)
                        {
                            // The record stores colours as 0x00BBGGRR: alpha is zero and red and
                            // blue are swapped. For example, pure red (255,0,0) becomes
                            // FromArgb(0,0,0,255), which is 0x000000FF, or 255.
                            neu[i] = Color.FromArgb(0, f.Füllfarbe[i].B, f.Füllfarbe[i].G, f.Füllfarbe[i].R).ToArgb();
                        }

                        // Offset_Array takes Hauptadresse_ArrayIndex, a property separate from the
                        // Adresse.ArrayIndex stored in ArrayItem above.
                        neu.Bild_Offset_verwenden = f.BildOffsetVerwenden;
                        neu.Offset_Array = f.Hauptadresse_ArrayIndex;

                        break;
                    }


                // Switches. Besides the main and Min/Max value addresses they store
                // DarstellungAdresse, plus offset and factor, password, hot key, alignment, angle,
                // the 3D, input and blink settings, sixteen colours, three fonts, all eight
                // TextVote slots and the transparency, image-offset and group-blocking settings.
                // Order matters inside TextPara(0), where bit 7, the style bits and bit 6 are
                // written one after another.
                case string a when a == GlobalFile.Language.GetString("*field_type_schalter"):
                    {
                        var f = (Feld_Schalter)this;

                        if (f.Adresse != null)
                        {
                            neu.Adresse1 = (byte)f.Adresse.GR;
                            neu.Adresse2 = (byte)f.Adresse.PV;
                            neu.Adresse3 = (byte)f.Adresse.Offset;
                            neu.Adresse4 = f.Adresse.BitAnzahl;
                            neu.ArrayItem = f.Adresse.ArrayIndex;
                        }

                        if (f.MinWertAdresse != null)
                        {
                            neu.MinAdr1 = (byte)f.MinWertAdresse.GR;
                            neu.MinAdr2 = (byte)f.MinWertAdresse.PV;
                            neu.MinAdr3 = (byte)f.MinWertAdresse.Offset;
                            neu.MinAdr4 = f.MinWertAdresse.BitAnzahl;
                            neu.MinAdr_ArrayIndex = f.MinWertAdresse.ArrayIndex;
                        }
                        if (f.MaxWertAdresse != null)
                        {
                            neu.MaxAdr1 = (byte)f.MaxWertAdresse.GR;
                            neu.MaxAdr2 = (byte)f.MaxWertAdresse.PV;
                            neu.MaxAdr3 = (byte)f.MaxWertAdresse.Offset;
                            neu.MaxAdr4 = f.MaxWertAdresse.BitAnzahl;
                            neu.MaxAdr_ArrayIndex = f.MaxWertAdresse.ArrayIndex;
                        }
                        // DarstellungAdresse takes the MinGrenz slots, so for switches those slots
                        // hold this address and the MaxGrenz slots keep their init() values.
                        if (f.DarstellungAdresse != null)
                        {
                            neu.MinGrenz1 = (byte)f.DarstellungAdresse.GR;
                            neu.MinGrenz2 = (byte)f.DarstellungAdresse.PV;
                            neu.MinGrenz3 = (byte)f.DarstellungAdresse.Offset;
                            neu.MinGrenz4 = f.DarstellungAdresse.BitAnzahl;
                            neu.MinGrenz_ArrayIndex = f.DarstellungAdresse.ArrayIndex;
                        }

                        // Offset is rounded half to even before the cast to long, so -1.5 gives -2
                        // and 0.5 gives 0.
                        neu.Offset = (long)Math.Round(f.Offset);
                        neu.Formel = GlobalFile.convertFaktor(f.Faktor);
                        // Passwort is cut to one byte, so only 0 to 255 survive; HotKey takes
                        // Funktionstaste as text.
                        neu.PassWort = (byte)f.Passwort;
                        neu.HotKey = f.Funktionstaste;
                        // Nachkomma carries Ausrichtung for switches; the decimal case puts
                        // Nachkommastellen into the same slot, so its meaning depends on FeldTyp.
                        neu.Nachkomma = (byte)f.Ausrichtung;
                        neu.Winkel = (byte)f.Winkel;
                        // D3Darst is 1 for a true Mode3D and 0 otherwise; most cases below repeat
                        // this step.
                        if (f.Mode3D == true) neu.D3Darst = 1;
                        else neu.D3Darst = 0;

                        // Bit 7 of TextPara(0) holds AnzeigeAls: clear for 0 and set otherwise.
                        // Only in mode 0 is the angle also copied into TextPara(3).
                        textPara = neu.get_TextPara(0);
                        // The bit-7 write happens before the font loop, yet survives it, because
                        // that loop reloads TextPara(0) before each change and only touches bits 0
                        // to 3.
                        if (f.AnzeigeAls == 0)
                        {
                            neu.set_TextPara(0, (byte)GlobalFile.ClearBit16(ref textPara, 7));
                            // TextPara(3) lies outside the font loop's range 0 to 2, so this copy
                            // of the angle stays. With AnzeigeAls other than 0, TextPara(3) is not
                            // written and keeps its init() value.
                            neu.set_TextPara(3, (byte)f.Winkel);
                        }
                        else
                        {
                            // Bit 7 is worth 128, so a TextPara(0) of 0 becomes 128 here.
                            neu.set_TextPara(0, (byte)GlobalFile.SetBit16(ref textPara, 7));
                        }

                        // EinFeld is 1 for an input field and 0 otherwise.
                        if (f.Eingabefeld == true) neu.EinFeld = 1;
                        else neu.EinFeld = 0;

                        for (var i = 0; i <= 15; i++)
                        {
                            // Farbwahl supplies all sixteen colours in order, in the swapped
                            // layout described above.
                            neu[i] = Color.FromArgb(0, f.Farbwahl[i].B, f.Farbwahl[i].G, f.Farbwahl[i].R).ToArgb();
                        }

                        // One font for each index 0 to 2 of Sprache, written to Schrift, TextHöhe
                        // and TextPara with the same index; Sprache needs at least three entries.
                        for (var i = 0; i <= 2; i++)
                        {
                            // Only the name, the size and four style flags of each font reach the
                            // record. Sizes are rounded half to even, so 10.5 becomes 10 and 11.5
                            // becomes 12, and 300 is clamped to 255.
                            neu.set_Schrift(i, f.Sprache[i].Name);
                            // Text height is a byte, so sizes over 255 are clamped to 255. Smaller
                            // sizes are rounded to the nearest whole number.
                            if (f.Sprache[i].Size > 255) neu.set_TextHöhe(i, 255);
                            else neu.set_TextHöhe(i, (byte)Math.Round(f.Sprache[i].Size));
                            // Each font style bit is applied to the value just read back, so that
                            // earlier bits of the same TextPara survive. Bits 0–3 are bold,
                            // italic, strikeout and underline. Skipping a re-read would write from
                            // a stale copy.
                            textPara = neu.get_TextPara(i);
                            // A false flag clears its bit instead of skipping it, so a bit left
                            // set by init() cannot stay in the record.
                            if (f.Sprache[i].Bold == true) neu.set_TextPara(i, (byte)GlobalFile.SetBit16(ref textPara, 0));
                            else neu.set_TextPara(i, (byte)GlobalFile.ClearBit16(ref textPara, 0));
                            textPara = neu.get_TextPara(i);
                            if (f.Sprache[i].Italic == true) neu.set_TextPara(i, (byte)GlobalFile.SetBit16(ref textPara, 1));
                            else neu.set_TextPara(i, (byte)GlobalFile.ClearBit16(ref textPara, 1));
                            textPara = neu.get_TextPara(i);
                            if (f.Sprache[i].Strikeout == true) neu.set_TextPara(i, (byte)GlobalFile.SetBit16(ref textPara, 2));
                            else neu.set_TextPara(i, (byte)GlobalFile.ClearBit16(ref textPara, 2));
                            textPara = neu.get_TextPara(i);
                            if (f.Sprache[i].Underline == true) neu.set_TextPara(i, (byte)GlobalFile.SetBit16(ref textPara, 3));
                            else neu.set_TextPara(i, (byte)GlobalFile.ClearBit16(ref textPara, 3));
                        }

                        // FüNull takes Blinken without a cast.
                        neu.FüNull = f.Blinken;

                        // Switches write all eight TextVote slots 0 to 7; many types further down
                        // write only 0 and 1.
                        for (var i = 0; i <= 7; i++)
                        {
                            // In AnzeigeAls mode 0 the slots hold text numbers (get_TextNr).
                            // Otherwise they hold the indexed values f[i].
                            if (f.AnzeigeAls == 0) neu.set_TextVote(i, f.get_TextNr(i));
                            else neu.set_TextVote(i, f[i]);
                        }

                        // Bit 6 of TextPara(0) is the transparency flag. It is written after the
                        // font loop, which only touches bits 0–3 of each TextPara.
                        textPara = neu.get_TextPara(0);
                        if (f.Transparent == true) neu.set_TextPara(0, (byte)GlobalFile.SetBit16(ref textPara, 6));
                        else neu.set_TextPara(0, (byte)GlobalFile.ClearBit16(ref textPara, 6));
                        // Image-offset flag, the main address's array index and the group-blocking
                        // flag close the switch case; FieldGroupableBlocked is written only by
                        // some types and keeps its init() value in the rest.
                        neu.Bild_Offset_verwenden = f.BildOffsetVerwenden;
                        neu.Offset_Array = f.Hauptadresse_ArrayIndex;
                        neu.FieldGroupableBlocked = f.FieldgroupableBlocked;

                        break;
                    }



                // Decimal fields. They fill all five address groups: main, Min/Max value, and the
                // limit addresses MinGWAdresse and MaxGWAdresse in MinGrenz and MaxGrenz. Unlike
                // switches they have one font instead of three and six colours instead of sixteen,
                // and they spread display and alignment settings over TextVote 5 to 7, leaving
                // TextVote 0 to 4 and bit 7 of TextPara(0) unwritten.
                case string a when a == GlobalFile.Language.GetString("*field_type_dezimal"):
                    {
                        var f = (Feld_Dezimal)this;

                        if (f.Adresse != null)
                        {
                            neu.Adresse1 = (byte)f.Adresse.GR;
                            neu.Adresse2 = (byte)f.Adresse.PV;
                            neu.Adresse3 = (byte)f.Adresse.Offset;
                            neu.Adresse4 = f.Adresse.BitAnzahl;
                            neu.ArrayItem = f.Adresse.ArrayIndex;
                        }

                        if (f.MinWertAdresse != null)
                        {
                            neu.MinAdr1 = (byte)f.MinWertAdresse.GR;
                            neu.MinAdr2 = (byte)f.MinWertAdresse.PV;
                            neu.MinAdr3 = (byte)f.MinWertAdresse.Offset;
                            neu.MinAdr4 = f.MinWertAdresse.BitAnzahl;
                            neu.MinAdr_ArrayIndex = f.MinWertAdresse.ArrayIndex;
                        }
                        if (f.MaxWertAdresse != null)
                        {
                            neu.MaxAdr1 = (byte)f.MaxWertAdresse.GR;
                            neu.MaxAdr2 = (byte)f.MaxWertAdresse.PV;
                            neu.MaxAdr3 = (byte)f.MaxWertAdresse.Offset;
                            neu.MaxAdr4 = f.MaxWertAdresse.BitAnzahl;
                            neu.MaxAdr_ArrayIndex = f.MaxWertAdresse.ArrayIndex;
                        }
                        // MinGWAdresse fills the MinGrenz slots, including MinGrenz_ArrayIndex
                        // from the address's own ArrayIndex.
                        if (f.MinGWAdresse != null)
                        {
                            neu.MinGrenz1 = (byte)f.MinGWAdresse.GR;
                            neu.MinGrenz2 = (byte)f.MinGWAdresse.PV;
                            neu.MinGrenz3 = (byte)f.MinGWAdresse.Offset;
                            neu.MinGrenz4 = f.MinGWAdresse.BitAnzahl;
                            neu.MinGrenz_ArrayIndex = f.MinGWAdresse.ArrayIndex;
                        }
                        // MaxGWAdresse fills the MaxGrenz slots the same way.
                        if (f.MaxGWAdresse != null)
                        {
                            neu.MaxGrenz1 = (byte)f.MaxGWAdresse.GR;
                            neu.MaxGrenz2 = (byte)f.MaxGWAdresse.PV;
                            neu.MaxGrenz3 = (byte)f.MaxGWAdresse.Offset;
                            neu.MaxGrenz4 = f.MaxGWAdresse.BitAnzahl;
                            neu.MaxGrenz_ArrayIndex = f.MaxGWAdresse.ArrayIndex;
                        }
                        // Offset and Faktor are stored as for form-colour switches: a long rounded
                        // half to even and converted text in Formel.
                        neu.Offset = (long)Math.Round(f.Offset);
                        neu.Formel = GlobalFile.convertFaktor(f.Faktor);
                        // Password byte and hot-key text as for switches.
                        neu.PassWort = (byte)f.Passwort;
                        neu.HotKey = f.Funktionstaste;
                        // For decimal fields, Winkel carries Funktion and the real angle goes to
                        // TextPara(3).
                        neu.Winkel = (byte)f.Funktion;
                        // Nachkomma takes Nachkommastellen, cut to one byte; the alignment
                        // therefore moves to TextVote 5 below.
                        neu.Nachkomma = (byte)f.Nachkommastellen;
                        // The GWFactor flag is stored as 1 or 0 in TextVote slot 6, and the
                        // display mode in slot 7.
                        if (f.GWFactor == true) neu.set_TextVote(6, 1);
                        else neu.set_TextVote(6, 0);
                        // TextVote 7 takes Anzeige unchanged.
                        neu.set_TextVote(7, f.Anzeige);
                        // FüNull takes Blinken as for switches.
                        neu.FüNull = f.Blinken;
                        neu.set_TextPara(3, (byte)f.Winkel);
                        // Aufruf holds "LeadingZeros|Einheit". For example, 3 and "bar" give
                        // "3|bar". With no unit (after trimming) only the leading-zero count is
                        // stored, with no separator.
                        neu.Aufruf = f.LeadingZeros.ToString();
                        // TrimEnd removes only trailing whitespace: a unit of " bar " becomes "
                        // bar", giving "3| bar", and a unit of only spaces counts as no unit.
                        if (f.Einheit.TrimEnd().Length > 0)
                            neu.Aufruf += "|" + f.Einheit.TrimEnd();
                        // Alignment goes to TextVote 5, since Nachkomma is already taken.
                        neu.set_TextVote(5, f.Ausrichtung);
                        if (f.Eingabefeld == true) neu.EinFeld = 1;
                        else neu.EinFeld = 0;
                        if (f.Mode3D == true) neu.D3Darst = 1;
                        else neu.D3Darst = 0;

                        // Six colours, slots 0 to 5; slots 6 to 15 keep their init() values.
                        for (var i = 0; i <= 5; i++)
                        {
                            neu[i] = Color.FromArgb(0, f.Farbwahl[i].B, f.Farbwahl[i].G, f.Farbwahl[i].R).ToArgb();
                        }
                        // The single Sprache font goes to index 0 only, with the same clamp,
                        // rounding and style bits as the three-font loops; Schrift, TextHöhe and
                        // style bits of indices 1 and 2 keep their init() values.
                        neu.set_Schrift(0, f.Sprache.Name);

                        if (f.Sprache.Size > 255) neu.set_TextHöhe(0, 255);
                        else neu.set_TextHöhe(0, (byte)Math.Round(f.Sprache.Size));
                        textPara = neu.get_TextPara(0);
                        if (f.Sprache.Bold == true) neu.set_TextPara(0, (byte)GlobalFile.SetBit16(ref textPara, 0));
                        else neu.set_TextPara(0, (byte)GlobalFile.ClearBit16(ref textPara, 0));
                        textPara = neu.get_TextPara(0);
                        if (f.Sprache.Italic == true) neu.set_TextPara(0, (byte)GlobalFile.SetBit16(ref textPara, 1));
                        else neu.set_TextPara(0, (byte)GlobalFile.ClearBit16(ref textPara, 1));
                        textPara = neu.get_TextPara(0);
                        if (f.Sprache.Strikeout == true) neu.set_TextPara(0, (byte)GlobalFile.SetBit16(ref textPara, 2));
                        else neu.set_TextPara(0, (byte)GlobalFile.ClearBit16(ref textPara, 2));
                        textPara = neu.get_TextPara(0);
                        if (f.Sprache.Underline == true) neu.set_TextPara(0, (byte)GlobalFile.SetBit16(ref textPara, 3));
                        else neu.set_TextPara(0, (byte)GlobalFile.ClearBit16(ref textPara, 3));

                        // Transparency bit 6 shares TextPara(0) with the style bits 0 to 3 written
                        // just above, so it is read back first.
                        textPara = neu.get_TextPara(0);
                        if (f.Transparent == true) neu.set_TextPara(0, (byte)GlobalFile.SetBit16(ref textPara, 6));
                        else neu.set_TextPara(0, (byte)GlobalFile.ClearBit16(ref textPara, 6));
                        // Image offset, array index and group blocking close the case as for
                        // switches.
                        neu.Bild_Offset_verwenden = f.BildOffsetVerwenden;
                        neu.Offset_Array = f.Hauptadresse_ArrayIndex;
                        neu.FieldGroupableBlocked = f.FieldgroupableBlocked;

                        break;
                    }

                // Bar displays. They fill all five address groups and store offset and factor,
                // password, hot key, angle, blink setting, display mode, GWFactor, step width, a
                // min/max indication flag, six colours and the 3D and transparency flags. They
                // have no font, so Schrift, TextHöhe and the style bits keep their init() values;
                // TextPara(3) is not written either, so the angle is only in Winkel.
                case string a when a == GlobalFile.Language.GetString("*field_type_analogbalken"):
                    {
                        var f = (Feld_AnalogBalken)this;

                        if (f.Adresse != null)
                        {
                            neu.Adresse1 = (byte)f.Adresse.GR;
                            neu.Adresse2 = (byte)f.Adresse.PV;
                            neu.Adresse3 = (byte)f.Adresse.Offset;
                            neu.Adresse4 = f.Adresse.BitAnzahl;
                            neu.ArrayItem = f.Adresse.ArrayIndex;
                        }

                        if (f.MinWertAdresse != null)
                        {
                            neu.MinAdr1 = (byte)f.MinWertAdresse.GR;
                            neu.MinAdr2 = (byte)f.MinWertAdresse.PV;
                            neu.MinAdr3 = (byte)f.MinWertAdresse.Offset;
                            neu.MinAdr4 = f.MinWertAdresse.BitAnzahl;
                            neu.MinAdr_ArrayIndex = f.MinWertAdresse.ArrayIndex;
                        }
                        if (f.MaxWertAdresse != null)
                        {
                            neu.MaxAdr1 = (byte)f.MaxWertAdresse.GR;
                            neu.MaxAdr2 = (byte)f.MaxWertAdresse.PV;
                            neu.MaxAdr3 = (byte)f.MaxWertAdresse.Offset;
                            neu.MaxAdr4 = f.MaxWertAdresse.BitAnzahl;
                            neu.MaxAdr_ArrayIndex = f.MaxWertAdresse.ArrayIndex;
                        }
                        if (f.MinGWAdresse != null)
                        {
                            neu.MinGrenz1 = (byte)f.MinGWAdresse.GR;
                            neu.MinGrenz2 = (byte)f.MinGWAdresse.PV;
                            neu.MinGrenz3 = (byte)f.MinGWAdresse.Offset;
                            neu.MinGrenz4 = f.MinGWAdresse.BitAnzahl;
                            neu.MinGrenz_ArrayIndex = f.MinGWAdresse_ArrayIndex;
                        }
                        if (f.MaxGWAdresse != null)
                        {
                            neu.MaxGrenz1 = (byte)f.MaxGWAdresse.GR;
                            neu.MaxGrenz2 = (byte)f.MaxGWAdresse.PV;
                            neu.MaxGrenz3 = (byte)f.MaxGWAdresse.Offset;
                            neu.MaxGrenz4 = f.MaxGWAdresse.BitAnzahl;
                            neu.MaxGrenz_ArrayIndex = f.MaxGWAdresse_ArrayIndex;
                        }
                        // Offset rounded half to even and factor as text, as in the cases above.
                        neu.Offset = (long)Math.Round(f.Offset);
                        neu.Formel = GlobalFile.convertFaktor(f.Faktor);
                        neu.PassWort = (byte)f.Passwort;
                        neu.HotKey = f.Funktionstaste;
                        // The real angle goes to Winkel for bars.
                        neu.Winkel = (byte)f.Winkel;
                        neu.FüNull = f.Blinken;
                        // Display mode in TextVote 7 as for decimal fields; TextVote 6 and 0 below
                        // hold the GWFactor flag and the step width, and the other slots stay at
                        // init().
                        neu.set_TextVote(7, f.Anzeige);
                        if (f.Eingabefeld == true) neu.EinFeld = 1;
                        else neu.EinFeld = 0;
                        neu.EinFeld = (byte)f.InputMethod;
                        // Nachkomma is reused as a 1/0 flag for IndicateMinMax.
                        if (f.IndicateMinMax == true) neu.Nachkomma = 1;
                        else neu.Nachkomma = 0;

                        // GWFactor as 1 or 0 in TextVote 6.
                        if (f.GWFactor == true) neu.set_TextVote(6, 1);
                        else neu.set_TextVote(6, 0);
                        // TextVote slot 0 carries the step width for bars.
                        neu.set_TextVote(0, f.StepWidth);
                        if (f.Mode3D == true) neu.D3Darst = 1;
                        else neu.D3Darst = 0;
                        // Six colours, slots 0 to 5.
                        for (var i = 0; i <= 5; i++)
                        {
                            neu[i] = Color.FromArgb(0, f.Farbwahl[i].B, f.Farbwahl[i].G, f.Farbwahl[i].R).ToArgb();
                        }
                        // Bit 6 is the only TextPara(0) bit a bar writes; for example, a
                        // transparent bar whose TextPara(0) was 0 after init() ends up with 64.
                        textPara = neu.get_TextPara(0);
                        if (f.Transparent == true) neu.set_TextPara(0, (byte)GlobalFile.SetBit16(ref textPara, 6));
                        else neu.set_TextPara(0, (byte)GlobalFile.ClearBit16(ref textPara, 6));
                        // Image offset, array index and group blocking close the case.
                        neu.Bild_Offset_verwenden = f.BildOffsetVerwenden;
                        neu.Offset_Array = f.Hauptadresse_ArrayIndex;
                        neu.FieldGroupableBlocked = f.FieldgroupableBlocked;
                        break;
                    }

                // Message-text fields. They fill all five address groups and store offset and
                // factor, alignment, blink setting, angle in TextPara(3), GWFactor, 3D, three
                // fonts, six colours and transparency. Password, hot key, EinFeld, Winkel, bit 7
                // of TextPara(0), FieldGroupableBlocked and every TextVote slot except 6 keep
                // their init() values.
                case string a when a == GlobalFile.Language.GetString("*field_type_meldetext"):
                    {
                        var f = (Feld_MeldeText)this;

                        if (f.Adresse != null)
                        {
                            neu.Adresse1 = (byte)f.Adresse.GR;
                            neu.Adresse2 = (byte)f.Adresse.PV;
                            neu.Adresse3 = (byte)f.Adresse.Offset;
                            neu.Adresse4 = f.Adresse.BitAnzahl;
                            neu.ArrayItem = f.Adresse.ArrayIndex;
                        }

                        if (f.MinWertAdresse != null)
                        {
                            neu.MinAdr1 = (byte)f.MinWertAdresse.GR;
                            neu.MinAdr2 = (byte)f.MinWertAdresse.PV;
                            neu.MinAdr3 = (byte)f.MinWertAdresse.Offset;
                            neu.MinAdr4 = f.MinWertAdresse.BitAnzahl;
                            neu.MinAdr_ArrayIndex = f.MinWertAdresse.ArrayIndex;
                        }
                        if (f.MaxWertAdresse != null)
                        {
                            neu.MaxAdr1 = (byte)f.MaxWertAdresse.GR;
                            neu.MaxAdr2 = (byte)f.MaxWertAdresse.PV;
                            neu.MaxAdr3 = (byte)f.MaxWertAdresse.Offset;
                            neu.MaxAdr4 = f.MaxWertAdresse.BitAnzahl;
                            neu.MaxAdr_ArrayIndex = f.MaxWertAdresse.ArrayIndex;
                        }
                        if (f.MinGWAdresse != null)
                        {
                            neu.MinGrenz1 = (byte)f.MinGWAdresse.GR;
                            neu.MinGrenz2 = (byte)f.MinGWAdresse.PV;
                            neu.MinGrenz3 = (byte)f.MinGWAdresse.Offset;
                            neu.MinGrenz4 = f.MinGWAdresse.BitAnzahl;
                            neu.MinGrenz_ArrayIndex = f.MinGWAdresse_ArrayIndex;
                        }
                        if (f.MaxGWAdresse != null)
                        {
                            neu.MaxGrenz1 = (byte)f.MaxGWAdresse.GR;
                            neu.MaxGrenz2 = (byte)f.MaxGWAdresse.PV;
                            neu.MaxGrenz3 = (byte)f.MaxGWAdresse.Offset;
                            neu.MaxGrenz4 = f.MaxGWAdresse.BitAnzahl;
                            neu.MaxGrenz_ArrayIndex = f.MaxGWAdresse_ArrayIndex;
                        }
                        // Offset and factor as for decimal fields.
                        neu.Offset = (long)Math.Round(f.Offset);
                        neu.Formel = GlobalFile.convertFaktor(f.Faktor);
                        // Nachkomma takes the alignment, as for switches.
                        neu.Nachkomma = (byte)f.Ausrichtung;
                        neu.FüNull = f.Blinken;
                        // The angle goes only to TextPara(3); Winkel is not written for message
                        // texts.
                        neu.set_TextPara(3, (byte)f.Winkel);
                        // GWFactor as 1 or 0 in TextVote 6, as for decimal fields.
                        if (f.GWFactor == true) neu.set_TextVote(6, 1);
                        else neu.set_TextVote(6, 0);

                        if (f.Mode3D == true) neu.D3Darst = 1;
                        else neu.D3Darst = 0;

                        // The font loop runs after TextPara(3) was set, but its indices 0 to 2
                        // never reach index 3.
                        for (var i = 0; i <= 2; i++)
                        {
                            neu.set_Schrift(i, f.Sprache[i].Name);
                            if (f.Sprache[i].Size > 255) neu.set_TextHöhe(i, 255);
                            else neu.set_TextHöhe(i, (byte)Math.Round(f.Sprache[i].Size));
                            textPara = neu.get_TextPara(i);
                            if (f.Sprache[i].Bold == true) neu.set_TextPara(i, (byte)GlobalFile.SetBit16(ref textPara, 0));
                            else neu.set_TextPara(i, (byte)GlobalFile.ClearBit16(ref textPara, 0));
                            textPara = neu.get_TextPara(i);
                            if (f.Sprache[i].Italic == true) neu.set_TextPara(i, (byte)GlobalFile.SetBit16(ref textPara, 1));
                            else neu.set_TextPara(i, (byte)GlobalFile.ClearBit16(ref textPara, 1));
                            textPara = neu.get_TextPara(i);
                            if (f.Sprache[i].Strikeout == true) neu.set_TextPara(i, (byte)GlobalFile.SetBit16(ref textPara, 2));
                            else neu.set_TextPara(i, (byte)GlobalFile.ClearBit16(ref textPara, 2));
                            textPara = neu.get_TextPara(i);
                            if (f.Sprache[i].Underline == true) neu.set_TextPara(i, (byte)GlobalFile.SetBit16(ref textPara, 3));
                            else neu.set_TextPara(i, (byte)GlobalFile.ClearBit16(ref textPara, 3));
                        }

                        // Six colours, slots 0 to 5; fonts and colours use separate slots, so the
                        // order of these two blocks does not matter.
                        for (var i = 0; i <= 5; i++)
                        {
                            neu[i] = Color.FromArgb(0, f.Farbwahl[i].B, f.Farbwahl[i].G, f.Farbwahl[i].R).ToArgb();
                        }
                        // Bit 6 goes on top of the style bits already in TextPara(0).
                        textPara = neu.get_TextPara(0);
                        if (f.Transparent == true) neu.set_TextPara(0, (byte)GlobalFile.SetBit16(ref textPara, 6));
                        else neu.set_TextPara(0, (byte)GlobalFile.ClearBit16(ref textPara, 6));
                        // Image offset and array index; no group-blocking flag for message texts.
                        neu.Bild_Offset_verwenden = f.BildOffsetVerwenden;
                        neu.Offset_Array = f.Hauptadresse_ArrayIndex;

                        break;
                    }

                // Menu fields. They have only a main address plus their own offset parts:
                // Offset_Array, Offset_GR, Offset_PV and three texts joined into Formel.
                // Bildaufruf goes to Aufruf, four colours to slots 0 to 3, then three fonts, and
                // TextVote 0 and 1 follow the AnzeigeAls rule of switches.
                case string a when a == GlobalFile.Language.GetString("*field_type_menu"):
                    {
                        var f = (Feld_Menü)this;

                        if (f.Adresse != null)
                        {
                            neu.Adresse1 = (byte)f.Adresse.GR;
                            neu.Adresse2 = (byte)f.Adresse.PV;
                            neu.Adresse3 = (byte)f.Adresse.Offset;
                            neu.Adresse4 = f.Adresse.BitAnzahl;
                            neu.ArrayItem = f.Adresse.ArrayIndex;
                        }

                        // Password byte, Bildaufruf as text without a length check, hot key, angle
                        // and alignment as for switches.
                        neu.PassWort = (byte)f.Passwort;
                        neu.Aufruf = f.Bildaufruf;
                        neu.HotKey = f.Funktionstaste;
                        neu.Winkel = (byte)f.Winkel;
                        neu.Nachkomma = (byte)f.Ausrichtung;
                        if (f.Mode3D == true) neu.D3Darst = 1;
                        else neu.D3Darst = 0;
                        textPara = neu.get_TextPara(0);
                        // AnzeigeAls 0 clears bit 7 and copies the angle into TextPara(3); any
                        // other value sets bit 7 and leaves TextPara(3) alone.
                        if (f.AnzeigeAls == 0)
                        {
                            neu.set_TextPara(0, (byte)GlobalFile.ClearBit16(ref textPara, 7));
                            neu.set_TextPara(3, (byte)f.Winkel);
                        }
                        else
                            neu.set_TextPara(0, (byte)GlobalFile.SetBit16(ref textPara, 7));
                        // Four colours; slots 4 to 15 keep their init() values.
                        for (var i = 0; i <= 3; i++)
                        {
                            neu[i] = Color.FromArgb(0, f.Farbwahl[i].B, f.Farbwahl[i].G, f.Farbwahl[i].R).ToArgb();
                        }
                        // Three fonts with clamp, rounding and style bits as for switches.
                        for (var i = 0; i <= 2; i++)
                        {
                            neu.set_Schrift(i, f.Sprache[i].Name);
                            if (f.Sprache[i].Size > 255) neu.set_TextHöhe(i, 255);
                            else neu.set_TextHöhe(i, (byte)Math.Round(f.Sprache[i].Size));
                            textPara = neu.get_TextPara(i);
                            if (f.Sprache[i].Bold == true) neu.set_TextPara(i, (byte)GlobalFile.SetBit16(ref textPara, 0));
                            else neu.set_TextPara(i, (byte)GlobalFile.ClearBit16(ref textPara, 0));
                            textPara = neu.get_TextPara(i);
                            if (f.Sprache[i].Italic == true) neu.set_TextPara(i, (byte)GlobalFile.SetBit16(ref textPara, 1));
                            else neu.set_TextPara(i, (byte)GlobalFile.ClearBit16(ref textPara, 1));
                            textPara = neu.get_TextPara(i);
                            if (f.Sprache[i].Strikeout == true) neu.set_TextPara(i, (byte)GlobalFile.SetBit16(ref textPara, 2));
                            else neu.set_TextPara(i, (byte)GlobalFile.ClearBit16(ref textPara, 2));
                            textPara = neu.get_TextPara(i);
                            if (f.Sprache[i].Underline == true) neu.set_TextPara(i, (byte)GlobalFile.SetBit16(ref textPara, 3));
                            else neu.set_TextPara(i, (byte)GlobalFile.ClearBit16(ref textPara, 3));
                        }
                        // Only TextVote 0 and 1: for AnzeigeAls 0 they hold get_TextNr(0) and
                        // get_TextNr(1), otherwise f[0] and f[1]; slots 2 to 7 keep their init()
                        // values.
                        for (var i = 0; i <= 1; i++)
                        {
                            if (f.AnzeigeAls == 0) neu.set_TextVote(i, f.get_TextNr(i));
                            else neu.set_TextVote(i, f[i]);
                        }
                        // Transparency bit 6 after the fonts.
                        textPara = neu.get_TextPara(0);
                        if (f.Transparent == true) neu.set_TextPara(0, (byte)GlobalFile.SetBit16(ref textPara, 6));
                        else neu.set_TextPara(0, (byte)GlobalFile.ClearBit16(ref textPara, 6));
                        neu.Bild_Offset_verwenden = f.BildOffsetVerwenden;
                        // The offset slots come from the menu's own offset properties, not from
                        // the main address; Offset_Array here is f.Offset_Array, not
                        // Hauptadresse_ArrayIndex.
                        neu.Offset_Array = f.Offset_Array;
                        neu.Offset_GR = f.Offset_GR;
                        neu.Offset_PV = f.Offset_PV;
                        // Formel starts empty and collects the three offset texts, each followed
                        // by a semicolon, so nothing from init() stays in it.
                        neu.Formel = "";
                        neu.Formel += f.Offset_Station + ";";
                        neu.Formel += f.Offset_Datenbereich + ";";
                        neu.Formel += f.Offset_Offset + ";";
                        // Formel is the three offset parts joined as "a;b;c;", padded with spaces
                        // or cut to exactly 30 characters. For example, "1;2;3;" is stored
                        // followed by 24 spaces.
                        neu.Formel = Strings.Left(neu.Formel + Strings.Space(30), 30);
                        break;
                    }

                // Call fields. They store a main address, password, angle, hot key, alignment, the
                // link text, four colours, three fonts and TextVote 0 and 1. There is no offset,
                // factor, limit address, image-offset or group setting.
                case string a when a == GlobalFile.Language.GetString("*field_type_aufruf"):
                    {
                        var f = (Feld_Aufruf)this;

                        if (f.Adresse != null)
                        {
                            neu.Adresse1 = (byte)f.Adresse.GR;
                            neu.Adresse2 = (byte)f.Adresse.PV;
                            neu.Adresse3 = (byte)f.Adresse.Offset;
                            neu.Adresse4 = f.Adresse.BitAnzahl;
                            neu.ArrayItem = f.Adresse.ArrayIndex;
                        }

                        // Password, angle, hot key and alignment as for menu fields.
                        neu.PassWort = (byte)f.Passwort;
                        neu.Winkel = (byte)f.Winkel;
                        neu.HotKey = f.Funktionstaste;
                        neu.Nachkomma = (byte)f.Ausrichtung;
                        string Str;
                        // A null link leaves Aufruf and Formel at their init() values. As an
                        // example of the split, a 45-character link puts characters 0 to 29 in
                        // Aufruf and 30 to 44 in Formel.
                        if (f.AufrufLink != null)
                        {
                            Str = f.AufrufLink.TrimEnd();
                            // Links longer than 30 characters continue in Formel: the first 30 go
                            // in Aufruf and the rest in Formel. A shorter link is stored
                            // untrimmed, and Formel keeps its initialized value.
                            if (Str.Length > 30)
                            {
                                neu.Aufruf = Str.Substring(0, 30);
                                neu.Formel = Str.Substring(30);
                            }
                            else
                                neu.Aufruf = f.AufrufLink;
                        }
                        if (f.Mode3D == true) neu.D3Darst = 1;
                        else neu.D3Darst = 0;

                        textPara = neu.get_TextPara(0);
                        // Same AnzeigeAls rule as switches: 0 clears bit 7 and copies the angle to
                        // TextPara(3), anything else sets bit 7.
                        if (f.AnzeigeAls == 0)
                        {
                            neu.set_TextPara(0, (byte)GlobalFile.ClearBit16(ref textPara, 7));
                            neu.set_TextPara(3, (byte)f.Winkel);
                        }
                        else
                            neu.set_TextPara(0, (byte)GlobalFile.SetBit16(ref textPara, 7));
                        // Four colours, slots 0 to 3.
                        for (var i = 0; i <= 3; i++)
                        {
                            neu[i] = Color.FromArgb(0, f.Farbwahl[i].B, f.Farbwahl[i].G, f.Farbwahl[i].R).ToArgb();
                        }
                        for (var i = 0; i <= 2; i++)
                        {
                            neu.set_Schrift(i, f.Sprache[i].Name);
                            if (f.Sprache[i].Size > 255) neu.set_TextHöhe(i, 255);
                            else neu.set_TextHöhe(i, (byte)Math.Round(f.Sprache[i].Size));
                            textPara = neu.get_TextPara(i);
                            if (f.Sprache[i].Bold == true) neu.set_TextPara(i, (byte)GlobalFile.SetBit16(ref textPara, 0));
                            else neu.set_TextPara(i, (byte)GlobalFile.ClearBit16(ref textPara, 0));
                            textPara = neu.get_TextPara(i);
                            if (f.Sprache[i].Italic == true) neu.set_TextPara(i, (byte)GlobalFile.SetBit16(ref textPara, 1));
                            else neu.set_TextPara(i, (byte)GlobalFile.ClearBit16(ref textPara, 1));
                            textPara = neu.get_TextPara(i);
                            if (f.Sprache[i].Strikeout == true) neu.set_TextPara(i, (byte)GlobalFile.SetBit16(ref textPara, 2));
                            else neu.set_TextPara(i, (byte)GlobalFile.ClearBit16(ref textPara, 2));
                            textPara = neu.get_TextPara(i);
                            if (f.Sprache[i].Underline == true) neu.set_TextPara(i, (byte)GlobalFile.SetBit16(ref textPara, 3));
                            else neu.set_TextPara(i, (byte)GlobalFile.ClearBit16(ref textPara, 3));
                        }
                        // Only TextVote 0 and 1.
                        for (var i = 0; i <= 1; i++)
                        {
                            if (f.AnzeigeAls == 0) neu.set_TextVote(i, f.get_TextNr(i));
                            else neu.set_TextVote(i, f[i]);
                        }
                        // Transparency bit 6 ends the case; image offset and array index are not
                        // written for call fields.
                        textPara = neu.get_TextPara(0);
                        if (f.Transparent == true) neu.set_TextPara(0, (byte)GlobalFile.SetBit16(ref textPara, 6));
                        else neu.set_TextPara(0, (byte)GlobalFile.ClearBit16(ref textPara, 6));
                        break;
                    }

                // Application-end fields. They store a main address, password, angle, hot key, the
                // action in Nachkomma, the 3D flag, four colours, three fonts and TextVote 0 and
                // 1, with the AnzeigeAls rule for bit 7 and TextPara(3).
                case string a when a == GlobalFile.Language.GetString("*field_type_applikationende"):
                    {
                        var f = (Feld_ApplikationEnde)this;

                        if (f.Adresse != null)
                        {
                            neu.Adresse1 = (byte)f.Adresse.GR;
                            neu.Adresse2 = (byte)f.Adresse.PV;
                            neu.Adresse3 = (byte)f.Adresse.Offset;
                            neu.Adresse4 = f.Adresse.BitAnzahl;
                            neu.ArrayItem = f.Adresse.ArrayIndex;
                        }

                        neu.PassWort = (byte)f.Passwort;
                        neu.Winkel = (byte)f.Winkel;
                        neu.HotKey = f.Funktionstaste;
                        // Only actions 0 to 5 are kept. Any other value is stored as 0.
                        switch (f.Aktion)
                        {
                            // Each of the cases 0 to 5 writes the action unchanged.
                            case 0:
                                {
                                    neu.Nachkomma = (byte)f.Aktion;
                                    break;
                                }

                            case 1:
                                {
                                    neu.Nachkomma = (byte)f.Aktion;
                                    break;
                                }

                            case 2:
                                {
                                    neu.Nachkomma = (byte)f.Aktion;
                                    break;
                                }

                            case 3:
                                {
                                    neu.Nachkomma = (byte)f.Aktion;
                                    break;
                                }

                            case 4:
                                {
                                    neu.Nachkomma = (byte)f.Aktion;
                                    break;
                                }

                            case 5:
                                {
                                    neu.Nachkomma = (byte)f.Aktion;
                                    break;
                                }

                            // Any other action, for example 7 or -1, is written as 0 and reads
                            // back like action 0.
                            default:
                                {
                                    neu.Nachkomma = 0;
                                    break;
                                }
                        }
                        if (f.Mode3D == true) neu.D3Darst = 1;
                        else neu.D3Darst = 0;
                        textPara = neu.get_TextPara(0);
                        if (f.AnzeigeAls == 0)
                        {
                            neu.set_TextPara(0, (byte)GlobalFile.ClearBit16(ref textPara, 7));
                            neu.set_TextPara(3, (byte)f.Winkel);
                        }
                        else
                        {
                            neu.set_TextPara(0, (byte)GlobalFile.SetBit16(ref textPara, 7));
                        }
                        // Four colours, slots 0 to 3.
                        for (var i = 0; i <= 3; i++)
                        {
                            neu[i] = Color.FromArgb(0, f.Farbwahl[i].B, f.Farbwahl[i].G, f.Farbwahl[i].R).ToArgb();
                        }
                        for (var i = 0; i <= 2; i++)
                        {
                            neu.set_Schrift(i, f.Sprache[i].Name);
                            if (f.Sprache[i].Size > 255) neu.set_TextHöhe(i, 255);
                            else neu.set_TextHöhe(i, (byte)Math.Round(f.Sprache[i].Size));
                            textPara = neu.get_TextPara(i);
                            if (f.Sprache[i].Bold == true) neu.set_TextPara(i, (byte)GlobalFile.SetBit16(ref textPara, 0));
                            else neu.set_TextPara(i, (byte)GlobalFile.ClearBit16(ref textPara, 0));
                            textPara = neu.get_TextPara(i);
                            if (f.Sprache[i].Italic == true) neu.set_TextPara(i, (byte)GlobalFile.SetBit16(ref textPara, 1));
                            else neu.set_TextPara(i, (byte)GlobalFile.ClearBit16(ref textPara, 1));
                            textPara = neu.get_TextPara(i);
                            if (f.Sprache[i].Strikeout == true) neu.set_TextPara(i, (byte)GlobalFile.SetBit16(ref textPara, 2));
                            else neu.set_TextPara(i, (byte)GlobalFile.ClearBit16(ref textPara, 2));
                            textPara = neu.get_TextPara(i);
                            if (f.Sprache[i].Underline == true) neu.set_TextPara(i, (byte)GlobalFile.SetBit16(ref textPara, 3));
                            else neu.set_TextPara(i, (byte)GlobalFile.ClearBit16(ref textPara, 3));
                        }
                        // Only TextVote 0 and 1.
                        for (var i = 0; i <= 1; i++)
                        {
                            if (f.AnzeigeAls == 0) neu.set_TextVote(i, f.get_TextNr(i));
                            else neu.set_TextVote(i, f[i]);
                        }
                        // Transparency ends the case; no image-offset setting for this type.
                        textPara = neu.get_TextPara(0);
                        if (f.Transparent == true) neu.set_TextPara(0, (byte)GlobalFile.SetBit16(ref textPara, 6));
                        else neu.set_TextPara(0, (byte)GlobalFile.ClearBit16(ref textPara, 6));
                        break;
                    }

                // Text reports, keyed by *field_report_text rather than a *field_type_ name. Their
                // layout matches call fields, except that AufrufParameter goes to Aufruf whole and
                // Formel is not touched.
                case string a when a == GlobalFile.Language.GetString("*field_report_text"):
                    {
                        var f = (Feld_TextReport)this;

                        if (f.Adresse != null)
                        {
                            neu.Adresse1 = (byte)f.Adresse.GR;
                            neu.Adresse2 = (byte)f.Adresse.PV;
                            neu.Adresse3 = (byte)f.Adresse.Offset;
                            neu.Adresse4 = f.Adresse.BitAnzahl;
                            neu.ArrayItem = f.Adresse.ArrayIndex;
                        }

                        neu.PassWort = (byte)f.Passwort;
                        neu.Winkel = (byte)f.Winkel;
                        neu.HotKey = f.Funktionstaste;
                        // AufrufParameter is stored as is, with no trimming or split.
                        neu.Aufruf = f.AufrufParameter;
                        // Alignment in Nachkomma.
                        neu.Nachkomma = (byte)f.Ausrichtung;
                        if (f.Mode3D == true) neu.D3Darst = 1;
                        else neu.D3Darst = 0;

                        textPara = neu.get_TextPara(0);
                        // AnzeigeAls rule as for switches.
                        if (f.AnzeigeAls == 0)
                        {
                            neu.set_TextPara(0, (byte)GlobalFile.ClearBit16(ref textPara, 7));
                            neu.set_TextPara(3, (byte)f.Winkel);
                        }
                        else
                        {
                            neu.set_TextPara(0, (byte)GlobalFile.SetBit16(ref textPara, 7));
                        }

                        // Four colours, slots 0 to 3.
                        for (var i = 0; i <= 3; i++)
                        {
                            neu[i] = Color.FromArgb(0, f.Farbwahl[i].B, f.Farbwahl[i].G, f.Farbwahl[i].R).ToArgb();
                        }

                        for (var i = 0; i <= 2; i++)
                        {
                            neu.set_Schrift(i, f.Sprache[i].Name);
                            if (f.Sprache[i].Size > 255) neu.set_TextHöhe(i, 255);
                            else neu.set_TextHöhe(i, (byte)Math.Round(f.Sprache[i].Size));
                            textPara = neu.get_TextPara(i);
                            if (f.Sprache[i].Bold == true) neu.set_TextPara(i, (byte)GlobalFile.SetBit16(ref textPara, 0));
                            else neu.set_TextPara(i, (byte)GlobalFile.ClearBit16(ref textPara, 0));
                            textPara = neu.get_TextPara(i);
                            if (f.Sprache[i].Italic == true) neu.set_TextPara(i, (byte)GlobalFile.SetBit16(ref textPara, 1));
                            else neu.set_TextPara(i, (byte)GlobalFile.ClearBit16(ref textPara, 1));
                            textPara = neu.get_TextPara(i);
                            if (f.Sprache[i].Strikeout == true) neu.set_TextPara(i, (byte)GlobalFile.SetBit16(ref textPara, 2));
                            else neu.set_TextPara(i, (byte)GlobalFile.ClearBit16(ref textPara, 2));
                            textPara = neu.get_TextPara(i);
                            if (f.Sprache[i].Underline == true) neu.set_TextPara(i, (byte)GlobalFile.SetBit16(ref textPara, 3));
                            else neu.set_TextPara(i, (byte)GlobalFile.ClearBit16(ref textPara, 3));
                        }

                        // Only TextVote 0 and 1.
                        for (var i = 0; i <= 1; i++)
                        {
                            if (f.AnzeigeAls == 0) neu.set_TextVote(i, f.get_TextNr(i));
                            else neu.set_TextVote(i, f[i]);
                        }

                        // Transparency bit 6 last.
                        textPara = neu.get_TextPara(0);
                        if (f.Transparent == true) neu.set_TextPara(0, (byte)GlobalFile.SetBit16(ref textPara, 6));
                        else neu.set_TextPara(0, (byte)GlobalFile.ClearBit16(ref textPara, 6));
                        break;
                    }

                // Recipe save fields. They have no address: Adresse1 holds the recipe segment
                // instead, and Adresse2 to Adresse4 and ArrayItem keep their init() values.
                // Password, hot key, angle, the overwrite setting, four colours, three fonts and
                // TextVote 0 and 1 follow.
                case string a when a == GlobalFile.Language.GetString("*field_rezept_rezeptspeichern"):
                    {
                        var f = (Feld_RezeptSpeichern)this;

                        // Password byte and hot-key text first.
                        neu.PassWort = (byte)f.Passwort;
                        neu.HotKey = f.Funktionstaste;
                        // The recipe segment is stored zero-based, so segment 1 is written as 0.
                        // Segment 0 would wrap to 255 in the byte.
                        neu.Adresse1 = (byte)(f.RezeptSegment - 1);
                        // The angle goes to Winkel; TextPara(3) gets it only for AnzeigeAls 0
                        // below.
                        neu.Winkel = (byte)f.Winkel;
                        // Nachkomma carries the overwrite setting for recipe saving.
                        neu.Nachkomma = (byte)f.Überschreiben;

                        if (f.Mode3D == true) neu.D3Darst = 1;
                        else neu.D3Darst = 0;

                        textPara = neu.get_TextPara(0);
                        // AnzeigeAls rule as for switches.
                        if (f.AnzeigeAls == 0)
                        {
                            neu.set_TextPara(0, (byte)GlobalFile.ClearBit16(ref textPara, 7));
                            neu.set_TextPara(3, (byte)f.Winkel);
                        }
                        else
                        {
                            neu.set_TextPara(0, (byte)GlobalFile.SetBit16(ref textPara, 7));
                        }

                        // Four colours, slots 0 to 3.
                        for (var i = 0; i <= 3; i++)
                        {
                            neu[i] = Color.FromArgb(0, f.Farbwahl[i].B, f.Farbwahl[i].G, f.Farbwahl[i].R).ToArgb();
                        }

                        for (var i = 0; i <= 2; i++)
                        {
                            neu.set_Schrift(i, f.Sprache[i].Name);
                            if (f.Sprache[i].Size > 255) neu.set_TextHöhe(i, 255);
                            else neu.set_TextHöhe(i, (byte)Math.Round(f.Sprache[i].Size));
                            textPara = neu.get_TextPara(i);
                            if (f.Sprache[i].Bold == true) neu.set_TextPara(i, (byte)GlobalFile.SetBit16(ref textPara, 0));
                            else neu.set_TextPara(i, (byte)GlobalFile.ClearBit16(ref textPara, 0));
                            textPara = neu.get_TextPara(i);
                            if (f.Sprache[i].Italic == true) neu.set_TextPara(i, (byte)GlobalFile.SetBit16(ref textPara, 1));
                            else neu.set_TextPara(i, (byte)GlobalFile.ClearBit16(ref textPara, 1));
                            textPara = neu.get_TextPara(i);
                            if (f.Sprache[i].Strikeout == true) neu.set_TextPara(i, (byte)GlobalFile.SetBit16(ref textPara, 2));
                            else neu.set_TextPara(i, (byte)GlobalFile.ClearBit16(ref textPara, 2));
                            textPara = neu.get_TextPara(i);
                            if (f.Sprache[i].Underline == true) neu.set_TextPara(i, (byte)GlobalFile.SetBit16(ref textPara, 3));
                            else neu.set_TextPara(i, (byte)GlobalFile.ClearBit16(ref textPara, 3));
                        }

                        // Only TextVote 0 and 1.
                        for (var i = 0; i <= 1; i++)
                        {
                            if (f.AnzeigeAls == 0) neu.set_TextVote(i, f.get_TextNr(i));
                            else neu.set_TextVote(i, f[i]);
                        }

                        // Transparency bit 6 last.
                        textPara = neu.get_TextPara(0);
                        if (f.Transparent == true) neu.set_TextPara(0, (byte)GlobalFile.SetBit16(ref textPara, 6));
                        else neu.set_TextPara(0, (byte)GlobalFile.ClearBit16(ref textPara, 6));
                        break;
                    }

                // Recipe load fields use the save layout without the overwrite setting, so
                // Nachkomma keeps its init() value.
                case string a when a == GlobalFile.Language.GetString("*field_rezept_rezeptladen"):
                    {
                        var f = (Feld_RezeptLaden)this;

                        neu.PassWort = (byte)f.Passwort;
                        neu.HotKey = f.Funktionstaste;
                        // Segment stored zero-based as for saving: segment 3 becomes 2.
                        neu.Adresse1 = (byte)(f.RezeptSegment - 1);

                        neu.Winkel = (byte)f.Winkel;
                        if (f.Mode3D == true) neu.D3Darst = 1;
                        else neu.D3Darst = 0;
                        textPara = neu.get_TextPara(0);
                        // AnzeigeAls rule as for switches.
                        if (f.AnzeigeAls == 0)
                        {
                            neu.set_TextPara(0, (byte)GlobalFile.ClearBit16(ref textPara, 7));
                            neu.set_TextPara(3, (byte)f.Winkel);
                        }
                        else
                        {
                            neu.set_TextPara(0, (byte)GlobalFile.SetBit16(ref textPara, 7));
                        }

                        // Four colours, slots 0 to 3.
                        for (var i = 0; i <= 3; i++)
                        {
                            neu[i] = Color.FromArgb(0, f.Farbwahl[i].B, f.Farbwahl[i].G, f.Farbwahl[i].R).ToArgb();
                        }

                        for (var i = 0; i <= 2; i++)
                        {
                            neu.set_Schrift(i, f.Sprache[i].Name);
                            if (f.Sprache[i].Size > 255) neu.set_TextHöhe(i, 255);
                            else neu.set_TextHöhe(i, (byte)Math.Round(f.Sprache[i].Size));
                            textPara = neu.get_TextPara(i);
                            if (f.Sprache[i].Bold == true) neu.set_TextPara(i, (byte)GlobalFile.SetBit16(ref textPara, 0));
                            else neu.set_TextPara(i, (byte)GlobalFile.ClearBit16(ref textPara, 0));
                            textPara = neu.get_TextPara(i);
                            if (f.Sprache[i].Italic == true) neu.set_TextPara(i, (byte)GlobalFile.SetBit16(ref textPara, 1));
                            else neu.set_TextPara(i, (byte)GlobalFile.ClearBit16(ref textPara, 1));
                            textPara = neu.get_TextPara(i);
                            if (f.Sprache[i].Strikeout == true) neu.set_TextPara(i, (byte)GlobalFile.SetBit16(ref textPara, 2));
                            else neu.set_TextPara(i, (byte)GlobalFile.ClearBit16(ref textPara, 2));
                            textPara = neu.get_TextPara(i);
                            if (f.Sprache[i].Underline == true) neu.set_TextPara(i, (byte)GlobalFile.SetBit16(ref textPara, 3));
                            else neu.set_TextPara(i, (byte)GlobalFile.ClearBit16(ref textPara, 3));
                        }

                        // Only TextVote 0 and 1.
                        for (var i = 0; i <= 1; i++)
                        {
                            if (f.AnzeigeAls == 0) neu.set_TextVote(i, f.get_TextNr(i));
                            else neu.set_TextVote(i, f[i]);
                        }

                        textPara = neu.get_TextPara(0);
                        if (f.Transparent == true) neu.set_TextPara(0, (byte)GlobalFile.SetBit16(ref textPara, 6));
                        else neu.set_TextPara(0, (byte)GlobalFile.ClearBit16(ref textPara, 6));
                        break;
                    }

                // Recipe delete fields use the load layout: segment in Adresse1, password, hot
                // key, angle, four colours, three fonts and TextVote 0 and 1, with Nachkomma left
                // at init().
                case string a when a == GlobalFile.Language.GetString("*field_rezept_rezeptlöschen"):
                    {
                        var f = (Feld_RezeptLöschen)this;
                        neu.PassWort = (byte)f.Passwort;
                        neu.HotKey = f.Funktionstaste;
                        // Zero-based segment as for saving and loading.
                        neu.Adresse1 = (byte)(f.RezeptSegment - 1);
                        neu.Winkel = (byte)f.Winkel;
                        if (f.Mode3D == true) neu.D3Darst = 1;
                        else neu.D3Darst = 0;
                        textPara = neu.get_TextPara(0);
                        // AnzeigeAls rule as for switches.
                        if (f.AnzeigeAls == 0)
                        {
                            neu.set_TextPara(0, (byte)GlobalFile.ClearBit16(ref textPara, 7));
                            neu.set_TextPara(3, (byte)f.Winkel);
                        }
                        else
                        {
                            neu.set_TextPara(0, (byte)GlobalFile.SetBit16(ref textPara, 7));
                        }

                        // Four colours, slots 0 to 3.
                        for (var i = 0; i <= 3; i++)
                        {
                            neu[i] = Color.FromArgb(0, f.Farbwahl[i].B, f.Farbwahl[i].G, f.Farbwahl[i].R).ToArgb();
                        }

                        for (var i = 0; i <= 2; i++)
                        {
                            neu.set_Schrift(i, f.Sprache[i].Name);
                            if (f.Sprache[i].Size > 255) neu.set_TextHöhe(i, 255);
                            else neu.set_TextHöhe(i, (byte)Math.Round(f.Sprache[i].Size));
                            textPara = neu.get_TextPara(i);
                            if (f.Sprache[i].Bold == true) neu.set_TextPara(i, (byte)GlobalFile.SetBit16(ref textPara, 0));
                            else neu.set_TextPara(i, (byte)GlobalFile.ClearBit16(ref textPara, 0));
                            textPara = neu.get_TextPara(i);
                            if (f.Sprache[i].Italic == true) neu.set_TextPara(i, (byte)GlobalFile.SetBit16(ref textPara, 1));
                            else neu.set_TextPara(i, (byte)GlobalFile.ClearBit16(ref textPara, 1));
                            textPara = neu.get_TextPara(i);
                            if (f.Sprache[i].Strikeout == true) neu.set_TextPara(i, (byte)GlobalFile.SetBit16(ref textPara, 2));
                            else neu.set_TextPara(i, (byte)GlobalFile.ClearBit16(ref textPara, 2));
                            textPara = neu.get_TextPara(i);
                            if (f.Sprache[i].Underline == true) neu.set_TextPara(i, (byte)GlobalFile.SetBit16(ref textPara, 3));
                            else neu.set_TextPara(i, (byte)GlobalFile.ClearBit16(ref textPara, 3));
                        }

                        // Only TextVote 0 and 1.
                        for (var i = 0; i <= 1; i++)
                        {
                            if (f.AnzeigeAls == 0) neu.set_TextVote(i, f.get_TextNr(i));
                            else neu.set_TextVote(i, f[i]);
                        }

                        textPara = neu.get_TextPara(0);
                        if (f.Transparent == true) neu.set_TextPara(0, (byte)GlobalFile.SetBit16(ref textPara, 6));
                        else neu.set_TextPara(0, (byte)GlobalFile.ClearBit16(ref textPara, 6));
                        break;
                    }

                // Time fields. They store the main and Min/Max value addresses, the input flag,
                // password, hot key, the angle in TextPara(3) only, the 3D flag, two colours, one
                // font and the image-offset and group settings. TextPara(0) collects style bits 0
                // to 3, transparency bit 6 and Teilung in bit 7.
                case string a when a == GlobalFile.Language.GetString("*field_type_zeit"):
                    {
                        var f = (Feld_Zeit)this;

                        if (f.Adresse != null)
                        {
                            neu.Adresse1 = (byte)f.Adresse.GR;
                            neu.Adresse2 = (byte)f.Adresse.PV;
                            neu.Adresse3 = (byte)f.Adresse.Offset;
                            neu.Adresse4 = f.Adresse.BitAnzahl;
                            neu.ArrayItem = f.Adresse.ArrayIndex;
                        }

                        if (f.MinWertAdresse != null)
                        {
                            neu.MinAdr1 = (byte)f.MinWertAdresse.GR;
                            neu.MinAdr2 = (byte)f.MinWertAdresse.PV;
                            neu.MinAdr3 = (byte)f.MinWertAdresse.Offset;
                            neu.MinAdr4 = f.MinWertAdresse.BitAnzahl;
                            neu.MinAdr_ArrayIndex = f.MinWertAdresse.ArrayIndex;
                        }
                        if (f.MaxWertAdresse != null)
                        {
                            neu.MaxAdr1 = (byte)f.MaxWertAdresse.GR;
                            neu.MaxAdr2 = (byte)f.MaxWertAdresse.PV;
                            neu.MaxAdr3 = (byte)f.MaxWertAdresse.Offset;
                            neu.MaxAdr4 = f.MaxWertAdresse.BitAnzahl;
                            neu.MaxAdr_ArrayIndex = f.MaxWertAdresse.ArrayIndex;
                        }
                        // EinFeld is 1 for an input field and 0 otherwise.
                        if (f.Eingabefeld == true) neu.EinFeld = 1;
                        else neu.EinFeld = 0;
                        neu.PassWort = (byte)f.Passwort;
                        neu.HotKey = f.Funktionstaste;
                        // The angle goes only to TextPara(3); Winkel is not written for time
                        // fields.
                        neu.set_TextPara(3, (byte)f.Winkel);
                        if (f.Mode3D == true) neu.D3Darst = 1;
                        else neu.D3Darst = 0;

                        // Back_Color in slot 0 and Fore_Color in slot 1, both swapped; slots 2 to
                        // 15 keep their init() values.
                        neu[0] = Color.FromArgb(0, f.Back_Color.B, f.Back_Color.G, f.Back_Color.R).ToArgb();
                        neu[1] = Color.FromArgb(0, f.Fore_Color.B, f.Fore_Color.G, f.Fore_Color.R).ToArgb();
                        // One font at index 0, with the usual clamp, rounding and style bits.
                        neu.set_Schrift(0, f.Sprache.Name);
                        if (f.Sprache.Size > 255) neu.set_TextHöhe(0, 255);
                        else neu.set_TextHöhe(0, (byte)Math.Round(f.Sprache.Size));
                        textPara = neu.get_TextPara(0);
                        if (f.Sprache.Bold == true) neu.set_TextPara(0, (byte)GlobalFile.SetBit16(ref textPara, 0));
                        else neu.set_TextPara(0, (byte)GlobalFile.ClearBit16(ref textPara, 0));
                        textPara = neu.get_TextPara(0);
                        if (f.Sprache.Italic == true) neu.set_TextPara(0, (byte)GlobalFile.SetBit16(ref textPara, 1));
                        else neu.set_TextPara(0, (byte)GlobalFile.ClearBit16(ref textPara, 1));
                        textPara = neu.get_TextPara(0);
                        if (f.Sprache.Strikeout == true) neu.set_TextPara(0, (byte)GlobalFile.SetBit16(ref textPara, 2));
                        else neu.set_TextPara(0, (byte)GlobalFile.ClearBit16(ref textPara, 2));
                        textPara = neu.get_TextPara(0);
                        if (f.Sprache.Underline == true) neu.set_TextPara(0, (byte)GlobalFile.SetBit16(ref textPara, 3));
                        else neu.set_TextPara(0, (byte)GlobalFile.ClearBit16(ref textPara, 3));
                        // Each bit step reloads TextPara(0), so bits 0 to 3, 6 and 7 all end up in
                        // one byte: if init() left it at 0, a bold, transparent field with Teilung
                        // 1 ends with 1 + 64 + 128 = 193.
                        textPara = neu.get_TextPara(0);
                        if (f.Transparent == true) neu.set_TextPara(0, (byte)GlobalFile.SetBit16(ref textPara, 6));
                        else neu.set_TextPara(0, (byte)GlobalFile.ClearBit16(ref textPara, 6));
                        textPara = neu.get_TextPara(0);
                        // For time fields, bit 7 of TextPara(0) holds Teilung instead of
                        // AnzeigeAls: clear for 0, set otherwise.
                        if (f.Teilung == 0)
                            neu.set_TextPara(0, (byte)GlobalFile.ClearBit16(ref textPara, 7));
                        else
                            neu.set_TextPara(0, (byte)GlobalFile.SetBit16(ref textPara, 7));
                        // Image offset, array index and group blocking close the case.
                        neu.Bild_Offset_verwenden = f.BildOffsetVerwenden;
                        neu.Offset_Array = f.Hauptadresse_ArrayIndex;
                        neu.FieldGroupableBlocked = f.FieldgroupableBlocked;

                        break;
                    }

                // Date fields. Same layout as time fields, except that bit 7 of TextPara(0) is not
                // written, since there is no Teilung step.
                case string a when a == GlobalFile.Language.GetString("*field_type_datum"):
                    {
                        var f = (Feld_Datum)this;

                        if (f.Adresse != null)
                        {
                            neu.Adresse1 = (byte)f.Adresse.GR;
                            neu.Adresse2 = (byte)f.Adresse.PV;
                            neu.Adresse3 = (byte)f.Adresse.Offset;
                            neu.Adresse4 = f.Adresse.BitAnzahl;
                            neu.ArrayItem = f.Adresse.ArrayIndex;
                        }

                        if (f.MinWertAdresse != null)
                        {
                            neu.MinAdr1 = (byte)f.MinWertAdresse.GR;
                            neu.MinAdr2 = (byte)f.MinWertAdresse.PV;
                            neu.MinAdr3 = (byte)f.MinWertAdresse.Offset;
                            neu.MinAdr4 = f.MinWertAdresse.BitAnzahl;
                            neu.MinAdr_ArrayIndex = f.MinWertAdresse.ArrayIndex;
                        }
                        if (f.MaxWertAdresse != null)
                        {
                            neu.MaxAdr1 = (byte)f.MaxWertAdresse.GR;
                            neu.MaxAdr2 = (byte)f.MaxWertAdresse.PV;
                            neu.MaxAdr3 = (byte)f.MaxWertAdresse.Offset;
                            neu.MaxAdr4 = f.MaxWertAdresse.BitAnzahl;
                            neu.MaxAdr_ArrayIndex = f.MaxWertAdresse.ArrayIndex;
                        }
                        // EinFeld is 1 for an input field and 0 otherwise.
                        if (f.Eingabefeld == true) neu.EinFeld = 1;
                        else neu.EinFeld = 0;
                        neu.PassWort = (byte)f.Passwort;
                        neu.HotKey = f.Funktionstaste;
                        // Angle only in TextPara(3), as for time fields.
                        neu.set_TextPara(3, (byte)f.Winkel);
                        if (f.Mode3D == true) neu.D3Darst = 1;
                        else neu.D3Darst = 0;

                        // Back_Color in slot 0, Fore_Color in slot 1.
                        neu[0] = Color.FromArgb(0, f.Back_Color.B, f.Back_Color.G, f.Back_Color.R).ToArgb();
                        neu[1] = Color.FromArgb(0, f.Fore_Color.B, f.Fore_Color.G, f.Fore_Color.R).ToArgb();
                        neu.set_Schrift(0, f.Sprache.Name);
                        if (f.Sprache.Size > 255) neu.set_TextHöhe(0, 255);
                        else neu.set_TextHöhe(0, (byte)Math.Round(f.Sprache.Size));
                        textPara = neu.get_TextPara(0);
                        if (f.Sprache.Bold == true) neu.set_TextPara(0, (byte)GlobalFile.SetBit16(ref textPara, 0));
                        else neu.set_TextPara(0, (byte)GlobalFile.ClearBit16(ref textPara, 0));
                        textPara = neu.get_TextPara(0);
                        if (f.Sprache.Italic == true) neu.set_TextPara(0, (byte)GlobalFile.SetBit16(ref textPara, 1));
                        else neu.set_TextPara(0, (byte)GlobalFile.ClearBit16(ref textPara, 1));
                        textPara = neu.get_TextPara(0);
                        if (f.Sprache.Strikeout == true) neu.set_TextPara(0, (byte)GlobalFile.SetBit16(ref textPara, 2));
                        else neu.set_TextPara(0, (byte)GlobalFile.ClearBit16(ref textPara, 2));
                        textPara = neu.get_TextPara(0);
                        if (f.Sprache.Underline == true) neu.set_TextPara(0, (byte)GlobalFile.SetBit16(ref textPara, 3));
                        else neu.set_TextPara(0, (byte)GlobalFile.ClearBit16(ref textPara, 3));
                        // Transparency is the last TextPara(0) bit written here.
                        textPara = neu.get_TextPara(0);
                        if (f.Transparent == true) neu.set_TextPara(0, (byte)GlobalFile.SetBit16(ref textPara, 6));
                        else neu.set_TextPara(0, (byte)GlobalFile.ClearBit16(ref textPara, 6));
                        // Image offset, array index and group blocking close the case.
                        neu.Bild_Offset_verwenden = f.BildOffsetVerwenden;
                        neu.Offset_Array = f.Hauptadresse_ArrayIndex;
                        neu.FieldGroupableBlocked = f.FieldgroupableBlocked;
                        break;
                    }

                // ASCII string fields. They store the main address, Anzeige in Winkel, alignment
                // in Nachkomma, the angle in TextPara(3), the input flag, hot key, password, 3D,
                // two colours, one font and transparency, then image offset and array index; there
                // is no group-blocking flag and no bit 7.
                case string a when a == GlobalFile.Language.GetString("*field_type_asciistring"):
                    {
                        var f = (Feld_ASCII)this;

                        if (f.Adresse != null)
                        {
                            neu.Adresse1 = (byte)f.Adresse.GR;
                            neu.Adresse2 = (byte)f.Adresse.PV;
                            neu.Adresse3 = (byte)f.Adresse.Offset;
                            neu.Adresse4 = f.Adresse.BitAnzahl;
                            neu.ArrayItem = f.Adresse.ArrayIndex;
                        }

                        // For ASCII fields, Winkel carries Anzeige and the real angle is in
                        // TextPara(3).
                        neu.Winkel = (byte)f.Anzeige;
                        // Alignment in Nachkomma.
                        neu.Nachkomma = (byte)f.Ausrichtung;
                        neu.set_TextPara(3, (byte)f.Winkel);
                        // EinFeld is 1 for an input field and 0 otherwise.
                        if (f.Eingabefeld == true) neu.EinFeld = 1;
                        else neu.EinFeld = 0;
                        neu.HotKey = f.Funktionstaste;
                        neu.PassWort = (byte)f.Passwort;
                        if (f.Mode3D == true) neu.D3Darst = 1;
                        else neu.D3Darst = 0;

                        // Two colours: background in slot 0, foreground in slot 1.
                        neu[0] = Color.FromArgb(0, f.Back_Color.B, f.Back_Color.G, f.Back_Color.R).ToArgb();
                        neu[1] = Color.FromArgb(0, f.Fore_Color.B, f.Fore_Color.G, f.Fore_Color.R).ToArgb();
                        // One font at index 0 with clamp, rounding and style bits.
                        neu.set_Schrift(0, f.Sprache.Name);
                        if (f.Sprache.Size > 255) neu.set_TextHöhe(0, 255);
                        else neu.set_TextHöhe(0, (byte)Math.Round(f.Sprache.Size));
                        textPara = neu.get_TextPara(0);
                        if (f.Sprache.Bold == true) neu.set_TextPara(0, (byte)GlobalFile.SetBit16(ref textPara, 0));
                        else neu.set_TextPara(0, (byte)GlobalFile.ClearBit16(ref textPara, 0));
                        textPara = neu.get_TextPara(0);
                        if (f.Sprache.Italic == true) neu.set_TextPara(0, (byte)GlobalFile.SetBit16(ref textPara, 1));
                        else neu.set_TextPara(0, (byte)GlobalFile.ClearBit16(ref textPara, 1));
                        textPara = neu.get_TextPara(0);
                        if (f.Sprache.Strikeout == true) neu.set_TextPara(0, (byte)GlobalFile.SetBit16(ref textPara, 2));
                        else neu.set_TextPara(0, (byte)GlobalFile.ClearBit16(ref textPara, 2));
                        textPara = neu.get_TextPara(0);
                        if (f.Sprache.Underline == true) neu.set_TextPara(0, (byte)GlobalFile.SetBit16(ref textPara, 3));
                        else neu.set_TextPara(0, (byte)GlobalFile.ClearBit16(ref textPara, 3));

                        // Transparency bit 6 after the style bits.
                        textPara = neu.get_TextPara(0);
                        if (f.Transparent == true) neu.set_TextPara(0, (byte)GlobalFile.SetBit16(ref textPara, 6));
                        else neu.set_TextPara(0, (byte)GlobalFile.ClearBit16(ref textPara, 6));
                        neu.Bild_Offset_verwenden = f.BildOffsetVerwenden;
                        neu.Offset_Array = f.Hauptadresse_ArrayIndex;
                        break;
                    }

                // Line animations store only a main address, the 3D flag and the background
                // colour; every other type-specific slot keeps its init() value.
                case string a when a == GlobalFile.Language.GetString("*field_type_linienanimation"):
                    {
                        var f = (Feld_LinienAnimation)this;

                        if (f.Adresse != null)
                        {
                            neu.Adresse1 = (byte)f.Adresse.GR;
                            neu.Adresse2 = (byte)f.Adresse.PV;
                            neu.Adresse3 = (byte)f.Adresse.Offset;
                            neu.Adresse4 = f.Adresse.BitAnzahl;
                            neu.ArrayItem = f.Adresse.ArrayIndex;
                        }

                        if (f.Mode3D == true) neu.D3Darst = 1;
                        else neu.D3Darst = 0;
                        // Hintergrundfarbe goes into slot 0 with the usual byte swap; slots 1 to
                        // 15 are not written.
                        neu[0] = (Color.FromArgb(0, f.Hintergrundfarbe.B, f.Hintergrundfarbe.G, f.Hintergrundfarbe.R).ToArgb());
                        break;
                    }


                // Push buttons. They follow the switch layout with the display address in the
                // MinGrenz slots, but have no Min/Max value addresses and no factor: Offset
                // carries the Inverted flag instead, and EinFeld the status-control flag. Colours
                // are interleaved, and all eight TextVote slots are written.
                case string a when a == GlobalFile.Language.GetString("*field_type_taster"):
                    {
                        var f = (Feld_Taster)this;

                        if (f.Adresse != null)
                        {
                            neu.Adresse1 = (byte)f.Adresse.GR;
                            neu.Adresse2 = (byte)f.Adresse.PV;
                            neu.Adresse3 = (byte)f.Adresse.Offset;
                            neu.Adresse4 = f.Adresse.BitAnzahl;
                            neu.ArrayItem = f.Adresse.ArrayIndex;
                        }

                        // Password, hot key, angle, blink setting and alignment as for switches.
                        neu.PassWort = (byte)f.Passwort;
                        neu.HotKey = f.Funktionstaste;
                        neu.Winkel = (byte)f.Winkel;
                        neu.FüNull = f.Blinken;
                        neu.Nachkomma = (byte)f.Ausrichtung;
                        // DarstellungAdresse takes the MinGrenz slots as for switches.
                        if (f.DarstellungAdresse != null)
                        {
                            neu.MinGrenz1 = (byte)f.DarstellungAdresse.GR;
                            neu.MinGrenz2 = (byte)f.DarstellungAdresse.PV;
                            neu.MinGrenz3 = (byte)f.DarstellungAdresse.Offset;
                            neu.MinGrenz4 = f.DarstellungAdresse.BitAnzahl;
                            neu.MinGrenz_ArrayIndex = f.DarstellungAdresse.ArrayIndex;
                        }
                        if (f.Mode3D == true) neu.D3Darst = 1;
                        else neu.D3Darst = 0;
                        textPara = neu.get_TextPara(0);
                        // AnzeigeAls rule as for switches.
                        if (f.AnzeigeAls == 0)
                        {
                            neu.set_TextPara(0, (byte)GlobalFile.ClearBit16(ref textPara, 7));
                            neu.set_TextPara(3, (byte)f.Winkel);
                        }
                        else
                            neu.set_TextPara(0, (byte)GlobalFile.SetBit16(ref textPara, 7));

                        // EinFeld is inverted here: status control on stores 0, off stores 1.
                        if (f.Statuskontrolle == true)
                            neu.EinFeld = 0;
                        else
                            neu.EinFeld = 1;

                        // Offset is reused as a 1/0 flag for Inverted.
                        if (f.Inverted == true)
                            neu.Offset = 1;
                        else
                            neu.Offset = 0;

                        // Taster colours are interleaved. Farbwahl[0..7] go to the even slots
                        // 0,2,…,14 and Farbwahl[8..15] go to the odd slots 1,3,…,15. Farbwahl[k]
                        // and Farbwahl[k+8] therefore sit next to each other in the record.
                        neu[0] = Color.FromArgb(0, f.Farbwahl[0].B, f.Farbwahl[0].G, f.Farbwahl[0].R).ToArgb();
                        // For example, Farbwahl[1] goes to slot 2 and its partner Farbwahl[9] to
                        // slot 3.
                        neu[2] = Color.FromArgb(0, f.Farbwahl[1].B, f.Farbwahl[1].G, f.Farbwahl[1].R).ToArgb();
                        neu[4] = Color.FromArgb(0, f.Farbwahl[2].B, f.Farbwahl[2].G, f.Farbwahl[2].R).ToArgb();
                        neu[6] = Color.FromArgb(0, f.Farbwahl[3].B, f.Farbwahl[3].G, f.Farbwahl[3].R).ToArgb();
                        neu[8] = Color.FromArgb(0, f.Farbwahl[4].B, f.Farbwahl[4].G, f.Farbwahl[4].R).ToArgb();
                        neu[10] = Color.FromArgb(0, f.Farbwahl[5].B, f.Farbwahl[5].G, f.Farbwahl[5].R).ToArgb();
                        neu[12] = Color.FromArgb(0, f.Farbwahl[6].B, f.Farbwahl[6].G, f.Farbwahl[6].R).ToArgb();
                        neu[14] = Color.FromArgb(0, f.Farbwahl[7].B, f.Farbwahl[7].G, f.Farbwahl[7].R).ToArgb();
                        neu[1] = Color.FromArgb(0, f.Farbwahl[8].B, f.Farbwahl[8].G, f.Farbwahl[8].R).ToArgb();
                        neu[3] = Color.FromArgb(0, f.Farbwahl[9].B, f.Farbwahl[9].G, f.Farbwahl[9].R).ToArgb();
                        neu[5] = Color.FromArgb(0, f.Farbwahl[10].B, f.Farbwahl[10].G, f.Farbwahl[10].R).ToArgb();
                        neu[7] = Color.FromArgb(0, f.Farbwahl[11].B, f.Farbwahl[11].G, f.Farbwahl[11].R).ToArgb();
                        neu[9] = Color.FromArgb(0, f.Farbwahl[12].B, f.Farbwahl[12].G, f.Farbwahl[12].R).ToArgb();
                        neu[11] = Color.FromArgb(0, f.Farbwahl[13].B, f.Farbwahl[13].G, f.Farbwahl[13].R).ToArgb();
                        neu[13] = Color.FromArgb(0, f.Farbwahl[14].B, f.Farbwahl[14].G, f.Farbwahl[14].R).ToArgb();
                        neu[15] = Color.FromArgb(0, f.Farbwahl[15].B, f.Farbwahl[15].G, f.Farbwahl[15].R).ToArgb();

                        // Three fonts with clamp, rounding and style bits.
                        for (var i = 0; i <= 2; i++)
                        {
                            neu.set_Schrift(i, f.Sprache[i].Name);
                            if (f.Sprache[i].Size > 255) neu.set_TextHöhe(i, 255);
                            else neu.set_TextHöhe(i, (byte)Math.Round(f.Sprache[i].Size));
                            textPara = neu.get_TextPara(i);
                            if (f.Sprache[i].Bold == true) neu.set_TextPara(i, (byte)GlobalFile.SetBit16(ref textPara, 0));
                            else neu.set_TextPara(i, (byte)GlobalFile.ClearBit16(ref textPara, 0));
                            textPara = neu.get_TextPara(i);
                            if (f.Sprache[i].Italic == true) neu.set_TextPara(i, (byte)GlobalFile.SetBit16(ref textPara, 1));
                            else neu.set_TextPara(i, (byte)GlobalFile.ClearBit16(ref textPara, 1));
                            textPara = neu.get_TextPara(i);
                            if (f.Sprache[i].Strikeout == true) neu.set_TextPara(i, (byte)GlobalFile.SetBit16(ref textPara, 2));
                            else neu.set_TextPara(i, (byte)GlobalFile.ClearBit16(ref textPara, 2));
                            textPara = neu.get_TextPara(i);
                            if (f.Sprache[i].Underline == true) neu.set_TextPara(i, (byte)GlobalFile.SetBit16(ref textPara, 3));
                            else neu.set_TextPara(i, (byte)GlobalFile.ClearBit16(ref textPara, 3));
                        }

                        // All eight TextVote slots, chosen by AnzeigeAls.
                        for (var i = 0; i <= 7; i++)
                        {
                            if (f.AnzeigeAls == 0) neu.set_TextVote(i, f.get_TextNr(i));
                            else neu.set_TextVote(i, f[i]);
                        }

                        textPara = neu.get_TextPara(0);
                        if (f.Transparent == true) neu.set_TextPara(0, (byte)GlobalFile.SetBit16(ref textPara, 6));
                        else neu.set_TextPara(0, (byte)GlobalFile.ClearBit16(ref textPara, 6));
                        // Image offset, array index and group blocking close the case.
                        neu.Bild_Offset_verwenden = f.BildOffsetVerwenden;
                        neu.Offset_Array = f.Hauptadresse_ArrayIndex;
                        neu.FieldGroupableBlocked = f.FieldgroupableBlocked;
                        break;
                    }

                // Pro-format fields. They store only VariableZeichenkette in Aufruf, a fixed grey
                // colour in slot 0 and D3Darst 1; no address, font or other colour is written.
                case string a when a == GlobalFile.Language.GetString("*field_type_proformat"):
                    {
                        var f = (Feld_ProFormat)this;
                        // The text is stored unchanged, with no length check.
                        neu.Aufruf = f.VariableZeichenkette;
                        // Pro-format fields always get a fixed grey background (192,192,192 in the
                        // swapped layout) and 3D display on.
                        neu[0] = Color.FromArgb(0, 192, 192, 192).ToArgb();
                        neu.D3Darst = 1;
                        break;
                    }

                // Line diagrams. They store the main and Min/Max value addresses, the
                // AnzahlMesswerte address in the MinGrenz slots, offset and factor, line type and
                // width, three settings in TextPara 0 to 2, two colours and f[0] in TextVote 0. No
                // font is written.
                case string a when a == GlobalFile.Language.GetString("*field_type_liniendiagramm"):
                    {
                        var f = (Feld_LinienDiagramm)this;

                        if (f.Adresse != null)
                        {
                            neu.Adresse1 = (byte)f.Adresse.GR;
                            neu.Adresse2 = (byte)f.Adresse.PV;
                            neu.Adresse3 = (byte)f.Adresse.Offset;
                            neu.Adresse4 = f.Adresse.BitAnzahl;
                            neu.ArrayItem = f.Adresse.ArrayIndex;
                        }

                        if (f.MinWertAdresse != null)
                        {
                            neu.MinAdr1 = (byte)f.MinWertAdresse.GR;
                            neu.MinAdr2 = (byte)f.MinWertAdresse.PV;
                            neu.MinAdr3 = (byte)f.MinWertAdresse.Offset;
                            neu.MinAdr4 = f.MinWertAdresse.BitAnzahl;
                            neu.MinAdr_ArrayIndex = f.MinWertAdresse.ArrayIndex;
                        }
                        if (f.MaxWertAdresse != null)
                        {
                            neu.MaxAdr1 = (byte)f.MaxWertAdresse.GR;
                            neu.MaxAdr2 = (byte)f.MaxWertAdresse.PV;
                            neu.MaxAdr3 = (byte)f.MaxWertAdresse.Offset;
                            neu.MaxAdr4 = f.MaxWertAdresse.BitAnzahl;
                            neu.MaxAdr_ArrayIndex = f.MaxWertAdresse.ArrayIndex;
                        }

                        // AnzahlMesswerte takes the MinGrenz slots; MaxGrenz keeps its init()
                        // values.
                        if (f.AnzahlMesswerte != null)
                        {
                            neu.MinGrenz1 = (byte)f.AnzahlMesswerte.GR;
                            neu.MinGrenz2 = (byte)f.AnzahlMesswerte.PV;
                            neu.MinGrenz3 = (byte)f.AnzahlMesswerte.Offset;
                            neu.MinGrenz4 = f.AnzahlMesswerte.BitAnzahl;
                            neu.MinGrenz_ArrayIndex = f.AnzahlMesswerte.ArrayIndex;
                        }

                        // Offset rounded half to even, factor as text.
                        neu.Offset = (long)Math.Round(f.Offset);
                        neu.Formel = GlobalFile.convertFaktor(f.Faktor);
                        // For line diagrams, Nachkomma holds the line type and PassWort holds the
                        // line width.
                        neu.Nachkomma = (byte)f.Linientyp;
                        neu.PassWort = (byte)f.Linienbreite;

                        // TextPara 0–2 hold whole settings here (background, data type,
                        // orientation) rather than font bit flags.
                        neu.set_TextPara(0, (byte)f.Hintergrund);
                        // TextPara 1 and 2 get the data type display and the orientation as single
                        // bytes; no bit step follows in this case, so TextPara 0 to 2 keep exactly
                        // these bytes.
                        neu.set_TextPara(1, (byte)f.DatenTypAnzeige);
                        neu.set_TextPara(2, (byte)f.Orientation);

                        if (f.Mode3D == true) neu.D3Darst = 1;
                        else neu.D3Darst = 0;
                        // Back_Color in slot 0, Fore_Color in slot 1.
                        neu[0] = Color.FromArgb(0, f.Back_Color.B, f.Back_Color.G, f.Back_Color.R).ToArgb();
                        neu[1] = Color.FromArgb(0, f.Fore_Color.B, f.Fore_Color.G, f.Fore_Color.R).ToArgb();
                        // Only TextVote 0 is written, with f[0].
                        neu.set_TextVote(0, f[0]);

                        // Image offset and array index close the case.
                        neu.Bild_Offset_verwenden = f.BildOffsetVerwenden;
                        neu.Offset_Array = f.Hauptadresse_ArrayIndex;
                        break;
                    }

                // Symbol animations. All five address groups carry their own addresses, and f[0]
                // to f[7] fill the eight TextVote slots; no colour, font, offset or factor is
                // stored.
                case string a when a == GlobalFile.Language.GetString("*field_type_symbolanimation"):
                    {
                        var f = (Feld_SymbolAnimation)this;

                        // The symbol address fills the main address slots. X and Y position fill
                        // the Min and Max address slots, and width and height fill the Min and Max
                        // limit slots.
                        if (f.Symbol != null)
                        {
                            neu.Adresse1 = (byte)f.Symbol.GR;
                            neu.Adresse2 = (byte)f.Symbol.PV;
                            neu.Adresse3 = (byte)f.Symbol.Offset;
                            neu.Adresse4 = f.Symbol.BitAnzahl;
                            neu.ArrayItem = f.Symbol.ArrayIndex;
                        }
                        if (f.XPosition != null)
                        {
                            neu.MinAdr1 = (byte)f.XPosition.GR;
                            neu.MinAdr2 = (byte)f.XPosition.PV;
                            neu.MinAdr3 = (byte)f.XPosition.Offset;
                            neu.MinAdr4 = f.XPosition.BitAnzahl;
                            neu.MinAdr_ArrayIndex = f.XPosition.ArrayIndex;
                        }
                        if (f.YPosition != null)
                        {
                            neu.MaxAdr1 = (byte)f.YPosition.GR;
                            neu.MaxAdr2 = (byte)f.YPosition.PV;
                            neu.MaxAdr3 = (byte)f.YPosition.Offset;
                            neu.MaxAdr4 = f.YPosition.BitAnzahl;
                            neu.MaxAdr_ArrayIndex = f.YPosition.ArrayIndex;
                        }
                        if (f.Breite != null)
                        {
                            neu.MinGrenz1 = (byte)f.Breite.GR;
                            neu.MinGrenz2 = (byte)f.Breite.PV;
                            neu.MinGrenz3 = (byte)f.Breite.Offset;
                            neu.MinGrenz4 = f.Breite.BitAnzahl;
                            neu.MinGrenz_ArrayIndex = f.Breite.ArrayIndex;
                        }
                        if (f.Höhe != null)
                        {
                            neu.MaxGrenz1 = (byte)f.Höhe.GR;
                            neu.MaxGrenz2 = (byte)f.Höhe.PV;
                            neu.MaxGrenz3 = (byte)f.Höhe.Offset;
                            neu.MaxGrenz4 = f.Höhe.BitAnzahl;
                            neu.MaxGrenz_ArrayIndex = f.Höhe.ArrayIndex;
                        }

                        if (f.Mode3D == true) neu.D3Darst = 1;
                        else neu.D3Darst = 0;
                        // f[i] goes straight into each TextVote slot; AnzeigeAls plays no part
                        // here.
                        for (var i = 0; i <= 7; i++)
                        {
                            neu.set_TextVote(i, f[i]);
                        }

                        break;
                    }

                // Image-format fields store a main address and four numbers in TextVote 4 to 7;
                // D3Darst, colours, fonts and TextVote 0 to 3 keep their init() values.
                case string a when a == GlobalFile.Language.GetString("*field_type_bildformat"):
                    {
                        var f = (Feld_BildFormat)this;

                        if (f.Adresse != null)
                        {
                            neu.Adresse1 = (byte)f.Adresse.GR;
                            neu.Adresse2 = (byte)f.Adresse.PV;
                            neu.Adresse3 = (byte)f.Adresse.Offset;
                            neu.Adresse4 = f.Adresse.BitAnzahl;
                            neu.ArrayItem = f.Adresse.ArrayIndex;
                        }

                        // Image-format position and size go in TextVote slots 4–7 rather than in
                        // geometry fields.
                        neu.set_TextVote(4, f.XPosition);
                        neu.set_TextVote(5, f.YPosition);
                        neu.set_TextVote(6, f.Breite);
                        neu.set_TextVote(7, f.Höhe);
                        break;
                    }

                // Key-transfer fields. They store a main address, hot key, AppName in Aufruf, a
                // visibility byte in Nachkomma, Tastencodes in Formel, angle, 3D, four colours,
                // three fonts and TextVote 0 and 1, with the AnzeigeAls rule for bit 7.
                case string a when a == GlobalFile.Language.GetString("*field_type_tastentransfer"):
                    {
                        var f = (Feld_Tastentransfer)this;

                        if (f.Adresse != null)
                        {
                            neu.Adresse1 = (byte)f.Adresse.GR;
                            neu.Adresse2 = (byte)f.Adresse.PV;
                            neu.Adresse3 = (byte)f.Adresse.Offset;
                            neu.Adresse4 = f.Adresse.BitAnzahl;
                            neu.ArrayItem = f.Adresse.ArrayIndex;
                        }

                        // Hot key and AppName are stored as text without length checks.
                        neu.HotKey = f.Funktionstaste;
                        neu.Aufruf = f.AppName;
                        // A visible element stores 255 here, because (byte)-1 wraps in an
                        // unchecked context, and a hidden one stores 0.
                        neu.Nachkomma = (byte)((f.isVisible) ? -1 : 0);
                        // Formel holds Tastencodes as is.
                        neu.Formel = f.Tastencodes;
                        neu.Winkel = (byte)f.Winkel;
                        if (f.Mode3D == true) neu.D3Darst = 1;
                        else neu.D3Darst = 0;

                        textPara = neu.get_TextPara(0);
                        // AnzeigeAls rule as for switches.
                        if (f.AnzeigeAls == 0)
                        {
                            neu.set_TextPara(0, (byte)GlobalFile.ClearBit16(ref textPara, 7));
                            neu.set_TextPara(3, (byte)f.Winkel);
                        }
                        else
                            neu.set_TextPara(0, (byte)GlobalFile.SetBit16(ref textPara, 7));
                        // Four colours, slots 0 to 3.
                        for (var i = 0; i <= 3; i++)
                        {
                            neu[i] = Color.FromArgb(0, f.Farbwahl[i].B, f.Farbwahl[i].G, f.Farbwahl[i].R).ToArgb();
                        }
                        for (var i = 0; i <= 2; i++)
                        {
                            neu.set_Schrift(i, f.Sprache[i].Name);
                            if (f.Sprache[i].Size > 255) neu.set_TextHöhe(i, 255);
                            else neu.set_TextHöhe(i, (byte)Math.Round(f.Sprache[i].Size));
                            textPara = neu.get_TextPara(i);
                            if (f.Sprache[i].Bold == true) neu.set_TextPara(i, (byte)GlobalFile.SetBit16(ref textPara, 0));
                            else neu.set_TextPara(i, (byte)GlobalFile.ClearBit16(ref textPara, 0));
                            textPara = neu.get_TextPara(i);
                            if (f.Sprache[i].Italic == true) neu.set_TextPara(i, (byte)GlobalFile.SetBit16(ref textPara, 1));
                            else neu.set_TextPara(i, (byte)GlobalFile.ClearBit16(ref textPara, 1));
                            textPara = neu.get_TextPara(i);
                            if (f.Sprache[i].Strikeout == true) neu.set_TextPara(i, (byte)GlobalFile.SetBit16(ref textPara, 2));
                            else neu.set_TextPara(i, (byte)GlobalFile.ClearBit16(ref textPara, 2));
                            textPara = neu.get_TextPara(i);
                            if (f.Sprache[i].Underline == true) neu.set_TextPara(i, (byte)GlobalFile.SetBit16(ref textPara, 3));
                            else neu.set_TextPara(i, (byte)GlobalFile.ClearBit16(ref textPara, 3));
                        }

                        // Only TextVote 0 and 1.
                        for (var i = 0; i <= 1; i++)
                        {
                            if (f.AnzeigeAls == 0) neu.set_TextVote(i, f.get_TextNr(i));
                            else neu.set_TextVote(i, f[i]);
                        }

                        textPara = neu.get_TextPara(0);
                        if (f.Transparent == true) neu.set_TextPara(0, (byte)GlobalFile.SetBit16(ref textPara, 6));
                        else neu.set_TextPara(0, (byte)GlobalFile.ClearBit16(ref textPara, 6));
                        break;
                    }

                // Database reports, keyed by *field_report_db. Same layout as text reports, except
                // that Nachkomma holds DBAuswahl instead of the alignment.
                case string a when a == GlobalFile.Language.GetString("*field_report_db"):
                    {
                        var f = (Feld_DBReport)this;

                        if (f.Adresse != null)
                        {
                            neu.Adresse1 = (byte)f.Adresse.GR;
                            neu.Adresse2 = (byte)f.Adresse.PV;
                            neu.Adresse3 = (byte)f.Adresse.Offset;
                            neu.Adresse4 = f.Adresse.BitAnzahl;
                            neu.ArrayItem = f.Adresse.ArrayIndex;
                        }

                        neu.PassWort = (byte)f.Passwort;
                        neu.HotKey = f.Funktionstaste;
                        // AufrufParameter stored whole in Aufruf.
                        neu.Aufruf = f.AufrufParameter;
                        neu.Winkel = (byte)f.Winkel;
                        // DBAuswahl cut to one byte in Nachkomma.
                        neu.Nachkomma = (byte)f.DBAuswahl;
                        if (f.Mode3D == true) neu.D3Darst = 1;
                        else neu.D3Darst = 0;

                        textPara = neu.get_TextPara(0);
                        // AnzeigeAls rule as for switches.
                        if (f.AnzeigeAls == 0)
                        {
                            neu.set_TextPara(0, (byte)GlobalFile.ClearBit16(ref textPara, 7));
                            neu.set_TextPara(3, (byte)f.Winkel);
                        }
                        else
                            neu.set_TextPara(0, (byte)GlobalFile.SetBit16(ref textPara, 7));
                        // Four colours, slots 0 to 3.
                        for (var i = 0; i <= 3; i++)
                        {
                            neu[i] = Color.FromArgb(0, f.Farbwahl[i].B, f.Farbwahl[i].G, f.Farbwahl[i].R).ToArgb();
                        }
                        for (var i = 0; i <= 2; i++)
                        {
                            neu.set_Schrift(i, f.Sprache[i].Name);
                            if (f.Sprache[i].Size > 255) neu.set_TextHöhe(i, 255);
                            else neu.set_TextHöhe(i, (byte)Math.Round(f.Sprache[i].Size));
                            textPara = neu.get_TextPara(i);
                            if (f.Sprache[i].Bold == true) neu.set_TextPara(i, (byte)GlobalFile.SetBit16(ref textPara, 0));
                            else neu.set_TextPara(i, (byte)GlobalFile.ClearBit16(ref textPara, 0));
                            textPara = neu.get_TextPara(i);
                            if (f.Sprache[i].Italic == true) neu.set_TextPara(i, (byte)GlobalFile.SetBit16(ref textPara, 1));
                            else neu.set_TextPara(i, (byte)GlobalFile.ClearBit16(ref textPara, 1));
                            textPara = neu.get_TextPara(i);
                            if (f.Sprache[i].Strikeout == true) neu.set_TextPara(i, (byte)GlobalFile.SetBit16(ref textPara, 2));
                            else neu.set_TextPara(i, (byte)GlobalFile.ClearBit16(ref textPara, 2));
                            textPara = neu.get_TextPara(i);
                            if (f.Sprache[i].Underline == true) neu.set_TextPara(i, (byte)GlobalFile.SetBit16(ref textPara, 3));
                            else neu.set_TextPara(i, (byte)GlobalFile.ClearBit16(ref textPara, 3));
                        }

                        // Only TextVote 0 and 1.
                        for (var i = 0; i <= 1; i++)
                        {
                            if (f.AnzeigeAls == 0) neu.set_TextVote(i, f.get_TextNr(i));
                            else neu.set_TextVote(i, f[i]);
                        }

                        textPara = neu.get_TextPara(0);
                        if (f.Transparent == true) neu.set_TextPara(0, (byte)GlobalFile.SetBit16(ref textPara, 6));
                        else neu.set_TextPara(0, (byte)GlobalFile.ClearBit16(ref textPara, 6));
                        break;
                    }

                // Log blocks write only their main address; everything else in the record comes
                // from the common part and init().
                case string a when a == GlobalFile.Language.GetString("*field_type_protokollblock"):
                    {
                        var f = (Feld_Protokollblock)this;

                        if (f.Adresse != null)
                        {
                            neu.Adresse1 = (byte)f.Adresse.GR;
                            neu.Adresse2 = (byte)f.Adresse.PV;
                            neu.Adresse3 = (byte)f.Adresse.Offset;
                            neu.Adresse4 = f.Adresse.BitAnzahl;
                            neu.ArrayItem = f.Adresse.ArrayIndex;
                        }

                        break;
                    }

                // Circle pointers. They store the main and Min/Max value addresses, offset and
                // factor, the hidden range, angle, display type, pointer width and length, f[0],
                // the 3D flag and one pointer colour, then image offset and array index; there is
                // no font and no TextPara byte.
                case string a when a == GlobalFile.Language.GetString("*field_type_kreiszeiger"):
                    {
                        var f = (Feld_KreisZeiger)this;

                        if (f.Adresse != null)
                        {
                            neu.Adresse1 = (byte)f.Adresse.GR;
                            neu.Adresse2 = (byte)f.Adresse.PV;
                            neu.Adresse3 = (byte)f.Adresse.Offset;
                            neu.Adresse4 = f.Adresse.BitAnzahl;
                            neu.ArrayItem = f.Adresse.ArrayIndex;
                        }

                        if (f.MinWertAdresse != null)
                        {
                            neu.MinAdr1 = (byte)f.MinWertAdresse.GR;
                            neu.MinAdr2 = (byte)f.MinWertAdresse.PV;
                            neu.MinAdr3 = (byte)f.MinWertAdresse.Offset;
                            neu.MinAdr4 = f.MinWertAdresse.BitAnzahl;
                            neu.MinAdr_ArrayIndex = f.MinWertAdresse.ArrayIndex;
                        }
                        if (f.MaxWertAdresse != null)
                        {
                            neu.MaxAdr1 = (byte)f.MaxWertAdresse.GR;
                            neu.MaxAdr2 = (byte)f.MaxWertAdresse.PV;
                            neu.MaxAdr3 = (byte)f.MaxWertAdresse.Offset;
                            neu.MaxAdr4 = f.MaxWertAdresse.BitAnzahl;
                            neu.MaxAdr_ArrayIndex = f.MaxWertAdresse.ArrayIndex;
                        }
                        // Offset rounded half to even, factor as text.
                        neu.Offset = (long)Math.Round(f.Offset);
                        neu.Formel = GlobalFile.convertFaktor(f.Faktor);
                        // The pointer's hidden range is stored in FüNull and the display type in
                        // Nachkomma.
                        neu.FüNull = (byte)f.UnsichtbarerBereich;
                        neu.Winkel = (byte)f.Winkel;
                        neu.Nachkomma = (byte)f.Anzeigetyp;
                        // Pointer width goes in TextVote slot 2 and length in slot 1. Slot 0 gets
                        // f[0] below.
                        neu.set_TextVote(2, f.Zeigerbreite);
                        neu.set_TextVote(1, f.Zeigerlänge);
                        if (f.Mode3D == true) neu.D3Darst = 1;
                        else neu.D3Darst = 0;
                        // TextVote 0 gets f[0], next to length and width in slots 1 and 2; slots 3
                        // to 7 stay at init().
                        neu.set_TextVote(0, f[0]);
                        // Zeigerfarbe is the only colour, in slot 0 with the usual byte swap.
                        neu[0] = Color.FromArgb(0, f.Zeigerfarbe.B, f.Zeigerfarbe.G, f.Zeigerfarbe.R).ToArgb();
                        // Image offset and array index close the case.
                        neu.Bild_Offset_verwenden = f.BildOffsetVerwenden;
                        neu.Offset_Array = f.Hauptadresse_ArrayIndex;
                        break;
                    }

                // Tables. They store a main address, the 3D flag, SingleClickPV in EinFeld,
                // KeepCurrentRow in Winkel and eight interleaved colours; no font, password,
                // TextVote entry or TextPara byte.
                case string a when a == GlobalFile.Language.GetString("*field_type_tabelle"):
                    {
                        var f = (Feld_Tabelle)this;

                        if (f.Adresse != null)
                        {
                            neu.Adresse1 = (byte)f.Adresse.GR;
                            neu.Adresse2 = (byte)f.Adresse.PV;
                            neu.Adresse3 = (byte)f.Adresse.Offset;
                            neu.Adresse4 = f.Adresse.BitAnzahl;
                            neu.ArrayItem = f.Adresse.ArrayIndex;
                        }

                        if (f.Mode3D == true) neu.D3Darst = 1;
                        else neu.D3Darst = 0;

                        if (f.SingleClickPV == true) neu.EinFeld = 1;
                        else neu.EinFeld = 0;

                        // Winkel is reused as a 1/0 flag for KeepCurrentRow, and EinFeld is reused
                        // for SingleClickPV.
                        if (f.KeepCurrentRow == true) neu.Winkel = 1;
                        else neu.Winkel = 0;

                        // Same interleaving as the Taster case, but over 8 slots. Farbwahl[0..3]
                        // go to slots 0,2,4,6 and Farbwahl[4..7] go to slots 1,3,5,7.
                        neu[0] = Color.FromArgb(0, f.Farbwahl[0].B, f.Farbwahl[0].G, f.Farbwahl[0].R).ToArgb();
                        // For example, Farbwahl[1] lands in slot 2 and Farbwahl[5] right after it
                        // in slot 3.
                        neu[2] = Color.FromArgb(0, f.Farbwahl[1].B, f.Farbwahl[1].G, f.Farbwahl[1].R).ToArgb();
                        neu[4] = Color.FromArgb(0, f.Farbwahl[2].B, f.Farbwahl[2].G, f.Farbwahl[2].R).ToArgb();
                        neu[6] = Color.FromArgb(0, f.Farbwahl[3].B, f.Farbwahl[3].G, f.Farbwahl[3].R).ToArgb();
                        neu[1] = Color.FromArgb(0, f.Farbwahl[4].B, f.Farbwahl[4].G, f.Farbwahl[4].R).ToArgb();
                        neu[3] = Color.FromArgb(0, f.Farbwahl[5].B, f.Farbwahl[5].G, f.Farbwahl[5].R).ToArgb();
                        neu[5] = Color.FromArgb(0, f.Farbwahl[6].B, f.Farbwahl[6].G, f.Farbwahl[6].R).ToArgb();
                        neu[7] = Color.FromArgb(0, f.Farbwahl[7].B, f.Farbwahl[7].G, f.Farbwahl[7].R).ToArgb();
                        break;
                    }

                // Labels. They have no address and store the alignment, the angle in TextPara(3),
                // the foreground colour in slot 0, the text number in TextVote 0 and three fonts;
                // no transparency bit and no 3D flag.
                case string a when a == GlobalFile.Language.GetString("*field_type_bezeichnung"):
                    {
                        var f = (Feld_Bezeichnung)this;
                        // Only alignments 0 to 2 are kept. Any other value is stored as 0.
                        if (f.Ausrichtung >= 0 && f.Ausrichtung <= 2)
                            neu.Nachkomma = (byte)f.Ausrichtung;
                        else
                            neu.Nachkomma = 0;
                        // The angle goes only to TextPara(3), out of reach of the font loop.
                        neu.set_TextPara(3, (byte)f.Winkel);
                        // Fore_Color takes slot 0, the slot that time, date and ASCII fields use
                        // for Back_Color.
                        neu[0] = Color.FromArgb(0, f.Fore_Color.B, f.Fore_Color.G, f.Fore_Color.R).ToArgb();
                        // TextNr goes straight to TextVote 0; AnzeigeAls plays no part.
                        neu.set_TextVote(0, f.TextNr);
                        // Three fonts with clamp, rounding and style bits 0 to 3.
                        for (var i = 0; i <= 2; i++)
                        {    // Schriftattribute
                            neu.set_Schrift(i, f.Sprache[i].Name);
                            if (f.Sprache[i].Size > 255) neu.set_TextHöhe(i, 255);
                            else neu.set_TextHöhe(i, (byte)Math.Round(f.Sprache[i].Size));
                            textPara = neu.get_TextPara(i);
                            if (f.Sprache[i].Bold == true) neu.set_TextPara(i, (byte)GlobalFile.SetBit16(ref textPara, 0));
                            else neu.set_TextPara(i, (byte)GlobalFile.ClearBit16(ref textPara, 0));
                            textPara = neu.get_TextPara(i);
                            if (f.Sprache[i].Italic == true) neu.set_TextPara(i, (byte)GlobalFile.SetBit16(ref textPara, 1));
                            else neu.set_TextPara(i, (byte)GlobalFile.ClearBit16(ref textPara, 1));
                            textPara = neu.get_TextPara(i);
                            if (f.Sprache[i].Strikeout == true) neu.set_TextPara(i, (byte)GlobalFile.SetBit16(ref textPara, 2));
                            else neu.set_TextPara(i, (byte)GlobalFile.ClearBit16(ref textPara, 2));
                            textPara = neu.get_TextPara(i);
                            if (f.Sprache[i].Underline == true) neu.set_TextPara(i, (byte)GlobalFile.SetBit16(ref textPara, 3));
                            else neu.set_TextPara(i, (byte)GlobalFile.ClearBit16(ref textPara, 3));
                        }

                        break;
                    }

                // Menu switches combine the menu layout (Bildaufruf in Aufruf, offset parts in the
                // offset slots and Formel) with switch features: blink setting, sixteen colours
                // and all eight TextVote slots.
                case string a when a == GlobalFile.Language.GetString("*field_type_menüschalter"):
                    {
                        var f = (Feld_MenüSchalter)this;

                        if (f.Adresse != null)
                        {
                            neu.Adresse1 = (byte)f.Adresse.GR;
                            neu.Adresse2 = (byte)f.Adresse.PV;
                            neu.Adresse3 = (byte)f.Adresse.Offset;
                            neu.Adresse4 = f.Adresse.BitAnzahl;
                            neu.ArrayItem = f.Adresse.ArrayIndex;
                        }

                        // Password, Bildaufruf, hot key, angle, blink setting and alignment as for
                        // menu fields and switches.
                        neu.PassWort = (byte)f.Passwort;
                        neu.Aufruf = f.Bildaufruf;
                        neu.HotKey = f.Funktionstaste;
                        neu.Winkel = (byte)f.Winkel;
                        neu.FüNull = f.Blinken;
                        neu.Nachkomma = (byte)f.Ausrichtung;
                        if (f.Mode3D == true) neu.D3Darst = 1;
                        else neu.D3Darst = 0;
                        textPara = neu.get_TextPara(0);
                        // AnzeigeAls rule as for switches.
                        if (f.AnzeigeAls == 0)
                        {
                            neu.set_TextPara(0, (byte)GlobalFile.ClearBit16(ref textPara, 7));
                            neu.set_TextPara(3, (byte)f.Winkel);
                        }
                        else
                            neu.set_TextPara(0, (byte)GlobalFile.SetBit16(ref textPara, 7));
                        // All sixteen colours from Farbwahl.
                        for (var i = 0; i <= 15; i++)
                        {
                            neu[i] = Color.FromArgb(0, f.Farbwahl[i].B, f.Farbwahl[i].G, f.Farbwahl[i].R).ToArgb();
                        }
                        for (var i = 0; i <= 2; i++)
                        {
                            neu.set_Schrift(i, f.Sprache[i].Name);
                            if (f.Sprache[i].Size > 255) neu.set_TextHöhe(i, 255);
                            else neu.set_TextHöhe(i, (byte)Math.Round(f.Sprache[i].Size));
                            textPara = neu.get_TextPara(i);
                            if (f.Sprache[i].Bold == true) neu.set_TextPara(i, (byte)GlobalFile.SetBit16(ref textPara, 0));
                            else neu.set_TextPara(i, (byte)GlobalFile.ClearBit16(ref textPara, 0));
                            textPara = neu.get_TextPara(i);
                            if (f.Sprache[i].Italic == true) neu.set_TextPara(i, (byte)GlobalFile.SetBit16(ref textPara, 1));
                            else neu.set_TextPara(i, (byte)GlobalFile.ClearBit16(ref textPara, 1));
                            textPara = neu.get_TextPara(i);
                            if (f.Sprache[i].Strikeout == true) neu.set_TextPara(i, (byte)GlobalFile.SetBit16(ref textPara, 2));
                            else neu.set_TextPara(i, (byte)GlobalFile.ClearBit16(ref textPara, 2));
                            textPara = neu.get_TextPara(i);
                            if (f.Sprache[i].Underline == true) neu.set_TextPara(i, (byte)GlobalFile.SetBit16(ref textPara, 3));
                            else neu.set_TextPara(i, (byte)GlobalFile.ClearBit16(ref textPara, 3));
                        }

                        // All eight TextVote slots, chosen by AnzeigeAls.
                        for (var i = 0; i <= 7; i++)
                        {
                            if (f.AnzeigeAls == 0) neu.set_TextVote(i, f.get_TextNr(i));
                            else neu.set_TextVote(i, f[i]);
                        }

                        textPara = neu.get_TextPara(0);
                        if (f.Transparent == true) neu.set_TextPara(0, (byte)GlobalFile.SetBit16(ref textPara, 6));
                        else neu.set_TextPara(0, (byte)GlobalFile.ClearBit16(ref textPara, 6));
                        // Image offset and the menu switch's own array index.
                        neu.Bild_Offset_verwenden = f.BildOffsetVerwenden;
                        neu.Offset_Array = f.Offset_Array;
                        neu.Offset_GR = f.pr_Offset_GR;
                        neu.Offset_PV = f.pr_Offset_PV;
                        // Formel restarts empty and receives only the three offset texts.
                        neu.Formel = "";
                        neu.Formel += f.Offset_Station + ";";
                        neu.Formel += f.Offset_Datenbereich + ";";
                        neu.Formel += f.Offset_Offset + ";";
                        // Same 30-character "Station;Datenbereich;Offset;" layout as the menu
                        // field.
                        neu.Formel = Strings.Left(neu.Formel + Strings.Space(30), 30);
                        break;
                    }

                // Media fields. They store a main address, Modus in Nachkomma, the 3D flag, a
                // white background and NameAdresse spread across six text slots; the three font
                // slots hold name text here, and no TextHöhe or style bit is written.
                case string a when a == GlobalFile.Language.GetString("*field_type_media"):
                    {
                        var f = (Feld_Media)this;

                        if (f.Adresse != null)
                        {
                            neu.Adresse1 = (byte)f.Adresse.GR;
                            neu.Adresse2 = (byte)f.Adresse.PV;
                            neu.Adresse3 = (byte)f.Adresse.Offset;
                            neu.Adresse4 = f.Adresse.BitAnzahl;
                            neu.ArrayItem = f.Adresse.ArrayIndex;
                        }

                        // Modus cut to one byte.
                        neu.Nachkomma = (byte)f.Modus;
                        // All spill slots are cleared first, so a shorter name leaves no text from
                        // the font defaults in the unused slots.
                        neu.Formel = string.Empty;
                        neu.Aufruf = string.Empty;
                        neu.HotKey = string.Empty;
                        for (var i = 0; i <= 2; i++)
                        {
                            neu.set_Schrift(i, string.Empty);
                        }
                        // A null NameAdresse leaves all six slots empty.
                        if (f.NameAdresse != null)
                        {
                            var StringLenght = f.NameAdresse.Length;

                            // NameAdresse is spread over several string slots: Formel gets 30,
                            // Aufruf 30, HotKey 30, then Schrift 0, 1 and 2 get 20 each, for at
                            // most 150 characters. For example, a 100-character name puts
                            // characters 0–29 in Formel, 30–59 in Aufruf, 60–89 in HotKey and
                            // 90–99 in Schrift 0. Slots that are not reached stay empty from the
                            // resets above.
                            if (StringLenght <= 30)
                                neu.Formel = f.NameAdresse;
                            else if (StringLenght >= 31 & StringLenght <= 60)
                            {
                                // 31 to 60 characters: Formel takes 30, Aufruf the remaining 1 to
                                // 30.
                                neu.Formel = f.NameAdresse.Substring(0, 30);
                                neu.Aufruf = f.NameAdresse.Substring(30);
                            }
                            else if (StringLenght >= 61 & StringLenght <= 90)
                            {
                                // 61 to 90 characters: HotKey takes the remaining 1 to 30.
                                neu.Formel = f.NameAdresse.Substring(0, 30);
                                neu.Aufruf = f.NameAdresse.Substring(30, 30);
                                neu.HotKey = f.NameAdresse.Substring(60);
                            }
                            else if (StringLenght >= 91 & StringLenght <= 110)
                            {
                                // 91 to 110 characters: Schrift 0 takes the remaining 1 to 20.
                                neu.Formel = f.NameAdresse.Substring(0, 30);
                                neu.Aufruf = f.NameAdresse.Substring(30, 30);
                                neu.HotKey = f.NameAdresse.Substring(60, 30);
                                neu.set_Schrift(0, f.NameAdresse.Substring(90));
                            }
                            else if (StringLenght >= 111 & StringLenght <= 130)
                            {
                                // For example, a 120-character name puts characters 90 to 109 in
                                // Schrift 0 and 110 to 119 in Schrift 1.
                                neu.Formel = f.NameAdresse.Substring(0, 30);
                                neu.Aufruf = f.NameAdresse.Substring(30, 30);
                                neu.HotKey = f.NameAdresse.Substring(60, 30);
                                neu.set_Schrift(0, f.NameAdresse.Substring(90, 20));
                                neu.set_Schrift(1, f.NameAdresse.Substring(110));
                            }
                            else if (StringLenght >= 131 & StringLenght <= 150)
                            {
                                // 131 to 150 characters: Schrift 2 takes the remaining 1 to 20.
                                neu.Formel = f.NameAdresse.Substring(0, 30);
                                neu.Aufruf = f.NameAdresse.Substring(30, 30);
                                neu.HotKey = f.NameAdresse.Substring(60, 30);
                                neu.set_Schrift(0, f.NameAdresse.Substring(90, 20));
                                neu.set_Schrift(1, f.NameAdresse.Substring(110, 20));
                                neu.set_Schrift(2, f.NameAdresse.Substring(130));
                            }
                            else if (StringLenght > 150)
                            {
                                // Above 150 characters only the first 150 are kept; a
                                // 200-character name loses its last 50.
                                neu.Formel = f.NameAdresse.Substring(0, 30);
                                neu.Aufruf = f.NameAdresse.Substring(30, 30);
                                neu.HotKey = f.NameAdresse.Substring(60, 30);
                                neu.set_Schrift(0, f.NameAdresse.Substring(90, 20));
                                neu.set_Schrift(1, f.NameAdresse.Substring(110, 20));
                                neu.set_Schrift(2, f.NameAdresse.Substring(130, 20));
                            }
                        }
                        // D3Darst is 1 for a true Mode3D, else 0.
                        if (f.Mode3D == true) neu.D3Darst = 1;
                        else neu.D3Darst = 0;
                        // Media fields always get a white background colour, 255,255,255.
                        neu[0] = Color.FromArgb(0, 255, 255, 255).ToArgb();
                        break;
                    }

                // Bit switches use the switch layout without a display address: main and Min/Max
                // value addresses, offset and factor, alignment, input flag, password, hot key,
                // angle, blink setting, sixteen colours, three fonts, all eight TextVote slots,
                // transparency and the image-offset and group settings.
                case string a when a == GlobalFile.Language.GetString("*field_type_bitschalter"):
                    {
                        var f = (Feld_BitSchalter)this;

                        if (f.Adresse != null)
                        {
                            neu.Adresse1 = (byte)f.Adresse.GR;
                            neu.Adresse2 = (byte)f.Adresse.PV;
                            neu.Adresse3 = (byte)f.Adresse.Offset;
                            neu.Adresse4 = f.Adresse.BitAnzahl;
                            neu.ArrayItem = f.Adresse.ArrayIndex;
                        }

                        if (f.MinWertAdresse != null)
                        {
                            neu.MinAdr1 = (byte)f.MinWertAdresse.GR;
                            neu.MinAdr2 = (byte)f.MinWertAdresse.PV;
                            neu.MinAdr3 = (byte)f.MinWertAdresse.Offset;
                            neu.MinAdr4 = f.MinWertAdresse.BitAnzahl;
                            neu.MinAdr_ArrayIndex = f.MinWertAdresse.ArrayIndex;
                        }
                        if (f.MaxWertAdresse != null)
                        {
                            neu.MaxAdr1 = (byte)f.MaxWertAdresse.GR;
                            neu.MaxAdr2 = (byte)f.MaxWertAdresse.PV;
                            neu.MaxAdr3 = (byte)f.MaxWertAdresse.Offset;
                            neu.MaxAdr4 = f.MaxWertAdresse.BitAnzahl;
                            neu.MaxAdr_ArrayIndex = f.MaxWertAdresse.ArrayIndex;
                        }
                        // Offset rounded half to even, factor as text.
                        neu.Offset = (long)Math.Round(f.Offset);
                        neu.Formel = GlobalFile.convertFaktor(f.Faktor);
                        neu.Nachkomma = (byte)f.Ausrichtung;
                        if (f.Eingabefeld == true) neu.EinFeld = 1;
                        else neu.EinFeld = 0;
                        neu.PassWort = (byte)f.Passwort;
                        neu.HotKey = f.Funktionstaste;
                        neu.Winkel = (byte)f.Winkel;
                        neu.FüNull = f.Blinken;
                        if (f.Mode3D == true) neu.D3Darst = 1;
                        else neu.D3Darst = 0;
                        textPara = neu.get_TextPara(0);
                        // AnzeigeAls rule as for switches.
                        if (f.AnzeigeAls == 0)
                        {
                            neu.set_TextPara(0, (byte)GlobalFile.ClearBit16(ref textPara, 7));
                            neu.set_TextPara(3, (byte)f.Winkel);
                        }
                        else
                            neu.set_TextPara(0, (byte)GlobalFile.SetBit16(ref textPara, 7));
                        // All sixteen colours from Farbwahl.
                        for (var i = 0; i <= 15; i++)
                        {
                            neu[i] = Color.FromArgb(0, f.Farbwahl[i].B, f.Farbwahl[i].G, f.Farbwahl[i].R).ToArgb();
                        }
                        for (var i = 0; i <= 2; i++)
                        {
                            neu.set_Schrift(i, f.Sprache[i].Name);
                            if (f.Sprache[i].Size > 255) neu.set_TextHöhe(i, 255);
                            else neu.set_TextHöhe(i, (byte)Math.Round(f.Sprache[i].Size));
                            textPara = neu.get_TextPara(i);
                            if (f.Sprache[i].Bold == true) neu.set_TextPara(i, (byte)GlobalFile.SetBit16(ref textPara, 0));
                            else neu.set_TextPara(i, (byte)GlobalFile.ClearBit16(ref textPara, 0));
                            textPara = neu.get_TextPara(i);
                            if (f.Sprache[i].Italic == true) neu.set_TextPara(i, (byte)GlobalFile.SetBit16(ref textPara, 1));
                            else neu.set_TextPara(i, (byte)GlobalFile.ClearBit16(ref textPara, 1));
                            textPara = neu.get_TextPara(i);
                            if (f.Sprache[i].Strikeout == true) neu.set_TextPara(i, (byte)GlobalFile.SetBit16(ref textPara, 2));
                            else neu.set_TextPara(i, (byte)GlobalFile.ClearBit16(ref textPara, 2));
                            textPara = neu.get_TextPara(i);
                            if (f.Sprache[i].Underline == true) neu.set_TextPara(i, (byte)GlobalFile.SetBit16(ref textPara, 3));
                            else neu.set_TextPara(i, (byte)GlobalFile.ClearBit16(ref textPara, 3));
                        }

                        // All eight TextVote slots, chosen by AnzeigeAls.
                        for (var i = 0; i <= 7; i++)
                        {
                            if (f.AnzeigeAls == 0) neu.set_TextVote(i, f.get_TextNr(i));
                            else neu.set_TextVote(i, f[i]);
                        }

                        textPara = neu.get_TextPara(0);
                        if (f.Transparent == true) neu.set_TextPara(0, (byte)GlobalFile.SetBit16(ref textPara, 6));
                        else neu.set_TextPara(0, (byte)GlobalFile.ClearBit16(ref textPara, 6));
                        // Image offset, array index and group blocking close the case.
                        neu.Bild_Offset_verwenden = f.BildOffsetVerwenden;
                        neu.Offset_Array = f.Hauptadresse_ArrayIndex;
                        neu.FieldGroupableBlocked = f.FieldgroupableBlocked;
                        break;
                    }

                // Message statistics. They store a main address, password, hot key, angle, 3D,
                // four colours, three fonts and TextVote 0 and 1 with the AnzeigeAls rule;
                // Nachkomma and the image-offset settings are not written.
                case string a when a == GlobalFile.Language.GetString("*field_type_meldestatistik"):
                    {
                        var f = (Feld_MeldeStatistik)this;

                        if (f.Adresse != null)
                        {
                            neu.Adresse1 = (byte)f.Adresse.GR;
                            neu.Adresse2 = (byte)f.Adresse.PV;
                            neu.Adresse3 = (byte)f.Adresse.Offset;
                            neu.Adresse4 = f.Adresse.BitAnzahl;
                            neu.ArrayItem = f.Adresse.ArrayIndex;
                        }

                        neu.PassWort = (byte)f.Passwort;
                        neu.HotKey = f.Funktionstaste;
                        neu.Winkel = (byte)f.Winkel;
                        if (f.Mode3D == true) neu.D3Darst = 1;
                        else neu.D3Darst = 0;
                        textPara = neu.get_TextPara(0);
                        // AnzeigeAls rule as for switches.
                        if (f.AnzeigeAls == 0)
                        {
                            neu.set_TextPara(0, (byte)GlobalFile.ClearBit16(ref textPara, 7));
                            neu.set_TextPara(3, (byte)f.Winkel);
                        }
                        else
                            neu.set_TextPara(0, (byte)GlobalFile.SetBit16(ref textPara, 7));
                        // Four colours, slots 0 to 3.
                        for (var i = 0; i <= 3; i++)
                        {
                            neu[i] = Color.FromArgb(0, f.Farbwahl[i].B, f.Farbwahl[i].G, f.Farbwahl[i].R).ToArgb();
                        }
                        for (var i = 0; i <= 2; i++)
                        {
                            neu.set_Schrift(i, f.Sprache[i].Name);
                            if (f.Sprache[i].Size > 255) neu.set_TextHöhe(i, 255);
                            else neu.set_TextHöhe(i, (byte)Math.Round(f.Sprache[i].Size));
                            textPara = neu.get_TextPara(i);
                            if (f.Sprache[i].Bold == true) neu.set_TextPara(i, (byte)GlobalFile.SetBit16(ref textPara, 0));
                            else neu.set_TextPara(i, (byte)GlobalFile.ClearBit16(ref textPara, 0));
                            textPara = neu.get_TextPara(i);
                            if (f.Sprache[i].Italic == true) neu.set_TextPara(i, (byte)GlobalFile.SetBit16(ref textPara, 1));
                            else neu.set_TextPara(i, (byte)GlobalFile.ClearBit16(ref textPara, 1));
                            textPara = neu.get_TextPara(i);
                            if (f.Sprache[i].Strikeout == true) neu.set_TextPara(i, (byte)GlobalFile.SetBit16(ref textPara, 2));
                            else neu.set_TextPara(i, (byte)GlobalFile.ClearBit16(ref textPara, 2));
                            textPara = neu.get_TextPara(i);
                            if (f.Sprache[i].Underline == true) neu.set_TextPara(i, (byte)GlobalFile.SetBit16(ref textPara, 3));
                            else neu.set_TextPara(i, (byte)GlobalFile.ClearBit16(ref textPara, 3));
                        }

                        // Only TextVote 0 and 1.
                        for (var i = 0; i <= 1; i++)
                        {
                            if (f.AnzeigeAls == 0) neu.set_TextVote(i, f.get_TextNr(i));
                            else neu.set_TextVote(i, f[i]);
                        }

                        textPara = neu.get_TextPara(0);
                        if (f.Transparent == true) neu.set_TextPara(0, (byte)GlobalFile.SetBit16(ref textPara, 6));
                        else neu.set_TextPara(0, (byte)GlobalFile.ClearBit16(ref textPara, 6));
                        break;
                    }

                // Containers, keyed by *Container_Instanz. They store their number split over
                // Winkel and EinFeld, IsTransparent in Nachkomma, their own InfoText in TextPara 4
                // and 5, and the password; no address, colour or font.
                case string a when a == GlobalFile.Language.GetString("*Container_Instanz"):
                    {
                        var f = (Container)this;

                        // Container writes its own FeldNummer again over the common value.
                        neu.FeldNum = f.FeldNummer;
                        // Nummer is split into two bytes via I2B. Byte 0 goes in Winkel and byte 1
                        // in EinFeld, so the container number is rebuilt from those two slots.
                        neu.Winkel = GlobalFile.I2B(f.Nummer, 0);
                        neu.EinFeld = GlobalFile.I2B(f.Nummer, 1);
                        // IsTransparent as 1 or 0 in Nachkomma.
                        if (f.IsTransparent == true) neu.Nachkomma = 1;
                        else neu.Nachkomma = 0;
                        // Container overwrites the InfoText bytes with its own InfoText, using the
                        // same low/high split as above.
                        neu.set_TextPara(4, (byte)(f.InfoText % 256));
                        neu.set_TextPara(5, (byte)(f.InfoText / 256));
                        // Password cut to one byte as for other types.
                        neu.PassWort = (byte)f.Passwort;
                        neu.FeldNam = neu.FeldNam;
                        break;
                    }

                // Line writers, keyed by *field_type_linienschreiber and held in class
                // DBReportPro. They fill all five address groups and pack most settings into
                // bytes: colours with alpha in slots 0 to 3, flags as 255 or 0, grid size and
                // authorizations in TextVote 0 to 4, pairs of byte settings in TextVote 5 to 7,
                // scale values in slots 10 to 15, and the format, database name and connection in
                // Aufruf, HotKey and Formel.
                case string a when a == GlobalFile.Language.GetString("*field_type_linienschreiber"):
                    {
                        var f = (DBReportPro)this;

                        if (f.Adresse != null)
                        {
                            neu.Adresse1 = (byte)f.Adresse.GR;
                            neu.Adresse2 = (byte)f.Adresse.PV;
                            neu.Adresse3 = (byte)f.Adresse.Offset;
                            neu.Adresse4 = f.Adresse.BitAnzahl;
                            neu.ArrayItem = f.Adresse.ArrayIndex;
                        }

                        if (f.MinWertAdresse != null)
                        {
                            neu.MinAdr1 = (byte)f.MinWertAdresse.GR;
                            neu.MinAdr2 = (byte)f.MinWertAdresse.PV;
                            neu.MinAdr3 = (byte)f.MinWertAdresse.Offset;
                            neu.MinAdr4 = f.MinWertAdresse.BitAnzahl;
                            neu.MinAdr_ArrayIndex = f.MinWertAdresse.ArrayIndex;
                        }
                        if (f.MaxWertAdresse != null)
                        {
                            neu.MaxAdr1 = (byte)f.MaxWertAdresse.GR;
                            neu.MaxAdr2 = (byte)f.MaxWertAdresse.PV;
                            neu.MaxAdr3 = (byte)f.MaxWertAdresse.Offset;
                            neu.MaxAdr4 = f.MaxWertAdresse.BitAnzahl;
                            neu.MaxAdr_ArrayIndex = f.MaxWertAdresse.ArrayIndex;
                        }

                        // MinGWAdresse and MaxGWAdresse fill the limit slots with their own array
                        // indices.
                        if (f.MinGWAdresse != null)
                        {
                            neu.MinGrenz1 = (byte)f.MinGWAdresse.GR;
                            neu.MinGrenz2 = (byte)f.MinGWAdresse.PV;
                            neu.MinGrenz3 = (byte)f.MinGWAdresse.Offset;
                            neu.MinGrenz4 = f.MinGWAdresse.BitAnzahl;
                            neu.MinGrenz_ArrayIndex = f.MinGWAdresse.ArrayIndex;
                        }

                        if (f.MaxGWAdresse != null)
                        {
                            neu.MaxGrenz1 = (byte)f.MaxGWAdresse.GR;
                            neu.MaxGrenz2 = (byte)f.MaxGWAdresse.PV;
                            neu.MaxGrenz3 = (byte)f.MaxGWAdresse.Offset;
                            neu.MaxGrenz4 = f.MaxGWAdresse.BitAnzahl;
                            neu.MaxGrenz_ArrayIndex = f.MaxGWAdresse.ArrayIndex;
                        }

                        // D3Darst is 1 for a true Mode3D, else 0.
                        if (f.Mode3D == true) neu.D3Darst = 1;
                        else neu.D3Darst = 0;

                        // Unlike the other cases, these colours are stored with plain ToArgb().
                        // Alpha and the normal R/B order are kept, not the 0x00BBGGRR layout.
                        neu[0] = (f.BackGroundColor.ToArgb());
                        neu[1] = (f.AxisColor.ToArgb());
                        neu[2] = (f.MinGWColor.ToArgb());
                        neu[3] = (f.MaxGWColor.ToArgb());
                        // Casting -1 to byte in the default unchecked context gives 255. A true
                        // flag is therefore stored as 255 and false as 0.
                        neu.FüNull = (byte)((f.AntiAliasing == true) ? -1 : 0);
                        neu.Nachkomma = (byte)((f.AutoUpdate == true) ? -1 : 0);
                        // Winkel holds Segment directly, without a cast.
                        neu.Winkel = f.Segment;
                        // Grid width and height go to TextVote 0 and 1, followed by the
                        // visible-value count and the two authorization settings in 2 to 4.
                        neu.set_TextVote(0, f.GridSize.Width);
                        neu.set_TextVote(1, f.GridSize.Height);
                        neu.set_TextVote(2, f.MaxValuesVisible);
                        neu.set_TextVote(3, f.SettingsAuthorization);
                        neu.set_TextVote(4, f.ViewAuthorization);
                        // B2I combines two byte-sized settings into one TextVote value. ShowGrid
                        // is stored as 255 or 0 in the first byte, and Orientation goes in the
                        // second.
                        neu.set_TextVote(5, GlobalFile.B2I((byte)((f.ShowGrid == true) ? -1 : 0), (byte)f.Orientation));
                        // TextVote 6 packs Mode, a DBReportMode, with View, and TextVote 7 packs
                        // LineWriterBehaviour with MenuPosition, each in the same B2I byte order
                        // as slot 5.
                        neu.set_TextVote(6, GlobalFile.B2I((byte)f.Mode, (byte)f.View));
                        neu.set_TextVote(7, GlobalFile.B2I((byte)f.LineWriterBehaviour, (byte)f.MenuPosition));
                        // TextPara(3) holds GWModus here, not an angle.
                        neu.set_TextPara(3, (byte)f.GWModus);
                        // Each record colour slot from 10 to 14 packs two scale values. Bytes 0
                        // and 1 of Low come first, then bytes 0 and 1 of High, combined by B2L.
                        // Only those two bytes of each Skala value reach the record.
                        var Data = new byte[4];
                        // Data is reused for every pair; all four entries are rewritten before
                        // each B2L call, so nothing carries over from one slot to the next.
                        var Low = f.Scales.Skala1;
                        var High = f.Scales.Skala2;
                        Data[0] = GlobalFile.I2B(Low, 0);
                        Data[1] = GlobalFile.I2B(Low, 1);
                        Data[2] = GlobalFile.I2B(High, 0);
                        Data[3] = GlobalFile.I2B(High, 1);
                        // Slot 10 takes Skala1 and Skala2; slots 4 to 9 are never written here and
                        // keep their init() values.
                        neu[10] = GlobalFile.B2L(Data[0], Data[1], Data[2], Data[3]);
                        Low = f.Scales.Skala3;
                        High = f.Scales.Skala4;
                        Data[0] = GlobalFile.I2B(Low, 0);
                        Data[1] = GlobalFile.I2B(Low, 1);
                        Data[2] = GlobalFile.I2B(High, 0);
                        Data[3] = GlobalFile.I2B(High, 1);
                        neu[11] = GlobalFile.B2L(Data[0], Data[1], Data[2], Data[3]);
                        Low = f.Scales.Skala5;
                        High = f.Scales.Skala6;
                        Data[0] = GlobalFile.I2B(Low, 0);
                        Data[1] = GlobalFile.I2B(Low, 1);
                        Data[2] = GlobalFile.I2B(High, 0);
                        Data[3] = GlobalFile.I2B(High, 1);
                        neu[12] = GlobalFile.B2L(Data[0], Data[1], Data[2], Data[3]);
                        Low = f.Scales.Skala7;
                        High = f.Scales.Skala8;
                        Data[0] = GlobalFile.I2B(Low, 0);
                        Data[1] = GlobalFile.I2B(Low, 1);
                        Data[2] = GlobalFile.I2B(High, 0);
                        Data[3] = GlobalFile.I2B(High, 1);
                        neu[13] = GlobalFile.B2L(Data[0], Data[1], Data[2], Data[3]);
                        Low = f.Scales.Skala9;
                        High = f.Scales.Skala10;
                        Data[0] = GlobalFile.I2B(Low, 0);
                        Data[1] = GlobalFile.I2B(Low, 1);
                        Data[2] = GlobalFile.I2B(High, 0);
                        Data[3] = GlobalFile.I2B(High, 1);
                        neu[14] = GlobalFile.B2L(Data[0], Data[1], Data[2], Data[3]);
                        // XSkala has no partner value, so the upper two bytes of slot 15 are
                        // written as zero.
                        Low = f.Scales.XSkala;
                        Data[0] = GlobalFile.I2B(Low, 0);
                        Data[1] = GlobalFile.I2B(Low, 1);
                        Data[2] = 0;
                        Data[3] = 0;
                        neu[15] = GlobalFile.B2L(Data[0], Data[1], Data[2], Data[3]);
                        // Null and empty format strings both end up as an empty Aufruf.
                        if (f.DateFormatString != null && Operators.CompareString(f.DateFormatString, string.Empty, false) != 0)
                        {
                            neu.Aufruf = f.DateFormatString;
                        }
                        else
                        {
                            neu.Aufruf = string.Empty;
                        }
                        // HotKey holds the database name, or an empty string when it is null or
                        // empty; no length limit applies.
                        if (f.DBName != null && Operators.CompareString(f.DBName, string.Empty, false) != 0)
                        { neu.HotKey = f.DBName; }
                        else { neu.HotKey = string.Empty; }
                        if (f.DBConnection != null && Operators.CompareString(f.DBConnection, string.Empty, false) != 0)
                        {
                            // Whitespace is trimmed at both ends before the length check, so "
                            // DB1  " counts as 3 characters and is stored as "DB1" followed by 27
                            // spaces.
                            string Str = f.DBConnection.Trim();
                            // The connection text is trimmed, then padded or cut to exactly 30
                            // characters. Null or empty gives 30 spaces.
                            if (Str.Length < 30)
                            { neu.Formel = Str.PadRight(30); }
                            else
                            {
                                neu.Formel = Str.Substring(0, 30);
                            }
                        }
                        else
                        {
                            neu.Formel = string.Empty.PadRight(30);
                        }
                        // In VDF mode the connection text written to Formel above is replaced by
                        // the DatenTypAnzeige number.
                        if (f.Mode == DBReportMode.VDF)
                        {
                            // Formel then holds the ToString() text of DatenTypAnzeige without the
                            // 30-character padding.
                            neu.Formel = f.DatenTypAnzeige.ToString();
                        }
                        // Three fonts with name, rounded height and style bits 0 to 3.
                        for (int i = 0; i <= 2; i++)
                        {
                            neu.set_Schrift(i, f.Sprache[i].Name);
                            neu.set_TextHöhe(i, (byte)Math.Round(f.Sprache[i].Size));
                            textPara = neu.get_TextPara(i);
                            if (f.Sprache[i].Bold == true) neu.set_TextPara(i, (byte)GlobalFile.SetBit16(ref textPara, 0));
                            else neu.set_TextPara(i, (byte)GlobalFile.ClearBit16(ref textPara, 0));
                            textPara = neu.get_TextPara(i);
                            if (f.Sprache[i].Italic == true) neu.set_TextPara(i, (byte)GlobalFile.SetBit16(ref textPara, 1));
                            else neu.set_TextPara(i, (byte)GlobalFile.ClearBit16(ref textPara, 1));
                            textPara = neu.get_TextPara(i);
                            if (f.Sprache[i].Strikeout == true) neu.set_TextPara(i, (byte)GlobalFile.SetBit16(ref textPara, 2));
                            else neu.set_TextPara(i, (byte)GlobalFile.ClearBit16(ref textPara, 2));
                            textPara = neu.get_TextPara(i);
                            if (f.Sprache[i].Underline == true) neu.set_TextPara(i, (byte)GlobalFile.SetBit16(ref textPara, 3));
                            else neu.set_TextPara(i, (byte)GlobalFile.ClearBit16(ref textPara, 3));
                        }

                        textPara = neu.get_TextPara(0);
                        // Bit 6 of TextPara(0) marks transparency here. It is set when any of the
                        // three colours is not fully opaque (alpha below 255), not from a separate
                        // Transparent flag.
                        if ((f.BackGroundColor.A != 255) | (f.MinGWColor.A != 255) | (f.MaxGWColor.A != 255))
                        {
                            // For example, a background with alpha 128 sets the bit even when both
                            // limit colours are opaque.
                            neu.set_TextPara(0, (byte)GlobalFile.SetBit16(ref textPara, 6));
                        }
                        else
                        {
                            neu.set_TextPara(0, (byte)GlobalFile.ClearBit16(ref textPara, 6));
                        }
                        break;
                    }

                // Scales. They fill all five address groups and store four colours with alpha, the
                // text and symbol numbers in TextVote 0 to 2, GWFactor in TextVote 6, the display
                // mode in TextVote 7, alignment, position and current-value display in Nachkomma,
                // EinFeld and PassWort, the gradient flag in Winkel, offset and factor, and three
                // fonts.
                case string a when a == GlobalFile.Language.GetString("*field_type_skala"):
                    {

                        var f = (Skala)this;

                        if (f.Adresse != null)
                        {
                            neu.Adresse1 = (byte)f.Adresse.GR;
                            neu.Adresse2 = (byte)f.Adresse.PV;
                            neu.Adresse3 = (byte)f.Adresse.Offset;
                            neu.Adresse4 = f.Adresse.BitAnzahl;
                            neu.ArrayItem = f.Adresse.ArrayIndex;
                        }

                        if (f.MinWertAdresse != null)
                        {
                            neu.MinAdr1 = (byte)f.MinWertAdresse.GR;
                            neu.MinAdr2 = (byte)f.MinWertAdresse.PV;
                            neu.MinAdr3 = (byte)f.MinWertAdresse.Offset;
                            neu.MinAdr4 = f.MinWertAdresse.BitAnzahl;
                            neu.MinAdr_ArrayIndex = f.MinWertAdresse.ArrayIndex;
                        }
                        if (f.MaxWertAdresse != null)
                        {
                            neu.MaxAdr1 = (byte)f.MaxWertAdresse.GR;
                            neu.MaxAdr2 = (byte)f.MaxWertAdresse.PV;
                            neu.MaxAdr3 = (byte)f.MaxWertAdresse.Offset;
                            neu.MaxAdr4 = f.MaxWertAdresse.BitAnzahl;
                            neu.MaxAdr_ArrayIndex = f.MaxWertAdresse.ArrayIndex;
                        }
                        if (f.MinGWAdresse != null)
                        {
                            neu.MinGrenz1 = (byte)f.MinGWAdresse.GR;
                            neu.MinGrenz2 = (byte)f.MinGWAdresse.PV;
                            neu.MinGrenz3 = (byte)f.MinGWAdresse.Offset;
                            neu.MinGrenz4 = f.MinGWAdresse.BitAnzahl;
                            neu.MinGrenz_ArrayIndex = f.MinGWAdresse.ArrayIndex;
                        }
                        if (f.MaxGWAdresse != null)
                        {
                            neu.MaxGrenz1 = (byte)f.MaxGWAdresse.GR;
                            neu.MaxGrenz2 = (byte)f.MaxGWAdresse.PV;
                            neu.MaxGrenz3 = (byte)f.MaxGWAdresse.Offset;
                            neu.MaxGrenz4 = f.MaxGWAdresse.BitAnzahl;
                            neu.MaxGrenz_ArrayIndex = f.MaxGWAdresse.ArrayIndex;
                        }

                        if (f.Mode3D == true) neu.D3Darst = 1;
                        else neu.D3Darst = 0;

                        // GWFactor as 1 or 0 in TextVote 6, as for decimal fields.
                        if (f.GWFactor == true) neu.set_TextVote(6, 1);
                        else neu.set_TextVote(6, 0);
                        // As in the line-writer case, plain ToArgb() keeps alpha, which the
                        // transparency test below reads from the colours themselves.
                        neu[0] = (f.Back_Color.ToArgb());
                        neu[1] = (f.Fore_Color.ToArgb());
                        neu[2] = (f.Color1.ToArgb());
                        neu[3] = (f.Color2.ToArgb());
                        // TextVote 0 to 2 take the text number and the two symbol numbers.
                        neu.set_TextVote(0, f.TextNr);
                        neu.set_TextVote(1, f.BackGroundSymbol);
                        neu.set_TextVote(2, f.CurrentValueSymbol);
                        // Display mode in TextVote 7.
                        neu.set_TextVote(7, f.Anzeige);
                        // Text alignment, scale position and current-value display go to
                        // Nachkomma, EinFeld and PassWort, each as one byte.
                        neu.Nachkomma = (byte)f.TextAlignment;
                        neu.EinFeld = (byte)f.SkalaPosition;
                        neu.PassWort = (byte)f.CurrentValueDisplay;
                        // GradientFill is stored as 255 for true and 0 for false.
                        neu.Winkel = (byte)((f.GradientFill == true) ? -1 : 0);
                        // Offset rounded half to even, factor as text.
                        neu.Offset = (long)Math.Round(f.Offset);
                        neu.Formel = GlobalFile.convertFaktor(f.Faktor);
                        // Three fonts with clamp, rounding and style bits.
                        for (int i = 0; i <= 2; i++)
                        {
                            neu.set_Schrift(i, f.Sprache[i].Name);
                            if (f.Sprache[i].Size > 255) neu.set_TextHöhe(i, 255);
                            else neu.set_TextHöhe(i, (byte)Math.Round(f.Sprache[i].Size));
                            textPara = neu.get_TextPara(i);
                            if (f.Sprache[i].Bold == true) neu.set_TextPara(i, (byte)GlobalFile.SetBit16(ref textPara, 0));
                            else neu.set_TextPara(i, (byte)GlobalFile.ClearBit16(ref textPara, 0));
                            textPara = neu.get_TextPara(i);
                            if (f.Sprache[i].Italic == true) neu.set_TextPara(i, (byte)GlobalFile.SetBit16(ref textPara, 1));
                            else neu.set_TextPara(i, (byte)GlobalFile.ClearBit16(ref textPara, 1));
                            textPara = neu.get_TextPara(i);
                            if (f.Sprache[i].Strikeout == true) neu.set_TextPara(i, (byte)GlobalFile.SetBit16(ref textPara, 2));
                            else neu.set_TextPara(i, (byte)GlobalFile.ClearBit16(ref textPara, 2));
                            textPara = neu.get_TextPara(i);
                            if (f.Sprache[i].Underline == true) neu.set_TextPara(i, (byte)GlobalFile.SetBit16(ref textPara, 3));
                            else neu.set_TextPara(i, (byte)GlobalFile.ClearBit16(ref textPara, 3));
                        }

                        textPara = neu.get_TextPara(0);
                        // Transparency bit 6 is derived from the colours. If any of Back_Color,
                        // Color1 or Color2 has alpha other than 255, the bit is set.
                        if ((f.Back_Color.A != 255) | (f.Color1.A != 255) | (f.Color2.A != 255))
                        {
                            // For example, a Color2 with alpha 0 is enough to set the bit.
                            neu.set_TextPara(0, (byte)GlobalFile.SetBit16(ref textPara, 6));
                        }
                        else
                        {
                            neu.set_TextPara(0, (byte)GlobalFile.ClearBit16(ref textPara, 6));
                        }
                        break;
                    }

                // Data providers. They store password, hot key, angle, alignment, the provider
                // mode in EinFeld, the connection in Formel, four colours, three fonts and
                // TextVote 0 and 1; there is no address.
                case string a when a == GlobalFile.Language.GetString("*field_type_dbdataprovider"):
                    {
                        var f = (DBDataProvider)this;

                        // Password, hot key, angle and alignment as for switches.
                        neu.PassWort = (byte)f.Passwort;
                        neu.HotKey = f.Funktionstaste;
                        neu.Winkel = (byte)f.Winkel;
                        neu.Nachkomma = (byte)f.Ausrichtung;
                        // EinFeld carries the provider mode.
                        neu.EinFeld = (byte)f.Mode;
                        // A null or empty connection becomes 30 spaces.
                        if (f.DBConnection != null && Operators.CompareString(f.DBConnection, string.Empty, false) != 0)
                        {
                            // Trim, then pad or cut: the text in Formel is always exactly 30
                            // characters.
                            string Str = f.DBConnection.Trim();
                            if (Str.Length < 30)
                            { neu.Formel = Str.PadRight(30); }
                            else
                            {
                                neu.Formel = Str.Substring(0, 30);
                            }
                        }
                        else
                        {
                            neu.Formel = string.Empty.PadRight(30);
                        }
                        if (f.Mode3D == true) neu.D3Darst = 1;
                        else neu.D3Darst = 0;
                        textPara = neu.get_TextPara(0);
                        // AnzeigeAls rule as for switches.
                        if (f.AnzeigeAls == 0)
                        {
                            neu.set_TextPara(0, (byte)GlobalFile.ClearBit16(ref textPara, 7));
                            neu.set_TextPara(3, (byte)f.Winkel);
                        }
                        else
                            neu.set_TextPara(0, (byte)GlobalFile.SetBit16(ref textPara, 7));
                        // Four colours, slots 0 to 3.
                        for (var i = 0; i <= 3; i++)
                        {
                            neu[i] = Color.FromArgb(0, f.Farbwahl[i].B, f.Farbwahl[i].G, f.Farbwahl[i].R).ToArgb();
                        }
                        for (var i = 0; i <= 2; i++)
                        {
                            neu.set_Schrift(i, f.Sprache[i].Name);
                            if (f.Sprache[i].Size > 255) neu.set_TextHöhe(i, 255);
                            else neu.set_TextHöhe(i, (byte)Math.Round(f.Sprache[i].Size));
                            textPara = neu.get_TextPara(i);
                            if (f.Sprache[i].Bold == true) neu.set_TextPara(i, (byte)GlobalFile.SetBit16(ref textPara, 0));
                            else neu.set_TextPara(i, (byte)GlobalFile.ClearBit16(ref textPara, 0));
                            textPara = neu.get_TextPara(i);
                            if (f.Sprache[i].Italic == true) neu.set_TextPara(i, (byte)GlobalFile.SetBit16(ref textPara, 1));
                            else neu.set_TextPara(i, (byte)GlobalFile.ClearBit16(ref textPara, 1));
                            textPara = neu.get_TextPara(i);
                            if (f.Sprache[i].Strikeout == true) neu.set_TextPara(i, (byte)GlobalFile.SetBit16(ref textPara, 2));
                            else neu.set_TextPara(i, (byte)GlobalFile.ClearBit16(ref textPara, 2));
                            textPara = neu.get_TextPara(i);
                            if (f.Sprache[i].Underline == true) neu.set_TextPara(i, (byte)GlobalFile.SetBit16(ref textPara, 3));
                            else neu.set_TextPara(i, (byte)GlobalFile.ClearBit16(ref textPara, 3));
                        }

                        // Only TextVote 0 and 1.
                        for (var i = 0; i <= 1; i++)
                        {
                            if (f.AnzeigeAls == 0) neu.set_TextVote(i, f.get_TextNr(i));
                            else neu.set_TextVote(i, f[i]);
                        }

                        textPara = neu.get_TextPara(0);
                        if (f.Transparent == true) neu.set_TextPara(0, (byte)GlobalFile.SetBit16(ref textPara, 6));
                        else neu.set_TextPara(0, (byte)GlobalFile.ClearBit16(ref textPara, 6));
                        break;
                    }

                // System fields. They store password, hot key, angle, alignment, the mode in
                // EinFeld, a main address, two format strings in Aufruf and Formel, six colours
                // and three fonts. The mode then decides how TextVote is filled and whether FüNull
                // and Offset are written.
                case string a when a == GlobalFile.Language.GetString("*field_type_systemfeld"):
                    {
                        var f = (Systemfeld)this;
                        neu.PassWort = (byte)f.Passwort;
                        neu.HotKey = f.Funktionstaste;
                        neu.Winkel = (byte)f.Winkel;
                        neu.Nachkomma = (byte)f.Ausrichtung;
                        // The mode as one byte in EinFeld; it also picks the TextVote layout
                        // below.
                        neu.EinFeld = (byte)f.SysFeldMode;
                        if (f.Adresse != null)
                        {
                            neu.Adresse1 = (byte)f.Adresse.GR;
                            neu.Adresse2 = (byte)f.Adresse.PV;
                            neu.Adresse3 = (byte)f.Adresse.Offset;
                            neu.Adresse4 = f.Adresse.BitAnzahl;
                            neu.ArrayItem = f.Adresse.ArrayIndex;
                        }
                        // A null or empty format becomes empty text; any other format is stored
                        // unchanged.
                        if (f.DateTimeFormatString != null && Operators.CompareString(f.DateTimeFormatString, string.Empty, false) != 0)
                        {
                            neu.Aufruf = f.DateTimeFormatString;
                        }
                        else
                        {
                            neu.Aufruf = string.Empty;
                        }
                        // The web format string takes Formel, which other types use for the
                        // factor.
                        if (f.DateTimeFormatStringWeb != null && Operators.CompareString(f.DateTimeFormatStringWeb, string.Empty, false) != 0)
                        {
                            neu.Formel = f.DateTimeFormatStringWeb;
                        }
                        else
                        {
                            neu.Formel = string.Empty;
                        }
                        if (f.Mode3D == true) neu.D3Darst = 1;
                        else neu.D3Darst = 0;
                        textPara = neu.get_TextPara(0);
                        if (f.AnzeigeAls == 0)
                        {
                            neu.set_TextPara(0, (byte)GlobalFile.ClearBit16(ref textPara, 7));
                            neu.set_TextPara(3, (byte)f.Winkel);
                        }
                        else
                            neu.set_TextPara(0, (byte)GlobalFile.SetBit16(ref textPara, 7));
                        // Six colours, slots 0 to 5.
                        for (var i = 0; i <= 5; i++)
                        {
                            neu[i] = Color.FromArgb(0, f.Farbwahl[i].B, f.Farbwahl[i].G, f.Farbwahl[i].R).ToArgb();
                        }
                        for (var i = 0; i <= 2; i++)
                        {
                            neu.set_Schrift(i, f.Sprache[i].Name);
                            if (f.Sprache[i].Size > 255) neu.set_TextHöhe(i, 255);
                            else neu.set_TextHöhe(i, (byte)Math.Round(f.Sprache[i].Size));
                            textPara = neu.get_TextPara(i);
                            if (f.Sprache[i].Bold == true) neu.set_TextPara(i, (byte)GlobalFile.SetBit16(ref textPara, 0));
                            else neu.set_TextPara(i, (byte)GlobalFile.ClearBit16(ref textPara, 0));
                            textPara = neu.get_TextPara(i);
                            if (f.Sprache[i].Italic == true) neu.set_TextPara(i, (byte)GlobalFile.SetBit16(ref textPara, 1));
                            else neu.set_TextPara(i, (byte)GlobalFile.ClearBit16(ref textPara, 1));
                            textPara = neu.get_TextPara(i);
                            if (f.Sprache[i].Strikeout == true) neu.set_TextPara(i, (byte)GlobalFile.SetBit16(ref textPara, 2));
                            else neu.set_TextPara(i, (byte)GlobalFile.ClearBit16(ref textPara, 2));
                            textPara = neu.get_TextPara(i);
                            if (f.Sprache[i].Underline == true) neu.set_TextPara(i, (byte)GlobalFile.SetBit16(ref textPara, 3));
                            else neu.set_TextPara(i, (byte)GlobalFile.ClearBit16(ref textPara, 3));
                        }
                        // In Meldeliste mode the eight TextVote slots are split. Text numbers 0–4
                        // go to slots 0–4, f[0..2] go to slots 5–7, and f[3] goes into Offset.
                        // Other modes use only slots 0–2.
                        if (f.SysFeldMode == Systemfeld_Modus.Meldeliste)
                        {
                            // In Meldeliste mode AnzeigeAls has no influence: slots 0 to 4 always
                            // take text numbers, and slot 5 holds f[0], 6 f[1] and 7 f[2].
                            for (var i = 0; i <= 4; i++)
                            {
                                neu.set_TextVote(i, f.get_TextNr(i));
                            }
                            for (var i = 0; i <= 2; i++)
                            {
                                neu.set_TextVote(i + 5, f[i]);
                            }
                            // Offset takes f[3] in Meldeliste mode only; in other modes it keeps
                            // its init() value.
                            neu.Offset = f[3];
                        }
                        else
                        {
                            // In other modes only slots 0 to 2 are written, chosen by AnzeigeAls
                            // as for switches; 3 to 7 keep their init() values.
                            for (var i = 0; i <= 2; i++)
                            {
                                if (f.AnzeigeAls == 0) neu.set_TextVote(i, f.get_TextNr(i));
                                else neu.set_TextVote(i, f[i]);
                            }
                        }
                        // FüNull carries the write mode only for field grouping. In other modes it
                        // keeps its initialized value.
                        if (f.SysFeldMode == Systemfeld_Modus.FeldGruppierung)
                        {
                            neu.FüNull = (byte)f.FeldGruppierungWriteMode;
                        }
                        textPara = neu.get_TextPara(0);
                        if (f.Transparent == true) neu.set_TextPara(0, (byte)GlobalFile.SetBit16(ref textPara, 6));
                        else neu.set_TextPara(0, (byte)GlobalFile.ClearBit16(ref textPara, 6));
                        break;
                    }

                // Log views. They store the mode in EinFeld, the menu mode in FüNull, the
                // project-connection flag in Nachkomma, the connection in Formel, the date format
                // in HotKey and three fonts; no address, colour or transparency bit.
                case string a when a == GlobalFile.Language.GetString("*field_type_logview"):
                    {
                        var f = (LogView)this;

                        // Mode and MenuMode as single bytes in EinFeld and FüNull.
                        neu.EinFeld = (byte)f.Mode;
                        neu.FüNull = (byte)f.MenuMode;
                        // Project-connection use is stored as 255 for true and 0 for false.
                        neu.Nachkomma = (byte)((f.UseProjectDBConnection == true) ? -1 : 0);
                        // Connection text follows the same trim-then-pad-or-cut rule, so Formel is
                        // always 30 characters.
                        if (f.DBConnection != null && Operators.CompareString(f.DBConnection, string.Empty, false) != 0)
                        {
                            string Str = f.DBConnection.Trim();
                            if (Str.Length < 30)
                            { neu.Formel = Str.PadRight(30); }
                            else
                            {
                                neu.Formel = Str.Substring(0, 30);
                            }
                        }
                        else
                        {
                            neu.Formel = string.Empty.PadRight(30);
                        }
                        // HotKey holds the date format here, not a key.
                        if (f.DateFormatString != null && Operators.CompareString(f.DateFormatString, string.Empty, false) != 0)
                        {
                            neu.HotKey = f.DateFormatString;
                        }
                        else
                        {
                            neu.HotKey = string.Empty;
                        }
                        // Three fonts with name, rounded height and style bits.
                        for (var i = 0; i <= 2; i++)
                        {
                            neu.set_Schrift(i, f.Sprache[i].Name);
                            neu.set_TextHöhe(i, (byte)Math.Round(f.Sprache[i].Size));
                            textPara = neu.get_TextPara(i);
                            if (f.Sprache[i].Bold == true) neu.set_TextPara(i, (byte)GlobalFile.SetBit16(ref textPara, 0));
                            else neu.set_TextPara(i, (byte)GlobalFile.ClearBit16(ref textPara, 0));
                            textPara = neu.get_TextPara(i);
                            if (f.Sprache[i].Italic == true) neu.set_TextPara(i, (byte)GlobalFile.SetBit16(ref textPara, 1));
                            else neu.set_TextPara(i, (byte)GlobalFile.ClearBit16(ref textPara, 1));
                            textPara = neu.get_TextPara(i);
                            if (f.Sprache[i].Strikeout == true) neu.set_TextPara(i, (byte)GlobalFile.SetBit16(ref textPara, 2));
                            else neu.set_TextPara(i, (byte)GlobalFile.ClearBit16(ref textPara, 2));
                            textPara = neu.get_TextPara(i);
                            if (f.Sprache[i].Underline == true) neu.set_TextPara(i, (byte)GlobalFile.SetBit16(ref textPara, 3));
                            else neu.set_TextPara(i, (byte)GlobalFile.ClearBit16(ref textPara, 3));
                        }
                        break;
                    }

                // Charts. They store a main address, the unit text in Aufruf, angle, chart type,
                // data type display and legend, sixteen colours from the indexer, one font from
                // Schrift[0], and the grid and transparency bits.
                case string a when a == GlobalFile.Language.GetString("*field_type_chart"):
                    {
                        var f = (Feld_Chart)this;

                        if (f.Adresse != null)
                        {
                            neu.Adresse1 = (byte)f.Adresse.GR;
                            neu.Adresse2 = (byte)f.Adresse.PV;
                            neu.Adresse3 = (byte)f.Adresse.Offset;
                            neu.Adresse4 = f.Adresse.BitAnzahl;
                            neu.ArrayItem = f.Adresse.ArrayIndex;
                        }

                        // Einheit goes to Aufruf unchanged.
                        neu.Aufruf = f.Einheit;
                        neu.Winkel = (byte)f.Winkel;
                        // For charts, FüNull carries the chart type, Offset the data type display,
                        // and EinFeld the legend.
                        neu.FüNull = (byte)f.CHART_TYP;
                        neu.Offset = f.DatenTypAnzeige;
                        neu.EinFeld = (byte)f.Legende;
                        if (f.Mode3D == true) neu.D3Darst = 1;
                        else neu.D3Darst = 0;
                        for (var i = 0; i <= 15; i++)
                        {
                            // Chart colours come from the indexer f[i]. They use the same swapped
                            // 0x00BBGGRR layout.
                            neu[i] = Color.FromArgb(0, f[i].B, f[i].G, f[i].R).ToArgb();
                        }

                        // Only Schrift[0] is stored, in font slot 0.
                        neu.set_Schrift(0, f.Schrift[0].Name);
                        if (f.Schrift[0].Size > 255) neu.set_TextHöhe(0, 255);
                        else neu.set_TextHöhe(0, (byte)Math.Round(f.Schrift[0].Size));
                        textPara = neu.get_TextPara(0);
                        if (f.Schrift[0].Bold == true) neu.set_TextPara(0, (byte)GlobalFile.SetBit16(ref textPara, 0));
                        else neu.set_TextPara(0, (byte)GlobalFile.ClearBit16(ref textPara, 0));
                        textPara = neu.get_TextPara(0);
                        if (f.Schrift[0].Italic == true) neu.set_TextPara(0, (byte)GlobalFile.SetBit16(ref textPara, 1));
                        else neu.set_TextPara(0, (byte)GlobalFile.ClearBit16(ref textPara, 1));
                        textPara = neu.get_TextPara(0);
                        if (f.Schrift[0].Strikeout == true) neu.set_TextPara(0, (byte)GlobalFile.SetBit16(ref textPara, 2));
                        else neu.set_TextPara(0, (byte)GlobalFile.ClearBit16(ref textPara, 2));
                        textPara = neu.get_TextPara(0);
                        if (f.Schrift[0].Underline == true) neu.set_TextPara(0, (byte)GlobalFile.SetBit16(ref textPara, 3));
                        else neu.set_TextPara(0, (byte)GlobalFile.ClearBit16(ref textPara, 3));

                        textPara = neu.get_TextPara(0);
                        // Bit 5 of TextPara(0) marks the grid.
                        if (f.Grid == true) neu.set_TextPara(0, (byte)GlobalFile.SetBit16(ref textPara, 5));
                        else neu.set_TextPara(0, (byte)GlobalFile.ClearBit16(ref textPara, 5));

                        // Bits 5 and 6 are written after the style bits; bit 7 is not written for
                        // charts.
                        textPara = neu.get_TextPara(0);
                        if (f.Transparent == true) neu.set_TextPara(0, (byte)GlobalFile.SetBit16(ref textPara, 6));
                        else neu.set_TextPara(0, (byte)GlobalFile.ClearBit16(ref textPara, 6));

                        neu.Bild_Offset_verwenden = f.BildOffsetVerwenden;
                        neu.Offset_Array = f.Hauptadresse_ArrayIndex;
                        break;
                    }

                // Time lines. They store the main and Min/Max value addresses, offset and factor,
                // password, hot key, the switching-point limit, angle, text label number, sixteen
                // colours, one font, eight indexed values, bits 4 to 6 of TextPara(0), the input
                // method, the legend, image offset and array index.
                case string a when a == GlobalFile.Language.GetString("*field_type_timeline"):
                    {
                        var f = (Feld_TimeLine)this;

                        if (f.Adresse != null)
                        {
                            neu.Adresse1 = (byte)f.Adresse.GR;
                            neu.Adresse2 = (byte)f.Adresse.PV;
                            neu.Adresse3 = (byte)f.Adresse.Offset;
                            neu.Adresse4 = f.Adresse.BitAnzahl;
                            neu.ArrayItem = f.Adresse.ArrayIndex;
                        }

                        if (f.MinWertAdresse != null)
                        {
                            neu.MinAdr1 = (byte)f.MinWertAdresse.GR;
                            neu.MinAdr2 = (byte)f.MinWertAdresse.PV;
                            neu.MinAdr3 = (byte)f.MinWertAdresse.Offset;
                            neu.MinAdr4 = f.MinWertAdresse.BitAnzahl;
                            neu.MinAdr_ArrayIndex = f.MinWertAdresse.ArrayIndex;
                        }
                        if (f.MaxWertAdresse != null)
                        {
                            neu.MaxAdr1 = (byte)f.MaxWertAdresse.GR;
                            neu.MaxAdr2 = (byte)f.MaxWertAdresse.PV;
                            neu.MaxAdr3 = (byte)f.MaxWertAdresse.Offset;
                            neu.MaxAdr4 = f.MaxWertAdresse.BitAnzahl;
                            neu.MaxAdr_ArrayIndex = f.MaxWertAdresse.ArrayIndex;
                        }
                        // Offset rounded half to even, factor as text.
                        neu.Offset = (long)Math.Round(f.Offset);
                        neu.Formel = GlobalFile.convertFaktor(f.Faktor);
                        neu.PassWort = (byte)f.Passwort;
                        neu.HotKey = f.Funktionstaste;
                        // FüNull carries the maximum number of switching points.
                        neu.FüNull = (byte)f.MaxSchaltPunkte;
                        neu.Winkel = (byte)f.Winkel;
                        // Aufruf stores the text label number as a string.
                        neu.Aufruf = f.TextBezeichnung.ToString();
                        neu.PassWort = (byte)f.Passwort;
                        if (f.Mode3D == true) neu.D3Darst = 1;
                        else neu.D3Darst = 0;
                        // All sixteen colours from Farbwahl.
                        for (var i = 0; i <= 15; i++)
                        {
                            neu[i] = Color.FromArgb(0, f.Farbwahl[i].B, f.Farbwahl[i].G, f.Farbwahl[i].R).ToArgb();
                        }

                        // One font from Schrift[0] with clamp, rounding and style bits.
                        neu.set_Schrift(0, f.Schrift[0].Name);
                        if (f.Schrift[0].Size > 255) neu.set_TextHöhe(0, 255);
                        else neu.set_TextHöhe(0, (byte)Math.Round(f.Schrift[0].Size));
                        textPara = neu.get_TextPara(0);
                        if (f.Schrift[0].Bold == true) neu.set_TextPara(0, (byte)GlobalFile.SetBit16(ref textPara, 0));
                        else neu.set_TextPara(0, (byte)GlobalFile.ClearBit16(ref textPara, 0));
                        textPara = neu.get_TextPara(0);
                        if (f.Schrift[0].Italic == true) neu.set_TextPara(0, (byte)GlobalFile.SetBit16(ref textPara, 1));
                        else neu.set_TextPara(0, (byte)GlobalFile.ClearBit16(ref textPara, 1));
                        textPara = neu.get_TextPara(0);
                        if (f.Schrift[0].Strikeout == true) neu.set_TextPara(0, (byte)GlobalFile.SetBit16(ref textPara, 2));
                        else neu.set_TextPara(0, (byte)GlobalFile.ClearBit16(ref textPara, 2));
                        textPara = neu.get_TextPara(0);
                        if (f.Schrift[0].Underline == true) neu.set_TextPara(0, (byte)GlobalFile.SetBit16(ref textPara, 3));
                        else neu.set_TextPara(0, (byte)GlobalFile.ClearBit16(ref textPara, 3));
                        // f[0] to f[7] go straight into TextVote; AnzeigeAls plays no part.
                        for (var i = 0; i <= 7; i++)
                        {
                            neu.set_TextVote(i, f[i]);
                        }

                        textPara = neu.get_TextPara(0);
                        // Bit 4 of TextPara(0) marks showing the actual time. Bits 5 and 6 follow
                        // for the grid and transparency.
                        if (f.ShowActualTime == true) neu.set_TextPara(0, (byte)GlobalFile.SetBit16(ref textPara, 4));
                        else neu.set_TextPara(0, (byte)GlobalFile.ClearBit16(ref textPara, 4));

                        textPara = neu.get_TextPara(0);
                        if (f.Grid == true) neu.set_TextPara(0, (byte)GlobalFile.SetBit16(ref textPara, 5));
                        else neu.set_TextPara(0, (byte)GlobalFile.ClearBit16(ref textPara, 5));

                        textPara = neu.get_TextPara(0);
                        if (f.Transparent == true) neu.set_TextPara(0, (byte)GlobalFile.SetBit16(ref textPara, 6));
                        else neu.set_TextPara(0, (byte)GlobalFile.ClearBit16(ref textPara, 6));

                        if (f.Eingabefeld == true) neu.EinFeld = 1;
                        else neu.EinFeld = 0;
                        neu.EinFeld = (byte)f.InputMethod;
                        // Nachkomma holds the legend setting, cut to one byte.
                        neu.Nachkomma = (byte)f.Legende;
                        // Image offset and array index close the case.
                        neu.Bild_Offset_verwenden = f.BildOffsetVerwenden;
                        neu.Offset_Array = f.Hauptadresse_ArrayIndex;
                        break;
                    }
            }

            // The new record goes to the caller; nothing in this element keeps a reference to it.
            return neu;
        }
    }
}
