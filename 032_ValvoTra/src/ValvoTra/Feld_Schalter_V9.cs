/*
 * Paints a clickable field whose look comes from one of three FieldStyle entries: index 0 for the
 * normal state, 1 while the mouse is over it, and 2 while the left button is held. The hover and
 * pressed styles apply only when their effect flag and Eingabefeld are set. Mouse handlers set the
 * _mouseOver and _mouseDown flags and invalidate the control; OnPaint reads those flags to pick a
 * style, fills the background, loads the symbol from the symbol cache and the text from the
 * project text list for the current language, then lays both out. GetExtendedFieldProperties packs
 * flags, layer, corners, effect, shape and the serialized styles into a 128-byte block, and
 * SaveStyles writes only the serialized styles to a file. Property setters mark the project as
 * modified through GlobalFile.SetChangeFlag.
 */
using System;
using System.Windows.Forms;
using System.ComponentModel;
using System.Drawing.Drawing2D;
using System.Drawing;
using System.Drawing.Design;
using ValvoTra.CustomPropertyGrid;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System.IO;
using ValvoTra.Darstellung;


namespace ValvoTra
{
    /// <summary>
    /// A Feld_Schalter whose appearance is driven entirely by the three per-state styles held in
    /// _styles, with optional hover and pressed variants.
    /// </summary>
    public class Feld_Schalter_V9 : Feld_Schalter
    {

        /// <summary>
        /// Stored and serialized into byte 4 of the extended properties; OnPaint takes the shape
        /// from the first style instead of this field.
        /// </summary>
        private FieldShape _shape;

        /// <summary>
        /// True from a left-button press until the matching release; other buttons leave it
        /// unchanged.
        /// </summary>
        private bool _mouseDown;
        /// <summary>
        /// Set on mouse enter and cleared on mouse leave.
        /// </summary>
        private bool _mouseOver;

        /// <summary>
        /// User options: only when set can the pressed and hover states switch away from style 0.
        /// </summary>
        private bool _mouseDownEffect;
        private bool _mouseOverEffect;

        /// <summary>
        /// Always three entries: 0 normal, 1 hover, 2 pressed, matching the index chosen in
        /// OnPaint.
        /// </summary>
        private FieldStyle[] _styles;
        /// <summary>
        /// Sets up the three styles and enables double-buffered user painting, so the whole field
        /// is drawn by OnPaint.
        /// </summary>
        public Feld_Schalter_V9()
            : base()
        {
            this._styles = new FieldStyle[3];
            // ResizeRedraw makes every size change repaint, which matters because all layout
            // positions are computed from Width and Height at paint time.
            SetStyle(ControlStyles.ResizeRedraw, true);
            SetStyle(ControlStyles.UserPaint | ControlStyles.AllPaintingInWmPaint | ControlStyles.DoubleBuffer, true);

            // Index 0 uses the parameterless constructor; indexes 1 and 2 are both created with
            // StyleMode.MouseOver.
            this._styles[0] = new FieldStyle();
            this._styles[1] = new FieldStyle(FieldStyle.StyleMode.MouseOver);
            this._styles[2] = new FieldStyle(FieldStyle.StyleMode.MouseOver);
        }

        #region Properties
        [TypeConverter(typeof(BooleanConverter)), CustomPropertyGrid.DisplayName("*EnableMouseOver"), PropertyOrder(18), customDescription("*EnableMouseOver_desc"),
          customCategory("*Darstellung")]
        public bool MouseOverEffect
        {
            get
            {
                return this._mouseOverEffect;
            }
            set
            {
                // Assigning the current value again does nothing, so only a real change marks the
                // project as modified.
                if (value != this._mouseOverEffect)
                {
                    this._mouseOverEffect = value;
                    GlobalFile.SetChangeFlag(true);
                }
            }
        }

        [TypeConverter(typeof(BooleanConverter)), CustomPropertyGrid.DisplayName("*EnableMouseDown"), PropertyOrder(19), customDescription("*EnableMouseDown_desc"),
         customCategory("*Darstellung")]
        public bool MouseDownEffect
        {
            get
            {
                return this._mouseDownEffect;
            }
            set
            {
                // Same pattern as MouseOverEffect: the change flag is set only when the value
                // differs.
                if (value != this._mouseDownEffect)
                {
                    this._mouseDownEffect = value;
                    GlobalFile.SetChangeFlag(true);
                }
            }
        }

