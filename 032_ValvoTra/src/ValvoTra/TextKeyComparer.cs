/*
 * Sorts TextKey values by TextNr ascending and, when TextNr is equal, by LangNr ascending; the
 * result is 0 only when both numbers match.
 */
using System.Collections.Generic;

namespace ValvoTra
{
    public class TextKeyComparer : IComparer<TextKey>
    {
        #region IComparer<TextKey> Members

        public int Compare(TextKey x, TextKey y)
        {
            //TextNummer: Eindeutiger Schlüssel pro Text
            if (x.TextNr < y.TextNr)
                return -1;
            else if (x.TextNr == y.TextNr)
            {
                // For example, TextNr 5 with LangNr 2 sorts after TextNr 5 with LangNr 1.
                if (x.LangNr < y.LangNr)
                    return -1;
                else if (x.LangNr == y.LangNr)
                    return 0;
                else
                    return 1;
            }
            else
                return 1;
        }

        #endregion

    }
}
