/*
 * Copies the style settings edited on this form back into the first entry of _fields, but only
 * when that entry is a Feld_Schalter_V9. Its sub-entries 0, 1 and 2 are filled from three parallel
 * sets of controls, with the Normal, MouseOver and MouseDown suffixes, each set handled the same
 * way. A setting is written only when its control, grid cell, column or row carries a Tag of
 * boolean true; every other property of the field keeps its current value. Per-state values come
 * from grid columns counted by StateCount, and fonts come from grid rows counted by the project's
 * LanguageCount. Combo selections are turned into enum values by matching SelectedIndex against
 * the positions of localized names in _imageLayouts, _textImageRelations and _gradients.
 */
using System;
using System.Drawing;
using System.Runtime.CompilerServices;
using System.Windows.Forms;
using Microsoft.VisualBasic.CompilerServices;
using ValvoTra.Darstellung;
using TextImageRelation = ValvoTra.Darstellung.TextImageRelation;

namespace ValvoTra
{
    public partial class frmDarstellungV9
    {
        /// <summary>
        /// The grids must already be filled before this runs: each per-state grid needs at least
        /// StateCount columns, and each texts/fonts grid needs at least LanguageCount rows. The
        /// DataGridView indexers throw ArgumentOutOfRangeException if a column or row is missing,
        /// and nothing here catches it.
        /// </summary>
        void SaveStyles()
        {
            // If _fields is null or empty, or its first item is another type, the method returns
            // without touching anything. Only item 0 is ever read, even when _fields holds more
            // entries.
            if (_fields != null && _fields.Count > 0 && _fields[0] is Feld_Schalter_V9)
            {
                // The field is indexed with 0, 1 and 2 below. Each index has its own StateCount,
                // so the three blocks may loop over different numbers of states.
                var currentField = (Feld_Schalter_V9)_fields[0];
                // The loop bound is StateCount minus one, so a StateCount of zero skips the loop.
                // Each state is a column of the grid, because the DataGridView indexer takes the
                // column first and the row second.
                for (int i = 0, loopTo = currentField[0].StateCount - 1; i <= loopTo; i++)
                {
                    // Row 0 of the color grid holds the primary back color of state i. The cell's
                    // own Tag decides whether it is written, so the cells of one state are gated
                    // independently.
                    DataGridViewCell cell = dgvColorsNormal[i, 0];
                    if (cell.Tag is not null && cell.Tag is bool && object.Equals(cell.Tag, true))
                        currentField[0].set_PrimaryBackColor(i, cell.Style.BackColor);
                    // Row 1 holds the secondary back color of the same state.
                    cell = dgvColorsNormal[i, 1];
                    if (cell.Tag is not null && cell.Tag is bool && object.Equals(cell.Tag, true))
                        currentField[0].set_SecondaryBackColor(i, cell.Style.BackColor);
                    // Row 2 is the foreground color, yet the value is still read from the cell's
                    // Style.BackColor. All three rows keep their color as the cell background, so
                    // that is the value to read for every row.
                    cell = dgvColorsNormal[i, 2];
                    if (cell.Tag is not null && cell.Tag is bool && object.Equals(cell.Tag, true))
                        currentField[0].set_ForeColor(i, cell.Style.BackColor);
                }

                // Declared once and reused by the symbol loops and the shape loops of all three
                // blocks.
                DataGridViewCell cellSymbol;
                // Symbol cells are gated differently from color cells. The flag sits on the owning
                // column, and the cell's Tag must also hold a Point. If the flag is set but the
                // Tag holds something else, the state is skipped.
                for (int i = 0, loopTo1 = currentField[0].StateCount - 1; i <= loopTo1; i++)
                {
                    cellSymbol = dgvSymbolsNormal[i, 0];
                    if (cellSymbol.OwningColumn.Tag is not null && cellSymbol.OwningColumn.Tag is bool && object.Equals(cellSymbol.OwningColumn.Tag, true) && cellSymbol.Tag is not null && cellSymbol.Tag is Point)
                    {
                        // The Tag is unboxed, and a new Point with the same X and Y is passed to
                        // the field.
                        Point pt = (Point)cellSymbol.Tag;
                        currentField[0].set_Symbol(i, new Point(pt.X, pt.Y));
                    }
                }

                // This branch runs only when the combo's own Tag is true. Otherwise ImageLayout is
                // left as it is.
                if (cmbImageLayoutNormal.Tag is not null && cmbImageLayoutNormal.Tag is bool && object.Equals(cmbImageLayoutNormal.Tag, true))
                {
                    // SelectedIndex is compared with the position of each localized name in
                    // _imageLayouts, so the combo's items must be in the same order as that array.
                    // Example: if the Center name sits at position 1 of the array and the user
                    // picks item 1, the second comparison matches and Center is stored.
                    int idx = cmbImageLayoutNormal.SelectedIndex;
                    // The names are fetched from GlobalFile.Language at the moment of saving. If
                    // the language changes between filling the combo and saving, the positions may
                    // no longer line up.
                    if (idx == Array.IndexOf(_imageLayouts, GlobalFile.Language.GetString("*FieldImageLayout_Stretch")))
                        currentField[0].ImageLayout = FieldImageLayout.Stretch;
                    else if (idx == Array.IndexOf(_imageLayouts, GlobalFile.Language.GetString("*FieldImageLayout_Center")))
                        currentField[0].ImageLayout = FieldImageLayout.Center;
                    else if (idx == Array.IndexOf(_imageLayouts, GlobalFile.Language.GetString("*FieldImageLayout_None")))
                        currentField[0].ImageLayout = FieldImageLayout.None;
                    else
                        currentField[0].ImageLayout = FieldImageLayout.None;
                }

                // The same position-matching scheme maps the selected text/image relation. An
                // index that matches none of the four names falls back to UserDefined.
                if (cmbTextImageRelationNormal.Tag is not null && cmbTextImageRelationNormal.Tag is bool && object.Equals(cmbTextImageRelationNormal.Tag, true))
                {
                    int idx = cmbTextImageRelationNormal.SelectedIndex;
                    // The entry named ImageBehindText is stored as
                    // TextImageRelation.ImageAfterText. The alias at the top of the file makes
                    // TextImageRelation refer to the ValvoTra.Darstellung type, not the Windows
                    // Forms one.
                    if (idx == Array.IndexOf(_textImageRelations, GlobalFile.Language.GetString("*TextImageRelation_ImageBeforeText")))
                        currentField[0].TextImageRelation = TextImageRelation.ImageBeforeText;
                    else if (idx == Array.IndexOf(_textImageRelations, GlobalFile.Language.GetString("*TextImageRelation_ImageBehindText")))
                        currentField[0].TextImageRelation = TextImageRelation.ImageAfterText;
                    else if (idx == Array.IndexOf(_textImageRelations, GlobalFile.Language.GetString("*TextImageRelation_Overlay")))
                        currentField[0].TextImageRelation = TextImageRelation.Overlay;
                    else if (idx == Array.IndexOf(_textImageRelations, GlobalFile.Language.GetString("*TextImageRelation_User")))
                        currentField[0].TextImageRelation = TextImageRelation.UserDefined;
                    else
                        currentField[0].TextImageRelation = TextImageRelation.UserDefined;
                }

                // Gradient selection follows the same pattern. Any index that matches none of
                // Horizontal, Vertical or None, such as -1 when nothing is selected, stores None.
                if (cmbGradientNormal.Tag is not null && cmbGradientNormal.Tag is bool && object.Equals(cmbGradientNormal.Tag, true))
                {
                    int idx = cmbGradientNormal.SelectedIndex;
                    if (idx == Array.IndexOf(_gradients, GlobalFile.Language.GetString("*FieldGradient_Horizontal")))
                        currentField[0].Gradient = FieldGradient.Horizontal;
                    else if (idx == Array.IndexOf(_gradients, GlobalFile.Language.GetString("*FieldGradient_Vertical")))
                        currentField[0].Gradient = FieldGradient.Vertical;
                    else if (idx == Array.IndexOf(_gradients, GlobalFile.Language.GetString("*FieldGradient_None")))
                        currentField[0].Gradient = FieldGradient.None;
                    else
                        currentField[0].Gradient = FieldGradient.None;
                }

                // Only a flagged checkbox overwrites Transparent. An unflagged checkbox leaves the
                // field's current value, even if the box is checked.
                if (chkTransparentNormal.Tag is not null && chkTransparentNormal.Tag is bool && object.Equals(chkTransparentNormal.Tag, true))
                    currentField[0].Transparent = chkTransparentNormal.Checked;

                // The angle is stored as the combo's item position itself, not as a degree value.
                if (cmbWinkelNormal.Tag is not null && cmbWinkelNormal.Tag is bool && object.Equals(cmbWinkelNormal.Tag, true))
                {
                    // Indices 0 to 3 pass through unchanged after a cast to byte, so selecting
                    // item 2 stores Angle 2. Any other index, including -1, resets Angle to 0.
                    switch (cmbWinkelNormal.SelectedIndex)
                    {
                        case 0:
                        case 1:
                        case 2:
                        case 3:
                            {
                                currentField[0].Angle = (byte)cmbWinkelNormal.SelectedIndex;
                                break;
                            }

                        default:
                            {
                                currentField[0].Angle = 0;
                                break;
                            }
                    }
                }

                // Alignment uses fixed item positions instead of localized name lookups, so the
                // combo items must stay in the order Left, Center, Right.
                if (cmbAusrichtungNormal.Tag is not null && cmbAusrichtungNormal.Tag is bool && object.Equals(cmbAusrichtungNormal.Tag, true))
                {
                    // Index 0 gives Left, 1 gives Center and 2 gives Right. Anything else,
                    // including -1, also gives Left.
                    switch (cmbAusrichtungNormal.SelectedIndex)
                    {
                        case 0:
                            {
                                currentField[0].Alignment = TextImageAlignment.Left;
                                break;
                            }

                        case 1:
                            {
                                currentField[0].Alignment = TextImageAlignment.Center;
                                break;
                            }

                        case 2:
                            {
                                currentField[0].Alignment = TextImageAlignment.Right;
                                break;
                            }

                        default:
                            {
                                currentField[0].Alignment = TextImageAlignment.Left;
                                break;
                            }
                    }
                }

                // Shape cells are gated by their column's Tag, like symbols, but the value comes
                // from cell.Value rather than the Tag.
                for (int i = 0, loopTo2 = currentField[0].StateCount - 1; i <= loopTo2; i++)
                {
                    // The row is 0 and the column is the state index, matching the other per-state
                    // grids.
                    cellSymbol = dgvShapeNormal[i, 0];
                    if (cellSymbol.OwningColumn.Tag is not null && cellSymbol.OwningColumn.Tag is bool && object.Equals(cellSymbol.OwningColumn.Tag, true))
                        currentField[0][i] = (FieldShape)Array.IndexOf(_fieldShapes, RuntimeHelpers.GetObjectValue(cellSymbol.Value));
                }

                // These four variables are shared by the symbol and text rectangles of all three
                // blocks. Every branch below assigns each of them before it is compared, so no
                // value carries over from an earlier block.
                int x, y, w, h;
                // Each coordinate is taken from its numeric box only if that box is flagged;
                // otherwise the field's current value is kept. Example: with SymbolLocation at (5,
                // 5, 30, 20) and only the width box flagged at 40, the result is (5, 5, 40, 20).
                if (nudSymbolXNormal.Tag is not null && nudSymbolXNormal.Tag is bool && object.Equals(nudSymbolXNormal.Tag, true))
                    x = Convert.ToInt32(nudSymbolXNormal.Value);
                else
                    x = currentField[0].SymbolLocation.X;
                // Convert.ToInt32 on the decimal Value rounds to the nearest integer, with ties
                // going to the even number. A box showing 2.5 therefore yields 2.
                if (nudSymbolYNormal.Tag is not null && nudSymbolYNormal.Tag is bool && object.Equals(nudSymbolYNormal.Tag, true))
                    y = Convert.ToInt32(nudSymbolYNormal.Value);
                else
                    y = currentField[0].SymbolLocation.Y;
                if (nudSymbolWNormal.Tag is not null && nudSymbolWNormal.Tag is bool && object.Equals(nudSymbolWNormal.Tag, true))
                    w = Convert.ToInt32(nudSymbolWNormal.Value);
                else
                    w = currentField[0].SymbolLocation.Width;
                if (nudSymbolHNormal.Tag is not null && nudSymbolHNormal.Tag is bool && object.Equals(nudSymbolHNormal.Tag, true))
                    h = Convert.ToInt32(nudSymbolHNormal.Value);
                else
                    h = currentField[0].SymbolLocation.Height;
                // A new Rectangle is assigned only when at least one of the four parts differs
                // from the stored SymbolLocation, so the setter is not called when nothing
                // changed.
                if (!(x == currentField[0].SymbolLocation.X && y == currentField[0].SymbolLocation.Y && w == currentField[0].SymbolLocation.Width && h == currentField[0].SymbolLocation.Height))
                    currentField[0].SymbolLocation = new Rectangle(x, y, w, h);
                // The variables x and y are reused here for the text position. Width and height
                // play no part.
                if (nudTextXNormal.Tag is not null && nudTextXNormal.Tag is bool && object.Equals(nudTextXNormal.Tag, true))
                    x = Convert.ToInt32(nudTextXNormal.Value);
                else
                    x = currentField[0].TextLocation.X;
                if (nudTextYNormal.Tag is not null && nudTextYNormal.Tag is bool && object.Equals(nudTextYNormal.Tag, true))
                    y = Convert.ToInt32(nudTextYNormal.Value);
                else
                    y = currentField[0].TextLocation.Y;
                // As with the symbol rectangle, TextLocation is reassigned only when X or Y
                // actually differs.
                if (!(x == currentField[0].TextLocation.X && y == currentField[0].TextLocation.Y))
                    currentField[0].TextLocation = new Point(x, y);
                // Blink cells are gated by the cell's own Tag, like the color cells, not by the
                // column.
                for (int i = 0, loopTo3 = currentField[0].StateCount - 1; i <= loopTo3; i++)
                {
                    DataGridViewCell cell = dgvBlinkNormal[i, 0];
                    if (cell.Tag is not null && cell.Tag is bool && object.Equals(cell.Tag, true))
                    {
                        // cell.Value is typed object, so == compares references. The state blinks
                        // only when the cell holds the very same object as _BlinkYesImage; any
                        // other value, including null or an equal-looking image, clears Blink.
                        if (cell.Value == _BlinkYesImage)
                            currentField[0].set_Blink(i, true);
                        else
                            currentField[0].set_Blink(i, false);
                    }
                }

                // Declared once and reused by the text loops of all three blocks.
                DataGridViewColumn cellColumn;
                for (int i = 0, loopTo4 = currentField[0].StateCount - 1; i <= loopTo4; i++)
                {
                    // Row 0 of the texts/fonts grid carries one column per state. The column's Tag
                    // is the flag, and the cell's Tag must be a boxed int, which is passed as the
                    // state's text value.
                    DataGridViewCell cell = dgvTextsFontsNormal[i, 0];
                    cellColumn = dgvTextsFontsNormal.Columns[i];
                    if (cellColumn.Tag is not null && cellColumn.Tag is bool && object.Equals(cellColumn.Tag, true) && cell.Tag is not null && cell.Tag is int)
                        currentField[0].set_Text(i, Conversions.ToInteger(cell.Tag));
                }

                // Declared once and reused by the font loops of all three blocks.
                DataGridViewRow cellRow;
                // Fonts are looped by language, not by state. Each language is a row, and its font
                // sits in the grid's last column, so these cells are separate from the state
                // columns read just above.
                for (int i = 0, loopTo5 = GlobalFile.glbProject.LanguageCount - 1; i <= loopTo5; i++)
                {
                    // ColumnCount minus one selects the last column. If the grid had no columns,
                    // the index would be -1 and the indexer would throw.
                    DataGridViewCell cell = dgvTextsFontsNormal[dgvTextsFontsNormal.ColumnCount - 1, i];
                    cellRow = dgvTextsFontsNormal.Rows[i];
                    // Fonts are flagged per row instead of per column. The cell's Tag must hold a
                    // Font object.
                    if (cellRow.Tag is not null && cellRow.Tag is bool && object.Equals(cellRow.Tag, true) && cell.Tag is not null && cell.Tag is Font)
                        currentField[0].set_Font(i, new Font((Font)cell.Tag, ((Font)cell.Tag).Style));
                }

                // Sub-entry 1 is filled in the same order from the MouseOver controls. Its loops
                // use currentField[1].StateCount, which need not equal the count of sub-entry 0.
                for (int i = 0, loopTo6 = currentField[1].StateCount - 1; i <= loopTo6; i++)
                {
                    // The column is the state and the row picks the color kind, exactly as in the
                    // Normal color grid.
                    DataGridViewCell cell = dgvColorsMouseOver[i, 0];
                    if (cell.Tag is not null && cell.Tag is bool && object.Equals(cell.Tag, true))
                        currentField[1].set_PrimaryBackColor(i, cell.Style.BackColor);
                    // Row 1 is the secondary back color for this sub-entry.
                    cell = dgvColorsMouseOver[i, 1];
                    if (cell.Tag is not null && cell.Tag is bool && object.Equals(cell.Tag, true))
                        currentField[1].set_SecondaryBackColor(i, cell.Style.BackColor);
                    // Row 2 again reads the cell background as the foreground color.
                    cell = dgvColorsMouseOver[i, 2];
                    if (cell.Tag is not null && cell.Tag is bool && object.Equals(cell.Tag, true))
                        currentField[1].set_ForeColor(i, cell.Style.BackColor);
                }

                // The owning column's Tag and a Point in the cell's Tag are both required before
                // the symbol is written.
                for (int i = 0, loopTo7 = currentField[1].StateCount - 1; i <= loopTo7; i++)
                {
                    // The reused cellSymbol variable now points into the MouseOver symbol grid.
                    cellSymbol = dgvSymbolsMouseOver[i, 0];
                    if (cellSymbol.OwningColumn.Tag is not null && cellSymbol.OwningColumn.Tag is bool && object.Equals(cellSymbol.OwningColumn.Tag, true) && cellSymbol.Tag is not null && cellSymbol.Tag is Point)
                    {
                        // The unboxed Tag gives the symbol position for state i of sub-entry 1.
                        Point pt = (Point)cellSymbol.Tag;
                        currentField[1].set_Symbol(i, new Point(pt.X, pt.Y));
                    }
                }

                // The MouseOver image-layout combo is looked up against the same _imageLayouts
                // array as the Normal combo, so both combos need the same item order.
                if (cmbImageLayoutMouseOver.Tag is not null && cmbImageLayoutMouseOver.Tag is bool && object.Equals(cmbImageLayoutMouseOver.Tag, true))
                {
                    // Example: if the combo has no selection, idx is -1, and unless a name lookup
                    // also returns -1 the final branch stores None.
                    int idx = cmbImageLayoutMouseOver.SelectedIndex;
                    if (idx == Array.IndexOf(_imageLayouts, GlobalFile.Language.GetString("*FieldImageLayout_Stretch")))
                        currentField[1].ImageLayout = FieldImageLayout.Stretch;
                    else if (idx == Array.IndexOf(_imageLayouts, GlobalFile.Language.GetString("*FieldImageLayout_Center")))
                        currentField[1].ImageLayout = FieldImageLayout.Center;
                    else if (idx == Array.IndexOf(_imageLayouts, GlobalFile.Language.GetString("*FieldImageLayout_None")))
                        currentField[1].ImageLayout = FieldImageLayout.None;
                    else
                        currentField[1].ImageLayout = FieldImageLayout.None;
                }

                // The same relation mapping as above is applied here, with UserDefined as the
                // fallback.
                if (cmbTextImageRelationMouseOver.Tag is not null && cmbTextImageRelationMouseOver.Tag is bool && object.Equals(cmbTextImageRelationMouseOver.Tag, true))
                {
                    // The four localized names are looked up again here rather than reused from
                    // the Normal block.
                    int idx = cmbTextImageRelationMouseOver.SelectedIndex;
                    if (idx == Array.IndexOf(_textImageRelations, GlobalFile.Language.GetString("*TextImageRelation_ImageBeforeText")))
                        currentField[1].TextImageRelation = TextImageRelation.ImageBeforeText;
                    else if (idx == Array.IndexOf(_textImageRelations, GlobalFile.Language.GetString("*TextImageRelation_ImageBehindText")))
                        currentField[1].TextImageRelation = TextImageRelation.ImageAfterText;
                    else if (idx == Array.IndexOf(_textImageRelations, GlobalFile.Language.GetString("*TextImageRelation_Overlay")))
                        currentField[1].TextImageRelation = TextImageRelation.Overlay;
                    else if (idx == Array.IndexOf(_textImageRelations, GlobalFile.Language.GetString("*TextImageRelation_User")))
                        currentField[1].TextImageRelation = TextImageRelation.UserDefined;
                    else
                        currentField[1].TextImageRelation = TextImageRelation.UserDefined;
                }

                // Gradient falls back to None when the index matches none of the three names.
                if (cmbGradientMouseOver.Tag is not null && cmbGradientMouseOver.Tag is bool && object.Equals(cmbGradientMouseOver.Tag, true))
                {
                    // The index is read once and compared with up to three looked-up positions.
                    int idx = cmbGradientMouseOver.SelectedIndex;
                    if (idx == Array.IndexOf(_gradients, GlobalFile.Language.GetString("*FieldGradient_Horizontal")))
                        currentField[1].Gradient = FieldGradient.Horizontal;
                    else if (idx == Array.IndexOf(_gradients, GlobalFile.Language.GetString("*FieldGradient_Vertical")))
                        currentField[1].Gradient = FieldGradient.Vertical;
                    else if (idx == Array.IndexOf(_gradients, GlobalFile.Language.GetString("*FieldGradient_None")))
                        currentField[1].Gradient = FieldGradient.None;
                    else
                        currentField[1].Gradient = FieldGradient.None;
                }

                // The MouseOver checkbox's own Tag controls whether Transparent is written for
                // sub-entry 1.
                if (chkTransparentMouseOver.Tag is not null && chkTransparentMouseOver.Tag is bool && object.Equals(chkTransparentMouseOver.Tag, true))
                    currentField[1].Transparent = chkTransparentMouseOver.Checked;

                // The angle again stores the raw item position 0 to 3.
                if (cmbWinkelMouseOver.Tag is not null && cmbWinkelMouseOver.Tag is bool && object.Equals(cmbWinkelMouseOver.Tag, true))
                {
                    // Index 4 or higher, or -1, stores Angle 0.
                    switch (cmbWinkelMouseOver.SelectedIndex)
                    {
                        case 0:
                        case 1:
                        case 2:
                        case 3:
                            {
                                currentField[1].Angle = (byte)cmbWinkelMouseOver.SelectedIndex;
                                break;
                            }

                        default:
                            {
                                currentField[1].Angle = 0;
                                break;
                            }
                    }
                }

                // Alignment for sub-entry 1 uses the same fixed positions: 0 Left, 1 Center, 2
                // Right.
                if (cmbAusrichtungMouseOver.Tag is not null && cmbAusrichtungMouseOver.Tag is bool && object.Equals(cmbAusrichtungMouseOver.Tag, true))
                {
                    // Any other selection falls back to Left, the same value as index 0.
                    switch (cmbAusrichtungMouseOver.SelectedIndex)
                    {
                        case 0:
                            {
                                currentField[1].Alignment = TextImageAlignment.Left;
                                break;
                            }

                        case 1:
                            {
                                currentField[1].Alignment = TextImageAlignment.Center;
                                break;
                            }

                        case 2:
                            {
                                currentField[1].Alignment = TextImageAlignment.Right;
                                break;
                            }

                        default:
                            {
                                currentField[1].Alignment = TextImageAlignment.Left;
                                break;
                            }
                    }
                }

                // x is overwritten here, either by the flagged box or by sub-entry 1's own X, so
                // the value left from the Normal block is not reused.
                if (nudSymbolXMouseOver.Tag is not null && nudSymbolXMouseOver.Tag is bool && object.Equals(nudSymbolXMouseOver.Tag, true))
                    x = Convert.ToInt32(nudSymbolXMouseOver.Value);
                else
                    x = currentField[1].SymbolLocation.X;
                // y follows the same rule against sub-entry 1's SymbolLocation.
                if (nudSymbolYMouseOver.Tag is not null && nudSymbolYMouseOver.Tag is bool && object.Equals(nudSymbolYMouseOver.Tag, true))
                    y = Convert.ToInt32(nudSymbolYMouseOver.Value);
                else
                    y = currentField[1].SymbolLocation.Y;
                // The width comes from the box only if flagged, otherwise from the stored
                // rectangle.
                if (nudSymbolWMouseOver.Tag is not null && nudSymbolWMouseOver.Tag is bool && object.Equals(nudSymbolWMouseOver.Tag, true))
                    w = Convert.ToInt32(nudSymbolWMouseOver.Value);
                else
                    w = currentField[1].SymbolLocation.Width;
                // The height likewise defaults to the stored rectangle's Height.
                if (nudSymbolHMouseOver.Tag is not null && nudSymbolHMouseOver.Tag is bool && object.Equals(nudSymbolHMouseOver.Tag, true))
                    h = Convert.ToInt32(nudSymbolHMouseOver.Value);
                else
                    h = currentField[1].SymbolLocation.Height;
                // The new rectangle is assigned only when it differs from sub-entry 1's stored
                // SymbolLocation.
                if (!(x == currentField[1].SymbolLocation.X && y == currentField[1].SymbolLocation.Y && w == currentField[1].SymbolLocation.Width && h == currentField[1].SymbolLocation.Height))
                    currentField[1].SymbolLocation = new Rectangle(x, y, w, h);
                // The text position of sub-entry 1 is built from the MouseOver boxes with the same
                // fallbacks.
                if (nudTextXMouseOver.Tag is not null && nudTextXMouseOver.Tag is bool && object.Equals(nudTextXMouseOver.Tag, true))
                    x = Convert.ToInt32(nudTextXMouseOver.Value);
                else
                    x = currentField[1].TextLocation.X;
                // An unflagged Y box keeps the stored TextLocation.Y.
                if (nudTextYMouseOver.Tag is not null && nudTextYMouseOver.Tag is bool && object.Equals(nudTextYMouseOver.Tag, true))
                    y = Convert.ToInt32(nudTextYMouseOver.Value);
                else
                    y = currentField[1].TextLocation.Y;
                // TextLocation is assigned only on a real change.
                if (!(x == currentField[1].TextLocation.X && y == currentField[1].TextLocation.Y))
                    currentField[1].TextLocation = new Point(x, y);
                // Blink is set per state from the MouseOver blink grid, with the flag on each
                // cell.
                for (int i = 0, loopTo8 = currentField[1].StateCount - 1; i <= loopTo8; i++)
                {
                    // The column is the state index and the row is always 0.
                    DataGridViewCell cell = dgvBlinkMouseOver[i, 0];
                    if (cell.Tag is not null && cell.Tag is bool && object.Equals(cell.Tag, true))
                    {
                        // Reference equality with _BlinkYesImage decides between true and false; a
                        // flagged cell always writes one of the two.
                        if (cell.Value == _BlinkYesImage)
                            currentField[1].set_Blink(i, true);
                        else
                            currentField[1].set_Blink(i, false);
                    }
                }

                // The text index of each MouseOver state is stored when its column is flagged and
                // its cell's Tag is an int.
                for (int i = 0, loopTo9 = currentField[1].StateCount - 1; i <= loopTo9; i++)
                {
                    // The cell value is not used; only its Tag carries the number.
                    DataGridViewCell cell = dgvTextsFontsMouseOver[i, 0];
                    cellColumn = dgvTextsFontsMouseOver.Columns[i];
                    if (cellColumn.Tag is not null && cellColumn.Tag is bool && object.Equals(cellColumn.Tag, true) && cell.Tag is not null && cell.Tag is int)
                        currentField[1].set_Text(i, Conversions.ToInteger(cell.Tag));
                }

                // The MouseOver fonts are read per language row from the last column of this grid.
                for (int i = 0, loopTo10 = GlobalFile.glbProject.LanguageCount - 1; i <= loopTo10; i++)
                {
                    // The column position is taken from the MouseOver grid's own ColumnCount.
                    DataGridViewCell cell = dgvTextsFontsMouseOver[dgvTextsFontsMouseOver.ColumnCount - 1, i];
                    cellRow = dgvTextsFontsMouseOver.Rows[i];
                    // A new Font is built from the stored one with its own style, so the field
                    // receives a separate Font object.
                    if (cellRow.Tag is not null && cellRow.Tag is bool && object.Equals(cellRow.Tag, true) && cell.Tag is not null && cell.Tag is Font)
                        currentField[1].set_Font(i, new Font((Font)cell.Tag, ((Font)cell.Tag).Style));
                }

                // Sub-entry 2 is filled from the MouseDown controls with the same steps, bounded
                // by its own StateCount.
                for (int i = 0, loopTo11 = currentField[2].StateCount - 1; i <= loopTo11; i++)
                {
                    // Row 0 holds the primary back color, gated by the cell's Tag.
                    DataGridViewCell cell = dgvColorsMouseDown[i, 0];
                    if (cell.Tag is not null && cell.Tag is bool && object.Equals(cell.Tag, true))
                        currentField[2].set_PrimaryBackColor(i, cell.Style.BackColor);
                    // Row 1 holds the secondary back color.
                    cell = dgvColorsMouseDown[i, 1];
                    if (cell.Tag is not null && cell.Tag is bool && object.Equals(cell.Tag, true))
                        currentField[2].set_SecondaryBackColor(i, cell.Style.BackColor);
                    // Row 2 is the foreground color, read from the cell's background style.
                    cell = dgvColorsMouseDown[i, 2];
                    if (cell.Tag is not null && cell.Tag is bool && object.Equals(cell.Tag, true))
                        currentField[2].set_ForeColor(i, cell.Style.BackColor);
                }

                // MouseDown symbols need both the column flag and a Point Tag on the cell.
                for (int i = 0, loopTo12 = currentField[2].StateCount - 1; i <= loopTo12; i++)
                {
                    // cellSymbol is reassigned to the MouseDown symbol grid.
                    cellSymbol = dgvSymbolsMouseDown[i, 0];
                    if (cellSymbol.OwningColumn.Tag is not null && cellSymbol.OwningColumn.Tag is bool && object.Equals(cellSymbol.OwningColumn.Tag, true) && cellSymbol.Tag is not null && cellSymbol.Tag is Point)
                    {
                        // The Point from the Tag becomes the symbol of state i in sub-entry 2.
                        Point pt = (Point)cellSymbol.Tag;
                        currentField[2].set_Symbol(i, new Point(pt.X, pt.Y));
                    }
                }

                // The position-matching scheme against _imageLayouts is used a third time, for
                // sub-entry 2.
                if (cmbImageLayoutMouseDown.Tag is not null && cmbImageLayoutMouseDown.Tag is bool && object.Equals(cmbImageLayoutMouseDown.Tag, true))
                {
                    // An index that matches none of the three names stores None.
                    int idx = cmbImageLayoutMouseDown.SelectedIndex;
                    if (idx == Array.IndexOf(_imageLayouts, GlobalFile.Language.GetString("*FieldImageLayout_Stretch")))
                        currentField[2].ImageLayout = FieldImageLayout.Stretch;
                    else if (idx == Array.IndexOf(_imageLayouts, GlobalFile.Language.GetString("*FieldImageLayout_Center")))
                        currentField[2].ImageLayout = FieldImageLayout.Center;
                    else if (idx == Array.IndexOf(_imageLayouts, GlobalFile.Language.GetString("*FieldImageLayout_None")))
                        currentField[2].ImageLayout = FieldImageLayout.None;
                    else
                        currentField[2].ImageLayout = FieldImageLayout.None;
                }

                // The relation mapping for sub-entry 2 also stores ImageAfterText for the
                // ImageBehindText name.
                if (cmbTextImageRelationMouseDown.Tag is not null && cmbTextImageRelationMouseDown.Tag is bool && object.Equals(cmbTextImageRelationMouseDown.Tag, true))
                {
                    // Any unmatched index results in UserDefined.
                    int idx = cmbTextImageRelationMouseDown.SelectedIndex;
                    if (idx == Array.IndexOf(_textImageRelations, GlobalFile.Language.GetString("*TextImageRelation_ImageBeforeText")))
                        currentField[2].TextImageRelation = TextImageRelation.ImageBeforeText;
                    else if (idx == Array.IndexOf(_textImageRelations, GlobalFile.Language.GetString("*TextImageRelation_ImageBehindText")))
                        currentField[2].TextImageRelation = TextImageRelation.ImageAfterText;
                    else if (idx == Array.IndexOf(_textImageRelations, GlobalFile.Language.GetString("*TextImageRelation_Overlay")))
                        currentField[2].TextImageRelation = TextImageRelation.Overlay;
                    else if (idx == Array.IndexOf(_textImageRelations, GlobalFile.Language.GetString("*TextImageRelation_User")))
                        currentField[2].TextImageRelation = TextImageRelation.UserDefined;
                    else
                        currentField[2].TextImageRelation = TextImageRelation.UserDefined;
                }

                // The gradient for sub-entry 2 is set only when the MouseDown combo's Tag is true.
                if (cmbGradientMouseDown.Tag is not null && cmbGradientMouseDown.Tag is bool && object.Equals(cmbGradientMouseDown.Tag, true))
                {
                    // Horizontal, Vertical and None are matched in that order, and an unmatched
                    // index gives None.
                    int idx = cmbGradientMouseDown.SelectedIndex;
                    if (idx == Array.IndexOf(_gradients, GlobalFile.Language.GetString("*FieldGradient_Horizontal")))
                        currentField[2].Gradient = FieldGradient.Horizontal;
                    else if (idx == Array.IndexOf(_gradients, GlobalFile.Language.GetString("*FieldGradient_Vertical")))
                        currentField[2].Gradient = FieldGradient.Vertical;
                    else if (idx == Array.IndexOf(_gradients, GlobalFile.Language.GetString("*FieldGradient_None")))
                        currentField[2].Gradient = FieldGradient.None;
                    else
                        currentField[2].Gradient = FieldGradient.None;
                }

                // Transparent for sub-entry 2 follows the MouseDown checkbox when that checkbox is
                // flagged.
                if (chkTransparentMouseDown.Tag is not null && chkTransparentMouseDown.Tag is bool && object.Equals(chkTransparentMouseDown.Tag, true))
                    currentField[2].Transparent = chkTransparentMouseDown.Checked;

                // The angle byte for sub-entry 2 is the selected position when it is 0 to 3.
                if (cmbWinkelMouseDown.Tag is not null && cmbWinkelMouseDown.Tag is bool && object.Equals(cmbWinkelMouseDown.Tag, true))
                {
                    // Other positions reset the angle to 0.
                    switch (cmbWinkelMouseDown.SelectedIndex)
                    {
                        case 0:
                        case 1:
                        case 2:
                        case 3:
                            {
                                currentField[2].Angle = (byte)cmbWinkelMouseDown.SelectedIndex;
                                break;
                            }

                        default:
                            {
                                currentField[2].Angle = 0;
                                break;
                            }
                    }
                }

                // The alignment for sub-entry 2 maps positions 0, 1 and 2 to Left, Center and
                // Right.
                if (cmbAusrichtungMouseDown.Tag is not null && cmbAusrichtungMouseDown.Tag is bool && object.Equals(cmbAusrichtungMouseDown.Tag, true))
                {
                    // A missing or larger selection stores Left.
                    switch (cmbAusrichtungMouseDown.SelectedIndex)
                    {
                        case 0:
                            {
                                currentField[2].Alignment = TextImageAlignment.Left;
                                break;
                            }

                        case 1:
                            {
                                currentField[2].Alignment = TextImageAlignment.Center;
                                break;
                            }

                        case 2:
                            {
                                currentField[2].Alignment = TextImageAlignment.Right;
                                break;
                            }

                        default:
                            {
                                currentField[2].Alignment = TextImageAlignment.Left;
                                break;
                            }
                    }
                }

                // The symbol rectangle of sub-entry 2 is assembled from the MouseDown boxes, each
                // falling back to the stored value.
                if (nudSymbolXMouseDown.Tag is not null && nudSymbolXMouseDown.Tag is bool && object.Equals(nudSymbolXMouseDown.Tag, true))
                    x = Convert.ToInt32(nudSymbolXMouseDown.Value);
                else
                    x = currentField[2].SymbolLocation.X;
                // An unflagged Y box keeps sub-entry 2's stored Y.
                if (nudSymbolYMouseDown.Tag is not null && nudSymbolYMouseDown.Tag is bool && object.Equals(nudSymbolYMouseDown.Tag, true))
                    y = Convert.ToInt32(nudSymbolYMouseDown.Value);
                else
                    y = currentField[2].SymbolLocation.Y;
                // An unflagged W box keeps the stored Width.
                if (nudSymbolWMouseDown.Tag is not null && nudSymbolWMouseDown.Tag is bool && object.Equals(nudSymbolWMouseDown.Tag, true))
                    w = Convert.ToInt32(nudSymbolWMouseDown.Value);
                else
                    w = currentField[2].SymbolLocation.Width;
                // An unflagged H box keeps the stored Height.
                if (nudSymbolHMouseDown.Tag is not null && nudSymbolHMouseDown.Tag is bool && object.Equals(nudSymbolHMouseDown.Tag, true))
                    h = Convert.ToInt32(nudSymbolHMouseDown.Value);
                else
                    h = currentField[2].SymbolLocation.Height;
                // The rectangle is written only when at least one part changed.
                if (!(x == currentField[2].SymbolLocation.X && y == currentField[2].SymbolLocation.Y && w == currentField[2].SymbolLocation.Width && h == currentField[2].SymbolLocation.Height))
                    currentField[2].SymbolLocation = new Rectangle(x, y, w, h);
                // The text X of sub-entry 2 comes from the flagged box or the stored TextLocation.
                if (nudTextXMouseDown.Tag is not null && nudTextXMouseDown.Tag is bool && object.Equals(nudTextXMouseDown.Tag, true))
                    x = Convert.ToInt32(nudTextXMouseDown.Value);
                else
                    x = currentField[2].TextLocation.X;
                // The text Y follows the same fallback.
                if (nudTextYMouseDown.Tag is not null && nudTextYMouseDown.Tag is bool && object.Equals(nudTextYMouseDown.Tag, true))
                    y = Convert.ToInt32(nudTextYMouseDown.Value);
                else
                    y = currentField[2].TextLocation.Y;
                // The new Point is assigned only when it differs from the stored TextLocation.
                if (!(x == currentField[2].TextLocation.X && y == currentField[2].TextLocation.Y))
                    currentField[2].TextLocation = new Point(x, y);
                // Each flagged MouseDown blink cell writes true or false for its state.
                for (int i = 0, loopTo13 = currentField[2].StateCount - 1; i <= loopTo13; i++)
                {
                    // The cell sits in row 0 under the state's column.
                    DataGridViewCell cell = dgvBlinkMouseDown[i, 0];
                    if (cell.Tag is not null && cell.Tag is bool && object.Equals(cell.Tag, true))
                    {
                        // Only the exact _BlinkYesImage object counts as blinking.
                        if (cell.Value == _BlinkYesImage)
                            currentField[2].set_Blink(i, true);
                        else
                            currentField[2].set_Blink(i, false);
                    }
                }

                // The text indices of sub-entry 2 come from the Tag of row-0 cells in flagged
                // columns.
                for (int i = 0, loopTo14 = currentField[2].StateCount - 1; i <= loopTo14; i++)
                {
                    // The column object is read separately because the flag sits on the column,
                    // not on the cell.
                    DataGridViewCell cell = dgvTextsFontsMouseDown[i, 0];
                    cellColumn = dgvTextsFontsMouseDown.Columns[i];
                    if (cellColumn.Tag is not null && cellColumn.Tag is bool && object.Equals(cellColumn.Tag, true) && cell.Tag is not null && cell.Tag is int)
                        currentField[2].set_Text(i, Conversions.ToInteger(cell.Tag));
                }

                // The MouseDown fonts are read per language row, and the row's Tag acts as the
                // flag.
                for (int i = 0, loopTo15 = GlobalFile.glbProject.LanguageCount - 1; i <= loopTo15; i++)
                {
                    // The cell is taken from the MouseDown grid, at a column position computed
                    // from the MouseOver grid's ColumnCount.
                    DataGridViewCell cell = dgvTextsFontsMouseDown[dgvTextsFontsMouseOver.ColumnCount - 1, i];
                    // The row's Tag, not the cell's Tag, decides whether this language's font is
                    // saved.
                    cellRow = dgvTextsFontsMouseDown.Rows[i];
                    // A copy of the font is made with the same style and stored for language i of
                    // sub-entry 2.
                    if (cellRow.Tag is not null && cellRow.Tag is bool && object.Equals(cellRow.Tag, true) && cell.Tag is not null && cell.Tag is Font)
                        currentField[2].set_Font(i, new Font((Font)cell.Tag, ((Font)cell.Tag).Style));
                }
            }
        }
    }
}
