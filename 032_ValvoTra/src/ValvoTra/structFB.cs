/*
 * Holds one function block as plain fields. The project tree reads only NR and Name, building the
 * node text "NR Name" and the tag "FB" plus NR.
 */
namespace ValvoTra
{
	// Beschreibung eines Funktionsbausteins (wie structFB der Laufzeit, ModFB).
	public struct structFB
	{
		/// <summary>
		/// NR is also what VonAussen_Mark_entry_FB searches for.
		/// </summary>
		public int NR;
		public string Name;
		public bool Enabled;
		public bool Deaktiviert;
		public string Typ;
		public string Filename;
		public string Kategorie;
		public int OldNR;
		public int Trigger_MUST;
		public int Trigger;
		public string Trigger_Bedingung;
		public int Timeout;
		/// <summary>
		/// The arrays are references, so a copy of the struct shares them, and changing an element
		/// through a copy changes the original too.
		/// </summary>
		public PV_Struct[] In_Parameter;
		public PV_Struct[] Out_Parameter;
		public int In_ParameterLength;
		public int Out_ParameterLength;
		public string Description;
		public string Description_Private;
		public string Vendor;
		public string Copyright;
		public string Version;
		public string DateCreated;
		public int IsLicenced;
		public string[] In_Parameter_Type;
		public string[] Out_Parameter_Type;
		public int[] In_Parameter_Optional;
		public int[] Out_Parameter_Optional;
		public string[] In_Parameter_Description;
		public string[] Out_Parameter_Description;
	}
}
