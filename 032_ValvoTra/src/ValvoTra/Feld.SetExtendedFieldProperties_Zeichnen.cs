/*
 * Decodes a 128-byte settings block into a field's layout flags, status address and
 * subtype-specific address indexes, and draws a field's image onto a screen bitmap.
 * SetExtendedFieldProperties first fills shared members such as pr_statusAdresse, pr_Offset_Array
 * and BildOffsetVerwenden. A chain of type tests then copies those values and further four-byte
 * indexes into the addresses of whichever subclass this instance is. burnIn stamps either the full
 * field image or only its outline into the image of a FrmBild, then writes that whole image to a
 * BMP file, and for positive numbers also a PNG, in a tmpImg folder of the project. PaintToBitmap
 * does the same full copy into a caller's bitmap without saving anything, and fields with a region
 * are copied through a temporary bitmap and a clip in both methods.
 */
using System;
using System.Diagnostics;
using System.Drawing;
using System.Windows.Forms;
using System.IO;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

namespace ValvoTra
{
	public abstract partial class Feld : PictureBox
	{
		/// <summary>
		/// Reads fixed positions relative to offset: 0 fixed flag, 1 layer, 2 corner rounding, 3
		/// effect, 4 to 6 and 7 to 8 status address parts, 9 to 10 offset flags, 11 and 12 GR and
		/// PV offsets, 13 to 16 array offset, bit 0 of 19 autosize, 20 to 23 status array index, 24
		/// to 39 up to four further subtype indexes, and 40 the group block flag. When ba is null
		/// or shorter than offset+128 nothing is changed and the field keeps its previous values.
		/// </summary>
		public virtual void SetExtendedFieldProperties(ref byte[] ba, int offset)
		{
			// Any exception thrown inside is logged and shown rather than rethrown, and
			// assignments made before it remain, so the field can be left partly decoded.
			try
			{
				// The length check covers the whole 128-byte block, so every index read below, the
				// highest being offset+40, is inside the array; for example, offset 256 needs at
				// least 384 bytes.
				if (ba != null)
				{
					//aktuelles Bytearray vorhanden
					if (ba.Length >= (offset + 128))
					{
						pr_isFixed = (ba[offset] != 0);
						pr_Layer = ((int)ba[offset + 1]);
						pr_RoundCorners = ((int)ba[offset + 2]);
						pr_Effect = (FieldEffect)ba[offset + 3];
						// Masking with unchecked((byte)-1), which is 255, leaves the byte
						// unchanged, so any nonzero value at byte 40 blocks grouping.
						if ((ba[offset + 40] & unchecked((byte)-1)) != 0)
						{
							this.pr_FieldGroupableBlocked = true;
						}
						else
						{
							this.pr_FieldGroupableBlocked = false;
						}
						//neue Adressklasse erzeugen
						byte eA = ba[offset + 4];
						byte eB = ba[offset + 5];
						byte eIndex = ba[offset + 6];
						// The device number spans bytes 7 and 8 and is combined by GlobalFile.B2I.
						// Together with A, B and index from bytes 4 to 6 it forms a new status
						// address object that replaces any earlier one.
						int eGeraet = GlobalFile.B2I(ba[offset + 7], ba[offset + 8]);
                        pr_statusAdresse = new PVADR((int)eA, (int)eB, (int)eIndex, eGeraet, 0);
						// StatusBits is built from the same A and B bytes as the status address,
						// so after a decode both describe the same pair.
						pr_statusBits = new StatusBits(eA, eB);
						//Offsets holen
						byte OffsetHlp = ba[offset + 9];
						// Bytes 9 and 10 are kept in their own variables because the Feld_Dezimal
						// branch reuses them after B2I has combined them into BildOffsetVerwenden.
						byte OffsetHlp2 = ba[offset + 10];
                        BildOffsetVerwenden = GlobalFile.B2I(OffsetHlp,OffsetHlp2);
						pr_Offset_GR = ((int)ba[offset + 11]);
						// Bytes 13 to 16 form pr_Offset_Array, and most subtype branches below
						// copy this value into their main Adresse.ArrayIndex.
						pr_Offset_PV = ((int)ba[offset + 12]);
						//Programmierten Array_Wert holen
						pr_Offset_Array = GlobalFile.B2L(ba[offset + 13],ba[offset + 14],ba[offset + 15],ba[offset + 16]);

						//Autosize holen
						if ((ba[offset + 19] & 1) != 0)
						{
							// Only bit 0 of byte 19 is tested, so the other bits of that byte do
							// not affect autosize.
							pr_Autosize = true;
						}
						else
						{
							pr_Autosize = false;
						}
						//Offsets an Adresse übertragen
						pr_statusAdresse.BildOffset_Verwenden = BildOffsetVerwenden.HighByte();
						// The status address takes BildOffset_Verwenden from HighByte() and
						// ArrayIndexOffset_Verwenden from LowByte() of the combined bytes 9 and
						// 10. Many subtype branches reuse the same LowByte() for their main
						// Adresse.
						pr_statusAdresse.ArrayIndexOffset_Verwenden = BildOffsetVerwenden.LowByte();

						// dummyint fixes the start of the index area at block byte 20. Bytes 20 to
						// 23 become the status ArrayIndex, and each following four-byte group (24
						// to 27, 28 to 31, 32 to 35, 36 to 39) feeds one further address of the
						// subtype.
						int dummyint = 20;
						//ARRAY
						pr_statusAdresse.ArrayIndex = GlobalFile.B2L(ba[offset + dummyint],ba[offset + dummyint + 1],ba[offset + dummyint + 2],ba[offset + dummyint + 3]);

						//enthält das aktuelle Feld noch weitere Adressen?
						if (this is Feld_Dezimal)
						{
							//spezifische Startadressen holen
							Feld_Dezimal f = (Feld_Dezimal)this;

							// The type tests run in order and only the first matching branch
							// executes, so if a listed type derives from one listed earlier, the
							// earlier branch handles it. Feld_Dezimal uses all four extra groups,
							// for the MinWert, MaxWert, MinGW and MaxGW addresses.
							f.Adresse.ArrayIndex = this.pr_Offset_Array;
							f.MinWertAdresse.ArrayIndex = GlobalFile.B2L(ba[offset + dummyint + 4],ba[offset + dummyint + 5],ba[offset + dummyint + 6],ba[offset + dummyint + 7]);
							f.MaxWertAdresse.ArrayIndex = GlobalFile.B2L(ba[offset + dummyint + 8],ba[offset + dummyint + 9],ba[offset + dummyint + 10] ,ba[offset + dummyint + 11]);
							f.MinGWAdresse.ArrayIndex = GlobalFile.B2L(ba[offset + dummyint + 12] ,ba[offset + dummyint + 13] ,ba[offset + dummyint + 14] ,ba[offset + dummyint + 15]);
							f.MaxGWAdresse.ArrayIndex = GlobalFile.B2L(ba[offset + dummyint + 16],ba[offset + dummyint + 17], ba[offset + dummyint + 18], ba[offset + dummyint + 19]);


							//ArrayIndex-Offsets holen
							f.Adresse.ArrayIndexOffset_Verwenden = BildOffsetVerwenden.LowByte();
							// At this point OffsetHlp and OffsetHlp2 still hold bytes 9 and 10.
							// OffsetHlp is then reloaded with byte 15, one of the array offset
							// bytes, and split between the two GW addresses.
							f.MinWertAdresse.ArrayIndexOffset_Verwenden = OffsetHlp.LowByte();
							f.MaxWertAdresse.ArrayIndexOffset_Verwenden = OffsetHlp2.HighByte();
							OffsetHlp = ba[offset + 15];
							f.MinGWAdresse.ArrayIndexOffset_Verwenden = OffsetHlp.HighByte();
							f.MaxGWAdresse.ArrayIndexOffset_Verwenden = OffsetHlp.LowByte();

						}
							//----------------------------
						else if (this is Feld_Menü)
						{

							Feld_Menü f = (Feld_Menü)this;
							// Feld_Menü differs from most branches: its Adresse index comes from
							// bytes 24 to 27 rather than pr_Offset_Array, and bytes 28 to 31
							// become its own Offset_Array.
							f.Adresse.ArrayIndex = GlobalFile.B2L(ba[offset + dummyint + 4],ba[offset + dummyint + 5],ba[offset + dummyint + 6],ba[offset + dummyint + 7]);

							f.Offset_Array = GlobalFile.B2L(ba[offset + dummyint + 8] ,ba[offset + dummyint + 9],ba[offset + dummyint + 10],ba[offset + dummyint + 11]);

							//ArrayIndex-Offsets holen
							OffsetHlp = ba[offset + 15];
							// The only array-index flag set here is HighByte() of byte 15.
							f.Adresse.ArrayIndexOffset_Verwenden = OffsetHlp.HighByte();
						}
							//----------------------------
						else if (this is Feld_MenüSchalter)
						{

							Feld_MenüSchalter f = (Feld_MenüSchalter)this;

							// As with Feld_Menü, the address index comes from bytes 24 to 27, but
							// Offset_Array takes pr_Offset_Array from bytes 13 to 16.
							f.Adresse.ArrayIndex = GlobalFile.B2L(ba[offset + dummyint + 4],ba[offset + dummyint + 5],ba[offset + dummyint + 6],ba[offset + dummyint + 7]);
							f.Offset_Array = this.pr_Offset_Array;

							//ArrayIndex-Offsets holen
							OffsetHlp = ba[offset + 15];
							f.Adresse.ArrayIndexOffset_Verwenden = OffsetHlp.HighByte();
						}
							//----------------------------
						else if (this is Feld_Schalter)
						{

							Feld_Schalter f = (Feld_Schalter)this;

							// Three extra groups are used: 24 to 27 for MinWert, 28 to 31 for
							// MaxWert and 32 to 35 for DarstellungAdresse. Bytes 36 to 39 are not
							// read for this type.
							f.Adresse.ArrayIndex = this.pr_Offset_Array;
							f.MinWertAdresse.ArrayIndex = GlobalFile.B2L(ba[offset + dummyint + 4],ba[offset + dummyint + 5],ba[offset + dummyint + 6],ba[offset + dummyint + 7]);
							f.MaxWertAdresse.ArrayIndex = GlobalFile.B2L(ba[offset + dummyint + 8],ba[offset + dummyint + 9],ba[offset + dummyint + 10],ba[offset + dummyint + 11]);
							f.DarstellungAdresse.ArrayIndex = GlobalFile.B2L(ba[offset + dummyint + 12],ba[offset + dummyint + 13],ba[offset + dummyint + 14],ba[offset + dummyint + 15]);

							//ArrayIndex-Offsets holen
							f.Adresse.ArrayIndexOffset_Verwenden = BildOffsetVerwenden.LowByte();
							// Flags come from byte 23 (offset+dummyint+3) and byte 21
							// (offset+dummyint+1). MaxWert and Darstellung share byte 21, split by
							// HighByte() and LowByte().
							OffsetHlp = ba[offset + dummyint + 3];
							f.MinWertAdresse.ArrayIndexOffset_Verwenden = OffsetHlp.LowByte();
							OffsetHlp = ba[offset + dummyint + 1];
							f.MaxWertAdresse.ArrayIndexOffset_Verwenden = OffsetHlp.HighByte();
							f.DarstellungAdresse.ArrayIndexOffset_Verwenden = OffsetHlp.LowByte();
						}
						else if (this is Feld_AnalogBalken)
						{

							Feld_AnalogBalken f = (Feld_AnalogBalken)this;

							f.Adresse.ArrayIndex = this.pr_Offset_Array;
							// Indexes use the same four groups as Feld_Dezimal, but the flags
							// follow the byte 23 and byte 21 pattern. Byte 23 feeds MinWert and
							// MaxGW through LowByte() and MinGW through HighByte().
							f.MinWertAdresse.ArrayIndex = GlobalFile.B2L(ba[offset + dummyint + 4],ba[offset + dummyint + 5],ba[offset + dummyint + 6],ba[offset + dummyint + 7]);
							f.MaxWertAdresse.ArrayIndex = GlobalFile.B2L(ba[offset + dummyint + 8],ba[offset + dummyint + 9],ba[offset + dummyint + 10],ba[offset + dummyint + 11]);
							f.MinGWAdresse.ArrayIndex = GlobalFile.B2L(ba[offset + dummyint + 12],ba[offset + dummyint + 13],ba[offset + dummyint + 14],ba[offset + dummyint + 15]);
							f.MaxGWAdresse.ArrayIndex = GlobalFile.B2L(ba[offset + dummyint + 16],ba[offset + dummyint + 17],ba[offset + dummyint + 18],ba[offset + dummyint + 19]);

							//ArrayIndex-Offsets holen
							f.Adresse.ArrayIndexOffset_Verwenden = BildOffsetVerwenden.LowByte();
							OffsetHlp = ba[offset + dummyint + 3];
							f.MinWertAdresse.ArrayIndexOffset_Verwenden = OffsetHlp.LowByte();
							OffsetHlp = ba[offset + dummyint + 1];
							f.MaxWertAdresse.ArrayIndexOffset_Verwenden = OffsetHlp.HighByte();
							OffsetHlp = ba[offset + dummyint + 3];
							f.MinGWAdresse.ArrayIndexOffset_Verwenden = OffsetHlp.HighByte();
							f.MaxGWAdresse.ArrayIndexOffset_Verwenden = OffsetHlp.LowByte();
						}
							//---------------------------------------------
						else if (this is Feld_Zeit)
						{

							// Only the main address and the two groups 24 to 31 (MinWert, MaxWert)
							// are set, with flags from LowByte() of byte 23 and HighByte() of byte
							// 21.
							Feld_Zeit f = (Feld_Zeit)this;

							f.Adresse.ArrayIndex = this.pr_Offset_Array;
							f.MinWertAdresse.ArrayIndex = GlobalFile.B2L(ba[offset + dummyint + 4],ba[offset + dummyint + 5],ba[offset + dummyint + 6],ba[offset + dummyint + 7]);
							f.MaxWertAdresse.ArrayIndex = GlobalFile.B2L(ba[offset + dummyint + 8],ba[offset + dummyint + 9],ba[offset + dummyint + 10],ba[offset + dummyint + 11]);

							//ArrayIndex-Offsets holen
							f.Adresse.ArrayIndexOffset_Verwenden = BildOffsetVerwenden.LowByte();
							OffsetHlp = ba[offset + dummyint + 3];
							f.MinWertAdresse.ArrayIndexOffset_Verwenden = OffsetHlp.LowByte();
							OffsetHlp = ba[offset + dummyint + 1];
							f.MaxWertAdresse.ArrayIndexOffset_Verwenden = OffsetHlp.HighByte();
						}
							//---------------------------------------------
						else if (this is Feld_Datum)
						{

							// Decoded exactly like Feld_Zeit.
							Feld_Datum f = (Feld_Datum)this;

							f.Adresse.ArrayIndex = this.pr_Offset_Array;
							f.MinWertAdresse.ArrayIndex = GlobalFile.B2L(ba[offset + dummyint + 4],ba[offset + dummyint + 5],ba[offset + dummyint + 6],ba[offset + dummyint + 7]);
							f.MaxWertAdresse.ArrayIndex = GlobalFile.B2L(ba[offset + dummyint + 8],ba[offset + dummyint + 9],ba[offset + dummyint + 10],ba[offset + dummyint + 11]);

							//ArrayIndex-Offsets holen
							f.Adresse.ArrayIndexOffset_Verwenden = BildOffsetVerwenden.LowByte();
							OffsetHlp = ba[offset + dummyint + 3];
							f.MinWertAdresse.ArrayIndexOffset_Verwenden = OffsetHlp.LowByte();
							OffsetHlp = ba[offset + dummyint + 1];
							f.MaxWertAdresse.ArrayIndexOffset_Verwenden = OffsetHlp.HighByte();
						}
							//---------------------------------------------
						else if (this is Feld_LinienDiagramm)
						{

							Feld_LinienDiagramm f = (Feld_LinienDiagramm)this;

							f.Adresse.ArrayIndex = this.pr_Offset_Array;
							f.MinWertAdresse.ArrayIndex = GlobalFile.B2L(ba[offset + dummyint + 4],ba[offset + dummyint + 5],ba[offset + dummyint + 6],ba[offset + dummyint + 7]);
							f.MaxWertAdresse.ArrayIndex = GlobalFile.B2L(ba[offset + dummyint + 8],ba[offset + dummyint + 9],ba[offset + dummyint + 10],ba[offset + dummyint + 11]);
							// The third group, bytes 32 to 35, gives AnzahlMesswerte its index,
							// and its flag is LowByte() of byte 21, shared with MaxWert's
							// HighByte().
							f.AnzahlMesswerte.ArrayIndex = GlobalFile.B2L(ba[offset + dummyint + 12],ba[offset + dummyint + 13],ba[offset + dummyint + 14],ba[offset + dummyint + 15]);

							//ArrayIndex-Offsets holen
							f.Adresse.ArrayIndexOffset_Verwenden = BildOffsetVerwenden.LowByte();
							OffsetHlp = ba[offset + dummyint + 3];
							f.MinWertAdresse.ArrayIndexOffset_Verwenden = OffsetHlp.LowByte();
							OffsetHlp = ba[offset + dummyint + 1];
							f.MaxWertAdresse.ArrayIndexOffset_Verwenden = OffsetHlp.HighByte();
							f.AnzahlMesswerte.ArrayIndexOffset_Verwenden = OffsetHlp.LowByte();

							// Unlike every other branch, the four BildOffset flags here are read
							// from this field's own indexer at positions 0 to 3, not from the
							// block.
							f.Adresse.BildOffset_Verwenden = this[0];
							f.MinWertAdresse.BildOffset_Verwenden = this[1];
							f.MaxWertAdresse.BildOffset_Verwenden = this[2];
							f.AnzahlMesswerte.BildOffset_Verwenden = this[3];

						}
						else if (this is Feld_LinienAnimation)
						{

							Feld_LinienAnimation f = (Feld_LinienAnimation)this;

							// Only the main address is set, taking pr_Offset_Array and LowByte()
							// of byte 23. The same pattern is used later for Feld_Tabelle,
							// Feld_Tastentransfer, the report, end, call, statistic, timeline,
							// chart, Protokollblock and ASCII types.
							f.Adresse.ArrayIndex = this.pr_Offset_Array;
							//ArrayIndex-Offsets holen
							OffsetHlp = ba[offset + dummyint + 3];
							f.Adresse.ArrayIndexOffset_Verwenden = OffsetHlp.LowByte();
						}
							//---------------------------------------------
						else if (this is Feld_BitSchalter)
						{

							Feld_BitSchalter f = (Feld_BitSchalter)this;

							f.Adresse.ArrayIndex = this.pr_Offset_Array;
							// Decoded exactly like Feld_Zeit.
							f.MinWertAdresse.ArrayIndex = GlobalFile.B2L(ba[offset + dummyint + 4],ba[offset + dummyint + 5],ba[offset + dummyint + 6],ba[offset + dummyint + 7]);
							f.MaxWertAdresse.ArrayIndex = GlobalFile.B2L(ba[offset + dummyint + 8],ba[offset + dummyint + 9],ba[offset + dummyint + 10],ba[offset + dummyint + 11]);

							//ArrayIndex-Offsets holen
							f.Adresse.ArrayIndexOffset_Verwenden = BildOffsetVerwenden.LowByte();
							OffsetHlp = ba[offset + dummyint + 3];
							f.MinWertAdresse.ArrayIndexOffset_Verwenden = OffsetHlp.LowByte();
							OffsetHlp = ba[offset + dummyint + 1];
							f.MaxWertAdresse.ArrayIndexOffset_Verwenden = OffsetHlp.HighByte();
						}
							//---------------------------------------------
						else if (this is Feld_Taster)
						{

							Feld_Taster f = (Feld_Taster)this;

							f.Adresse.ArrayIndex = this.pr_Offset_Array;
							// The second group, bytes 28 to 31, goes to DarstellungAdresse instead
							// of MaxWert, and its flag is LowByte() of byte 21.
							f.MinWertAdresse.ArrayIndex = GlobalFile.B2L(ba[offset + dummyint + 4],ba[offset + dummyint + 5],ba[offset + dummyint + 6],ba[offset + dummyint + 7]);
							f.DarstellungAdresse.ArrayIndex = GlobalFile.B2L(ba[offset + dummyint + 8],ba[offset + dummyint + 9],ba[offset + dummyint + 10],ba[offset + dummyint + 11]);

							//ArrayIndex-Offsets holen
							f.Adresse.ArrayIndexOffset_Verwenden = BildOffsetVerwenden.LowByte();
							OffsetHlp = ba[offset + dummyint + 3];
							f.MinWertAdresse.ArrayIndexOffset_Verwenden = OffsetHlp.LowByte();
							OffsetHlp = ba[offset + dummyint + 1];
							f.DarstellungAdresse.ArrayIndexOffset_Verwenden = OffsetHlp.LowByte();
						}
							//---------------------------------------------
						else if (this is Feld_FormFarbSchalter)
						{

							Feld_FormFarbSchalter f = (Feld_FormFarbSchalter)this;

							// Decoded exactly like Feld_Zeit.
							f.Adresse.ArrayIndex = this.pr_Offset_Array;
							f.MinWertAdresse.ArrayIndex = GlobalFile.B2L(ba[offset + dummyint + 4],ba[offset + dummyint + 5],ba[offset + dummyint + 6],ba[offset + dummyint + 7]);
							f.MaxWertAdresse.ArrayIndex = GlobalFile.B2L(ba[offset + dummyint + 8],ba[offset + dummyint + 9],ba[offset + dummyint + 10],ba[offset + dummyint + 11]);

							//ArrayIndex-Offsets holen
							f.Adresse.ArrayIndexOffset_Verwenden = BildOffsetVerwenden.LowByte();
							OffsetHlp = ba[offset + dummyint + 3];
							f.MinWertAdresse.ArrayIndexOffset_Verwenden = OffsetHlp.LowByte();
							OffsetHlp = ba[offset + dummyint + 1];
							f.MaxWertAdresse.ArrayIndexOffset_Verwenden = OffsetHlp.HighByte();
						}
							//---------------------------------------------
						else if (this is Feld_KreisZeiger)
						{

							Feld_KreisZeiger f = (Feld_KreisZeiger)this;

							// Decoded exactly like Feld_Zeit.
							f.Adresse.ArrayIndex = this.pr_Offset_Array;
							f.MinWertAdresse.ArrayIndex = GlobalFile.B2L(ba[offset + dummyint + 4],ba[offset + dummyint + 5],ba[offset + dummyint + 6],ba[offset + dummyint + 7]);
							f.MaxWertAdresse.ArrayIndex = GlobalFile.B2L(ba[offset + dummyint + 8],ba[offset + dummyint + 9],ba[offset + dummyint + 10],ba[offset + dummyint + 11]);

							//ArrayIndex-Offsets holen
							f.Adresse.ArrayIndexOffset_Verwenden = BildOffsetVerwenden.LowByte();
							OffsetHlp = ba[offset + dummyint + 3];
							f.MinWertAdresse.ArrayIndexOffset_Verwenden = OffsetHlp.LowByte();
							OffsetHlp = ba[offset + dummyint + 1];
							f.MaxWertAdresse.ArrayIndexOffset_Verwenden = OffsetHlp.HighByte();
						}
							//------------------------------------
						else if (this is Feld_MeldeText)
						{
							//spezifische Startadressen holen
							Feld_MeldeText f = (Feld_MeldeText)this;
							// Indexes and flags follow the same layout as Feld_AnalogBalken.
							f.Adresse.ArrayIndex = this.pr_Offset_Array;
							f.MinWertAdresse.ArrayIndex = GlobalFile.B2L(ba[offset + dummyint + 4],ba[offset + dummyint + 5],ba[offset + dummyint + 6] , ba[offset + dummyint + 7]);
							f.MaxWertAdresse.ArrayIndex = GlobalFile.B2L(ba[offset + dummyint + 8],ba[offset + dummyint + 9],ba[offset + dummyint + 10],ba[offset + dummyint + 11]);
							f.MinGWAdresse.ArrayIndex = GlobalFile.B2L(ba[offset + dummyint + 12],ba[offset + dummyint + 13],ba[offset + dummyint + 14],ba[offset + dummyint + 15]);
							f.MaxGWAdresse.ArrayIndex = GlobalFile.B2L(ba[offset + dummyint + 16],ba[offset + dummyint + 17],ba[offset + dummyint + 18], ba[offset + dummyint + 19]);
							//ArrayIndex-Offsets holen
							f.Adresse.ArrayIndexOffset_Verwenden = BildOffsetVerwenden.LowByte();
							OffsetHlp = ba[offset + dummyint + 3];
							f.MinWertAdresse.ArrayIndexOffset_Verwenden = OffsetHlp.LowByte();
							OffsetHlp = ba[offset + dummyint + 1];
							f.MaxWertAdresse.ArrayIndexOffset_Verwenden = OffsetHlp.HighByte();
							OffsetHlp = ba[offset + dummyint + 3];
							f.MinGWAdresse.ArrayIndexOffset_Verwenden = OffsetHlp.HighByte();
							f.MaxGWAdresse.ArrayIndexOffset_Verwenden = OffsetHlp.LowByte();

						}
							//------------------------------------
						else if (this is Feld_SymbolAnimation)
						{
							//spezifische Startadressen holen
							Feld_SymbolAnimation f = (Feld_SymbolAnimation)this;
							// Indexes and flags follow the same layout as Feld_AnalogBalken.
							f.Adresse.ArrayIndex = this.pr_Offset_Array;
							f.MinWertAdresse.ArrayIndex = GlobalFile.B2L(ba[offset + dummyint + 4],ba[offset + dummyint + 5],ba[offset + dummyint + 6],ba[offset + dummyint + 7]);
							f.MaxWertAdresse.ArrayIndex = GlobalFile.B2L(ba[offset + dummyint + 8],ba[offset + dummyint + 9],ba[offset + dummyint + 10],ba[offset + dummyint + 11]);
							f.MinGWAdresse.ArrayIndex = GlobalFile.B2L(ba[offset + dummyint + 12],ba[offset + dummyint + 13],ba[offset + dummyint + 14],ba[offset + dummyint + 15]);
							f.MaxGWAdresse.ArrayIndex = GlobalFile.B2L(ba[offset + dummyint + 16],ba[offset + dummyint + 17],ba[offset + dummyint + 18], ba[offset + dummyint + 19]);
							//ArrayIndex-Offsets holen
							f.Adresse.ArrayIndexOffset_Verwenden = BildOffsetVerwenden.LowByte();
							OffsetHlp = ba[offset + dummyint + 3];
							f.MinWertAdresse.ArrayIndexOffset_Verwenden = OffsetHlp.LowByte();
							OffsetHlp = ba[offset + dummyint + 1];
							f.MaxWertAdresse.ArrayIndexOffset_Verwenden = OffsetHlp.HighByte();
							OffsetHlp = ba[offset + dummyint + 3];
							f.MinGWAdresse.ArrayIndexOffset_Verwenden = OffsetHlp.HighByte();
							f.MaxGWAdresse.ArrayIndexOffset_Verwenden = OffsetHlp.LowByte();

						}
							//------------------------------------
						else if (this is Feld_Tabelle)
						{

							Feld_Tabelle f = (Feld_Tabelle)this;

							f.Adresse.ArrayIndex = this.pr_Offset_Array;

							//ArrayIndex-Offsets holen
							OffsetHlp = ba[offset + dummyint + 3];
							f.Adresse.ArrayIndexOffset_Verwenden = OffsetHlp.LowByte();
						}
							//---------------------------------------------
						else if (this is Feld_Tastentransfer)
						{

							Feld_Tastentransfer f = (Feld_Tastentransfer)this;

							f.Adresse.ArrayIndex = this.pr_Offset_Array;

							//ArrayIndex-Offsets holen
							OffsetHlp = ba[offset + dummyint + 3];
							f.Adresse.ArrayIndexOffset_Verwenden = OffsetHlp.LowByte();
						}
							//------------------------------------
						else if (this is Feld_TextReport)
						{

							Feld_TextReport f = (Feld_TextReport)this;

							f.Adresse.ArrayIndex = this.pr_Offset_Array;

							//ArrayIndex-Offsets holen
							OffsetHlp = ba[offset + dummyint + 3];
							f.Adresse.ArrayIndexOffset_Verwenden = OffsetHlp.LowByte();
						}
							//------------------------------------
						else if (this is Feld_DBReport)
						{

							Feld_DBReport f = (Feld_DBReport)this;

							f.Adresse.ArrayIndex = this.pr_Offset_Array;

							//ArrayIndex-Offsets holen
							OffsetHlp = ba[offset + dummyint + 3];
							f.Adresse.ArrayIndexOffset_Verwenden = OffsetHlp.LowByte();
						}
							//------------------------------------
						else if (this is Feld_ApplikationEnde)
						{
							Feld_ApplikationEnde f = (Feld_ApplikationEnde)this;

							f.Adresse.ArrayIndex = this.pr_Offset_Array;

							//ArrayIndex-Offsets holen
							OffsetHlp = ba[offset + dummyint + 3];
							f.Adresse.ArrayIndexOffset_Verwenden = OffsetHlp.LowByte();
						}
							//------------------------------------
						else if (this is Feld_Aufruf)
						{

							Feld_Aufruf f = (Feld_Aufruf)this;

							f.Adresse.ArrayIndex = this.pr_Offset_Array;

							//ArrayIndex-Offsets holen
							OffsetHlp = ba[offset + dummyint + 3];
							f.Adresse.ArrayIndexOffset_Verwenden = OffsetHlp.LowByte();
						}
							//------------------------------------
						else if (this is Feld_MeldeStatistik)
						{
							Feld_MeldeStatistik f = (Feld_MeldeStatistik)this;

							f.Adresse.ArrayIndex = this.pr_Offset_Array;

							//ArrayIndex-Offsets holen
							OffsetHlp = ba[offset + dummyint + 3];
							f.Adresse.ArrayIndexOffset_Verwenden = OffsetHlp.LowByte();
						}
							//------------------------------------
						else if (this is Feld_TimeLine)
						{
							Feld_TimeLine f = (Feld_TimeLine)this;

							f.Adresse.ArrayIndex = this.pr_Offset_Array;

							//ArrayIndex-Offsets holen
							OffsetHlp = ba[offset + dummyint + 3];
							f.Adresse.ArrayIndexOffset_Verwenden = OffsetHlp.LowByte();
						}
							//------------------------------------
						else if (this is Feld_Chart)
						{

							Feld_Chart f = (Feld_Chart)this;

							f.Adresse.ArrayIndex = this.pr_Offset_Array;

							//ArrayIndex-Offsets holen
							OffsetHlp = ba[offset + dummyint + 3];
							f.Adresse.ArrayIndexOffset_Verwenden = OffsetHlp.LowByte();
						}
							//------------------------------------
						else if (this is Skala)
						{

							Skala f = (Skala)this;

							// Indexes and flags follow the same layout as Feld_AnalogBalken.
							f.Adresse.ArrayIndex = this.pr_Offset_Array;
							f.MinWertAdresse.ArrayIndex = GlobalFile.B2L(ba[offset + dummyint + 4],ba[offset + dummyint + 5],ba[offset + dummyint + 6],ba[offset + dummyint + 7]);
							f.MaxWertAdresse.ArrayIndex = GlobalFile.B2L(ba[offset + dummyint + 8],ba[offset + dummyint + 9],ba[offset + dummyint + 10],ba[offset + dummyint + 11]);
							f.MinGWAdresse.ArrayIndex = GlobalFile.B2L(ba[offset + dummyint + 12],ba[offset + dummyint + 13],ba[offset + dummyint + 14],ba[offset + dummyint + 15]);
							f.MaxGWAdresse.ArrayIndex = GlobalFile.B2L(ba[offset + dummyint + 16],ba[offset + dummyint + 17],ba[offset + dummyint + 18],ba[offset + dummyint + 19]);

							//ArrayIndex-Offsets holen
							f.Adresse.ArrayIndexOffset_Verwenden = BildOffsetVerwenden.LowByte();
							OffsetHlp = ba[offset + dummyint + 3];
							f.MinWertAdresse.ArrayIndexOffset_Verwenden = OffsetHlp.LowByte();
							OffsetHlp = ba[offset + dummyint + 1];
							f.MaxWertAdresse.ArrayIndexOffset_Verwenden = OffsetHlp.HighByte();
							OffsetHlp = ba[offset + dummyint + 3];
							f.MinGWAdresse.ArrayIndexOffset_Verwenden = OffsetHlp.HighByte();
							f.MaxGWAdresse.ArrayIndexOffset_Verwenden = OffsetHlp.LowByte();
						}
							//------------------------------------
						else if (this is Feld_Protokollblock)
						{

							Feld_Protokollblock f = (Feld_Protokollblock)this;

							f.Adresse.ArrayIndex = this.pr_Offset_Array;

							//ArrayIndex-Offsets holen
							OffsetHlp = ba[offset + dummyint + 3];
							f.Adresse.ArrayIndexOffset_Verwenden = OffsetHlp.LowByte();
						}
							//------------------------------------
						else if (this is DBReportPro)
						{

							DBReportPro f = (DBReportPro)this;

							// All four extra indexes are set as for Feld_Dezimal, but no
							// array-index flags are assigned, so those keep whatever the address
							// objects already held.
							f.Adresse.ArrayIndex = this.pr_Offset_Array;
							f.MinWertAdresse.ArrayIndex = GlobalFile.B2L(ba[offset + dummyint + 4],ba[offset + dummyint + 5],ba[offset + dummyint + 6],ba[offset + dummyint + 7]);
							f.MaxWertAdresse.ArrayIndex = GlobalFile.B2L(ba[offset + dummyint + 8],ba[offset + dummyint + 9],ba[offset + dummyint + 10],ba[offset + dummyint + 11]);
							f.MinGWAdresse.ArrayIndex = GlobalFile.B2L(ba[offset + dummyint + 12],ba[offset + dummyint + 13],ba[offset + dummyint + 14],ba[offset + dummyint + 15]);
							f.MaxGWAdresse.ArrayIndex = GlobalFile.B2L(ba[offset + dummyint + 16],ba[offset + dummyint + 17],ba[offset + dummyint + 18],ba[offset + dummyint + 19]);
						}
						//------------------------------------
						else if (this is DBDataProvider)
						{
						}
							//------------------------------------
						else if (this is Feld_RezeptLaden)
						{
						}
							//------------------------------------
						else if (this is Feld_RezeptSpeichern)
						{
						}
							//------------------------------------
						else if (this is Feld_RezeptLöschen)
						{
						}
							//-------------------------------------------
						else if (this is Feld_ASCII)
						{
							// This test is reached only if no earlier type matched. The
							// DBDataProvider, Feld_RezeptLaden, Feld_RezeptSpeichern and
							// Feld_RezeptLöschen branches match without setting any address, so
							// those types end the chain before it.
							Feld_ASCII f = (Feld_ASCII)this;

							f.Adresse.ArrayIndex = this.pr_Offset_Array;

							//ArrayIndex-Offsets holen
							OffsetHlp = ba[offset + dummyint + 3];
							f.Adresse.ArrayIndexOffset_Verwenden = OffsetHlp.LowByte();
						}
					}
				}
			}
			catch (Exception ex)
			{
				// The error is written to the log before the modal message box, so the log entry
				// exists even while the dialog is still open.
				GlobalFile.WriteToErrorLog(ex.ToString());
                Interaction.MsgBox(ex.ToString(), MsgBoxStyle.OkOnly, null);
			}
		}

