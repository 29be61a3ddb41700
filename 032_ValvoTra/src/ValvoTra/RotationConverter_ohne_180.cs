/*
 * Does the same number-to-angle-text conversion as RotationConverter, but leaves out the
 * "*Winkel180Grad" choice. The drop-down offers three texts, and ConvertFrom only produces 0, 1
 * and 3. Number 3 keeps its pairing with the 270 key, so stored values mean the same under both
 * converters.
 */
using System;
using System.Runtime.CompilerServices;
using System.Text;
using Microsoft.VisualBasic.CompilerServices;

namespace ValvoTra
{
    public class RotationConverter_ohne_180 : System.ComponentModel.TypeConverter
    {
        /// <summary>
        /// Returning true lets a designer show these three texts as a drop-down; free text is still
        /// allowed because exclusivity keeps the base default.
        /// </summary>
        public override bool GetStandardValuesSupported(System.ComponentModel.ITypeDescriptorContext context)
        {
            //Damit das gemacht wird, was wir wollen, muss dies True zurückgeben
            return true;
        }

        public override object ConvertTo(System.ComponentModel.ITypeDescriptorContext context, System.Globalization.CultureInfo culture, object value, System.Type destinationType)
        {
            if ((destinationType == typeof(string)) && value is int)
            {
                int iNummer = Conversions.ToInteger(value);

                //Frage die Sprachdatei nach der Formatstring-Übersetzung
                switch (iNummer)
                {
                    case 0:
                        return GlobalFile.Language.GetString("*Winkel0Grad");
                    case 1:
                        return GlobalFile.Language.GetString("*Winkel90Grad");

                    // 2 has no text here: break leaves the switch, and the base converter renders
                    // the value, which for a string destination gives "2".
                    case 2:
                        break;
                    case 3:
                        return GlobalFile.Language.GetString("*Winkel270Grad");
                }
            }

            return base.ConvertTo(context, culture, RuntimeHelpers.GetObjectValue(value), destinationType);
        }

        public override bool CanConvertFrom(System.ComponentModel.ITypeDescriptorContext context, System.Type sourceType)
        {
            if (sourceType == typeof(string))
            {
                return true;
            }
            return base.CanConvertFrom(context, sourceType);
        }

        public override object ConvertFrom(System.ComponentModel.ITypeDescriptorContext context, System.Globalization.CultureInfo culture, object value)
        {
            if (value is string)
            {
                string stRotation = Conversions.ToString(value);

                switch (stRotation)
                {
                    case var @case when @case == GlobalFile.Language.GetString("*Winkel0Grad"):
                        return 0;

                    case var case1 when case1 == GlobalFile.Language.GetString("*Winkel90Grad"):
                        return 1;

                    // The 270 text maps back to 3, not 2, matching ConvertTo and
                    // RotationConverter; no input text yields 2.
                    case var case2 when case2 == GlobalFile.Language.GetString("*Winkel270Grad"):
                        return 3;
                }
                // Text that matches none of the three entries is returned unchanged as a string.
                return value;
            }
            return base.ConvertFrom(context, culture, RuntimeHelpers.GetObjectValue(value));
        }

        public override System.ComponentModel.TypeConverter.StandardValuesCollection GetStandardValues(System.ComponentModel.ITypeDescriptorContext context)
        {
            // The three slots hold the 0, 90 and 270 texts, so list positions 0, 1 and 2 stand for
            // numbers 0, 1 and 3. Here a position is not the stored number.
            string[] akzeptiertesAttributFormat = new string[3];

            {
                akzeptiertesAttributFormat[0] = GlobalFile.Language.GetString("*Winkel0Grad");
                akzeptiertesAttributFormat[1] = GlobalFile.Language.GetString("*Winkel90Grad");
                akzeptiertesAttributFormat[2] = GlobalFile.Language.GetString("*Winkel270Grad");
            }
            return new System.ComponentModel.TypeConverter.StandardValuesCollection(akzeptiertesAttributFormat);
        }
    }
}
