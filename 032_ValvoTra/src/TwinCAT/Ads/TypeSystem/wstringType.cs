/*
 * Fixed-length WSTRING data type that sets its own id, category, bit size, .NET type and name
 * instead of reading a type entry, then registers itself.
 */
using System;


using TwinCAT.Ads;
using TwinCAT.Ads.Internal;
using TwinCAT.TypeSystem;
using TwinCAT.TypeSystem.Generic;


namespace TwinCAT.Ads.TypeSystem
{
	public class WStringType : DataType, IStringType
	{
		protected int length;

		internal WStringType(int length, ITypeBinder resolver)
            :base(resolver)
		{
            this.cat = AdsDatatypeId.ADST_WSTRING;
            category = DataTypeCategory.String;
			// Two bytes per character, plus one extra character: WSTRING(80) gives (80 + 1) * 2 *
			// 8 = 1296 bits.
			bitSize = (length + 1) * 2 * 8;
			dotnetType = typeof(string);

			name = string.Format("WSTRING({0})", length);
			this.length = length;

			Register();
		}

		public int Length
		{
			get { return this.length; }
		}

		public override string ToString()
		{
			string.Format(
				"{0} (Size: {1}, Length: {2}, CAT: {3})", 
				this.Namespace, this.Size, this.Length, this.Category);
			return Name;
		}
	}
}
