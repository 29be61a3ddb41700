/*
 * Supplies the property grid with the baud rates a channel may use, and converts between the
 * integer rate and its text. The list it offers depends on the channel type, which it reads from
 * the Channel behind the grid's wrapper object.
 */
using System;
using System.Runtime.CompilerServices;
using System.ComponentModel;
using System.Globalization;
using Microsoft.VisualBasic;

namespace ValvoTra
{
	public class BaudratenConverter : TypeConverter
	{
		public BaudratenConverter()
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
				// Conversion.Val reads only the leading number and ignores any text after it, so
				// "9600 Bd" gives 9600 and "abc" gives 0. The checked cast throws
				// OverflowException for numbers outside the int range.
				return checked((int)Math.Round(Conversion.Val(RuntimeHelpers.GetObjectValue(value))));
			}
			return base.ConvertFrom(context, culture, RuntimeHelpers.GetObjectValue(value));
		}

		public override TypeConverter.StandardValuesCollection GetStandardValues(ITypeDescriptorContext context)
		{
			// Assumes context.Instance is a ChannelPropertyDescriptorWrapper around a Channel; any
			// other instance fails the cast.
			int dranetraNr = ((Channel) ((ChannelPropertyDescriptorWrapper) context.Instance).Unwrap).dranetraNr;
			int[] values;
			// Channel type 71 gets only the six rates from 4800 upward; every other type gets the
			// eleven rates from 300 upward.
			if (dranetraNr == 71)
			{
				values = new int[] {4800, 9600, 19200, 38400, 57600, 115200};
				return new TypeConverter.StandardValuesCollection(values);
			}
			else
			{
				values = new int[] {300, 600, 1200, 2400, 4800, 9600, 14400, 19200, 38400, 57600, 115200};
				return new TypeConverter.StandardValuesCollection(values);
			}
			
		}
	}
}
