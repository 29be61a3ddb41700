using System;
using TwinCAT.Ads.Internal;
using TwinCAT.TypeSystem;

namespace TwinCAT.Ads.TypeSystem
{
	/// <summary>
	/// Represents an instance of a special struct data type
	/// </summary>
	internal class StructInstance : Symbol, IStructInstance
	{
		#region construction/destruction
		/// <summary>
		/// Initializes a new instance of the <see cref="StructInstance"/> class.
		/// </summary>
		/// <param name="entry">The symbol loader entry.</param>
		/// <param name="type">The instance type.</param>
		/// <param name="resolver">The resolver.</param>
		/// <param name="symbolLoader">The symbolLoader.</param>
		internal StructInstance(AdsSymbolEntry entry, StructType type, ITypeBinder resolver, ISymbolValueLoader symbolLoader)
			: base(entry, type, resolver, symbolLoader)
		{
			// Each constructor sets the category itself; a derived class such as
			// VirtualStructInstance overwrites it after this runs.
			category = DataTypeCategory.Struct;
		}

		/// <param name="resolver">The resolver.</param>
		/// <param name="symbolLoader">The symbolLoader.</param>
		protected StructInstance(string instanceName, Symbol parent, ITypeBinder resolver, ISymbolValueLoader symbolLoader)
			: base(instanceName, parent, resolver, symbolLoader)
		{
			category = DataTypeCategory.Struct;
		}

		/// <param name="resolver">The resolver.</param>
		/// <param name="symbolLoader">The symbolLoader.</param>
		protected StructInstance(string instanceName, string instancePath, ITypeBinder resolver, ISymbolValueLoader symbolLoader)
			: base(instanceName, instancePath, resolver, symbolLoader)
		{
			category = DataTypeCategory.Struct;
		}

		/// <summary>
		/// Initializes a new instance of the <see cref="StructInstance"/> class.
		/// </summary>
		/// <param name="member">The member.</param>
		/// <param name="parent">The parent.</param>
		internal StructInstance(Member member, StructInstance parent)
			: base(member, parent)
		{
			category = DataTypeCategory.Struct;
		}
		/// <summary>
		/// Initializes a new instance of the <see cref="StructInstance"/> class.
		/// </summary>
		/// <param name="currentIndex">The current index.</param>
		/// <param name="parent">The parent.</param>
		internal StructInstance(int[] currentIndex, ArrayInstance parent)
			: base(currentIndex, parent)
		{
			category = DataTypeCategory.Struct;
		}

		/// <summary>
		/// Geminit Constructor
		/// </summary>
		internal StructInstance(
			Int64 indexGroup,
			Int64 indexOffset,
			Symbol parent,
			StructType type,
			string instanceName)
			: base(indexGroup,
				indexOffset,
				parent,
				type,
				instanceName,
				parent.DataTypeResolver,
				parent.ValueLoader)
		{
			category = DataTypeCategory.Struct;
		}

		/// <summary>
		/// Creates the sub symbols.
		/// </summary>
		protected override void createSubSymbols()
		{
			// Members are built once, on first access, and later calls reuse the same collection.
			if (subSymbols == null)
			{
				// Downcast type to StructType
				StructType type = (StructType)this.DataType;

				// Create SymbolCollection to host members and fill it
				subSymbols = new SymbolCollection();
				// Members are added in the order the struct type lists them, so a member's
				// position follows that order.
				foreach (Member member in type.Members)
				{
					ISymbol newSubSymbol = null;
					// The factory chooses the concrete instance class for each member, with this
					// struct as its parent.
					newSubSymbol = this.ValueLoader.Factory.CreateMember(member, this);
					subSymbols.Add(newSubSymbol);
				}
			}
		}
		#endregion construction/destruction
		public ReadOnlySymbolCollection MemberInstances
		{
			get
			{
				// Building here means the members exist even if nothing has asked for sub-symbols
				// before.
				this.createSubSymbols();
				return new ReadOnlySymbolCollection(this.subSymbols);
			}
		}

		#region properties
		public override bool IsPrimitiveType
		{
			// A struct is never reported as primitive, whatever its members are.
			get { return false; }
		}

		public override bool IsContainerType
		{
			// Always a container; its members are its sub-symbols.
			get { return true; }
		}
		#endregion
	}
}
