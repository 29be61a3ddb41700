/*
 * Lets the property grid show and edit CustomColor values as semicolon-separated numbers. Three
 * parts are read as red, green and blue with full alpha; four or more are read as alpha, red,
 * green and blue. SupportsAlpha keeps alpha only when every edited Feld is a DBReportPro or Skala.
 * ConvertTo also uses it to choose between the full and RGB text forms. Numbers that fail to parse
 * become 0, or 255 for alpha, and unusable input gives alpha 255 with red, green and blue 0.
 */
using System;
using Microsoft.VisualBasic;
using ValvoTra.CustomPropertyGrid;

namespace ValvoTra
{
    public class CustomColorConverter : System.ComponentModel.TypeConverter
    {
        public CustomColorConverter() : base()
        {
        }

        public override bool CanConvertFrom(System.ComponentModel.ITypeDescriptorContext context, Type sourceType)
        {
            // Returns true for every source type, although ConvertFrom only parses strings and
            // returns the fallback colour for anything else.
            return true;
        }

        public override bool CanConvertTo(System.ComponentModel.ITypeDescriptorContext context, Type destinationType)
        {
            // Only CustomColor is declared as a target; string output is still produced by
            // ConvertTo.
            if (destinationType == typeof(CustomColor))
            {
                return true;
            }
            return false;
        }

        public override object ConvertTo(System.ComponentModel.ITypeDescriptorContext context, System.Globalization.CultureInfo culture, object value, Type destinationType)
        {
            if (destinationType == typeof(string) && value is CustomColor)
            {
                CustomColor c = (CustomColor)value;
                // The form with alpha is used only when the edited fields support alpha and the
                // colour is not fully opaque. For example, A = 255, or a field that is not
                // DBReportPro or Skala, gives the RGB form.
                if (SupportsAlpha(context) && c.A != 255)
                {
                    return c.ToString();
                }
                else
                {
                    return c.ToString_RGB();
                }
            }
            return base.ConvertTo(context, culture, value, destinationType);
        }

        /// <summary>
        /// Returns true only if each edited Feld is a DBReportPro or Skala. An empty selection
        /// array yields true, and any exception, such as a failed cast of the instance, yields
        /// false.
        /// </summary>
        private bool SupportsAlpha(System.ComponentModel.ITypeDescriptorContext context)
        {
            try
            {
                if (Information.IsArray(context.Instance))
                {
                    foreach (cPropertyDescriptorWrapper item in (System.Collections.IEnumerable)context.Instance)
                    {
                        Feld Unwrap = (Feld)item.Unwrap;
                        if (!(Unwrap is DBReportPro || Unwrap is Skala))
                        {
                            return false;
                        }
                    }
                }
                else
                {
                    Feld Unwrap = (Feld)((cPropertyDescriptorWrapper)context.Instance).Unwrap;
                    if (!(Unwrap is DBReportPro || Unwrap is Skala))
                    {
                        return false;
                    }
                }
                return true;
            }
            catch (Exception)
            {
                return false;
            }
        }

        public override object ConvertFrom(System.ComponentModel.ITypeDescriptorContext context, System.Globalization.CultureInfo culture, object value)
        {
            try
            {
                if (value != null && value is string)
                {
                    string strValue = value.ToString();
                    // For example, "10;20;30" gives alpha 255, red 10, green 20 and blue 30, and
                    // "128;10;20;30" gives alpha 128 before the SupportsAlpha check.
                    string[] color = strValue.Split(';');
                    if (color != null && color.Length >= 3)
                    {
                        byte a;
                        byte r;
                        byte g;
                        byte b;
                        // Parts beyond the fourth are ignored. A part that is not a number from 0
                        // to 255, such as "300", falls back to 0, or to 255 for alpha.
                        if (color.Length == 3)
                        {
                            a = 255;
                            if (!byte.TryParse(color[0], out r))
                            {
                                r = 0;
                            }
                            if (!byte.TryParse(color[1], out g))
                            {
                                g = 0;
                            }
                            if (!byte.TryParse(color[2], out b))
                            {
                                b = 0;
                            }
                        }
                        else
                        {
                            if (!byte.TryParse(color[0], out a))
                            {
                                a = 255;
                            }
                            if (!byte.TryParse(color[1], out r))
                            {
                                r = 0;
                            }
                            if (!byte.TryParse(color[2], out g))
                            {
                                g = 0;
                            }
                            if (!byte.TryParse(color[3], out b))
                            {
                                b = 0;
                            }
                        }

                        // Fields without alpha support always get a fully opaque colour, whatever
                        // alpha the text gave.
                        if (!SupportsAlpha(context))
                        {
                            a = 255;
                        }
                        return new CustomColor(a, r, g, b);
                    }
                }
            }
            catch (Exception ex)
            {
                // The exception is both logged and shown to the user before the fallback colour is
                // returned.
                GlobalFile.WriteToErrorLog(ex.ToString());
                Interaction.MsgBox(ex.ToString());
            }
            // Non-string input, text with fewer than three parts, or an exception all end here,
            // with alpha 255 and red, green and blue 0.
            return new CustomColor(255, 0, 0, 0);
        }
    }
}
