/*
 * Shows a Systemfeld_Modus value as localized text and parses that text back, so a system field
 * mode can be chosen from a closed drop-down. Each of the 19 handled members has a language key
 * formed from "*SysFeldModus_" plus its member name. ConvertTo, ConvertFrom and GetStandardValues
 * each list those keys separately. Unlike the rotation and permission converters, unknown input is
 * never passed back: both directions fall back to DateTime. Adding a mode means adding its key in
 * all three methods and enlarging the list array.
 */
using System;
using System.Runtime.CompilerServices;
using System.Text;
using Microsoft.VisualBasic.CompilerServices;

namespace ValvoTra
{
    public class SysFeldModusConverter : System.ComponentModel.TypeConverter
    {
        /// <summary>
        /// Enables the drop-down; together with GetStandardValuesExclusive below, the user can only
        /// pick listed texts.
        /// </summary>
        public override bool GetStandardValuesSupported(System.ComponentModel.ITypeDescriptorContext context)
        {
            //Damit das gemacht wird, was wir wollen, muss dies True zurückgeben
            return true;
        }

        public override object ConvertTo(System.ComponentModel.ITypeDescriptorContext context, System.Globalization.CultureInfo culture, object value, System.Type destinationType)
        {
            // Only a boxed Systemfeld_Modus with a string destination is handled here. A plain int
            // holding the same number fails the type test and goes to the base converter.
            if ((destinationType == typeof(string)) && value is Systemfeld_Modus)
            {
                Systemfeld_Modus iNummer = (Systemfeld_Modus)value;

                //Frage die Sprachdatei nach der Formatstring-Übersetzung
                switch (iNummer)
                {
                    // Each case looks up the key named after its member; for example, Hardcopy
                    // uses "*SysFeldModus_Hardcopy".
                    case Systemfeld_Modus.DateTime:
                        return GlobalFile.Language.GetString("*SysFeldModus_DateTime");

                    case Systemfeld_Modus.CALROZOInfo:
                        return GlobalFile.Language.GetString("*SysFeldModus_CALROZOInfo");

                    case Systemfeld_Modus.VKKInfo:
                        return GlobalFile.Language.GetString("*SysFeldModus_VKKInfo");

                    case Systemfeld_Modus.Hardcopy:
                        return GlobalFile.Language.GetString("*SysFeldModus_Hardcopy");

                    case Systemfeld_Modus.Meldesystem:
                        return GlobalFile.Language.GetString("*SysFeldModus_Meldesystem");

                    case Systemfeld_Modus.Benutzerverwaltung:
                        return GlobalFile.Language.GetString("*SysFeldModus_Benutzerverwaltung");

                    case Systemfeld_Modus.CleanScreen:
                        return GlobalFile.Language.GetString("*SysFeldModus_CleanScreen");

                    case Systemfeld_Modus.PVMonitor:
                        return GlobalFile.Language.GetString("*SysFeldModus_PVMonitor");

                    case Systemfeld_Modus.Bildname:
                        return GlobalFile.Language.GetString("*SysFeldModus_Bildname");

                    case Systemfeld_Modus.Analoguhr:
                        return GlobalFile.Language.GetString("*SysFeldModus_Analoguhr");

                    case Systemfeld_Modus.Meldeliste:
                        return GlobalFile.Language.GetString("*SysFeldModus_Meldeliste");

                    case Systemfeld_Modus.ScriptUpdate:
                        return GlobalFile.Language.GetString("*SysFeldModus_ScriptUpdate");

                    case Systemfeld_Modus.TextUpdate:
                        return GlobalFile.Language.GetString("*SysFeldModus_TextUpdate");

                    case Systemfeld_Modus.WhitelistUpdate:
                        return GlobalFile.Language.GetString("*SysFeldModus_WhitelistUpdate");

                    case Systemfeld_Modus.FeldGruppierung:
                        return GlobalFile.Language.GetString("*SysFeldModus_FeldGruppierung");

                    case Systemfeld_Modus.FeldGruppierungRahmen:
                        return GlobalFile.Language.GetString("*SysFeldModus_FeldGruppierungRahmen");

                    case Systemfeld_Modus.BenutzerAbmelden:
                        return GlobalFile.Language.GetString("*SysFeldModus_BenutzerAbmelden");

                    case Systemfeld_Modus.VDFUpdate:
                        return GlobalFile.Language.GetString("*SysFeldModus_VDFUpdate");

                    case Systemfeld_Modus.FBUpdate:
                        return GlobalFile.Language.GetString("*SysFeldModus_FBUpdate");

                    // Any other value, such as an undefined number cast to the enum like
                    // (Systemfeld_Modus)99, is shown with the DateTime text, so it reads back
                    // through ConvertFrom as DateTime.
                    default:
                        return GlobalFile.Language.GetString("*SysFeldModus_DateTime");
                }
            }

            // Reached for values that are not of the enum type, or for destinations other than
            // string.
            return base.ConvertTo(context, culture, RuntimeHelpers.GetObjectValue(value), destinationType);
        }