        /// <summary>
        /// This override and the next three only pass through to the base; they differ from it just
        /// by Browsable(false), which hides them from the property grid.
        /// </summary>
        [Browsable(false)]
        public override int AnzeigeAls
        {
            get
            {
                return base.AnzeigeAls;
            }
            set
            {
                base.AnzeigeAls = value;
            }

        }

        [Browsable(false)]
        public override bool Transparent
        {
            get
            {
                return base.Transparent;
            }
            set
            {
                base.Transparent = value;
            }
        }

        [Browsable(false)]
        public override int Winkel
        {
            get
            {
                return base.Winkel;
            }
            set
            {
                base.Winkel = value;
            }
        }

        [Browsable(false)]
        public override int Ausrichtung
        {
            get
            {
                return base.Ausrichtung;
            }
            set
            {
                base.Ausrichtung = value;
            }
        }

        /// <summary>
        /// Shown in the property grid under the Darstellung category; editing goes through
        /// ExtendedViewEditor.
        /// </summary>
        [Editor(typeof(ExtendedViewEditor), typeof(UITypeEditor)), CustomPropertyGrid.DisplayName("*Dars"), customDescription("*Darstellung_desc"), customCategory("*Darstellung"),
        PropertyOrder(17)]
        public override string Darstellung
        {
            get
            {
                // The getter always returns the fixed text "...", so the grid shows a placeholder
                // rather than a real value.
                return "...";
            }
        }
        /// <summary>
        /// Hidden from the property grid; setting a different shape marks the project as modified.
        /// </summary>
        [Browsable(false)]
        public FieldShape Shape
        {
            get
            {
                return this._shape;
            }
            set
            {
                if (value != this._shape)
                {
                    this._shape = value;
                    GlobalFile.SetChangeFlag(true);
                }
            }
        }
        /// <summary>
        /// Gives indexed access to the three styles under the name Styles; an index outside 0 to 2
        /// throws from the array access.
        /// </summary>
        [System.Runtime.CompilerServices.IndexerName("Styles")]
        public FieldStyle this[int index]
        {
            get
            {
                return this._styles[index];
            }
            set
            {
                // Unlike the other setters, replacing a style does not call SetChangeFlag.
                if (value != this._styles[index])
                {
                    this._styles[index] = value;
                }
            }
        }

        #endregion
        #region Methods
        /// <summary>
        /// Builds the fixed-size block of extended properties for this field; the layout is
        /// positional, so any reader must use the same byte offsets.
        /// </summary>
        public override byte[] GetExtendedFieldProperties()
        {
            // The block is always 128 bytes and starts zero-filled, so any slot a range check
            // below skips stays 0.
            byte[] b = new byte[128];

            // Layout: byte 0 is 255 when isFixed, else 0; byte 1 is Layer, with a checked cast
            // that throws outside 0 to 255; byte 2 is RoundCorners only if 0 to 6; byte 3 is
            // Effect only if 0 to 5; byte 4 is the shape, again checked; bytes 5 and 6 are 255 or
            // 0 for the mouse-over and mouse-down flags. The styles follow from byte 7.
            try
            {
                //Byte 0
                b[0] = (byte)(this.isFixed ? -1 : 0);

                //Byte 1
                b[1] = checked((byte)this.Layer);

                //Byte 2
                if (this.RoundCorners >= 0 & this.RoundCorners <= 6)
                    b[2] = checked((byte)this.RoundCorners);

                //Byte 3
                if ((int)this.Effect >= 0 & (int)this.Effect <= 5)
                    b[3] = checked((byte)this.Effect);


                //Byte 4
                b[4] = checked((byte)this._shape);

                //Byte 5
                b[5] = (byte)(this._mouseOverEffect != true ? 0 : -1);

                //Byte 6
                b[6] = (byte)(this._mouseDownEffect != false ? -1 : 0);

                //Byte 7
                int intPos = 7;
                // n walks the styles in index order 0, 1, 2, so their bytes appear in that order.
                int n = 0;
                int nUBound = this._styles.Length - 1;
                for (n = n; n <= nUBound; n = n + 1)
                {
                    byte[] bStyle = this._styles[n].Serialize();
                    // A style is copied only if it ends before the last byte. For example, with 40
                    // bytes per style, the styles fill 7 to 46, 47 to 86 and 87 to 126, and the
                    // last check is 40 + 87 = 127 < 128.
                    if (bStyle.Length + intPos < b.Length)
                        Array.Copy(bStyle, 0, b, intPos, bStyle.Length);

                    // The position advances even when a style was not copied, so later styles keep
                    // the offsets they would have had.
                    intPos = intPos + bStyle.Length;
                    bStyle = null;
                }
            }
            catch (Exception ex)
            {
                // Any exception, such as an OverflowException from a checked cast, is logged,
                // shown in a message box and then swallowed through the VB project-error helpers.
                ProjectData.SetProjectError(ex);
                Exception objError = ex;
                GlobalFile.WriteToErrorLog(objError.ToString());
                Interaction.MsgBox(objError.ToString(), MsgBoxStyle.OkOnly, null);

                ProjectData.ClearProjectError();
            }

            // The buffer is returned even after an error, holding whatever was written before the
            // failure.
            return b;
        }

