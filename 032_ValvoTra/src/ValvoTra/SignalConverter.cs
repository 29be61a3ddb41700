/*
 * Maps the channel's control-signal code 0 to 3 onto localized names and back, so the grid shows
 * and accepts translated texts while the Channel keeps an integer. The three methods read the same
 * four language keys, so every drop-down entry parses back to its code in the current language.
 */
using System;
using System.Runtime.CompilerServices;
using System.ComponentModel;
using System.Globalization;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

namespace ValvoTra
{
	public class SignalConverter : TypeConverter
	{
		public SignalConverter()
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
				int num = Conversions.ToInteger(value);
				// 0 is none, 1 is RTS, 2 is DTR and 3 is RTS plus DTR. Other integers go to the
				// base converter and are shown as plain numbers.
				switch (num)
				{
				case 0:
					return GlobalFile.Language.GetString("*frmChannels_Signal_none");
				case 1:
					return GlobalFile.Language.GetString("*frmChannels_Signal_rts");
				case 2:
					return GlobalFile.Language.GetString("*frmChannels_Signal_dtr");
				case 3:
					return GlobalFile.Language.GetString("*frmChannels_Signal_rts_dtr");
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
				string val = Conversions.ToString(value);
				string str = val;
				// The comparison is case-sensitive and exact, so only the current translation of
				// each name is recognised.
				if (Operators.CompareString(str, GlobalFile.Language.GetString("*frmChannels_Signal_none"), false) == 0)
				{
					return 0;
				}
				if (Operators.CompareString(str, GlobalFile.Language.GetString("*frmChannels_Signal_rts"), false) == 0)
				{
					return 1;
				}
				if (Operators.CompareString(str, GlobalFile.Language.GetString("*frmChannels_Signal_dtr"), false) == 0)
				{
					return 2;
				}
				if (Operators.CompareString(str, GlobalFile.Language.GetString("*frmChannels_Signal_rts_dtr"), false) == 0)
				{
					return 3;
				}
				// Unmatched text falls back to 0, the no-signal code, instead of raising an error.
				return 0;
			}
			return base.ConvertFrom(context, culture, RuntimeHelpers.GetObjectValue(value));
		}

		public override TypeConverter.StandardValuesCollection GetStandardValues(ITypeDescriptorContext context)
		{
			// The order matches codes 0 to 3 in ConvertTo.
			string[] values = new string[] { GlobalFile.Language.GetString("*frmChannels_Signal_none"), GlobalFile.Language.GetString("*frmChannels_Signal_rts"), GlobalFile.Language.GetString("*frmChannels_Signal_dtr"), GlobalFile.Language.GetString("*frmChannels_Signal_rts_dtr")};
			return new TypeConverter.StandardValuesCollection(values);
		}
	}
}
