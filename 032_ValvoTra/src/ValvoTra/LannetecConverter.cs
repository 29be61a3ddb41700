/*
 * Each class is a TypeConverter that maps a stored value (an int code, a bool, a float or a short
 * string code) to display text returned by GlobalFile.Language.GetString for a key, and most of
 * them also map that text back. ConvertTo produces the shown text and ConvertFrom turns entered or
 * picked text back into the stored value. Where GetStandardValuesSupported returns true,
 * GetStandardValues supplies the texts offered as choices. Round trips work only while ConvertFrom
 * compares against the same keys that ConvertTo and GetStandardValues use, so a new code has to be
 * added to all three methods together. No class keeps state, and every call fetches the texts
 * again.
 */
using System;
using System.ComponentModel;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

// Converter zur Wertedarstellung in Listen
namespace ValvoTra
{
	/// <summary>
	/// Shows a bool as one of two texts and reads those texts back as true or false.
	/// </summary>
	public class TasterStatuskontrolleConverter : TypeConverter
	{
		public TasterStatuskontrolleConverter()
		{
		}
		
		/// <summary>
		/// True makes the two texts from GetStandardValues available as choices.
		/// GetStandardValuesExclusive is not overridden, so its base answer of false still allows
		/// other text to be entered.
		/// </summary>
		public override bool GetStandardValuesSupported(ITypeDescriptorContext context)
		{
			return true;
		}
		
		/// <summary>
		/// Handles string and bool targets. A bool becomes its text and a string passes through
		/// unchanged.
		/// </summary>
		public override object ConvertTo(ITypeDescriptorContext context, System.Globalization.CultureInfo culture, object value, System.Type destinationType)
		{
			if (destinationType == typeof(string))
			{
				if (value is bool)
				{
					if (Conversions.ToBoolean(value))
					{
						return GlobalFile.Language.GetString("*TasterStatuskontrolle_aktiv");
					}
					else
					{
						return GlobalFile.Language.GetString("*TasterStatuskontrolle_inaktiv");
					}
				}
				else if (value is string)
				{
					return value;
				}
			}
			else if (destinationType == typeof(bool))
			{
				if (value is bool)
				{
					return value;
				}
				else if (value is string)
				{
					// The comparison ignores case, so any string that does not match becomes
					// false, whereas ConvertFrom returns unmatched text unchanged.
					if (string.Compare(Conversions.ToString(value), GlobalFile.Language.GetString(GlobalFile.Language.GetString("*TasterStatuskontrolle_aktiv")), true) == 0)
					{
						return true;
					}
					else
					{
						return false;
					}
				}
			}
			// Reached for an int or any other value that is neither bool nor string, and for
			// targets other than string and bool. For a string target the base converter gives
			// ToString; for other targets it throws NotSupportedException.
			return base.ConvertTo(context, culture, value, destinationType);
		}
		
		/// <summary>
		/// Reports bool as a target in addition to the base converter's targets, which matches the
		/// bool branch of ConvertTo.
		/// </summary>
		public override bool CanConvertTo(ITypeDescriptorContext context, System.Type destinationType)
		{
			if (destinationType == typeof(bool))
			{
				return true;
			}
			return base.CanConvertTo(context, destinationType);
		}
		
		public override bool CanConvertFrom(ITypeDescriptorContext context, System.Type sourceType)
		{
			if (sourceType == typeof(string))
			{
				return true;
			}
			return base.CanConvertFrom(context, sourceType);
		}
		
		/// <summary>
		/// Uses ordinal, case-sensitive matching, so text that differs only in case is returned
		/// unchanged as a string rather than as a bool.
		/// </summary>
		public override object ConvertFrom(ITypeDescriptorContext context, System.Globalization.CultureInfo culture, object value)
		{
			if (value is string)
			{
				string val = value.ToString();
				if (Operators.CompareString(val, GlobalFile.Language.GetString("*TasterStatuskontrolle_inaktiv"), false) == 0)
				{
					return false;
				}
				else if (Operators.CompareString(val, GlobalFile.Language.GetString("*TasterStatuskontrolle_aktiv"), false) == 0)
				{
					return true;
				}
				else
				{
					return value;
				}
			}
			return base.ConvertFrom(context, culture, value);
		}
		
