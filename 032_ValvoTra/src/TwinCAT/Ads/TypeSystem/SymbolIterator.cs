using System.Collections;
using System.Collections.Generic;
using TwinCAT.Ads;
using TwinCAT.TypeSystem;

namespace TwinCAT.Ads.TypeSystem
{
    /// <summary>
    /// Lists each top-level symbol from the provider, followed at once by its direct sub-symbols.
    /// Deeper levels are never visited.
    /// </summary>
    public class SymbolIterator : IEnumerable<ISymbol>
    {
        private ISymbolProvider _provider;
        private bool _iterateArrayElements  = true;
        private bool _iterateStructMembers = true;

        public SymbolIterator(ISymbolProvider provider)
        {
            _provider = provider;
        }

        /// <summary>
        /// Gets or sets a value indicating whether [iterate array elements].
        /// </summary>
        /// <value><c>true</c> if [iterate array elements]; otherwise, <c>false</c>.</value>
        public bool IterateArrayElements
        {
            get { return _iterateArrayElements; }
            set { _iterateArrayElements = value; }
        }

        /// <summary>
        /// Gets or sets a value indicating whether [iterate struct members].
        /// </summary>
        /// <value><c>true</c> if [iterate struct members]; otherwise, <c>false</c>.</value>
        public bool IterateStructMembers
        {
            get { return _iterateStructMembers; }
            set { _iterateStructMembers = value; }
        }
        #region IEnumerable<ISymbol> Members

        public IEnumerator<ISymbol> GetEnumerator()
        {
            // Because this uses yield, the provider's symbols are read only as the caller
            // advances.
            foreach (ISymbol symbol in _provider.Symbols)
            {
                yield return symbol;

                if ((symbol.Category == DataTypeCategory.Array && !_iterateArrayElements)
                    || (symbol.Category == DataTypeCategory.Struct && !_iterateStructMembers))
                    continue;

                // Only one level: sub-symbols of these sub-symbols are not returned.
                foreach (ISymbol subSymbol in symbol.SubSymbols)
                {
                    yield return subSymbol;
                }
            }
        }

        #endregion

        #region IEnumerable Members

        IEnumerator IEnumerable.GetEnumerator()
        {
            // The non-generic form hands out the same iterator.
            IEnumerator<ISymbol> enumerator = this.GetEnumerator();
            return enumerator;
        }

        #endregion
    }
}
