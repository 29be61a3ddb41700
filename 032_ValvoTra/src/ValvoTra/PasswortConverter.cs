/*
 * Lets a property that holds an access level number be edited as text chosen from a drop-down
 * list. Number 0 is shown as the localized "*noLimits" text, and numbers 1 to 32 are shown as
 * GlobalFile.glbProject.Berechtigung entries 0 to 31, so the entry index is always the number
 * minus one. ConvertTo, ConvertFrom and GetStandardValues each read the current language and
 * project texts at call time, so the shown names follow whatever those globals hold then. The same
 * number-to-text mapping has to be kept in all three methods.
 */
using System;
using System.Runtime.CompilerServices;
using System.Text;
using Microsoft.VisualBasic.CompilerServices;

namespace ValvoTra
{
    public class PasswortConverter : System.ComponentModel.TypeConverter
    {
        /// <summary>
        /// Returning true makes designers such as the PropertyGrid offer the list built by
        /// GetStandardValues as a drop-down. GetStandardValuesExclusive is not overridden, so its
        /// base value false still lets the user type free text, which ConvertFrom then has to
        /// handle.
        /// </summary>
        public override bool GetStandardValuesSupported(System.ComponentModel.ITypeDescriptorContext context)
        {
            //Damit das gemacht wird, was wir wollen, muss dies True zurückgeben
            return true;
        }

        /// <summary>
        /// Only boxed int values with a string destination are translated here; any other value or
        /// destination type, and any int outside 0 to 32, falls through to the base conversion
        /// below.
        /// </summary>
        public override object ConvertTo(System.ComponentModel.ITypeDescriptorContext context, System.Globalization.CultureInfo culture, object value, System.Type destinationType)
        {
            if ((destinationType == typeof(string)) && value is int)
            {
                int iNummer = Conversions.ToInteger(value);

                //Frage die Sprachdatei nach der Formatstring-Übersetzung
                switch (iNummer)
                {
                    // 0 is the only number whose text comes from the language file rather than
                    // from the project list.
                    case 0:
                        return GlobalFile.Language.GetString("*noLimits");
                    case 1:
                        // From here on, case n returns Berechtigung[n - 1]; for example, 5 is
                        // shown as Berechtigung[4]. Case 32 reads index 31, so the list must hold
                        // at least 32 entries.
                        return GlobalFile.glbProject.Berechtigung[0];
                    case 2:
                        return GlobalFile.glbProject.Berechtigung[1];
                    case 3:
                        return GlobalFile.glbProject.Berechtigung[2];
                    case 4:
                        return GlobalFile.glbProject.Berechtigung[3];
                    case 5:
                        return GlobalFile.glbProject.Berechtigung[4];
                    case 6:
                        return GlobalFile.glbProject.Berechtigung[5];
                    case 7:
                        return GlobalFile.glbProject.Berechtigung[6];
                    case 8:
                        return GlobalFile.glbProject.Berechtigung[7];
                    case 9:
                        return GlobalFile.glbProject.Berechtigung[8];
                    case 10:
                        return GlobalFile.glbProject.Berechtigung[9];
                    case 11:
                        return GlobalFile.glbProject.Berechtigung[10];
                    case 12:
                        return GlobalFile.glbProject.Berechtigung[11];
                    case 13:
                        return GlobalFile.glbProject.Berechtigung[12];
                    case 14:
                        return GlobalFile.glbProject.Berechtigung[13];
                    case 15:
                        return GlobalFile.glbProject.Berechtigung[14];
                    case 16:
                        return GlobalFile.glbProject.Berechtigung[15];
                    case 17:
                        return GlobalFile.glbProject.Berechtigung[16];
                    case 18:
                        return GlobalFile.glbProject.Berechtigung[17];
                    case 19:
                        return GlobalFile.glbProject.Berechtigung[18];
                    case 20:
                        return GlobalFile.glbProject.Berechtigung[19];
                    case 21:
                        return GlobalFile.glbProject.Berechtigung[20];
                    case 22:
                        return GlobalFile.glbProject.Berechtigung[21];
                    case 23:
                        return GlobalFile.glbProject.Berechtigung[22];
                    case 24:
                        return GlobalFile.glbProject.Berechtigung[23];
                    case 25:
                        return GlobalFile.glbProject.Berechtigung[24];
                    case 26:
                        return GlobalFile.glbProject.Berechtigung[25];
                    case 27:
                        return GlobalFile.glbProject.Berechtigung[26];
                    case 28:
                        return GlobalFile.glbProject.Berechtigung[27];
                    case 29:
                        return GlobalFile.glbProject.Berechtigung[28];
                    case 30:
                        return GlobalFile.glbProject.Berechtigung[29];
                    case 31:
                        return GlobalFile.glbProject.Berechtigung[30];
                    case 32:
                        return GlobalFile.glbProject.Berechtigung[31];
                }
            }

            // Reached for non-int values, for other destinations and for numbers such as 33 or -1.
            // For a string destination, the base TypeConverter produces the value's ToString text.
            return base.ConvertTo(context, culture, RuntimeHelpers.GetObjectValue(value), destinationType);
        }

        public override bool CanConvertFrom(System.ComponentModel.ITypeDescriptorContext context, System.Type sourceType)
        {
            // String is the only source type claimed, which matches the string branch of
            // ConvertFrom.
            if (sourceType == typeof(string))
            {
                return true;
            }
            return base.CanConvertFrom(context, sourceType);
        }

