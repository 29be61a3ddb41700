/*
 * Shows an int property in a property grid as the project's info text for that number in the
 * current language, looked up in GlobalFile.glbProject.InfoTextList. The converter adds only the
 * conversion to string and no conversion from text.
 */
using System;
using System.ComponentModel;
using System.Globalization;
using System.Linq;
using System.Runtime.CompilerServices;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

namespace ValvoTra
{
    #region "Wert-Konverter für die Eigenschaftengrids..."
    public class InfoTextConverter : System.ComponentModel.TypeConverter
    {
        public InfoTextConverter() : base()
        {
        }
        public override object ConvertTo(ITypeDescriptorContext context, CultureInfo culture, object value, Type destinationType)
        {
            if (destinationType == typeof(string) & value is int)
            {
                int nr = Conversions.ToInteger(value);
                // The key pairs the number with AktuelleSprache plus 1, so the language number
                // used in the text list is one higher than AktuelleSprache.
                TextKey key = new TextKey(nr, GlobalFile.glbProject.AktuelleSprache + 1);
                if (GlobalFile.glbProject.InfoTextList.Contains(key))
                {
                    return GlobalFile.glbProject.InfoTextList[key];
                }
                else
                {
                    // When no text is stored, the number itself is shown between the characters
                    // Chr(187) and Chr(171), so a missing text still shows up in the grid with its
                    // number.
                    return Conversions.ToString(Strings.Chr(187)) + value.ToString() + Conversions.ToString(Strings.Chr(171));
                }
            }
            return base.ConvertTo(context, culture, RuntimeHelpers.GetObjectValue(value), destinationType);
        }
        public override bool CanConvertTo(ITypeDescriptorContext context, Type destinationType)
        {
            // Always call the base to see if it can perform the conversion.
            return base.CanConvertTo(context, destinationType);
        }
    }
    #endregion
}
