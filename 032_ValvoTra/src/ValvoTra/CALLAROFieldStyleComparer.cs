/*
 * Orders CALLAROFieldStyle objects by Name with the Visual Basic runtime's binary, case-sensitive
 * string comparison, giving -1, 0 or 1. If either argument is null the result is -1, even when
 * both are null.
 */
using System.Collections.Generic;
using Microsoft.VisualBasic.CompilerServices;

namespace ValvoTra
{
    public class CALLAROFieldStyleComparer : IComparer<CALLAROFieldStyle>
    {
        #region IComparer<CALLAROFieldStyle> Members
        public int Compare(CALLAROFieldStyle x, CALLAROFieldStyle y)
        {
            if ((x != null) && (y != null))
            {
                if (Operators.CompareString(x.Name, y.Name, false) < 0)
                    return -1;
                else
                    return Operators.CompareString(x.Name, y.Name, false);
            }
            else
                return -1;
        }

        #endregion

    }
}
