namespace ValvoTra
{
    /// <summary>
    /// Liest aus einem Wort der Felddaten, ob sein nieder- oder höherwertiges Byte gesetzt ist.
    /// </summary>
    internal static class ByteFlags
    {
        public static bool LowByte(this short wert)
        {
            return (wert & 0xFF) != 0;
        }

        public static bool HighByte(this short wert)
        {
            return ((wert >> 8) & 0xFF) != 0;
        }

        public static bool LowByte(this byte wert)
        {
            return wert != 0;
        }

        // Ein Byte hat kein höherwertiges Byte.
        public static bool HighByte(this byte wert)
        {
            return false;
        }
    }
}
