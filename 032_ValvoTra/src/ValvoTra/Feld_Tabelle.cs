/*
 * Represents a table field on a screen picture and draws a fixed preview grid for it.
 * Property-grid attributes decide which settings are shown, and most setters raise GlobalFile's
 * change flag. A new field takes its view settings from the default template in
 * GlobalFile.fieldDefaults[22], and a converted field is built from a legacy cOldFeldDaten record.
 * Both paths fill an eight-colour palette, and OnPaint reads it by index to colour the header,
 * cells, text and grid lines. setViewSettings copies size, behaviour flags, the 3D flag and
 * palette from another Feld_Tabelle, optionally keeping the current size and flags.
 */
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Drawing.Design;
using System.Windows.Forms;
using ValvoTra.CustomPropertyGrid;
namespace ValvoTra
{
    public class Feld_Tabelle : Feld
    {
        /// <summary>
        /// The main process-variable address. Getters check it for null, but the parameterless and
        /// legacy constructors always assign it.
        /// </summary>
        private PVADR pr_Adresse;
        private bool pr_Mode3D;
        private bool pr_singleClickPV;
        private bool pr_keepCurrentRow;
        /// <summary>
        /// Eight-colour palette read by index in OnPaint: 0 for body cells and BackColor, 1 for
        /// header cells, 2 for the background fill, 4 for the sample text, 5 for labels and row
        /// numbers, 6 for grid lines.
        /// </summary>
        private List<Color> pr_Farbwahl;

        /// <summary>
        /// Hidden from the grid. It reads and writes the inherited pr_Autosize directly and does
        /// not raise the change flag.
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
        /// Overridden only to hide the inherited setting from the property grid; values pass
        /// straight to the base.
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
        /// Same as Effect: hidden from the grid, with no behaviour of its own.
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
        /// Holds no data and always returns "..." so the grid has something to show; editing goes
        /// through the ViewEditor attached by the Editor attribute.
        /// </summary>
        [customCategory("*Darstellung")]
        [customDescription("*Darstellung_desc")]
        [Editor(typeof(ViewEditor), typeof(UITypeEditor))]
        [CustomPropertyGrid.DisplayName("*Dars")]
        [PropertyOrder(9)]
        public string Darstellung
        {
            get
            {
                return "...";
            }
        }
        [customDescription("*Adresse_desc")]
        [customCategory("*AdressInfo")]
        [CustomPropertyGrid.DisplayName("*Adresse")]
        [PropertyOrder(6)]
        public PVADR Adresse
        {
            get
            {
                return pr_Adresse;
            }
            set
            {
                // The new address is checked against the restrictions for this field as its main
                // address. If the check fails, the value is dropped without notice, and both the
                // old address and the change flag stay as they were.
                if (value.isValid(new PVRestrictions(this, AdressTyp.Hauptadresse)))
                {
                    // Carries the current array index over to the newly chosen address. For
                    // example, with index 3 set, picking another variable keeps index 3.
                    if (pr_Adresse != null)
                        value.ArrayIndex = pr_Adresse.ArrayIndex;
                    pr_Adresse = value;
                    GlobalFile.SetChangeFlag(true);
                }
            }
        }