        /// <summary>
        /// Returning true tells a designer the list from GetStandardValues is closed, so the user
        /// can only pick one of the 19 translations instead of typing. Other callers of ConvertFrom
        /// can still pass any text, and the default case there catches it.
        /// </summary>
        public override bool GetStandardValuesExclusive(System.ComponentModel.ITypeDescriptorContext context)
        {
            return true;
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
            // Only strings are matched; null is not a string and goes to the base converter.
            if (value is string)
            {
                string stRotation = Conversions.ToString(value);

                // Cases are tried from top to bottom with ordinal, case-sensitive equality, and
                // each case fetches its text from the language file again. If two keys translate
                // to the same text, the earlier case wins. The order here is not the order of
                // ConvertTo: Analoguhr comes before PVMonitor, and VDFUpdate and FBUpdate come
                // before FeldGruppierung.
                switch (stRotation)
                {
                    case var @case when @case == GlobalFile.Language.GetString("*SysFeldModus_DateTime"):
                        return Systemfeld_Modus.DateTime;

                    case var case1 when case1 == GlobalFile.Language.GetString("*SysFeldModus_CALROZOInfo"):
                        return Systemfeld_Modus.CALROZOInfo;

                    case var case2 when case2 == GlobalFile.Language.GetString("*SysFeldModus_VKKInfo"):
                        return Systemfeld_Modus.VKKInfo;

                    case var case3 when case3 == GlobalFile.Language.GetString("*SysFeldModus_Hardcopy"):
                        return Systemfeld_Modus.Hardcopy;

                    case var case4 when case4 == GlobalFile.Language.GetString("*SysFeldModus_Meldesystem"):
                        return Systemfeld_Modus.Meldesystem;

                    case var case6 when case6 == GlobalFile.Language.GetString("*SysFeldModus_Benutzerverwaltung"):
                        return Systemfeld_Modus.Benutzerverwaltung;

                    case var case7 when case7 == GlobalFile.Language.GetString("*SysFeldModus_CleanScreen"):
                        return Systemfeld_Modus.CleanScreen;

                    case var case9 when case9 == GlobalFile.Language.GetString("*SysFeldModus_Analoguhr"):
                        return Systemfeld_Modus.Analoguhr;

                    case var case10 when case10 == GlobalFile.Language.GetString("*SysFeldModus_PVMonitor"):
                        return Systemfeld_Modus.PVMonitor;

                    case var case11 when case11 == GlobalFile.Language.GetString("*SysFeldModus_Bildname"):
                        return Systemfeld_Modus.Bildname;

                    case var case12 when case12 == GlobalFile.Language.GetString("*SysFeldModus_Meldeliste"):
                        return Systemfeld_Modus.Meldeliste;

                    case var case13 when case13 == GlobalFile.Language.GetString("*SysFeldModus_ScriptUpdate"):
                        return Systemfeld_Modus.ScriptUpdate;

                    case var case14 when case14 == GlobalFile.Language.GetString("*SysFeldModus_TextUpdate"):
                        return Systemfeld_Modus.TextUpdate;

                    case var case15 when case15 == GlobalFile.Language.GetString("*SysFeldModus_WhitelistUpdate"):
                        return Systemfeld_Modus.WhitelistUpdate;

                    case var case16 when case16 == GlobalFile.Language.GetString("*SysFeldModus_VDFUpdate"):
                        return Systemfeld_Modus.VDFUpdate;

                    case var case17 when case17 == GlobalFile.Language.GetString("*SysFeldModus_FBUpdate"):
                        return Systemfeld_Modus.FBUpdate;

                    case var case18 when case18 == GlobalFile.Language.GetString("*SysFeldModus_FeldGruppierung"):
                        return Systemfeld_Modus.FeldGruppierung;

                    case var case19 when case19 == GlobalFile.Language.GetString("*SysFeldModus_FeldGruppierungRahmen"):
                        return Systemfeld_Modus.FeldGruppierungRahmen;

                    case var case20 when case20 == GlobalFile.Language.GetString("*SysFeldModus_BenutzerAbmelden"):
                        return Systemfeld_Modus.BenutzerAbmelden;

                    // Any unmatched text, including an empty string or a translation from another
                    // language, becomes DateTime instead of being returned as it is.
                    default:
                        return Systemfeld_Modus.DateTime;
                }
            }
            // Non-string input is left to the base converter.
            return base.ConvertFrom(context, culture, RuntimeHelpers.GetObjectValue(value));
        }

