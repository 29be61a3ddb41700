using System;
using System.Collections;

namespace ValvoTra
{
	// Ein globaler Name oder Bitname der VDF für den Ausdruck der Namensliste.
	public struct NamelistvdfStruct
	{
		public string Name;
		public NamelistVDFAdresse VDF;
	}

	public struct NamelistVDFAdresse
	{
		public int Gruppe;
		public int PV;
		public int Offset;
		public int anzahl;
	}

	public enum VDFCompareType
	{
		Name
	}

	// Sortiert die Namensliste nach dem Namen.
	public class VDFComparer : IComparer
	{
		private readonly VDFCompareType m_Typ;

		public VDFComparer(VDFCompareType typ)
		{
			m_Typ = typ;
		}

		public int Compare(object x, object y)
		{
			return string.Compare(((NamelistvdfStruct)x).Name, ((NamelistvdfStruct)y).Name, StringComparison.CurrentCultureIgnoreCase);
		}
	}

	// Alte und neue Nummer eines Funktionsbausteins beim Umnummerieren.
	public struct FB_LIST_Change
	{
		public int Nr1;
		public int NR2;
	}
}