        public override object ConvertFrom(System.ComponentModel.ITypeDescriptorContext context, System.Globalization.CultureInfo culture, object value)
        {
            // The string is compared with ordinal, case-sensitive equality against each candidate
            // text in order, and the first match wins.
            if (value is string)
            {
                string stFormat = Conversions.ToString(value);

                switch (stFormat)
                {
                    // The "*noLimits" text is tried first, so a project entry with the same text
                    // still yields 0. If two project entries are equal, the lower number is
                    // returned.
                    case var @case when @case == GlobalFile.Language.GetString("*noLimits"):
                        return 0;

                    // This mirrors ConvertTo: text equal to Berechtigung[n - 1] yields n, so
                    // Berechtigung[0] gives 1 and Berechtigung[31] gives 32.
                    case var case1 when case1 == GlobalFile.glbProject.Berechtigung[0]:
                        return 1;

                    case var case2 when case2 == GlobalFile.glbProject.Berechtigung[1]:
                        return 2;

                    case var case3 when case3 == GlobalFile.glbProject.Berechtigung[2]:
                        return 3;

                    case var case4 when case4 == GlobalFile.glbProject.Berechtigung[3]:
                        return 4;

                    case var case5 when case5 == GlobalFile.glbProject.Berechtigung[4]:
                        return 5;

                    case var case6 when case6 == GlobalFile.glbProject.Berechtigung[5]:
                        return 6;

                    case var case7 when case7 == GlobalFile.glbProject.Berechtigung[6]:
                        return 7;

                    case var case8 when case8 == GlobalFile.glbProject.Berechtigung[7]:
                        return 8;

                    case var case9 when case9 == GlobalFile.glbProject.Berechtigung[8]:
                        return 9;

                    case var case10 when case10 == GlobalFile.glbProject.Berechtigung[9]:
                        return 10;

                    case var case11 when case11 == GlobalFile.glbProject.Berechtigung[10]:
                        return 11;

                    case var case12 when case12 == GlobalFile.glbProject.Berechtigung[11]:
                        return 12;

                    case var case13 when case13 == GlobalFile.glbProject.Berechtigung[12]:
                        return 13;

                    case var case14 when case14 == GlobalFile.glbProject.Berechtigung[13]:
                        return 14;

                    case var case15 when case15 == GlobalFile.glbProject.Berechtigung[14]:
                        return 15;

                    case var case16 when case16 == GlobalFile.glbProject.Berechtigung[15]:
                        return 16;

                    case var case17 when case17 == GlobalFile.glbProject.Berechtigung[16]:
                        return 17;

                    case var case18 when case18 == GlobalFile.glbProject.Berechtigung[17]:
                        return 18;

                    case var case19 when case19 == GlobalFile.glbProject.Berechtigung[18]:
                        return 19;

                    case var case20 when case20 == GlobalFile.glbProject.Berechtigung[19]:
                        return 20;

                    case var case21 when case21 == GlobalFile.glbProject.Berechtigung[20]:
                        return 21;

                    case var case22 when case22 == GlobalFile.glbProject.Berechtigung[21]:
                        return 22;

                    case var case23 when case23 == GlobalFile.glbProject.Berechtigung[22]:
                        return 23;

                    case var case24 when case24 == GlobalFile.glbProject.Berechtigung[23]:
                        return 24;

                    case var case25 when case25 == GlobalFile.glbProject.Berechtigung[24]:
                        return 25;

                    case var case26 when case26 == GlobalFile.glbProject.Berechtigung[25]:
                        return 26;

                    case var case27 when case27 == GlobalFile.glbProject.Berechtigung[26]:
                        return 27;

                    case var case28 when case28 == GlobalFile.glbProject.Berechtigung[27]:
                        return 28;

                    case var case29 when case29 == GlobalFile.glbProject.Berechtigung[28]:
                        return 29;

                    case var case30 when case30 == GlobalFile.glbProject.Berechtigung[29]:
                        return 30;

                    case var case40 when case40 == GlobalFile.glbProject.Berechtigung[30]:
                        return 31;

                    case var case50 when case50 == GlobalFile.glbProject.Berechtigung[31]:
                        return 32;

                }
                // Text that matches no entry, including an empty string, is returned unchanged as
                // a string rather than as a number, so the caller gets back the original text.
                return value;
            }
            // Non-string input goes to the base converter, which by default reports the conversion
            // as unsupported.
            return base.ConvertFrom(context, culture, RuntimeHelpers.GetObjectValue(value));
        }

        public override System.ComponentModel.TypeConverter.StandardValuesCollection GetStandardValues(System.ComponentModel.ITypeDescriptorContext context)
        {
            // The array holds 33 texts: slot 0 for "*noLimits" and slots 1 to 32 for the project
            // entries. They are in the same numeric order ConvertTo uses, so a list position
            // equals the stored number.
            string[] akzeptiertesAttributFormat = new string[33];

            {
                akzeptiertesAttributFormat[0] = GlobalFile.Language.GetString("*noLimits");
                int Idx = 1;
                // Fills slots 1 to 32 with Berechtigung[Idx - 1]. The body runs before the test,
                // so Idx takes the values 1, 2 … 32 and the loop stops once it reaches 33; the
                // checked arithmetic cannot overflow within that range.
                do
                {
                    akzeptiertesAttributFormat[Idx] = GlobalFile.glbProject.Berechtigung[checked(Idx - 1)];
                    Idx = checked(Idx + 1);
                } while (!(Idx == 33));
            }
            return new System.ComponentModel.TypeConverter.StandardValuesCollection(akzeptiertesAttributFormat);
        }
    }
}