        // Die Form des Feldes; ein Rechteck braucht keine Region.
        private void SetShape(FieldShape shape)
        {
            // Only Rectangle is handled, and it clears Region; for any other shape Region is left
            // as it was.
            if (shape == FieldShape.Rectangle)
                Region = null;
        }

        /// <summary>
        /// Draws the field in fixed steps: choose the state style, paint the background, prepare
        /// the symbol and the text, then place them according to ImageLayout and TextImageRelation.
        /// </summary>
        protected override void OnPaint(PaintEventArgs pe)
        {
            pe.Graphics.SmoothingMode = SmoothingMode.AntiAlias;
            // The shape is read from the first style's indexed value at 0, not from the Shape
            // property, and it is reapplied on every paint.
            SetShape(_styles[0][0]);

            // imageOffset is the gap in pixels between symbol and text; xx is the margin from the
            // left or right edge.
            int imageOffset = 5;
            int xx = 2;
            int x0 = 0;
            int y0 = 0;
            // x1 and y1 are used as the width and height of the fill rectangle, which starts at
            // the origin and covers the whole client area.
            int x1 = this.Width;
            int y1 = this.Height;

            int iStyleIndex = -1;

            // The pressed state wins over hover. Each state needs both its effect flag and
            // Eingabefeld; otherwise style 0 is used.
            if (this._mouseDown && this._mouseDownEffect && this.Eingabefeld)
                iStyleIndex = 2;
            else if (this._mouseOver && this._mouseOverEffect && this.Eingabefeld)
                iStyleIndex = 1;
            else
                iStyleIndex = 0;

            // Guards the style index before it is used for every lookup below.
            if (iStyleIndex >= 0 && iStyleIndex <= this._styles.Length - 1)
            {
                //Hintergrundfarbe - oder Transparenz
                if (this._styles[iStyleIndex].Transparent == true)
                {

                    // A transparent style paints no background at all; it switches the control's
                    // BackColor instead.
                    this.BackColor = Color.Transparent;
                }
                else
                {
                    // A non-None Effect takes precedence over the style's gradient and is drawn
                    // with the style's primary back color and fore color.
                    if (this.Effect != FieldEffect.None)
                    {
                        Graphics g = pe.Graphics;
                        DrawEffect(ref g, this.Effect, x1, y1, this._styles[iStyleIndex].get_PrimaryBackColor(0), this._styles[iStyleIndex].get_ForeColor(0));
                    }
                    else
                    {
                        Brush b = null;
                        // None and any unlisted value give a solid fill; Horizontal and Vertical
                        // blend from the primary to the secondary back color across the whole
                        // field.
                        switch (this._styles[iStyleIndex].Gradient)
                        {
                            case FieldGradient.None:
                                {
                                    b = new SolidBrush(this._styles[iStyleIndex].get_PrimaryBackColor(0));
                                    break;
                                }
                            case FieldGradient.Horizontal:
                                {
                                    Rectangle r = new Rectangle(x0, y0, x1, y1);
                                    b = new LinearGradientBrush(r, this._styles[iStyleIndex].get_PrimaryBackColor(0), this._styles[iStyleIndex].get_SecondaryBackColor(0), LinearGradientMode.Horizontal);
                                    r = new Rectangle();
                                    break;
                                }
                            case FieldGradient.Vertical:
                                {
                                    Rectangle r = new Rectangle(x0, y0, x1, y1);
                                    b = new LinearGradientBrush(r, this._styles[iStyleIndex].get_PrimaryBackColor(0), this._styles[iStyleIndex].get_SecondaryBackColor(0), LinearGradientMode.Vertical);
                                    r = new Rectangle();
                                    break;
                                }
                            default:
                                {
                                    b = new SolidBrush(this._styles[iStyleIndex].get_PrimaryBackColor(0));
                                    break;
                                }
                        }
                        // The brush is disposed right after use because a new one is created on
                        // every paint.
                        if (b != null)
                        {
                            pe.Graphics.FillRectangle(b, x0, y0, x1, y1);
                            b.Dispose();
                            b = null;
                        }
                    }

                }



                //Symbol vorbereiten
                Image objSymbol = null;
                string strSymbol = null;
                string strText = null;
                // A symbol is used only when both its X and Y are 0 or greater; a negative value
                // in either means no symbol.
                if (this._styles[iStyleIndex].get_Symbol(0).X > -1 & this._styles[iStyleIndex].get_Symbol(0).Y > -1)
                {
                    // Both numbers are formatted with two digits; for example, X = 3 and Y = 12
                    // give the relative path "03\12" under SymbolPath.
                    strSymbol = System.IO.Path.Combine(GlobalFile.SymbolPath, (Strings.Format(this._styles[iStyleIndex].get_Symbol(0).X, "00") + "\\" + Strings.Format(this._styles[iStyleIndex].get_Symbol(0).Y, "00")));
                    // The image comes from the shared cache, and the field's rotation angle Winkel
                    // is passed along with the path.
                    objSymbol = GlobalFile.GetSymbolFromCache(strSymbol, base.Winkel, false);
                    strSymbol = null;
                }

                //Text vorbereiten
                TextKey key = new TextKey(this._styles[iStyleIndex].get_Text(0), GlobalFile.glbProject.AktuelleSprache + 1);
                // The key pairs the style's text with the current language index plus one; if the
                // project has no entry, strText stays null and no text is drawn.
                if (GlobalFile.glbProject.FieldTextList.ContainsKey(key))
                    strText = GlobalFile.glbProject.FieldTextList[key].ToString();

                //Jetzt zeichnen wir...
                if (this._styles[iStyleIndex].ImageLayout == FieldImageLayout.None)
                {
                    // sw is the total content width, sh and th are the vertical tops of the symbol
                    // and the text, and the remaining values are horizontal positions.
                    int sw = 0, sh = 0, tw = 0, th = 0;
                    int symPosX = 0, symPosY = 0, txtPosX = 0, txtPosY = 0;
                    int symOffsetX = 0, txtOffsetX = 0;
                    Brush b;
                    // All relations except UserDefined center the content vertically and place it
                    // horizontally by Alignment; UserDefined uses the style's fixed locations.
                    switch (_styles[iStyleIndex].TextImageRelation)
                    {
                        case ValvoTra.Darstellung.TextImageRelation.ImageBeforeText:
                            Brush b1 = new SolidBrush(_styles[iStyleIndex].get_ForeColor(0));
                            if (objSymbol != null)
                            {
                                sw = objSymbol.Width;
                                // Centers the symbol vertically; for example, Height 30 and a
                                // 16-pixel symbol give a top of 7.
                                sh = (int)Math.Round(Height / 2.0 - objSymbol.Height / 2.0);
                            }

                            if (strText != null && b1 != null)
                            {
                                // The gap is added only when a symbol precedes the text, so text
                                // alone starts without it.
                                if (sw > 0)
                                    sw = sw + imageOffset;

                                SizeF sz = pe.Graphics.MeasureString(strText, _styles[iStyleIndex].get_Font(0));
                                // With a 16-pixel symbol and 40-pixel text, sw becomes 16 + 5 + 40
                                // = 61.
                                sw = (int)Math.Round(sw + (double)sz.Width);
                                th = (int)Math.Round((double)Height / 2 - sz.Height / 2);

                            }

                            // Alignment positions the whole symbol-plus-text block; the text
                            // always follows the symbol by its width plus the gap.
                            switch (_styles[iStyleIndex].Alignment)
                            {
                                case TextImageAlignment.Left:
                                    if (objSymbol != null)
                                    {
                                        symOffsetX = xx;
                                        txtPosX = symOffsetX + objSymbol.Width + imageOffset;
                                    }
                                    else if (strText != null)
                                    {
                                        txtPosX = xx;
                                    }
                                    break;
                                case TextImageAlignment.Center:
                                    if (objSymbol != null)
                                    {
                                        // Example: Width 100 and sw 61 give round(50 - 30.5) = 20
                                        // (Math.Round rounds halves to even), and the text starts
                                        // at 20 + 16 + 5 = 41.
                                        symOffsetX = (int)Math.Round(Width / 2.0 - sw / 2.0);
                                        txtPosX = symOffsetX + objSymbol.Width + imageOffset;
                                    }
                                    else if (strText != null)
                                    {
                                        txtPosX = (int)Math.Round(Width / 2.0 - sw / 2.0);
                                    }
                                    break;
                                case TextImageAlignment.Right:
                                    if (objSymbol != null)
                                    {
                                        // Right-aligned, the block ends xx pixels before the edge:
                                        // 100 - 2 - 61 = 37 for the example above.
                                        symOffsetX = Width - xx - sw;
                                        txtPosX = symOffsetX + objSymbol.Width + imageOffset;
                                    }
                                    else if (strText != null)
                                    {
                                        txtPosX = Width - xx - sw;
                                    }
                                    break;
                            }
                            // sh is still 0 when there is no symbol, but nothing is drawn then, so
                            // it doesn't matter.
                            if (objSymbol != null)
                            {
                                pe.Graphics.DrawImage(objSymbol, symOffsetX, sh);
                            }

                            if (strText != null && b1 != null)
                            {
                                pe.Graphics.DrawString(strText, _styles[iStyleIndex].get_Font(0), b1, txtPosX, th);


                            }


                            b1.Dispose();
                            b1 = null;
                            break;


                        case ValvoTra.Darstellung.TextImageRelation.ImageAfterText:
                            Brush b2 = new SolidBrush(_styles[iStyleIndex].get_ForeColor(0));
                            if (strText != null && b2 != null)
                            {
                                SizeF sz = pe.Graphics.MeasureString(strText, _styles[iStyleIndex].get_Font(0));
                                // sw starts as the text width, and tw keeps that width separately
                                // to place the symbol after the text.
                                sw = (int)Math.Round(sz.Width);
                                tw = (int)Math.Round(sz.Width);
                                th = (int)Math.Round((double)Height / 2 - sz.Height / 2);

                            }
                            if (objSymbol != null)
                            {
                                // The gap is added only when there is text before the symbol; for
                                // 40-pixel text and a 16-pixel symbol, sw = 40 + 5 + 16 = 61.
                                if (sw > 0)
                                    sw = sw + imageOffset;
                                sw = sw + objSymbol.Width;
                                sh = (int)Math.Round(Height / 2.0 - objSymbol.Height / 2.0);
                            }
                            switch (_styles[iStyleIndex].Alignment)
                            {
                                case TextImageAlignment.Left:
                                    if (strText != null)
                                    {
                                        txtOffsetX = xx;
                                        symPosX = txtOffsetX + tw + imageOffset;
                                    }
                                    else if (objSymbol != null)
                                    {
                                        symPosX = xx;
                                    }
                                    break;
                                case TextImageAlignment.Center:
                                    if (strText != null)
                                    {
                                        // Centered example: Width 100 and sw 61 put the text at 20
                                        // and the symbol at 20 + 40 + 5 = 65.
                                        txtOffsetX = (int)Math.Round(Width / 2.0 - sw / 2.0);
                                        symPosX = txtOffsetX + tw + imageOffset;
                                    }
                                    else if (objSymbol != null)
                                    {
                                        symPosX = (int)Math.Round(Width / 2.0 - sw / 2.0);
                                    }
                                    break;
                                case TextImageAlignment.Right:
                                    if (strText != null)
                                    {
                                        txtOffsetX = Width - xx - sw;
                                        symPosX = txtOffsetX + tw + imageOffset;
                                    }
                                    else if (objSymbol != null)
                                    {
                                        symPosX = Width - xx - sw;
                                    }
                                    break;
                            }
                            if (objSymbol != null)
                            {
                                pe.Graphics.DrawImage(objSymbol, symPosX, sh);
                            }

                            if (strText != null && b2 != null)
                            {
                                pe.Graphics.DrawString(strText, _styles[iStyleIndex].get_Font(0), b2, txtOffsetX, th);



                            }
                            b2.Dispose();
                            b2 = null;
                            break;
                        case ValvoTra.Darstellung.TextImageRelation.Overlay:
                            // Overlay stacks symbol and text on one shared horizontal center x0,
                            // so the wider of the two sets the block width.
                            b = new SolidBrush(_styles[iStyleIndex].get_ForeColor(0));
                            if (objSymbol != null)
                            {
                                sw = objSymbol.Width;
                                sh = (int)Math.Round(Height / 2.0 - objSymbol.Height / 2.0);
                            }

                            if (strText != null && b != null)
                            {
                                SizeF sz = pe.Graphics.MeasureString(strText, _styles[iStyleIndex].get_Font(0));
                                // sw keeps the symbol width unless the text is wider.
                                if (sz.Width > sw)
                                    sw = (int)Math.Round(sz.Width);
                                tw = (int)Math.Round(sz.Width);
                                th = (int)Math.Round((double)Height / 2 - sz.Height / 2);

                            }
                            switch (_styles[iStyleIndex].Alignment)
                            {
                                case TextImageAlignment.Left:
                                    // x0 is reused here as the center line. Example for Left: a
                                    // 16-pixel symbol and 40-pixel text give sw 40 and x0 = 2 + 20
                                    // = 22, so the symbol starts at 14 and the text at 2.
                                    x0 = xx + (int)Math.Round(sw / (double)2);
                                    break;
                                case TextImageAlignment.Center:
                                    x0 = (int)(System.Math.Round(Width / 2.0));
                                    break;
                                case TextImageAlignment.Right:
                                    x0 = Width - (int)Math.Round(sw / (double)2) - xx;
                                    break;
                            }
                            if (objSymbol != null)
                            {
                                // Each item is centered on x0 by subtracting half its own width.
                                symOffsetX = x0 - (int)Math.Round(objSymbol.Width / 2.0);
                                pe.Graphics.DrawImage(objSymbol, symOffsetX, sh);
                            }

                            if (strText != null && b != null)
                            {
                                txtOffsetX = x0 - (int)Math.Round(tw / (double)2);
                                pe.Graphics.DrawString(strText, _styles[iStyleIndex].get_Font(0), b, txtOffsetX, th);


                            }

                            b.Dispose();
                            b = null;
                            break;
                        case ValvoTra.Darstellung.TextImageRelation.UserDefined:
                            //Wenn eine Grafik vorhanden ist, wird diese an der in den 
                            //Positionsangaben angegebenen Position eingesetzt.
                            if ((objSymbol != null))
                            {
                                // The symbol is scaled into the style's SymbolLocation rectangle;
                                // a width or height of 1 or less is raised to 1 so the draw call
                                // never gets a zero or negative size.
                                int iW = _styles[iStyleIndex].SymbolLocation.Width;
                                int iH = _styles[iStyleIndex].SymbolLocation.Height;

                                if ((iW <= 1))
                                    iW = 1;
                                if ((iH <= 1))
                                    iH = 1;
                                pe.Graphics.DrawImage(objSymbol, _styles[iStyleIndex].SymbolLocation.X, _styles[iStyleIndex].SymbolLocation.Y, iW, iH);
                            }
                            //Wenn ein Text vorhanden ist, wird dieser an der in den 
                            //Positionsangaben angegebenen Position eingesetzt.
                            if ((strText != null))
                            {
                                // The text is drawn at TextLocation with the style's font and fore
                                // color; its size plays no part in placing it.
                                Brush brush = new SolidBrush(_styles[iStyleIndex].get_ForeColor(0));
                                SizeF size = pe.Graphics.MeasureString(strText, _styles[iStyleIndex].get_Font(0));
                                pe.Graphics.DrawString(strText, _styles[iStyleIndex].get_Font(0), brush, _styles[iStyleIndex].TextLocation.X, _styles[iStyleIndex].TextLocation.Y);

                                brush.Dispose();
                                brush = null;
                                size = new SizeF();
                            }
                            break;
                    }
                }
                else if (_styles[iStyleIndex].ImageLayout == FieldImageLayout.Stretch)
                {
                    // Stretch draws the symbol over the full field size, then overlays the text
                    // centered vertically; any other ImageLayout value draws neither symbol nor
                    // text.
                    if (objSymbol != null)
                        pe.Graphics.DrawImage(objSymbol, x0, y0, x1, y1);
                    if (strText != null)
                    {
                        SizeF sz = pe.Graphics.MeasureString(strText, _styles[iStyleIndex].get_Font(0));
                        int th = (int)Math.Round(Height / 2.0 - sz.Height / 2.0);
                        int tw = 0;
                        // Here tw holds the text's x position: xx for Left, centered for Center,
                        // and Width - xx - text width for Right.
                        switch (_styles[iStyleIndex].Alignment)
                        {
                            case TextImageAlignment.Left:
                                tw = xx;
                                break;
                            case TextImageAlignment.Center:
                                tw = (int)Math.Round(Width / 2.0 - sz.Width / 2.0);
                                break;
                            case TextImageAlignment.Right:
                                tw = (int)Math.Round(Width - xx - sz.Width);
                                break;
                        }
                        sz = new SizeF();
                        SolidBrush brush = new SolidBrush(_styles[iStyleIndex].get_ForeColor(0));
                        pe.Graphics.DrawString(strText, _styles[iStyleIndex].get_Font(0), brush, tw, th);
                        brush.Dispose();
                        brush = null;
                    }

                }

                //Speicher wieder freigeben
                objSymbol = null;
            }
        }
        /// <summary>
        /// Passes every argument straight to the base border drawing.
        /// </summary>
        protected override void DrawBorder_3D(Graphics g, int rounding, Pen p1, Pen p2, Pen p3, Pen p4, int w, int h)
        {
            base.DrawBorder_3D(g, rounding, p1, p2, p3, p4, w, h);
        }

