/*
 * Subrange data type over a base type named by a string, with a lower bound and an element count.
 * It is built either from explicit bounds with a generated or given name, or from an ADS type
 * entry. Each constructor computes the element count from the inclusive bounds and registers the
 * type. BaseType resolves the base by name lazily, and on success it copies the base's bit size
 * into this type.
 */
using TwinCAT.Ads;
using TwinCAT.Ads.Internal;
using TwinCAT.TypeSystem;
using TwinCAT.TypeSystem.Generic;

namespace TwinCAT.Ads.TypeSystem
{
    public class SubRangeType : DataType, ISubRangeType
    {
        string baseTypeName = string.Empty;
        IDataType baseType;
        int _lowerBound;
        int _elements = -1;

        #region Construction
        internal SubRangeType(
            string baseType, int lowerBound, int upperBound, ITypeBinder resolver)
            : base(resolver)
        {
            this.category = DataTypeCategory.SubRange;

            this.baseTypeName = baseType;
            // Starts at -1 and stays there until BaseType resolves the base and copies its bit
            // size.
            this.bitSize = -1;
            // For example, base INT with bounds 0 and 10 gives the name "INT (0..10)".
            name = string.Format("{0} ({1}..{2})", this.baseTypeName, lowerBound, upperBound);
            _lowerBound = lowerBound;
            // Bounds are inclusive, so 0..10 gives 11 elements. An upper bound below the lower
            // bound gives a count of zero or less.
            _elements = upperBound - lowerBound + 1;

            Register();
        }

        internal SubRangeType(
            string name, string baseType, int lowerBound, int upperBound, ITypeBinder resolver)
            : base(resolver)
        {
            this.category = DataTypeCategory.SubRange;

            this.baseTypeName = baseType;
            this.bitSize = -1;
            this.name = name;
            _lowerBound = lowerBound;
            _elements = upperBound - lowerBound + 1;

            Register();
        }

        internal SubRangeType(
            Internal.AdsDatatypeEntry entry, string baseType, int lowerBound, int upperBound, ITypeBinder resolver)
            : base(entry, resolver)
        {
            this.category = DataTypeCategory.SubRange;

            this.baseTypeName = baseType;
            _lowerBound = lowerBound;
            _elements = upperBound - lowerBound + 1;

            Register();
        }
        #endregion

        #region ISubRange Members

        public IDataType BaseType
        {
            get 
            {
                // Nothing is cached on failure, so every access repeats the lookup and returns
                // null until the name resolves.
                if (baseType == null)
                {
                    IDataType type = null;
                    if (resolver.TryResolveType(baseTypeName, out type))
                    {
                        baseType = (DataType)type;
                        // The bit size is overwritten only here, so Size reflects the base type
                        // only after BaseType has been read once.
                        bitSize = baseType.BitSize;
                    }
                }
                return baseType; 
            }
        }

        #endregion

        #region ISubRange Members

        public int LowerBound
        {
            get { return _lowerBound; }
        }

        public int ElementCount
        {
            get { return _elements; }
        }

        #endregion
    }
}