		/// <summary>
		/// The choices are offered in this order, with the active text first.
		/// </summary>
		public override StandardValuesCollection GetStandardValues(ITypeDescriptorContext context)
		{
			string[] values = {GlobalFile.Language.GetString("*TasterStatuskontrolle_aktiv"), GlobalFile.Language.GetString("*TasterStatuskontrolle_inaktiv")};
			return new StandardValuesCollection(values);
		}
	}
	
	
	/// <summary>
	/// Maps the codes 0 to 11 to one text each. GetStandardValues lists the texts in the same
	/// order, so an entry's position in the list equals its code.
	/// </summary>
	public class MediaModusConverter : TypeConverter
	{
		public MediaModusConverter()
		{
		}
		
		public override bool GetStandardValuesSupported(ITypeDescriptorContext context)
		{
			return true;
		}
		
		/// <summary>
		/// Codes outside 0 to 11 leave the switch and reach the base converter, so 12, for example,
		/// is shown as the digits 12.
		/// </summary>
		public override object ConvertTo(ITypeDescriptorContext context, System.Globalization.CultureInfo culture, object value, System.Type destinationType)
		{
			if (destinationType == typeof(string))
			{
				if (value is int)
				{
					int wert = Conversions.ToInteger(value);
					switch (wert)
					{
						case 0:
							return GlobalFile.Language.GetString("*ModeVidCapture");
						
						case 1:
							return (GlobalFile.Language.GetString("*ModeSonyDX"));
						
						case 2:
							return (GlobalFile.Language.GetString("*ModeAdam6090"));
						
						case 3:
							return (GlobalFile.Language.GetString("*ModeMediaPlayback"));
							
						case 4:
							return (GlobalFile.Language.GetString("*ModeIndigo"));
							
						case 5:
							return (GlobalFile.Language.GetString("*ModeLot"));
							
						case 6:
							return (GlobalFile.Language.GetString("*ModeHoKawo"));
							
						case 7:
							return (GlobalFile.Language.GetString("*ModeText"));
							
						case 8:
							return (GlobalFile.Language.GetString("*ModePicture"));
							
						case 9:
							return (GlobalFile.Language.GetString("*ModeHTML"));
							
						case 10:
							return (GlobalFile.Language.GetString("*ModeApplication"));
							
						case 11:
							return (GlobalFile.Language.GetString("*ICImagingControl"));
					}
				}
			}
			
			return base.ConvertTo(context, culture, value, destinationType);
		}
		
		public override bool CanConvertFrom(ITypeDescriptorContext context, System.Type sourceType)
		{
			if (sourceType == typeof(string))
			{
				return true;
			}
			
			return base.CanConvertFrom(context, sourceType);
		}
		
		/// <summary>
		/// Tests the texts in code order and returns the first match, so if two keys ever return
		/// the same text the lower code wins. Unmatched text is returned as the string itself, not
		/// as an int.
		/// </summary>
		public override object ConvertFrom(ITypeDescriptorContext context, System.Globalization.CultureInfo culture, object value)
		{
			if (value is string)
			{
				string val = value.ToString();
				if (Operators.CompareString(val, GlobalFile.Language.GetString("*ModeVidCapture"), false) == 0)
				{
					return 0;
				}
				else if (Operators.CompareString(val, GlobalFile.Language.GetString("*ModeSonyDX"), false) == 0)
				{
					return 1;
				}
				else if (Operators.CompareString(val, GlobalFile.Language.GetString("*ModeAdam6090"), false) == 0)
				{
					return 2;
				}
				else if (Operators.CompareString(val, GlobalFile.Language.GetString("*ModeMediaPlayback"), false) == 0)
				{
					return 3;
				}
				else if (Operators.CompareString(val, GlobalFile.Language.GetString("*ModeIndigo"), false) == 0)
				{
					return 4;
				}
				else if (Operators.CompareString(val, GlobalFile.Language.GetString("*ModeLot"), false) == 0)
				{
					return 5;
				}
				else if (Operators.CompareString(val, GlobalFile.Language.GetString("*ModeHoKawo"), false) == 0)
				{
					return 6;
				}
				else if (Operators.CompareString(val, GlobalFile.Language.GetString("*ModeText"), false) == 0)
				{
					return 7;
				}
				else if (Operators.CompareString(val, GlobalFile.Language.GetString("*ModePicture"), false) == 0)
				{
					return 8;
				}
				else if (Operators.CompareString(val, GlobalFile.Language.GetString("*ModeHTML"), false) == 0)
				{
					return 9;
				}
				else if (Operators.CompareString(val, GlobalFile.Language.GetString("*ModeApplication"), false) == 0)
				{
					return 10;
				}
				else if (Operators.CompareString(val, GlobalFile.Language.GetString("*ICImagingControl"), false) == 0)
				{
					return 11;
				}
				else
				{
					return value;
				}
			}
			
			return base.ConvertFrom(context, culture, value);
		}
		
