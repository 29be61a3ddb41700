/*
 * Defines three designer field types built on Feld: a line animation with a main address and
 * colour, a print-format field holding one variable string, and a picture-format field with a main
 * address plus position and size numbers. Every property setter raises GlobalFile.SetChangeFlag,
 * and the property-grid attributes decide how each member is shown or hidden. Each type has three
 * constructors: one from a picture number, a default one that copies view settings from
 * GlobalFile.fieldDefaults, and one that fills the field from a cOldFeldDaten record. OnPaint
 * draws a preview of each field, with a four-pen border built from the GlobalFile border colours.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace ValvoTra
{
    //Linienanimation
    public class Feld_LinienAnimation : Feld
    {
        /// <summary>
        /// Main address of the line animation. The default and record constructors start it as an
        /// all-zero PVADR; the picture-number constructor leaves it null, which is why most getters
        /// below test it first.
        /// </summary>
        private PVADR pr_Adresse;
        /// <summary>
        /// When true, OnPaint adds the two-pixel bevelled border after drawing the lines.
        /// </summary>
        private bool pr_Mode3D;
        /// <summary>
        /// Fill colour for the inner area, painted with a two-pixel margin on every side;
        /// setViewSettings or the record constructor supplies it.
        /// </summary>
        private CustomColor pr_backcolor;

        /// <summary>
        /// Hidden from the property grid by Browsable(false); reads and writes the inherited
        /// pr_Autosize directly and, unlike the visible properties, does not raise the change flag.
        /// </summary>
        [Browsable(false)]
        public virtual bool Auto_Size
        {
            get { return pr_Autosize; }
            set { pr_Autosize = value; }
        }

        /// <summary>
        /// Overridden only to attach Browsable(false), so the grid hides the effect setting; get
        /// and set pass straight through to Feld.
        /// </summary>
        [Browsable(false)]
        public override FieldEffect Effect
        {
            get { return base.Effect; }
            set { base.Effect = value; }
        }

        /// <summary>
        /// Same pattern as Effect: hides the corner rounding from the grid while keeping the base
        /// behaviour.
        /// </summary>
        [Browsable(false)]
        public override int RoundCorners
        {
            get { return base.RoundCorners; }
            set { base.RoundCorners = value; }
        }




        #region "  Properties "
        // 'L5=Adresse
        [CustomPropertyGrid.DisplayName("*Adresse")]
        [CustomPropertyGrid.PropertyOrderAttribute(6)]
        [CustomPropertyGrid.customCategory("*AdressInfo")]
        [CustomPropertyGrid.customDescription("*Adresse_desc")]
        public PVADR Adresse
        {
            get { return this.pr_Adresse; }
            set
            {
                // Addresses that fail the main-address restrictions are dropped without notice,
                // and the old address stays. An accepted address takes over the array index of the
                // current one, so picking a new address keeps the chosen array item; e.g. old
                // index 3, new value with index 0, stored address ends with index 3.
                if (value.isValid(new PVRestrictions(this, AdressTyp.Hauptadresse)))
                {
                    if ((this.pr_Adresse != null))
                    {
                        value.ArrayIndex = this.pr_Adresse.ArrayIndex;
                    }
                    this.pr_Adresse = value;
                    GlobalFile.SetChangeFlag(true);
                }
            }
        }

        #region Adressinfo
        [System.ComponentModel.Editor(typeof(CustomPropertyGrid.AdressInfoEditor), typeof(System.Drawing.Design.UITypeEditor))]
        [CustomPropertyGrid.DisplayName("*GlbName")]
        [CustomPropertyGrid.PropertyOrderAttribute(7)]
        [CustomPropertyGrid.customCategory("*AdressInfo")]
        [CustomPropertyGrid.customDescription("*AdressInfo_desc")]
        [TypeConverter(typeof(PVNameConverter))]
        public string AdressInfo
        {
            get
            {
                // Read-only text for the grid: the address info, or an empty string while no
                // address exists.
                if ((this.pr_Adresse != null))
                {
                    return this.pr_Adresse.getInfo;
                }
                return string.Empty;
            }
        }

        [CustomPropertyGrid.DisplayName("*Bild_Offset_verwenden")]
        [CustomPropertyGrid.PropertyOrderAttribute(8)]
        [CustomPropertyGrid.customCategory("*AdressInfo")]
        [CustomPropertyGrid.customDescription("*Bild_Offset_verwenden_desc")]
        [TypeConverter(typeof(BooleanConverter))]
        public bool Hauptadresse_Bild_Offset_verwenden
        {
            get { return this[0]; }
            set
            {
                // The flag lives in the inherited indexer slot 0 and is mirrored into the address;
                // the getter reads only the indexer, so both must be written together.
                this[0] = value;

                GlobalFile.SetChangeFlag(true);
                this.pr_Adresse.BildOffset_Verwenden = value;
            }
        }

        [CustomPropertyGrid.DisplayName("*ArrayItem")]
        [CustomPropertyGrid.PropertyOrderAttribute(9)]
        [CustomPropertyGrid.customCategory("*AdressInfo")]
        [CustomPropertyGrid.customDescription("*ArrayItem_desc")]
        public int Hauptadresse_ArrayIndex
        {
            get
            {
                // Reports 0 while no address exists.
                if ((this.pr_Adresse != null))
                {
                    return this.pr_Adresse.ArrayIndex;
                }

                return 0;
            }
            set
            {
                // Both the address and the requested index go by reference to the inherited
                // SetArrayGrenzen, so that method may change either one; this setter stores
                // nothing itself.
                SetArrayGrenzen(ref this.pr_Adresse, ref value);
            }
        }

        [CustomPropertyGrid.DisplayName("*Array_Offset_verwenden")]
        [CustomPropertyGrid.PropertyOrderAttribute(10)]
        [CustomPropertyGrid.customCategory("*AdressInfo")]
        [CustomPropertyGrid.customDescription("*Array_Offset_verwenden_desc")]
        [TypeConverter(typeof(BooleanConverter))]
        public bool Hauptadresse_ArrayIndexOffset_Verwenden
        {
            get
            {
                if ((this.pr_Adresse != null))
                {
                    return this.pr_Adresse.ArrayIndexOffset_Verwenden;
                }
                return default(bool);
            }
            set
            {
                // Without an address the write is ignored and no change flag is raised; the getter
                // then returns false.
                if ((this.pr_Adresse != null))
                {
                    this.pr_Adresse.ArrayIndexOffset_Verwenden = value;
                    GlobalFile.SetChangeFlag(true);
                }
            }
        }
        #endregion
        #region "Darstellung"

        //'U1=3d Rahmen
        [CustomPropertyGrid.DisplayName("*3DRahmen")]
        [CustomPropertyGrid.PropertyOrderAttribute(8)]
        [CustomPropertyGrid.customCategory("*Darstellung")]
        [CustomPropertyGrid.customDescription("*3DRahmen_desc")]
        [TypeConverter(typeof(BooleanConverter))]
        public bool Mode3D
        {
            // Plain flag read by OnPaint; setting it marks the document as changed but does not
            // trigger a repaint here.
            get { return this.pr_Mode3D; }
            set
            {
                this.pr_Mode3D = value;
                GlobalFile.SetChangeFlag(true);
            }
        }

        //Hintergrundfarbe
        [CustomPropertyGrid.DisplayName("*BackColor")]
        [CustomPropertyGrid.PropertyOrderAttribute(9)]
        [CustomPropertyGrid.customCategory("*Darstellung")]
        [CustomPropertyGrid.customDescription("*BackColor_desc")]
        [System.ComponentModel.Editor(typeof(CustomPropertyGrid.CustomColorSelector), typeof(System.Drawing.Design.UITypeEditor))]
        [TypeConverter(typeof(CustomColorConverter))]
        public CustomColor Hintergrundfarbe
        {
            get { return pr_backcolor; }
            set
            {
                this.pr_backcolor = value;
                GlobalFile.SetChangeFlag(true);
            }
        }

        #endregion
        #endregion


        #region "New, Init"

        public Feld_LinienAnimation(int pic)
        {
            // Sets only the picture number: no address, colour or defaults are applied, so
            // pr_Adresse and pr_backcolor stay null until assigned.
            BildNr = pic;
        }

        public Feld_LinienAnimation()
        {
            this.FeldName = string.Empty;
            // The zero address ensures the getters see an address before any real one is chosen.
            this.Layer = 0;
            //belegt die Ramenadresse für Aktualisierungsanfragen mit null
            this.pr_Adresse = new PVADR(0, 0, 0, 0, 0);

            // Slot 24 of the defaults table is the template for this type; setViewSettings copies
            // from it only if it really is a Feld_LinienAnimation.
            setViewSettings(GlobalFile.fieldDefaults[24]);
        }

        public Feld_LinienAnimation(cOldFeldDaten f)
        {
            //Standardbelegungen
            this.pr_Feldnummer = f.FeldNum;
            this.FeldName = f.FeldNam.TrimEnd();
            // Two one-byte text parameters form one number, parameter 5 as high byte; e.g. 1 and
            // 44 give 256 * 1 + 44 = 300.
            InfoText = (256 * f.get_TextPara(5)) + f.get_TextPara(4);

            // Record values map to x, y, width and height in the order Rectangle expects.
            this.Position = new Rectangle(f.Position1, f.Position2, f.Position3, f.Position4);
            this.isMarkiert = false;

            this.BildNr = f.BildNr;

            // Only layers 0 to 15 are taken over; anything else, such as 20 or -1, falls back to
            // layer 0.
            if (f.Layer >= Convert.ToSByte(0) && f.Layer <= Convert.ToSByte(15))
            {
                this.Layer = f.Layer;
            }
            else
            {
                this.Layer = 0;
            }

            this.isFixed = f.Fixed;
            RoundCorners = f.RoundCorners;
            Effect = f.Effect;
            FieldgroupableBlocked = true;

            // A zero address is set first so the Adresse setter has a current address to take an
            // array index from, and so the field still holds an address if the record's address
            // fails validation.
            this.pr_Adresse = new PVADR(0, 0, 0, 0, 0);
            this.Adresse = new PVADR((int)f.Adresse1, (int)f.Adresse2, (int)f.Adresse3, f.Adresse4, 0);
            // Runs after the setter, so the record's array item replaces the index the setter
            // copied from the zero address.
            this.Adresse.ArrayIndex = f.ArrayItem;
            this.Mode3D = (f.D3Darst != 0);

            // The stored value is read as one packed ARGB integer, then its channels go to
            // CustomColor in the order B, G, R after a leading 255; e.g. stored 0x0000FF gives
            // R=0, G=0, B=255 and the call CustomColor(255, 255, 0, 0).
            System.Drawing.Color c = System.Drawing.Color.FromArgb((int)f[0]);
            Hintergrundfarbe = new CustomColor(255, c.B, c.G, c.R);
        }

        #endregion


        protected override void OnPaint(PaintEventArgs pe)
        {
            pe.Graphics.SmoothingMode = System.Drawing.Drawing2D.SmoothingMode.AntiAlias;
            // The fill leaves two pixels free on every side, which is where the optional border
            // lines are drawn.
            pe.Graphics.FillRectangle(new SolidBrush(pr_backcolor.ToColor()), 2, 2, this.Width - 4, this.Height - 4);

            Pen p = new Pen(Color.White);
            p.Width = 1f;

            // The four DrawLine calls form one connected white zigzag scaled to the control: (W/8,
            // 2H/3), (W/3, H/16), (7W/8, 3H/4), (W/4, 7H/8), (W/2, H/2). For an 80 x 48 field this
            // is (10,32), (27,3), (70,36), (20,42), (40,24), each coordinate rounded by
            // Convert.ToInt32.
            pe.Graphics.DrawLine(p, System.Convert.ToInt32(this.Width / 8d), System.Convert.ToInt32(this.Height / 3d * 2d), System.Convert.ToInt32(this.Width / 3d), System.Convert.ToInt32(this.Height / 16d));
            pe.Graphics.DrawLine(p, System.Convert.ToInt32(this.Width / 3d), System.Convert.ToInt32(this.Height / 16d), System.Convert.ToInt32(this.Width / 8d * 7d), System.Convert.ToInt32(this.Height / 8d * 6d));

            pe.Graphics.DrawLine(p, System.Convert.ToInt32(this.Width / 8d * 7d), System.Convert.ToInt32(this.Height / 8d * 6d), System.Convert.ToInt32(this.Width / 4d) * 1, System.Convert.ToInt32(this.Height / 8d * 7d));

            pe.Graphics.DrawLine(p, System.Convert.ToInt32(this.Width / 4d) * 1, System.Convert.ToInt32(this.Height / 8d * 7d), System.Convert.ToInt32(this.Width / 2d), System.Convert.ToInt32(this.Height / 2d));

            //3D-Rahmendarstellung falls im unsichtbaren Hintergrundzustand
            if (pr_Mode3D == true)
            {
                Pen BorderPenD = new Pen(GlobalFile.BorderColorDark, 1.0f);
                Pen BorderPenL = new Pen(GlobalFile.BorderColorLight, 1.0f);
                Pen BorderPenDD = new Pen(GlobalFile.BorderColorDarkDark, 1.0f);
                Pen BorderPenLL = new Pen(GlobalFile.BorderColorLightLight, 1.0f);
                // Dark pens on the left and top, light pens on the right and bottom, each side two
                // pixels wide (outer and inner line), give the bevelled look.
                pe.Graphics.DrawLine(BorderPenD, 0, 0, 0, this.Height);
                pe.Graphics.DrawLine(BorderPenDD, 1, 0, 1, this.Height - 1);
                pe.Graphics.DrawLine(BorderPenD, 0, 0, this.Width, 0);
                pe.Graphics.DrawLine(BorderPenDD, 1, 1, this.Width, 1);
                pe.Graphics.DrawLine(BorderPenL, this.Width - 2, 1, this.Width - 2, this.Height);
                pe.Graphics.DrawLine(BorderPenLL, this.Width - 1, 0, this.Width - 1, this.Height);
                pe.Graphics.DrawLine(BorderPenL, 1, this.Height - 2, this.Width - 2, this.Height - 2);
                pe.Graphics.DrawLine(BorderPenLL, 0, this.Height - 1, this.Width, this.Height - 1);
                // The four pens are created on every paint, so they are disposed here once the
                // border is drawn.
                BorderPenD.Dispose();
                BorderPenL.Dispose();
                BorderPenDD.Dispose();
                BorderPenLL.Dispose();
                BorderPenD = null;
                BorderPenL = null;
                BorderPenDD = null;
                BorderPenLL = null;
            }

            // Runs after the custom drawing, so whatever the base class paints appears on top of
            // it.
            base.OnPaint(pe);
        }

        public override string ToString()
        {
            // Returns the localized type name from the language table.
            return GlobalFile.Language.GetString("*field_type_linienanimation");
        }

        /// <summary>
        /// Copies the 3D flag and background colour from a template of the same type; the size is
        /// not copied and existingField has no effect here. Mode3D is written through the field, so
        /// only the colour assignment raises the change flag. Templates of another type or null are
        /// ignored, and exceptions are logged instead of thrown.
        /// </summary>
        public override void setViewSettings(Feld tmp, bool existingField = false)
        {
            try
            {
                if ((tmp != null) && tmp is Feld_LinienAnimation)
                {
                    Feld_LinienAnimation src = (Feld_LinienAnimation)tmp;
                    this.pr_Mode3D = src.Mode3D;
                    this.Hintergrundfarbe = src.Hintergrundfarbe;
                }
            }
            catch (Exception ex)
            {
                GlobalFile.WriteToErrorLog(ex.ToString());
            }
        }
    }

    //ProFormat
    public class Feld_ProFormat : Feld
    {
        /// <summary>
        /// The format string shown in the field. Once set through the property it is never null,
        /// because GetAllowedVarString turns null into an empty string; only the picture-number
        /// constructor leaves it null.
        /// </summary>
        private string pr_VariableZeichenkette;


        /// <summary>
        /// Hidden from the grid and writes pr_Autosize without raising the change flag, as in the
        /// other field types.
        /// </summary>
        [Browsable(false)]
        public virtual bool Auto_Size
        {
            get { return pr_Autosize; }
            set { pr_Autosize = value; }
        }

        [Browsable(false)]
        public override FieldEffect Effect
        {
            get { return base.Effect; }
            set { base.Effect = value; }
        }

        [Browsable(false)]
        public override int RoundCorners
        {
            get { return base.RoundCorners; }
            set { base.RoundCorners = value; }
        }




        #region "  Properties "

        //Variable Zeichenkette
        [System.ComponentModel.Editor(typeof(CustomPropertyGrid.VarStringSelector), typeof(System.Drawing.Design.UITypeEditor))]
        [CustomPropertyGrid.DisplayName("*VarString")]
        [CustomPropertyGrid.PropertyOrderAttribute(7)]
        [CustomPropertyGrid.customCategory("*Verhalten")]
        [CustomPropertyGrid.customDescription("*VarString_desc")]
        public string VariableZeichenkette
        {
            get { return this.pr_VariableZeichenkette; }
            set
            {
                // The input is first normalized to the spelling of a known format string, so the
                // case-insensitive test below and later readers see the canonical form.
                pr_VariableZeichenkette = GetAllowedVarString(value);

                if (pr_VariableZeichenkette.ToUpper() == "@DBAUTO_Increment_PRIMARY".ToUpper())
                {
                    // Only an empty or missing field name is replaced with the fixed default name;
                    // an existing name is kept.
                    if ((this.FeldName == null) || (this.FeldName.Length < 1))
                    {
                        this.FeldName = "CALLARO_AUTO_ID";
                    }
                }

                GlobalFile.SetChangeFlag(true);
            }
        }
        #endregion


        #region "New, Init"

        public Feld_ProFormat(int pic)
        {
            // Sets only the picture number, so the variable string stays null until assigned.
            this.BildNr = pic;
        }

        public Feld_ProFormat()
        {
            this.FeldName = string.Empty;
            this.Layer = 0;
            this.pr_VariableZeichenkette = string.Empty;

            // Slot 25 of the defaults table is the template; for a new field its width and height
            // are taken over.
            setViewSettings(GlobalFile.fieldDefaults[25]);
        }

        public Feld_ProFormat(cOldFeldDaten f)
        {
            //Standardbelegungen
            this.pr_Feldnummer = f.FeldNum;
            this.FeldName = f.FeldNam.TrimEnd();

            // Same byte pairing as the other record constructors: parameter 5 high byte, parameter
            // 4 low byte.
            InfoText = (256 * f.get_TextPara(5)) + f.get_TextPara(4);

            this.Position = new Rectangle(f.Position1, f.Position2, f.Position3, f.Position4);
            this.isMarkiert = false;
            this.FieldgroupableBlocked = true;

            this.BildNr = f.BildNr;

            // Layers outside 0 to 15 fall back to 0.
            if (f.Layer >= Convert.ToSByte(0) && f.Layer <= Convert.ToSByte(15))
            {
                this.Layer = f.Layer;
            }
            else
            {
                this.Layer = 0;
            }

            this.isFixed = f.Fixed;

            // Goes through the property, so normalization and the automatic field name apply. The
            // field name is set earlier, so a name from the record prevents the default name.
            this.VariableZeichenkette = f.Aufruf.TrimEnd();
        }

        #endregion


        private string GetAllowedVarString(string suggestedString)
        {
            if (suggestedString == null || suggestedString.Length == 0)
                return string.Empty;

            string[] allowedStrings = GetAllowedStrings();
            if (allowedStrings != null)
            {
                //only check for format strings if it's a single string
                if(suggestedString.IndexOf("=") == -1)
                {
                    foreach (string s in allowedStrings)
                    {
                        if (s.ToLower() == suggestedString.ToLower())
                            return s;
                    }
                }
                else
                {
                    string[] formatValue = suggestedString.Split('=');

                    //allowed strings can either have a format value (@FSIZE=20) or just declare the string (TAG)
                    if (formatValue.Length == 2 && formatValue[0] != null && formatValue[1] != null && formatValue[0] != string.Empty && formatValue[1] != string.Empty)
                    {
                        foreach (string s in allowedStrings)
                        {
                            // Entries without '=' give -1 and entries starting with '=' give 0;
                            // neither can match in this branch.
                            int equalsPos = s.IndexOf("=");
                            if (equalsPos > 0 && s.Substring(0, equalsPos).ToLower() == formatValue[0].ToLower())
                                return s.Substring(0, equalsPos + 1) + formatValue[1];
                        }
                    }
                }
            }
            return suggestedString;
        }

        public static string[] GetAllowedStrings()
        {
            // A new array is built on every call, so callers can change the result without
            // affecting later calls. Entries with a placeholder after '=' only supply the key for
            // format strings; the placeholder is replaced by the user's value. In
            // GetAllowedVarString the first matching entry wins.
            string[] retval = new string[38];

            retval[0] = "@ZEILENANZ=xx";
            retval[1] = "@ZEILE";
            retval[2] = "@SEITE";
            retval[3] = "@DATUM";
            retval[4] = "@ZEIT";
            retval[5] = "@TAG";
            retval[6] = "@MONAT";
            retval[7] = "@STUNDE";
            retval[8] = "@MINUTE";
            retval[9] = "@SEKUNDE";
            retval[10] = "ASCII-CODE";
            retval[11] = "Zeichenkette";
            retval[12] = "@Drucker=xxxx";
            retval[13] = "@QUERF";
            retval[14] = "@HOCHF";
            retval[15] = "@PHOEHE=xx";
            retval[16] = "@PBREITE=xx";
            retval[17] = "@PSIZE=xx";
            retval[18] = "@FONT=xx";
            retval[19] = "@FSIZE=xx";
            retval[20] = "@LINIE=xx";
            retval[21] = "@LEER=xx";
            retval[22] = "@FETT";
            retval[23] = "@NFETT";
            retval[24] = "@UNTER";
            retval[25] = "@NUNTER";
            retval[26] = "@KURSIV";
            retval[27] = "@NKURSIV";
            retval[28] = "@DB_DATE";
            retval[29] = "@DB_TIME";
            retval[30] = "@DBDATE_TIME";
            retval[31] = "@FN=x";
            retval[32] = "@TOP=xx";
            retval[33] = "@LEFT=xx";
            retval[34] = "@RIGHT=xx";
            retval[35] = "@BOTTOM=xx";
            retval[36] = "@DBAuto_Increment";
            retval[37] = "@DBAUTO_Increment_PRIMARY";

            return retval;
        }

        protected override void OnPaint(PaintEventArgs pe)
        {
            // The grey background is set again on every paint.
            this.BackColor = Color.FromArgb(255, 192, 192, 192);

            Font MyFont = new Font(FontFamily.GenericSansSerif, 10.0f);
            System.Drawing.SizeF MySize;
            float OuterHeight;
            int Y;
            int X;


            String str;
            str = pr_VariableZeichenkette;

            OuterHeight = this.Height;
            // Only the height of the measured text is used, to centre it vertically; e.g. field
            // height 30 and text height 16 give Y = 7. Horizontally the text starts at a fixed x
            // of 2.
            MySize = pe.Graphics.MeasureString(str, MyFont);
            Y = (int)Math.Round((OuterHeight - MySize.Height) / 2.0f);

            X = 2;
            pe.Graphics.DrawString(str, new Font(FontFamily.GenericSansSerif, 10.0f), new SolidBrush(Color.Black), X, Y);

            // Unlike the line animation, this border is always drawn; the pen layout is the same
            // dark top-left, light bottom-right bevel.
            Pen BorderPenD = new Pen(GlobalFile.BorderColorDark, 1.0f);
            Pen BorderPenL = new Pen(GlobalFile.BorderColorLight, 1.0f);
            Pen BorderPenDD = new Pen(GlobalFile.BorderColorDarkDark, 1.0f);
            Pen BorderPenLL = new Pen(GlobalFile.BorderColorLightLight, 1.0f);
            pe.Graphics.DrawLine(BorderPenD, 0, 0, 0, this.Height);
            pe.Graphics.DrawLine(BorderPenDD, 1, 0, 1, this.Height - 1);
            pe.Graphics.DrawLine(BorderPenD, 0, 0, this.Width, 0);
            pe.Graphics.DrawLine(BorderPenDD, 1, 1, this.Width, 1);
            pe.Graphics.DrawLine(BorderPenL, this.Width - 2, 1, this.Width - 2, this.Height);
            pe.Graphics.DrawLine(BorderPenLL, this.Width - 1, 0, this.Width - 1, this.Height);
            pe.Graphics.DrawLine(BorderPenL, 1, this.Height - 2, this.Width - 2, this.Height - 2);
            pe.Graphics.DrawLine(BorderPenLL, 0, this.Height - 1, this.Width, this.Height - 1);
            BorderPenD.Dispose();
            BorderPenL.Dispose();
            BorderPenDD.Dispose();
            BorderPenLL.Dispose();
            BorderPenD = null;
            BorderPenL = null;
            BorderPenDD = null;
            BorderPenLL = null;

            // Called last, after the text and border are drawn.
            base.OnPaint(pe);
        }

        public override string ToString()
        {
            // Localized type name for this field type.
            return GlobalFile.Language.GetString("*field_type_proformat");
        }

        /// <summary>
        /// Only the size is taken from a same-type template, and only for a new field
        /// (existingField false), so existing fields keep their size. Exceptions are logged, not
        /// thrown.
        /// </summary>
        public override void setViewSettings(Feld tmp, bool existingField = false)
        {
            try
            {
                if ((tmp != null) && tmp is Feld_ProFormat)
                {
                    Feld_ProFormat src = (Feld_ProFormat)tmp;
                    if (!existingField)
                    {
                        this.Width = src.Width;
                        this.Height = src.Height;
                    }
                }
            }
            catch (Exception ex)
            {
                GlobalFile.WriteToErrorLog(ex.ToString());
            }
        }
    }

    //Bildformat
    public class Feld_BildFormat : Feld
    {
        /// <summary>
        /// Main address of the picture-format field; it is null only after the picture-number
        /// constructor, and the getters below check for that.
        /// </summary>
        private PVADR pr_Adresse;
        /// <summary>
        /// Position and size values of the picture format: plain integers with no range check,
        /// filled from the record's text values 4 to 7 and not used by OnPaint.
        /// </summary>
        private int pr_XPosition;
        private int pr_YPosition;
        private int pr_Breite;
        private int pr_Höhe;


        /// <summary>
        /// Hidden from the grid; writes pr_Autosize directly without raising the change flag.
        /// </summary>
        [Browsable(false)]
        public virtual bool Auto_Size
        {
            get { return pr_Autosize; }
            set { pr_Autosize = value; }
        }

        [Browsable(false)]
        public override FieldEffect Effect
        {
            get { return base.Effect; }
            set { base.Effect = value; }
        }

        [Browsable(false)]
        public override int RoundCorners
        {
            get { return base.RoundCorners; }
            set { base.RoundCorners = value; }
        }



        #region "  Properties "
        //L5=Adresse
        [CustomPropertyGrid.DisplayName("*Adresse")]
        [CustomPropertyGrid.PropertyOrderAttribute(6)]
        [CustomPropertyGrid.customCategory("*AdressInfo")]
        [CustomPropertyGrid.customDescription("*Adresse_desc")]
        public PVADR Adresse
        {
            get { return this.pr_Adresse; }
            set
            {
                // Invalid addresses are ignored; an accepted one inherits the current array index,
                // as in the line animation.
                if (value.isValid(new PVRestrictions(this, AdressTyp.Hauptadresse)))
                {
                    if ((this.pr_Adresse != null))
                    {
                        value.ArrayIndex = this.pr_Adresse.ArrayIndex;
                    }
                    this.pr_Adresse = value;
                    GlobalFile.SetChangeFlag(true);
                }
            }
        }

        #region Hauptadresse
        [System.ComponentModel.Editor(typeof(CustomPropertyGrid.AdressInfoEditor), typeof(System.Drawing.Design.UITypeEditor))]
        [CustomPropertyGrid.DisplayName("*GlbName")]
        [CustomPropertyGrid.PropertyOrderAttribute(7)]
        [CustomPropertyGrid.customCategory("*AdressInfo")]
        [CustomPropertyGrid.customDescription("*AdressInfo_desc")]
        [TypeConverter(typeof(PVNameConverter))]
        public string AdressInfo
        {
            get
            {
                // Empty string while no address exists.
                if ((this.pr_Adresse != null))
                {
                    return this.pr_Adresse.getInfo;
                }
                return string.Empty;
            }
        }

        [CustomPropertyGrid.DisplayName("*Bild_Offset_verwenden")]
        [CustomPropertyGrid.PropertyOrderAttribute(8)]
        [CustomPropertyGrid.customCategory("*AdressInfo")]
        [CustomPropertyGrid.customDescription("*Bild_Offset_verwenden_desc")]
        [TypeConverter(typeof(BooleanConverter))]
        public bool Hauptadresse_Bild_Offset_verwenden
        {
            get { return this[0]; }
            set
            {
                // Stored in the inherited indexer slot 0 and mirrored into the address, which the
                // getter does not read back.
                this[0] = value;

                GlobalFile.SetChangeFlag(true);
                this.pr_Adresse.BildOffset_Verwenden = value;
            }
        }

        [CustomPropertyGrid.DisplayName("*ArrayItem")]
        [CustomPropertyGrid.PropertyOrderAttribute(9)]
        [CustomPropertyGrid.customCategory("*AdressInfo")]
        [CustomPropertyGrid.customDescription("*ArrayItem_desc")]
        public int Hauptadresse_ArrayIndex
        {
            get
            {
                if ((this.pr_Adresse != null))
                {
                    return this.pr_Adresse.ArrayIndex;
                }

                // Reports 0 while no address exists.
                return 0;
            }
            set
            {
                // SetArrayGrenzen gets the address and the value by reference and alone decides
                // what is stored.
                SetArrayGrenzen(ref this.pr_Adresse, ref value);
            }
        }

        [CustomPropertyGrid.DisplayName("*Array_Offset_verwenden")]
        [CustomPropertyGrid.PropertyOrderAttribute(10)]
        [CustomPropertyGrid.customCategory("*AdressInfo")]
        [CustomPropertyGrid.customDescription("*Array_Offset_verwenden_desc")]
        [TypeConverter(typeof(BooleanConverter))]
        public bool Hauptadresse_ArrayIndexOffset_Verwenden
        {
            get
            {
                if ((this.pr_Adresse != null))
                {
                    return this.pr_Adresse.ArrayIndexOffset_Verwenden;
                }
                return default(bool);
            }
            set
            {
                // Ignored without an address; the getter then reports false.
                if ((this.pr_Adresse != null))
                {
                    this.pr_Adresse.ArrayIndexOffset_Verwenden = value;
                    GlobalFile.SetChangeFlag(true);
                }
            }
        }
        #endregion


        #region "Verhalten"

        //XPosition
        [CustomPropertyGrid.DisplayName("*BildFormatX")]
        [CustomPropertyGrid.PropertyOrderAttribute(8)]
        [CustomPropertyGrid.customCategory("*Verhalten")]
        [CustomPropertyGrid.customDescription("*BildformatXPos_desc")]
        public int XPosition
        {
            get { return this.pr_XPosition; }
            set
            {
                // Stored as given, including negative values; only the change flag is raised.
                this.pr_XPosition = value;
                GlobalFile.SetChangeFlag(true);
            }
        }

        //YPosition
        [CustomPropertyGrid.DisplayName("*BildFormatY")]
        [CustomPropertyGrid.PropertyOrderAttribute(9)]
        [CustomPropertyGrid.customCategory("*Verhalten")]
        [CustomPropertyGrid.customDescription("*BildformatYPos_desc")]
        public int YPosition
        {
            get { return this.pr_YPosition; }
            set
            {
                this.pr_YPosition = value;
                GlobalFile.SetChangeFlag(true);
            }
        }

        //Breite
        [CustomPropertyGrid.DisplayName("*BildFormatBreite")]
        [CustomPropertyGrid.PropertyOrderAttribute(10)]
        [CustomPropertyGrid.customCategory("*Verhalten")]
        [CustomPropertyGrid.customDescription("*BildformatBreite_desc")]
        public int Breite
        {
            get { return this.pr_Breite; }
            set
            {
                this.pr_Breite = value;
                GlobalFile.SetChangeFlag(true);
            }
        }

        //Höhe
        [CustomPropertyGrid.DisplayName("*BildFormatHöhe")]
        [CustomPropertyGrid.PropertyOrderAttribute(11)]
        [CustomPropertyGrid.customCategory("*Verhalten")]
        [CustomPropertyGrid.customDescription("*BildformatHöhe_desc")]
        public int Höhe
        {
            get { return this.pr_Höhe; }
            set
            {
                this.pr_Höhe = value;
                GlobalFile.SetChangeFlag(true);
            }
        }

        #endregion

        #endregion



        #region "New, Init"

        public Feld_BildFormat(int pic)
        {
            // Sets only the picture number; no address is created.
            BildNr = pic;
        }

        public Feld_BildFormat()
        {
            this.FeldName = string.Empty;
            this.Layer = 0;
            //belegt die Ramenadresse für Aktualisierungsanfragen mit null
            this.pr_Adresse = new PVADR(0, 0, 0, 0, 0);

            // Slot 26 of the defaults table is the template; a new field takes over its width and
            // height.
            setViewSettings(GlobalFile.fieldDefaults[26]);
        }

        public Feld_BildFormat(cOldFeldDaten f)
        {
            //Standardbelegungen
            this.pr_Feldnummer = f.FeldNum;
            this.FeldName = f.FeldNam.TrimEnd();

            InfoText = (256 * f.get_TextPara(5)) + f.get_TextPara(4);

            this.Position = new Rectangle(f.Position1, f.Position2, f.Position3, f.Position4);
            this.isMarkiert = false;

            this.BildNr = f.BildNr;

            // Layers outside 0 to 15 fall back to 0.
            if (f.Layer >= Convert.ToSByte(0) && f.Layer <= Convert.ToSByte(15))
            {
                this.Layer = f.Layer;
            }
            else
            {
                this.Layer = 0;
            }
            this.isFixed = f.Fixed;
            this.FieldgroupableBlocked = true;

            // The zero address gives the Adresse setter a current index to copy and remains if the
            // record's address is rejected.
            this.pr_Adresse = new PVADR(0, 0, 0, 0, 0);
            this.Adresse = new PVADR((int)f.Adresse1, (int)f.Adresse2, (int)f.Adresse3, f.Adresse4, 0);
            // Applied after the setter so the record's array item wins over the copied index.
            this.Adresse.ArrayIndex = f.ArrayItem;

            // The record's text values 4, 5, 6 and 7 become x, y, width and height, each raising
            // the change flag.
            this.XPosition = f.get_TextVote(4);
            this.YPosition = f.get_TextVote(5);
            this.Breite = f.get_TextVote(6);
            this.Höhe = f.get_TextVote(7);
        }

        #endregion


        protected override void OnPaint(PaintEventArgs pe)
        {
            this.BackColor = Color.FromArgb(255, 192, 192, 192);

            Font MyFont = new Font(FontFamily.GenericSansSerif, 10.0f);
            System.Drawing.SizeF MySize;
            float OuterHeight;
            int Y;
            float OuterWidth;
            int X;

            //zentrierten Platz des darzustellenden Strings ermitteln
            OuterHeight = this.Height;
            // The localized type name is centred in both directions; e.g. a 100 x 40 field and a
            // 60 x 16 text give X = 20 and Y = 12.
            MySize = pe.Graphics.MeasureString(ToString(), MyFont);
            Y = (int)Math.Round((OuterHeight - MySize.Height) / 2.0f);

            OuterWidth = this.Width;
            MySize = pe.Graphics.MeasureString(ToString(), MyFont);
            X = (int)Math.Round((OuterWidth - MySize.Width) / 2.0f);
            pe.Graphics.DrawString(ToString(), MyFont, new SolidBrush(Color.Black), X, Y);

            // The border is always drawn, with the same dark/light pen layout as the other types.
            Pen BorderPenD = new Pen(GlobalFile.BorderColorDark, 1.0f);
            Pen BorderPenL = new Pen(GlobalFile.BorderColorLight, 1.0f);
            Pen BorderPenDD = new Pen(GlobalFile.BorderColorDarkDark, 1.0f);
            Pen BorderPenLL = new Pen(GlobalFile.BorderColorLightLight, 1.0f);
            pe.Graphics.DrawLine(BorderPenD, 0, 0, 0, this.Height);
            pe.Graphics.DrawLine(BorderPenDD, 1, 0, 1, this.Height - 1);
            pe.Graphics.DrawLine(BorderPenD, 0, 0, this.Width, 0);
            pe.Graphics.DrawLine(BorderPenDD, 1, 1, this.Width, 1);
            pe.Graphics.DrawLine(BorderPenL, this.Width - 2, 1, this.Width - 2, this.Height);
            pe.Graphics.DrawLine(BorderPenLL, this.Width - 1, 0, this.Width - 1, this.Height);
            pe.Graphics.DrawLine(BorderPenL, 1, this.Height - 2, this.Width - 2, this.Height - 2);
            pe.Graphics.DrawLine(BorderPenLL, 0, this.Height - 1, this.Width, this.Height - 1);
            BorderPenD.Dispose();
            BorderPenL.Dispose();
            BorderPenDD.Dispose();
            BorderPenLL.Dispose();
            BorderPenD = null;
            BorderPenL = null;
            BorderPenDD = null;
            BorderPenLL = null;

            // Called after the caption and border are drawn.
            base.OnPaint(pe);
        }

        public override string ToString()
        {
            // Serves as the caption drawn by OnPaint as well as the type name.
            return GlobalFile.Language.GetString("*field_type_bildformat");
        }

        /// <summary>
        /// For a new field, copies the size from a same-type template; existing fields and
        /// templates of another type are left alone, and exceptions are logged.
        /// </summary>
        public override void setViewSettings(Feld tmp, bool existingField = false)
        {
            try
            {
                if ((tmp != null) && tmp is Feld_BildFormat)
                {
                    Feld_BildFormat src = (Feld_BildFormat)tmp;
                    if (!existingField)
                    {
                        this.Width = src.Width;
                        this.Height = src.Height;
                    }
                }
            }
            catch (Exception ex)
            {
                GlobalFile.WriteToErrorLog(ex.ToString());
            }
        }
    }
}
