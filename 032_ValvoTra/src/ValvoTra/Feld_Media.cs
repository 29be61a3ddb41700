/*
 * Defines a designer and web-export field that shows media, such as a page or file named in
 * NameAdresse, and holds a process-value address, a mode number, a 3D-frame flag and an INI file
 * path; most of its own setters mark the project as changed through GlobalFile.SetChangeFlag. It
 * can be built from a picture number alone, empty with defaults copied from
 * GlobalFile.fieldDefaults[30], or from a legacy record whose text columns are joined into
 * NameAdresse. OnPaint draws a bitmap from the application folder or, failing that, the mode name
 * and NameAdresse, plus an optional 3D frame. For the web view, GetHTMLDefinition emits a shared
 * JavaScript constructor and GetHTML emits one positioned div holding an iframe, plus a script
 * that creates an instance of that constructor.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Drawing.Design;
using System.IO;
using System.Net;
using System.Text;
using System.Windows.Forms;
using Microsoft.VisualBasic.CompilerServices;

namespace ValvoTra;

public class Feld_Media : Feld
{
    /// <summary>
    /// Stays null only when the picture-number constructor is used, which is why every accessor
    /// below checks it before use.
    /// </summary>
    private PVADR pr_Adresse;
    private int pr_Modus;
    private string pr_NameAdresse;
    /// <summary>
    /// Read by OnPaint to decide on the border and set directly by setViewSettings, which does not
    /// raise the change flag.
    /// </summary>
    private bool pr_Mode3D;
    private string pr_IniFile;

    /// <summary>
    /// Hidden from the property grid; it reads and writes the base field pr_Autosize without
    /// marking the project as changed.
    /// </summary>
    [Browsable(false)]
    public virtual bool Auto_Size
    {
        get => pr_Autosize;
        set => pr_Autosize = value;
    }
    /// <summary>
    /// Only adds Browsable(false) to hide the base setting from the grid; get and set pass straight
    /// through.
    /// </summary>
    [Browsable(false)]
    public override FieldEffect Effect
    {
        get => base.Effect;
        set => base.Effect = value;
    }
    [Browsable(false)]
    public override int RoundCorners
    {
        get => base.RoundCorners;
        set => base.RoundCorners = value;
    }
    [CustomPropertyGrid.customDescription("*Adresse_desc")]
    [CustomPropertyGrid.customCategory("*AdressInfo")]
    [CustomPropertyGrid.DisplayName("*Adresse")]
    [CustomPropertyGrid.PropertyOrder(6)]
    public PVADR Adresse
    {
        get => pr_Adresse;
        set
        {
            // A value that is not valid as a main address for this field is dropped silently, so
            // the old address stays and no change is flagged.
            if (value.isValid(new PVRestrictions(this, AdressTyp.Hauptadresse)) == false)
                return;

            // Carries the current array index over to the new address, so replacing an address at
            // index 3 yields a new address that also uses index 3.
            if (pr_Adresse != null)
                value.ArrayIndex = pr_Adresse.ArrayIndex;

            pr_Adresse = value;
            GlobalFile.SetChangeFlag(true);
        }
    }
    [CustomPropertyGrid.customDescription("*AdressInfo_desc")]
    [CustomPropertyGrid.customCategory("*AdressInfo")]
    [CustomPropertyGrid.DisplayName("*GlbName")]
    [CustomPropertyGrid.PropertyOrder(7)]
    [TypeConverter(typeof(PVNameConverter))]
    [Editor(typeof(CustomPropertyGrid.AdressInfoEditor), typeof(UITypeEditor))]
    public string AdressInfo
    {
        get
        {
            // Read-only text for the grid; empty when there is no address.
            if (pr_Adresse != null)
                return pr_Adresse.getInfo;

            return string.Empty;
        }
    }
    [CustomPropertyGrid.customCategory("*AdressInfo")]
    [CustomPropertyGrid.DisplayName("*Bild_Offset_verwenden")]
    [CustomPropertyGrid.PropertyOrder(8)]
    [CustomPropertyGrid.customDescription("*Bild_Offset_verwenden_desc")]
    [TypeConverter(typeof(BooleanConverter))]
    public bool Hauptadresse_Bild_Offset_verwenden
    {
        get => this[0];
        set
        {
            this[0] = value;
            GlobalFile.SetChangeFlag(true);
            // The parameterless and legacy constructors both set an address, but the int
            // constructor does not.
            if (pr_Adresse != null)
                pr_Adresse.BildOffset_Verwenden = value;
        }
    }
    [CustomPropertyGrid.customDescription("*ArrayItem_desc")]
    [CustomPropertyGrid.PropertyOrder(10)]
    [CustomPropertyGrid.customCategory("*AdressInfo")]
    [CustomPropertyGrid.DisplayName("*ArrayItem")]
    public int Hauptadresse_ArrayIndex
    {
        get
        {
            if (pr_Adresse != null)
                return pr_Adresse.ArrayIndex;

            return 0;
        }
        // Both the address and the value go by reference, so SetArrayGrenzen can change either of
        // them.
        set => SetArrayGrenzen(ref pr_Adresse, ref value);
    }
    [CustomPropertyGrid.DisplayName("*Array_Offset_verwenden")]
    [CustomPropertyGrid.PropertyOrder(11)]
    [CustomPropertyGrid.customCategory("*AdressInfo")]
    [CustomPropertyGrid.customDescription("*Array_Offset_verwenden_desc")]
    [TypeConverter(typeof(BooleanConverter))]
    public bool Hauptadresse_ArrayIndexOffset_Verwenden
    {
        get
        {
            if (pr_Adresse != null)
                return pr_Adresse.ArrayIndexOffset_Verwenden;

            return false;
        }
        set
        {
            // With no address the value is ignored and the project is not marked as changed.
            if (pr_Adresse != null)
            {
                pr_Adresse.ArrayIndexOffset_Verwenden = value;
                GlobalFile.SetChangeFlag(true);
            }
        }
    }
    [CustomPropertyGrid.customCategory("*Verhalten")]
    [CustomPropertyGrid.DisplayName("*MediaModus")]
    [CustomPropertyGrid.customDescription("*MediaModus_desc")]
    [CustomPropertyGrid.PropertyOrder(8)]
    [TypeConverter(typeof(MediaModusConverter))]
    public int Modus
    {
        get => pr_Modus;
        set
        {
            // No range check here; any integer is stored and only turned into text by
            // MediaModusConverter.
            pr_Modus = value;
            GlobalFile.SetChangeFlag(true);
        }
    }
    [CustomPropertyGrid.customCategory("*Verhalten")]
    [CustomPropertyGrid.DisplayName("*MediaName")]
    [CustomPropertyGrid.customDescription("*MediaName_desc")]
    [CustomPropertyGrid.PropertyOrder(9)]
    [TypeConverter(typeof(MediaAdresseConverter))]
    public string NameAdresse
    {
        get => pr_NameAdresse;
        set
        {
            pr_NameAdresse = value;
            GlobalFile.SetChangeFlag(true);
        }
    }
    [CustomPropertyGrid.customCategory("*Darstellung")]
    [CustomPropertyGrid.PropertyOrder(10)]
    [CustomPropertyGrid.customDescription("*3DRahmen_desc")]
    [CustomPropertyGrid.DisplayName("*3DRahmen")]
    [TypeConverter(typeof(BooleanConverter))]
    public bool Mode3D
    {
        get => pr_Mode3D;
        set
        {
            pr_Mode3D = value;
            GlobalFile.SetChangeFlag(true);
        }
    }
    [CustomPropertyGrid.DisplayName("*frmChannels_INIFile")]
    [Editor(typeof(CustomPropertyGrid.Mediafield_INI_Editor), typeof(UITypeEditor))]
    [CustomPropertyGrid.customDescription("*frmChannels_INIFile")]
    [CustomPropertyGrid.PropertyOrder(33)]
    [CustomPropertyGrid.customCategory("*Verhalten")]
    public string IniFile
    {
        get => pr_IniFile;
        set
        {
            pr_IniFile = value;
            GlobalFile.SetChangeFlag(true);
        }
    }

    /// <summary>
    /// Sets only the picture number; the address, name and INI path stay null.
    /// </summary>
    public Feld_Media(int pic)
        : base()
    {
        BildNr = pic;
    }

    public Feld_Media()
        : base()
    {
        FeldName = string.Empty;
        Layer = 0;
        pr_Adresse = new PVADR(0, 0, 0, 0, 0);
        pr_NameAdresse = string.Empty;

        // Copies size and 3D flag from the stored default media field, since existingField is
        // false.
        setViewSettings(GlobalFile.fieldDefaults[30]);
    }

    public Feld_Media(cOldFeldDaten f)
        : base()
    {
        pr_Feldnummer = f.FeldNum;
        FeldName = f.FeldNam.TrimEnd();
        // Builds the info text number from two legacy bytes, parameter 5 as the high byte and 4 as
        // the low byte: 1 and 2 give 256 * 1 + 2 = 258. Checked arithmetic throws on overflow.
        InfoText = checked(256 * f.get_TextPara(5) + f.get_TextPara(4));

        Position = new Rectangle(f.Position1, f.Position2, f.Position3, f.Position4);
        isMarkiert = false;
        BildNr = f.BildNr;

        // Layers outside 0 to 15 fall back to 0, so a legacy value of 20 becomes layer 0.
        if (f.Layer >= 0 & f.Layer <= 15) 
            Layer = f.Layer;
        else
            Layer = 0;

        isFixed = f.Fixed;
        FieldgroupableBlocked = true;
        // A zero address is set first so the Adresse setter has an index to copy, and so a legacy
        // address that fails validation still leaves a usable address for the ArrayIndex
        // assignment below.
        pr_Adresse = new PVADR(0, 0, 0, 0, 0);
        Adresse = new PVADR((int)f.Adresse1, (int)f.Adresse2, (int)f.Adresse3, f.Adresse4, 0);
        // Runs after the setter has copied the old index, so the legacy array item is the value
        // that sticks.
        Adresse.ArrayIndex = f.ArrayItem;

        // These go through the property setters, so building from a legacy record marks the
        // project as changed.
        Modus = f.Nachkomma;
        Mode3D = f.D3Darst != 0;

        // Legacy strings are fixed-length, padded with spaces or NUL characters, which must be cut
        // before joining or comparing.
        var trim = new[] { ' ', '\0' };

        // NameAdresse is built by joining Formel, Aufruf, HotKey and up to three font columns in
        // that order, each trimmed: "abc" and "def" give "abcdef".
        if (f.Formel != null)
            NameAdresse = f.Formel.TrimEnd(trim);
        else
            NameAdresse = string.Empty;

        if (f.Aufruf is not null)
            NameAdresse += f.Aufruf.TrimEnd(trim);

        if (f.HotKey is not null)
        {
            // A HotKey of "ohne", in any letter case, is skipped rather than appended.
            if (string.Compare(f.HotKey.TrimEnd(trim), "ohne", StringComparison.CurrentCultureIgnoreCase) != 0)
                NameAdresse += f.HotKey.TrimEnd(trim);
        }

        if (f.get_Schrift(0) is not null)
        {
            // The default font names are skipped, so only non-default text in these columns is
            // appended.
            if (string.Compare(f.get_Schrift(0).TrimEnd(trim), "Microsoft Sans Serif", StringComparison.CurrentCultureIgnoreCase) != 0 &&
                string.Compare(f.get_Schrift(0).TrimEnd(trim), "MS Sans Serif", StringComparison.CurrentCultureIgnoreCase) != 0)
                NameAdresse += f.get_Schrift(0).TrimEnd(trim);
        }

        if (f.get_Schrift(1) is not null)
        {
            if (string.Compare(f.get_Schrift(1).TrimEnd(trim), "Microsoft Sans Serif", StringComparison.CurrentCultureIgnoreCase) != 0 &&
                string.Compare(f.get_Schrift(1).TrimEnd(trim), "MS Sans Serif", StringComparison.CurrentCultureIgnoreCase) != 0)
                NameAdresse += f.get_Schrift(1).TrimEnd(trim);
        }

        if (f.get_Schrift(2) is not null)
        {
            if (string.Compare(f.get_Schrift(2).TrimEnd(trim), "Microsoft Sans Serif", StringComparison.CurrentCultureIgnoreCase) != 0 &&
                string.Compare(f.get_Schrift(2).TrimEnd(trim), "MS Sans Serif", StringComparison.CurrentCultureIgnoreCase) != 0)
                NameAdresse += f.get_Schrift(2).TrimEnd(trim);
        }
    }

    protected override void OnPaint(PaintEventArgs pe)
    {
        // The background is forced to opaque light gray on every paint, overriding any colour set
        // elsewhere.
        BackColor = Color.FromArgb(255, 192, 192, 192);
        string FilenameImage = GlobalFile.AppPath + @"VISSYMBO\20\00.bmp";

        if (File.Exists(FilenameImage))
        {
            // The stream is closed right after drawing so the bitmap file is not held open between
            // repaints.
            FileStream f = new FileStream(FilenameImage, FileMode.Open, FileAccess.Read);
            Image image = Image.FromStream(f);
            // Centers the image: client width 100 and image width 40 give x = 50 - 20 = 30; the
            // same is done vertically.
            pe.Graphics.DrawImage(image, checked((int)Math.Round(ClientRectangle.Width / 2d - (double)image.Width / 2d)), checked((int)Math.Round((double)ClientRectangle.Height / 2d - (double)image.Height / 2d)), image.Width, image.Height);
            image.Dispose();
            f.Close();
        }
        else
        {
            var font = new Font("Arial", 10f, FontStyle.Regular);
            var converter = new MediaModusConverter();
            // Without the bitmap, the converter turns the mode number into its display text for
            // the first line.
            string s = converter.ConvertToString(Modus);

            var stringSize = pe.Graphics.MeasureString(s, font);
            // The mode text ends at the vertical center and NameAdresse starts one pixel below it:
            // with height 60 and a text height of 15, the lines start at y 15 and 31.
            int Y = checked((int)Math.Round(Height / 2d - stringSize.Height));
            int X = checked((int)Math.Round((double)((Width - stringSize.Width) / 2f)));
            pe.Graphics.DrawString(s, font, new SolidBrush(ForeColor), X, Y);

            s = NameAdresse;
            stringSize = pe.Graphics.MeasureString(s, font);
            X = checked((int)Math.Round((double)((Width - stringSize.Width) / 2f)));
            Y = checked((int)Math.Round(Height / 2d + 1d));
            pe.Graphics.DrawString(s, font, new SolidBrush(ForeColor), X, Y);
        }

        // Draws a two-pixel frame, with dark lines on the left and top and light lines on the
        // right and bottom; the outer and inner lines use different shades.
        if (pr_Mode3D)
        {
            Pen pen1 = new Pen(GlobalFile.BorderColorDark);
            Pen pen2 = new Pen(GlobalFile.BorderColorLight);
            
            Pen pen3 = new Pen(GlobalFile.BorderColorDarkDark);
            Pen pen4 = new Pen(GlobalFile.BorderColorLightLight);

            pe.Graphics.DrawLine(pen1, 0, 0, 0, Height);
            pe.Graphics.DrawLine(pen3, 1, 0, 1, checked(Height - 1));

            pe.Graphics.DrawLine(pen1, 0, 0, Width, 0);
            pe.Graphics.DrawLine(pen3, 1, 1, Width, 1);

            pe.Graphics.DrawLine(pen2, checked(Width - 2), 1, checked(Width - 2), Height);
            pe.Graphics.DrawLine(pen4, checked(Width - 1), 0, checked(Width - 1), Height);

            pe.Graphics.DrawLine(pen2, 1, checked(Height - 2), checked(Width - 2), checked(Height - 2));
            pe.Graphics.DrawLine(pen4, 0, checked(Height - 1), Width, checked(Height - 1));

            pen1.Dispose();
            pen2.Dispose();

            pen3.Dispose();
            pen4.Dispose();
        }

        base.OnPaint(pe);
    }
    /// <summary>
    /// Shown name of the field type, looked up in the current language.
    /// </summary>
    public override string ToString() => GlobalFile.Language.GetString("*field_type_media");

    // HTML ==================================
    public static string GetHTMLDefinition()
    {
        StringBuilder toWriteOut = null;
        try
        {
            toWriteOut = new StringBuilder();

            StringBuilder sb = toWriteOut;

            sb.AppendLine("var mediafeld = function(canvas){");
            sb.AppendLine();

            sb.AppendLine("   var canv;");
            sb.AppendLine("   var that = this;");
            sb.AppendLine();

            sb.AppendLine("   this.pvAdr = null;");
            sb.AppendLine();

            sb.AppendLine("   function constr(){");
            sb.AppendLine("       canv = canvas;");
            sb.AppendLine("   };constr();");
            sb.AppendLine();

            sb.AppendLine("   this.draw = function(){");
            sb.AppendLine("   }");
            sb.AppendLine();

            sb.AppendLine("   this.refresh = function(){");
            sb.AppendLine("   }");
            sb.AppendLine();

            sb.AppendLine("   this.initPV = function(fieldIndex, grOffset, pvOffset, ayOffset){");
            sb.AppendLine("   }");
            sb.AppendLine();

            sb.AppendLine("   this.UpdatePV = function(pvString){");
            sb.AppendLine("   }");
            sb.AppendLine();

            sb.AppendLine("};");

            sb = null;
        }
        catch (Exception)
        {
        }

        return toWriteOut.ToString();
    }

    public override string GetHTML(int fieldIndex, int xOffset = 0, int yOffset = 0, int fillWidth = 0, int fillHeight = 0, int Offset_GR = 0, int Offset_PV = 0, int Offset_ArrayIndex = 0)
    {
        StringBuilder toWriteOut = null;
        try
        {
            toWriteOut = new StringBuilder();
            StringBuilder sb = toWriteOut;

            // Offsets shift the field inside the page: Left 10 with xOffset 5 gives left:15px. The
            // div id uses the field index, matching the fieldList slot set below.
            string html = "<div id=\"Feld_" + fieldIndex + "\" style=\"position:absolute;" +
                "left:" + checked(Left + xOffset) + "px;" +
                "top:" + checked(Top + yOffset) + "px;" +
                "width:" + Width + "px;" +
                "height:" + Height + "px;" +
                "\"";

            // A tooltip is added only when the project uses info texts and the lookup by info text
            // number and web language gives a non-empty string, which is HTML-encoded for the
            // attribute.
            if (GlobalFile.glbProject.useInfoText != 0)
            {
                string infoTxt = "";
                TextKey tmpTK = new TextKey(InfoText, GlobalFile.glbProject.webRemoteSettings.language);

                infoTxt = Conversions.ToString(GlobalFile.glbProject.InfoTextList[tmpTK]);

                if (infoTxt != null && infoTxt.Length > 0)
                {
                    html += " title=\"" + WebUtility.HtmlEncode(infoTxt) + "\"";
                    infoTxt = null;
                }
            }

            html += ">";

            sb.AppendLine(html);

            // NameAdresse goes into the src attribute HTML-encoded, so whatever the designer entered
            // (URL or media path) is what the web view loads; an empty value yields an empty src.
            sb.AppendLine("       <iframe frameBorder=\"0\" src=\"" + WebUtility.HtmlEncode(pr_NameAdresse) + "\" width=\"100%\" height=\"100%\"></iframe>");
            sb.AppendLine("</div>");

            sb.AppendLine("<script>");
            // The script builds the field with a null canvas, since the iframe needs no drawing
            // surface.
            sb.AppendLine("   fieldList[" + fieldIndex + "] = new mediafeld(null);");
            sb.AppendLine("</script>");

            sb = null;
        }
        catch (Exception)
        {
            // Any failure while building gives an empty string, so the page leaves this field out.
            return string.Empty;
        }
        finally { }

        if (toWriteOut is not null)
            return toWriteOut.ToString();
        else
            return string.Empty;
    }
    public override void setViewSettings(Feld tmp, bool existingField = false)
    {
        try
        {
            // Settings from any other field type are ignored, leaving this field unchanged.
            if (tmp is not null && tmp is Feld_Media)
            {
                Feld_Media temp = (Feld_Media)tmp;

                // An existing field keeps its size and only takes the 3D flag; a new field also
                // takes the width and height.
                if (existingField == false)
                {
                    Width = temp.Width;
                    Height = temp.Height;
                }

                pr_Mode3D = temp.Mode3D;
                temp = null;
            }
        }
        catch (Exception ex)
        {
            // Errors are logged and swallowed, so callers never see an exception from here.
            GlobalFile.WriteToErrorLog(ex.ToString());
        }
    }
}
