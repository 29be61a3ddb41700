/*
 * Converts an integer tolerance value to and from text for the property grid, and offers the
 * values 0 to 9 in its drop-down list.
 */
using System;
using System.Runtime.CompilerServices;
using System.ComponentModel;
using System.Globalization;
using Microsoft.VisualBasic;

namespace ValvoTra
{
	public class FehlertoleranzConverter : TypeConverter
	{
		public FehlertoleranzConverter()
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
			if (value is string)
			{
				// Only the leading number is kept and it is rounded to an integer, so "3 x" gives
				// 3 and text with no leading number gives 0.
				return checked((int)Math.Round(Conversion.Val(RuntimeHelpers.GetObjectValue(value))));
			}
			return base.ConvertFrom(context, culture, RuntimeHelpers.GetObjectValue(value));
		}

		public override TypeConverter.StandardValuesCollection GetStandardValues(ITypeDescriptorContext context)
		{
			// GetStandardValuesExclusive is not overridden, so this list is only a suggestion and
			// the grid still accepts typed numbers outside 0 to 9.
			int[] values = new int[] { 0, 1, 2, 3, 4, 5, 6, 7, 8, 9 };
			return new TypeConverter.StandardValuesCollection(values);
		}
	}
}