		public override StandardValuesCollection GetStandardValues(ITypeDescriptorContext context)
		{
			// Twelve texts, one for each code from 0 to 11, in code order.
			string[] values = {GlobalFile.Language.GetString("*ModeVidCapture"), GlobalFile.Language.GetString("*ModeSonyDX"), GlobalFile.Language.GetString("*ModeAdam6090"), GlobalFile.Language.GetString("*ModeMediaPlayback"), GlobalFile.Language.GetString("*ModeIndigo"), GlobalFile.Language.GetString("*ModeLot"), GlobalFile.Language.GetString("*ModeHoKawo"), GlobalFile.Language.GetString("*ModeText"), GlobalFile.Language.GetString("*ModePicture"), GlobalFile.Language.GetString("*ModeHTML"), GlobalFile.Language.GetString("*ModeApplication"), GlobalFile.Language.GetString("*ICImagingControl")};
			return new StandardValuesCollection(values);
		}
	}
	
	
	/// <summary>
	/// Stores a report parameter as a string beginning with M or L and shows one text for each.
	/// </summary>
	public class TextReportParameterConverter : TypeConverter
	{
		public TextReportParameterConverter()
		{
		}
		
		public override bool GetStandardValuesSupported(ITypeDescriptorContext context)
		{
			return true;
		}
		
		/// <summary>
		/// Only the first character decides, so a stored value of M followed by more characters
		/// shows the same text as M alone. A string starting with anything else, including an empty
		/// string, reaches the base converter and is shown as it is.
		/// </summary>
		public override object ConvertTo(ITypeDescriptorContext context, System.Globalization.CultureInfo culture, object value, System.Type destinationType)
		{
			if (destinationType == typeof(string))
			{
				if (value is string)
				{
					string param = Conversions.ToString(value);
					if (param.StartsWith("M"))
					{
						return GlobalFile.Language.GetString("*MeldeProtokoll");
					}
					else if (param.StartsWith("L"))
					{
						return GlobalFile.Language.GetString("*LogDatei");
					}
				}
			}
			
			return base.ConvertTo(context, culture, value, destinationType);
		}
		
		public override bool CanConvertFrom(ITypeDescriptorContext context, System.Type sourceType)
		{
			if (sourceType == typeof(string))
			{
				return true;
			}
			
			return base.CanConvertFrom(context, sourceType);
		}
		
		/// <summary>
		/// Returns only the single letter, so reading a text back yields M or L even where the
		/// stored value had more characters. Other text is returned unchanged.
		/// </summary>
		public override object ConvertFrom(ITypeDescriptorContext context, System.Globalization.CultureInfo culture, object value)
		{
			if (value is string)
			{
				string val = value.ToString();
				if (Operators.CompareString(val, GlobalFile.Language.GetString("*MeldeProtokoll"), false) == 0)
				{
					return "M";
				}
				else if (Operators.CompareString(val, GlobalFile.Language.GetString("*LogDatei"), false) == 0)
				{
					return "L";
				}
				else
				{
					return value;
				}
			}
			
			return base.ConvertFrom(context, culture, value);
		}
		
