using System.Collections;
using System.Collections.Generic;

namespace ValvoTra
{
    /// <summary>
    /// Orders fields top to bottom, then left to right. Fields at the same position return 0.
    /// </summary>
    public class cFieldPositionComparerHorizontal : System.Collections.Generic.IComparer<Feld>
    {
        public cFieldPositionComparerHorizontal()
        {
        }
        public int Compare(Feld feld1, Feld feld2)
        {
            if (feld1.Top < feld2.Top)
                return -1;
            else if (feld1.Top == feld2.Top)
            {
                if (feld1.Left < feld2.Left)
                    return -1;
                else if (feld1.Left == feld2.Left)
                    return 0;
                else
                    return 1;
            }
            else
            {
                return 1;
            }
        }
    }

    /// <summary>
    /// Orders fields left to right, then top to bottom. Fields at the same position return 0.
    /// </summary>
    public class cFieldPositionComparerVertikal : System.Collections.Generic.IComparer<Feld>
    {
        public cFieldPositionComparerVertikal()
        {
        }
        public int Compare(Feld feld1, Feld feld2)
        {
            if (feld1.Left < feld2.Left)
                return -1;
            else if (feld1.Left == feld2.Left)
            {
                if (feld1.Top < feld2.Top)
                    return -1;
                else if (feld1.Top == feld2.Top)
                    return 0;
                else
                    return 1;
            }
            else
            {
                return 1;
            }
        }
    }
}
