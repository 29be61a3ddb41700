/*
 * Defines a text label field that shows a project text, looked up by a text number and the current
 * language, in a per-language font, colour, alignment and quarter-turn rotation. The constructors
 * build a field from a default template, from an old field record, or with only a picture number.
 * OnPaint draws the field in the editor, wrapping the text into lines and rotating the graphics
 * before drawing. GetHTMLDefinition emits a shared JavaScript constructor, and GetHTML emits
 * per-field markup and script that create and configure an instance of it. setViewSettings copies
 * display settings from another label field and fills the font list up to the project's language
 * count.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Drawing;
using System.Text;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using ValvoTra.CustomPropertyGrid;
using BrowsableAttribute = System.ComponentModel.BrowsableAttribute;
using EditorAttribute = System.ComponentModel.EditorAttribute;
using TypeConverterAttribute = System.ComponentModel.TypeConverterAttribute;

namespace ValvoTra;

public class Feld_Bezeichnung : Feld
{
    private int pr_Ausrichtung;

    private int pr_Winkel;

    private CustomColor pr_forecolor;

    private int pr_TextNR;

    /// <summary>
    /// Hidden from the property grid. It reads and writes the inherited autosize flag directly,
    /// without setting the change flag.
    /// </summary>
    [Browsable(false)]
    public virtual bool Auto_Size
    {
        get
        {
            return pr_Autosize;
        }
        set
        {
            pr_Autosize = value;
        }
    }

    /// <summary>
    /// Overridden only to add Browsable(false), which hides this inherited setting from the
    /// property grid. Both accessors pass straight through to the base.
    /// </summary>
    [Browsable(false)]
    public override FieldEffect Effect
    {
        get
        {
            return base.Effect;
        }
        set
        {
            base.Effect = value;
        }
    }

    /// <summary>
    /// Hidden from the property grid in the same way as Effect. The value is still stored by the
    /// base class.
    /// </summary>
    [Browsable(false)]
    public override int RoundCorners
    {
        get
        {
            return base.RoundCorners;
        }
        set
        {
            base.RoundCorners = value;
        }
    }

    /// <summary>
    /// Alignment index for the grid. OnPaint treats 1 as centred and 2 as right-aligned. Any other
    /// value leaves x at 0, which is left-aligned. The old-record constructor forces values outside
    /// 0..2 to 0.
    /// </summary>
    [PropertyOrder(7)]
    [TypeConverter(typeof(AusrichtungConverter))]
    [DisplayName("*TextOrder")]
    [customDescription("*Ausrichtung_desc")]
    [customCategory("*Darstellung")]
    public int Ausrichtung
    {
        get
        {
            return pr_Ausrichtung;
        }
        set
        {
            pr_Ausrichtung = value;
            GlobalFile.SetChangeFlag(flag: true);
        }
    }

    /// <summary>
    /// Rotation index. OnPaint treats 1 as 270 degrees, 2 as 180 degrees and 3 as 90 degrees. For 1
    /// and 3 the text runs along the field's height, so wrapping and alignment use Height instead
    /// of Width.
    /// </summary>
    [TypeConverter(typeof(RotationConverter))]
    [PropertyOrder(11)]
    [customDescription("*Rotation_desc")]
    [customCategory("*Darstellung")]
    [DisplayName("*Rotation")]
    public int Winkel
    {
        get
        {
            return pr_Winkel;
        }
        set
        {
            pr_Winkel = value;
            GlobalFile.SetChangeFlag(flag: true);
        }
    }

    /// <summary>
    /// Text colour, converted with ToColor(false) for both the editor brush and the HTML colour
    /// string.
    /// </summary>
    [TypeConverter(typeof(CustomColorConverter))]
    [customDescription("*ForeColor_desc")]
    [customCategory("*Darstellung")]
    [Editor(typeof(CustomColorSelector), typeof(System.Drawing.Design.UITypeEditor))]
    [PropertyOrder(10)]
    [DisplayName("*ForeColor")]
    public CustomColor Fore_Color
    {
        get
        {
            return pr_forecolor;
        }
        set
        {
            pr_forecolor = value;
            GlobalFile.SetChangeFlag(flag: true);
        }
    }

    /// <summary>
    /// One font per project language, indexed by the 0-based current language. OnPaint indexes it
    /// without a bounds check, so the list must hold at least AktuelleSprache + 1 entries. Both the
    /// old-record constructor and setViewSettings pad it up to the language count.
    /// </summary>
    [Browsable(false)]
    public List<Font> Sprache
    {
        get
        {
            return pr_Sprache;
        }
        set
        {
            pr_Sprache = value;
            GlobalFile.SetChangeFlag(flag: true);
        }
    }

    /// <summary>
    /// Always returns the fixed text "...". Its grid row carries the FontSelector editor, which
    /// edits the font list.
    /// </summary>
    [PropertyOrder(9)]
    [DisplayName("*Font")]
    [Editor(typeof(FontSelector), typeof(System.Drawing.Design.UITypeEditor))]
    [customCategory("*Darstellung")]
    [customDescription("*Font_desc")]
    public string Fonts => "...";

    /// <summary>
    /// Number of the text to display, combined with a language number into a TextKey for
    /// FieldTextList. Unlike the other display setters, this setter does not set the change flag.
    /// </summary>
    [customCategory("*Darstellung")]
    [customDescription("*TextNr_desc")]
    [DisplayName("*AnzeigeText")]
    [TypeConverter(typeof(BezeichungsTextConverter))]
    [PropertyOrder(12)]
    [Editor(typeof(BezeichnungTextSelector), typeof(System.Drawing.Design.UITypeEditor))]
    public int TextNr
    {
        get
        {
            return pr_TextNR;
        }
        set
        {
            pr_TextNR = value;
        }
    }

    /// <summary>
    /// Sets only the picture number. No default view settings are applied, so the font list stays
    /// as the base class leaves it.
    /// </summary>
    public Feld_Bezeichnung(int pic)
    {
        BildNr = pic;
    }

    /// <summary>
    /// Starts from the project default stored at fieldDefaults[29]. Because existingField is false,
    /// size, text number and rotation are taken from that template as well.
    /// </summary>
    public Feld_Bezeichnung()
    {
        FeldName = string.Empty;
        Layer = 0;
        setViewSettings(GlobalFile.fieldDefaults[29], existingField: false);
    }

    /// <summary>
    /// Converts an old field record. Values are copied through the public setters, so the change
    /// flag is raised during construction.
    /// </summary>
    public Feld_Bezeichnung(cOldFeldDaten f)
    {
        pr_Feldnummer = f.FeldNum;
        FeldName = f.FeldNam.TrimEnd();
        // Two text parameters are joined as a high byte and a low byte. For example, 1 and 44 give
        // 256 * 1 + 44 = 300. The checked context throws on overflow instead of wrapping.
        InfoText = checked(256 * f.get_TextPara(5) + f.get_TextPara(4));
        Position = new Rectangle(f.Position1, f.Position2, f.Position3, f.Position4);
        isMarkiert = false;
        BildNr = f.BildNr;
        TextNr = f.get_TextVote(0);
        // Layers outside 0..15 fall back to layer 0.
        if (f.Layer >= 0 && f.Layer <= 15)
        {
            Layer = f.Layer;
        }
        else
        {
            Layer = 0;
        }
        isFixed = f.Fixed;
        FieldgroupableBlocked = true;
        Ausrichtung = f.Nachkomma;
        if (Ausrichtung < 0 || Ausrichtung > 2)
        {
            Ausrichtung = 0;
        }
        // Rotation is taken from the record as-is, without a range check.
        Winkel = f.get_TextPara(3);
        // The stored colour value is read as ARGB. Its components are then passed to CustomColor
        // in B, G, R order with alpha forced to 255, so any stored alpha is ignored.
        Color color = Color.FromArgb(checked((int)f[0]));
        Fore_Color = new CustomColor(byte.MaxValue, color.B, color.G, color.R);
        BackColor = Color.Transparent;
        // The record supplies exactly three fonts, for indices 0 to 2. These are added even when
        // the project has fewer than three languages.
        for (int i = 0; i <= 2; i++)
        {
            pr_Sprache.Add(f.getFont(i));
        }
        if (GlobalFile.glbProject.LanguageCount <= 3)
        {
            return;
        }
        // Pads with 10-point sans-serif fonts for the remaining languages. For example, with
        // LanguageCount 5 the loop runs j = 0..1 and adds two fonts, giving five entries.
        for (int j = 0; j <= GlobalFile.glbProject.LanguageCount - 4; j++)
        {
            pr_Sprache.Add(new Font(FontFamily.GenericSansSerif, 10f));
        }
    }

    /// <summary>
    /// Editor rendering. The steps are: resolve the text, estimate how many characters fit on a
    /// line, wrap, rotate the graphics, then draw each line with alignment. The transform is reset
    /// afterwards so it does not affect base.OnPaint.
    /// </summary>
    protected override void OnPaint(PaintEventArgs pe)
    {
        BackColor = Color.Transparent;
        string text;
        try
        {
            Hashtable fieldTextList = GlobalFile.glbProject.FieldTextList;
            // The text key uses a 1-based language number, while the font list below is indexed
            // 0-based with the same AktuelleSprache.
            TextKey key = new TextKey(TextNr, GlobalFile.glbProject.AktuelleSprache + 1);
            text = Conversions.ToString(fieldTextList[key]);
        }
        catch (Exception ex)
        {
            // If the lookup throws, the field's info text is shown instead. The exception is
            // recorded with the Visual Basic runtime and cleared straight away.
            ProjectData.SetProjectError(ex);
            text = FeldInfo;
            ProjectData.ClearProjectError();
        }
        // A missing or empty text falls back to the localized field type name from ToString.
        if (text == null || Operators.CompareString(text, string.Empty, false) == 0)
        {
            text = ToString();
        }
        float x = 0f;
        float y = 0f;
        // FitBlackBox lets glyphs overhang the layout box. This format is used for the whole-text
        // measurement and for drawing wrapped lines.
        StringFormat format = new StringFormat(StringFormat.GenericTypographic);
        format.FormatFlags = StringFormatFlags.FitBlackBox;
        text = Strings.Trim(text);
        Graphics graphics = pe.Graphics;
        Font font = Sprache[GlobalFile.glbProject.AktuelleSprache];
        // An unbounded layout area measures the text as a single line, without wrapping.
        SizeF layoutArea = new SizeF(float.MaxValue, float.MaxValue);
        SizeF sizeF = graphics.MeasureString(text, font, layoutArea, format);
        int pr_Winkel = this.pr_Winkel;
        float charWidth = 0f;
        // Average character width is the measured width divided by the character count. For
        // example, 100 px over 20 characters gives 5 px. An empty text keeps it at 0, so chars
        // stays 0.
        if (Strings.Len(text) > 0)
        {
            charWidth = sizeF.Width / (float)Strings.Len(text);
        }
        int chars = 0;
        // Horizontal and upside-down text wraps against Width. Rotations 1 and 3 wrap against
        // Height. For example, Width 60 at 5 px per character gives 12 characters per line.
        // Convert.ToInt32 rounds to the nearest integer.
        switch (pr_Winkel)
        {
            case 0:
            case 2:
                if (charWidth > 0f)
                {
                    chars = Convert.ToInt32((float)Width / charWidth);
                }
                break;
            default:
                if (charWidth > 0f)
                {
                    chars = Convert.ToInt32((float)Height / charWidth);
                }
                break;
        }
        // The wrapped result is treated as lines joined by "|". A trailing separator is removed so
        // that Split does not produce an empty last line.
        string separator = "|";
        string wrapped = WordWrapped_String(text, chars, separator, true);
        if (Operators.CompareString(Strings.Right(wrapped, 1), separator, false) == 0)
        {
            wrapped = Strings.Left(wrapped, wrapped.Length - 1);
        }
        string[] lines = Strings.Split(wrapped, separator);
        wrapped = "";
        switch (pr_Winkel)
        {
            // Each transform moves the origin to the corner where the rotated text should start.
            // Drawing at (0, 0) then lands inside the field.
            case 1:
                pe.Graphics.TranslateTransform(0f, Height);
                pe.Graphics.RotateTransform(270f);
                break;
            case 2:
                pe.Graphics.TranslateTransform(Width, Height);
                pe.Graphics.RotateTransform(180f);
                break;
            case 3:
                pe.Graphics.TranslateTransform(Width, 0f);
                pe.Graphics.RotateTransform(90f);
                break;
        }
        // A top index above 0 means at least two lines. Each line is measured and placed
        // separately, while a single line uses the earlier whole-text measurement.
        if (Information.UBound(lines) > 0)
        {
            int lastLine = Information.UBound(lines);
            for (int i = 0; i <= lastLine; i = checked(i + 1))
            {
                // Line width is measured with the field width as the layout width and typographic
                // format. Line height is measured with the default format.
                sizeF = pe.Graphics.MeasureString(lines[i], Sprache[GlobalFile.glbProject.AktuelleSprache], Width, StringFormat.GenericTypographic);
                int lineWidth = checked((int)Math.Round(sizeF.Width));
                sizeF = pe.Graphics.MeasureString(lines[i], Sprache[GlobalFile.glbProject.AktuelleSprache]);
                int lineHeight = checked((int)Math.Round(sizeF.Height));
                SizeF lineSize = new SizeF(lineWidth, lineHeight);
                switch (this.pr_Ausrichtung)
                {
                    case 1:
                        // Centres the line on the text-direction extent. For example, Width 100
                        // and a line width of 40 give x = 50 - 20 = 30.
                        x = ((pr_Winkel != 0 && pr_Winkel != 2) ? ((float)Height / 2f - lineSize.Width / 2f) : ((float)Width / 2f - lineSize.Width / 2f));
                        break;
                    case 2:
                        x = ((pr_Winkel != 0 && pr_Winkel != 2) ? ((float)Height - lineSize.Width) : ((float)Width - lineSize.Width));
                        break;
                }
                pe.Graphics.DrawString(lines[i], Sprache[GlobalFile.glbProject.AktuelleSprache], new SolidBrush(Fore_Color.ToColor(false)), x, y, format);
                // Lines are stacked with a 1-pixel gap. x is not reset between lines, but it only
                // changes for alignments 1 and 2, where every line assigns it.
                y = checked(y + (lineSize.Height + 1f));
            }
        }
        else
        {
            // With a single line, y stays 0 and only x is set. Right alignment places the text so
            // that it ends at the far edge of the width or height.
            switch (Ausrichtung)
            {
                case 1:
                    if (pr_Winkel == 0 || pr_Winkel == 2)
                    {
                        x = (float)Width / 2f - sizeF.Width / 2f;
                        y = 0f;
                    }
                    else
                    {
                        x = (float)Height / 2f - sizeF.Width / 2f;
                        y = 0f;
                    }
                    break;
                case 2:
                    if (pr_Winkel == 0 || pr_Winkel == 2)
                    {
                        x = (float)Width - sizeF.Width;
                        y = 0f;
                    }
                    else
                    {
                        x = (float)Height - sizeF.Width;
                        y = 0f;
                    }
                    break;
            }
            pe.Graphics.DrawString(text, Sprache[GlobalFile.glbProject.AktuelleSprache], new SolidBrush(Fore_Color.ToColor(false)), x, y, StringFormat.GenericTypographic);
        }
        // Only rotations 1 to 3 change the transform, so the reset is limited to positive Winkel
        // values.
        if (Winkel > 0)
        {
            pe.Graphics.ResetTransform();
        }
        base.OnPaint(pe);
    }

    /// <summary>
    /// Returns the localized type name. OnPaint also draws it when no text is found.
    /// </summary>
    public override string ToString()
    {
        return GlobalFile.Language.GetString("*field_type_bezeichnung");
    }

    /// <summary>
    /// Returns the JavaScript constructor bezeichnungsfeld, which GetHTML instances use. It is
    /// emitted once per page, apart from the per-field scripts.
    /// </summary>
    public static string GetHTMLDefinition()
    {
        StringBuilder stringBuilder = null;
        try
        {
            stringBuilder = new StringBuilder();
            StringBuilder stringBuilder2 = stringBuilder;
            stringBuilder2.AppendLine("var bezeichnungsfeld = function(canvas){");
            stringBuilder2.AppendLine();
            stringBuilder2.AppendLine("   var canv;");
            stringBuilder2.AppendLine("   var that = this;");
            stringBuilder2.AppendLine();
            stringBuilder2.AppendLine("   this.ausrichtung = 0;");
            stringBuilder2.AppendLine("   this.winkel = 0;");
            stringBuilder2.AppendLine("   this.fg_color = '#000000';");
            stringBuilder2.AppendLine("   this.anzeige = '';");
            stringBuilder2.AppendLine("   this.font = '16px Arial';");
            stringBuilder2.AppendLine("   this.statusAdr = null;");
            stringBuilder2.AppendLine();
            stringBuilder2.AppendLine("   function constr(){");
            stringBuilder2.AppendLine("       canv = canvas;");
            stringBuilder2.AppendLine("   };constr();");
            stringBuilder2.AppendLine();
            stringBuilder2.AppendLine("   this.draw = function(){");
            stringBuilder2.AppendLine("       var context = canv.getContext('2d');");
            stringBuilder2.AppendLine("       context.clearRect(0,0,canv.width, canv.height);");
            stringBuilder2.AppendLine();
            // When the status address is present and has at least one bit, bit value 4 of its
            // current value makes draw leave the canvas cleared.
            stringBuilder2.AppendLine("       if ((this.statusAdr != null) && (this.statusAdr.bitanzahl > 0)){");
            stringBuilder2.AppendLine("        if ((this.statusAdr.wert & 4) !=0) return;");
            stringBuilder2.AppendLine("       }");
            stringBuilder2.AppendLine("       if (this.anzeige != null && this.anzeige.length > 0){");
            stringBuilder2.AppendLine("           context.fillStyle = this.fg_color;");
            stringBuilder2.AppendLine("           context.font = this.font;");
            stringBuilder2.AppendLine("           context.textBaseline = 'top';");
            stringBuilder2.AppendLine();
            stringBuilder2.AppendLine("           var w = canv.width;");
            stringBuilder2.AppendLine("           var h = canv.height;");
            stringBuilder2.AppendLine();
            // Each case saves the context, rotates about the canvas centre and translates back.
            // Cases 1 and 3 swap w and h so that wrapping and alignment use the rotated extent.
            stringBuilder2.AppendLine("           switch (this.winkel){");
            stringBuilder2.AppendLine("                   case 1:");
            stringBuilder2.AppendLine("                           context.save();");
            stringBuilder2.AppendLine("                           context.translate(canv.width / 2, canv.height / 2);");
            stringBuilder2.AppendLine("                           context.rotate(-0.5 * Math.PI);");
            stringBuilder2.AppendLine("                           w = canv.height;");
            stringBuilder2.AppendLine("                           h = canv.width;");
            stringBuilder2.AppendLine("                           context.translate(-w / 2, -h / 2);");
            stringBuilder2.AppendLine("                           break;");
            stringBuilder2.AppendLine("                   case 2:");
            stringBuilder2.AppendLine("                           context.save();");
            stringBuilder2.AppendLine("                           context.translate(canv.width / 2, canv.height / 2);");
            stringBuilder2.AppendLine("                           context.rotate(-Math.PI);");
            stringBuilder2.AppendLine("                           context.translate(-w / 2, -h / 2);");
            stringBuilder2.AppendLine("                           break;");
            stringBuilder2.AppendLine("                   case 3:");
            stringBuilder2.AppendLine("                           context.save();");
            stringBuilder2.AppendLine("                           context.translate(canv.width / 2, canv.height / 2);");
            stringBuilder2.AppendLine("                           context.rotate(0.5 * Math.PI);");
            stringBuilder2.AppendLine("                           w = canv.height;");
            stringBuilder2.AppendLine("                           h = canv.width;");
            stringBuilder2.AppendLine("                           context.translate(-w / 2, -h / 2);");
            stringBuilder2.AppendLine("                           break;");
            stringBuilder2.AppendLine("           }");
            stringBuilder2.AppendLine();
            // Alignment 0 is left and 1 is centred. Any other value falls to the default and is
            // right-aligned, with the anchor x at w. The calls need wordWrap and getTextHeight to
            // exist in the page when draw runs.
            stringBuilder2.AppendLine("           switch (this.ausrichtung){");
            stringBuilder2.AppendLine("                   case 1:");
            stringBuilder2.AppendLine("                           context.textAlign = 'center';");
            stringBuilder2.AppendLine("                           wordWrap(context, this.anzeige, w / 2, 0, w, getTextHeight(this.anzeige, this.font));");
            stringBuilder2.AppendLine("                           break;");
            stringBuilder2.AppendLine("                   case 0:");
            stringBuilder2.AppendLine("                           context.textAlign = 'left';");
            stringBuilder2.AppendLine("                           wordWrap(context, this.anzeige, 0, 0, w, getTextHeight(this.anzeige, this.font));");
            stringBuilder2.AppendLine("                           break;");
            stringBuilder2.AppendLine("                   default:");
            stringBuilder2.AppendLine("                           context.textAlign = 'right';");
            stringBuilder2.AppendLine("                           wordWrap(context, this.anzeige, w, 0, w, getTextHeight(this.anzeige, this.font));");
            stringBuilder2.AppendLine("                           break;");
            stringBuilder2.AppendLine("           }");
            stringBuilder2.AppendLine();
            // Bit values 8 or 16 cover the whole canvas with the CSS colour #00000078, which is
            // semi-transparent black, drawn over the text.
            stringBuilder2.AppendLine("       if ((this.statusAdr != null) && (this.statusAdr.bitanzahl > 0)){");
            stringBuilder2.AppendLine("          if (((this.statusAdr.wert & 8) !=0) || ((this.statusAdr.wert & 16) !=0)) {");
            stringBuilder2.AppendLine("            context.fillStyle ='#00000078';");
            stringBuilder2.AppendLine("            context.fillRect(0,0,canv.width,canv.height);");
            stringBuilder2.AppendLine("          }");
            stringBuilder2.AppendLine("       }");
            stringBuilder2.AppendLine();
            // Restores only when a rotation case saved the context, which keeps save and restore
            // paired.
            stringBuilder2.AppendLine("           if (this.winkel > 0)");
            stringBuilder2.AppendLine("                   context.restore();");
            stringBuilder2.AppendLine("       }");
            stringBuilder2.AppendLine();
            stringBuilder2.AppendLine("   }");
            stringBuilder2.AppendLine();
            stringBuilder2.AppendLine("   this.refresh = function(){");
            stringBuilder2.AppendLine("       this.draw();");
            stringBuilder2.AppendLine("   }");
            stringBuilder2.AppendLine();
            // Registers the status address for live values over the page's ws socket. It applies
            // the picture offsets first, then sends REGPV$ with the field index and $ followed by
            // the address, encoded through Ex with yy. Nothing is sent without a status address.
            stringBuilder2.AppendLine("   this.initPV = function(fieldIndex, grOffset, pvOffset, ayOffset){");
            stringBuilder2.AppendLine("       if (ws != null){");
            stringBuilder2.AppendLine("           var pvString = '';");
            stringBuilder2.AppendLine("           if (this.statusAdr != null && this.statusAdr.bitanzahl > 0){");
            stringBuilder2.AppendLine("               this.statusAdr.setPictureOffset(grOffset, pvOffset, ayOffset);");
            stringBuilder2.AppendLine("               pvString += '$' + this.statusAdr.toString();");
            stringBuilder2.AppendLine("           }");
            stringBuilder2.AppendLine("           if (pvString != null && pvString.length > 0){");
            stringBuilder2.AppendLine("               ws.send(Ex('REGPV$' + fieldIndex + pvString, yy));");
            stringBuilder2.AppendLine("           }");
            stringBuilder2.AppendLine("       }");
            stringBuilder2.AppendLine("   }");
            stringBuilder2.AppendLine();
            // Expects "address=value". The value is stored only when the address matches. draw is
            // not called here, so refresh must follow to show the change.
            stringBuilder2.AppendLine("   this.UpdatePV = function(pvString){");
            stringBuilder2.AppendLine("       if (pvString != null && pvString.length > 0){");
            stringBuilder2.AppendLine("           var split = pvString.split('=');");
            stringBuilder2.AppendLine("           if (split != null && split.length == 2){");
            stringBuilder2.AppendLine("               if ((this.statusAdr != null) && (split[0] == this.statusAdr.toString()))");
            stringBuilder2.AppendLine("                   this.statusAdr.wert = parseFloat(split[1]);");
            stringBuilder2.AppendLine("           }");
            stringBuilder2.AppendLine("       }");
            stringBuilder2.AppendLine("   }");
            stringBuilder2.AppendLine();
            stringBuilder2.AppendLine();
            stringBuilder2.AppendLine("};");
        }
        catch (Exception ex)
        {
            // The exception is recorded with the Visual Basic runtime and then cleared, and the
            // builder's contents are returned.
            ProjectData.SetProjectError(ex);
            ProjectData.ClearProjectError();
        }
        return stringBuilder.ToString();
    }

    /// <summary>
    /// Emits a container div, the DIV header, and a script. The script creates a canvas of the
    /// field size, builds a bezeichnungsfeld instance in fieldList[fieldIndex], copies the field
    /// settings into it, and draws it once.
    /// </summary>
    public override string GetHTML(int fieldIndex, int xOffset = 0, int yOffset = 0, int fillWidth = 0, int fillHeight = 0, int Offset_GR = 0, int Offset_PV = 0, int Offset_ArrayIndex = 0)
    {
        try
        {
            StringBuilder stringBuilder = new StringBuilder();
            string text = string.Empty;
            // The web language is 1-based and clamped into the font list. For example, language 2
            // with 3 fonts gives index 1, language 5 gives 2, and language 0 gives 0.
            Font font = pr_Sprache[Math.Max(checked(Math.Min(GlobalFile.glbProject.webRemoteSettings.language - 1, pr_Sprache.Count - 1)), 0)];
            if (font.Bold)
            {
                text += "Bold ";
            }
            if (font.Italic)
            {
                text += "Italic ";
            }
            // Builds a CSS-style font string such as "Bold 12pt Arial". The size is rounded with
            // Math.Round, so 10.5 becomes 10.
            text = text + checked((int)Math.Round(font.Size)) + "pt ";
            text += font.Name;
            font = null;
            StringBuilder stringBuilder2 = stringBuilder;
            // All positions are shifted by the caller's x and y offsets. The checked addition
            // throws on overflow, which the catch turns into an empty result.
            stringBuilder2.AppendLine("<div id=\"Feld_" + fieldIndex + "\" style=\"position:absolute;left:" + checked(Left + xOffset) + "px;top:" + checked(Top + yOffset) + "px;width:" + Width + "px;height:" + Height + "px;\"></div>");
            stringBuilder2.AppendLine(getDIVHeader(fieldIndex, checked(Left + xOffset), checked(Top + yOffset), Width, Height, false));
            stringBuilder2.AppendLine("<script>");
            stringBuilder2.AppendLine("           var div = document.getElementById(\"Feld_" + fieldIndex + "\");");
            stringBuilder2.AppendLine("           var canvas = document.createElement('canvas');");
            stringBuilder2.AppendLine("           canvas.width = " + Width + ";");
            stringBuilder2.AppendLine("           canvas.height = " + Height + ";");
            stringBuilder2.AppendLine("           div.appendChild(canvas);");
            stringBuilder2.AppendLine();
            stringBuilder2.AppendLine("           fieldList[" + fieldIndex + "] = new bezeichnungsfeld(canvas);");
            stringBuilder2.AppendLine("           fieldList[" + fieldIndex + "].ausrichtung = " + pr_Ausrichtung + ";");
            stringBuilder2.AppendLine("           fieldList[" + fieldIndex + "].winkel = " + pr_Winkel + ";");
            stringBuilder2.AppendLine("           fieldList[" + fieldIndex + "].font = '" + text + "';");
            stringBuilder2.AppendLine("           fieldList[" + fieldIndex + "].fg_color = '" + ColorTranslator.ToHtml(pr_forecolor.ToColor(false)) + "';");
            StringBuilder stringBuilder3 = stringBuilder2;
            string text2 = "           fieldList[" + fieldIndex + "].anzeige = '";
            Hashtable fieldTextList = GlobalFile.glbProject.FieldTextList;
            TextKey key = new TextKey(pr_TextNR, GlobalFile.glbProject.webRemoteSettings.language);
            // The text is escaped and placed between single quotes, and a missing key concatenates
            // as an empty string.
            stringBuilder3.AppendLine(text2 + System.Web.HttpUtility.JavaScriptStringEncode(Conversions.ToString(fieldTextList[key])) + "';");
            // The status address is emitted only when it has at least one bit. With picture
            // offsets enabled, the group, PV and array offsets are passed into its web string.
            if (StatusAdresse != null && StatusAdresse.BitAnzahl > 0)
            {
                if (StatusAdresse.BildOffset_Verwenden)
                {
                    stringBuilder2.AppendLine("           fieldList[" + fieldIndex + "].statusAdr = new PVAdr(" + StatusAdresse.ToWebRemoteString(Offset_GR, Offset_PV, Offset_ArrayIndex) + ");");
                }
                else
                {
                    stringBuilder2.AppendLine("           fieldList[" + fieldIndex + "].statusAdr = new PVAdr(" + StatusAdresse.ToWebRemoteString() + ");");
                }
                // These flags are written as quoted lowercase strings, 'true' or 'false', and not
                // as JavaScript booleans.
                stringBuilder2.AppendLine("           fieldList[" + fieldIndex + "].statusAdr.usePictureOffset = '" + StatusAdresse.BildOffset_Verwenden.ToString().ToLower() + "';");
                stringBuilder2.AppendLine("           fieldList[" + fieldIndex + "].statusAdr.usePictureArrayOffset = '" + StatusAdresse.ArrayIndexOffset_Verwenden.ToString().ToLower() + "';");
            }
            stringBuilder2.AppendLine();
            stringBuilder2.AppendLine("           fieldList[" + fieldIndex + "].refresh();");
            stringBuilder2.AppendLine("</script>");
            return stringBuilder.ToString();
        }
        catch (Exception ex)
        {
            // Any failure is recorded with the Visual Basic runtime and then cleared, and an empty
            // string is returned, so no markup is emitted for this field.
            ProjectData.SetProjectError(ex);
            string result = string.Empty;
            ProjectData.ClearProjectError();
            return result;
        }
    }

    /// <summary>
    /// Copies the look of another label field, and returns at once for null or for any other field
    /// type. When existingField is false, size, text number and rotation are copied too. Alignment,
    /// colour and fonts are always copied.
    /// </summary>
    public override void setViewSettings(Feld tmp, bool existingField = false)
    {
        try
        {
            if (tmp == null || !(tmp is Feld_Bezeichnung feld_Bezeichnung))
            {
                return;
            }
            if (!existingField)
            {
                Width = feld_Bezeichnung.Width;
                Height = feld_Bezeichnung.Height;
                pr_TextNR = feld_Bezeichnung.TextNr;
                pr_Winkel = feld_Bezeichnung.Winkel;
            }
            pr_Ausrichtung = feld_Bezeichnung.Ausrichtung;
            Fore_Color = feld_Bezeichnung.Fore_Color;
            BackColor = Color.Transparent;
            pr_Sprache.Clear();
            int lastFont = checked(feld_Bezeichnung.Sprache.Count - 1);
            for (int i = 0; i <= lastFont; i = checked(i + 1))
            {
                // Existing fonts are replaced by the source fonts. The
                // Font objects are shared with the source field, not cloned.
                pr_Sprache.Add(feld_Bezeichnung.Sprache[i]);
            }
            // Pads the font list to the project's language count. A non-empty RemoteZusatz entry
            // for that language is turned into a font. Otherwise a 10-point sans-serif font is
            // used.
            if (GlobalFile.glbProject.LanguageCount > feld_Bezeichnung.Sprache.Count)
            {
                int lastLanguage = checked(GlobalFile.glbProject.LanguageCount - 1);
                for (int j = feld_Bezeichnung.Sprache.Count; j <= lastLanguage; j = checked(j + 1))
                {
                    if (GlobalFile.glbProject.RemoteZusatz[j] != null && Operators.CompareString(GlobalFile.glbProject.RemoteZusatz[j], string.Empty, false) != 0)
                    {
                        pr_Sprache.Add(GlobalFile.GetFontWithSupportedFontStyle(GlobalFile.glbProject.RemoteZusatz[j]));
                    }
                    else
                    {
                        pr_Sprache.Add(new Font(FontFamily.GenericSansSerif, 10f));
                    }
                }
            }
        }
        catch (Exception ex)
        {
            // Errors are written to the error log and swallowed. The field may then keep a partly
            // copied or shortened font list.
            ProjectData.SetProjectError(ex);
            Exception ex2 = ex;
            GlobalFile.WriteToErrorLog(ex2.ToString());
            ProjectData.ClearProjectError();
        }
    }
}