		public override StandardValuesCollection GetStandardValues(ITypeDescriptorContext context)
		{
			string[] values = {GlobalFile.Language.GetString("*MeldeProtokoll"), GlobalFile.Language.GetString("*LogDatei")};
			return new StandardValuesCollection(values);
		}
	}
	
	
	/// <summary>
	/// Shows 0 as the *Datum text and every other int as the *Dateiname text.
	/// </summary>
	public class DatenbankauswahlNachConverter : TypeConverter
	{
		public DatenbankauswahlNachConverter()
		{
		}
		
		public override bool GetStandardValuesSupported(ITypeDescriptorContext context)
		{
			return true;
		}
		
		public override object ConvertTo(ITypeDescriptorContext context, System.Globalization.CultureInfo culture, object value, System.Type destinationType)
		{
			if (destinationType == typeof(string))
			{
				if (value is int)
				{
					int wert = Conversions.ToInteger(value);
					// The default branch covers every int except 0, so 1 shows as the *Dateiname
					// text, and so does -1, the value ConvertFrom returns for unknown text.
					switch (wert)
					{
						case 0:
							return GlobalFile.Language.GetString("*Datum");
						default:
							return GlobalFile.Language.GetString("*Dateiname");
					}
				}
			}
			
			return base.ConvertTo(context, culture, value, destinationType);
		}
		
		public override bool CanConvertFrom(ITypeDescriptorContext context, System.Type sourceType)
		{
			if (sourceType == typeof(string))
			{
				return true;
			}
			
			return base.CanConvertFrom(context, sourceType);
		}
		
		/// <summary>
		/// Unknown text gives -1, not the input. Non-string values go to the base converter, which
		/// throws NotSupportedException for them.
		/// </summary>
		public override object ConvertFrom(ITypeDescriptorContext context, System.Globalization.CultureInfo culture, object value)
		{
			if (value is string)
			{
				string val = value.ToString();
				if (Operators.CompareString(val, GlobalFile.Language.GetString("*Datum"), false) == 0)
				{
					return 0;
				}
				else if (Operators.CompareString(val, GlobalFile.Language.GetString("*Dateiname"), false) == 0)
				{
					return 1;
				}
				else
				{
					return -1;
				}
			}
			
			return base.ConvertFrom(context, culture, value);
		}
		
		public override StandardValuesCollection GetStandardValues(ITypeDescriptorContext context)
		{
			string[] values = {GlobalFile.Language.GetString("*Datum"), GlobalFile.Language.GetString("*Dateiname")};
			return new StandardValuesCollection(values);
		}
	}
	
	
	/// <summary>
	/// Maps 0, 1 and 2 to the *Yes, *Nachfrage and *No texts, in the same order that
	/// GetStandardValues uses.
	/// </summary>
	public class RezeptÜberschreibenConverter : TypeConverter
	{
		public RezeptÜberschreibenConverter()
		{
		}
		
		public override bool GetStandardValuesSupported(ITypeDescriptorContext context)
		{
			return true;
		}
		
		/// <summary>
		/// An int other than 0, 1 or 2, such as the -1 that ConvertFrom returns, falls through to
		/// the base converter and is shown as its digits.
		/// </summary>
		public override object ConvertTo(ITypeDescriptorContext context, System.Globalization.CultureInfo culture, object value, System.Type destinationType)
		{
			if (destinationType == typeof(string))
			{
				if (value is int)
				{
					int wert = Conversions.ToInteger(value);
					switch (wert)
					{
						case 0:
							return GlobalFile.Language.GetString("*Yes");
						case 1:
							return GlobalFile.Language.GetString("*Nachfrage");
						case 2:
                    	    return GlobalFile.Language.GetString("*No");
                    	
					}
				}
			}
			
			return base.ConvertTo(context, culture, value, destinationType);
		}
		
		public override bool CanConvertFrom(ITypeDescriptorContext context, System.Type sourceType)
		{
			if (sourceType == typeof(string))
			{
				return true;
			}
			
			return base.CanConvertFrom(context, sourceType);
		}
		
