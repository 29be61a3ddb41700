/*
 * Shows a gray, sunken panel labelled with a localized field-type name, and holds one main PV
 * address that is edited through the custom property grid. A field is built in one of two ways:
 * the parameterless constructor applies the stored defaults for this field type, and the other
 * constructor copies values from an old-format record and checks its address before keeping it.
 * Adresse validates each new address against main-address restrictions, keeps the array index of
 * the address it replaces, and marks the project as changed.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Drawing.Design;
using System.Windows.Forms;
using Microsoft.VisualBasic.CompilerServices;
using ValvoTra.CustomPropertyGrid;

namespace ValvoTra
{
	public class Feld_Protokollblock : Feld
	{
		private PVADR pr_Adresse;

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

		[customCategory("*AdressInfo")]
		[TypeConverter(typeof(PVNameConverter))]
		[customDescription("*AdressInfo_desc")]
		[PropertyOrder(7)]
		[CustomPropertyGrid.DisplayName("*GlbName")]
		[Editor(typeof(AdressInfoEditor), typeof(UITypeEditor))]
		public string AdressInfo
		{
			get
			{
				// With no address set, the grid shows an empty string instead of failing on a null
				// reference.
				if (pr_Adresse != null)
				{
					return pr_Adresse.getInfo;
				}
				return string.Empty;
			}
		}

		[customCategory("*AdressInfo")]
		[customDescription("*Adresse_desc")]
		[PropertyOrder(6)]
		[CustomPropertyGrid.DisplayName("*Adresse")]
		public PVADR Adresse
		{
			get
			{
				return pr_Adresse;
			}
			set
			{
				// An address that fails the main-address restrictions is ignored without notice,
				// so the old address and the change flag stay as they were.
				if (value.isValid(new PVRestrictions(this, AdressTyp.Hauptadresse)))
				{
					if (pr_Adresse != null)
					{
						// The new address takes over the array index of the address it replaces.
						value.ArrayIndex = pr_Adresse.ArrayIndex;
					}
					pr_Adresse = value;
					GlobalFile.SetChangeFlag(true);
				}
			}
		}

		public Feld_Protokollblock(int pic)
		{
			BildNr = pic;
		}

		public Feld_Protokollblock()
		{
			FeldName = string.Empty;
			Layer = 0;
			pr_Adresse = new PVADR(0, 0, 0, 0, 0);
			// setViewSettings copies the size from this template only when it is a
			// Feld_Protokollblock.
			setViewSettings(GlobalFile.fieldDefaults[28]);
		}

		public Feld_Protokollblock(cOldFeldDaten f)
		{
			pr_Feldnummer = f.FeldNum;
			FeldName = f.FeldNam.TrimEnd(Array.Empty<char>());
			// The info text is built from two byte parameters, with index 5 as the high byte and
			// index 4 as the low byte: 1 and 2 give 1*256+2 = 258. If the sum overflows, checked
			// makes it throw.
			InfoText = checked(f.get_TextPara(5) * 256 + f.get_TextPara(4));
			Position = new Rectangle(f.Position1, f.Position2, f.Position3, f.Position4);
			isMarkiert = false;
			BildNr = f.BildNr;
			FieldgroupableBlocked = true;
			// Layers outside 0..15 fall back to 0.
			if (f.Layer >= 0 && f.Layer <= 15)
			{
				Layer = f.Layer;
			}
			else
			{
				Layer = 0;
			}
			isFixed = f.Fixed;
			// The Adresse setter is used so the loaded value goes through isValid; an invalid
			// address is silently dropped and the default zero address set here stays.
			pr_Adresse = new PVADR(0, 0, 0, 0, 0);
			Adresse = new PVADR((int)f.Adresse1, (int)f.Adresse2, (int)f.Adresse3, f.Adresse4, 0);
			// This reads through the getter, so if the loaded address was rejected, the array
			// index goes onto the zero default address instead.
			Adresse.ArrayIndex = f.ArrayItem;
		}

		protected override void OnPaint(PaintEventArgs pe)
		{
			BackColor = Color.FromArgb(255, 192, 192, 192);
			Font font = new Font(FontFamily.GenericSansSerif, 10f);
			SizeF sizeF = pe.Graphics.MeasureString(ToString(), font);
			// The text is centred: with a height of 30 and a text height of 16, the top is
			// (30-16)/2 = 7.
			int textTop = (int)Math.Round((Height - sizeF.Height) / 2f);
			sizeF = pe.Graphics.MeasureString(ToString(), font);
			int textLeft = (int)Math.Round((Width - sizeF.Width) / 2f);
			pe.Graphics.DrawString(ToString(), font, new SolidBrush(Color.Black), textLeft, textTop);
			Pen penDark = new Pen(GlobalFile.BorderColorDark, 1f);
			Pen penLight = new Pen(GlobalFile.BorderColorLight, 1f);
			Pen penDarkDark = new Pen(GlobalFile.BorderColorDarkDark, 1f);
			Pen penLightLight = new Pen(GlobalFile.BorderColorLightLight, 1f);
			// Dark lines on the left and top and light lines on the right and bottom, two pixels
			// each, give the sunken border.
			pe.Graphics.DrawLine(penDark, 0, 0, 0, Height);
			pe.Graphics.DrawLine(penDarkDark, 1, 0, 1, Height - 1);
			pe.Graphics.DrawLine(penDark, 0, 0, Width, 0);
			pe.Graphics.DrawLine(penDarkDark, 1, 1, Width, 1);
			pe.Graphics.DrawLine(penLight, Width - 2, 1, Width - 2, Height);
			pe.Graphics.DrawLine(penLightLight, Width - 1, 0, Width - 1, Height);
			pe.Graphics.DrawLine(penLight, 1, Height - 2, Width - 2, Height - 2);
			pe.Graphics.DrawLine(penLightLight, 0, Height - 1, Width, Height - 1);
			penDark.Dispose();
			penLight.Dispose();
			penDarkDark.Dispose();
			penLightLight.Dispose();
			penDark = null;
			penLight = null;
			penDarkDark = null;
			penLightLight = null;
			base.OnPaint(pe);
		}

		public override string ToString()
		{
			return GlobalFile.Language.GetString("*field_type_protokollblock");
		}

		public override void setViewSettings(Feld tmp, bool existingField = false)
		{
			try
			{
				if (tmp != null && tmp is Feld_Protokollblock)
				{
					Feld_Protokollblock feld_Protokollblock = (Feld_Protokollblock)tmp;
					// An existing field keeps its own size, and only a new field takes the
					// template's width and height.
					if (!existingField)
					{
						Width = feld_Protokollblock.Width;
						Height = feld_Protokollblock.Height;
					}
					feld_Protokollblock = null;
				}
			}
			catch (Exception ex)
			{
				// Any error here is written to the error log and is not rethrown.
				ProjectData.SetProjectError(ex);
				Exception ex2 = ex;
				GlobalFile.WriteToErrorLog(ex2.ToString());
				ProjectData.ClearProjectError();
			}
		}
	}
}
