/*
 * Translates LineWriterBehaviour values to and from localized text for a property-grid drop-down,
 * using four resource keys looked up through GlobalFile.Language.GetString. ConvertTo and
 * GetStandardValues produce the same strings that ConvertFrom tests, so a selected entry maps back
 * to its member. Unknown values display as the None text.
 */
using System;
using System.Text;
using Microsoft.VisualBasic.CompilerServices;

namespace ValvoTra
{
    public class SkalaShowCurrentConverter : System.ComponentModel.TypeConverter
    {
        public override bool GetStandardValuesSupported(System.ComponentModel.ITypeDescriptorContext context)
        {
            return true;
        }

        public override object ConvertTo(System.ComponentModel.ITypeDescriptorContext context, System.Globalization.CultureInfo culture, object value, Type destinationType)
        {
            // Only a LineWriterBehaviour going to string is handled; all other pairs use the base
            // converter.
            if ( destinationType == typeof(string) && value is LineWriterBehaviour )
            {
                switch ( (LineWriterBehaviour)value )
                {
                    case LineWriterBehaviour.None:
                        return GlobalFile.Language.GetString("*SkalaShowCurrent_None");
                    case LineWriterBehaviour.Symbol:
                        return GlobalFile.Language.GetString("*SkalaShowCurrent_Symbol");
                    // Key names do not follow the member names: NumericValue uses the _Numeric key
                    // and SymbolAndNumericValue uses the _SymbolNumeric key. ConvertFrom and
                    // GetStandardValues must use the same pairing.
                    case LineWriterBehaviour.NumericValue:
                        return GlobalFile.Language.GetString("*SkalaShowCurrent_Numeric");
                    case LineWriterBehaviour.SymbolAndNumericValue:
                        return GlobalFile.Language.GetString("*SkalaShowCurrent_SymbolNumeric");
                    // An undefined LineWriterBehaviour value is displayed as None, the same member
                    // that ConvertFrom falls back to.
                    default:
                        return GlobalFile.Language.GetString("*SkalaShowCurrent_None");
                }
            }

            return base.ConvertTo(context, culture, value, destinationType);
        }

        public override bool CanConvertFrom(System.ComponentModel.ITypeDescriptorContext context, Type sourceType)
        {
            // Declaring string as a source is what lets the grid route edited text into
            // ConvertFrom.
            if ( sourceType == typeof(string) )
                return true;

            return base.CanConvertFrom(context, sourceType);
        }

        /// <summary>
        /// Returns LineWriterBehaviour members when the text matches, and LineWriterBehaviour.None otherwise.
        /// </summary>
        public override object ConvertFrom(System.ComponentModel.ITypeDescriptorContext context, System.Globalization.CultureInfo culture, object value)
        {
            if ( value is string )
            {
                string newVal = Conversions.ToString(value);

                // Each test is an exact match against the current language's text. For example,
                // the text for the _SymbolNumeric key returns SymbolAndNumericValue.
                if ( newVal == GlobalFile.Language.GetString("*SkalaShowCurrent_None") )
                    return LineWriterBehaviour.None;
                if ( newVal == GlobalFile.Language.GetString("*SkalaShowCurrent_Symbol") )
                    return LineWriterBehaviour.Symbol;
                if ( newVal == GlobalFile.Language.GetString("*SkalaShowCurrent_Numeric") )
                    return LineWriterBehaviour.NumericValue;
                if ( newVal == GlobalFile.Language.GetString("*SkalaShowCurrent_SymbolNumeric") )
                    return LineWriterBehaviour.SymbolAndNumericValue;

                // Unmatched text falls back to LineWriterBehaviour.None, so the caller always
                // receives the same type.
                return LineWriterBehaviour.None;
            }

            return base.ConvertFrom(context, culture, value);
        }

        public override System.ComponentModel.TypeConverter.StandardValuesCollection GetStandardValues(System.ComponentModel.ITypeDescriptorContext context)
        {
            // The list order matches the enum order used in ConvertTo's switch, and each entry is
            // exactly a string that ConvertFrom recognizes.
            return new System.ComponentModel.TypeConverter.StandardValuesCollection(new string[] { GlobalFile.Language.GetString("*SkalaShowCurrent_None"),
                                                                                                   GlobalFile.Language.GetString("*SkalaShowCurrent_Symbol"),
                                                                                                   GlobalFile.Language.GetString("*SkalaShowCurrent_Numeric"),
                                                                                                   GlobalFile.Language.GetString("*SkalaShowCurrent_SymbolNumeric")});
        }
    }
}