		/// <summary>
		/// Unlike most converters here, a non-string input also yields -1 instead of reaching the
		/// base converter.
		/// </summary>
		public override object ConvertFrom(ITypeDescriptorContext context, System.Globalization.CultureInfo culture, object value)
		{
			if (value is string)
			{
				string val = value.ToString();
				if (Operators.CompareString(val, GlobalFile.Language.GetString("*Yes"), false) == 0)
				{
					return 0;
				}
				else if (Operators.CompareString(val, GlobalFile.Language.GetString("*Nachfrage"), false) == 0)
				{
					return 1;
				}
				else if (Operators.CompareString(val, GlobalFile.Language.GetString("*No"), false) == 0)
				{
					return 2;
				}
				else
				{
					return -1;
				}
			}
			return -1;
		}
		
		public override StandardValuesCollection GetStandardValues(ITypeDescriptorContext context)
		{
			string[] values = {GlobalFile.Language.GetString("*Yes"), GlobalFile.Language.GetString("*Nachfrage"), GlobalFile.Language.GetString("*No")};
			return new StandardValuesCollection(values);
		}
	}
	
	/// <summary>
	/// Formats a picture call that is stored as a string for display. It has no ConvertFrom
	/// override and offers no standard values.
	/// </summary>
	public class BildaufrufConverter : TypeConverter
	{
		public BildaufrufConverter()
		{
		}
		
		/// <summary>
		/// Returns null for a non-string value, for any target other than string, and for a string
		/// that matches none of the cases below.
		/// </summary>
		public override object ConvertTo(ITypeDescriptorContext context, System.Globalization.CultureInfo culture, object value, System.Type destinationType)
		{
			if (destinationType == typeof(string))
			{
				if (value is string)
				{
					// The codes -1, -2 and -3 are matched exactly and ordinally before the integer
					// test, which would otherwise accept them as well.
					if (Operators.CompareString(value.ToString(), "-1", false) == 0)
					{
						return GlobalFile.Language.GetString("*vorherigesBild");
					}
					else if (Operators.CompareString(value.ToString(), "-2", false) == 0)
					{
						return GlobalFile.Language.GetString("*pictureBackByNr");
					}
					else if (Operators.CompareString(value.ToString(), "-3", false) == 0)
					{
						return GlobalFile.Language.GetString("*pictureForwardByNr");
					}
					else if (value.ToString().ToLower().StartsWith("bib"))
					{
						// The prefix test ignores case. Text after the first three characters is
						// read with Conversion.Val and shown one higher: bib2 gives Val 2, plus 1,
						// which is the *BildInBild text followed by 3. With no leading digits Val
						// returns 0, so the number shown is 1.
						return GlobalFile.Language.GetString("*BildInBild") + " " + (Conversion.Val(value.ToString().Substring(3)) + 1).ToString();
					}
					else if (int.TryParse(value.ToString(), out _))
					{
						// Any other integer is shown one-based, so 0 becomes the *BildAbsolut text
						// followed by 1. A negative value such as -4 also passes this test and is
						// shown as -3.
						return GlobalFile.Language.GetString("*BildAbsolut") + " " + (Conversion.Val(value.ToString()) + 1).ToString();
					}
					
					return null;
				}
			}
			
			return null;
		}
	}
	
	/// <summary>
	/// Maps the three int codes 0, 64 and 128 to texts. Any other int, such as 192, is shown as its
	/// digits by the base converter.
	/// </summary>
	public class LinienDiagrammHintergrundConverter : TypeConverter
	{
		public LinienDiagrammHintergrundConverter()
		{
		}
		
		public override bool GetStandardValuesSupported(ITypeDescriptorContext context)
		{
			return true;
		}
		
		public override object ConvertTo(ITypeDescriptorContext context, System.Globalization.CultureInfo culture, object value, System.Type destinationType)
		{
			if (destinationType == typeof(string))
			{
				if (value is int)
				{
					int wert = Conversions.ToInteger(value);
					switch (wert)
					{
						case 0:
							return GlobalFile.Language.GetString("*frmPrint_chkFarbe");
						case 64:
							return GlobalFile.Language.GetString("*TransparenterHintergrund");
						case 128:
							return GlobalFile.Language.GetString("*AnzeigeSymbol");
					}
				}
			}
			
			return base.ConvertTo(context, culture, value, destinationType);
		}
		
