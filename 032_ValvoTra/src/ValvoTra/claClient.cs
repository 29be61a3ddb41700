namespace ValvoTra
{
	// Ein Client der Whitelist mit seinen Rechten je Dienst (wie claClient der Laufzeit). Jeder
	// Dienst hält die Rechte als Zeichenkette, ein Zeichen (N, R, W) je VDF-Gruppe; ein neuer Client hat keine.
	public class claClient
	{
		public string AliasName { get; set; } = string.Empty;
		public string Address { get; set; } = string.Empty;
		public bool Active { get; set; }
		public string WebServer { get; set; } = new string('N', 256);
		public string CalrozoServer { get; set; } = new string('N', 256);
		public string IsoServer { get; set; } = new string('N', 256);
		public string ModBusTcpServer { get; set; } = new string('N', 256);
		public string SnmpServer { get; set; } = new string('N', 256);
		public string BACNETServer { get; set; } = new string('N', 256);
		public string CALLAROServer { get; set; } = new string('N', 256);
	}
}
