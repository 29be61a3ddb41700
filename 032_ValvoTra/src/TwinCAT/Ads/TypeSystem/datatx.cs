/*
 * Small type-system helpers live here. Member wraps one struct sub-entry and keeps its byte offset
 * and its owning StructType. Dimension copies one array dimension's lower bound and element count
 * into ints. Namespace holds its own type collection, which grows only through RegisterType and is
 * exposed read-only.
 */
using System;
using TwinCAT.TypeSystem;

namespace TwinCAT.Ads.TypeSystem
{
    public class Member : Instance, IMember
    {
		protected int	offset;
		protected StructType parent;
	
		public int Offset
		{
			get { return this.offset; }
		}

		public int BitOffset
		{
			// Derived from the byte offset, so an offset of 3 gives a bit offset of 24.
			get { return this.offset * 8; }
		}

		public IDataType ParentType
		{
			get { return this.parent; }
		}

		internal Member(StructType parent, Ads.Internal.AdsDatatypeEntry subEntry, ITypeBinder resolver )
            :base(subEntry, resolver)
        { 
			this.parent = parent;
            offset = (int)subEntry.offset;
        }
    }


	// Defines array dimension
	public class Dimension : IDimension
    {
        private int lowerBound;
        private int elementCount;

        internal Dimension(AdsDatatypeArrayInfo arrayInfo)
        {
            lowerBound = (int)arrayInfo.lBound;
            elementCount = (int)arrayInfo.elements;
        }

        #region IDimension Members

        public int LowerBound
        {
            get { return lowerBound; }
        }

        public int ElementCount
        {
            get { return elementCount; }
        }
        #endregion
    }

    public class Namespace : TwinCAT.TypeSystem.Generic.INamespace<IDataType>
    {
        private string _name;
        private DataTypeCollection _dataTypes;

        internal Namespace(string name)
        {
            _name = name;
            _dataTypes = new DataTypeCollection();
        }

        #region INamespace Members

        public string Name
        {
            get { return _name; }
        }

        public TwinCAT.TypeSystem.Generic.ReadOnlyDataTypeCollection<IDataType> DataTypes
        {
            // Each call creates a new read-only wrapper around the internal collection instead of
            // handing out the collection itself.
            get { return new ReadOnlyDataTypeCollection(_dataTypes); }
        }

        public bool RegisterType(IDataType type)
        {
            // Duplicates are detected with the collection's Contains check, so registering the
            // same type a second time returns false and leaves the collection unchanged.
            if (!_dataTypes.Contains(type))
            {
                _dataTypes.Add(type);
                return true;
            }
            return false;
        }

        #endregion
    }

}