        [customDescription("*AdressInfo_desc")]
        [customCategory("*AdressInfo")]
        [Editor(typeof(AdressInfoEditor), typeof(UITypeEditor))]
        [TypeConverter(typeof(PVNameConverter))]
        [PropertyOrder(7)]
        [CustomPropertyGrid.DisplayName("*GlbName")]
        public string AdressInfo
        {
            get
            {
                // Read-only summary of the address, or an empty string when there is none.
                if (pr_Adresse != null)
                    return pr_Adresse.getInfo;
                else
                    return string.Empty;
            }
        }
        [CustomPropertyGrid.DisplayName("*Bild_Offset_verwenden")]
        [PropertyOrder(8)]
        [customDescription("*Bild_Offset_verwenden_desc")]
        [TypeConverter(typeof(BooleanConverter))]
        [customCategory("*AdressInfo")]
        public bool Hauptadresse_Bild_Offset_verwenden
        {
            get
            {
                // The flag is kept in slot 0 of the inherited indexer.
                return base[0];
            }
            set
            {
                base[0] = value;
                // The same value is also mirrored onto the address object.
                pr_Adresse.BildOffset_Verwenden = value;
            }
        }
        [customDescription("*ArrayItem_desc")]
        [PropertyOrder(9)]
        [customCategory("*AdressInfo")]
        [CustomPropertyGrid.DisplayName("*ArrayItem")]
        public int Hauptadresse_ArrayIndex
        {
            get
            {
                if (pr_Adresse != null)
                {
                    return pr_Adresse.ArrayIndex;
                }
                return 0;
            }
            set
            {
                // The address and the requested index are both passed by ref to the inherited
                // SetArrayGrenzen, which does the assignment. This setter raises no change flag
                // itself.
                SetArrayGrenzen(ref pr_Adresse, ref value);
            }
        }
        [CustomPropertyGrid.DisplayName("*Array_Offset_verwenden")]
        [PropertyOrder(10)]
        [customDescription("*Array_Offset_verwenden_desc")]
        [TypeConverter(typeof(BooleanConverter))]
        [customCategory("*AdressInfo")]
        public bool Hauptadresse_ArrayIndexOffset_Verwenden
        {
            get
            {
                if (pr_Adresse != null)
                    return pr_Adresse.ArrayIndexOffset_Verwenden;
                else
                    return false;
            }
            set
            {
                // Without an address the new value is ignored and nothing is flagged as changed.
                if (pr_Adresse != null)
                {
                    pr_Adresse.ArrayIndexOffset_Verwenden = value;
                    GlobalFile.SetChangeFlag(true);
                }
            }
        }
        [customDescription("*3DRahmen_desc")]
        [TypeConverter(typeof(BooleanConverter))]
        [customCategory("*Darstellung")]
        [CustomPropertyGrid.DisplayName("*3DRahmen")]
        [PropertyOrder(8)]
        public bool Mode3D
        {
            get
            {
                return pr_Mode3D;
            }
            set
            {
                pr_Mode3D = value;
                GlobalFile.SetChangeFlag(true);
            }
        }
        [customCategory("*Verhalten")]
        [TypeConverter(typeof(BooleanConverter))]
        [CustomPropertyGrid.DisplayName("*SingleClickPV")]
        [PropertyOrder(0)]
        [customDescription("*SingleClickPV_desc")]
        public bool SingleClickPV
        {
            get
            {
                return pr_singleClickPV;
            }
            set
            {
                pr_singleClickPV = value;
                GlobalFile.SetChangeFlag(true);
            }
        }
        [CustomPropertyGrid.DisplayName("*KeepCurrentRow")]
        [customCategory("*Verhalten")]
        [customDescription("*KeepCurrentRow_desc")]
        [TypeConverter(typeof(BooleanConverter))]
        [PropertyOrder(1)]
        public bool KeepCurrentRow
        {
            get
            {
                return pr_keepCurrentRow;
            }
            set
            {
                pr_keepCurrentRow = value;
                GlobalFile.SetChangeFlag(true);
            }
        }

        [Browsable(false)]
        public List<Color> Farbwahl
        {
            get
            {
                return pr_Farbwahl;
            }
            set
            {
                // Stores the caller's list reference. setViewSettings instead copies entries into
                // a new list, so a template's palette is never shared.
                pr_Farbwahl = value;
                GlobalFile.SetChangeFlag(true);
            }
        }

        /// <summary>
        /// Sets only the picture number.
        /// </summary>
        public Feld_Tabelle(int pic)
        {
            base.BildNr = pic;
        }

        public Feld_Tabelle()
        {
            // New field: empty name, layer 0 and a zero address. Then the default table template
            // is applied with existingField false, so its size and behaviour flags are copied too.
            base.FeldName = string.Empty;
            this.Layer = 0;
            this.pr_Adresse = new PVADR(0, 0, 0, 0, 0);
            this.setViewSettings(GlobalFile.fieldDefaults[22], false);
        }

