/*
 * Packs a field control's extended settings into a new 128-byte block and returns it. Settings
 * shared by all fields go into fixed byte positions: the fixed flag, layer, corner rounding,
 * effect, status address, offsets, autosize and grouping lock. A chain of type tests on this then
 * adds the array indices and offset-use flags of the addresses owned by the concrete subclass.
 * Most branches also copy the subclass's main address index into the shared pr_Offset_Array field,
 * and the last steps write that field and BildOffsetVerwenden over fixed positions. Any exception
 * is logged and shown in a message box, and the partly filled block is still returned.
 */
using System;
using System.Drawing.Drawing2D;
using System.Windows.Forms;
using Microsoft.VisualBasic.CompilerServices;
using Microsoft.VisualBasic;

namespace ValvoTra
{
    public abstract partial class Feld : PictureBox
    {
        /// <summary>
        /// Each call returns a fresh array, and any byte that is not written stays 0. The method is
        /// not read-only: most subclass branches assign pr_Offset_Array, so calling it changes the
        /// object. Final layout: 0 fixed flag, 1 layer, 2 corners, 3 effect, 4..8 status address,
        /// 9..10 BildOffsetVerwenden, 11..12 offsets or flags, 13..16 pr_Offset_Array, 19 autosize,
        /// 20..39 five 4-byte index slots, 40 grouping lock. Because it is virtual, an override can
        /// produce a different layout.
        /// </summary>
        public virtual byte[] GetExtendedFieldProperties()
        {
            // The array starts as all zeros, so skipped positions read back as 0. These include
            // out-of-range corner or effect values and index slots a subclass does not use.
            var bytData = new byte[128];
            // The try wraps the whole fill. An exception at any step, such as an OverflowException
            // from a checked cast, stops filling there and leaves every later position unwritten.
            try
            {
                // True is stored as 255, not 1, and false as 0.
                bytData[0] = (byte)(pr_isFixed ? 255 : 0);
                // The layer has no range test, unlike corners and effect. A layer of 300 makes the
                // checked cast throw, so the catch runs and nothing past byte 0 is filled.
                bytData[1] = checked((byte)pr_Layer);
                // Out-of-range values are skipped instead of cast. For example, -1 or 256 leaves
                // byte 2 at 0 and does not throw.
                if (pr_RoundCorners >= 0 && pr_RoundCorners <= 255)
                    bytData[2] = checked((byte)pr_RoundCorners);
                // The effect enum is compared as an int for the same reason, so a value of 300
                // leaves byte 3 at 0.
                if ((int)pr_Effect >= 0 && (int)pr_Effect <= 255)
                    bytData[3] = checked((byte)(int)pr_Effect);
                // Bytes 4 to 8 are filled only when a status address exists; without one they stay
                // 0.
                if (pr_statusAdresse is object)
                {
                    // GR, PV and Offset must each fit in 0..255, otherwise the checked casts
                    // throw.
                    bytData[4] = checked((byte)pr_statusAdresse.GR);
                    bytData[5] = checked((byte)pr_statusAdresse.PV);
                    bytData[6] = checked((byte)pr_statusAdresse.Offset);
                    // Only the first two bytes of BitConverter's encoding of BitAnzahl are copied,
                    // into bytes 7 and 8. BitConverter uses the machine's byte order, so on
                    // little-endian hardware these are the low-order bytes of a wider integer.
                    Array.Copy(BitConverter.GetBytes(pr_statusAdresse.BitAnzahl), 0, bytData, 7, 2);
                }

                // Bytes 11 and 12 get the GR and PV offsets first. Subclass branches further down
                // may replace them with offset-use flags.
                bytData[11] = checked((byte)pr_Offset_GR);
                bytData[12] = checked((byte)pr_Offset_PV);
                // Bytes 17 and 18 are set explicitly, although the new array already holds 0
                // there.
                bytData[17] = 0;
                bytData[18] = 0;
                // Byte 19 starts at 0, so this increment makes it exactly 1 when autosize is on.
                if (pr_Autosize)
                {
                    bytData[19] = checked((byte)(bytData[19] + 1));
                }

                // i is where the index area starts and j is the grouping-lock byte. With k = 4
                // bytes per index, slot n starts at i + n*k; for example, slot 3 starts at 20 + 12
                // = 32. Slot 4 covers bytes 36..39, ending just before j.
                int i = 20, j = 40;
                const int k = 4;
                // Slot 0, bytes 20..23, holds the status address's array index for every subclass.
                // The subclass branches below use slots 1 to 4.
                Array.Copy(BitConverter.GetBytes(pr_statusAdresse.ArrayIndex), 0, bytData, i, k);
                // Byte 9 gets the offset-use flag of StatusAdresse. Conversions.ToByte follows
                // Visual Basic conversion rules and throws if the value does not fit in a byte.
                bytData[9] = Conversions.ToByte(StatusAdresse.ArrayIndexOffset_Verwenden);
                // Only the first matching type test runs. If one of these classes derives from a
                // class tested earlier, the earlier branch handles it. In most branches, flag
                // bytes go 14 for Adresse, 13 for MinWert, 12 for MaxWert, 11 for MinGW and 10 for
                // MaxGW. A type that matches no test gets only the shared bytes.
                if (this is Feld_Dezimal)
                {
                    var objFeld_Dezimal = (Feld_Dezimal)this;
                    // The main address index becomes pr_Offset_Array, which reaches the block only
                    // at the end. Slots 1 to 4 hold the MinWert, MaxWert, MinGW and MaxGW indices,
                    // in that order.
                    pr_Offset_Array = objFeld_Dezimal.Adresse.ArrayIndex;
                    Array.Copy(BitConverter.GetBytes(objFeld_Dezimal.MinWertAdresse.ArrayIndex), 0, bytData, checked(i + k), k);
                    Array.Copy(BitConverter.GetBytes(objFeld_Dezimal.MaxWertAdresse.ArrayIndex), 0, bytData, checked(i + 2 * k), k);
                    Array.Copy(BitConverter.GetBytes(objFeld_Dezimal.MinGWAdresse.ArrayIndex), 0, bytData, checked(i + 3 * k), k);
                    Array.Copy(BitConverter.GetBytes(objFeld_Dezimal.MaxGWAdresse.ArrayIndex), 0, bytData, checked(i + 4 * k), k);
                    // All five offset-use flags are written here, so bytes 11 and 12 no longer
                    // hold the GR and PV offsets.
                    bytData[14] = Conversions.ToByte(objFeld_Dezimal.Adresse.ArrayIndexOffset_Verwenden);
                    bytData[13] = Conversions.ToByte(objFeld_Dezimal.MinWertAdresse.ArrayIndexOffset_Verwenden);
                    bytData[12] = Conversions.ToByte(objFeld_Dezimal.MaxWertAdresse.ArrayIndexOffset_Verwenden);
                    bytData[11] = Conversions.ToByte(objFeld_Dezimal.MinGWAdresse.ArrayIndexOffset_Verwenden);
                    bytData[10] = Conversions.ToByte(objFeld_Dezimal.MaxGWAdresse.ArrayIndexOffset_Verwenden);
                }
                else if (this is Feld_Menü)
                {
                    // This branch does not assign pr_Offset_Array, so bytes 13..16 later get
                    // whatever value that field already holds. Slot 1 takes the main address index
                    // and slot 2 the menu's own Offset_Array.
                    var objFeld_Menü = (Feld_Menü)this;
                    Array.Copy(BitConverter.GetBytes(objFeld_Menü.Adresse.ArrayIndex), 0, bytData, checked(i + k), k);
                    Array.Copy(BitConverter.GetBytes(objFeld_Menü.Offset_Array), 0, bytData, checked(i + 2 * k), k);
                    bytData[14] = Conversions.ToByte(objFeld_Menü.Adresse.ArrayIndexOffset_Verwenden);
                }
                else if (this is Feld_MenüSchalter)
                {
                    // This branch copies the address index into the subclass's own Offset_Array
                    // property, not into pr_Offset_Array. It stores the same index in slot 1.
                    var objFeld_MenüSchalter = (Feld_MenüSchalter)this;
                    objFeld_MenüSchalter.Offset_Array = objFeld_MenüSchalter.Adresse.ArrayIndex;
                    Array.Copy(BitConverter.GetBytes(objFeld_MenüSchalter.Adresse.ArrayIndex), 0, bytData, checked(i + k), k);
                    bytData[14] = Conversions.ToByte(objFeld_MenüSchalter.Adresse.ArrayIndexOffset_Verwenden);
                }
                else if (this is Feld_Schalter)
                {
                    // Slot 3 holds DarstellungAdresse here rather than a MinGW index. Only three
                    // flags are written, so byte 11 keeps pr_Offset_GR.
                    var objFeld_Schalter = (Feld_Schalter)this;
                    pr_Offset_Array = objFeld_Schalter.Adresse.ArrayIndex;
                    Array.Copy(BitConverter.GetBytes(objFeld_Schalter.MinWertAdresse.ArrayIndex), 0, bytData, checked(i + k), k);
                    Array.Copy(BitConverter.GetBytes(objFeld_Schalter.MaxWertAdresse.ArrayIndex), 0, bytData, checked(i + 2 * k), k);
                    Array.Copy(BitConverter.GetBytes(objFeld_Schalter.DarstellungAdresse.ArrayIndex), 0, bytData, checked(i + 3 * k), k);
                    bytData[14] = Conversions.ToByte(objFeld_Schalter.Adresse.ArrayIndexOffset_Verwenden);
                    bytData[13] = Conversions.ToByte(objFeld_Schalter.MinWertAdresse.ArrayIndexOffset_Verwenden);
                    bytData[12] = Conversions.ToByte(objFeld_Schalter.MaxWertAdresse.ArrayIndexOffset_Verwenden);
                }
                else if (this is Feld_AnalogBalken)
                {
                    // Uses the same slot and flag layout as the decimal field: four slots and five
                    // flags.
                    var objFeld_AnalogBalken = (Feld_AnalogBalken)this;
                    pr_Offset_Array = objFeld_AnalogBalken.Adresse.ArrayIndex;
                    Array.Copy(BitConverter.GetBytes(objFeld_AnalogBalken.MinWertAdresse.ArrayIndex), 0, bytData, checked(i + k), k);
                    Array.Copy(BitConverter.GetBytes(objFeld_AnalogBalken.MaxWertAdresse.ArrayIndex), 0, bytData, checked(i + 2 * k), k);
                    Array.Copy(BitConverter.GetBytes(objFeld_AnalogBalken.MinGWAdresse.ArrayIndex), 0, bytData, checked(i + 3 * k), k);
                    Array.Copy(BitConverter.GetBytes(objFeld_AnalogBalken.MaxGWAdresse.ArrayIndex), 0, bytData, checked(i + 4 * k), k);
                    bytData[14] = Conversions.ToByte(objFeld_AnalogBalken.Adresse.ArrayIndexOffset_Verwenden);
                    bytData[13] = Conversions.ToByte(objFeld_AnalogBalken.MinWertAdresse.ArrayIndexOffset_Verwenden);
                    bytData[12] = Conversions.ToByte(objFeld_AnalogBalken.MaxWertAdresse.ArrayIndexOffset_Verwenden);
                    bytData[11] = Conversions.ToByte(objFeld_AnalogBalken.MinGWAdresse.ArrayIndexOffset_Verwenden);
                    bytData[10] = Conversions.ToByte(objFeld_AnalogBalken.MaxGWAdresse.ArrayIndexOffset_Verwenden);
                }
                else if (this is Feld_Zeit)
                {
                    // Fills only slots 1 and 2 and flags 14 to 12. Slots 3 and 4 stay 0, and byte
                    // 11 keeps pr_Offset_GR.
                    var objFeld_Zeit = (Feld_Zeit)this;
                    pr_Offset_Array = objFeld_Zeit.Adresse.ArrayIndex;
                    Array.Copy(BitConverter.GetBytes(objFeld_Zeit.MinWertAdresse.ArrayIndex), 0, bytData, checked(i + k), k);
                    Array.Copy(BitConverter.GetBytes(objFeld_Zeit.MaxWertAdresse.ArrayIndex), 0, bytData, checked(i + 2 * k), k);
                    bytData[14] = Conversions.ToByte(objFeld_Zeit.Adresse.ArrayIndexOffset_Verwenden);
                    bytData[13] = Conversions.ToByte(objFeld_Zeit.MinWertAdresse.ArrayIndexOffset_Verwenden);
                    bytData[12] = Conversions.ToByte(objFeld_Zeit.MaxWertAdresse.ArrayIndexOffset_Verwenden);
                }
                else if (this is Feld_Datum)
                {
                    // Uses the same two-slot layout as the time field.
                    var objFeld_Datum = (Feld_Datum)this;
                    pr_Offset_Array = objFeld_Datum.Adresse.ArrayIndex;
                    Array.Copy(BitConverter.GetBytes(objFeld_Datum.MinWertAdresse.ArrayIndex), 0, bytData, checked(i + k), k);
                    Array.Copy(BitConverter.GetBytes(objFeld_Datum.MaxWertAdresse.ArrayIndex), 0, bytData, checked(i + 2 * k), k);
                    bytData[14] = Conversions.ToByte(objFeld_Datum.Adresse.ArrayIndexOffset_Verwenden);
                    bytData[13] = Conversions.ToByte(objFeld_Datum.MinWertAdresse.ArrayIndexOffset_Verwenden);
                    bytData[12] = Conversions.ToByte(objFeld_Datum.MaxWertAdresse.ArrayIndexOffset_Verwenden);
                }
                else if (this is Feld_LinienDiagramm)
                {
                    // Slot 3 and flag byte 11 belong to AnzahlMesswerte instead of a MinGW
                    // address.
                    var objFeld_LinienDiagramm = (Feld_LinienDiagramm)this;
                    pr_Offset_Array = objFeld_LinienDiagramm.Adresse.ArrayIndex;
                    Array.Copy(BitConverter.GetBytes(objFeld_LinienDiagramm.MinWertAdresse.ArrayIndex), 0, bytData, checked(i + k), k);
                    Array.Copy(BitConverter.GetBytes(objFeld_LinienDiagramm.MaxWertAdresse.ArrayIndex), 0, bytData, checked(i + 2 * k), k);
                    Array.Copy(BitConverter.GetBytes(objFeld_LinienDiagramm.AnzahlMesswerte.ArrayIndex), 0, bytData, checked(i + 3 * k), k);
                    bytData[14] = Conversions.ToByte(objFeld_LinienDiagramm.Adresse.ArrayIndexOffset_Verwenden);
                    bytData[13] = Conversions.ToByte(objFeld_LinienDiagramm.MinWertAdresse.ArrayIndexOffset_Verwenden);
                    bytData[12] = Conversions.ToByte(objFeld_LinienDiagramm.MaxWertAdresse.ArrayIndexOffset_Verwenden);
                    bytData[11] = Conversions.ToByte(objFeld_LinienDiagramm.AnzahlMesswerte.ArrayIndexOffset_Verwenden);
                }
                else if (this is Feld_LinienAnimation)
                {
                    // Only pr_Offset_Array is set; no slot or flag byte is written for this type.
                    var objFeld_LinienAnimation = (Feld_LinienAnimation)this;
                    pr_Offset_Array = objFeld_LinienAnimation.Adresse.ArrayIndex;
                }
                else if (this is Feld_MeldeStatistik)
                {
                    // Writes only the main address index and its flag in byte 14.
                    var objFeld_MeldeStatistik = (Feld_MeldeStatistik)this;
                    pr_Offset_Array = objFeld_MeldeStatistik.Adresse.ArrayIndex;
                    bytData[14] = Conversions.ToByte(objFeld_MeldeStatistik.Adresse.ArrayIndexOffset_Verwenden);
                }
                else if (this is Feld_BitSchalter)
                {
                    // Uses the two-slot layout: MinWert and MaxWert indices with flags 13 and 12.
                    var objFeld_BitSchalter = (Feld_BitSchalter)this;
                    pr_Offset_Array = objFeld_BitSchalter.Adresse.ArrayIndex;
                    Array.Copy(BitConverter.GetBytes(objFeld_BitSchalter.MinWertAdresse.ArrayIndex), 0, bytData, checked(i + k), k);
                    Array.Copy(BitConverter.GetBytes(objFeld_BitSchalter.MaxWertAdresse.ArrayIndex), 0, bytData, checked(i + 2 * k), k);
                    bytData[14] = Conversions.ToByte(objFeld_BitSchalter.Adresse.ArrayIndexOffset_Verwenden);
                    bytData[13] = Conversions.ToByte(objFeld_BitSchalter.MinWertAdresse.ArrayIndexOffset_Verwenden);
                    bytData[12] = Conversions.ToByte(objFeld_BitSchalter.MaxWertAdresse.ArrayIndexOffset_Verwenden);
                }
                else if (this is Feld_Taster)
                {
                    // Slot 2 and flag byte 12 hold DarstellungAdresse instead of MaxWert.
                    var objFeld_Taster = (Feld_Taster)this;
                    pr_Offset_Array = objFeld_Taster.Adresse.ArrayIndex;
                    Array.Copy(BitConverter.GetBytes(objFeld_Taster.MinWertAdresse.ArrayIndex), 0, bytData, checked(i + k), k);
                    Array.Copy(BitConverter.GetBytes(objFeld_Taster.DarstellungAdresse.ArrayIndex), 0, bytData, checked(i + 2 * k), k);
                    bytData[14] = Conversions.ToByte(objFeld_Taster.Adresse.ArrayIndexOffset_Verwenden);
                    bytData[13] = Conversions.ToByte(objFeld_Taster.MinWertAdresse.ArrayIndexOffset_Verwenden);
                    bytData[12] = Conversions.ToByte(objFeld_Taster.DarstellungAdresse.ArrayIndexOffset_Verwenden);
                }
                else if (this is Feld_FormFarbSchalter)
                {
                    // Uses the two-slot layout with MinWert and MaxWert.
                    var objFeldFormFarbSchalter = (Feld_FormFarbSchalter)this;
                    pr_Offset_Array = objFeldFormFarbSchalter.Adresse.ArrayIndex;
                    Array.Copy(BitConverter.GetBytes(objFeldFormFarbSchalter.MinWertAdresse.ArrayIndex), 0, bytData, checked(i + k), k);
                    Array.Copy(BitConverter.GetBytes(objFeldFormFarbSchalter.MaxWertAdresse.ArrayIndex), 0, bytData, checked(i + 2 * k), k);
                    bytData[14] = Conversions.ToByte(objFeldFormFarbSchalter.Adresse.ArrayIndexOffset_Verwenden);
                    bytData[13] = Conversions.ToByte(objFeldFormFarbSchalter.MinWertAdresse.ArrayIndexOffset_Verwenden);
                    bytData[12] = Conversions.ToByte(objFeldFormFarbSchalter.MaxWertAdresse.ArrayIndexOffset_Verwenden);
                }
                else if (this is Feld_KreisZeiger)
                {
                    // Uses the two-slot layout with MinWert and MaxWert.
                    var objFeld_KreisZeiger = (Feld_KreisZeiger)this;
                    pr_Offset_Array = objFeld_KreisZeiger.Adresse.ArrayIndex;
                    Array.Copy(BitConverter.GetBytes(objFeld_KreisZeiger.MinWertAdresse.ArrayIndex), 0, bytData, checked(i + k), k);
                    Array.Copy(BitConverter.GetBytes(objFeld_KreisZeiger.MaxWertAdresse.ArrayIndex), 0, bytData, checked(i + 2 * k), k);
                    bytData[14] = Conversions.ToByte(objFeld_KreisZeiger.Adresse.ArrayIndexOffset_Verwenden);
                    bytData[13] = Conversions.ToByte(objFeld_KreisZeiger.MinWertAdresse.ArrayIndexOffset_Verwenden);
                    bytData[12] = Conversions.ToByte(objFeld_KreisZeiger.MaxWertAdresse.ArrayIndexOffset_Verwenden);
                }
                else if (this is Feld_MeldeText)
                {
                    // Uses the full layout: four slots and all five flags.
                    var objFeld_MeldeText = (Feld_MeldeText)this;
                    pr_Offset_Array = objFeld_MeldeText.Adresse.ArrayIndex;
                    Array.Copy(BitConverter.GetBytes(objFeld_MeldeText.MinWertAdresse.ArrayIndex), 0, bytData, checked(i + k), k);
                    Array.Copy(BitConverter.GetBytes(objFeld_MeldeText.MaxWertAdresse.ArrayIndex), 0, bytData, checked(i + 2 * k), k);
                    Array.Copy(BitConverter.GetBytes(objFeld_MeldeText.MinGWAdresse.ArrayIndex), 0, bytData, checked(i + 3 * k), k);
                    Array.Copy(BitConverter.GetBytes(objFeld_MeldeText.MaxGWAdresse.ArrayIndex), 0, bytData, checked(i + 4 * k), k);
                    bytData[14] = Conversions.ToByte(objFeld_MeldeText.Adresse.ArrayIndexOffset_Verwenden);
                    bytData[13] = Conversions.ToByte(objFeld_MeldeText.MinWertAdresse.ArrayIndexOffset_Verwenden);
                    bytData[12] = Conversions.ToByte(objFeld_MeldeText.MaxWertAdresse.ArrayIndexOffset_Verwenden);
                    bytData[11] = Conversions.ToByte(objFeld_MeldeText.MinGWAdresse.ArrayIndexOffset_Verwenden);
                    bytData[10] = Conversions.ToByte(objFeld_MeldeText.MaxGWAdresse.ArrayIndexOffset_Verwenden);
                }
                else if (this is Feld_ASCII)
                {
                    // Writes only the main address index and its flag in byte 14.
                    var objFeld_ASCII = (Feld_ASCII)this;
                    pr_Offset_Array = objFeld_ASCII.Adresse.ArrayIndex;
                    bytData[14] = Conversions.ToByte(objFeld_ASCII.Adresse.ArrayIndexOffset_Verwenden);
                }
                else if (this is Skala)
                {
                    // Uses the full four-slot, five-flag layout.
                    var objSkala = (Skala)this;
                    pr_Offset_Array = objSkala.Adresse.ArrayIndex;
                    Array.Copy(BitConverter.GetBytes(objSkala.MinWertAdresse.ArrayIndex), 0, bytData, checked(i + k), k);
                    Array.Copy(BitConverter.GetBytes(objSkala.MaxWertAdresse.ArrayIndex), 0, bytData, checked(i + 2 * k), k);
                    Array.Copy(BitConverter.GetBytes(objSkala.MinGWAdresse.ArrayIndex), 0, bytData, checked(i + 3 * k), k);
                    Array.Copy(BitConverter.GetBytes(objSkala.MaxGWAdresse.ArrayIndex), 0, bytData, checked(i + 4 * k), k);
                    bytData[14] = Conversions.ToByte(objSkala.Adresse.ArrayIndexOffset_Verwenden);
                    bytData[13] = Conversions.ToByte(objSkala.MinWertAdresse.ArrayIndexOffset_Verwenden);
                    bytData[12] = Conversions.ToByte(objSkala.MaxWertAdresse.ArrayIndexOffset_Verwenden);
                    bytData[11] = Conversions.ToByte(objSkala.MinGWAdresse.ArrayIndexOffset_Verwenden);
                    bytData[10] = Conversions.ToByte(objSkala.MaxGWAdresse.ArrayIndexOffset_Verwenden);
                }
                else if (this is Feld_TimeLine)
                {
                    // Uses the two-slot layout with MinWert and MaxWert.
                    var objFeld_TimeLine = (Feld_TimeLine)this;
                    pr_Offset_Array = objFeld_TimeLine.Adresse.ArrayIndex;
                    Array.Copy(BitConverter.GetBytes(objFeld_TimeLine.MinWertAdresse.ArrayIndex), 0, bytData, checked(i + k), k);
                    Array.Copy(BitConverter.GetBytes(objFeld_TimeLine.MaxWertAdresse.ArrayIndex), 0, bytData, checked(i + 2 * k), k);
                    bytData[14] = Conversions.ToByte(objFeld_TimeLine.Adresse.ArrayIndexOffset_Verwenden);
                    bytData[13] = Conversions.ToByte(objFeld_TimeLine.MinWertAdresse.ArrayIndexOffset_Verwenden);
                    bytData[12] = Conversions.ToByte(objFeld_TimeLine.MaxWertAdresse.ArrayIndexOffset_Verwenden);
                }
                else if (this is Feld_Chart)
                {
                    // This branch and the ones that follow, up to the table field, store only the
                    // main address index and its flag in byte 14.
                    var objFeld_Chart = (Feld_Chart)this;
                    pr_Offset_Array = objFeld_Chart.Adresse.ArrayIndex;
                    bytData[14] = Conversions.ToByte(objFeld_Chart.Adresse.ArrayIndexOffset_Verwenden);
                }
                else if (this is Feld_Protokollblock)
                {
                    var objFeld_Protokoll = (Feld_Protokollblock)this;
                    pr_Offset_Array = objFeld_Protokoll.Adresse.ArrayIndex;
                    bytData[14] = Conversions.ToByte(objFeld_Protokoll.Adresse.ArrayIndexOffset_Verwenden);
                }
                else if (this is Feld_Media)
                {
                    var objFeld_Media = (Feld_Media)this;
                    pr_Offset_Array = objFeld_Media.Adresse.ArrayIndex;
                    bytData[14] = Conversions.ToByte(objFeld_Media.Adresse.ArrayIndexOffset_Verwenden);
                }
                else if (this is Feld_ApplikationEnde)
                {
                    var objFeldApp = (Feld_ApplikationEnde)this;
                    pr_Offset_Array = objFeldApp.Adresse.ArrayIndex;
                    bytData[14] = Conversions.ToByte(objFeldApp.Adresse.ArrayIndexOffset_Verwenden);
                }
                else if (this is Feld_Aufruf)
                {
                    var objFeldApp = (Feld_Aufruf)this;
                    pr_Offset_Array = objFeldApp.Adresse.ArrayIndex;
                    bytData[14] = Conversions.ToByte(objFeldApp.Adresse.ArrayIndexOffset_Verwenden);
                }
                else if (this is Feld_Tastentransfer)
                {
                    var objField = (Feld_Tastentransfer)this;
                    pr_Offset_Array = objField.Adresse.ArrayIndex;
                    bytData[14] = Conversions.ToByte(objField.Adresse.ArrayIndexOffset_Verwenden);
                }
                else if (this is Feld_Tabelle)
                {
                    var objField = (Feld_Tabelle)this;
                    pr_Offset_Array = objField.Adresse.ArrayIndex;
                    bytData[14] = Conversions.ToByte(objField.Adresse.ArrayIndexOffset_Verwenden);
                }
                else if (this is DBReportPro)
                {
                    // Writes all four slots and five flags but does not assign pr_Offset_Array.
                    // Bytes 13..16 therefore receive whatever value that field held before this
                    // call.
                    var objField = (DBReportPro)this;
                    Array.Copy(BitConverter.GetBytes(objField.MinWertAdresse.ArrayIndex), 0, bytData, checked(i + k), k);
                    Array.Copy(BitConverter.GetBytes(objField.MaxWertAdresse.ArrayIndex), 0, bytData, checked(i + 2 * k), k);
                    Array.Copy(BitConverter.GetBytes(objField.MinGWAdresse.ArrayIndex), 0, bytData, checked(i + 3 * k), k);
                    Array.Copy(BitConverter.GetBytes(objField.MaxGWAdresse.ArrayIndex), 0, bytData, checked(i + 4 * k), k);
                    bytData[14] = Conversions.ToByte(objField.Adresse.ArrayIndexOffset_Verwenden);
                    bytData[13] = Conversions.ToByte(objField.MinWertAdresse.ArrayIndexOffset_Verwenden);
                    bytData[12] = Conversions.ToByte(objField.MaxWertAdresse.ArrayIndexOffset_Verwenden);
                    bytData[11] = Conversions.ToByte(objField.MinGWAdresse.ArrayIndexOffset_Verwenden);
                    bytData[10] = Conversions.ToByte(objField.MaxGWAdresse.ArrayIndexOffset_Verwenden);
                }
                else if (this is Feld_SymbolAnimation)
                {
                    // Uses the full four-slot, five-flag layout.
                    var objField = (Feld_SymbolAnimation)this;
                    pr_Offset_Array = objField.Adresse.ArrayIndex;
                    Array.Copy(BitConverter.GetBytes(objField.MinWertAdresse.ArrayIndex), 0, bytData, checked(i + k), k);
                    Array.Copy(BitConverter.GetBytes(objField.MaxWertAdresse.ArrayIndex), 0, bytData, checked(i + 2 * k), k);
                    Array.Copy(BitConverter.GetBytes(objField.MinGWAdresse.ArrayIndex), 0, bytData, checked(i + 3 * k), k);
                    Array.Copy(BitConverter.GetBytes(objField.MaxGWAdresse.ArrayIndex), 0, bytData, checked(i + 4 * k), k);
                    bytData[14] = Conversions.ToByte(objField.Adresse.ArrayIndexOffset_Verwenden);
                    bytData[13] = Conversions.ToByte(objField.MinWertAdresse.ArrayIndexOffset_Verwenden);
                    bytData[12] = Conversions.ToByte(objField.MaxWertAdresse.ArrayIndexOffset_Verwenden);
                    bytData[11] = Conversions.ToByte(objField.MinGWAdresse.ArrayIndexOffset_Verwenden);
                    bytData[10] = Conversions.ToByte(objField.MaxGWAdresse.ArrayIndexOffset_Verwenden);
                }
                // This copy runs after every branch, so bytes 13 to 16 end up holding
                // pr_Offset_Array. Any flag a branch wrote to byte 13 or 14 is overwritten here.
                Array.Copy(BitConverter.GetBytes(pr_Offset_Array), 0, bytData, 13, 4);
                // Bytes 9 and 10 end up holding the first two bytes of BildOffsetVerwenden's
                // BitConverter encoding. This overwrites the byte-9 flag written earlier and any
                // byte-10 flag from a branch.
                Array.Copy(BitConverter.GetBytes(BildOffsetVerwenden), 0, bytData, 9, 2);
                // Byte 40 starts at 0, so it becomes 1 when grouping is blocked.
                if (pr_FieldGroupableBlocked)
                    bytData[j] = checked((byte)(bytData[j] + 1));
            }
            catch (Exception ex)
            {
                // The full exception text is written to the error log and then shown in a modal
                // message box, so the call blocks until the user closes it.
                GlobalFile.WriteToErrorLog(ex.ToString());
                _ = Interaction.MsgBox(ex.ToString());
            }

            // The caller always gets the 128-byte array, never null, even after an error. Only the
            // log and the message box show that the data may be incomplete.
            return bytData;
        }

        //-------------------------------------------------------------------------
        // alte Feldbeschreibungen
        public void toOldFelddaten_Ende()
        {
        }
    }
}
