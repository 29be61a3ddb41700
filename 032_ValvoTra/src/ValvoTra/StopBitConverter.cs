/*
 * Converts the stop-bit count, stored as 1 or 2, to and from a localized text made of the number
 * plus the translated word for bit, and offers those two texts.
 */
using System;
using System.Runtime.CompilerServices;
using System.ComponentModel;
using System.Globalization;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

namespace ValvoTra
{
	public class StopBitConverter : TypeConverter
	{
		public StopBitConverter()
		{
		}

		public override bool GetStandardValuesSupported(ITypeDescriptorContext context)
		{
			return true;
		}

		public override object ConvertTo(ITypeDescriptorContext context, CultureInfo culture, object value, Type destinationType)
		{
			if ((destinationType == typeof(string)) && (value is int))
			{
				// Subtracting 1 maps a stored 1 to case 0 and a stored 2 to case 1. Other counts
				// go to the base converter and are shown as numbers.
				int num = checked(Conversions.ToInteger(value) - 1);
				switch (num)
				{
				case 0:
					return "1 " + GlobalFile.Language.GetString("*frmChannels_bit");
				case 1:
					return "2 " + GlobalFile.Language.GetString("*frmChannels_bit");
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
				// Only the first character is read, so "2 bit" and "2x" both give 2. Any other
				// first character is passed on to the base converter.
				string val = value.ToString().Substring(0, 1);
				if (Operators.CompareString(val, "1", false) == 0)
				{
					return 1;
				}
				if (Operators.CompareString(val, "2", false) == 0)
				{
					return 2;
				}
			}
			return base.ConvertFrom(context, culture, RuntimeHelpers.GetObjectValue(value));
		}

		public override TypeConverter.StandardValuesCollection GetStandardValues(ITypeDescriptorContext context)
		{
			// The texts are rebuilt on each call, so they follow the current language.
			string[] values = new string[] { "1 " + GlobalFile.Language.GetString("*frmChannels_bit"), "2 " + GlobalFile.Language.GetString("*frmChannels_bit")};
			return new TypeConverter.StandardValuesCollection(values);
		}
	}
}