        public Feld_Tabelle(cOldFeldDaten f)
        {
            this.pr_Feldnummer = f.FeldNum;
            // TrimEnd with an empty array removes trailing white space from the fixed-width legacy
            // name.
            base.FeldName = f.FeldNam.TrimEnd(new char[0]);
            // Two text parameters form a high byte and a low byte. For example, parameter 5 = 1
            // and parameter 4 = 44 give 256 + 44 = 300.
            base.InfoText = (256 * f.get_TextPara(5) + f.get_TextPara(4));
            this.Position = new Rectangle(f.Position1, f.Position2, f.Position3, f.Position4);
            this.isMarkiert = false;
            base.BildNr = f.BildNr;
            // Layers outside 0 to 15 fall back to 0, so a stored 20 becomes 0.
            if (f.Layer >= 0 && f.Layer <= 15)
            {
                this.Layer = f.Layer;
            }
            else
            {
                this.Layer = 0;
            }
            // Any positive EinFeld value turns on single-click handling.
            if (f.EinFeld > 0)
            {
                this.pr_singleClickPV = true;
            }
            else
            {
                this.pr_singleClickPV = false;
            }
            this.isFixed = f.Fixed;
            // Fields converted from legacy data are blocked from grouping.
            base.FieldgroupableBlocked = true;
            // A positive Winkel value in the legacy record turns on KeepCurrentRow.
            if(f.Winkel >0)
            {
                pr_keepCurrentRow = true;
            }
            else
            {
                pr_keepCurrentRow = false;
            }
            // Assigning through the Adresse property runs the validity check, so an invalid legacy
            // address leaves the zero address set here.
            this.pr_Adresse = new PVADR(0, 0, 0, 0, 0);
            this.Adresse = new PVADR((int)f.Adresse1, (int)f.Adresse2, (int)f.Adresse3, f.Adresse4, 0);
            // Applies to whichever address ended up set, the legacy one or the zero fallback.
            this.Adresse.ArrayIndex = f.ArrayItem;
            // Set through the property, so the change flag is raised as well.
            this.Mode3D = (f.D3Darst != 0);

            // Legacy colours are interleaved. Even slots 0, 2, 4, 6 become palette entries 0 to 3,
            // and odd slots 1, 3, 5, 7 become entries 4 to 7. For example, legacy slot 1 ends up
            // as palette entry 4, the sample-text colour.
            this.pr_Farbwahl = new List<Color>();
            pr_Farbwahl.Add(ModApi.GetColorFromInt((int)f[0]));
            pr_Farbwahl.Add(ModApi.GetColorFromInt((int)f[2]));
            pr_Farbwahl.Add(ModApi.GetColorFromInt((int)f[4]));
            pr_Farbwahl.Add(ModApi.GetColorFromInt((int)f[6]));
            pr_Farbwahl.Add(ModApi.GetColorFromInt((int)f[1]));
            pr_Farbwahl.Add(ModApi.GetColorFromInt((int)f[3]));
            pr_Farbwahl.Add(ModApi.GetColorFromInt((int)f[5]));
            pr_Farbwahl.Add(ModApi.GetColorFromInt((int)f[7]));

            this.BackColor = this.Farbwahl[0];
        }

