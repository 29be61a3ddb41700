/*
 * Maps a rotation number to a localized angle name and back, so that a property stored as 0 to 3
 * can be picked from a drop-down. The numbers 0, 1, 2 and 3 are paired in that order with the keys
 * "*Winkel0Grad", "*Winkel90Grad", "*Winkel180Grad" and "*Winkel270Grad", and each key is looked
 * up in the language file on every call.
 */
using System;
using System.Runtime.CompilerServices;
using System.Text;
using Microsoft.VisualBasic.CompilerServices;

namespace ValvoTra
{
    public class RotationConverter : System.ComponentModel.TypeConverter
    {
        /// <summary>
        /// Returning true makes a designer offer GetStandardValues as a drop-down. Exclusivity
        /// keeps the base default, so typed text can still reach ConvertFrom.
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
                    // For example, 2 yields the text stored under "*Winkel180Grad" in the current
                    // language.
                    case 0:
                        return GlobalFile.Language.GetString("*Winkel0Grad");
                    case 1:
                        return GlobalFile.Language.GetString("*Winkel90Grad");
                    case 2:
                        return GlobalFile.Language.GetString("*Winkel180Grad");
                    case 3:
                        return GlobalFile.Language.GetString("*Winkel270Grad");
                }
            }

            // Numbers outside 0 to 3, non-int values and non-string destinations go to the base
            // converter. For a string destination it gives the value's ToString text, so 4 would
            // show as "4".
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

                // Each key is looked up again per case and compared with ordinal, case-sensitive
                // equality; if two keys translate to the same text, the lower number wins.
                switch (stRotation)
                {
                    case var @case when @case == GlobalFile.Language.GetString("*Winkel0Grad"):
                        return 0;

                    case var case1 when case1 == GlobalFile.Language.GetString("*Winkel90Grad"):
                        return 1;

                    case var case2 when case2 == GlobalFile.Language.GetString("*Winkel180Grad"):
                        return 2;

                    case var case3 when case3 == GlobalFile.Language.GetString("*Winkel270Grad"):
                        return 3;
                }
                // Unmatched text is handed back as the same string, not as a number.
                return value;
            }
            return base.ConvertFrom(context, culture, RuntimeHelpers.GetObjectValue(value));
        }

        public override System.ComponentModel.TypeConverter.StandardValuesCollection GetStandardValues(System.ComponentModel.ITypeDescriptorContext context)
        {
            // Four slots in numeric order, so a list position equals the rotation number it stands
            // for.
            string[] akzeptiertesAttributFormat = new string[4];

            {
                akzeptiertesAttributFormat[0] = GlobalFile.Language.GetString("*Winkel0Grad");
                akzeptiertesAttributFormat[1] = GlobalFile.Language.GetString("*Winkel90Grad");
                akzeptiertesAttributFormat[2] = GlobalFile.Language.GetString("*Winkel180Grad");
                akzeptiertesAttributFormat[3] = GlobalFile.Language.GetString("*Winkel270Grad");
            }
            return new System.ComponentModel.TypeConverter.StandardValuesCollection(akzeptiertesAttributFormat);
        }
    }
}
