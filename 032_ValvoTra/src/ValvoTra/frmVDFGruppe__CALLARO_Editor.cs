/*
 * Turns text dropped on the Gruppe_Einzel grid into variable entries of the group selected in
 * dgvGroups. Text starting with VDF_INSERT is cut into lines and semicolon fields. Each line's ID
 * picks a branch that fills grid cells, the VDF_Backup record for that group and row, or both, and
 * then moves a Line cursor, shared by all lines, past the rows it used. Any other text is read as
 * "value|type" for the single row under the drop point. GlobalFile.VarWiz_CreateGlobalnames is off
 * for the drop and restored at both return points, and CommonBitPrefix names a row from the bit
 * names stored in it.
 */
using System.Windows.Forms;
using Microsoft.VisualBasic;
using System.Collections;
using System;
using System.Drawing;
using System.Runtime.CompilerServices;
using Microsoft.VisualBasic.CompilerServices;
namespace ValvoTra
{
	public partial class frmVDFGruppe : Form
	{

		/// <summary>
		/// Rows are addressed as Line within the group VDFRowIndex, and the code treats 0 to 255 as
		/// the valid row range, as the 255 and 256 checks in several cases show. Most single steps
		/// sit in their own try block. One bad field then only skips that step, and the rest of the
		/// line is still applied.
		/// </summary>
		private void Gruppe_Einzel_DragDrop(object sender, DragEventArgs e)
		{
			bool OldVarWiz;
			bool OldMultiPVEnabled;
			int i;
			int Index;
			int PVOffset;
			string[] TempSpl;
			string[] Source;
			string ID;
			int x;
			int tempDatenBereich;
			int tempIntervall;
			int AnzahlSeg = 0;
			int StringSegSize = 0;
			int adr = 0;
			int Index2 = 0;
			int tmpVarTyp;
			OldMultiPVEnabled = MultiPVEnabled;
			// Captured before the flag is cleared so that both exits can write the caller's value
			// back. One is the early return when the bit search runs past row 255, the other is
			// the last statement of the handler.
			OldVarWiz = GlobalFile.VarWiz_CreateGlobalnames;
			// Collects one text line per dropped item that was rejected as a duplicate. It is
			// shown in a single message box after all lines are processed, so a long drop produces
			// one warning instead of one per item.
			string DrooDingsList = "";
			GlobalFile.VarWiz_CreateGlobalnames = false;
			string InsertText = "";
			// The drop payload is read as text with conversion allowed. For a VDF_INSERT drop this
			// is the whole multi-line block, otherwise a single "value|type" or
			// "value|STRING|length" string.
			InsertText = Conversions.ToString(e.Data.GetData(DataFormats.Text, true));
			// The text payload is overwritten with an empty string right after it is read, so any
			// later read of the same data object during this drag gets "" instead of the block.
			e.Data.SetData(DataFormats.Text, "");
			// The prefix test ignores case, but each line is later matched with a case-sensitive
			// comparison, so the lines themselves must still start with exactly VDF_INSERT.
			if (InsertText != null && InsertText.StartsWith("VDF_INSERT", StringComparison.InvariantCultureIgnoreCase))
			{
				int cx;
				int cy;
				// Zelle ermitteln und Startzelle ermitteln
				{
					var withBlock = Gruppe_Einzel;
					Point p = new Point(0, 0);
					Point pp = withBlock.PointToScreen(p);
					// DragEventArgs gives screen coordinates. Subtracting the grid's screen origin
					// turns them into the client coordinates HitTest expects: with the grid at
					// screen (100, 200) and a drop at (160, 245) the test point is (60, 45).
					cx = e.X - pp.X;
					cy = e.Y - pp.Y;
					DataGridView.HitTestInfo H = Gruppe_Einzel.HitTest(cx, cy);
					// RowIndex is -1 when the point is not over a data row. The check below then
					// drops the whole block without a message.
					int Line = H.RowIndex;
					// The target group is the row of the current cell in dgvGroups. This branch
					// reads CurrentCell without the null test the second branch makes, so a cell
					// there must be selected before a block is dropped.
					int VDFRowIndex = dgvGroups.CurrentCell.RowIndex;

					if (Line > -1)
					{
						// Deleting every LF and then splitting on CR turns both CRLF and CR-only
						// text into lines: "A\r\nB" becomes "A\rB" and then ["A", "B"]. LF-only
						// text such as "A\nB" collapses into the single line "AB".
						InsertText = Strings.Replace(InsertText, "\n", "", 1, -1, CompareMethod.Binary);

						TempSpl = Strings.Split(InsertText, "\r", -1, CompareMethod.Binary);
						Index = -1;
						x = 0;
						bool DTWarningdisplayed = false;
						tempDatenBereich = 0;
						// PVOffset -1 means no address has been seen yet. The direct-address case
						// stores each line's address here and moves Line to the next row only when
						// the address changes. Bits at 3.0 and 3.1 share a row and 4.0 opens the
						// next one, while the first address only initializes the value and stays
						// on the drop row.
						PVOffset = -1;
						// BitRow records the last row that received a bit name. Once all lines are
						// done, that row is named from the common prefix of its bit names.
						int BitRow = -1;

						int loopTo = TempSpl.Length - 1;
						// Line is not reset between iterations. Every branch leaves it on the
						// first row after the rows its item used, so consecutive lines fill
						// consecutive rows starting at the drop row. A trailing CR yields an empty
						// last line, which has one field and fails the test below.
						for (i = 0; i <= loopTo; i++)
						{
							Source = Strings.Split(TempSpl[i], ";", -1, CompareMethod.Binary);
							// Lines with fewer than two fields, or whose first field is not
							// exactly VDF_INSERT in a case-sensitive comparison, are skipped
							// without notice and do not move Line.
							if (Source.Length >= 2 && Operators.CompareString(Source[0], "VDF_INSERT", false) == 0)
							{
								// Only the three branch tests below use this upper-cased copy. The
								// final switch matches Source[1] as given, so its IDs must arrive
								// in upper case.
								ID = Source[1].ToUpper();

								if (Operators.CompareString(ID, "BACNET", false) == 0)
								{
									// This ID needs at least ten fields: 2 is the coupling, 3 to 7
									// are parts of the row name, 8 a type code, 9 a segment size,
									// and an optional 10 holds the data area. Shorter lines are
									// ignored and leave Line where it is.
									if (Source.Length >= 10)
									{
										if (Source[8] != null)
										{
											// Conversions.ToInteger throws on non-numeric text,
											// and neither of these two conversions sits inside a
											// try, so a bad field 8 or 9 leaves the handler
											// through the exception.
											AnzahlSeg = Conversions.ToInteger(Source[8]);
										}

										if (Source[9] != null)
										{
											StringSegSize = Conversions.ToInteger(Source[9]);
										}

										// The name joins fields 6, 7, 3 and 4, the segment size
										// and field 5, with quote characters removed from 6 and 7.
										// Fields 6 "\"Dev\"", 7 "\"Temp\"", 3 "H", 4 "12", 9 "0"
										// and 5 "3" give "Dev#Temp#IP=H#:ID=12:0:3". Only the
										// first row of the item gets a name.
										Gruppe_Einzel[0, Line].Value = Source[6].Replace("\"", "") + "#" + Source[7].Replace("\"", "") + "#IP=" + Source[3] + "#:ID=" + Source[4] + ":" + Conversions.ToString(StringSegSize) + ":" + Source[5];
										setGlobalName(VDFRowIndex, Line);
										// x is the number of grid rows the item occupies and
										// drives the per-row loop below. The switch raises it to 2
										// for the two-row types.
										x = 1;

                                        // The type code from field 8 is shifted by one before the
                                        // switch. Code 1 is BOOLEAN, 2 and 3 are DINT, 4 and 5
                                        // REAL, 6 and 7 STRING, 9 BYTE, and 10 to 12 a two-row VDF
                                        // Absolut. Code 8, code 0 and anything above 12 fall to a
                                        // single VDF Absolut row. Example: code 5 gives case 4,
                                        // which puts REAL on Line and Line + 1 with x = 2.
                                        switch (AnzahlSeg - 1)
                                        {
                                            case 0:
                                                {
                                                    Gruppe_Einzel[1, Line].Value = "BOOLEAN";
                                                    x = 1;
                                                    break;
                                                }

                                            case 1:
                                            case 2:
                                                {
                                                    Gruppe_Einzel[1, Line].Value = "DINT";
                                                    Gruppe_Einzel[1, Line + 1].Value = "DINT";
                                                    x = 2;
                                                    break;
                                                }

                                            case 3:
                                            case 4:
                                                {
                                                    Gruppe_Einzel[1, Line].Value = "REAL";
                                                    Gruppe_Einzel[1, Line + 1].Value = "REAL";
                                                    x = 2;
                                                    break;
                                                }

                                            case 5:
                                            case 6:
                                                {
                                                    Gruppe_Einzel[1, Line].Value = "STRING";
                                                    Gruppe_Einzel[1, Line + 1].Value = "STRING";
                                                    x = 2;
                                                    break;
                                                }

                                            // BYTE keeps the x = 1 set before the switch and uses
                                            // one row.
                                            case 8:
                                                {
                                                    Gruppe_Einzel[1, Line].Value = "BYTE";

                                                    break;
                                                }

                                            case 9:
                                            case 10:
                                            case 11:
                                                {
                                                    Gruppe_Einzel[1, Line].Value = "VDF Absolut";
                                                    Gruppe_Einzel[1, Line + 1].Value = "VDF Absolut";
                                                    x = 2;
                                                    break;
                                                }

                                            case 7:
                                            default:
                                                {
                                                    Gruppe_Einzel[1, Line].Value = "VDF Absolut";
                                                    break;
                                                }
                                        }

                                        // The loop runs once per row of the item and moves Line
                                        // down at the end of each pass. A two-row item therefore
                                        // configures Line and Line + 1 in turn with the same
                                        // coupling, interval and data area; tmpVarTyp is only the
                                        // pass counter.
                                        int loopTo2 = x;
                                        for (tmpVarTyp = 1; tmpVarTyp <= loopTo2; tmpVarTyp++)
                                        {
                                            // Variablentyp gleich für beide Seiten wenn 2 Seiten
                                            setVarTyp(VDFRowIndex, Line);
                                            try
                                            {
                                                try
                                                {
                                                    // Field 10 is optional. When it is absent or not
                                                    // numeric, tempDatenBereich keeps the value from an
                                                    // earlier line of the same drop, or 0 before the
                                                    // first one. A line with data area 3 followed by one
                                                    // without it gives both items 3.
                                                    if (Source.Length >= 11 && Source[10] != null)
                                                    {
                                                        tempDatenBereich = Conversions.ToInteger(Source[10]);
                                                    }
                                                }
                                                catch (Exception ex)
                                                {
                                                    ProjectData.SetProjectError(ex);
                                                    Exception ex1 = ex;
                                                    ProjectData.ClearProjectError();
                                                }

                                                try
                                                {
                                                    // The data area goes to VDF_Backup first, then to
                                                    // column 4, and setDatenbereich is called for the
                                                    // same row afterwards. The cast to short keeps only
                                                    // the low 16 bits of a larger value.
                                                    VDF_Backup[VDFRowIndex, Line].DatenBereich = (short)tempDatenBereich;
                                                    Gruppe_Einzel[4, Line].Value = tempDatenBereich;
                                                    setDatenbereich(VDFRowIndex, Line);
                                                }
                                                catch (Exception ex)
                                                {
                                                    ProjectData.SetProjectError(ex);
                                                    Exception ex1 = ex;
                                                    ProjectData.ClearProjectError();
                                                }
                                            }
                                            catch (Exception ex)
                                            {
                                                ProjectData.SetProjectError(ex);
                                                var excpt = ex;
                                                string strng = excpt.ToString();
                                                strng = strng;
                                                ProjectData.ClearProjectError();
                                            }

                                            // Immer mit Intervall 1
                                            try
                                            {
                                                // Every row of this item gets interval 1 in both the
                                                // grid and VDF_Backup, whatever the drop text says.
                                                Gruppe_Einzel[8, Line].Value = 1;
                                                VDF_Backup[VDFRowIndex, Line].Intervall = 1;
                                                setIntervall(VDFRowIndex, Line);
                                            }
                                            catch (Exception ex)
                                            {
                                                ProjectData.SetProjectError(ex);
                                                var excpt = ex;
                                                ProjectData.ClearProjectError();
                                            }

                                            // Kopplung
                                            try
                                            {
                                                // Field 2 is the coupling. It is stored in
                                                // VDF_Backup as a byte, and the text in column 2
                                                // comes from Kanal_Stringfield at the same index. If
                                                // that index is outside the array, the inner catch
                                                // leaves the cell unchanged, but the stored coupling
                                                // and the setKanal call still happen.
                                                if (Source[2] != null)
                                                {
                                                    VDF_Backup[VDFRowIndex, Line].Kopplung = (byte)Conversions.ToInteger(Source[2]);
                                                    try
                                                    {
                                                        Gruppe_Einzel[2, Line].Value = Kanal_Stringfield[Conversions.ToInteger(Source[2])];
                                                    }
                                                    catch (Exception ex)
                                                    {
                                                        ProjectData.SetProjectError(ex);
                                                        var excpt = ex;
                                                        ProjectData.ClearProjectError();
                                                    }

                                                    setKanal(VDFRowIndex, Line);
                                                }
                                            }
                                            catch (Exception ex)
                                            {
                                                ProjectData.SetProjectError(ex);
                                                var excpt = ex;
                                                ProjectData.ClearProjectError();
                                            }

                                            // Anzahl
                                            try
                                            {
                                                // The grid shows the remaining row count, 2 and then
                                                // 1 for x = 2. The backup stores one less, as in the
                                                // other branches.
                                                VDF_Backup[VDFRowIndex, Line].Anzahl = (short)(x - tmpVarTyp);
                                                Gruppe_Einzel[6, Line].Value = (x - tmpVarTyp + 1).ToString();

                                            }
                                            catch (Exception ex)
                                            {
                                                ProjectData.SetProjectError(ex);
                                                var excpt = ex;
                                                string strng = excpt.ToString();
                                                strng = strng;
                                                ProjectData.ClearProjectError();
                                            }

                                            // Backcolor auf Ini triggern, wg. Block/Lock
                                            try
                                            {
                                                // setGroupColors is called on each row pass with the
                                                // group's index, after that row's values are in
                                                // place.
                                                setGroupColors(dgvGroups.CurrentCell.RowIndex);
                                            }
                                            catch (Exception ex)
                                            {
                                                ProjectData.SetProjectError(ex);
                                                var excpt = ex;
                                                ProjectData.ClearProjectError();
                                            }

                                            // Moving Line here makes the next pass start on the
                                            // row after this one, and after the loop the next
                                            // dropped line does too.
                                            Line = Line + 1;

                                        }
                                        // GruppenChange runs once per item, after all of its rows
                                        // are written.
                                        GruppenChange(VDFRowIndex);
                                    }
                                }
                                else if (Operators.CompareString(ID, "ZUMTOBEL_LMS_REST", false) == 0 || Operators.CompareString(ID, "VANDERBILT", false) == 0)
                                {
                                    // Both IDs of this branch need at least nine fields: 2
                                    // coupling, 3 type, 4 station, 5 data area, 6 offset, 7 count
                                    // and 8 mode. Fields 9 (interval) and 10 (name) are read in
                                    // their own try blocks. A nine-field line therefore keeps the
                                    // row's old interval and name, and a ten-field line keeps only
                                    // its old name.
                                    if (Source.Length >= 9)
                                    {
                                        // Kopplung
                                        try
                                        {
                                            if (Source[2] != null)
                                            {
                                                VDF_Backup[VDFRowIndex, Line].Kopplung = (byte)Conversions.ToInteger(Source[2]);
                                                try
                                                {
                                                    Gruppe_Einzel[2, Line].Value = Kanal_Stringfield[Conversions.ToInteger(Source[2])];
                                                }
                                                catch (Exception ex)
                                                {
                                                    ProjectData.SetProjectError(ex);
                                                    var excpt = ex;
                                                    ProjectData.ClearProjectError();
                                                }

                                                setKanal(VDFRowIndex, Line);
                                            }
                                        }
                                        catch (Exception ex)
                                        {
                                            ProjectData.SetProjectError(ex);
                                            var excpt = ex;
                                            ProjectData.ClearProjectError();
                                        }
                                        // x defaults to one row. The type tests below raise it to
                                        // 2 for DINT, REAL and STRING, or take it from the count
                                        // for VDF Absolut.
                                        x = 1;
                                        // Typ
                                        try
                                        {
                                            // Type names are matched after upper-casing, and
                                            // several spellings map to one grid type. INT16,
                                            // SBYTE, INT and INTEGER become INTEGER; the 32- and
                                            // 64-bit integer names become a two-row DINT. FLOAT,
                                            // DOUBLE, SINGLE and REAL become a two-row REAL, and
                                            // WORD and UINT16 become WORD.
                                            string tempTyp = Source[3].ToUpper();

                                            if (Operators.CompareString(tempTyp, "BOOLEAN", false) == 0)
                                            {
                                                Gruppe_Einzel[1, Line].Value = "BOOLEAN";
                                                x = 1;
                                            }
                                            else if (Operators.CompareString(tempTyp, "BYTE", false) == 0)
                                            {
                                                Gruppe_Einzel[1, Line].Value = "BYTE";
                                                x = 1;
                                            }
                                            else if (Operators.CompareString(tempTyp, "INT16", false) == 0 || Operators.CompareString(tempTyp, "SBYTE", false) == 0 || Operators.CompareString(tempTyp, "INT", false) == 0 || Operators.CompareString(tempTyp, "INTEGER", false) == 0)
                                            {
                                                Gruppe_Einzel[1, Line].Value = "INTEGER";
                                                x = 1;
                                            }
                                            else if (Operators.CompareString(tempTyp, "INT32", false) == 0 || Operators.CompareString(tempTyp, "UINT32", false) == 0 || Operators.CompareString(tempTyp, "INT64", false) == 0 || Operators.CompareString(tempTyp, "UINT64", false) == 0 || Operators.CompareString(tempTyp, "DINT", false) == 0)
                                            {
                                                Gruppe_Einzel[1, Line].Value = "DINT";
                                                Gruppe_Einzel[1, Line + 1].Value = "DINT";
                                                x = 2;
                                            }
                                            else if (Operators.CompareString(tempTyp, "FLOAT", false) == 0 || Operators.CompareString(tempTyp, "DOUBLE", false) == 0 || Operators.CompareString(tempTyp, "SINGLE", false) == 0 || Operators.CompareString(tempTyp, "REAL", false) == 0)
                                            {
                                                Gruppe_Einzel[1, Line].Value = "REAL";
                                                Gruppe_Einzel[1, Line + 1].Value = "REAL";
                                                x = 2;
                                            }
                                            else if (Operators.CompareString(tempTyp, "STRING", false) == 0)
                                            {
                                                Gruppe_Einzel[1, Line].Value = "STRING";
                                                Gruppe_Einzel[1, Line + 1].Value = "STRING";
                                                x = 2;
                                            }
                                            else if (Operators.CompareString(tempTyp, "WORD", false) == 0 || Operators.CompareString(tempTyp, "UINT16", false) == 0)
                                            {
                                                Gruppe_Einzel[1, Line].Value = "WORD";
                                                x = 1;
                                            }
                                            else
                                            {
                                                // A numeric type is a code shifted by one: 1
                                                // BOOLEAN, 2 BYTE, 3 INTEGER, 4 DINT, 5 REAL, 6
                                                // STRING, 7 WORD and 8 ARRAY OF INTEGER. For example
                                                // "5" becomes case 4 and gives REAL on two rows.
                                                // Other numbers, like unknown names, give VDF
                                                // Absolut.
                                                if (Information.IsNumeric(Source[3]))
                                                {
                                                    switch (Conversions.ToInteger(Source[3]) - 1)
                                                    {
                                                        case 0:
                                                            {
                                                                Gruppe_Einzel[1, Line].Value = "BOOLEAN";
                                                                x = 1;
                                                                break;
                                                            }

                                                        case 1:
                                                            {
                                                                Gruppe_Einzel[1, Line].Value = "BYTE";
                                                                x = 1;
                                                                break;
                                                            }

                                                        case 2:
                                                            {
                                                                Gruppe_Einzel[1, Line].Value = "INTEGER";
                                                                x = 1;
                                                                break;
                                                            }

                                                        case 3:
                                                            {
                                                                Gruppe_Einzel[1, Line].Value = "DINT";
                                                                Gruppe_Einzel[1, Line + 1].Value = "DINT";
                                                                x = 2;
                                                                break;
                                                            }

                                                        case 4:
                                                            {
                                                                Gruppe_Einzel[1, Line].Value = "REAL";
                                                                Gruppe_Einzel[1, Line + 1].Value = "REAL";
                                                                x = 2;
                                                                break;
                                                            }

                                                        case 5:
                                                            {
                                                                Gruppe_Einzel[1, Line].Value = "STRING";
                                                                Gruppe_Einzel[1, Line + 1].Value = "STRING";
                                                                x = 2;
                                                                break;
                                                            }

                                                        case 6:
                                                            {
                                                                Gruppe_Einzel[1, Line].Value = "WORD";
                                                                x = 1;
                                                                break;
                                                            }

                                                        case 7:
                                                            {
                                                                Gruppe_Einzel[1, Line].Value = "ARRAY OF INTEGER";
                                                                x = 1;
                                                                break;
                                                            }

                                                        default:
                                                            {
                                                                Gruppe_Einzel[1, Line].Value = "VDF Absolut";
                                                                x = 1;
                                                                try
                                                                {
                                                                    int tAnzahl = 0;
                                                                    // Convert.ToInt16 throws on text that is not a
                                                                    // number or lies outside the 16-bit range. The catch
                                                                    // then leaves x at 1.
                                                                    tAnzahl = Convert.ToInt16(Source[7]);
                                                                    if (tAnzahl < 0)
                                                                    {
                                                                        tAnzahl = 0;
                                                                    }

                                                                    // For "VDF Absolut" the row span comes from the
                                                                    // count in field 7, with negatives clamped to 0. A
                                                                    // span of 0 means Line does not advance, so the next
                                                                    // item overwrites this row.
                                                                    x = tAnzahl;
                                                                }
                                                                catch (Exception ex)
                                                                {
                                                                    ProjectData.SetProjectError(ex);
                                                                    var excpt = ex;
                                                                    ProjectData.ClearProjectError();
                                                                }

                                                                break;
                                                            }
                                                    }
                                                }
                                                else
                                                {
                                                    // Same handling as the numeric default: VDF Absolut,
                                                    // with the row span taken from field 7.
                                                    Gruppe_Einzel[1, Line].Value = "VDF Absolut";
                                                    x = 1;
                                                    try
                                                    {
                                                        int tAnzahl = 0;
                                                        tAnzahl = Convert.ToInt16(Source[7]);
                                                        if (tAnzahl < 0)
                                                        {
                                                            tAnzahl = 0;
                                                        }

                                                        x = tAnzahl;
                                                    }
                                                    catch (Exception ex)
                                                    {
                                                        ProjectData.SetProjectError(ex);
                                                        var excpt = ex;
                                                        ProjectData.ClearProjectError();
                                                    }
                                                }
                                            }

                                            // setVarTyp is called only for the first row, although
                                            // the two-row types also wrote their type into the
                                            // second row's cell.
                                            setVarTyp(VDFRowIndex, Line);
                                        }
                                        catch (Exception ex)
                                        {
                                            ProjectData.SetProjectError(ex);
                                            var excpt = ex;
                                            ProjectData.ClearProjectError();
                                        }

                                        // ws nehmen

                                        try
                                        {
                                            int tStationsNR = 0;
                                            // The station number comes from field 4, with
                                            // negatives raised to 0. Column 3 shows the int value
                                            // while VDF_Backup gets it cast to byte, so 300 is
                                            // shown as 300 and stored as 44.
                                            tStationsNR = Convert.ToInt16(Source[4]);
                                            if (tStationsNR < 0)
                                            {
                                                tStationsNR = 0;
                                            }

                                            Gruppe_Einzel[3, Line].Value = tStationsNR;
                                            VDF_Backup[VDFRowIndex, Line].StationsNR = (byte)tStationsNR;
                                            setStation(VDFRowIndex, Line);
                                        }
                                        catch (Exception ex)
                                        {
                                            ProjectData.SetProjectError(ex);
                                            var excpt = ex;
                                            ProjectData.ClearProjectError();
                                        }

                                        // Datenbereich
                                        try
                                        {
                                            int tDatenBereich = 0;
                                            tDatenBereich = Convert.ToInt16(Source[5]);
                                            if (tDatenBereich < 0)
                                            {
                                                tDatenBereich = 0;
                                            }

                                            // The list of data areas for the row comes from
                                            // GlobalFile.GetDatenbereichListe on the row's
                                            // VDF_Backup entry. With a non-empty list, column 4
                                            // shows the entry at the dropped index; with no list,
                                            // it shows the number itself. An index past the end of
                                            // the list throws, and the catch then skips storing
                                            // the data area and the setDatenbereich call.
                                            ArrayList DBList = GlobalFile.GetDatenbereichListe(VDF_Backup[VDFRowIndex, Line]);

                                            if (DBList != null && DBList.Count > 0)
                                            {
                                                Gruppe_Einzel[4, Line].Value = DBList[tDatenBereich].ToString();
                                                DBList = null;
                                            }
                                            else
                                            {
                                                Gruppe_Einzel[4, Line].Value = tDatenBereich.ToString();
                                            }

                                            VDF_Backup[VDFRowIndex, Line].DatenBereich = (short)tDatenBereich;
                                            setDatenbereich(VDFRowIndex, Line);
                                        }
                                        catch (Exception ex)
                                        {
                                            ProjectData.SetProjectError(ex);
                                            var excpt = ex;
                                            ProjectData.ClearProjectError();
                                        }

                                        // Offset
                                        try
                                        {
                                            // The offset comes from field 6 with negatives raised
                                            // to 0; it is shown in column 5 and stored as short.
                                            int tOffset = 0;
                                            tOffset = Convert.ToInt16(Source[6]);
                                            if (tOffset < 0)
                                            {
                                                tOffset = 0;
                                            }

                                            Gruppe_Einzel[5, Line].Value = tOffset;
                                            VDF_Backup[VDFRowIndex, Line].Offset = (short)tOffset;
                                            setOffset(VDFRowIndex, Line);
                                        }
                                        catch (Exception ex)
                                        {
                                            ProjectData.SetProjectError(ex);
                                            var excpt = ex;
                                            ProjectData.ClearProjectError();
                                        }

                                        // Anzahl
                                        try
                                        {
                                            // Column 6 shows the dropped count, and VDF_Backup
                                            // stores one less, never below 0. "3" shows 3 and
                                            // stores 2, while "0" shows 0 and stores 0, the same
                                            // value that "1" stores.
                                            int tAnzahl = 0;
                                            tAnzahl = Convert.ToInt16(Source[7]);
                                            if (tAnzahl < 0)
                                            {
                                                tAnzahl = 0;
                                            }

                                            Gruppe_Einzel[6, Line].Value = tAnzahl;
                                            tAnzahl = tAnzahl - 1;
                                            if (tAnzahl < 0)
                                            {
                                                tAnzahl = 0;
                                            }

                                            VDF_Backup[VDFRowIndex, Line].Anzahl = (short)tAnzahl;
                                            setAnzahl(VDFRowIndex, Line);
                                        }
                                        catch (Exception ex)
                                        {
                                            ProjectData.SetProjectError(ex);
                                            var excpt = ex;
                                            ProjectData.ClearProjectError();
                                        }

                                        // Modus
                                        try
                                        {
                                            int tModus = 0;
                                            // The mode is clamped to 0 through 8 before it indexes
                                            // Modus_Stringfield, so "12" becomes 8 and "-1"
                                            // becomes 0. The same clamped number is stored in
                                            // VDF_Backup.
                                            tModus = Convert.ToInt16(Source[8]);
                                            if (tModus > 8)
                                            {
                                                tModus = 8;
                                            }

                                            if (tModus < 0)
                                            {
                                                tModus = 0;
                                            }

                                            Gruppe_Einzel[7, Line].Value = Modus_Stringfield[tModus];
                                            VDF_Backup[VDFRowIndex, Line].Modus = (byte)tModus;
                                            setModus(VDFRowIndex, Line);
                                        }
                                        catch (Exception ex)
                                        {
                                            ProjectData.SetProjectError(ex);
                                            var excpt = ex;
                                            ProjectData.ClearProjectError();
                                        }

                                        // Intervall
                                        try
                                        {
                                            int tIntervall = 0;
                                            // The interval is not clamped. It is cast to byte for
                                            // VDF_Backup, and for a two-row type it is copied to
                                            // the second row with its own setIntervall call.
                                            tIntervall = Convert.ToInt16(Source[9]);

                                            Gruppe_Einzel[8, Line].Value = tIntervall;
                                            VDF_Backup[VDFRowIndex, Line].Intervall = (byte)tIntervall;
                                            setIntervall(VDFRowIndex, Line);
                                            if (x == 2)
                                            {
                                                Gruppe_Einzel[8, Line + 1].Value = tIntervall;
                                                VDF_Backup[VDFRowIndex, Line + 1].Intervall = (byte)tIntervall;
                                                setIntervall(VDFRowIndex, Line + 1);
                                            }
                                        }
                                        catch (Exception ex)
                                        {
                                            ProjectData.SetProjectError(ex);
                                            var excpt = ex;
                                            ProjectData.ClearProjectError();
                                        }

                                        // Name
                                        try
                                        {
                                            // The name is set last, from field 10 with quote
                                            // characters removed. A line without field 10 throws
                                            // here and keeps the row's previous name.
                                            Gruppe_Einzel[0, Line].Value = Source[10].Replace("\"", "");

                                            setGlobalName(VDFRowIndex, Line);
                                        }
                                        catch (Exception ex)
                                        {
                                            ProjectData.SetProjectError(ex);
                                            var excpt = ex;
                                            ProjectData.ClearProjectError();
                                        }

                                        // Backcolor auf Ini triggern, wg. Block/Lock
                                        try
                                        {
                                            // Colors are refreshed once per item. After this block
                                            // Line moves on by the x rows the item occupies.
                                            setGroupColors(dgvGroups.CurrentCell.RowIndex);
                                        }
                                        catch (Exception ex)
                                        {
                                            ProjectData.SetProjectError(ex);
                                            var excpt = ex;
                                            ProjectData.ClearProjectError();
                                        }

                                        // Reihe reinrücken
                                        Line = Line + x;
                                    }
                                }
                                else if (Operators.CompareString(ID, "OPCUA", false) == 0)
                                {
                                    Source[3] = Source[3];
                                    // This branch needs at least seven fields: 2 and 5 are name
                                    // parts, 3 the data type, 4 the coupling, and 6 the ID used in
                                    // the name.
                                    if (Source.Length >= 7)
                                    {
                                        // Fields 2 "\"Srv\"", 5 "\"Temp\"" and 6 "42" give the row
                                        // name "Srv#Temp#ID=42".
                                        Gruppe_Einzel[0, Line].Value = Source[2].Replace("\"", "") + "#" + Source[5].Replace("\"", "") + "#ID=" + Source[6];
                                        setGlobalName(VDFRowIndex, Line);
                                        x = 1;
                                        // Type names map as in the branch above, with DATETIME
                                        // also taking two STRING rows; any other name gives one
                                        // VDF Absolut row. Unlike the BACNET loop, only the first
                                        // row gets coupling, mode and count here.
                                        string tDataTyp = Source[3].ToUpper();

                                        if (Operators.CompareString(tDataTyp, "BOOLEAN", false) == 0)
                                        {
                                            Gruppe_Einzel[1, Line].Value = "BOOLEAN";
                                            x = 1;
                                        }
                                        else if (Operators.CompareString(tDataTyp, "BYTE", false) == 0)
                                        {
                                            Gruppe_Einzel[1, Line].Value = "BYTE";
                                            x = 1;
                                        }
                                        else if (Operators.CompareString(tDataTyp, "INT16", false) == 0 || Operators.CompareString(tDataTyp, "SBYTE", false) == 0)
                                        {
                                            Gruppe_Einzel[1, Line].Value = "INTEGER";
                                            x = 1;
                                        }
                                        else if (Operators.CompareString(tDataTyp, "INT32", false) == 0 || Operators.CompareString(tDataTyp, "UINT32", false) == 0 || Operators.CompareString(tDataTyp, "INT64", false) == 0 || Operators.CompareString(tDataTyp, "UINT64", false) == 0)
                                        {
                                            Gruppe_Einzel[1, Line].Value = "DINT";
                                            Gruppe_Einzel[1, Line + 1].Value = "DINT";
                                            x = 2;
                                        }
                                        else if (Operators.CompareString(tDataTyp, "FLOAT", false) == 0 || Operators.CompareString(tDataTyp, "DOUBLE", false) == 0)
                                        {
                                            Gruppe_Einzel[1, Line].Value = "REAL";
                                            Gruppe_Einzel[1, Line + 1].Value = "REAL";
                                            x = 2;
                                        }
                                        else if (Operators.CompareString(tDataTyp, "STRING", false) == 0)
                                        {
                                            Gruppe_Einzel[1, Line].Value = "STRING";
                                            Gruppe_Einzel[1, Line + 1].Value = "STRING";
                                            x = 2;
                                        }
                                        else if (Operators.CompareString(tDataTyp, "DATETIME", false) == 0)
                                        {
                                            Gruppe_Einzel[1, Line].Value = "STRING";
                                            Gruppe_Einzel[1, Line + 1].Value = "STRING";
                                            x = 2;
                                        }
                                        else if (Operators.CompareString(tDataTyp, "WORD", false) == 0 || Operators.CompareString(tDataTyp, "UINT16", false) == 0)
                                        {
                                            Gruppe_Einzel[1, Line].Value = "WORD";
                                            x = 1;
                                        }
                                        else
                                        {
                                            Gruppe_Einzel[1, Line].Value = "VDF Absolut";
                                            x = 1;
                                        }
                                        setVarTyp(VDFRowIndex, Line);
                                        // Interval 1 is written for the first row and, for a
                                        // two-row type, also for the second.
                                        try
                                        {
                                            Gruppe_Einzel[8, Line].Value = 1;
                                            VDF_Backup[VDFRowIndex, Line].Intervall = 1;
                                            setIntervall(VDFRowIndex, Line);
                                            if (x == 2)
                                            {
                                                Gruppe_Einzel[8, Line + 1].Value = 1;
                                                VDF_Backup[VDFRowIndex, Line + 1].Intervall = 1;
                                                setIntervall(VDFRowIndex, Line + 1);
                                            }
                                        }
                                        catch (Exception ex)
                                        {
                                            ProjectData.SetProjectError(ex);
                                            var excpt = ex;
                                            ProjectData.ClearProjectError();
                                        }

                                        try
                                        {
                                            // The first row gets mode entry 2 of Modus_Stringfield
                                            // in the grid and the number 2 in VDF_Backup.
                                            Gruppe_Einzel[7, Line].Value = Modus_Stringfield[2];
                                            VDF_Backup[VDFRowIndex, Line].Modus = 2;
                                            setModus(VDFRowIndex, Line);
                                        }
                                        catch (Exception ex)
                                        {
                                            ProjectData.SetProjectError(ex);
                                            var excpt = ex;
                                            ProjectData.ClearProjectError();
                                        }

                                        // Kopplung
                                        try
                                        {
                                            // In this branch the coupling is field 4, not field 2
                                            // as in the other two VDF_INSERT branches.
                                            if (Source[4] != null)
                                            {
                                                VDF_Backup[VDFRowIndex, Line].Kopplung = (byte)Conversions.ToInteger(Source[4]);
                                                try
                                                {
                                                    Gruppe_Einzel[2, Line].Value = Kanal_Stringfield[Conversions.ToInteger(Source[4])];
                                                }
                                                catch (Exception ex)
                                                {
                                                    ProjectData.SetProjectError(ex);
                                                    var excpt = ex;
                                                    ProjectData.ClearProjectError();
                                                }

                                                setKanal(VDFRowIndex, Line);
                                            }
                                        }
                                        catch (Exception ex)
                                        {
                                            ProjectData.SetProjectError(ex);
                                            var excpt = ex;
                                            ProjectData.ClearProjectError();
                                        }

                                        try
                                        {
                                            // VDF_Backup stores one less than the row count while
                                            // column 6 shows the count, so a two-row REAL stores 1
                                            // and shows "2".
                                            VDF_Backup[VDFRowIndex, Line].Anzahl = (short)(x - 1);
                                            Gruppe_Einzel[6, Line].Value = x.ToString();
                                        }
                                        catch (Exception ex)
                                        {
                                            ProjectData.SetProjectError(ex);
                                            var excpt = ex;
                                            string strng = excpt.ToString();
                                            strng = strng;
                                            ProjectData.ClearProjectError();
                                        }

                                        // Backcolor auf Ini triggern, wg. Block/Lock
                                        try
                                        {
                                            setGroupColors(dgvGroups.CurrentCell.RowIndex);
                                        }
                                        catch (Exception ex)
                                        {
                                            ProjectData.SetProjectError(ex);
                                            var excpt = ex;
                                            ProjectData.ClearProjectError();
                                        }

                                        try
                                        {
                                            // setMultiPV gets the first row and the row count only
                                            // for two-row types, and it runs before Line moves
                                            // past them.
                                            if (x > 1)
                                            {
                                                setMultiPV(Line, x);
                                            }

                                            GruppenChange(VDFRowIndex);
                                        }
                                        catch (Exception ex)
                                        {
                                            ProjectData.SetProjectError(ex);
                                            var excpt = ex;
                                            ProjectData.ClearProjectError();
                                        }
                                        Line = Line + x;
                                    }
                                }
                                else
                                {
                                    if (Source.Length >= 2)
                                    {
                                        // These checks run in order on the already replaced value.
                                        // Each one only succeeds if its key is still contained in
                                        // what the earlier checks left, and the last successful
                                        // check decides the result. Any text containing "BOOL"
                                        // becomes "BOOL", for example; the INT check leaves a type
                                        // containing "DINT" to the DINT check. Source[3] throws
                                        // here when a line has fewer than four fields.
                                        if (Strings.InStr(1, Source[3], "BOOL", CompareMethod.Binary) > 0)
                                        {
                                            Source[3] = "BOOL";
                                        }

                                        if (Strings.InStr(1, Source[3], "INT", CompareMethod.Binary) > 0 && Strings.InStr(1, Source[3], "DINT", CompareMethod.Binary) == 0)
                                        {
                                            Source[3] = "INT";
                                        }

                                        if (Strings.InStr(1, Source[3], "BYTE", CompareMethod.Binary) > 0)
                                        {
                                            Source[3] = "BYTE";
                                        }

                                        if (Strings.InStr(1, Source[3], "DINT", CompareMethod.Binary) > 0)
                                        {
                                            Source[3] = "DINT";
                                        }

                                        if (Strings.InStr(1, Source[3], "REAL", CompareMethod.Binary) > 0)
                                        {
                                            Source[3] = "REAL";
                                        }

                                        if (Strings.InStr(1, Source[3], "STRING", CompareMethod.Binary) > 0)
                                        {
                                            Source[3] = "STRING";
                                        }
                                    }

                                    // The switch uses field 1 exactly as dropped, so these IDs
                                    // match only in upper case, unlike the branches above, which
                                    // compare an upper-cased copy.
                                    switch (Source[1])
                                    {
                                        // This case reads direct addresses such as %IX3.5 (letter
                                        // I, byte 3, bit 5) or %MW10. Field 2 is the item name, 3
                                        // the type, 4 the channel index and 5 the address. A line
                                        // whose field 2 reads "item name" in any case is taken as
                                        // a header and skipped.
                                        case "CODESYS":
                                            {
                                                if (Operators.CompareString(Source[2].ToLower(), "item name", false) != 0)
                                                {
                                                    Gruppe_Einzel[4, Line].Value = 0;
                                                    tempIntervall = 0;
                                                    // "%IX3.5" loses the "%", tBuchst becomes "I" and
                                                    // tAdr becomes "X3.5". The X marks a bit address, so
                                                    // tAdr becomes "3.5" with the dot at position 2. The
                                                    // byte part 3 goes to column 5 and tempIntervall
                                                    // gets bit 5. Without a dot neither is set, and
                                                    // tempIntervall stays 0.
                                                    string tAdr = Source[5];
                                                    tAdr = Strings.Replace(tAdr, "%", "", 1, -1, CompareMethod.Binary).Trim();
                                                    string tBuchst = Strings.Left(tAdr, 1);
                                                    tAdr = Strings.Right(tAdr, tAdr.Length - 1);
                                                    if (Operators.CompareString(Strings.Left(tAdr, 1), "X", false) == 0)
                                                    {
                                                        tAdr = Strings.Right(tAdr, tAdr.Length - 1);
                                                        int tAdrPos = Strings.InStr(1, tAdr, ".", CompareMethod.Binary);
                                                        if (tAdrPos > 0)
                                                        {
                                            // Bit
                                                            int intAdr = (int)Math.Round(Conversion.Val(Strings.Left(tAdr, tAdrPos - 1)));
                                                            if (PVOffset == -1)
                                                                PVOffset = intAdr;
                                                            // When the byte changes, the row being left is named
                                                            // from the common prefix of the bit names already
                                                            // stored in it, and Line moves to the next row. Bits
                                                            // 3.0 and 3.1 share a row; 4.0 starts a new one.
                                                            if (intAdr != PVOffset)
                                                            {
                                                                // Leading common chars raus Trimmen!
                                                                string tempAnt = CommonBitPrefix(VDFRowIndex, Line);

                                                                if (tempAnt != null && tempAnt.Trim().Length > 0)
                                                                {
                                                                    Gruppe_Einzel[0, Line].Value = tempAnt.Replace("\"", "");
                                                                    setGlobalName(VDFRowIndex, Line);
                                                                }
                                                                PVOffset = intAdr;
                                                                Line = Line + 1;
                                                            }
                                                            Gruppe_Einzel[5, Line].Value = intAdr;
                                                            tempIntervall = (int)Math.Round(Conversion.Val(Strings.Right(tAdr, tAdr.Length - tAdrPos)));

                                                        }
                                                    }
                                                    else
                                                    {
                                                        // Other addresses drop one more character, the size
                                                        // letter: "%MW10" gives tBuchst "M", then "W10",
                                                        // then "10". A changed number moves Line on, and the
                                                        // row takes field 2 as its name.
                                                        // Conversions.ToInteger throws on a non-numeric
                                                        // rest.
                                                        tAdr = Strings.Right(tAdr, tAdr.Length - 1);
                                                        if (PVOffset == -1)
                                                            PVOffset = Conversions.ToInteger(tAdr);
                                                        if (Conversions.ToDouble(tAdr) != PVOffset)
                                                        {
                                                            PVOffset = Conversions.ToInteger(tAdr);
                                                            Line = Line + 1;
                                                        }
                                                        Gruppe_Einzel[5, Line].Value = Conversion.Val(tAdr);
                                                        Gruppe_Einzel[0, Line].Value = Source[2].Replace("\"", "");
                                                        setGlobalName(VDFRowIndex, Line);
                                                    }

                                                    switch (tBuchst)
                                                    {
                                                        case "M":
                                                            {
                                                                Gruppe_Einzel[4, Line].Value = 7;
                                                                break;
                                                            }

                                                        case "I":
                                                            {
                                                                Gruppe_Einzel[4, Line].Value = 0;
                                                                if (VDF_Backup[VDFRowIndex, Line].Offset > 255)
                                                                {
                                                                    Gruppe_Einzel[4, Line].Value = 2;
                                                                    Gruppe_Einzel[5, Line].Value = VDF_Backup[VDFRowIndex, Line].Offset - 256;
                                                                }

                                                                break;
                                                            }

                                                        case "Q":
                                                            {
                                                                Gruppe_Einzel[4, Line].Value = 1;
                                                                if (VDF_Backup[VDFRowIndex, Line].Offset > 255)
                                                                {
                                                                    Gruppe_Einzel[4, Line].Value = 3;
                                                                    Gruppe_Einzel[5, Line].Value = VDF_Backup[VDFRowIndex, Line].Offset - 256;
                                                                }

                                                                break;
                                                            }
                                                    }

                                                    // Column 1 starts at 0, and the type tests below
                                                    // overwrite it for every type except BOOL. Column 2
                                                    // gets the channel text at the index given in field
                                                    // 4.
                                                    Gruppe_Einzel[1, Line].Value = 0;
                                                    Gruppe_Einzel[2, Line].Value = Kanal_Stringfield[Conversions.ToInteger(Source[4])];
                                                    if (Index == -1)
                                                        Index = Line;
                                                    x = 0;
                                                    // The type tested here is the normalized field 3, so
                                                    // "BOOL" and the names produced by the earlier
                                                    // substring checks are what arrive.
                                                    string tAnzahl = Source[3].ToUpper();

                                                    // A BOOL line adds no row. Its item name goes into
                                                    // BitNamen at the bit number when that number is 0
                                                    // to 15, and BitRow marks the row for naming after
                                                    // the loop.
                                                    if (Operators.CompareString(tAnzahl, "BOOL", false) == 0 || Operators.CompareString(tAnzahl, "BOOLEAN", false) == 0)
                                                    {
                                                        Index2 = 0;
                                                        BitRow = Line;
                                                        if (tempIntervall > -1 && tempIntervall < 16)
                                                            VDF_Backup[VDFRowIndex, Line].BitNamen[tempIntervall] = Source[2];
                                                    }
                                                    else if (Operators.CompareString(tAnzahl, "BYTE", false) == 0)
                                                    {
                                                        Gruppe_Einzel[1, Line].Value = "BYTE";
                                                        Gruppe_Einzel[6, Line].Value = 1;
                                                    }
                                                    else if (Operators.CompareString(tAnzahl, "INT16", false) == 0 || Operators.CompareString(tAnzahl, "SBYTE", false) == 0 || Operators.CompareString(tAnzahl, "INT", false) == 0)
                                                    {
                                                        Gruppe_Einzel[1, Line].Value = "INTEGER";
                                                    }
                                                    else if (Operators.CompareString(tAnzahl, "INT32", false) == 0 || Operators.CompareString(tAnzahl, "UINT32", false) == 0 || Operators.CompareString(tAnzahl, "INT64", false) == 0 || Operators.CompareString(tAnzahl, "UINT64", false) == 0 || Operators.CompareString(tAnzahl, "DINT", false) == 0)
                                                    {
                                                        // A two-row type fills the type cell of Line and
                                                        // Line + 1, shows 2 in column 6, and moves Line to
                                                        // the second row. The next address change then moves
                                                        // Line past the pair, and setVarTyp below runs for
                                                        // the second row.
                                                        Gruppe_Einzel[1, Line].Value = "DINT";
                                                        Gruppe_Einzel[1, Line + 1].Value = "DINT";
                                                        x = 1;
                                                        Gruppe_Einzel[6, Line].Value = 2;
                                                        Line = Line + 1;
                                                    }
                                                    else if (Operators.CompareString(tAnzahl, "FLOAT", false) == 0 || Operators.CompareString(tAnzahl, "DOUBLE", false) == 0 || Operators.CompareString(tAnzahl, "REAL", false) == 0)
                                                    {
                                                        Gruppe_Einzel[1, Line].Value = "REAL";
                                                        Gruppe_Einzel[1, Line + 1].Value = "REAL";
                                                        x = 1;
                                                        Gruppe_Einzel[6, Line].Value = 2;
                                                        Line = Line + 1;
                                                    }
                                                    else if (Operators.CompareString(tAnzahl, "STRING", false) == 0)
                                                    {
                                                        Gruppe_Einzel[1, Line].Value = "STRING";
                                                        Gruppe_Einzel[1, Line + 1].Value = "STRING";
                                                        x = 1;
                                                        Gruppe_Einzel[6, Line].Value = 2;
                                                        Line = Line + 1;
                                                    }
                                                    else if (Operators.CompareString(tAnzahl, "DATETIME", false) == 0)
                                                    {
                                                        Gruppe_Einzel[1, Line].Value = "STRING";
                                                        Gruppe_Einzel[1, Line + 1].Value = "STRING";
                                                        x = 1;
                                                        Gruppe_Einzel[6, Line].Value = 2;
                                                        Line = Line + 1;
                                                    }
                                                    else if (Operators.CompareString(tAnzahl, "WORD", false) == 0 || Operators.CompareString(tAnzahl, "UINT16", false) == 0)
                                                    {
                                                        Gruppe_Einzel[1, Line].Value = "WORD";
                                                        x = 1;
                                                        Gruppe_Einzel[6, Line].Value = 1;
                                                    }

                                                    else
                                                    {
                                                        // Unknown types become one VDF Absolut row showing
                                                        // count 1.
                                                        Gruppe_Einzel[1, Line].Value = "VDF Absolut";
                                                        x = 0;
                                                        Gruppe_Einzel[6, Line].Value = 1;
                                                    }
                                                    setVarTyp(VDFRowIndex, Line);
                                                    DTWarningdisplayed = true;
                                                    Line = Line + Index2;
                                                }
                                                break;
                                            }
                                        case "S7":
                                            {
                                                // This case stores PLC items by byte count. Field 2
                                                // is the address, and "-" there means the line is
                                                // skipped. Field 3 is the byte count.
                                                string tAdr = Source[2];
                                                // Address or "-"
                                                if (Operators.CompareString(tAdr, "-", false) != 0)
                                                {
                                                    // A count of "1" marks a bit. It goes into the first
                                                    // empty one of the 16 BitNamen slots of the current
                                                    // row, searched from slot adr, and the row gets the
                                                    // name "-" if it has none yet.
                                                    string tBytes = Source[3];
                                                    // Num. of Bytes in PLC or "1"

                                                    if (Operators.CompareString(tBytes, "1", false) == 0)
                                                    {
                                        // Add Bool: Create Global if not yet existing + Add global address as "-"
                                                        if (VDF_Backup[VDFRowIndex, Line].GlobalName.Trim().Length == 0)
                                                            VDF_Backup[VDFRowIndex, Line].GlobalName = "-";

                                    // Add PLC-Bit in first free
                                                        while (VDF_Backup[VDFRowIndex, Line].BitNamen[adr].Length > 0)
                                                        {
                                                            // With adr 0 and slots 0 to 2 filled, the search
                                                            // stops at 3, the address is stored there and adr
                                                            // becomes 4. Past slot 15 the search moves to slot 0
                                                            // of the next row. Past row 255 the handler restores
                                                            // the flag and returns, which drops this line and
                                                            // all later ones.
                                                            adr = adr + 1;
                                                            if (adr > 15)
                                                            {
                                                                adr = 0;
                                                                Line = Line + 1;
                                                                if (Line > 255)
                                                                {
                                                                    GlobalFile.VarWiz_CreateGlobalnames = OldVarWiz;
                                                                    return;
                                                                }
                                                            }
                                                        }

                                                        VDF_Backup[VDFRowIndex, Line].BitNamen[adr] = tAdr;
                                                        adr = adr + 1;
                                                        // Filling slot 15 moves the next bit to slot 0 of
                                                        // the next row.
                                                        if (adr > 15)
                                                        {
                                                            adr = 0;
                                                            Line = Line + 1;
                                                        }
                                                    }
                                                    else
                                                    {
                                        // Add Word
                                                        VDF_Backup[VDFRowIndex, Line].GlobalName = tAdr;
                                                        // Any other byte count makes the address the row
                                                        // name in VDF_Backup and column 0. adr restarts at
                                                        // 0, so bits that follow begin at slot 0 of the row
                                                        // after the item. Counts "4" and "5" take two rows,
                                                        // and the second row gets a one-character name
                                                        // consisting of a double quote.
                                                        Gruppe_Einzel[0, Line].Value = tAdr;

                                                        adr = 0;
                                                        string tTyp = Source[3];
                                                        if (Operators.CompareString(tTyp, Conversions.ToString(4), false) == 0 || Operators.CompareString(tTyp, Conversions.ToString(5), false) == 0)
                                                        {
                                                            VDF_Backup[VDFRowIndex, Line + 1].GlobalName = "\"";
                                                            Line = Line + 2;
                                                        }
                                                        else
                                                        {
                                                            Line = Line + 1;
                                                        }
                                                    }
                                                }

                                                break;
                                            }

                                        case "SNMP":
                                            {
                                                // Field 2 is the name, 3 the coupling, 4 the SNMP
                                                // type, 5 the length for text types, and 6 the
                                                // station. This case writes only to VDF_Backup and
                                                // leaves the grid cells untouched.
                                                string tName = Source[2];
                                                VDF_Backup[VDFRowIndex, Line].GlobalName = tName;
                                                // ID del protocol
                                                VDF_Backup[VDFRowIndex, Line].Kopplung = (byte)Conversions.ToInteger(Source[3]);
                                                int tSize = 4;
                                                string tTypeConv = Source[4].ToUpper();
                                                int tAnzahl;

                                                // COUNTER64 takes 4 rows, the 32-bit types 2 rows,
                                                // the text types the count in field 5, and anything
                                                // else 1 row. tSize is the value VariablenTyp
                                                // receives.
                                                if (Operators.CompareString(tTypeConv, "COUNTER64", false) == 0)
                                                {
                                                    tSize = 0;
                                                    tAnzahl = 4;
                                                }
                                                else if (Operators.CompareString(tTypeConv, "TIMETICKS", false) == 0 || Operators.CompareString(tTypeConv, "INTEGER32", false) == 0 || Operators.CompareString(tTypeConv, "COUNTER32", false) == 0 || Operators.CompareString(tTypeConv, "GAUGE32", false) == 0)
                                                {
                                                    tSize = 4;
                                                    tAnzahl = 2;
                                                }
                                                else if (Operators.CompareString(tTypeConv, "OCTETSTRING", false) == 0 || Operators.CompareString(tTypeConv, "OBJECTID", false) == 0 || Operators.CompareString(tTypeConv, "IPADDRESS", false) == 0 || Operators.CompareString(tTypeConv, "STRING", false) == 0)
                                                {
                                                    tSize = 6;
                                                    // Conversions.ToInteger throws when the length field
                                                    // of a text type is not a number.
                                                    tAnzahl = Conversions.ToInteger(Source[5]);
                                                }
                                                else
                                                {
                                                    tSize = 0;
                                                    tAnzahl = 1;
                                                }

                                                if (Line + tAnzahl > 256)
                                                {
                                                    tAnzahl = 256 - Line;
                                                }

                                                if (tAnzahl < 1)
                                                {
                                                    tAnzahl = 1;
                                                }

                                                VDF_Backup[VDFRowIndex, Line].Anzahl = (short)(tAnzahl - 1);
                                                VDF_Backup[VDFRowIndex, Line].VariablenTyp = (byte)tSize;
                                                VDF_Backup[VDFRowIndex, Line].StationsNR = (byte)Conversions.ToInteger(Source[6]);
                                                int loopTo3 = tAnzahl - 1;
                                                for (int i3 = 1; i3 <= loopTo3; i3++)
                                                {
                                                    // Each follow-up row gets the two-character name
                                                    // made of two double quotes, and copies the
                                                    // coupling, count, type and station of the first
                                                    // row. All rows store the same count, tAnzahl - 1.
                                                    VDF_Backup[VDFRowIndex, Line + i3].GlobalName = "\"\"";
                                                    VDF_Backup[VDFRowIndex, Line + i3].Kopplung = VDF_Backup[VDFRowIndex, Line].Kopplung;
                                                    VDF_Backup[VDFRowIndex, Line + i3].Anzahl = (short)(tAnzahl - 1);
                                                    VDF_Backup[VDFRowIndex, Line + i3].VariablenTyp = VDF_Backup[VDFRowIndex, Line].VariablenTyp;
                                                    VDF_Backup[VDFRowIndex, Line + i3].StationsNR = VDF_Backup[VDFRowIndex, Line].StationsNR;
                                                }

                                                Line = Line + tAnzahl;
                                                break;
                                            }

                                        case "OPC":
                                        case "KNX":
                                        case "TWINCAT":
                                        case "RDLC":
                                            {
                                                // Four IDs share this case. Before anything is
                                                // written, every row of every group, 256 by 256
                                                // entries, is checked for a stored name equal to the
                                                // trimmed field 2 with the same coupling. The search
                                                // stops at the first match.
                                                string tempName = Source[2].Trim();
                                                // anz stays -1 unless type code 8 supplies a count.
                                                // Only a positive anz replaces the stored count
                                                // below.
                                                var anz = -1;
                                                int exLine = 0;
                                                bool isDuplicate = false;

                                                // bestehende GlobalNames checken
                                                do
                                                {
                                                    int exName = 0;
                                                    do
                                                    {
                                                        string gData = VDF_Backup[exLine, exName].GlobalName.Trim();
                                                        if (gData.Length > 0)
                                                        {
                                                            if (Operators.CompareString(gData, tempName, false) == 0)
                                                            {
                                                                string svc = Source[1];

                                                                // One ID compares the coupling with field 11, the
                                                                // others with field 4. The stored name is trimmed
                                                                // before the comparison, and a match records the
                                                                // name with its group and row, such as "Temp" at
                                                                // VDF=3/17.
                                                                if (Operators.CompareString(svc, "RDLC", false) == 0)
                                                                {
                                                                    if (VDF_Backup[exLine, exName].Kopplung == Conversions.ToDouble(Source[11]))
                                                                    {
                                                                        DrooDingsList = DrooDingsList + "\"" + gData + "\" at VDF=" + exLine.ToString() + "/" + exName.ToString() + Constants.vbCrLf;
                                                                        isDuplicate = true;
                                                                    }
                                                                }
                                                                else
                                                                {
                                                                    if (VDF_Backup[exLine, exName].Kopplung == Conversions.ToDouble(Source[4]))
                                                                    {
                                                                        DrooDingsList = DrooDingsList + "\"" + gData + "\" at VDF=" + exLine.ToString() + "/" + exName.ToString() + Constants.vbCrLf;
                                                                        isDuplicate = true;
                                                                    }
                                                                }
                                                            }
                                                        }

                                                        exName = exName + 1;
                                                    }
                                                    while (exName <= 255 && !isDuplicate);
                                                    exLine = exLine + 1;
                                                }
                                                while (exLine <= 255 && !isDuplicate);

                                                // A duplicate is not written and Line does not move,
                                                // so the next dropped line takes this row.
                                                if (isDuplicate)
                                                    break;

                                                // Globalnamen übernehmen
                                                VDF_Backup[VDFRowIndex, Line].GlobalName = Source[2];

                                                int Anzahl = 1;

                                                // The row count comes from the type code in field 3.
                                                // Codes 4 and 5 take two rows, 6 can take more, and
                                                // 8 records its count on one row; other codes take
                                                // one row.
                                                switch (Source[3])
                                                {
                                                    case "0":
                                                    case "1":
                                                    case "2":
                                                    case "3":
                                                    case "7":
                                                        {
                                                            Anzahl = 1;
                                                            break;
                                                        }

                                                    case "4":
                                                    case "5":
                                                        {
                                                            Anzahl = 2;
                                                            break;
                                                        }
                                                    case "6":
                                                        {
                                                            Anzahl = 1;
                                                            if (Source.Length > 8)
                                                            {
                                                                switch (Source[1])
                                                                {
                                                                    case "RDLC":
                                                                        {
                                                                            Anzahl = Conversions.ToInteger(Source[7]);
                                                                            break;
                                                                        }

                                                                    default:
                                                                        {
                                                                            // Code 6 takes half of field 8 when it is positive.
                                                                            // Math.Round rounds halves to even, so 10 gives 5, 5
                                                                            // gives 2 and 7 gives 4. One ID reads the count from
                                                                            // field 7 instead.
                                                                            if (Conversions.ToDouble(Source[8]) > 0)
                                                                                Anzahl = (int)Math.Round(Conversions.ToDouble(Source[8]) / 2d);
                                                                            break;
                                                                        }
                                                                }
                                                            }
                                                            else
                                                                Anzahl = 1;
                                                            break;
                                                        }
                                                    case "8":
                                                        {
                                                            if (Source.Length > 8)
                                                            {
                                                                switch (Source[1])
                                                                {
                                                                    case "RDLC":
                                                                        {
                                                                            Anzahl = Conversions.ToInteger(Source[7]);
                                                                            break;
                                                                        }

                                                                    default:
                                                                        {
                                                                            if (Conversions.ToDouble(Source[8]) > 0)
                                                                                Anzahl = Conversions.ToInteger(Source[8]);
                                                                            break;
                                                                        }
                                                                }
                                                                // Code 8 keeps the count in anz and resets Anzahl to
                                                                // 1, so the item takes one row whose stored count is
                                                                // anz - 1. Field 8 "6" stores 5, and Line advances
                                                                // one row.
                                                                anz = Anzahl;
                                                                Anzahl = 1;
                                                            }
                                                            else
                                                                Anzahl = 1;
                                                            break;
                                                        }

                                                    default:
                                                        {
                                                            Anzahl = 1;
                                                            break;
                                                        }
                                                }

                                                VDF_Backup[VDFRowIndex, Line].Anzahl = (short)(Anzahl - 1);
                                                if (anz > 0)
                                                    VDF_Backup[VDFRowIndex, Line].Anzahl = (short)(anz - 1); // KNX-O-Mat!

                                                // The type code is stored as given.
                                                // Conversions.ToByte throws on text that is not a
                                                // number from 0 to 255.
                                                VDF_Backup[VDFRowIndex, Line].VariablenTyp = Conversions.ToByte(Source[3]);

                                                switch (Source[1])
                                                {
                                                    // This ID takes its coupling from field 11, turning
                                                    // 0 into 1, and its mode and interval from fields 8
                                                    // and 9.
                                                    case "RDLC":
                                                        {
                                                            if (Conversions.ToDouble(Source[11]) == 0)
                                                                Source[11] = Conversions.ToString(1);
                                                            VDF_Backup[VDFRowIndex, Line].Kopplung = Conversions.ToByte(Source[11]);
                                                            VDF_Backup[VDFRowIndex, Line].Modus = (byte)Conversions.ToInteger(Source[8]);
                                                            VDF_Backup[VDFRowIndex, Line].Intervall = (byte)Conversions.ToInteger(Source[9]);
                                                            break;
                                                        }

                                                    // These two IDs take their coupling from field 4,
                                                    // also turning 0 into 1.
                                                    case "KNX":
                                                    case "OPC":
                                                        {
                                                            if (Conversions.ToDouble(Source[4]) == 0)
                                                                Source[4] = Conversions.ToString(1);
                                                            VDF_Backup[VDFRowIndex, Line].Kopplung = Conversions.ToByte(Source[4]);
                                                            break;
                                                        }

                                                    // This ID uses field 11 for the coupling, turning 0
                                                    // into 1. If the field is missing or not a byte, the
                                                    // catch stores coupling 1.
                                                    case "TWINCAT":
                                                        {
                                                            try
                                                            {
                                                                if (VDF_Backup[VDFRowIndex, Line].VariablenTyp == 8)
                                                                {
                                                                    VDF_Backup[VDFRowIndex, Line].Modus = 0;
                                                                }
                                                                if (Conversions.ToDouble(Source[11]) == 0)
                                                                    Source[11] = Conversions.ToString(1);
                                                                VDF_Backup[VDFRowIndex, Line].Kopplung = Conversions.ToByte(Source[11]);
                                                            }
                                                            catch (Exception ex)
                                                            {
                                                                ProjectData.SetProjectError(ex);
                                                                VDF_Backup[VDFRowIndex, Line].Kopplung = 1;
                                                                ProjectData.ClearProjectError();
                                                            }

                                                            break;
                                                        }
                                                }

                                                // The mode is set to 2 here whatever the switch
                                                // above stored, so the tests below apply the
                                                // ID-specific values again. KNX gets mode 0 and
                                                // interval 1. Type code 8 of the ID handled in the
                                                // try block gets mode 0. The ID that reads field 11
                                                // without a fallback takes fields 8 and 9 again.
                                                VDF_Backup[VDFRowIndex, Line].Modus = 2;

                                                if (Operators.CompareString(Source[1], "KNX", false) == 0)
                                                {
                                                    VDF_Backup[VDFRowIndex, Line].Modus = 0;
                                                    VDF_Backup[VDFRowIndex, Line].Intervall = 1;
                                                }

                                                if (Operators.CompareString(Source[1], "TWINCAT", false) == 0)
                                                {
                                                    if (VDF_Backup[VDFRowIndex, Line].VariablenTyp == 8)
                                                    {
                                                        VDF_Backup[VDFRowIndex, Line].Modus = 0;
                                                    }
                                                }

                                                if (Operators.CompareString(Source[1], "RDLC", false) == 0)
                                                {
                                                    VDF_Backup[VDFRowIndex, Line].Modus = (byte)Conversions.ToInteger(Source[8]);
                                                    VDF_Backup[VDFRowIndex, Line].Intervall = (byte)Conversions.ToInteger(Source[9]);
                                                }

                                                // Station, offset and data area of the first row are
                                                // always 0 in this case.
                                                VDF_Backup[VDFRowIndex, Line].StationsNR = 0;
                                                VDF_Backup[VDFRowIndex, Line].Offset = 0;
                                                VDF_Backup[VDFRowIndex, Line].DatenBereich = 0;

                                                // A two-row type fills the second row only when Line
                                                // + 2 is below 256. That row gets the quote-pair
                                                // name, count 0, offset 1, and the first row's
                                                // coupling and type. Its mode is 2 except for the
                                                // one ID that copies mode and interval from the
                                                // first row; the KNX test inside sets the first row
                                                // again.
                                                if (Anzahl == 2 && (Line + Anzahl) < 256)
                                                {
                                                    VDF_Backup[VDFRowIndex, Line + 1].GlobalName = "\"\"";
                                                    VDF_Backup[VDFRowIndex, Line + 1].Anzahl = (short)(Anzahl - 2);
                                                    VDF_Backup[VDFRowIndex, Line + 1].Kopplung = VDF_Backup[VDFRowIndex, Line].Kopplung;
                                                    VDF_Backup[VDFRowIndex, Line + 1].Modus = 2;
                                                    if (Operators.CompareString(Source[1], "KNX", false) == 0)
                                                    {
                                                        VDF_Backup[VDFRowIndex, Line].Modus = 0;
                                                        VDF_Backup[VDFRowIndex, Line].Intervall = 1;
                                                    }

                                                    if (Operators.CompareString(Source[1], "RDLC", false) == 0)
                                                    {
                                        // Modus und Intervall vom 1. übernehmen!
                                                        VDF_Backup[VDFRowIndex, Line + 1].Modus = VDF_Backup[VDFRowIndex, Line].Modus;
                                                        VDF_Backup[VDFRowIndex, Line + 1].Intervall = VDF_Backup[VDFRowIndex, Line].Intervall;
                                                    }
                                                    VDF_Backup[VDFRowIndex, Line + 1].VariablenTyp = Conversions.ToByte(Source[3]);
                                                    VDF_Backup[VDFRowIndex, Line + 1].StationsNR = 0;
                                                    VDF_Backup[VDFRowIndex, Line + 1].Offset = 1;
                                                    VDF_Backup[VDFRowIndex, Line + 1].DatenBereich = 0;
                                                }

                                                if (Anzahl > 2)
                                                {
                                                    if (Operators.CompareString(Source[1], "RDLC", false) == 0)
                                                    {
                                                        if (Line + Anzahl < 256)
                                                        {
                                                            int i0 = 1;
                                                            int t0 = Anzahl - 1;
                                                            for (int i4 = i0; i4 <= t0; i4++)
                                                            {
                                                                VDF_Backup[VDFRowIndex, Line + i4].GlobalName = "\"\"";
                                                                VDF_Backup[VDFRowIndex, Line + i4].Anzahl = (short)(Anzahl - i4 - 1);
                                                                VDF_Backup[VDFRowIndex, Line + i4].Kopplung = VDF_Backup[VDFRowIndex, Line].Kopplung;
                                                                VDF_Backup[VDFRowIndex, Line + i4].Modus = VDF_Backup[VDFRowIndex, Line + i4 - 1].Modus;
                                                                VDF_Backup[VDFRowIndex, Line + i4].VariablenTyp = VDF_Backup[VDFRowIndex, Line].VariablenTyp;
                                                                VDF_Backup[VDFRowIndex, Line + i4].StationsNR = 0;
                                                                VDF_Backup[VDFRowIndex, Line + i4].Offset = (short)i4;
                                                                VDF_Backup[VDFRowIndex, Line + i4].DatenBereich = 0;
                                                            }
                                                        }
                                                    }

                                                    // Follow-up rows take mode 2, or mode 0 for type
                                                    // code 8 under the ID tested in the inner check.
                                                    if (Operators.CompareString(Source[1], "OPC", false) == 0 || Operators.CompareString(Source[1], "TWINCAT", false) == 0)
                                                    {
                                                        if (Line + Anzahl < 256)
                                                        {
                                                            int i0 = 1;
                                                            int t0 = Anzahl - 1;
                                                            for (int i4 = i0; i4 <= t0; i4++)
                                                            {
                                                                VDF_Backup[VDFRowIndex, Line + i4].GlobalName = "\"\"";
                                                                VDF_Backup[VDFRowIndex, Line + i4].Anzahl = (short)(Anzahl - i4 - 1);
                                                                VDF_Backup[VDFRowIndex, Line + i4].Kopplung = VDF_Backup[VDFRowIndex, Line].Kopplung;
                                                                VDF_Backup[VDFRowIndex, Line + i4].Modus = 2;
                                                                if (Operators.CompareString(Source[1], "TWINCAT", false) == 0)
                                                                {
                                                                    if (VDF_Backup[VDFRowIndex, Line].VariablenTyp == 8)
                                                                    {
                                                                        VDF_Backup[VDFRowIndex, Line + i4].Modus = 0;
                                                                    }
                                                                }
                                                                VDF_Backup[VDFRowIndex, Line + i4].VariablenTyp = VDF_Backup[VDFRowIndex, Line].VariablenTyp;
                                                                VDF_Backup[VDFRowIndex, Line + i4].StationsNR = 0;
                                                                VDF_Backup[VDFRowIndex, Line + i4].Offset = (short)i4;
                                                                VDF_Backup[VDFRowIndex, Line + i4].DatenBereich = 0;
                                                            }
                                                        }
                                                    }
                                                }

                                                // Line moves by the full row count even when the
                                                // follow-up rows were not written.
                                                Line = Line + Anzahl;
                                                break;
                                            }
                                    }
                                }
                            }
                        }

                        // The row named here is the last one that received a bit name. Earlier bit
                        // rows were named when the address changed.
                        if (BitRow > -1)
                        {
                            string BitPrefix = CommonBitPrefix(VDFRowIndex, BitRow);
                            if (BitPrefix.Trim().Length > 0)
                            {
                                Gruppe_Einzel[0, BitRow].Value = BitPrefix.Replace("\"", "");
                                setGlobalName(VDFRowIndex, BitRow);
                            }
                        }

                        // Einzelgruppen ini-Werte wg. MultiPV direkt setzen
                        GruppenChange(VDFRowIndex);
                        
                        // Datenhint Duplicat anzeigen
                        if (DrooDingsList.Length > 0)
                        {
                            // The duplicate list gets a header and is shown once, after
                            // GruppenChange has run for the group.
                            DrooDingsList = "ITEM duplicated:" + Constants.vbCrLf + Constants.vbCrLf + DrooDingsList;
                            Interaction.MsgBox(DrooDingsList, MsgBoxStyle.Exclamation);
                        }
                    }
                }
            }
            else
            {
                // Everything in this branch runs in one try. Any exception is written to the error
                // log and shown, and the rest of this drop is abandoned.
                try
                {
                    if (InsertText != null && Operators.CompareString(InsertText, string.Empty, false) != 0)
                    {
                        // Zelle ermitteln und Startzelle ermitteln
                        {
                            var withBlock = Gruppe_Einzel;
                            // Here the screen point goes through PointToClient, which gives the
                            // same client coordinates as the subtraction used for VDF_INSERT
                            // blocks.
                            Point p = new Point(e.X, e.Y);
                            Point pp = withBlock.PointToClient(p);
                            DataGridView.HitTestInfo H = Gruppe_Einzel.HitTest(pp.X, pp.Y);
                            int Line = H.RowIndex;

                            // Drops outside the rows, where RowIndex is -1, do nothing.
                            if (Line >= 0 && Line < Gruppe_Einzel.RowCount)
                            {
                                // Column 5 of the target row must hold 0, and Conversion.Val also
                                // turns empty or non-numeric text into 0. Any other value shows
                                // the block message instead.
                                int ChildIndex = (int)Math.Round(Conversion.Val(Gruppe_Einzel[5, Line].Value));

                                if (ChildIndex == 0)
                                {
                                    if (dgvGroups.CurrentCell != null)
                                    {
                                        int VDFGroupIndex = dgvGroups.CurrentCell.RowIndex;
                                        // The text is "value|type" with an optional third part
                                        // giving a string length, such as "Temp|REAL" or
                                        // "Note|STRING|15".
                                        string[] Split = InsertText.Split('|');

                                        if (Split != null && Split.Length >= 2)
                                        {
                                            if (Split[0] != null && Split[1] != null)
                                            {
                                                string tempVal = Split[0].Trim();
                                                string tempTyp = Split[1].Trim();
                                                bool insert = true;

                                                // insert is always true, so each test is a
                                                // case-insensitive comparison of the type with one
                                                // name; "real" matches REAL.
                                                if (insert == (string.Compare(tempTyp, "BYTE", true) == 0))
                                                {
                                                    Gruppe_Einzel[0, Line].Value = tempVal;
                                                    // The channel and type cells are written only when
                                                    // they differ from the wanted values, so a cell that
                                                    // already holds them is not reassigned.
                                                    if (Operators.ConditionalCompareObjectNotEqual(Gruppe_Einzel[2, Line].Value, GlobalFile.Language.GetString("*Channelname_DBConnection"), false))
                                                    {
                                                        Gruppe_Einzel[2, Line].Value = GlobalFile.Language.GetString("*Channelname_DBConnection");
                                                    }

                                                    if (Operators.ConditionalCompareObjectNotEqual(Gruppe_Einzel[1, Line].Value, "BYTE", false))
                                                    {
                                                        Gruppe_Einzel[1, Line].Value = "BYTE";
                                                    }
                                                }
                                                else if (insert == (string.Compare(tempTyp, "BOOLEAN", true) == 0))
                                                {
                                                    Gruppe_Einzel[0, Line].Value = tempVal;
                                                    if (Operators.ConditionalCompareObjectNotEqual(Gruppe_Einzel[2, Line].Value, GlobalFile.Language.GetString("*Channelname_DBConnection"), false))
                                                    {
                                                        Gruppe_Einzel[2, Line].Value = GlobalFile.Language.GetString("*Channelname_DBConnection");
                                                    }

                                                    if (Operators.ConditionalCompareObjectNotEqual(Gruppe_Einzel[1, Line].Value, "BOOLEAN", false))
                                                    {
                                                        Gruppe_Einzel[1, Line].Value = "BOOLEAN";
                                                    }
                                                }
                                                else if (insert == (string.Compare(tempTyp, "WORD", true) == 0))
                                                {
                                                    Gruppe_Einzel[0, Line].Value = tempVal;
                                                    if (Operators.ConditionalCompareObjectNotEqual(Gruppe_Einzel[2, Line].Value, GlobalFile.Language.GetString("*Channelname_DBConnection"), false))
                                                    {
                                                        Gruppe_Einzel[2, Line].Value = GlobalFile.Language.GetString("*Channelname_DBConnection");
                                                    }

                                                    if (Operators.ConditionalCompareObjectNotEqual(Gruppe_Einzel[1, Line].Value, "WORD", false))
                                                    {
                                                        Gruppe_Einzel[1, Line].Value = "WORD";
                                                    }
                                                }
                                                else if (insert == (string.Compare(tempTyp, "INTEGER", true) == 0))
                                                {
                                                    Gruppe_Einzel[0, Line].Value = tempVal;
                                                    if (Operators.ConditionalCompareObjectNotEqual(Gruppe_Einzel[2, Line].Value, GlobalFile.Language.GetString("*Channelname_DBConnection"), false))
                                                    {
                                                        Gruppe_Einzel[2, Line].Value = GlobalFile.Language.GetString("*Channelname_DBConnection");
                                                    }

                                                    if (Operators.ConditionalCompareObjectNotEqual(Gruppe_Einzel[1, Line].Value, "INTEGER", false))
                                                    {
                                                        Gruppe_Einzel[1, Line].Value = "INTEGER";
                                                    }
                                                }
                                                else if (insert == (string.Compare(tempTyp, "DINT", true) == 0))
                                                {
                                                    // DINT needs two rows. Line must be below 255 so
                                                    // that Line + 1 exists, and
                                                    // CheckFollowingPVAddresses, whose result is
                                                    // compared with the rows needed, must report at
                                                    // least 2. Otherwise only a message appears and
                                                    // nothing is written.
                                                    if (Line < 255 && CheckFollowingPVAddresses((byte)Line, 2) >= 2)
                                                    {
                                                        Gruppe_Einzel[0, Line].Value = tempVal;
                                                        if (Operators.ConditionalCompareObjectNotEqual(Gruppe_Einzel[2, Line].Value, GlobalFile.Language.GetString("*Channelname_DBConnection"), false))
                                                        {
                                                            Gruppe_Einzel[2, Line].Value = GlobalFile.Language.GetString("*Channelname_DBConnection");
                                                        }

                                                        if (Operators.ConditionalCompareObjectNotEqual(Gruppe_Einzel[1, Line].Value, "DINT", false))
                                                        {
                                                            Gruppe_Einzel[1, Line].Value = "DINT";
                                                        }
                                                    }
                                                    else
                                                    {
                                                        Interaction.MsgBox(GlobalFile.Language.GetString("*DBFieldInsert_DINTError"), MsgBoxStyle.Information);
                                                    }
                                                }
                                                else if (insert == (string.Compare(tempTyp, "REAL", true) == 0))
                                                {
                                                    // REAL follows the same two-row rule with its own
                                                    // message.
                                                    if (Line < 255 && CheckFollowingPVAddresses((byte)Line, 2) >= 2)
                                                    {
                                                        Gruppe_Einzel[0, Line].Value = tempVal;
                                                        if (Operators.ConditionalCompareObjectNotEqual(Gruppe_Einzel[2, Line].Value, GlobalFile.Language.GetString("*Channelname_DBConnection"), false))
                                                        {
                                                            Gruppe_Einzel[2, Line].Value = GlobalFile.Language.GetString("*Channelname_DBConnection");
                                                        }

                                                        if (Operators.ConditionalCompareObjectNotEqual(Gruppe_Einzel[1, Line].Value, "REAL", false))
                                                        {
                                                            Gruppe_Einzel[1, Line].Value = "REAL";
                                                        }
                                                    }
                                                    else
                                                    {
                                                        Interaction.MsgBox(GlobalFile.Language.GetString("*DBFieldInsert_REALError"), MsgBoxStyle.Information);
                                                    }
                                                }
                                                else if (insert == (string.Compare(tempTyp, "STRING", true) == 0))
                                                {
                                                    bool isTrunced = false;
                                                    int allocPVs = 0;
                                                    int realLength = 0;
                                                    int segs = 0;

                                                    // The third part is a length in characters, and two
                                                    // characters fit one row. Lengths above 512 are cut
                                                    // to 512, odd lengths are rounded up, and then the
                                                    // length is halved: 15 becomes 16 and 8 rows, and
                                                    // 600 becomes 512 and 256 rows. A missing or
                                                    // non-numeric length gives 0, which is raised to one
                                                    // row below.
                                                    if (Split.Length >= 3 && Split[2] != null && int.TryParse(Split[2].Trim(), out segs))
                                                    {
                                                        realLength = segs;
                                                        if (segs > 512)
                                                        {
                                                            segs = 512;
                                                            isTrunced = true;
                                                        }

                                                        if (segs % 2 != 0)
                                                        {
                                                            segs = segs + 1;
                                                        }

                                                        segs = (int)Math.Round(segs / 2d);
                                                    }

                                                    if (segs < 1)
                                                    {
                                                        segs = 1;
                                                    }

                                                    if ((Line + segs) > 256)
                                                    {
                                                        segs = 256 - Line;
                                                        isTrunced = true;
                                                    }

                                                    // The result is the number of consecutive free rows
                                                    // from Line, and it decides how much of the string
                                                    // is placed.
                                                    int freeConsecutivePVs = CheckFollowingPVAddresses((byte)Line, segs);
                                                    // With enough free rows, the item is written with
                                                    // the full row count in column 6. With fewer but at
                                                    // least one, it is shrunk to the free rows and
                                                    // marked truncated. With none, nothing is written.
                                                    if (freeConsecutivePVs >= segs)
                                                    {
                                                        Gruppe_Einzel[0, Line].Value = tempVal;
                                                        if (Operators.ConditionalCompareObjectNotEqual(Gruppe_Einzel[2, Line].Value, GlobalFile.Language.GetString("*Channelname_DBConnection"), false))
                                                        {
                                                            Gruppe_Einzel[2, Line].Value = GlobalFile.Language.GetString("*Channelname_DBConnection");
                                                        }

                                                        if (Operators.ConditionalCompareObjectNotEqual(Gruppe_Einzel[1, Line].Value, "STRING", false))
                                                        {
                                                            Gruppe_Einzel[1, Line].Value = "STRING";
                                                        }

                                                        Gruppe_Einzel[6, Line].Value = segs;
                                                    }
                                                    else if ((freeConsecutivePVs < segs) && freeConsecutivePVs > 0)
                                                    {
                                                        isTrunced = true;
                                                        segs = freeConsecutivePVs;

                                                        Gruppe_Einzel[0, Line].Value = tempVal;
                                                        if (Operators.ConditionalCompareObjectNotEqual(Gruppe_Einzel[2, Line].Value, GlobalFile.Language.GetString("*Channelname_DBConnection"), false))
                                                        {
                                                            Gruppe_Einzel[2, Line].Value = GlobalFile.Language.GetString("*Channelname_DBConnection");
                                                        }

                                                        if (Operators.ConditionalCompareObjectNotEqual(Gruppe_Einzel[1, Line].Value, "STRING", false))
                                                        {
                                                            Gruppe_Einzel[1, Line].Value = "STRING";
                                                        }

                                                        Gruppe_Einzel[6, Line].Value = freeConsecutivePVs;
                                                    }

                                                    // The message replaces XXX with the dropped length
                                                    // and YYY with the characters that fit, two per row.
                                                    // Length 20 with six free rows reports 20 and 12.
                                                    if (isTrunced)
                                                    {
                                                        var msg = GlobalFile.Language.GetString("*DBFieldInsert_NotEnoughPVs").Replace("XXX", realLength.ToString());
                                                        var tval = "YYY";
                                                        Interaction.MsgBox(msg.Replace(tval, (segs * 2).ToString()), MsgBoxStyle.Information);
                                                    }
                                                }
                                                else
                                                {
                                                    // Any other type only sets the row name and leaves
                                                    // channel and type as they are.
                                                    Gruppe_Einzel[0, Line].Value = tempVal;
                                                }
                                            }
                                        }
                                        else
                                        {
                                            // Text without a bar becomes the row name after
                                            // trimming, and the other cells stay unchanged.
                                            Gruppe_Einzel[0, Line].Value = InsertText.Trim();
                                        }
                                    }
                                }
                                else
                                {
                                    // A non-zero value in column 5 blocks the drop on this row.
                                    Interaction.MsgBox(GlobalFile.Language.GetString("*DBFieldInsert_BlockError"), MsgBoxStyle.Information);
                                }
                            }
                        }
                    }
                }
                catch (Exception ex)
                {
                    ProjectData.SetProjectError(ex);
                    var excpt = ex;
                    GlobalFile.WriteToErrorLog(excpt.ToString());
                    Interaction.MsgBox(excpt.ToString(), MsgBoxStyle.Exclamation);
                    ProjectData.ClearProjectError();
                }
            }
            // Puts back the flag value saved at the start of the handler.
            GlobalFile.VarWiz_CreateGlobalnames = OldVarWiz;
        }

        /// <summary>
        /// Returns the longest leading text shared by the non-blank bit names of the given row, or
        /// "" when there are none. The first non-blank name is the starting prefix, and each later
        /// name shortens it to the characters both start with. Callers strip quote characters from
        /// the result before using it as the row name.
        /// </summary>
        private string CommonBitPrefix(int VDFRowIndex, int Line)
        {
            string tempAnt = "";
            for (int k = 0; k <= 15; k++)
            {
                string tt = VDF_Backup[VDFRowIndex, Line].BitNamen[k];
                if (tt == null || tt.Trim().Length == 0)
                    continue;
                if (tempAnt.Length == 0)
                {
                    tempAnt = tt;
                    continue;
                }
                int n = 0;
                // n counts matching leading characters: for "Lamp_On" and "Lamp_Off" the first six
                // match and 'n' differs from 'f', so n is 6 and the prefix becomes "Lamp_O".
                while (n < tt.Length && n < tempAnt.Length && tt[n] == tempAnt[n])
                    n = n + 1;
                if (n < tt.Length && n < tempAnt.Length)
                    tempAnt = tempAnt.Substring(0, n);
            }
            return tempAnt;
        }
	}
}
