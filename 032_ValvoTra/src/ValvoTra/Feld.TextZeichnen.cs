/*
 * Provides the text drawing and font scaling helpers shared by the Feld controls, plus a factory
 * that turns a localized field type name into a new control instance. DrawStringWordWrapped
 * estimates how many characters fit in a row, has WordWrapped_String join the wrapped rows with
 * "|", splits them again, centers the block vertically in the Breite by Höhe box, rotates the
 * Graphics for angles 1 to 3 and draws each row left, centered or right aligned. DrawStringRotated
 * draws one trimmed line after translating and rotating the Graphics, then undoes both steps.
 * ResizeFont rescales the Sprache font or fonts of the concrete subclass through CLng6, which
 * keeps each size at 6 or more. Exceptions in the two drawing methods are written to the error log
 * instead of being thrown.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

namespace ValvoTra
{
    public abstract partial class Feld : PictureBox
    {
        /// <summary>
        /// Wraps sText into rows of lRowWidth characters where a break character allows it and
        /// returns them joined by the trimmed sSplitChar. For each row it looks at position
        /// lRowWidth and walks backwards to a blank, '.', '?', '!', ',' or, when bMinChar is true,
        /// '-', and cuts after that character, so punctuation stays at the end of the upper row.
        /// Example with width 8: "Hello world again" is cut at the blank in position 6 to "Hello",
        /// then "world again" at its blank in position 6 to "world", giving "Hello|world|again".
        /// </summary>
        public string WordWrapped_String(string sText, int lRowWidth, string sSplitChar, bool bMinChar)
        {
            // Set when the current row has no break character; it ends the loop so the rest of the
            // text is appended unbroken.
            bool bFinished = false;
            string sResult = "";
            string sCopyText;
            int lCheckChar;
            string sCheckChar;
            try
            {
                // Leading and trailing blanks are removed first, so they count neither toward the
                // length test nor as break points at the edges.
                sText = Strings.Trim(sText);
                // Text that already fits in one row is returned trimmed and without any split
                // character.
                if (Strings.Len(sText) > lRowWidth)
                {
                    sCopyText = sText;
                    // Scanning starts at the last position a row may hold; positions are 1-based,
                    // as Strings.Mid expects.
                    lCheckChar = lRowWidth;
                    // The loop runs while the remaining text is longer than a row and no
                    // unbreakable row was met; each pass either cuts a row or moves the cut point
                    // one position left.
                    while (Strings.Len(sCopyText) > lRowWidth & !bFinished)
                    {
                        // lCheckChar reaches 0 only when every position of the current row was
                        // checked without finding a break character.
                        if (lCheckChar > 0)
                        {
                            // A blank trims to an empty string, which is how spaces are recognized
                            // as break points.
                            sCheckChar = Strings.Trim(Strings.Mid(sCopyText, lCheckChar, 1));
                            // The hyphen counts only when bMinChar is set, so hyphenated words are
                            // split only on request.
                            if (sCheckChar == "" | sCheckChar == "." | sCheckChar == "?" | sCheckChar == "!" | sCheckChar == "," | (bMinChar & sCheckChar == "-"))
                            {
                                // The row takes everything up to and including the break
                                // character, trimmed, followed by the split character.
                                sResult = sResult + Strings.Trim(Strings.Left(sCopyText, lCheckChar)) + Strings.Trim(sSplitChar);
                                // The text after the break character becomes the new working text;
                                // trimming drops the blank that caused the cut, so the next row
                                // does not begin with it.
                                sCopyText = Strings.Trim(Strings.Right(sCopyText, Strings.Len(sCopyText) - lCheckChar));
                                // Each new row is searched again from the full width.
                                lCheckChar = lRowWidth;
                            }
                            else
                            {
                                // No break at this position, so the cut point moves one character
                                // to the left.
                                lCheckChar = lCheckChar - 1;
                            }
                        }
                        else if (Strings.Len(sCopyText) > 0)
                        {
                            // Reached position 0 without a break character, e.g. a word longer
                            // than the row: wrapping stops and the rest is kept as one over-long
                            // row. With width 5, "abc Superlongword" yields "abc|Superlongword".
                            bFinished = true;
                        }
                    }
                    // Whatever remains after the loop, either a row that fits or the unbroken
                    // rest, becomes the last row with no split character after it.
                    sResult = sResult + Strings.Trim(sCopyText);
                }
                else
                {
                    sResult = sText;
                }
            }
            catch (Exception exc)
            {
                // The exception is cleared without logging; the method then returns whatever rows
                // were built before the failure.
                ProjectData.SetProjectError(exc);
                Exception ex = exc;
                ProjectData.ClearProjectError();
            }

            // Removes one trailing split character so a later Split does not yield an empty last
            // row; the test matches only when sSplitChar is a single character, as the "|" used by
            // DrawStringWordWrapped is.
            if (Strings.Right(sResult, 1) == sSplitChar)
            {
                sResult = Strings.Left(sResult, sResult.Length - 1);
            }
            return sResult;
        }

        /// <summary>
        /// Draws one line of text in the foreground color at X, y with an optional rotation and
        /// restores the Graphics transform afterwards, so a transform the caller set stays in
        /// effect. Nothing is drawn for a null Graphics or for null, empty or blank text.
        /// </summary>
        public void DrawStringRotated(ref Graphics m_Graphics, string strText, int X, int y, Color Vordergrundfarbe, ref Font fnt, int angle)
        {
            try
            {
                // The guard skips the whole call, including brush creation, when there is nothing
                // to draw on or nothing to draw.
                if (m_Graphics is not null && strText is not null && strText != string.Empty)
                {
                    float wOffset = 0f;
                    float hOffset = 0f;
                    // The brush is created before the blank check below and disposed after it,
                    // whether or not text was drawn.
                    Brush m_Brush = new SolidBrush(Vordergrundfarbe);
                    // Text made only of blanks passes the guard above but becomes empty here and
                    // draws nothing.
                    strText = strText.Trim();
                    if (strText != string.Empty)
                    {
                        // Float copies of the start point receive the size offsets; the same
                        // values are used to undo the translation afterwards.
                        float x = X;
                        float yy = y;

                        int localAngle = angle;
                        // For angle values 90, 180 and 270 the origin is moved by the measured
                        // one-line text size: 90 adds the text height to x, 180 adds the width to
                        // x and the height to y, 270 adds the width to y. Other values keep X and
                        // y.
                        if (localAngle == 90)
                        {
                            x += m_Graphics.MeasureString(strText, fnt).Height;
                        }
                        else if (localAngle == 180)
                        {
                            x += m_Graphics.MeasureString(strText, fnt).Width;
                            yy += m_Graphics.MeasureString(strText, fnt).Height;
                        }
                        else if (localAngle == 270)
                        {
                            yy += m_Graphics.MeasureString(strText, fnt).Width;
                        }

                        // move the point of origin, thereafter rotate and write text
                        m_Graphics.TranslateTransform(x, yy);

                        // Only angle values 1, 2 and 3 rotate, by 270, 180 and 90 degrees; any
                        // other value leaves the text horizontal. The rotation turns around the
                        // translated origin.
                        switch (angle - 1)
                        {
                            case 0:
                                {
                                    m_Graphics.RotateTransform(270f);
                                    break;
                                }

                            case 1:
                                {
                                    m_Graphics.RotateTransform(180f);
                                    break;
                                }

                            case 2:
                                {
                                    m_Graphics.RotateTransform(90f);
                                    break;
                                }
                        }

                        // The text is drawn at 0, 0 of the moved and rotated coordinate system;
                        // both offsets stay zero in this method.
                        m_Graphics.DrawString(strText, fnt, m_Brush, wOffset, hOffset);
                        // Rotating by the complement (90 after 270, 180 after 180, 270 after 90)
                        // completes a full turn, which cancels the earlier rotation before the
                        // translation is reversed.
                        switch (angle - 1)
                        {
                            case 0:
                                {
                                    m_Graphics.RotateTransform(90f);
                                    break;
                                }

                            case 1:
                                {
                                    m_Graphics.RotateTransform(180f);
                                    break;
                                }

                            case 2:
                                {
                                    m_Graphics.RotateTransform(270f);
                                    break;
                                }
                        }

                        // Reversing the translation last restores the transform present on entry,
                        // because GDI+ prepends each translation and rotation by default;
                        // translating back before the counter-rotation would move along the
                        // rotated axes instead.
                        m_Graphics.TranslateTransform(x * -1f, yy * -1f);
                    }

                    // Each call creates its own brush and releases it here.
                    m_Brush.Dispose();
                }
            }
            catch (Exception exc)
            {
                // The error is logged through GlobalFile.WriteToErrorLog and not rethrown to the
                // caller.
                ProjectData.SetProjectError(exc);
                Exception ex = exc;
                GlobalFile.WriteToErrorLog(ex.ToString());
                ProjectData.ClearProjectError();
            }
        }

        /// <summary>
        /// Draws strText wrapped into rows inside a Breite by Höhe box with the given font and
        /// color. Ausrichtung 1 centers each row, 2 aligns it right and any other value keeps it
        /// left; angle 0 is horizontal, while 1, 2 and 3 rotate the block by 270, 180 and 90
        /// degrees. The block is centered vertically. When the guard passes, the method ends with
        /// ResetTransform, which also clears any transform the Graphics carried when the call
        /// started.
        /// </summary>
        public void DrawStringWordWrapped(ref Graphics m_Graphics, string strText, int X, int y, int Breite, int Höhe, Color Vordergrundfarbe, ref Font fnt, int Ausrichtung, int angle)
        {
            try
            {
                if (m_Graphics is not null && strText is not null && strText != string.Empty)
                {
                    // wOffset holds the horizontal alignment offset and hOffset the offset of the
                    // current row; both are added to X and y when drawing.
                    float wOffset = 0f;
                    float hOffset = 0f;
                    Brush m_Brush = new SolidBrush(Vordergrundfarbe);
                    strText = Strings.Trim(strText);
                    if (strText != string.Empty)
                    {
                        // calculate the average character width
                        int sLen = Strings.Len(strText);
                        // Measures the whole text on one line; its width serves for the average
                        // character width below and for aligning text that ends up as a single
                        // row.
                        var stringDimensions = m_Graphics.MeasureString(strText, fnt);
                        // Despite its name this is the average character width: 200 pixels for 20
                        // characters gives 10.
                        float sHeight = stringDimensions.Width / sLen;

                        // calculate the maximum rowwidth and split sText
                        int lRowwidth;
                        // Angles 0 and 2 run the rows along Breite, angles 1 and 3 along Höhe.
                        // With 10 pixels per character and Breite 83, the quotient 8.3 becomes a
                        // row width of 8 characters.
                        if (angle == 0 | angle == 2)
                        {
                            // default position
                            lRowwidth = Conversions.ToInteger(Breite / sHeight);
                        }
                        else
                        {
                            // rotated 90 degree
                            lRowwidth = Conversions.ToInteger(Höhe / sHeight);
                        }

                        // The split character links WordWrapped_String with the Split below; a "|"
                        // already inside strText also starts a new row.
                        string strSplitChar = "|";
                        // Passing true lets rows also break after a hyphen.
                        string Textblock1 = WordWrapped_String(strText, lRowwidth, strSplitChar, true);
                        // Splits the wrapped text back into rows; -1 sets no limit on the number
                        // of pieces, and matching is binary.
                        string[] TextSplit = Strings.Split(Textblock1, strSplitChar, -1, CompareMethod.Binary);
                        Textblock1 = "";

                        // Calculate the necessary height
                        var textSize = TextRenderer.MeasureText(strText, fnt);
                        // TextRenderer measures the full text without wrapping, so this is the
                        // height of one row in this font; it drives both the vertical centering
                        // and the row step.
                        int fontHeight = textSize.Height;

                        // calculate the vertical offset (linefeed)
                        if (angle == 0 | angle == 2)
                        {
                            // default position
                            if (TextSplit.Length > 1)
                            {
                                // Centers n rows of fontHeight in Höhe and lifts them by one more
                                // pixel: Höhe 60, 3 rows and fontHeight 14 give (60 - 42) / 2 - 1
                                // = 8 added to y.
                                y += Conversions.ToInteger(Math.Round((Höhe - TextSplit.Length * fontHeight) / 2.0d - 1.0d));
                            }
                            else
                            {
                                // A single row is centered without the extra pixel: Höhe 60 and
                                // fontHeight 14 give 23.
                                y += Conversions.ToInteger(Math.Round((Höhe - fontHeight) / 2.0d));
                            }
                        }
                        // rotated 90 degree
                        else if (TextSplit.Length > 1)
                        {
                            // For rotated text the block's height runs across Breite, so Breite
                            // takes the place of Höhe in the same formula.
                            y += Conversions.ToInteger(Math.Round((Breite - TextSplit.Length * fontHeight) / 2.0d - 1.0d));
                        }
                        else
                        {
                            y += Conversions.ToInteger(Math.Round((Breite - fontHeight) / 2.0d));
                        }

                        // move the point of origin to upper left or depending on the rotation
                        switch (angle - 1)
                        {
                            // Angle 1 moves the origin to (0, Höhe) and turns the axes by 270
                            // degrees, so rows run upwards; X and y below are then measured in the
                            // rotated system.
                            case 0:
                                {
                                    m_Graphics.TranslateTransform(0f, Höhe);
                                    m_Graphics.RotateTransform(270f);
                                    break;
                                }

                            case 1:
                                {
                                    // Angle 2 turns the text upside down around (Breite, Höhe), so
                                    // rows run right to left from that corner.
                                    m_Graphics.TranslateTransform(Breite, Höhe);
                                    m_Graphics.RotateTransform(180f);
                                    break;
                                }

                            case 2:
                                {
                                    // Angle 3 moves the origin to (Breite, 0) and turns by 90
                                    // degrees, so rows run downwards.
                                    m_Graphics.TranslateTransform(Breite, 0f);
                                    m_Graphics.RotateTransform(90f);
                                    break;
                                }
                        }

                        // loop through all lines or write the whole text at once
                        if (Information.UBound(TextSplit, 1) > 0)
                        {
                            int Counter;
                            // UBound above 0 means at least two rows; each one is measured and
                            // placed on its own.
                            var loopTo = Information.UBound(TextSplit, 1);
                            for (Counter = 0; Counter <= loopTo; Counter++)
                            {
                                // Each row is measured separately, so centering and right
                                // alignment use its own width.
                                var stringSize = m_Graphics.MeasureString(TextSplit[Counter], fnt);
                                // wOffset is set only for Ausrichtung 1 and 2; for any other value
                                // it keeps its starting 0 and rows stay at X. Centering example:
                                // Breite 100 and a row 40 wide give wOffset 30.
                                switch (Ausrichtung - 1)
                                {
                                    case 0:
                                        {
                                            // center the line
                                            if (angle == 0 | angle == 2)
                                            {
                                                // default position
                                                wOffset = Breite / 2.0f - stringSize.Width / 2.0f;
                                            }
                                            else
                                            {
                                                // rotated 90 degree
                                                wOffset = Höhe / 2.0f - stringSize.Width / 2.0f;
                                            }

                                            break;
                                        }

                                    case 1:
                                        {
                                            // right align the line
                                            if (angle == 0 | angle == 2)
                                            {
                                                // default position
                                                wOffset = Breite - stringSize.Width;
                                            }
                                            else
                                            {
                                                // rotated 90 degree
                                                wOffset = Höhe - stringSize.Width;
                                            }

                                            break;
                                        }
                                }

                                // Rows are drawn at X plus the alignment offset and y plus the
                                // accumulated row offset, in the rotated system when angle is 1 to
                                // 3.
                                m_Graphics.DrawString(TextSplit[Counter], fnt, m_Brush, X + wOffset, y + hOffset);
                                // Each following row starts fontHeight plus one pixel lower: with
                                // fontHeight 14 the rows sit at offsets 0, 15 and 30.
                                hOffset = hOffset + (fontHeight + 1);
                            }
                        }
                        else
                        {
                            // A single row is aligned by the width of the whole measured text; the
                            // same Ausrichtung values apply and hOffset stays 0.
                            switch (Ausrichtung - 1)
                            {
                                case 0:
                                    {
                                        // center all words
                                        if (angle == 0 | angle == 2)
                                        {
                                            // default position
                                            wOffset = Breite / 2.0f - stringDimensions.Width / 2.0f;
                                            hOffset = 0f;
                                        }
                                        else
                                        {
                                            // rotated 90 degree
                                            wOffset = Höhe / 2.0f - stringDimensions.Width / 2f;
                                            hOffset = 0f;
                                        }

                                        break;
                                    }

                                case 1:
                                    {
                                        // right align all words
                                        if (angle == 0 | angle == 2)
                                        {
                                            // default position
                                            wOffset = Breite - stringDimensions.Width;
                                            hOffset = 0f;
                                        }
                                        else
                                        {
                                            // rotated 90 degree
                                            wOffset = Höhe - stringDimensions.Width;
                                            hOffset = 0f;
                                        }

                                        break;
                                    }
                            }

                            // Draws the whole trimmed text as one row, which also happens when its
                            // first row has no break character.
                            m_Graphics.DrawString(strText, fnt, m_Brush, X + wOffset, y + hOffset);
                        }
                    }

                    // remove the transformation
                    m_Graphics.ResetTransform();
                    // The brush is released after the transform was cleared; both steps also run
                    // when the trimmed text turned out blank.
                    m_Brush.Dispose();
                }
            }
            catch (Exception exc)
            {
                // As in DrawStringRotated, the exception is logged and not passed on to the
                // caller.
                ProjectData.SetProjectError(exc);
                Exception ex = exc;
                GlobalFile.WriteToErrorLog(ex.ToString());
                ProjectData.ClearProjectError();
            }
        }

        /// <summary>
        /// Calculate long value with a minimum.
        /// </summary>
        /// <param name="y">The raw value.</param>
        private long CLng6(double y)
        {
            // Sizes below 6 are raised to 6: 8 * 0.5 = 4 becomes 6.
            if (y < 6d)
            {
                y = 6d;
            }

            // Math.Round uses banker's rounding by default, so 10.5 becomes 10 and 11.5 becomes
            // 12.
            return System.Convert.ToInt64(Math.Round(y));
        }

        /// <summary>
        /// Proportinal resize the fonts when this field is rescaled.
        /// </summary>
        /// <param name="yFaktor">Scaling factor</param>
        public void ResizeFont(double yFaktor)
        {

            {
                // The casts are tried in this order, and only the first that succeeds is rescaled
                // before returning. Each new size comes from the current one, so calls compound:
                // 12 at factor 1.5 becomes 18, while 8 at 0.5 becomes 6 and then 12 at factor 2,
                // not 8.
                var withBlock = this as Feld_Dezimal;
                if (withBlock is not null)
                {
                    // This type holds one font, replaced by a new Font with the same family and
                    // style and the scaled size.
                    withBlock.Sprache = new Font(familyName: withBlock.Sprache.Name, emSize: (int)CLng6(withBlock.Sprache.Size * yFaktor), style: withBlock.Sprache.Style);
                    return;
                }
            }

            {
                var withBlock1 = this as Feld_Schalter;
                if (withBlock1 is not null)
                {
                    int index = 0;
                    // Here Sprache is an indexed collection; each entry from 0 to Count - 1 is
                    // replaced in place, and an empty collection is left as it is.
                    int m1 = withBlock1.Sprache.Count - 1;
                    for (int i = index; i <= m1; i++)
                        withBlock1.Sprache[i] = new Font(familyName: withBlock1.Sprache[i].Name, emSize: (int)CLng6(withBlock1.Sprache[i].Size * yFaktor), style: withBlock1.Sprache[i].Style);
                    return;
                }
            }

            {
                var withBlock2 = this as Feld_Taster;
                if (withBlock2 is not null)
                {
                    int index = 0;
                    int m2 = withBlock2.Sprache.Count - 1;
                    for (int i = index; i <= m2; i++)
                        withBlock2.Sprache[i] = new Font(familyName: withBlock2.Sprache[i].Name, emSize: (int)CLng6(withBlock2.Sprache[i].Size * yFaktor), style: withBlock2.Sprache[i].Style);
                    return;
                }
            }

            {
                var withBlock3 = this as Feld_BitSchalter;
                if (withBlock3 is not null)
                {
                    int index = 0;
                    int m3 = withBlock3.Sprache.Count - 1;
                    for (int i = index; i <= m3; i++)
                        withBlock3.Sprache[i] = new Font(familyName: withBlock3.Sprache[i].Name, emSize: (int)CLng6(withBlock3.Sprache[i].Size * yFaktor), style: withBlock3.Sprache[i].Style);
                    return;
                }
            }

            {
                var withBlock4 = this as Feld_MeldeText;
                if (withBlock4 is not null)
                {
                    int index = 0;
                    int m4 = withBlock4.Sprache.Count - 1;
                    for (int i = index; i <= m4; i++)
                        withBlock4.Sprache[i] = new Font(familyName: withBlock4.Sprache[i].Name, emSize: (int)CLng6(withBlock4.Sprache[i].Size * yFaktor), style: withBlock4.Sprache[i].Style);
                    return;
                }
            }

            {
                var withBlock5 = this as Feld_Zeit;
                if (withBlock5 is not null)
                {
                    // Feld_Zeit, like Feld_Dezimal, Feld_Datum and Feld_ASCII, holds a single font
                    // rather than a collection.
                    withBlock5.Sprache = new Font(familyName: withBlock5.Sprache.Name, emSize: (int)CLng6(withBlock5.Sprache.Size * yFaktor), style: withBlock5.Sprache.Style);
                    return;
                }
            }

            {
                var withBlock6 = this as Feld_Datum;
                if (withBlock6 is not null)
                {
                    withBlock6.Sprache = new Font(familyName: withBlock6.Sprache.Name, emSize: (int)CLng6(withBlock6.Sprache.Size * yFaktor), style: withBlock6.Sprache.Style);
                    return;
                }
            }

            {
                var withBlock7 = this as Feld_ASCII;
                if (withBlock7 is not null)
                {
                    withBlock7.Sprache = new Font(familyName: withBlock7.Sprache.Name, emSize: (int)CLng6(withBlock7.Sprache.Size * yFaktor), style: withBlock7.Sprache.Style);
                    return;
                }
            }

            {
                var withBlock8 = this as Feld_Menü;
                if (withBlock8 is not null)
                {
                    // This and the following types hold font collections and use the same
                    // replace-in-place loop.
                    int index = 0;
                    int m5 = withBlock8.Sprache.Count - 1;
                    for (int i = index; i <= m5; i++)
                        withBlock8.Sprache[i] = new Font(familyName: withBlock8.Sprache[i].Name, emSize: (int)CLng6(withBlock8.Sprache[i].Size * yFaktor), style: withBlock8.Sprache[i].Style);
                    return;
                }
            }

            {
                var withBlock9 = this as Feld_MenüSchalter;
                if (withBlock9 is not null)
                {
                    int index = 0;
                    int m6 = withBlock9.Sprache.Count - 1;
                    for (int i = index; i <= m6; i++)
                        withBlock9.Sprache[i] = new Font(familyName: withBlock9.Sprache[i].Name, emSize: (int)CLng6(withBlock9.Sprache[i].Size * yFaktor), style: withBlock9.Sprache[i].Style);
                    return;
                }
            }

            {
                var withBlock10 = this as Feld_ApplikationEnde;
                if (withBlock10 is not null)
                {
                    int index = 0;
                    int m7 = withBlock10.Sprache.Count - 1;
                    for (int i = index; i <= m7; i++)
                        withBlock10.Sprache[i] = new Font(familyName: withBlock10.Sprache[i].Name, emSize: (int)CLng6(withBlock10.Sprache[i].Size * yFaktor), style: withBlock10.Sprache[i].Style);
                    return;
                }
            }

            {
                var withBlock11 = this as Feld_Aufruf;
                if (withBlock11 is not null)
                {
                    int index = 0;
                    int m8 = withBlock11.Sprache.Count - 1;
                    for (int i = index; i <= m8; i++)
                        withBlock11.Sprache[i] = new Font(familyName: withBlock11.Sprache[i].Name, emSize: (int)CLng6(withBlock11.Sprache[i].Size * yFaktor), style: withBlock11.Sprache[i].Style);
                    return;
                }
            }

            {
                var withBlock12 = this as Feld_RezeptLaden;
                if (withBlock12 is not null)
                {
                    int index = 0;
                    int m9 = withBlock12.Sprache.Count - 1;
                    for (int i = index; i <= m9; i++)
                        withBlock12.Sprache[i] = new Font(familyName: withBlock12.Sprache[i].Name, emSize: (int)CLng6(withBlock12.Sprache[i].Size * yFaktor), style: withBlock12.Sprache[i].Style);
                    return;
                }
            }

            {
                var withBlock13 = this as Feld_RezeptSpeichern;
                if (withBlock13 is not null)
                {
                    int index = 0;
                    int m10 = withBlock13.Sprache.Count - 1;
                    for (int i = index; i <= m10; i++)
                        withBlock13.Sprache[i] = new Font(familyName: withBlock13.Sprache[i].Name, emSize: (int)CLng6(withBlock13.Sprache[i].Size * yFaktor), style: withBlock13.Sprache[i].Style);
                    return;
                }
            }

            {
                var withBlock14 = this as Feld_RezeptLöschen;
                if (withBlock14 is not null)
                {
                    int index = 0;
                    int m11 = withBlock14.Sprache.Count - 1;
                    for (int i = index; i <= m11; i++)
                        withBlock14.Sprache[i] = new Font(familyName: withBlock14.Sprache[i].Name, emSize: (int)CLng6(withBlock14.Sprache[i].Size * yFaktor), style: withBlock14.Sprache[i].Style);
                    return;
                }
            }

            {
                var withBlock15 = this as Feld_DBReport;
                if (withBlock15 is not null)
                {
                    int index = 0;
                    int m12 = withBlock15.Sprache.Count - 1;
                    for (int i = index; i <= m12; i++)
                        withBlock15.Sprache[i] = new Font(familyName: withBlock15.Sprache[i].Name, emSize: (int)CLng6(withBlock15.Sprache[i].Size * yFaktor), style: withBlock15.Sprache[i].Style);
                    return;
                }
            }

            {
                var withBlock16 = this as Feld_TextReport;
                if (withBlock16 is not null)
                {
                    int index = 0;
                    int m13 = withBlock16.Sprache.Count - 1;
                    for (int i = index; i <= m13; i++)
                        withBlock16.Sprache[i] = new Font(familyName: withBlock16.Sprache[i].Name, emSize: (int)CLng6(withBlock16.Sprache[i].Size * yFaktor), style: withBlock16.Sprache[i].Style);
                    return;
                }
            }

            {
                var withBlock17 = this as Feld_MeldeStatistik;
                if (withBlock17 is not null)
                {
                    int index = 0;
                    int m14 = withBlock17.Sprache.Count - 1;
                    for (int i = index; i <= m14; i++)
                        withBlock17.Sprache[i] = new Font(familyName: withBlock17.Sprache[i].Name, emSize: (int)CLng6(withBlock17.Sprache[i].Size * yFaktor), style: withBlock17.Sprache[i].Style);
                    return;
                }
            }

            {
                var withBlock18 = this as Feld_Tastentransfer;
                if (withBlock18 is not null)
                {
                    int index = 0;
                    int m15 = withBlock18.Sprache.Count - 1;
                    for (int i = index; i <= m15; i++)
                        withBlock18.Sprache[i] = new Font(familyName: withBlock18.Sprache[i].Name, emSize: (int)CLng6(withBlock18.Sprache[i].Size * yFaktor), style: withBlock18.Sprache[i].Style);
                    return;
                }
            }

            {
                var withBlock19 = this as Feld_Bezeichnung;
                if (withBlock19 is not null)
                {
                    int index = 0;
                    int m16 = withBlock19.Sprache.Count - 1;
                    for (int i = index; i <= m16; i++)
                        withBlock19.Sprache[i] = new Font(familyName: withBlock19.Sprache[i].Name, emSize: (int)CLng6(withBlock19.Sprache[i].Size * yFaktor), style: withBlock19.Sprache[i].Style);
                    return;
                }
            }

            {
                var withBlock20 = this as Systemfeld;
                if (withBlock20 is not null)
                {
                    int index = 0;
                    int m17 = withBlock20.Sprache.Count - 1;
                    for (int i = index; i <= m17; i++)
                        withBlock20.Sprache[i] = new Font(familyName: withBlock20.Sprache[i].Name, emSize: (int)CLng6(withBlock20.Sprache[i].Size * yFaktor), style: withBlock20.Sprache[i].Style);
                    return;
                }
            }
            {
                // Feld_TimeLine is checked last; when it does not match either, the method ends
                // without changing any font.
                var withBlock21 = this as Feld_TimeLine;
                if (withBlock21 is not null)
                {
                    int index = 0;
                    int m18 = withBlock21.Sprache.Count - 1;
                    for (int i = index; i <= m18; i++)
                        withBlock21.Sprache[i] = new Font(familyName: withBlock21.Sprache[i].Name, emSize: (int)CLng6(withBlock21.Sprache[i].Size * yFaktor), style: withBlock21.Sprache[i].Style);
                    return;
                }
            }
        }

        /// <summary>
        /// Creates a new instance of the Feld subclass whose display name equals fieldType. The
        /// names are read through GlobalFile.Language.GetString, so fieldType must use the texts of
        /// the currently loaded language; == compares them exactly and case-sensitively. Cases are
        /// tested top to bottom, so if two keys yield the same text the earlier type wins.
        /// </summary>
        public static Feld ofType(string fieldType)
        {
            switch (fieldType)
            {
                // Each guard fetches its text at call time, so changing the current language
                // changes which inputs match.
                case var @case when @case == GlobalFile.Language.GetString("*field_type_asciistring"):
                    {
                        return new Feld_ASCII();
                    }
                case var case1 when case1 == GlobalFile.Language.GetString("*field_type_schalter"):
                    {
                        return new Feld_Schalter();
                    }
                case var case2 when case2 == GlobalFile.Language.GetString("*field_type_bitschalter"):
                    {
                        return new Feld_BitSchalter();
                    }
                case var case3 when case3 == GlobalFile.Language.GetString("*field_type_dezimal"):
                    {
                        return new Feld_Dezimal();
                    }
                case var case4 when case4 == GlobalFile.Language.GetString("*field_type_menu"):
                    {
                        return new Feld_Menü();
                    }
                case var case5 when case5 == GlobalFile.Language.GetString("*field_type_menüschalter"):
                    {
                        return new Feld_MenüSchalter();
                    }
                case var case6 when case6 == GlobalFile.Language.GetString("*field_type_analogbalken"):
                    {
                        return new Feld_AnalogBalken();
                    }
                case var case7 when case7 == GlobalFile.Language.GetString("*field_type_meldetext"):
                    {
                        return new Feld_MeldeText();
                    }
                case var case8 when case8 == GlobalFile.Language.GetString("*field_type_aufruf"):
                    {
                        return new Feld_Aufruf();
                    }
                case var case9 when case9 == GlobalFile.Language.GetString("*field_type_applikationende"):
                    {
                        return new Feld_ApplikationEnde();
                    }
                case var case10 when case10 == GlobalFile.Language.GetString("*field_report_text"):
                    {
                        return new Feld_TextReport();
                    }
                case var case11 when case11 == GlobalFile.Language.GetString("*field_report_db"):
                    {
                        return new Feld_DBReport();
                    }
                case var case12 when case12 == GlobalFile.Language.GetString("*field_type_meldestatistik"):
                    {
                        return new Feld_MeldeStatistik();
                    }
                case var case13 when case13 == GlobalFile.Language.GetString("*field_rezept_rezeptladen"):
                    {
                        return new Feld_RezeptLaden();
                    }
                case var case14 when case14 == GlobalFile.Language.GetString("*field_rezept_rezeptspeichern"):
                    {
                        return new Feld_RezeptSpeichern();
                    }
                case var case15 when case15 == GlobalFile.Language.GetString("*field_rezept_rezeptlöschen"):
                    {
                        return new Feld_RezeptLöschen();
                    }
                case var case16 when case16 == GlobalFile.Language.GetString("*field_type_zeit"):
                    {
                        return new Feld_Zeit();
                    }
                case var case17 when case17 == GlobalFile.Language.GetString("*field_type_formfarbschalter"):
                    {
                        return new Feld_FormFarbSchalter();
                    }
                case var case18 when case18 == GlobalFile.Language.GetString("*field_type_datum"):
                    {
                        return new Feld_Datum();
                    }
                case var case19 when case19 == GlobalFile.Language.GetString("*field_type_linienanimation"):
                    {
                        return new Feld_LinienAnimation();
                    }
                case var case20 when case20 == GlobalFile.Language.GetString("*field_type_liniendiagramm"):
                    {
                        return new Feld_LinienDiagramm();
                    }
                case var case21 when case21 == GlobalFile.Language.GetString("*field_type_taster"):
                    {
                        return new Feld_Taster();
                    }
                case var case22 when case22 == GlobalFile.Language.GetString("*field_type_proformat"):
                    {
                        return new Feld_ProFormat();
                    }
                case var case23 when case23 == GlobalFile.Language.GetString("*field_type_symbolanimation"):
                    {
                        return new Feld_SymbolAnimation();
                    }
                case var case24 when case24 == GlobalFile.Language.GetString("*field_type_bildformat"):
                    {
                        return new Feld_BildFormat();
                    }
                case var case25 when case25 == GlobalFile.Language.GetString("*field_type_tastentransfer"):
                    {
                        return new Feld_Tastentransfer();
                    }
                case var case26 when case26 == GlobalFile.Language.GetString("*field_type_protokollblock"):
                    {
                        return new Feld_Protokollblock();
                    }
                case var case27 when case27 == GlobalFile.Language.GetString("*field_type_tabelle"):
                    {
                        return new Feld_Tabelle();
                    }
                case var case28 when case28 == GlobalFile.Language.GetString("*field_type_kreiszeiger"):
                    {
                        return new Feld_KreisZeiger();
                    }
                case var case29 when case29 == GlobalFile.Language.GetString("*field_type_bezeichnung"):
                    {
                        return new Feld_Bezeichnung();
                    }
                case var case30 when case30 == GlobalFile.Language.GetString("*field_type_media"):
                    {
                        return new Feld_Media();
                    }
                case var case31 when case31 == GlobalFile.Language.GetString("*field_type_linienschreiber"):
                    {
                        return new DBReportPro();
                    }
                case var case32 when case32 == GlobalFile.Language.GetString("*field_type_skala"):
                    {
                        return new Skala();
                    }
                case var case33 when case33 == GlobalFile.Language.GetString("*field_type_dbdataprovider"):
                    {
                        return new DBDataProvider();
                    }
                case var case34 when case34 == GlobalFile.Language.GetString("*field_type_systemfeld"):
                    {
                        return new Systemfeld();
                    }
                case var case35 when case35 == GlobalFile.Language.GetString("*field_type_logview"):
                    {
                        return new LogView();
                    }
                case var case36 when case36 == GlobalFile.Language.GetString("*field_type_chart"):
                    {
                        return new Feld_Chart();
                    }
                case var case37 when case37 == GlobalFile.Language.GetString("*field_type_timeline"):
                    {
                        return new Feld_TimeLine();
                    }
            }

            // No name matched; the caller gets null instead of an exception and has to check for
            // it.
            return null;
        }
    }
}
