/*
 * Fixed-length STRING data type that sets its own id, category, bit size, .NET type and name
 * instead of reading them from a type entry, then registers itself.
 */
using System;


using TwinCAT.Ads;
using TwinCAT.Ads.Internal;
using TwinCAT.TypeSystem;
using TwinCAT.TypeSystem.Generic;


namespace TwinCAT.Ads.TypeSystem
{
	public class StringType : DataType, IStringType
	{
		protected int length;

		internal StringType(int length, ITypeBinder resolver)
            :base(resolver)
		{
			
            this.cat = AdsDatatypeId.ADST_STRING;
            category = DataTypeCategory.String;
			// One byte more than the length is counted, so STRING(80) gives (80 + 1) * 8 = 648
			// bits.
			bitSize = (length + 1) * 8;
			dotnetType = typeof(string);

			name = string.Format("STRING({0})", length);
			this.length = length;

			// Register runs last, after the name and size fields are already set.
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
