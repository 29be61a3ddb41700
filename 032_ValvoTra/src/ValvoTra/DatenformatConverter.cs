/*
 * Converts the channel's data-bit count, 7 or 8, to and from a localized text made of the number
 * plus the translated word for bit, and offers those two texts in the grid.
 */
using System;
using System.Runtime.CompilerServices;
using System.ComponentModel;
using System.Globalization;

namespace ValvoTra
{
	public class DatenformatConverter : TypeConverter
	{
		public DatenformatConverter()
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
				return value.ToString() + " " + GlobalFile.Language.GetString("*frmChannels_bit");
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
				// Only the first character counts. Subtracting 55, the character code of '7', maps
				// "7 ..." to 0 and "8 ..." to 1; any other first character falls through to the
				// base converter.
				switch (value.ToString()[0] - 55)
				{
				case 0:
					return 7;
				case 1:
					return 8;
				}
			}
			return base.ConvertFrom(context, culture, RuntimeHelpers.GetObjectValue(value));
		}

		public override TypeConverter.StandardValuesCollection GetStandardValues(ITypeDescriptorContext context)
		{
			// The texts are rebuilt on each call, so they follow the current language.
			string[] values = new string[] { "7 " + GlobalFile.Language.GetString("*frmChannels_bit"), "8 " + GlobalFile.Language.GetString("*frmChannels_bit")};
			return new TypeConverter.StandardValuesCollection(values);
		}
	}
}
