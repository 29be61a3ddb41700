/*
 * Orders structFB values ascending by NR, treating a null argument as default(structFB) instead of
 * failing the cast.
 */
using System.Collections;
using System.Windows.Forms;

namespace ValvoTra
{
	public class FB_Sortierer : IComparer
	{
		public int Compare(object a, object b)
		{
			
			structFB FBa = a == null ? default(structFB) : (structFB)a;
			structFB FBb = b == null ? default(structFB) : (structFB)b;
			if (FBa.NR > FBb.NR) {
				return 1;
			} else if (FBa.NR < FBb.NR) {
				return -1;
			} else {
				return 0;
			}
		}
	}
}