		public override bool CanConvertFrom(ITypeDescriptorContext context, System.Type sourceType)
		{
			if (sourceType == typeof(string))
			{
				return true;
			}
			
			return base.CanConvertFrom(context, sourceType);
		}
		
		/// <summary>
		/// Text that matches none of the three keys, and any non-string value, goes to the base
		/// converter, which throws NotSupportedException. An unknown entry is therefore rejected
		/// here rather than returned.
		/// </summary>
		public override object ConvertFrom(ITypeDescriptorContext context, System.Globalization.CultureInfo culture, object value)
		{
			if (value is string)
			{
				string val = Conversions.ToString(value);
				if (Operators.CompareString(val, GlobalFile.Language.GetString("*frmPrint_chkFarbe"), false) == 0)
				{
					return 0;
				}
				else if (Operators.CompareString(val, GlobalFile.Language.GetString("*TransparenterHintergrund"), false) == 0)
				{
					return 64;
				}
				else if (Operators.CompareString(val, GlobalFile.Language.GetString("*AnzeigeSymbol"), false) == 0)
				{
					return 128;
				}
			}
			
			return base.ConvertFrom(context, culture, value);
		}
		
		public override StandardValuesCollection GetStandardValues(ITypeDescriptorContext context)
		{
			// The offered order is 128, 0, 64, which differs from the code order used in ConvertTo
			// and ConvertFrom, so a choice's position does not equal its code.
			string[] values = {GlobalFile.Language.GetString("*AnzeigeSymbol"), GlobalFile.Language.GetString("*frmPrint_chkFarbe"), GlobalFile.Language.GetString("*TransparenterHintergrund")};
			return new StandardValuesCollection(values);
		}
	}
	
	/// <summary>
	/// Displays a float through GlobalFile.convertFaktor and parses entered text back into a float.
	/// No standard values are offered.
	/// </summary>
	public class FaktorConverter : TypeConverter
	{
		public FaktorConverter()
		{
		}
		
		public override bool GetStandardValuesSupported(ITypeDescriptorContext context)
		{
			return false;
		}
		
		public override object ConvertTo(ITypeDescriptorContext context, System.Globalization.CultureInfo culture, object value, System.Type destinationType)
		{
			if (destinationType == typeof(string))
			{
				if (value is float)
				{
					// Only a boxed float takes this path. A double or other type bypasses
					// convertFaktor and is shown by the base converter.
					return GlobalFile.convertFaktor(Conversions.ToSingle(value));
				}
			}
			
			return base.ConvertTo(context, culture, value, destinationType);
		}
		
		public override bool CanConvertFrom(ITypeDescriptorContext context, System.Type sourceType)
		{
			if (sourceType == typeof(string))
			{
				return true;
			}
			
			return base.CanConvertFrom(context, sourceType);
		}
		
		/// <summary>
		/// Accepts comma or dot as the decimal separator by turning every comma into a dot before
		/// parsing with en-US number rules. For example, 1,5 becomes 1.5, and ,5 becomes .5 and
		/// then 0.5.
		/// </summary>
		public override object ConvertFrom(ITypeDescriptorContext context, System.Globalization.CultureInfo culture, object value)
		{
			
			// Any non-null value is accepted, not only strings, and is first turned into text with
			// ToString. A null value is returned as null.
			if (value != null)
			{
				string val = value.ToString().Replace(",", ".").Trim();
				if (val.StartsWith("."))
					val = "0" + val;
				
				// If parsing fails, the exception is recorded and cleared through ProjectData and
				// the original value is returned instead of a float. For example, 1.000,5 becomes
				// 1.000.5, which does not parse.
				try
				{
					return float.Parse(val, System.Globalization.CultureInfo.GetCultureInfo("en-US").NumberFormat);
				}
				catch (Exception e)
				{
					ProjectData.SetProjectError(e);
					Exception ex = e;
					ProjectData.ClearProjectError();
				}
			}
			return value;
		}
	}
	
	/// <summary>
	/// Maps 0, 1 and 2 to the *Linienbreite_normal, *Linienbreite_mittel and *Linienbreite_breit
	/// texts and back. Without a GetStandardValuesSupported override the base answer of false
	/// applies, so no choice list is offered.
	/// </summary>
	public class LinienBreiteConverter : TypeConverter
	{
		public LinienBreiteConverter()
		{
		}
		
