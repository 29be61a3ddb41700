using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System;
using System.ComponentModel;
using System.Globalization;
using System.Runtime.CompilerServices;

namespace ValvoTra
{
	/// <summary>
	/// Shows a short property as hexadecimal text in the property grid and reads typed hex text
	/// back into a short.
	/// </summary>
	public class HexConverter : TypeConverter
	{

		#region Constructors

		public HexConverter()
		{
		}
		#endregion


		#region TypeConverter override functions

		// Indicates whether this converter provides a list of standard values
		public override bool GetStandardValuesSupported(ITypeDescriptorContext context)
		{
			return false;
		}

		// Converts the given value object to the specified type, using the specified context and culture information.
		public override object ConvertTo(ITypeDescriptorContext context, CultureInfo culture, object value, System.Type destinationType)
		{
			// Only short values are shown as hex, and Conversion.Hex prints a negative short in
			// two's complement, so -1 gives "FFFF". Any other value type goes to the base
			// conversion.
			if (object.ReferenceEquals(destinationType, typeof(string)) & value is short)
			{
				return Conversion.Hex(RuntimeHelpers.GetObjectValue(value));
			}
			else
				return base.ConvertTo(context, culture, RuntimeHelpers.GetObjectValue(value), destinationType);
		}

		// Determines if this converter can convert an object in the given source type to the native type of the converter.
		public override bool CanConvertFrom(ITypeDescriptorContext context, System.Type sourceType)
		{
			if (object.ReferenceEquals(sourceType, typeof(string)))
			{
				return true;
			}
			return base.CanConvertFrom(context, sourceType);
		}

		// Converts the given value to the native type of the converter.
		public override object ConvertFrom(ITypeDescriptorContext context, CultureInfo culture, object value)
		{
			if (value is string)
			{
				try
				{
					// Prefixing "&H" makes Val read the text as hex, so "1F" gives 31. Text that
					// is not hex stops Val early and may give 0, and a result outside the short
					// range throws in the checked cast and is then handled by the base converter.
					return checked((short)Math.Round(Conversion.Val(Operators.ConcatenateObject("&H", value))));
				}
				catch (Exception ex)
				{
					ProjectData.SetProjectError(ex);
					Exception graph = ex;
					ProjectData.ClearProjectError();
				}
			}
			return base.ConvertFrom(context, culture, RuntimeHelpers.GetObjectValue(value));
		}
		#endregion
	}

	/// <summary>
	/// Maps the bus connection type between the stored integer (0 = serial, 1 = TCP) and its
	/// display text. The texts are fixed and are not translated.
	/// </summary>
	public class SaiaSBusConverter : TypeConverter
	{
		#region Constructors

		public SaiaSBusConverter()
		{
		}
		#endregion


		#region TypeConverter override functions

		// Indicates whether this converter provides a list of standard values
		public override bool GetStandardValuesSupported(ITypeDescriptorContext context)
		{
			return true;
		}

		// Converts the given value object to the specified type, using the specified context and culture information.
		public override object ConvertTo(ITypeDescriptorContext context, CultureInfo culture, object value, System.Type destinationType)
		{
			if (object.ReferenceEquals(destinationType, typeof(string)))
			{
				if (value is int)
				{

					// Integers other than 0 and 1 fall through to the base conversion.
					switch (Conversions.ToInteger(value))
					{
						case 0:
							return "Seriell";
						case 1:
							return "TCP";
					}
				}
			}
			return base.ConvertTo(context, culture, RuntimeHelpers.GetObjectValue(value), destinationType);
		}

		// Determines if this converter can convert an object in the given source type to the native type of the converter.
		public override bool CanConvertFrom(ITypeDescriptorContext context, System.Type sourceType)
		{
			if (object.ReferenceEquals(sourceType, typeof(string)))
			{
				return true;
			}
			return base.CanConvertFrom(context, sourceType);
		}

		// Converts the given value to the native type of the converter.
		public override object ConvertFrom(ITypeDescriptorContext context, CultureInfo culture, object value)
		{
			if (value is string)
			{
				string a;
				a = Conversions.ToString(value);
				switch (a)
				{
					case "Seriell":
						return 0;
					case "TCP":
						return 1;
					default:
						// Text that matches neither entry is returned unchanged as a string, not
						// as an int, so the caller receives the raw text.
						return value;
				}

			}
			return base.ConvertFrom(context, culture, RuntimeHelpers.GetObjectValue(value));
		}

		public override TypeConverter.StandardValuesCollection GetStandardValues(ITypeDescriptorContext context)
		{
			// The order here must match the 0/1 mapping in ConvertTo and ConvertFrom.
			string[] arrListStrings = { "Seriell", "TCP" };
			return new TypeConverter.StandardValuesCollection(arrListStrings);
		}
		#endregion

	}


	/// <summary>
	/// Maps the group addressing mode between the stored integer (0 = multicast, 1 = unicast) and
	/// the display text in the current language.
	/// </summary>
	public class KNXAdressierungConverter : TypeConverter
	{
		#region Constructors

		public KNXAdressierungConverter()
		{
		}
		#endregion


		#region TypeConverter override functions

		// Indicates whether this converter provides a list of standard values
		public override bool GetStandardValuesSupported(ITypeDescriptorContext context)
		{
			return true;
		}

		// Converts the given value object to the specified type, using the specified context and culture information.
		public override object ConvertTo(ITypeDescriptorContext context, CultureInfo culture, object value, System.Type destinationType)
		{
			if (object.ReferenceEquals(destinationType, typeof(string)))
			{
				if (value is int)
				{

					switch (Conversions.ToInteger(value))
					{
						case 0:
							return GlobalFile.Language.GetString("*frmChannels_Multicast");
						case 1:
							return GlobalFile.Language.GetString("*frmChannels_Unicast");
					}
				}
			}
			return base.ConvertTo(context, culture, RuntimeHelpers.GetObjectValue(value), destinationType);
		}

		// Determines if this converter can convert an object in the given source type to the native type of the converter.
		public override bool CanConvertFrom(ITypeDescriptorContext context, System.Type sourceType)
		{
			if (object.ReferenceEquals(sourceType, typeof(string)))
			{
				return true;
			}
			return base.CanConvertFrom(context, sourceType);
		}

		// Converts the given value to the native type of the converter.
		public override object ConvertFrom(ITypeDescriptorContext context, CultureInfo culture, object value)
		{
			if (value is string)
			{
				string a;
				a = Conversions.ToString(value);
				// The comparison is case-sensitive and uses the current language. A value saved as
				// text under another language matches neither entry and is returned unchanged.
				if (Operators.CompareString(a, GlobalFile.Language.GetString("*frmChannels_Multicast"), false) == 0)
				{
					return 0;
				}
				if (Operators.CompareString(a, GlobalFile.Language.GetString("*frmChannels_Unicast"), false) == 0)
				{
					return 1;
				}
				return value;
			}
			return base.ConvertFrom(context, culture, RuntimeHelpers.GetObjectValue(value));
		}
		public override TypeConverter.StandardValuesCollection GetStandardValues(ITypeDescriptorContext context)
		{
			// The list is built on every call so that it follows a change of language. The order
			// must stay multicast and then unicast to match 0 and 1.
			string[] arrListStrings = { GlobalFile.Language.GetString("*frmChannels_Multicast"), GlobalFile.Language.GetString("*frmChannels_Unicast") };
			return new TypeConverter.StandardValuesCollection(arrListStrings);
		}
		#endregion
	}
}