        /// <summary>
        /// Writes the three serialized styles back to back into a file, with no count or length
        /// prefix between them.
        /// </summary>
        public void SaveStyles(string path)
        {
            try
            {
                // A null path does nothing; FileMode.Create creates the file or overwrites an
                // existing one.
                if (path != null)
                {
                    //Eigentliches Speichern der Datei...
                    FileStream fs = new FileStream(path, FileMode.Create, FileAccess.Write);
                    int n = 0;
                    int nUBound = this._styles.Length - 1;
                    for (n = n; n <= nUBound; n = n + 1)
                    {
                        // Styles are written in index order 0, 1, 2, the same order
                        // GetExtendedFieldProperties uses.
                        byte[] buffer = this._styles[n].Serialize();
                        fs.Write(buffer, 0, buffer.Length);
                    }

                    //Änderungen speichern
                    fs.Close();
                    fs.Dispose();
                    fs = null;
                }
            }
            catch
               (Exception ex)
            {
                // Errors are logged, shown in a message box and swallowed, so the caller gets no
                // exception.
                ProjectData.SetProjectError(ex);
                Exception objError = ex;
                GlobalFile.WriteToErrorLog(objError.ToString());
                Interaction.MsgBox(objError.ToString(), MsgBoxStyle.OkOnly, null);

                ProjectData.ClearProjectError();
            }


        }

