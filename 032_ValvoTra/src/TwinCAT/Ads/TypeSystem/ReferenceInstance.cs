using System;
using TwinCAT.Ads.Internal;
using TwinCAT.TypeSystem;

namespace TwinCAT.Ads.TypeSystem
{
	/// <summary>
	/// Represents a reference data type instance
	/// </summary>
	internal class ReferenceInstance : Symbol, IReferenceInstance
	{
		#region construction/destruction
		/// <summary>
		/// Initializes a new instance of the <see cref="ReferenceInstance"/> class.
		/// </summary>
		/// <param name="entry">The symbol loader entry.</param>
		/// <param name="type">The instance type.</param>
		/// <param name="resolver">The resol.</param>
		/// <param name="symbolLoader">The symbolLoader.</param>
		internal ReferenceInstance(AdsSymbolEntry entry, ReferenceType type, ITypeBinder resolver, ISymbolValueLoader symbolLoader)
			: base(entry, type, resolver, symbolLoader)
		{
			category = DataTypeCategory.Reference;
		}

		/// <summary>
		/// Initializes a new instance of the <see cref="ReferenceInstance"/> class.
		/// </summary>
		/// <param name="member">The instance member.</param>
		/// <param name="parent">The parent instance.</param>
		internal ReferenceInstance(Member member, StructInstance parent)
			: base(member, parent)
		{
			category = DataTypeCategory.Reference;
		}

		/// <summary>
		/// Initializes a new instance of the <see cref="ReferenceInstance"/> class.
		/// </summary>
		/// <param name="currentIndex">The current index.</param>
		/// <param name="parent">The parent.</param>
		internal ReferenceInstance(int[] currentIndex, ArrayInstance parent)
			: base(currentIndex, parent)
		{
			category = DataTypeCategory.Reference;
		}

		/// <summary>
		/// Geminit Constructor
		/// </summary>
		internal ReferenceInstance(
			Int64 indexGroup,
			Int64 indexOffset,
			Symbol parent,
			ReferenceType type,
			string instanceName)
			: base(indexGroup,
				indexOffset,
				parent,
				type,
				instanceName,
				parent.DataTypeResolver,
				parent.ValueLoader)
		{
			category = DataTypeCategory.Reference;
		}
		#endregion construction/destruction

		#region properties
		public override bool IsPrimitiveType
		{
			get
			{
				// Defers to the base rule, unlike struct and array, which force the answer.
				return base.IsPrimitiveType;
			}
		}

		/// <summary>
		/// Creates the sub symbols.
		/// </summary>
		protected override void createSubSymbols()
		{
			if (subSymbols == null)
			{
				// The base runs first. The Add below relies on subSymbols being non-null
				// afterwards.
				base.createSubSymbols();
				ISymbol newSubSymbol = null;
				// The referenced target becomes the only sub-symbol, with this reference as its
				// parent.
				newSubSymbol = this.loader.Factory.CreateReference((IReferenceType)this.DataType, this);
				subSymbols.Add(newSubSymbol);
			}
		}

		/// <summary>
		/// The referenced data type in case of a reference of pointer
		/// </summary>
		public ISymbol Reference
		{
			get
			{
				// Only a collection with exactly one entry yields a target. An empty or larger
				// collection gives null instead.
				ReadOnlySymbolCollection subSymbSort = this.SubSymbols;
				if (subSymbSort != null && subSymbSort.Count == 1)
				{
					return subSymbSort[0];
				}
				return null;
			}
		}
		#endregion
	}//class
}//namespace
