/*
 * Maps the channel's handshake code 0 to 3 onto localized names and back, so the grid shows and
 * accepts translated texts while the Channel keeps an integer. ConvertTo, ConvertFrom and
 * GetStandardValues all read the same four language keys, so each drop-down entry parses back to
 * its code in the current language.
 */
using System;
using System.Runtime.CompilerServices;
using System.ComponentModel;
using System.Globalization;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

namespace ValvoTra
{
	public class HandshakeConverter : TypeConverter
	{
		public HandshakeConverter()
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
				// 0 is none, 1 is RTS, 2 is RTS with XON/XOFF and 3 is XON/XOFF. Any other integer
				// goes to the base converter, which renders it as its plain number.
				switch (num)
				{
				case 0:
					return GlobalFile.Language.GetString("*frmChannels_Handshake_none");
				case 1:
					return GlobalFile.Language.GetString("*frmChannels_Handshake_rts");
				case 2:
					return GlobalFile.Language.GetString("*frmChannels_Handshake_rts_xonxoff");
				case 3:
					return GlobalFile.Language.GetString("*frmChannels_Handshake_xonxoff");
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
				// CompareString with false compares case-sensitively, so the text must match the
				// current translation exactly, including case.
				if (Operators.CompareString(str, GlobalFile.Language.GetString("*frmChannels_Handshake_none"), false) == 0)
				{
					return 0;
				}
				if (Operators.CompareString(str, GlobalFile.Language.GetString("*frmChannels_Handshake_rts"), false) == 0)
				{
					return 1;
				}
				if (Operators.CompareString(str, GlobalFile.Language.GetString("*frmChannels_Handshake_rts_xonxoff"), false) == 0)
				{
					return 2;
				}
				if (Operators.CompareString(str, GlobalFile.Language.GetString("*frmChannels_Handshake_xonxoff"), false) == 0)
				{
					return 3;
				}
				// Unrecognised text, including a name from another language, falls back to 0, the
				// no-handshake code, instead of raising an error.
				return 0;
			}
			return base.ConvertFrom(context, culture, RuntimeHelpers.GetObjectValue(value));
		}

		public override TypeConverter.StandardValuesCollection GetStandardValues(ITypeDescriptorContext context)
		{
			// The order matches codes 0 to 3 in ConvertTo.
			string[] values =new string[] { GlobalFile.Language.GetString("*frmChannels_Handshake_none"), GlobalFile.Language.GetString("*frmChannels_Handshake_rts"), GlobalFile.Language.GetString("*frmChannels_Handshake_rts_xonxoff"), GlobalFile.Language.GetString("*frmChannels_Handshake_xonxoff")};
			return new TypeConverter.StandardValuesCollection(values);
		}
	}
}
