using TwinCAT.TypeSystem;

namespace TwinCAT.Ads.TypeSystem
{
	/// <summary>
	/// Represents a virtual structure instance
	/// </summary>
	internal class VirtualStructInstance : StructInstance
	{
		/// <summary>
		/// Initializes a new instance of the <see cref="VirtualStructInstance"/> class.
		/// </summary>
		/// <param name="instanceName">Name of the instance.</param>
		/// <param name="instancePath">The instance path.</param>
		/// <param name="resolver">The resolver.</param>
		/// <param name="loader">The loader.</param>
		internal VirtualStructInstance(string instanceName, string instancePath, ITypeBinder resolver, ISymbolValueLoader loader)
			: base(instanceName, instancePath, resolver, loader)
		{
			// Created empty here, so the inherited lazy build, which only runs while the
			// collection is null, never fills it. Members arrive only through AddMember.
			this.subSymbols = new SymbolCollection();
			category = DataTypeCategory.VirtualStruct;
		}

		/// <summary>
		/// Adds the member.
		/// </summary>
		/// <param name="memberInstance">The member instance.</param>
		internal void AddMember(ISymbol memberInstance)
		{
			this.subSymbols.Add(memberInstance);
		}

		public override int BitSize
		{
			get
			{
				// Always -1 rather than a real size.
				return -1;
			}
		}

		public override bool HasValue
		{
			get
			{
				// Always false, so no value is read for the virtual struct itself.
				return false;
			}
		}

	}
}