        /// <summary>
        /// Invalidates so the next paint recomputes every position from the new Width and Height.
        /// </summary>
        protected override void OnResize(EventArgs e)
        {
            Invalidate();
        }

        #endregion

        protected override void OnMouseDown(MouseEventArgs e)
        {
            // Only the left button changes the pressed state; base handling still runs for every
            // button.
            if (e.Button == MouseButtons.Left)
            {
                _mouseDown = true;
                this.Invalidate();
            }
            base.OnMouseDown(e);
        }

        protected override void OnMouseUp(MouseEventArgs e)
        {
            // Releasing the left button ends the pressed look, and the repaint falls back to the
            // hover or normal style.
            if (e.Button == MouseButtons.Left)
            {
                _mouseDown = false;
                this.Invalidate();
            }

            base.OnMouseUp(e);
        }

        protected override void OnMouseEnter(EventArgs e)
        {
            // Entering the field repaints so the hover style can apply if MouseOverEffect and
            // Eingabefeld allow it.
            _mouseOver = true;

            this.Invalidate();
        }

        protected override void OnMouseLeave(EventArgs e)
        {
            // Leaving clears the hover state; _mouseDown is not touched here and is reset only on
            // left-button release.
            _mouseOver = false;

            this.Invalidate();
        }
    }
}
