/*
 * Converts an int rounding level from 0 to 4 to and from localized text, and offers a drop-down
 * whose length depends on the size of the fields being edited. GetStandardValues unwraps each Feld
 * from the CustomPropertyGrid.cPropertyDescriptorWrapper objects in context.Instance and takes the
 * smallest shorter side among them. As that side shrinks, the offered levels are thinned out.
 * ConvertTo and ConvertFrom share the same five resource keys, and both default to level 0.
 */
using System;
using System.Windows.Forms;
using Microsoft.VisualBasic;

namespace ValvoTra
{
    public class RoundCornersConverter : System.ComponentModel.TypeConverter
    {
        public override bool GetStandardValuesSupported(System.ComponentModel.ITypeDescriptorContext context)
        {
            return true;
        }

        public override object ConvertFrom(System.ComponentModel.ITypeDescriptorContext context, System.Globalization.CultureInfo culture, object value)
        {
            if ( value is string )
            {
                string newVal = (string)value;

                // Levels are found by exact match against the current language's text. For
                // example, the Medium text yields 2, whether or not Medium is in the list
                // currently offered.
                if ( newVal == GlobalFile.Language.GetString("*RoundCorners_DontRound") )
                    return 0;
                if ( newVal == GlobalFile.Language.GetString("*RoundCorners_Moderate") )
                    return 1;
                if ( newVal == GlobalFile.Language.GetString("*RoundCorners_Medium") )
                    return 2;
                if ( newVal == GlobalFile.Language.GetString("*RoundCorners_Strong") )
                    return 3;
                if ( newVal == GlobalFile.Language.GetString("*RoundCorners_Maximum") )
                    return 4;

                return 0; // 'Don't round'
            }

            return base.ConvertFrom(context, culture, value);
        }

        public override object ConvertTo(System.ComponentModel.ITypeDescriptorContext context, System.Globalization.CultureInfo culture, object value, Type destinationType)
        {
            // Only int values are translated. Any level outside 0 to 4 is shown with the DontRound
            // text, which matches ConvertFrom's default of 0.
            if ( destinationType == typeof(string) && value is int )
            {
                int theValue = (int)value;

                if ( theValue == 0 )
                    return GlobalFile.Language.GetString("*RoundCorners_DontRound");
                if ( theValue == 1 )
                    return GlobalFile.Language.GetString("*RoundCorners_Moderate");
                if ( theValue == 2 )
                    return GlobalFile.Language.GetString("*RoundCorners_Medium");
                if ( theValue == 3 )
                    return GlobalFile.Language.GetString("*RoundCorners_Strong");
                if ( theValue == 4 )
                    return GlobalFile.Language.GetString("*RoundCorners_Maximum");

                return GlobalFile.Language.GetString("*RoundCorners_DontRound");
            }

            return base.ConvertTo(context, culture, value, destinationType);
        }

        public override bool CanConvertFrom(System.ComponentModel.ITypeDescriptorContext context, Type sourceType)
        {
            if ( sourceType == typeof(string) )
                return true;

            return base.CanConvertFrom(context, sourceType);
        }

        public override System.ComponentModel.TypeConverter.StandardValuesCollection GetStandardValues(System.ComponentModel.ITypeDescriptorContext context)
        {
            // Starting at int.MaxValue means that when no wrapped field is found, the full
            // five-entry list is offered.
            int smallerAxis = int.MaxValue;

            // With several objects selected, context.Instance is an array, and the smallest
            // qualifying side across all of them decides the list, so the most restrictive field
            // limits the choices for every selected field.
            if ( Information.IsArray(context.Instance) )
            {
                object[] vals = (object[])context.Instance;

                foreach ( object val in vals )
                {
                    // Array elements that are not wrappers are skipped and do not change the size.
                    if ( val is CustomPropertyGrid.cPropertyDescriptorWrapper )
                    {
                        Feld field = (Feld)((CustomPropertyGrid.cPropertyDescriptorWrapper)val).Unwrap;
                        {
                            // This takes the shorter of Height and Width, and equal sides use
                            // Height. For example, a field 100 wide and 40 high contributes 40.
                            if ( field.Height > field.Width )
                            {
                                if ( field.Width < smallerAxis )
                                    smallerAxis = field.Width;
                            }
                            else
                            {
                                if ( field.Height < smallerAxis )
                                    smallerAxis = field.Height;
                            }
                        }
                    }
                }
            }
            else if ( context.Instance is CustomPropertyGrid.cPropertyDescriptorWrapper )
            {
                Feld field = (Feld)((CustomPropertyGrid.cPropertyDescriptorWrapper)context.Instance).Unwrap;
                {
                    if ( field.Height > field.Width )
                    {
                        if ( field.Width < smallerAxis )
                            smallerAxis = field.Width;
                    }
                    else
                    {
                        if ( field.Height < smallerAxis )
                            smallerAxis = field.Height;
                    }
                }
            }

            // Worked bands: a shorter side of 40 falls in 32 to 59 and loses Strong; 20 falls in
            // 16 to 31 and also loses Medium; 10 leaves only DontRound and Maximum.
            if ( smallerAxis >= 60 )
                return new System.ComponentModel.TypeConverter.StandardValuesCollection(new string[] { GlobalFile.Language.GetString("*RoundCorners_DontRound"),
                                                                                                       GlobalFile.Language.GetString("*RoundCorners_Moderate"),
                                                                                                       GlobalFile.Language.GetString("*RoundCorners_Medium"),
                                                                                                       GlobalFile.Language.GetString("*RoundCorners_Strong"),
                                                                                                       GlobalFile.Language.GetString("*RoundCorners_Maximum")});

            if ( smallerAxis >= 32 && smallerAxis < 60 )
                return new System.ComponentModel.TypeConverter.StandardValuesCollection(new string[] { GlobalFile.Language.GetString("*RoundCorners_DontRound"),
                                                                                                       GlobalFile.Language.GetString("*RoundCorners_Moderate"),
                                                                                                       GlobalFile.Language.GetString("*RoundCorners_Medium"),
                                                                                                       GlobalFile.Language.GetString("*RoundCorners_Maximum")});

            if ( smallerAxis >= 16 && smallerAxis < 32 )
                return new System.ComponentModel.TypeConverter.StandardValuesCollection(new string[] { GlobalFile.Language.GetString("*RoundCorners_DontRound"),
                                                                                                       GlobalFile.Language.GetString("*RoundCorners_Moderate"),
                                                                                                       GlobalFile.Language.GetString("*RoundCorners_Maximum")});

            // Every band keeps DontRound and Maximum. ConvertFrom matches by text, not list
            // position, so dropping entries does not change a remaining entry's level: Maximum
            // still gives 4 in this two-entry list.
            return new System.ComponentModel.TypeConverter.StandardValuesCollection(new string[] { GlobalFile.Language.GetString("*RoundCorners_DontRound"),
                                                                                                   GlobalFile.Language.GetString("*RoundCorners_Maximum")});
        }
    }
}
