#define DEBUG

using System;
using System.Runtime.InteropServices;
using System.Security.Permissions;


namespace TwinCAT.Ads.Internal
{
    /// <summary>
    /// Defines basic TwinCAT ADS 2 datatype informations.
    /// </summary>
    internal class TcAdsDatatype
    {
        #region Constructors

        /// <summary>
        /// Only this constructor sets managedType, so only types built here can report IsPrimitive.
        /// </summary>
        public TcAdsDatatype(string name, AdsDatatypeId dataType, uint size, Type managedType)
        {
            this.name = name;
            this.size = size;
            this.dataType = dataType;
            this.managedType = managedType;
        }

        /// <summary>
        /// Builds the whole member tree recursively, so every sub entry is resolved against the
        /// same table. Only this constructor sets offset, type, subItems and arrayInfo.
        /// </summary>
        public TcAdsDatatype(AdsDatatypeEntry entry, DatatypeInfoTable table)
        {
            this.name = entry.name;
            this.size = entry.size;
            this.offset = entry.offset;
            this.dataType = entry.dataType;
            // With no referenced type name the type field stays null.
            if (entry.typeLength > 0)
            {
                this.type = table.GetDataype(entry.type);
            }
            if (entry.subItems > 0)
            {
                this.subItems = new TcAdsDatatype[entry.subItems];
                // The entry's subEntries must hold at least subItems elements, or indexing throws.
                for (int i = 0; i < entry.subItems; i++)
                {
                    this.subItems[i] = new TcAdsDatatype(entry.subEntries[i], table);
                }
            }
            else
            {
                // Array dimensions are kept only when the entry has no sub items, so an
                // entry-built type never reports both IsStruct and IsArray.
                if (entry.arrayDim > 0)
                {
                    this.arrayInfo = entry.arrayInfos;
                }
            }
        }

        #endregion

        #region Public fields

        /// <summary>
        /// Datatype's name.
        /// <remarks>Empty string if type do not have a name.</remarks>
        /// </summary>
        public string name;
        /// <summary>
        /// Data size.
        /// </summary>
        public uint size;
        /// <summary>
        /// Offset in the structure which contains this variable.
        /// </summary>
        public uint offset;
        /// <summary>
        /// ADS 2.0 datatype ID.
        /// </summary>
        public AdsDatatypeId dataType;
        /// <summary>
        /// Type of the variable.
        /// <remarks>
        /// Use this field when dealing with named types (not primitive) since it is a reference to the actual named type.
        /// </remarks>
        /// </summary>
        public TcAdsDatatype type;
        /// <summary>
        /// Optional sub items of this type.
        /// </summary>
        public TcAdsDatatype[] subItems;
        /// <summary>
        /// Array info.
        /// </summary>
        public AdsDatatypeArrayInfo[] arrayInfo;

        public Type managedType;

        #endregion

        #region Public properties

        ///<summary>Returns <c>true</c> if types are aggregates and <c>false</c> if types are primitives.</summary>
        public bool IsStruct         
        {
            get
            {
                return (this.subItems != null);
            }
        }
        ///<summary>Returns <c>true</c> if the type carries array information.</summary>
        public bool IsArray         
        {
            get
            {
                return (this.arrayInfo != null);
            }
        }
        ///<summary>Returns <c>true</c> if the type is mapped to a managed type.</summary>
        public bool IsPrimitive         
        {
            get
            {
                // Always false for types built from a controller entry.
                return (this.managedType != null);
            }
        }


        #endregion
    }
}
