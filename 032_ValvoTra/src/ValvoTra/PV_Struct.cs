namespace ValvoTra
{
	// Eine Prozessvariable der VDF (Gruppe x PV), wie sie die Laufzeit liest.
	public struct PV_Struct
	{
		public string GlobalName;
		public byte VariablenTyp;
		public byte Kopplung;
		public byte StationsNR;
		public short DatenBereich;
		public short Offset;
		public short Anzahl;
		public byte Modus;
		public byte Intervall;
		public short Vorgabe;
		public string sVorgabe;
		public bool GeändertFlag;
		public bool SchreibenFlag;
		public short Reserve;
		public short Wert;
		public byte PV;
		public byte GR;
		public string[] BitNamen;
		public byte MPI_NR;
		public byte FB;
	}
}
