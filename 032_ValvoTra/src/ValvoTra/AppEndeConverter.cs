/*
 * Translates the integer codes 0 to 5 into localized texts stored under the "*AppEnde_" keys of
 * GlobalFile.Language, and translates those texts back into codes. It also offers all six texts as
 * a list in a property grid. ConvertTo and ConvertFrom must use the same pairing of code and key,
 * or a value will not survive a round trip through the grid. The texts are looked up on every
 * call, so they follow whichever language is current at that moment.
 */
using System;
using System.ComponentModel;
using System.Globalization;
using System.Runtime.CompilerServices;
using Microsoft.VisualBasic.CompilerServices;

namespace ValvoTra
{

    public class AppEndeConverter : TypeConverter
    {

        public AppEndeConverter()
        {
        }

        /// <summary>
        /// Returning true lets a property grid show the GetStandardValues texts as a drop-down.
        /// GetStandardValuesExclusive is not overridden, so its base default of false still allows
        /// free text, which then goes through ConvertFrom.
        /// </summary>
        public override bool GetStandardValuesSupported(ITypeDescriptorContext context)
        {
            return true;
        }

        public override object ConvertTo(ITypeDescriptorContext context, CultureInfo culture, object value, Type destinationType)
        {
            // Only boxed int values are translated here. Codes outside 0 to 5, and values of any
            // other type, fall through to the base converter.
            if (destinationType == typeof(string) && value is int)
            {
                int i = Conversions.ToInteger(value);
                switch (i)
                {
                    case 0:
                        {
                            return GlobalFile.Language.GetString("*AppEnde_NoShutDown");
                        }
                    case 1:
                        {
                            return GlobalFile.Language.GetString("*AppEnde_ShutDown");
                        }
                    case 2:
                        {
                            return GlobalFile.Language.GetString("*AppEnde_ShutDown_with_MSGBOX_ShutDown");
                        }
                    case 3:
                        {
                            return GlobalFile.Language.GetString("*AppEnde_with_MSGBOX");
                        }
                    case 4:
                        {
                            return GlobalFile.Language.GetString("*AppEnde_RestartCALLARO");
                        }
                    case 5:
                        {
                            return GlobalFile.Language.GetString("*AppEnde_ShutDown_with_MSGBOX");
                        }
                }
            }
            return base.ConvertTo(context, culture, RuntimeHelpers.GetObjectValue(value), destinationType);
        }

        public override bool CanConvertFrom(ITypeDescriptorContext context, Type sourceType)
        {
            if (sourceType == typeof(string))
            {
                return true;
            }
            return base.CanConvertFrom(context, sourceType);
        }

        public override object ConvertFrom(ITypeDescriptorContext context, CultureInfo culture, object value)
        {
            if (value is string)
            {
                string text = Conversions.ToString(value);
                // The argument false makes the comparison case-sensitive, so the text must match
                // the current localized string exactly.
                if (Operators.CompareString(text, GlobalFile.Language.GetString("*AppEnde_NoShutDown"), false) == 0)
                {
                    return 0;
                }
                else if (Operators.CompareString(text, GlobalFile.Language.GetString("*AppEnde_ShutDown"), false) == 0)
                {
                    return 1;
                }
                else if (Operators.CompareString(text, GlobalFile.Language.GetString("*AppEnde_ShutDown_with_MSGBOX"), false) == 0)
                {
                    return 5;
                }
                else if (Operators.CompareString(text, GlobalFile.Language.GetString("*AppEnde_with_MSGBOX"), false) == 0)
                {
                    return 3;
                }
                else if (Operators.CompareString(text, GlobalFile.Language.GetString("*AppEnde_ShutDown_with_MSGBOX_ShutDown"), false) == 0)
                {
                    return 2;
                }
                else if (Operators.CompareString(text, GlobalFile.Language.GetString("*AppEnde_RestartCALLARO"), false) == 0)
                {
                    return 4;
                }
                else
                {
                    // A string that matches none of the six texts is returned unchanged, as a
                    // string rather than an int.
                    return value;
                }
            }
            return base.ConvertFrom(context, culture, RuntimeHelpers.GetObjectValue(value));
        }

        public override StandardValuesCollection GetStandardValues(ITypeDescriptorContext context)
        {
            // The list order is not the numeric order. It corresponds to codes 0, 3, 1, 5, 2, 4.
            string[] values = new string[] { GlobalFile.Language.GetString("*AppEnde_NoShutDown"), GlobalFile.Language.GetString("*AppEnde_with_MSGBOX"), GlobalFile.Language.GetString("*AppEnde_ShutDown"), GlobalFile.Language.GetString("*AppEnde_ShutDown_with_MSGBOX"), GlobalFile.Language.GetString("*AppEnde_ShutDown_with_MSGBOX_ShutDown"), GlobalFile.Language.GetString("*AppEnde_RestartCALLARO") };
            return new StandardValuesCollection(values);
        }
    }
}
