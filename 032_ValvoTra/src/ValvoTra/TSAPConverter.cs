/*
 * Offers a fixed list of connection designations for the property grid and keeps the value as a
 * string in both directions.
 */
using System;
using System.Runtime.CompilerServices;
using System.Windows.Forms;
using System.ComponentModel;
using System.Globalization;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

namespace ValvoTra
{
	public class TSAPConverter : TypeConverter
	{
		public TSAPConverter()
		{
		}

		public override bool GetStandardValuesSupported(ITypeDescriptorContext context)
		{
			return true;
		}

		public override object ConvertTo(ITypeDescriptorContext context, CultureInfo culture, object value, Type destinationType)
		{
			// Any value, not only a string, is turned into text with ToString.
			if (destinationType == typeof(string))
			{
				return value.ToString();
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
			// Accepts any source and returns its ToString text, so typed entries that are not in
			// the list are kept unchanged.
			return value.ToString();
		}

		public override TypeConverter.StandardValuesCollection GetStandardValues(ITypeDescriptorContext context)
		{
			// GetStandardValuesExclusive keeps its default, so these five entries are suggestions
			// rather than the only values allowed.
			string[] values = new string[] {"3/2", "3/3", "3/4", "S7-200", "SIEMENS-LOGO!"};
			return new TypeConverter.StandardValuesCollection(values);
		}
	}
}
