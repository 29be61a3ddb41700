using Microsoft.VisualBasic.CompilerServices;
using System;
using System.Runtime.CompilerServices;

namespace ValvoTra
{
    /// <summary>
    /// TypeConverters können dazu verwendet werden, Werte von einem Typ in einen
    /// anderen umzuwandeln. Mit ihnen können zum Beispiel die Nur-Text-Werte des Inhalts
    /// einer XML-Datei in die von der Applikation benutzten Datentypen umgewandelt werden.
    /// <para>
    /// Für weitere Informationen siehe http://msdn.microsoft.com/library/en-us/cpref/html/frlrfSystemComponentModelTypeConverterClassTopic.asp
    /// </para>
    /// </summary>
    public class SpecialPVConverter : System.ComponentModel.ExpandableObjectConverter
    {
        /// <summary>
        /// Accepts any source type; ConvertFrom turns the value into a string via
        /// Conversions.ToString before building the address.
        /// </summary>
        public override bool CanConvertFrom(System.ComponentModel.ITypeDescriptorContext context, Type sourceType)
        {
            return true;
        }

        public override bool CanConvertTo(System.ComponentModel.ITypeDescriptorContext context, Type destinationType)
        {
            if (destinationType == typeof(SpecialPVADR))
            {
                return true;
            }
            return base.CanConvertTo(context, destinationType);
        }

        /// <summary>
        /// As an ExpandableObjectConverter, the grid can also list the properties of SpecialPVADR
        /// as sub-entries beneath this text.
        /// </summary>
        public override object ConvertTo(System.ComponentModel.ITypeDescriptorContext context, System.Globalization.CultureInfo culture, object value, Type destinationType)
        {
            if (destinationType == typeof(string) && (value is SpecialPVADR))
            {
                SpecialPVADR pvAdr = (SpecialPVADR)value;

                return pvAdr.ToString();
            }
            return base.ConvertTo(context, culture, RuntimeHelpers.GetObjectValue(value), destinationType);
        }

        public override object ConvertFrom(System.ComponentModel.ITypeDescriptorContext context, System.Globalization.CultureInfo culture, object value)
        {
            // Unlike PVConverter, no " +++" check is made here; the whole text goes to the
            // SpecialPVADR constructor.
            return new SpecialPVADR(Conversions.ToString(value));
        }
    }
}
