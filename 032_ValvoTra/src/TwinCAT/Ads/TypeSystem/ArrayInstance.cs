using System;
using TwinCAT.Ads.Internal;
using TwinCAT.TypeSystem;

namespace TwinCAT.Ads.TypeSystem
{
	/// <summary>
	/// Represents an instance of an array symbol
	/// </summary>
	internal class ArrayInstance : Symbol, IArrayInstance
	{
		#region construction/destruction
		/// <summary>
		/// Initializes a new instance of the <see cref="ArrayInstance"/> class.
		/// </summary>
		/// <param name="entry">The symbol loader entry.</param>
		/// <param name="type">The instance type.</param>
		/// <param name="resolver">The resol.</param>
		/// <param name="loader">The loader.</param>
		internal ArrayInstance(AdsSymbolEntry entry, ArrayType type, ITypeBinder resolver, ISymbolValueLoader loader)
			: base(entry, type, resolver, loader)
		{
			category = DataTypeCategory.Array;
		}

		/// <summary>
		/// Initializes a new instance of the <see cref="ArrayInstance"/> class.
		/// </summary>
		/// <param name="member">The instance member.</param>
		/// <param name="parent">The parent instance.</param>
		internal ArrayInstance(Member member, StructInstance parent)
			: base(member, parent)
		{
			category = DataTypeCategory.Array;
		}

		/// <summary>
		/// Initializes a new instance of the <see cref="ArrayInstance"/> class.
		/// </summary>
		/// <param name="currentIndex">Index of the current array subelement.</param>
		/// <param name="parent">The parent.</param>
		internal ArrayInstance(int[] currentIndex, ArrayInstance parent)
			: base(currentIndex, parent)
		{
			category = DataTypeCategory.Array;
		}

		/// <summary>
		/// Geminit Constructor
		/// </summary>
		internal ArrayInstance(
			Int64 indexGroup,
			Int64 indexOffset,
			Symbol parent,
			ArrayType type,
			string instanceName)
			: base(indexGroup,
				indexOffset,
				parent,
				type,
				instanceName,
				parent.DataTypeResolver,
				parent.ValueLoader)
		{
			category = DataTypeCategory.Array;
		}

		/// <summary>
		/// Creates the sub symbols.
		/// </summary>
		protected override void createSubSymbols()
		{
			ArrayType type = (ArrayType)this.DataType;
			if (subSymbols == null)
			{
				// This is assigned before filling because createArrayElements adds to this field
				// directly.
				subSymbols = new SymbolCollection();
				try
				{
					int[] currentIndex = new int[type.DimensionCount];
					// Recursion starts at the last dimension and reaches dimension 0 innermost, so
					// dimension 0 varies fastest. Example: element counts 2 and 3 give
					// (0,0),(1,0),(0,1),(1,1),(0,2),(1,2).
					createArrayElements(type.DimensionCount - 1, currentIndex, type);
				}
				catch (System.Exception)
				{
					// A half-filled collection is dropped, so the next access rebuilds from
					// scratch instead of seeing a partial element list.
					this.subSymbols = null;
					throw;
				}
			}
		}

		private void createArrayElements(int dim, int[] currentIndex, ArrayType arrType)
		{
			for (int i = 0; i < arrType.Dimensions[dim].ElementCount; i++)
			{
				// Indices follow the declared bounds, not zero: LowerBound 1 with 3 elements gives
				// 1, 2, 3.
				int currentIndexValue = arrType.Dimensions[dim].LowerBound + i;
				currentIndex[dim] = currentIndexValue;
				// An element is created only at dimension 0, once every index slot holds a value.
				if (dim == 0)
				{
					ISymbol newElement = this.loader.Factory.CreateArrayElement(currentIndex, arrType, this);
					subSymbols.Add(newElement);
				}
				else
				{
					createArrayElements(dim - 1, currentIndex, arrType);
				}
			}
		}
		#endregion construction/destruction

		#region properties
		/// <summary>
		/// Gets the elements
		/// </summary>
		public ReadOnlySymbolCollection Elements
		{
			get
			{
				this.createSubSymbols();
				return new ReadOnlySymbolCollection(this.subSymbols);
			}
		}

		/// <summary>
		/// Gets specified array element
		/// </summary>
		public ISymbol this[int[] indices]
		{
			get
			{
				ISymbol symb = null;
				if (!TryGetElement(indices, out symb))
					throw new ArgumentOutOfRangeException("indices");
				return symb;
			}
		}

		/// <summary>
		/// Gets the element.
		/// </summary>
		/// <param name="indices">The indices.</param>
		/// <param name="symbol">The symbol.</param>
		public bool TryGetElement(int[] indices, out ISymbol symbol)
		{
			this.createSubSymbols();
			ArrayType at = (ArrayType)this.DataType;
			// Invalid indices return false rather than throwing; the indexer turns that into
			// ArgumentOutOfRangeException.
			if (ArrayType.AreIndicesValid(indices, at))
			{
				// This flat position must match the build order in createArrayElements, or the
				// wrong element is returned.
				int nPos = at.GetElementPosition(indices);
				symbol = subSymbols[nPos];
				return true;
			}
			symbol = null;
			return false;
		}

		public void CheckIndices(int[] indices)
		{
			ArrayType at = (ArrayType)this.DataType;
			at.CheckIndices(indices);
		}

		public override bool IsContainerType
		{
			get { return true; }
		}

		public override bool IsPrimitiveType
		{
			get { return false; }
		}
		#endregion
	}
}