        /// <summary>
        /// Only the background fill and the 3D border follow the control's real size; the grid has
        /// a fixed layout with rows 26 pixels (0x1a) apart.
        /// </summary>
        protected override void OnPaint(PaintEventArgs pe)
        {
            // With margin 0 every offset below equals the raw pixel value.
            int margin = 0;
            Graphics graphics = pe.Graphics;
            SolidBrush brush = new SolidBrush(pr_Farbwahl[2]);
            Rectangle clientRectangle = base.ClientRectangle;
            int x = clientRectangle.X + margin;
            int y = clientRectangle.Y + margin;
            int width = clientRectangle.Width - (2 * margin);
            graphics.FillRectangle(brush, x, y, width, clientRectangle.Height - (2 * margin));
            // Draws rows 0 to 10. The row-header cell is 26 wide in palette 1. Three cells 35 wide
            // start at x 27, 62 and 97, using palette 1 in the header row and palette 0 below it.
            // Body rows start one pixel higher, so row 3 starts at y = 3*26 - 1 = 77.
            int row = 0;
            do
            {
                pe.Graphics.FillRectangle(new SolidBrush(pr_Farbwahl[1]), margin, margin + (row * 0x1a) - 1, 0x1a, 0x19);
                if (row == 0)
                {
                    pe.Graphics.FillRectangle(new SolidBrush(pr_Farbwahl[1]), 0x1b, margin + (row * 0x1a), 0x23, 0x19);
                    pe.Graphics.FillRectangle(new SolidBrush(pr_Farbwahl[1]), 0x3e, margin + (row * 0x1a), 0x23, 0x19);
                    pe.Graphics.FillRectangle(new SolidBrush(pr_Farbwahl[1]), 0x61, margin + (row * 0x1a), 0x23, 0x19);
                }
                else
                {
                    pe.Graphics.FillRectangle(new SolidBrush(pr_Farbwahl[0]), 0x1b, (margin + (row * 0x1a)) - 1, 0x23, 0x19);
                    pe.Graphics.FillRectangle(new SolidBrush(pr_Farbwahl[0]), 0x3e, (margin + (row * 0x1a)) - 1, 0x23, 0x19);
                    pe.Graphics.FillRectangle(new SolidBrush(pr_Farbwahl[0]), 0x61, (margin + (row * 0x1a)) - 1, 0x23, 0x19);
                }
                row++;
            }
            while (row <= 10);

            int line = 1;
            do
            {
                if (line == 1)
                {
                    pe.Graphics.DrawLine(Pens.Black, margin, line * 0x1a - 2, 130, line * 0x1a - 2);
                }
                else
                {
                    pe.Graphics.DrawLine(Pens.Black, margin, line * 0x1a - 2, 0x1a, line * 0x1a - 2);
                    pe.Graphics.DrawLine(new Pen(pr_Farbwahl[6]), 0x1a, line * 0x1a - 2, 130, line * 0x1a - 2);
                }
                line++;
            }
            while (line <= 11);
            // Numbers 1 to 10 are right-aligned to x 26 by subtracting their measured width. They
            // sit at y = n*26 + 6, so row 10 is drawn at y 266.
            int rowNumber = 1;
            do
            {
                float numberRight = 26f;
                SizeF size = pe.Graphics.MeasureString(rowNumber.ToString(), new Font(FontFamily.GenericSansSerif, 10f));
                int textX = (int)Math.Round((double)(numberRight - size.Width));
                pe.Graphics.DrawString(rowNumber.ToString(), new Font(FontFamily.GenericSansSerif, 10f), new SolidBrush(pr_Farbwahl[5]), (float)textX, (float)((rowNumber * 0x1a) + 6));
                rowNumber++;
            }
            while (rowNumber <= 10);
            // Column letters go in the header row, and a sample "Text" goes in the first data cell
            // of row 1.
            pe.Graphics.DrawString("A", new Font(FontFamily.GenericSansSerif, 10f), new SolidBrush(pr_Farbwahl[5]), 28f, 6f);
            pe.Graphics.DrawString("B", new Font(FontFamily.GenericSansSerif, 10f), new SolidBrush(pr_Farbwahl[5]), 63f, 6f);
            pe.Graphics.DrawString("C", new Font(FontFamily.GenericSansSerif, 10f), new SolidBrush(pr_Farbwahl[5]), 98f, 6f);
            pe.Graphics.DrawString("Text", new Font(FontFamily.GenericSansSerif, 10f), new SolidBrush(pr_Farbwahl[4]), 28f, 30f);


            // Vertical separators run down to y 284 (0x11c). The two column separators are drawn
            // in palette 6 and then redrawn in black over the header, down to y 24.
            pe.Graphics.DrawLine(Pens.Black, 26, margin, 26, 0x11c);
            pe.Graphics.DrawLine(new Pen(pr_Farbwahl[6]), 0x3d, margin, 0x3d, 0x11c);
            pe.Graphics.DrawLine(new Pen(pr_Farbwahl[6]), 0x60, margin, 0x60, 0x11c);
            pe.Graphics.DrawLine(Pens.Black, 0x3d, margin, 0x3d, 0x18);
            pe.Graphics.DrawLine(Pens.Black, 0x60, margin, 0x60, 0x18);

            // Dark lines on the left and top and light lines on the right and bottom give the
            // frame a sunken look. The four pens are disposed right after use.
            if (pr_Mode3D)
            {
                Pen pen = new Pen(GlobalFile.BorderColorDark, 1f);
                Pen pen2 = new Pen(GlobalFile.BorderColorLight, 1f);
                Pen pen3 = new Pen(GlobalFile.BorderColorDarkDark, 1f);
                Pen pen4 = new Pen(GlobalFile.BorderColorLightLight, 1f);
                pe.Graphics.DrawLine(pen, 0, 0, 0, base.Height);
                pe.Graphics.DrawLine(pen3, 1, 0, 1, base.Height - 1);
                pe.Graphics.DrawLine(pen, 0, 0, base.Width, 0);
                pe.Graphics.DrawLine(pen3, 1, 1, base.Width, 1);
                pe.Graphics.DrawLine(pen2, base.Width - 2, 1, base.Width - 2, base.Height);
                pe.Graphics.DrawLine(pen4, base.Width - 1, 0, base.Width - 1, base.Height);
                pe.Graphics.DrawLine(pen2, 1, base.Height - 2, base.Width - 2, base.Height - 2);
                pe.Graphics.DrawLine(pen4, 0, base.Height - 1, base.Width, base.Height - 1);
                pen.Dispose();
                pen2.Dispose();
                pen3.Dispose();
                pen4.Dispose();
                pen = null;
                pen2 = null;
                pen3 = null;
                pen4 = null;
            }
            // Called after the preview, so anything the base draws lands on top of it.
            base.OnPaint(pe);
        }

