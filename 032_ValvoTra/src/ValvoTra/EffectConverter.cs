/*
 * Presents an int effect code from 0 to 5 as localized text in a property grid and turns the
 * selected text back into that code. ConvertTo accepts either an int or any other value whose
 * ToString() equals one of six fixed names. Both paths produce the same six resource-key lookups
 * through GlobalFile.Language.GetString. ConvertFrom and GetStandardValues use those same lookups,
 * and unmatched text becomes code 0.
 */
using System;
using System.Text;

namespace ValvoTra
{
    public class EffectConverter : System.ComponentModel.TypeConverter
    {
        public override bool GetStandardValuesSupported(System.ComponentModel.ITypeDescriptorContext context)
        {
            return true;
        }

        public override object ConvertTo(System.ComponentModel.ITypeDescriptorContext context, System.Globalization.CultureInfo culture, object value, Type destinationType)
        {
            // A null value skips both branches and is handled by the base converter.
            if ( value != null )
            {
                // Codes 0 to 5 map to the six effects in order. For example, 3 gives the Metallic3
                // text, while any other int, such as -1 or 6, gives the None text.
                if ( destinationType == typeof(string) && value is int )
                {
                    int val = (int)value;

                    switch ( val )
                    {
                        case 0:
                            return GlobalFile.Language.GetString("*FieldEffect_None");
                        case 1:
                            return GlobalFile.Language.GetString("*FieldEffect_Metallic1");
                        case 2:
                            return GlobalFile.Language.GetString("*FieldEffect_Metallic2");
                        case 3:
                            return GlobalFile.Language.GetString("*FieldEffect_Metallic3");
                        case 4:
                            return GlobalFile.Language.GetString("*FieldEffect_Metallic4");
                        case 5:
                            return GlobalFile.Language.GetString("*FieldEffect_Glass");
                        default:
                            return GlobalFile.Language.GetString("*FieldEffect_None");
                    }
                }
                else if ( destinationType == typeof(string) )
                {
                    string val = value.ToString();

                    if ( val == "None" )
                        return GlobalFile.Language.GetString("*FieldEffect_None");
                    if ( val == "Metallic_1" )
                        return GlobalFile.Language.GetString("*FieldEffect_Metallic1");
                    if ( val == "Metallic_2" )
                        return GlobalFile.Language.GetString("*FieldEffect_Metallic2");
                    if ( val == "Metallic_3" )
                        return GlobalFile.Language.GetString("*FieldEffect_Metallic3");
                    if ( val == "Metallic_4" )
                        return GlobalFile.Language.GetString("*FieldEffect_Metallic4");
                    if ( val == "Glass" )
                        return GlobalFile.Language.GetString("*FieldEffect_Glass");
                }
            }

            return base.ConvertTo(context, culture, value, destinationType);
        }

        public override bool CanConvertTo(System.ComponentModel.ITypeDescriptorContext context, Type destinationType)
        {
            // Declaring string as a target for every source is why the grid asks ConvertTo for
            // text even when the value is not an int.
            if ( destinationType == typeof(string) )
                return true;

            return base.CanConvertTo(context, destinationType);
        }

        public override bool CanConvertFrom(System.ComponentModel.ITypeDescriptorContext context, Type sourceType)
        {
            if ( sourceType == typeof(string) )
                return true;

            return base.CanConvertFrom(context, sourceType);
        }

        public override object ConvertFrom(System.ComponentModel.ITypeDescriptorContext context, System.Globalization.CultureInfo culture, object value)
        {
            if ( value is string )
            {
                string newVal = value.ToString();

                // The result is a boxed int, the same code that ConvertTo reads, so a list entry
                // round-trips. For example, the Glass text returns 5.
                if ( newVal == GlobalFile.Language.GetString("*FieldEffect_None") )
                    return 0;
                if ( newVal == GlobalFile.Language.GetString("*FieldEffect_Metallic1") )
                    return 1;
                if ( newVal == GlobalFile.Language.GetString("*FieldEffect_Metallic2") )
                    return 2;
                if ( newVal == GlobalFile.Language.GetString("*FieldEffect_Metallic3") )
                    return 3;
                if ( newVal == GlobalFile.Language.GetString("*FieldEffect_Metallic4") )
                    return 4;
                if ( newVal == GlobalFile.Language.GetString("*FieldEffect_Glass") )
                    return 5;

                // Unmatched text returns 0, the None code.
                return 0;
            }

            return base.ConvertFrom(context, culture, value);
        }

        public override System.ComponentModel.TypeConverter.StandardValuesCollection GetStandardValues(System.ComponentModel.ITypeDescriptorContext context)
        {
            // The entries are in code order 0 to 5, so an entry's list index equals the int
            // ConvertFrom returns for it.
            return new System.ComponentModel.TypeConverter.StandardValuesCollection(new string[] { GlobalFile.Language.GetString("*FieldEffect_None"),
                                                                                                   GlobalFile.Language.GetString("*FieldEffect_Metallic1"),
                                                                                                   GlobalFile.Language.GetString("*FieldEffect_Metallic2"),
                                                                                                   GlobalFile.Language.GetString("*FieldEffect_Metallic3"),
                                                                                                   GlobalFile.Language.GetString("*FieldEffect_Metallic4"),
                                                                                                   GlobalFile.Language.GetString("*FieldEffect_Glass")});
        }
    }
}
