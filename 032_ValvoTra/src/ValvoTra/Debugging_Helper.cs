using System;
using System.Diagnostics;
using System.Reflection;

namespace ValvoTra
{
    static class Debugging_Helper
    {
        /// <summary>
        /// Gets a MethodBase instance for the method that called the currently
        /// running method.
        /// </summary>
        /// <param name="index">Index should be at least 0 and specify how many
        /// calls lie between the method for which to get the calling method and
        /// the current method. 0 yields a direct call.</param>
        /// <returns>MethodBase with which you can do things like requesting the
        /// name of the method or its declaring type.</returns>
        public static MethodBase GetCallingMethod(int index = 0)
        {
            StackTrace st = new StackTrace();
            
            // The check comes after the trace is built, so frame numbering is unaffected.
            if (index < 0)
                throw new ArgumentException(
                        "Index must not be a negative number.",
                        "index");
            // Frame 0 is this method and frame 1 is its direct caller, so the wanted frame is 2 +
            // index. Example: index 0 reads frame 2, the caller's caller. Checked arithmetic
            // throws on int overflow instead of wrapping to a small index.
            if (st.GetFrames().Length <= checked(2 + index))
                throw new Exception(
                        "There aren't that much method calls.");
            return st.GetFrame(checked(2 + index)).GetMethod();
        }
    }
}
