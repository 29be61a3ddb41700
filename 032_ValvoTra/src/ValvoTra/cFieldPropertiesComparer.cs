/*
 * Sorts Feld objects by BildNr first and then by FeldNummer, both ascending, and returns 0 only
 * when both numbers match.
 */
using System.Collections.Generic;

namespace ValvoTra
{
    public class cFieldPropertiesComparer : IComparer<Feld>
    {
        #region IComparer<Feld> Members

        public int Compare(Feld feld1, Feld feld2)
        {
            //feldNummer: Eindeutiger Schlüssel pro Bild
            if (feld1.BildNr < feld2.BildNr)
                return -1;
            else if (feld1.BildNr == feld2.BildNr)
            {
                // Reached only when BildNr is equal, so BildNr 1 with FeldNummer 9 still sorts
                // before BildNr 2 with FeldNummer 1.
                if (feld1.FeldNummer < feld2.FeldNummer)
                    return -1;
                else if (feld1.FeldNummer == feld2.FeldNummer)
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
