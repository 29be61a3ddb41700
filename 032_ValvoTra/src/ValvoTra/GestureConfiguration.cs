namespace ValvoTra
{
	public enum GestureAction
	{
		PictureChange = 0,
		SetBit = 1
	}

	// Eine Geste eines Bildes: Bildwechsel oder Bit setzen (wie Gesture der Laufzeit).
	public class Gesture
	{
		public GestureAction Action { get; set; }
		public int Picture { get; set; }
		public PVADR PVAdr { get; set; }
		public bool Active { get; set; }
	}

	// Gesteneinstellung eines Bildes (wie GestureConfiguration der Laufzeit).
	public class GestureConfiguration
	{
		private readonly int _picNr;

		public GestureConfiguration(int picNr)
		{
			_picNr = picNr;
		}

		// Kopie für den Dialog, damit Abbrechen das Projekt nicht ändert.
		public GestureConfiguration(GestureConfiguration quelle)
		{
			_picNr = quelle.PicNr;
			PanLeftGesture = Kopie(quelle.PanLeftGesture);
			PanRightGesture = Kopie(quelle.PanRightGesture);
			PanTopGesture = Kopie(quelle.PanTopGesture);
			PanBottomGesture = Kopie(quelle.PanBottomGesture);
			ZoomGesture = Kopie(quelle.ZoomGesture);
			RotateGesture = Kopie(quelle.RotateGesture);
		}

		private static Gesture Kopie(Gesture g)
		{
			return g == null ? null : new Gesture { Action = g.Action, Picture = g.Picture, PVAdr = g.PVAdr, Active = g.Active };
		}

		public int PicNr
		{
			get { return _picNr; }
		}

		public Gesture PanLeftGesture { get; set; }
		public Gesture PanRightGesture { get; set; }
		public Gesture PanTopGesture { get; set; }
		public Gesture PanBottomGesture { get; set; }
		public Gesture ZoomGesture { get; set; }
		public Gesture RotateGesture { get; set; }
	}
}