		public override object ConvertTo(ITypeDescriptorContext context, System.Globalization.CultureInfo culture, object value, System.Type destinationType)
		{
			if (destinationType == typeof(string))
			{
				if (value is int)
				{
					int wert = Conversions.ToInteger(value);
					switch (wert)
					{
						case 0:
							return GlobalFile.Language.GetString("*Linienbreite_normal");
						case 1:
							return (GlobalFile.Language.GetString("*Linienbreite_mittel"));
						case 2:
							return (GlobalFile.Language.GetString("*Linienbreite_breit"));
					}
				}
			}
			
			return base.ConvertTo(context, culture, value, destinationType);
		}
		
		public override bool CanConvertFrom(ITypeDescriptorContext context, System.Type sourceType)
		{
			if (sourceType == typeof(string))
			{
				return true;
			}
			
			return base.CanConvertFrom(context, sourceType);
		}
		
		/// <summary>
		/// Unknown text and non-string input both yield -1, which ConvertTo then shows as the
		/// digits -1 through the base converter.
		/// </summary>
		public override object ConvertFrom(ITypeDescriptorContext context, System.Globalization.CultureInfo culture, object value)
		{
			if (value is string)
			{
				string val = value.ToString();
				if (Operators.CompareString(val, GlobalFile.Language.GetString("*Linienbreite_normal"), false) == 0)
				{
					return 0;
				}
				else if (Operators.CompareString(val, GlobalFile.Language.GetString("*Linienbreite_mittel"), false) == 0)
				{
					return 1;
				}
				else if (Operators.CompareString(val, GlobalFile.Language.GetString("*Linienbreite_breit"), false) == 0)
				{
					return 2;
				}
				else
				{
					return -1;
				}
			}
			return -1;
		}
	}
	
	/// <summary>
	/// Maps 0 to 3 to the four *Linientyp texts and back, with no choice list. Each call fetches
	/// the language object once and reuses it for every lookup.
	/// </summary>
	public class LinienTypConverter : TypeConverter
	{
		public LinienTypConverter()
		{
		}
		
		public override object ConvertTo(ITypeDescriptorContext context, System.Globalization.CultureInfo culture, object value, System.Type destinationType)
		{
			if (destinationType == typeof(string))
			{
				if (value is int)
				{
					int wert = Conversions.ToInteger(value);
					var language = GlobalFile.Language;
					switch (wert)
					{
						case 0:
							return language.GetString("*Linientyp_durchgezogen");
						case 1:
							return language.GetString("*Linientyp_großeLinien");
						case 2:
							return language.GetString("*Linientyp_KleineLinien");
						case 3:
							return language.GetString("*Linientyp_gemischt");
					}
				}
			}
			
			return base.ConvertTo(context, culture, value, destinationType);
		}
		
		public override bool CanConvertFrom(ITypeDescriptorContext context, System.Type sourceType)
		{
			if (sourceType == typeof(string))
			{
				return true;
			}
			
			return base.CanConvertFrom(context, sourceType);
		}
		
		/// <summary>
		/// Returns null both for unknown text and for any non-string value, so callers get no int
		/// in those cases.
		/// </summary>
		public override object ConvertFrom(ITypeDescriptorContext context, System.Globalization.CultureInfo culture, object value)
		{
			if (value is string)
			{
				string val = value.ToString();
				var language = GlobalFile.Language;
				if (Operators.CompareString(val, language.GetString("*Linientyp_durchgezogen"), false) == 0)
				{
					return 0;
				}
				else if (Operators.CompareString(val, language.GetString("*Linientyp_großeLinien"), false) == 0)
				{
					return 1;
				}
				else if (Operators.CompareString(val, language.GetString("*Linientyp_KleineLinien"), false) == 0)
				{
					return 2;
				}
				else if (Operators.CompareString(val, language.GetString("*Linientyp_gemischt"), false) == 0)
				{
					return 3;
				}
			}
			return null;
		}
	}
	
	
	/// <summary>
	/// Builds display text from a slash-separated report call string. It has no ConvertFrom
	/// override.
	/// </summary>
	public class DBReportAufrufConverter : TypeConverter
	{
		public DBReportAufrufConverter()
		{
		}
		
