namespace ValvoTra
{
    /// <summary>
    /// Schlüssel eines Textes der Textlisten: Textnummer und Sprache (1-basiert). MaxTextNr ist die
    /// größte bisher vergebene Textnummer.
    /// </summary>
    public class TextKey
    {
        public static int MaxTextNr;
        public int TextNr;
        public int LangNr;

        public TextKey(int textNr, int langNr)
        {
            TextNr = textNr;
            LangNr = langNr;
            if (textNr > MaxTextNr)
                MaxTextNr = textNr;
        }

        public override bool Equals(object obj)
        {
            return obj is TextKey k && k.TextNr == TextNr && k.LangNr == LangNr;
        }

        public override int GetHashCode()
        {
            return (TextNr << 8) ^ LangNr;
        }
    }
}
