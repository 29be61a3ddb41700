/*
 * Converts an interface number to and from text for the property grid, and offers the numbers 1 to
 * 99.
 */
using System;
using System.Runtime.CompilerServices;
using System.ComponentModel;
using System.Globalization;
using Microsoft.VisualBasic;

namespace ValvoTra
{
	public class SchnittstellenConverter : TypeConverter
	{
		public SchnittstellenConverter()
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
				// Text is parsed by its leading number and rounded, so "12a" gives 12 and "x"
				// gives 0. The checked cast throws for values outside the int range.
				return checked((int)Math.Round(Conversion.Val(RuntimeHelpers.GetObjectValue(value))));
			}
			return base.ConvertFrom(context, culture, RuntimeHelpers.GetObjectValue(value));
		}

		public override TypeConverter.StandardValuesCollection GetStandardValues(ITypeDescriptorContext context)
		{
			// Fills 99 slots with i + 1, so slot 0 holds 1 and slot 98 holds 99.
			int[] values = new int[99];
			int i = 0;
			do
			{
				values[i] = checked(i + 1);
				i = checked(i + 1);
			} while (i <= 98);
			return new TypeConverter.StandardValuesCollection(values);
		}
	}
}