		public override object ConvertTo(ITypeDescriptorContext context, System.Globalization.CultureInfo culture, object value, System.Type destinationType)
		{
			try
			{
				if (destinationType == typeof(string))
				{
					if (value is string)
					{
						string val = value.ToString();
						// The number of parts after splitting on / decides the form. With four
						// parts, the number after = in index 1 and the letter after = in index 3
						// are used. With three parts, index 2 is taken whole as the letter. For
						// example, a/Seg=7/b/Typ=T gives the segment text with : replaced by =,
						// then 7, a comma and the *frmDBReportAufruf_rdbTabelle text.
						string[] split = val.Split(new char[] {'/'});
						
						// Form 1
						if (split.Length == 4)
						{
							// SegNr.
							string segNr = split[1].Substring(split[1].IndexOf("=") + 1);
							
							// Typ
							string type = split[3].Substring(split[3].IndexOf("=") + 1);
							// If a part has no =, IndexOf gives -1, so Substring(0) keeps the
							// whole part.
							switch (type)
							{
								case "D":
									return GlobalFile.Language.GetString("*frmDBReportAufruf_grpSegment").Replace(":", "=") + segNr + ", " + GlobalFile.Language.GetString("*frmDBReportAufruf_rdbDiagramm");
								case "T":
									return GlobalFile.Language.GetString("*frmDBReportAufruf_grpSegment").Replace(":", "=") + segNr + ", " + GlobalFile.Language.GetString("*frmDBReportAufruf_rdbTabelle");
							}
							
							// Form 2
						}
						else if (split.Length == 3)
						{
							// SegNr.
							string segNr = split[1].Substring(split[1].IndexOf("=") + 1);
							
							// Typ
							string type = split[2];
							switch (type)
							{
								case "D":
									return GlobalFile.Language.GetString("*frmDBReportAufruf_grpSegment").Replace(":", "=") + segNr + ", " + GlobalFile.Language.GetString("*frmDBReportAufruf_rdbDiagramm");
								case "T":
									return GlobalFile.Language.GetString("*frmDBReportAufruf_grpSegment").Replace(":", "=") + segNr + ", " + GlobalFile.Language.GetString("*frmDBReportAufruf_rdbTabelle");
							}
							
						}
						else
						{
							// Any part count other than three or four returns the string
							// unchanged. This includes a value with no slash at all, which splits
							// into a single part.
							return value.ToString();
						}
					}
				}
			}
			catch (Exception e)
			{
				ProjectData.SetProjectError(e);
				Exception ex = e;
				ProjectData.ClearProjectError();
			}
			
			// Reached when the type letter is neither "D" nor "T", when the value is not a string
			// or the target is not string, and after any exception; a null value shows as empty
			// text.
			return value == null ? string.Empty : value.ToString();
		}
		
	}
	
	/// <summary>
	/// Derives from StringConverter and changes only how the stored word ohne is shown.
	/// </summary>
	public class ShortCutConverter : StringConverter
	{
		public ShortCutConverter()
		{
		}
		
		/// <summary>
		/// Returning false for every source type means that text cannot be converted back into a
		/// value through this converter.
		/// </summary>
		public override bool CanConvertFrom(ITypeDescriptorContext context, System.Type sourceType)
		{
			return false;
		}
		
		/// <summary>
		/// ohne is matched ignoring case and replaced by the *None text, and other strings are
		/// returned unchanged. The string branch does not check destinationType, so a string value
		/// returns text for any target. Non-strings go to the base converter.
		/// </summary>
		public override object ConvertTo(ITypeDescriptorContext context, System.Globalization.CultureInfo culture, object value, System.Type destinationType)
		{
			if (value is string)
			{
				string str = Conversions.ToString(value);
				if (string.Compare(str, "ohne", true) == 0)
				{
					return GlobalFile.Language.GetString("*None");
				}
				else
				{
					return value;
				}
			}
			return base.ConvertTo(context, culture, value, destinationType);
		}
		
	}
	
}
