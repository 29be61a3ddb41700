using TwinCAT.Ads.Internal;
using TwinCAT.TypeSystem;

namespace TwinCAT.Ads.TypeSystem
{
	/// <summary>
	/// Instance of a pointer type. Its only possible sub-symbol is the pointed-to target.
	/// </summary>
	internal class PointerInstance : Symbol, IPointerInstance
	{
		/// <summary>
		/// Initializes a new instance of the <see cref="PointerInstance"/> class.
		/// </summary>
		/// <param name="entry">The symbol loader entry.</param>
		/// <param name="type">The instance type.</param>
		/// <param name="resolver">The resol.</param>
		/// <param name="symbolLoader">The symbolLoader.</param>
		internal PointerInstance(AdsSymbolEntry entry, PointerType type, ITypeBinder resolver, ISymbolValueLoader symbolLoader)
			: base(entry, type, resolver, symbolLoader)
		{
			category = DataTypeCategory.Pointer;
		}

		/// <summary>
		/// Initializes a new instance of the <see cref="PointerInstance"/> class.
		/// </summary>
		/// <param name="currentIndex">The current index.</param>
		/// <param name="parent">The parent.</param>
		internal PointerInstance(int[] currentIndex, ArrayInstance parent)
			: base(currentIndex, parent)
		{
			category = DataTypeCategory.Pointer;
		}

		/// <summary>
		/// Initializes a new instance of the <see cref="PointerInstance"/> class.
		/// </summary>
		/// <param name="member">The member.</param>
		/// <param name="parent">The parent.</param>
		internal PointerInstance(Member member, StructInstance parent)
			: base(member, parent)
		{
			category = DataTypeCategory.Pointer;
		}

		/// <summary>
		/// Virtual symbol constructor
		/// </summary>
		internal PointerInstance(
			long indexGroup,
			long indexOffset,
			Symbol parent,
			PointerType type,
			string instanceName)
			: base(indexGroup,
				indexOffset,
				parent,
				(DataType)type,
				instanceName,
				parent.DataTypeResolver,
				parent.ValueLoader)
		{
			category = DataTypeCategory.Pointer;
		}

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
				// The base runs first and must leave subSymbols non-null for the Add below.
				base.createSubSymbols();
				Symbol newSubSymbol = (Symbol)this.loader.Factory.CreateReference((IReferenceType)this.DataType, this);
				// A null result is skipped, which leaves the pointer with an empty sub-symbol
				// collection.
				if (newSubSymbol != null)
					subSymbols.Add(newSubSymbol);
			}
		}

		/// <summary>
		/// Gets the reference.
		/// </summary>
		public ISymbol Reference
		{
			get
			{
				// As in ReferenceInstance.Reference, an empty collection is mapped to null.
				if (SubSymbols.Count > 0)
					return SubSymbols[0];
				return null;
			}
		}
		#endregion
	}
}
