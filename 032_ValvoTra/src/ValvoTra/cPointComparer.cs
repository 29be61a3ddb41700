/*
 * Sorts points row by row: the smaller Y comes first and X only breaks ties, so (5, 1) precedes
 * (0, 2), and equal points give 0. In System.Drawing screen coordinates this means top to bottom,
 * then left to right.
 */
using System.Collections.Generic;

namespace ValvoTra
{
    public class CPointComparer : IComparer<System.Drawing.Point>
    {
        #region IComparer<Point> Members

        public int Compare(System.Drawing.Point x, System.Drawing.Point y)
        {
            if (x.Y > y.Y)
                return 1;
            else if (x.Y < y.Y)
                return -1;
            else if (x.Y == y.Y)
            {
                if (x.X > y.X)
                    return 1;
                else if (x.X < y.X)
                    return -1;
            }
            return 0;
        }

        #endregion

    }
}