		//------------------------------------------------
		//---------------
		public void burnIn(ref FrmBild pic, bool full)
		{
			// GetRegion selects the path. When it is null the field is treated as rectangular;
			// otherwise the region clips the full copy, or the outline mode draws a rounded
			// rectangle instead. Afterwards the whole screen image is saved to disk in every case.
			try
			{
				//---------------------------------------
				//erzeugt eine ABBILD des Feldes auf dem Bild (muss dann beim StartRelease aber überarbeitet werden !
				System.Drawing.Region r = this.GetRegion();

				//---------------------------------
				if (r == null)
				{
					//wenn rechteckig (nach dem messen :-)
					//Das Abbild wird in BITMAP erzeugt und das Bitmap wird in die Zeichenfläche der PictureBox des Bildes reinkopiert
					//da die Reinkopiererei mit bitblt (also nativ GDI) ist, sieht das sauber aus
					if (full)
					{
						// Selection marking and the fixed state are switched off around the
						// capture so their decorations do not appear in the stamped image. Each is
						// restored only if it had been on.
						bool saveSelected = false;
						bool saveFixed = false;
						//es wird das BITMAP-Abbild des Feldes in die Bitmapzeichenfläche kopiert
						//grundsätzlich soll es ohne die Markierung und die Form-Schalter gemacht werden.
                        if (isMarkiert)
                        {
                            saveSelected = true;
                            isMarkiert = false;
                        }
                        if (isFixed)
                        {
                            saveFixed = true;
                            isFixed = false;
                        }
                        // DrawToBitmap renders straight into the screen image at the field's
                        // bounds, so pic.MyPicture.Image must be a Bitmap or the cast throws. No
                        // repaint of the picture box is requested in this branch.
                        this.DrawToBitmap((Bitmap)pic.MyPicture.Image, Rectangle.FromLTRB(Left, Top, Left + Width, Top + Height));
                        if (saveSelected)
                        {
                            isMarkiert = true;
                        }
                        if (saveFixed)
                        {
                            isFixed = true;
                        }
					}
					else
					{
						System.Drawing.Graphics g2;

						g2 = System.Drawing.Graphics.FromImage(pic.MyPicture.Image);

                        System.Drawing.Pen p = new System.Drawing.Pen(Color.Black, 1.0f);

						// Width-1 and Height-1 keep the 1-pixel pen inside the field: a 100 by 40
						// field at Left 10 gets an outline covering x 10 to 109 and Top to Top+39.
						g2.DrawRectangle(p, Left, Top, Width - 1, Height - 1);
						p.Dispose();
						g2.Dispose();
                        p = null;
						g2 = null;
					}
				}
				else
				{
					//das ABBILD des Feldes wird auf die Bildgrafikfläche übertragen
					if (full)
					{
						System.Drawing.Graphics g;
						g = System.Drawing.Graphics.FromImage(pic.MyPicture.Image);
						bool saveSelected = false;
						bool saveFixed = false;
						//grundsätzlich soll es ohne die Markierung und die Form-Schalter gemacht werden.
                        if(isMarkiert)
                        {
                            saveSelected = true;
                            isMarkiert = false;
                        }
                        if (isFixed)
                        {
                            saveFixed = true;
                            isFixed = false;
                        }
						//das Abbild wird in BITMAP erzeugt und das Bitmap wird in die Zeichenfläche der PictureBox des Bildes reinkopiert
						//da die Reinkopiererei mit bitblt (also nativ GDI) ist, sieht das sauber aus
						//es wird das BITMAP-Abbild des Feldes in die Bitmapzeichenfläche kopiert
						Bitmap pic2 = new Bitmap(Width, Height);
						// The field is rendered at its own size into a temporary bitmap at 0,0, so
						// the region, which is in the field's coordinates, can be applied to it
						// unchanged.
						Rectangle q = new Rectangle(0, 0, Width, Height);
                        this.DrawToBitmap(pic2, q);
                        if (saveSelected)
                        {
                            isMarkiert = true;
                        }
                        if (saveFixed)
                        {
                            isFixed = true;
                        }
						//Kordinaten des Kopierbereichs werden hier auf dem TMP-Quellbitmap ermittelt


						g.TranslateTransform(Left, Top);
						// The clip is set after translating to Left, Top, so the region lands on
						// the field's position in the screen image. Only pixels inside it are
						// copied, leaving the background outside shaped edges untouched.
						g.SetClip(r, System.Drawing.Drawing2D.CombineMode.Replace);
						g.DrawImage(pic2, 0, 0);
						g.ResetTransform();
						g.ResetClip();
						pic2.Dispose();
						pic2 = null;
						g.Dispose();
						g = null;
                        q = new Rectangle(Left, Top, Width, Height);
                        // Only this branch invalidates the field's rectangle on the picture box so
                        // the new pixels are repainted. The other branches change the image
                        // without requesting a repaint.
                        pic.MyPicture.Invalidate(q, false);
					}
					else
					{
						//selbst Polygon zeichnen
						//bei runden Ecken 1. Eckenradius bestimmen (größte zu klein bei diesen 3D Effekten)
						int r1 = 0;

						// The corner radius starts from the shorter side of the field and is then
						// capped according to the RoundCorners level.
						if (Height > Width)
						{
							r1 = Width;
						}
						else
						{
							r1 = Height;
						}

						// Example: a 200 by 40 field with level 2 starts at 40, which is over 32,
						// so r1 becomes 16 and each arc spans a 32 by 32 box. A 200 by 20 field
						// gets 10, which makes the short ends half circles. Level 4 and any
						// unlisted value simply halve the shorter side.
						switch (RoundCorners)
						{
							case 1:
								if (r1 > 16)
								{
									r1 = 8;
								}
								else
								{
									r1 = r1 / 2;
								}
								break;
							case 2:
								if (r1 > 32)
								{
									r1 = 16;
								}
								else
								{
									r1 = r1 / 2;
								}
								break;
							case 3:
								if (r1 > 60)
								{
									r1 = 30;
								}
								else
								{
									r1 = r1 / 2;
								}
								break;
							case 4:
								r1 = r1 / 2;
								break;
							default:
								r1 = r1 / 2;
								break;
						}

						int x = Left;
						int y = Top;
						// These are one less than the size for the same reason as the rectangular
						// outline, so the path stays inside the field's pixels.
						int w = Width - 1;
						int h = Height - 1;

						System.Drawing.Drawing2D.GraphicsPath gp = new System.Drawing.Drawing2D.GraphicsPath();
						System.Drawing.Drawing2D.GraphicsPath gpHelper = gp;
						// The arcs run clockwise from the top-right corner, with start angles 270,
						// 0, 90 and 180 and each sweeping 90 degrees. The path joins consecutive
						// arcs with straight edges, and CloseFigure adds the final left edge back
						// to the first arc.
						gpHelper.AddArc(x + w - (r1 * 2), y, r1 * 2, r1 * 2, 270, 90);
						gpHelper.AddArc(x + w - (r1 * 2), y + h - (r1 * 2), r1 * 2, r1 * 2, 0, 90);
						gpHelper.AddArc(x, y + h - (r1 * 2), r1 * 2, r1 * 2, 90, 90);
						gpHelper.AddArc(x, y, (r1 * 2), (r1 * 2), 180, 90);
						gpHelper.CloseFigure();
                        gpHelper = null;

						System.Drawing.Graphics g3 = System.Drawing.Graphics.FromImage(pic.MyPicture.Image);

						g3.DrawPath(Pens.Black, gp);

						gp.Dispose();
						gp = null;
						g3.Dispose();
						g3 = null;

					}
				}

				//---------------
				if (r != null)
				{
					// The region from GetRegion is disposed here once drawing is done, whichever
					// branch ran.
					r.Dispose();
					r = null;
				}

				//als Physikalische Datei speichern
				string nbmp = "";

                string npng = "";


                // The tmpImg folder under the project path is created on first use, and the file
                // is written even when only an outline was drawn.
                if (!Directory.Exists(Path.Combine(GlobalFile.glbProject.Path, "tmpImg")))
                {
                    Directory.CreateDirectory(Path.Combine(GlobalFile.glbProject.Path, "tmpImg"));
                }

                // Positive numbers below 1000 are zero-padded to three digits, so Nr 7 gives
                // BILD_007.bmp and BILD_007.png. From 1000 on the number is used as it is, for
                // example BILD_1234.
                if (pic.Nr > 0)
                {
                    if (pic.Nr < 1000)
                    {
                        nbmp = Path.Combine(GlobalFile.glbProject.Path, "tmpImg/BILD_" + Strings.Format(pic.Nr, "000") + ".bmp");
                        npng = Path.Combine(GlobalFile.glbProject.Path, "tmpImg/BILD_" + Strings.Format(pic.Nr, "000") + ".png");
                    }
                    else
                    {

                        nbmp = Path.Combine(GlobalFile.glbProject.Path, "tmpImg/BILD_" + pic.Nr + ".bmp");
                        npng = Path.Combine(GlobalFile.glbProject.Path, "tmpImg/BILD_" + pic.Nr + ".png");
                    }
                }
                else
                {
                    // Zero or negative numbers use the Cntr_ prefix with the sign removed, so Nr
                    // -5 gives Cntr_005.bmp. npng stays empty for them, so no PNG is written.
                    nbmp = Path.Combine(GlobalFile.glbProject.Path, "tmpImg/Cntr_" + Strings.Format(pic.Nr * -1, "000") + ".bmp");
                }
				// The BMP path is stored in Tag before saving, so Tag holds the path even if the
				// save then fails.
				pic.Tag = nbmp;
				// The whole screen image is saved, not only this field, so each call rewrites the
				// file with everything drawn onto the image so far.
				pic.MyPicture.Image.Save(nbmp, System.Drawing.Imaging.ImageFormat.Bmp);
                if (npng != string.Empty)
                {
                    pic.MyPicture.Image.Save(npng, System.Drawing.Imaging.ImageFormat.Png);
                }
			}
			catch (Exception ex)
			{
				GlobalFile.WriteToErrorLog(ex.ToString());
                Interaction.MsgBox(ex.ToString(), MsgBoxStyle.OkOnly, null);
			}
		}
		//-----------------
		public void PaintToBitmap(ref Bitmap bmp)
		{
			// Copies the field's current rendering into bmp at its Left and Top position without
			// switching off marking or the fixed state, so any decoration visible at that moment
			// is included. Unlike burnIn it tests the control's Region property instead of
			// GetRegion, and it saves nothing.
			try
			{
				//es wird das Abbild des Feldes ins Bmp kopiert
				//wird bei den Startfenstern verwendet, zupaß wäre auch ein zwischenergebnis kurz vorm Release, danach
				//greift die Interaktivität (z.B. buttons schwarz bei messen, wahr bei runtime)
				
				if (this.Region != null) {

                    // A field with a region is rendered at its own size into a temporary bitmap
                    // first, so the clip below can restrict what reaches bmp.
                    Bitmap pic2 = new Bitmap(Width, Height);
                    Rectangle q = new Rectangle(0, 0, Width, Height);
                    DrawToBitmap(pic2, q);
					//Kordinaten des Kopierbereichs werden hier auf dem TMP-Quellbitmap ermittelt


                    System.Drawing.Graphics g = Graphics.FromImage(bmp);

					g.TranslateTransform(Left, Top);
                    // Region is in the field's own coordinates. Setting it after
                    // TranslateTransform moves it to the field's position in bmp, so only pixels
                    // inside the shape are drawn.
                    g.SetClip(Region, System.Drawing.Drawing2D.CombineMode.Replace);
					g.DrawImage(pic2, 0, 0);
					g.ResetTransform();
					g.ResetClip();

					g.Dispose();
					g = null;

                    pic2.Dispose();
                    pic2 = null;
				}
				else
				{
                    // Without a region, a debug trace names the field type and the whole bounding
                    // rectangle is drawn straight into bmp, corners included.
                    System.Diagnostics.Debug.WriteLine(this.GetType().Name + ": ABBILD WIRD AUF SCHLECHTEM weg gemacht");

                    DrawToBitmap(bmp, System.Drawing.Rectangle.FromLTRB(Left, Top, Left + Width, Top + Height));
				}
            }
			catch (Exception ex)
			{
				// As in the other methods, the error is logged first and then shown, and the
				// caller's bitmap keeps whatever was drawn before the failure.
				GlobalFile.WriteToErrorLog(ex.ToString());
                Interaction.MsgBox(ex.ToString(), MsgBoxStyle.OkOnly, null);
			}
		}
	}
}
