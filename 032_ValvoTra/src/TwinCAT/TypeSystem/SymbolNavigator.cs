using System;
using System.Collections;
using System.Collections.Generic;

using TwinCAT.TypeSystem;
using TwinCAT.TypeSystem.Generic;

namespace TwinCAT.TypeSystem
{
	/// <summary>
	/// Hidden from IntelliSense. Walks a backslash-separated path one segment at a time through
	/// array elements and struct members.
	/// </summary>
	[System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)]
    public class SymbolNavigator<T> where T : ISymbol
    {
        public const char PathSeparator = '\\';

        /// <summary>
        /// Tries to get the ISymbol that is described by path from a symbol collection
        /// </summary>
        /// <param name="path">Path to desried symbol instance</param>
        /// <param name="found">Symbol if found</param>
        /// <returns>Returns <see langword="true"/> if symbol is found</returns>
        public bool TryGetSymbol(IInstanceCollection<T> coll, string path, out T found)
        {
            // reset instance index
            int index = 0;

            // split up
            string[] parts = path.Split(new char[] { PathSeparator }, StringSplitOptions.RemoveEmptyEntries);

            // check if we have something if path is empty string
            T root = default(T);
            // Empty segments are dropped, so "\A\\B\" resolves like "A\B"; a path with no segments
            // finds nothing.
            if (parts.Length > 0)
            {
                // init
                IList<T> found_list;

                // first find root instance, return if it fails
                if (coll.TryGetInstanceByName(parts[index], out found_list) && found_list.Count > 0)
                {
                    // When several instances share the root name, the first one is taken.
                    root = found_list[0];

                    // get next instance
                    index++;

                    // got sub entries?
                    if (parts.Length > index)
                        return TryGetSubSymbol(root, parts, index, out found);
                    else
                    {
                        found = root;
                        return true;
                    }
                }
            }

            // default return
            found = default(T);
            return false;
        }

        /// <summary>
        /// Moves to a sub symbol in a symbol collection
        /// </summary>
        /// <param name="root">Complex symbol</param>
        /// <param name="relativePath">Members of a hierarchical symbol instance</param>
        /// <param name="found">Found most derived symbol if succesfull, otherwise <see langword="null"/></param>
        /// <param name="index">Index of sub instance described in relativePath</param>
        /// <returns>Returns <see langword="true"/> if sub instance is found</returns>
        public bool TryGetSubSymbol(T root, string[] relativePath, int index, out T found)
        {
            // try get sub symbol
            switch (root.Category)
            {
                // Only arrays and structs can be descended into; any other category ends the walk
                // with false.
                case DataTypeCategory.Array:
                    return TryGetSubSymbol((IArrayInstance)(object)root, relativePath, index, out found);
                case DataTypeCategory.Struct:
                    return TryGetSubSymbol((IStructInstance)(object)root, relativePath, index, out found);
                default:
                    found = default(T);
                    return false;
            }
        }

        private bool TryGetSubSymbol(IArrayInstance root, string[] relativePath, int index, out T found)
        {
            // Get subsymbol
            IArrayType baseType = ((IArrayType)root.DataType);
            int[] indices = null;

            // TryEvaluate array indexes
            string name = relativePath[index];
            string pureName;
            // The segment must parse as an indexed element; a bare name at an array level fails
            // the lookup.
            if (TwinCAT.Ads.TypeSystem.SymbolParser.TryParseArrayInstance(name, out pureName, out indices))
            {
                ISymbol foundItem = null;
                if (root.TryGetElement(indices, out foundItem))
                {
                    // Throws InvalidCastException if the element is not a T.
                    T new_root = (T)foundItem;

                    // now go on
                    index++;

                    // Recurse while segments remain; the element reached by the last segment is
                    // the result.
                    if (relativePath.Length > index)
                        return TryGetSubSymbol(new_root, relativePath, index, out found);
                    else
                    {
                        found = new_root;
                        return true;
                    }
                }
            }

            // default return
            found = default(T);
            return false;
        }

        private bool TryGetSubSymbol(IStructInstance root, string[] relativeInstancePath, int index, out T symbol)
        {
            IList<ISymbol> symbol_list = null;
            ISymbol foundItem = null;

            string testName = relativeInstancePath[index];
            // One member name per segment; when several members match, the first wins.
            if (root.MemberInstances.TryGetInstanceByName(testName, out symbol_list) && symbol_list.Count > 0)
			{
				foundItem = symbol_list[0];
                T new_root = (T)foundItem;

                // now go on
                index++;

                if (relativeInstancePath.Length > index)
                    return TryGetSubSymbol(new_root, relativeInstancePath, index, out symbol);
                else
                {
                    symbol = new_root;
                    return true;
                }
            }
            else
            {
                symbol = default(T);
                return false;
            }
        }
    }
}
