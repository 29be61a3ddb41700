namespace ValvoTra
{
	// Ein Client der Whitelist mit seinen Rechten je Dienst (wie claClient der Laufzeit). Jeder
	// Dienst hält die Rechte als Zeichenkette, ein Zeichen je Recht.
	public class claClient
	{
		public string AliasName { get; set; }
		public string Address { get; set; }
		public bool Active { get; set; }
		public string WebServer { get; set; }
		public string CalrozoServer { get; set; }
		public string IsoServer { get; set; }
		public string ModBusTcpServer { get; set; }
		public string SnmpServer { get; set; }
		public string BACNETServer { get; set; }
		public string CALLAROServer { get; set; }
	}
}