        public override System.ComponentModel.TypeConverter.StandardValuesCollection GetStandardValues(System.ComponentModel.ITypeDescriptorContext context)
        {
            // Nineteen slots, one per handled member, and the slot order is the drop-down order.
            // Like ConvertFrom, it puts VDFUpdate and FBUpdate before FeldGruppierung, while
            // ConvertTo lists them last. The position is never used as the enum value, because a
            // selection goes through ConvertFrom's text match.
            string[] akzeptiertesAttributFormat = new string[19];

            {
                // Slot 0 is DateTime, the same mode that both fallbacks use.
                akzeptiertesAttributFormat[0] = GlobalFile.Language.GetString("*SysFeldModus_DateTime");
                akzeptiertesAttributFormat[1] = GlobalFile.Language.GetString("*SysFeldModus_CALROZOInfo");
                akzeptiertesAttributFormat[2] = GlobalFile.Language.GetString("*SysFeldModus_VKKInfo");
                akzeptiertesAttributFormat[3] = GlobalFile.Language.GetString("*SysFeldModus_Hardcopy");
                akzeptiertesAttributFormat[4] = GlobalFile.Language.GetString("*SysFeldModus_Meldesystem");
                akzeptiertesAttributFormat[5] = GlobalFile.Language.GetString("*SysFeldModus_Benutzerverwaltung");
                akzeptiertesAttributFormat[6] = GlobalFile.Language.GetString("*SysFeldModus_CleanScreen");
                akzeptiertesAttributFormat[7] = GlobalFile.Language.GetString("*SysFeldModus_PVMonitor");
                akzeptiertesAttributFormat[8] = GlobalFile.Language.GetString("*SysFeldModus_Bildname");
                akzeptiertesAttributFormat[9] = GlobalFile.Language.GetString("*SysFeldModus_Analoguhr");
                akzeptiertesAttributFormat[10] = GlobalFile.Language.GetString("*SysFeldModus_Meldeliste");
                akzeptiertesAttributFormat[11] = GlobalFile.Language.GetString("*SysFeldModus_ScriptUpdate");
                akzeptiertesAttributFormat[12] = GlobalFile.Language.GetString("*SysFeldModus_TextUpdate");
                akzeptiertesAttributFormat[13] = GlobalFile.Language.GetString("*SysFeldModus_WhitelistUpdate");
                akzeptiertesAttributFormat[14] = GlobalFile.Language.GetString("*SysFeldModus_VDFUpdate");
                akzeptiertesAttributFormat[15] = GlobalFile.Language.GetString("*SysFeldModus_FBUpdate");
                akzeptiertesAttributFormat[16] = GlobalFile.Language.GetString("*SysFeldModus_FeldGruppierung");
                akzeptiertesAttributFormat[17] = GlobalFile.Language.GetString("*SysFeldModus_FeldGruppierungRahmen");
                // Slot 18 is the last one the 19-slot array can hold, so a new entry needs a
                // larger array first.
                akzeptiertesAttributFormat[18] = GlobalFile.Language.GetString("*SysFeldModus_BenutzerAbmelden");
            }
            return new System.ComponentModel.TypeConverter.StandardValuesCollection(akzeptiertesAttributFormat);
        }
    }
}
