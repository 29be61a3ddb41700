/*
 * Converts text into a PVADR and a PVADR back into text for property editing. ConvertFrom accepts
 * any value, turns it into a string with the Visual Basic runtime and passes that string to the
 * PVADR constructor. ConvertTo shows a PVADR through its ToString.
 */
using System;
using System.Runtime.CompilerServices;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

namespace ValvoTra
{
    /// <summary>
    /// VB.TypeConverter
    /// Source: http://msdn.microsoft.com/en-us/library/aa302338.aspx
    /// 
    /// </summary>
    public class PVConverter : System.ComponentModel.TypeConverter
    {
        public override bool CanConvertFrom(System.ComponentModel.ITypeDescriptorContext context, System.Type sourceType)
        {
            return true;
        }

        public override bool CanConvertTo(System.ComponentModel.ITypeDescriptorContext context, Type destinationType)
        {
            // ConvertTo only builds strings itself; any other destination type goes to the base
            // converter.
            if (destinationType == typeof(PVADR))
            {
                return true;
            }
            return base.CanConvertTo(context, destinationType);
        }

        public override object ConvertTo(System.ComponentModel.ITypeDescriptorContext context, System.Globalization.CultureInfo culture, object value, System.Type destinationType)
        {
            if (destinationType == typeof(string) && (value is PVADR))
            {
                PVADR pvAdr = (PVADR)value;
                return pvAdr.ToString();
            }
            return base.ConvertTo(context, culture, RuntimeHelpers.GetObjectValue(value), destinationType);
        }

        public override object ConvertFrom(System.ComponentModel.ITypeDescriptorContext context, System.Globalization.CultureInfo culture, object value)
        {
            PVADR pvAdr = new PVADR(Conversions.ToString(value));

            // If the text contains " +++" anywhere, BildOffset_Verwenden is also switched on.
            // InStr does a binary, case-sensitive search and returns 0 when the text is absent,
            // and in that case the flag keeps whatever the constructor set.
            if (Strings.InStr(Conversions.ToString(value), " +++", CompareMethod.Binary) != 0)
                pvAdr.BildOffset_Verwenden = true;
            return pvAdr;
        }
    }
}
