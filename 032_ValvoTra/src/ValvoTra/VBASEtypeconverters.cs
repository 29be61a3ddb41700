/*
 * Converts enum, number and text property values to and from the strings a property grid shows and
 * edits. Each enum converter turns a member into localized text through
 * GlobalFile.Language.GetString, parses that text back by comparing it with the same lookups, and
 * falls back to a fixed member when nothing matches. GetStandardValues supplies the dropdown
 * entries in display order. DBReportSegmentConverter limits a byte to at most 16.
 * DBReportSkalaConverter builds its list from the object selected in GlobalFile.frmProperties0 and
 * the project's field lists. The two StringConverter subclasses trim text and cut it to a maximum
 * length.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System.Data.SqlClient;


namespace ValvoTra
{
	/// <summary>
	/// Both directions use the same lookup keys, so text made by ConvertTo parses back to the same
	/// member in ConvertFrom as long as the lookup returns the same text between the two calls.
	/// </summary>
	public class DBReportViewConverter : TypeConverter
	{

	public DBReportViewConverter()
	{
	}

	/// <summary>
	/// Returning true makes the grid offer the GetStandardValues dropdown.
	/// GetStandardValuesExclusive is not overridden, so it keeps the base result of false and typed
	/// free text still reaches ConvertFrom.
	/// </summary>
	public override bool GetStandardValuesSupported(ITypeDescriptorContext context)
	{
		return true;
	}

	public override object ConvertTo(ITypeDescriptorContext context, System.Globalization.CultureInfo culture, object value, Type destinationType)
	{
		if (destinationType == typeof(string) & value is DBReportView)
		{
			switch ((DBReportView)value)
			{
				case DBReportView.Table:
					return GlobalFile.Language.GetString("*DBReportView_Table");
				case DBReportView.Diagram:
					return GlobalFile.Language.GetString("*DBReportView_Diagram");
				// Any value other than Table, such as an integer cast to the enum with no named
				// member, is shown with the Diagram text.
				default:
					return GlobalFile.Language.GetString("*DBReportView_Diagram");
			}
		}

		// Destinations other than string, and values that are not a DBReportView, are passed to
		// the base class.
		return base.ConvertTo(context, culture, value, destinationType);
	}

	public override bool CanConvertFrom(ITypeDescriptorContext context, Type sourceType)
	{
		if (sourceType == typeof(string))
		{
			return true;
		}
		return base.CanConvertFrom(context, sourceType);
	}

	public override object ConvertFrom(ITypeDescriptorContext context, System.Globalization.CultureInfo culture, object value)
	{
		if ((value is string))
		{
			string sBlindmoduss = Conversions.ToString(value);
			// The guarded cases are tested from top to bottom, so if both keys returned identical
			// text, Diagram would win. Unmatched text, including an empty string, maps to Diagram,
			// so string input never fails here.
			switch (sBlindmoduss) {
				case var @case when @case == GlobalFile.Language.GetString("*DBReportView_Diagram"):
					return DBReportView.Diagram;
				case var case1 when case1 == GlobalFile.Language.GetString("*DBReportView_Table"):
					return DBReportView.Table;
				default:
					return DBReportView.Diagram;
			}

		}
		// Non-string input, including null, goes to the base TypeConverter, which reports the
		// conversion as unsupported.
		return base.ConvertFrom(context, culture, value);
	}

	/// <summary>
	/// The array order is the dropdown order, with Diagram listed first.
	/// </summary>
	public override TypeConverter.StandardValuesCollection GetStandardValues(ITypeDescriptorContext context)
	{
		return new TypeConverter.StandardValuesCollection(new[] {
		GlobalFile.Language.GetString("*DBReportView_Diagram"),
		GlobalFile.Language.GetString("*DBReportView_Table")
		});
	}
}




	/// <summary>
	/// Uses the same pattern for the nine DBProviderMode members. AcceptChanges is shown under the
	/// Update key and NewRecord under the Insert key, so the key names do not follow the member
	/// names.
	/// </summary>
	public class DBDataProviderModeConverter : TypeConverter
	{

	public DBDataProviderModeConverter()
	{
	}

	public override bool GetStandardValuesSupported(ITypeDescriptorContext context)
	{
		return true;
	}

	public override object ConvertTo(ITypeDescriptorContext context, System.Globalization.CultureInfo culture, object value, Type destinationType)
	{
		if (destinationType == typeof(string) & value is DBProviderMode)
		{
			switch ((DBProviderMode)value)
			{
				case DBProviderMode.Query:
					return GlobalFile.Language.GetString("*DBProviderMode_Query");
				case DBProviderMode.AcceptChanges:
					return GlobalFile.Language.GetString("*DBProviderMode_Update");
				case DBProviderMode.NewRecord:
					return GlobalFile.Language.GetString("*DBProviderMode_Insert");
				case DBProviderMode.NextRecord:
					return GlobalFile.Language.GetString("*DBProviderMode_NextRecord");
				case DBProviderMode.PreviousRecord:
					return GlobalFile.Language.GetString("*DBProviderMode_PreviousRecord");
				case DBProviderMode.FirstRecord:
					return GlobalFile.Language.GetString("*DBProviderMode_FirstRecord");
				case DBProviderMode.LastRecord:
					return GlobalFile.Language.GetString("*DBProviderMode_LastRecord");
				case DBProviderMode.DeleteRecord:
					return GlobalFile.Language.GetString("*DBProviderMode_DeleteRecord");
				case DBProviderMode.DiscardChanges:
					return GlobalFile.Language.GetString("*DBProviderMode_DiscardChanges");


				// Unnamed enum values are displayed with the Query text.
				default:
					return GlobalFile.Language.GetString("*DBProviderMode_Query");
			}
		}

		return base.ConvertTo(context, culture, value, destinationType);
	}

	public override bool CanConvertFrom(ITypeDescriptorContext context, Type sourceType)
	{
		if (sourceType == typeof(string))
		{
			return true;
		}
		return base.CanConvertFrom(context, sourceType);
	}

	public override object ConvertFrom(ITypeDescriptorContext context, System.Globalization.CultureInfo culture, object value)
	{
		if ((value is string))
		{
			string sBlindmoduss = Conversions.ToString(value);
			// For example, text equal to the Insert lookup returns NewRecord, and text matching no
			// key returns Query.
			switch (sBlindmoduss) {
				case var @case when @case == GlobalFile.Language.GetString("*DBProviderMode_Query"):
					return DBProviderMode.Query;
				case var case1 when case1 == GlobalFile.Language.GetString("*DBProviderMode_Update"):
					return DBProviderMode.AcceptChanges;
				case var case2 when case2 == GlobalFile.Language.GetString("*DBProviderMode_Insert"):
					return DBProviderMode.NewRecord;
				case var case3 when case3 == GlobalFile.Language.GetString("*DBProviderMode_NextRecord"):
					return DBProviderMode.NextRecord;
				case var case4 when case4 == GlobalFile.Language.GetString("*DBProviderMode_PreviousRecord"):
					return DBProviderMode.PreviousRecord;
				case var case5 when case5 == GlobalFile.Language.GetString("*DBProviderMode_FirstRecord"):
					return DBProviderMode.FirstRecord;
				case var case6 when case6 == GlobalFile.Language.GetString("*DBProviderMode_LastRecord"):
					return DBProviderMode.LastRecord;
				case var case7 when case7 == GlobalFile.Language.GetString("*DBProviderMode_DeleteRecord"):
					return DBProviderMode.DeleteRecord;
				case var case8 when case8 == GlobalFile.Language.GetString("*DBProviderMode_DiscardChanges"):
					return DBProviderMode.DiscardChanges;

				default:
					return DBProviderMode.Query;
			}

		}
		return base.ConvertFrom(context, culture, value);
	}

	public override TypeConverter.StandardValuesCollection GetStandardValues(ITypeDescriptorContext context)
	{
		// The dropdown lists the modes in the same order as the parse cases in ConvertFrom.
		return new TypeConverter.StandardValuesCollection(new[] {
		GlobalFile.Language.GetString("*DBProviderMode_Query"),
		GlobalFile.Language.GetString("*DBProviderMode_Update"),
		GlobalFile.Language.GetString("*DBProviderMode_Insert"),
		GlobalFile.Language.GetString("*DBProviderMode_NextRecord"),
		GlobalFile.Language.GetString("*DBProviderMode_PreviousRecord"),
		GlobalFile.Language.GetString("*DBProviderMode_FirstRecord"),
		GlobalFile.Language.GetString("*DBProviderMode_LastRecord"),
		GlobalFile.Language.GetString("*DBProviderMode_DeleteRecord"),
		GlobalFile.Language.GetString("*DBProviderMode_DiscardChanges")
	});
	}
}



	/// <summary>
	/// Converts the three GWModus members. Unmatched values fall back to Indicate in both
	/// directions.
	/// </summary>
	public class GWModusConverter : TypeConverter
	{

	public GWModusConverter()
	{
	}

	public override bool GetStandardValuesSupported(ITypeDescriptorContext context)
	{
		return true;
	}

	public override object ConvertTo(ITypeDescriptorContext context, System.Globalization.CultureInfo culture, object value, Type destinationType)
	{
		if (destinationType == typeof(string) & value is GWModus)
		{
			switch ((GWModus)value)
			{
				case GWModus.Indicate:
					return GlobalFile.Language.GetString("*GWModus_Indicate");
				case GWModus.Fill:
					return GlobalFile.Language.GetString("*GWModus_Fill");
				case GWModus.Gradient:
					return  GlobalFile.Language.GetString("*GWModus_Gradient");

				default:
					// Unnamed GWModus values are shown as Indicate.
					return GlobalFile.Language.GetString("*GWModus_Indicate");
			}
		}

		return base.ConvertTo(context, culture, value, destinationType);
	}

	public override bool CanConvertFrom(ITypeDescriptorContext context, Type sourceType)
	{
		if (sourceType == typeof(string))
		{
			return true;
		}
		return base.CanConvertFrom(context, sourceType);
	}

	public override object ConvertFrom(ITypeDescriptorContext context, System.Globalization.CultureInfo culture, object value)
	{
		if ((value is string))
		{
			string sBlindmoduss = Conversions.ToString(value);
			switch (sBlindmoduss) {
				case var @case when @case == GlobalFile.Language.GetString("*GWModus_Indicate"):
					return GWModus.Indicate;
				case var case1 when case1 == GlobalFile.Language.GetString("*GWModus_Fill"):
					return GWModus.Fill;
				case var case2 when case2 == GlobalFile.Language.GetString("*GWModus_Gradient"):
					return GWModus.Gradient;

				default:
					// Unrecognized text becomes Indicate, which matches the ConvertTo fallback.
					return GWModus.Indicate;
			}

		}
		return base.ConvertFrom(context, culture, value);
	}

	public override TypeConverter.StandardValuesCollection GetStandardValues(ITypeDescriptorContext context)
	{
		return new TypeConverter.StandardValuesCollection(new[] {
		GlobalFile.Language.GetString("*GWModus_Indicate"),
		GlobalFile.Language.GetString("*GWModus_Fill"),
		GlobalFile.Language.GetString("*GWModus_Gradient")
	});
	}
}


	/// <summary>
	/// Converts LinienDiagramOrientation using the DBReportOrientation_* keys that
	/// DBReportOrientationConverter also uses, so the same direction shows the same text in both
	/// converters.
	/// </summary>
	public class LiniendiagrammOrientationConverter : TypeConverter
	{

	public LiniendiagrammOrientationConverter()
	{
	}

	public override bool GetStandardValuesSupported(ITypeDescriptorContext context)
	{
		return true;
	}

	public override object ConvertTo(ITypeDescriptorContext context, System.Globalization.CultureInfo culture, object value, Type destinationType)
	{
		if (destinationType == typeof(string) & value is LinienDiagramOrientation)
		{
			switch ((LinienDiagramOrientation)value)
			{
				case LinienDiagramOrientation.Horizontal_RightToLeft:
					return GlobalFile.Language.GetString("*DBReportOrientation_RightToLeft");
				case LinienDiagramOrientation.Horizontal_LeftToRight:
					return GlobalFile.Language.GetString("*DBReportOrientation_LeftToRight");
				case LinienDiagramOrientation.Vertical_BottomUp:
					return GlobalFile.Language.GetString("*DBReportOrientation_BottomToTop");
				case LinienDiagramOrientation.Vertical_TopDown:
					return GlobalFile.Language.GetString("*DBReportOrientation_TopToBottom");

				default:
					// Unnamed values display as left to right.
					return GlobalFile.Language.GetString("*DBReportOrientation_LeftToRight");
			}
		}

		return base.ConvertTo(context, culture, value, destinationType);
	}

	public override bool CanConvertFrom(ITypeDescriptorContext context, Type sourceType)
	{
		if (sourceType == typeof(string))
		{
			return true;
		}
		return base.CanConvertFrom(context, sourceType);
	}

	public override object ConvertFrom(ITypeDescriptorContext context, System.Globalization.CultureInfo culture, object value)
	{
		if ((value is string))
		{
			string sBlindmoduss = Conversions.ToString(value);
			switch (sBlindmoduss) {
				case var @case when @case == GlobalFile.Language.GetString("*DBReportOrientation_LeftToRight"):
					return LinienDiagramOrientation.Horizontal_LeftToRight;
				case var case1 when case1 == GlobalFile.Language.GetString("*DBReportOrientation_RightToLeft"):
					return LinienDiagramOrientation.Horizontal_RightToLeft;
				case var case2 when case2 == GlobalFile.Language.GetString("*DBReportOrientation_TopToBottom"):
					return LinienDiagramOrientation.Vertical_TopDown;
				case var case3 when case3 == GlobalFile.Language.GetString("*DBReportOrientation_BottomToTop"):
					return LinienDiagramOrientation.Vertical_BottomUp;

				default:
					// Unmatched text parses to Horizontal_LeftToRight.
					return LinienDiagramOrientation.Horizontal_LeftToRight;
			}

		}
		return base.ConvertFrom(context, culture, value);
	}

	public override TypeConverter.StandardValuesCollection GetStandardValues(ITypeDescriptorContext context)
	{
		// This list starts with RightToLeft, unlike the DiagramOrientation list, which starts with
		// LeftToRight.
		return new TypeConverter.StandardValuesCollection(new[] {
		GlobalFile.Language.GetString("*DBReportOrientation_RightToLeft"),
		GlobalFile.Language.GetString("*DBReportOrientation_LeftToRight"),
		GlobalFile.Language.GetString("*DBReportOrientation_TopToBottom"),
		GlobalFile.Language.GetString("*DBReportOrientation_BottomToTop")
	});
	}
}




	/// <summary>
	/// Converts DiagramOrientation with the same keys, fallback and parse order as the line-diagram
	/// converter, but lists the dropdown entries in a different order.
	/// </summary>
	public class DBReportOrientationConverter : TypeConverter
	{

	public DBReportOrientationConverter()
	{
	}

	public override bool GetStandardValuesSupported(ITypeDescriptorContext context)
	{
		return true;
	}

	public override object ConvertTo(ITypeDescriptorContext context, System.Globalization.CultureInfo culture, object value, Type destinationType)
	{
		if (destinationType == typeof(string) & value is DiagramOrientation)
		{
			switch ((DiagramOrientation)value)
			{
				case DiagramOrientation.Horizontal_LeftToRight:
					return GlobalFile.Language.GetString("*DBReportOrientation_LeftToRight");
				case DiagramOrientation.Horizontal_RightToLeft:
					return GlobalFile.Language.GetString("*DBReportOrientation_RightToLeft");
				case DiagramOrientation.Vertical_TopDown:
					return GlobalFile.Language.GetString("*DBReportOrientation_TopToBottom");
				case DiagramOrientation.Vertical_BottomUp:
					return GlobalFile.Language.GetString("*DBReportOrientation_BottomToTop");

				default:
					return GlobalFile.Language.GetString("*DBReportOrientation_LeftToRight");
			}
		}

		return base.ConvertTo(context, culture, value, destinationType);
	}

	public override bool CanConvertFrom(ITypeDescriptorContext context, Type sourceType)
	{
		if (sourceType == typeof(string))
		{
			return true;
		}
		return base.CanConvertFrom(context, sourceType);
	}

	public override object ConvertFrom(ITypeDescriptorContext context, System.Globalization.CultureInfo culture, object value)
	{
		if ((value is string))
		{
			string sBlindmoduss = Conversions.ToString(value);
			switch (sBlindmoduss) {
				case var @case when @case == GlobalFile.Language.GetString("*DBReportOrientation_LeftToRight"):
					return DiagramOrientation.Horizontal_LeftToRight;
				case var case1 when case1 == GlobalFile.Language.GetString("*DBReportOrientation_RightToLeft"):
					return DiagramOrientation.Horizontal_RightToLeft;
				case var case2 when case2 == GlobalFile.Language.GetString("*DBReportOrientation_TopToBottom"):
					return DiagramOrientation.Vertical_TopDown;
				case var case3 when case3 == GlobalFile.Language.GetString("*DBReportOrientation_BottomToTop"):
					return DiagramOrientation.Vertical_BottomUp;

				default:
					return DiagramOrientation.Horizontal_LeftToRight;
			}

		}
		return base.ConvertFrom(context, culture, value);
	}

	public override TypeConverter.StandardValuesCollection GetStandardValues(ITypeDescriptorContext context)
	{
		return new TypeConverter.StandardValuesCollection(new[] {
		GlobalFile.Language.GetString("*DBReportOrientation_LeftToRight"),
		GlobalFile.Language.GetString("*DBReportOrientation_RightToLeft"),
		GlobalFile.Language.GetString("*DBReportOrientation_TopToBottom"),
		GlobalFile.Language.GetString("*DBReportOrientation_BottomToTop")
	});
	}
}


    /// <summary>
    /// Edits a byte segment count. The dropdown offers 1 to 16, and parsed text is capped at 16.
    /// </summary>
    public class DBReportSegmentConverter : TypeConverter
	{

	public DBReportSegmentConverter()
	{
	}

	public override bool GetStandardValuesSupported(ITypeDescriptorContext context)
	{
		return true;
	}

	public override object ConvertTo(ITypeDescriptorContext context, System.Globalization.CultureInfo culture, object value, Type destinationType)
	{
		// A byte becomes its decimal text. For example, 7 becomes "7".
		if (destinationType == typeof(string) & value is byte)
		{
			return value.ToString();
		}

		return base.ConvertTo(context, culture, value, destinationType);
	}

	public override bool CanConvertFrom(ITypeDescriptorContext context, Type sourceType)
	{
		if (sourceType == typeof(string))
		{
			return true;
		}
		return base.CanConvertFrom(context, sourceType);
	}

	public override object ConvertFrom(ITypeDescriptorContext context, System.Globalization.CultureInfo culture, object value)
	{
		if ((value is string))
		{
			byte nValue;
			// When TryParse fails, it sets nValue to 0, so "abc", "" and an overflowing "300" all
			// yield 0. Because 0 is not above 16, it is returned unchanged.
			byte.TryParse((string)value,out nValue);
			// Parsed values from 17 to 255 are capped. For example, "20" becomes 16.
			if (nValue > 16) {nValue = 16;}
			// The result is returned as a boxed byte, matching the type of the values in the
			// standard list.
			return nValue;
		}
		return base.ConvertFrom(context, culture, value);
	}

	public override TypeConverter.StandardValuesCollection GetStandardValues(ITypeDescriptorContext context)
	{
		// The dropdown items are bytes, and the grid shows them through ConvertTo as plain digits.
		return new TypeConverter.StandardValuesCollection(new byte[] {
		1,2,3,4,5,6,7,8,9,10,11,12,13,14,15,16
		});
	}
}


	/// <summary>
	/// Edits an int field number, where -1 means none. The number is shown as "number - name" when
	/// a matching scale field with a name is found.
	/// </summary>
	public class DBReportSkalaConverter : TypeConverter
	{

	public DBReportSkalaConverter()
	{
	}

	public override bool GetStandardValuesSupported(ITypeDescriptorContext context)
	{
		return true;
	}

	public override object ConvertTo(ITypeDescriptorContext context, System.Globalization.CultureInfo culture, object value, Type destinationType)
	{

		// This stays empty and is returned when the value is not an int or string, or when the
		// destination is not string. The base class is never called.
		string sBlindmoduss = string.Empty;

		if (destinationType == typeof(string) & value is int)
		{
			int iFeldNr = (int)value;
			// The value -1 is shown as the localized none text.
			if (iFeldNr == -1)
			{
				sBlindmoduss = GlobalFile.Language.GetString("*SkalaNone");
			}
			else
			{

				// The list is rebuilt on each conversion, so the displayed text depends on what is
				// selected in the properties form at that moment. This class's GetStandardValues
				// always returns a new list that starts with the none entry.
				TypeConverter.StandardValuesCollection L = GetStandardValues(context);
				if (L != null)
				{
					if (L.Count > 0)
					{ 
						string sFeldNr = iFeldNr.ToString();
						int iLoop = 0;
						int loopTo = (L.Count - 1);
						for (iLoop = 0; iLoop <= loopTo; iLoop++)
						{
							if (L[iLoop] != null)
							{
								object str = L[iLoop].ToString();
								// An entry matches when it is the number alone or the number
								// followed by " - "; the first hit in list order wins.
								if (str.ToString() == sFeldNr || str.ToString().StartsWith(sFeldNr + " - "))
								{
									sBlindmoduss = str.ToString();
									break;
								}
							}
						}
						// With no matching entry, the bare number is shown. For example, 12 with
						// no "12" or "12 - ..." entry shows "12". The prefix test cannot confuse 3
						// with "13 - x", because StartsWith compares from the first character.
						if (sBlindmoduss == string.Empty) { sBlindmoduss = sFeldNr; }
						sFeldNr = null;
					}
				}
			}
		}
		else if (destinationType == typeof(string) & value is string)
		{
			// String values are passed through unchanged.
			return value;
		}
		return sBlindmoduss;

	}

	/// <summary>
	/// Only string is accepted as a target, and the base class is not consulted.
	/// </summary>
	public override bool CanConvertTo(ITypeDescriptorContext context, Type destinationType)
	{
		if (destinationType == typeof(string))
		{
			return true;
		}
		return false;
	}

	/// <summary>
	/// Only string is accepted as a source, which keeps parsing inside this class's ConvertFrom.
	/// </summary>
	public override bool CanConvertFrom(ITypeDescriptorContext context, Type sourceType)
	{
		if (sourceType == typeof(string))
		{
			return true;
		}

		return false;
	}

	public override object ConvertFrom(ITypeDescriptorContext context, System.Globalization.CultureInfo culture, object value)
	{
		if ((value is string))
		{
			string sBlindmoduss = (string)value;

			// Text with a dash is split at its first dash, and only the part before it is parsed.
			// For example, "12 - Level" yields "12 ", which int.TryParse accepts despite the
			// trailing space, giving 12. The text "-1" splits into an empty first part, fails to
			// parse and ends at the final return of -1.
			if (sBlindmoduss != null && sBlindmoduss.Contains("-"))
			{
				string[] Args = sBlindmoduss.Split(new[] { '-' }, 2);
				int nNumber;
				if (int.TryParse(Args[0], out nNumber))
				{
					return nNumber;
				}

			}
			else
			{

				// Text without a dash must be a plain integer, such as "7" giving 7. Any other
				// text, such as the none entry when it has no dash, falls through to -1.
				if (sBlindmoduss != null)
				{
					int nNumber;
					if (int.TryParse(sBlindmoduss,out nNumber))
					{
						return nNumber;
					}
				}
				else
				{
					if (string.Compare(sBlindmoduss, GlobalFile.Language.GetString("*SkalaNone")) == 0)
					{
						return -1;
					}
				}
			}
		}
		// Everything that could not be parsed, and every non-string input, becomes -1, the none
		// value.
		return -1;

	}

	 /// <summary>
	 /// The list always begins with the none text. Which scale fields follow depends on the BildNr
	 /// of the field selected in the properties grid.
	 /// </summary>
	 public override TypeConverter.StandardValuesCollection GetStandardValues(ITypeDescriptorContext context)
	{
		List<string> StaticList = new List<string>();
		StaticList.Add(GlobalFile.Language.GetString("*SkalaNone"));
		int iSkalaNr = -1;

		//Get Skala-Number
		try
		{
			// Every step of the chain is null-checked. Only the first selected object is read, and
			// only when it is a cPropertyDescriptorWrapper whose unwrapped object is cast to
			// CWObjParameter.Feld.
			if (GlobalFile.frmProperties0 != null && GlobalFile.frmProperties0.PropertyGrid != null)
			{
				if (GlobalFile.frmProperties0.PropertyGrid.SelectedObjects != null)
				{
					if (GlobalFile.frmProperties0.PropertyGrid.SelectedObjects.Length > 0)
					{
						if (GlobalFile.frmProperties0.PropertyGrid.SelectedObjects[0] != null)
						{
							if (GlobalFile.frmProperties0.PropertyGrid.SelectedObjects[0] is ValvoTra.CustomPropertyGrid.cPropertyDescriptorWrapper)
							{
								CWObjParameter.Feld fProp = (CWObjParameter.Feld)((ValvoTra.CustomPropertyGrid.cPropertyDescriptorWrapper)GlobalFile.frmProperties0.PropertyGrid.SelectedObjects[0]).Unwrap;
								iSkalaNr = fProp.BildNr;
								fProp = null;
							}
						}
					}
				}
			}
		}
		catch (Exception e)
		{
			// Any exception during the lookup, such as an unwrapped object that is not a Feld, is
			// recorded and then cleared. This leaves iSkalaNr at -1 and sends the method to the
			// container branch.
			Microsoft.VisualBasic.CompilerServices.ProjectData.SetProjectError(e);
			Microsoft.VisualBasic.CompilerServices.ProjectData.ClearProjectError();
		}
		// The shared project list is sorted in place on every call, including calls from
		// ConvertTo. This makes the entries appear in cFieldPropertiesComparer order.
		GlobalFile.glbProject.fieldProperties.Sort(new cFieldPropertiesComparer());
		// A positive picture number collects every Skala field whose BildNr equals it.
		if (iSkalaNr > 0)
		{
			//Only field from one picture

			int iLoop = 0;
			int loopTo = (GlobalFile.glbProject.fieldProperties.Count - 1);
			for (iLoop = 0; iLoop <= loopTo; iLoop++)
			{
				if (GlobalFile.glbProject.fieldProperties[iLoop] != null && (GlobalFile.glbProject.fieldProperties[iLoop]) is CWObjParameter.Skala)
				{
					CWObjParameter.Skala pSkala = (CWObjParameter.Skala)GlobalFile.glbProject.fieldProperties[iLoop];
					if (pSkala.BildNr == iSkalaNr)
					{
						int FeldNummerIndex = pSkala.FeldNummer;
						// Each entry is the field number, with " - " and the trimmed name added
						// when the name is not blank. For example, number 5 with name " Temp "
						// gives "5 - Temp", and a blank name gives "5". ConvertTo and ConvertFrom
						// both depend on this format.
						string sAdd = FeldNummerIndex.ToString();
						if (pSkala.FeldName != null && pSkala.FeldName != string.Empty)
						{
							string sFeldname = pSkala.FeldName.Trim();
							if (sFeldname != string.Empty)
							{
								sAdd = sAdd + " - " + sFeldname;
							}
							sFeldname = null;
						}
						StaticList.Add(sAdd);
						sAdd = null;
					}
					pSkala = null;
				}
			}
		}
		else if (iSkalaNr <= 0)
		{
			//Fields from container
			int iContainerNr = Math.Abs(iSkalaNr);
			// A zero or negative picture number is treated as a container number by its absolute
			// value. For example, -3 selects container 3, and the default -1, used when nothing is
			// selected or the lookup failed, selects container 1.
			if (GlobalFile.glbProject.loadedContainers != null)
			{
				if (GlobalFile.glbProject.loadedContainers.Count > 0)
				{
					int iLoop = 0;
					int loopTo1 = (GlobalFile.glbProject.loadedContainers.Count - 1);
					for (iLoop = 0; iLoop <= loopTo1; iLoop++)
					{
						// Only the first container with a matching number is used, because the
						// loop breaks after it. Its fields keep their FieldList order and are not
						// sorted.
						ContainerData c = GlobalFile.glbProject.loadedContainers[iLoop];
						if (c != null && c.ContainerNr == iContainerNr)
						{
							if (c.FieldList != null)
							{
								if (c.FieldList.Count > 0)
								{
									int iLoop2 = 0;
									int loopTo2 = (c.FieldList.Count - 1);
									for (iLoop2 = 0; iLoop2 <= loopTo2; iLoop2++)
									{
										// Disposed and null field entries are skipped, as is
										// anything that is not a Skala.
										if (c.FieldList[iLoop2] != null && !c.FieldList[iLoop2].IsDisposed && (c.FieldList[iLoop2]) is CWObjParameter.Skala)
										{
											CWObjParameter.Skala pSkala = (CWObjParameter.Skala)(c.FieldList[iLoop2]);
											int FeldNummerIndex = pSkala.FeldNummer;
											string sAdd = FeldNummerIndex.ToString();
											if (pSkala.FeldName != null && pSkala.FeldName != string.Empty)
											{
												string sFeldname = pSkala.FeldName.Trim();
												if (sFeldname != string.Empty)
												{
													sAdd = sAdd + " - " + sFeldname;
												}
												sFeldname = null;
											}
											StaticList.Add(sAdd);
											sAdd = null;
											pSkala = null;
										}
									}
								}
							}
							break;
						}
						c = null;
					}

				}
			}

		}


		// The list may hold only the none entry when no picture or container matched.
		return new TypeConverter.StandardValuesCollection(StaticList);
	}
}






	/// <summary>
	/// Trims link text and cuts it to 60 characters, showing a message box whenever text is cut.
	/// </summary>
	public class AufrufLinkConverter : StringConverter
	{

	public AufrufLinkConverter()
	{
	}

	public override object ConvertFrom(ITypeDescriptorContext context, System.Globalization.CultureInfo culture, object value)
	{
		if (!(value == null))
		{
			if ((value is string))
			{
				String stringValue = ((string)value).Trim();
				int iMaxLength = 60;
				// The length check uses the trimmed text, but when the text fits, the original
				// untrimmed value is returned. For example, 70 characters after trimming shows
				// "Max 60 !!!" and keeps the first 60.
				if (stringValue.Length > iMaxLength)
				{
					Microsoft.VisualBasic.Interaction.MsgBox("Max " + iMaxLength.ToString() + " !!!", MsgBoxStyle.OkOnly);
					return stringValue.Substring(0, iMaxLength);
				}
				else
				{
					return value;
				}
			}
		}
		// Null and non-string input go to StringConverter.
		return base.ConvertFrom(context, culture, value);
	}


}


	/// <summary>
	/// Works like AufrufLinkConverter, but with a 150-character limit and no message box.
	/// </summary>
	public class MediaAdresseConverter : StringConverter
	{

	public MediaAdresseConverter()
	{
	}

	public override object ConvertFrom(ITypeDescriptorContext context, System.Globalization.CultureInfo culture, object value)
	{
		if (!(value == null))
		{
			if ((value is string))
			{
				String stringValue = ((string)value).Trim();
				int iMaxLength = 150;
				// Text longer than 150 characters after trimming is cut to its first 150
				// characters without notice. Shorter text is returned untrimmed.
				if (stringValue.Length > iMaxLength)
				{
					return stringValue.Substring(0, iMaxLength);
				}
				else
				{
					return value;
				}
			}
		}
		return base.ConvertFrom(context, culture, value);
	}


}
}