        public override string ToString()
        {
            // The localized type name for this field kind.
            return GlobalFile.Language.GetString("*field_type_tabelle");
        }

        /// <summary>
        /// Anything other than a Feld_Tabelle is ignored. With existingField true, the current size
        /// and behaviour flags are kept and only the 3D flag and the palette are copied.
        /// </summary>
        public override void setViewSettings(Feld tmp, bool existingField = false)
        {
            try
            {
                if ((tmp != null) && (tmp is Feld_Tabelle))
                {
                    Feld_Tabelle desiredFeld = (Feld_Tabelle)tmp;
                    if(!existingField)
                    {
                        this.Width = desiredFeld.Width;
                        this.Height = desiredFeld.Height;
                        this.pr_singleClickPV = desiredFeld.SingleClickPV;
                        this.pr_keepCurrentRow = desiredFeld.KeepCurrentRow;
                    }
                    this.pr_Mode3D = desiredFeld.Mode3D;
                    pr_Farbwahl = new List<Color>();
                    int i = 0;
                    // Copies exactly eight colours. A template with fewer throws inside the loop,
                    // and the exception is caught below, leaving the partly filled new list and
                    // the old BackColor in place.
                    do
                    {
                        pr_Farbwahl.Add(desiredFeld.Farbwahl[i]);
                        i++;
                    } while (i < 8);

                    this.BackColor = this.Farbwahl[0];
                    desiredFeld = null;
                }
            }
            catch (Exception e)
            {
                // The exception is written to the error log, with Visual Basic project-error
                // bookkeeping around it, and is not rethrown.
                ProjectData.SetProjectError(e);
                Exception exception = e;
                GlobalFile.WriteToErrorLog(exception.ToString());
                ProjectData.ClearProjectError();
            }
        }

    }
    
    
}
