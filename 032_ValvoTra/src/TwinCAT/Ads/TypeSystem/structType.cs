/*
 * Struct data type built from an ADS type entry. The constructor turns each sub-entry into a
 * Member owned by this struct, and keeps the entry's dataType and type fields as the base-type id
 * and name. A struct counts as derived when that id is not ADST_VOID. In that case BaseType looks
 * the base up by name through the binder on first access and caches it. AllMembers joins the
 * struct's own members with those of each base up the chain, and caches the combined list.
 */
using System.Collections.Generic;

using TwinCAT.TypeSystem;
using TwinCAT.TypeSystem.Generic;


namespace TwinCAT.Ads.TypeSystem
{
    public class StructType: DataType, IStructType
    {
        AdsDatatypeId _baseTypeId;
        string _baseTypeName;
        IDataType _baseType;
        MemberCollection _members = new MemberCollection();
        MemberCollection _allMembers;

        internal StructType(Internal.AdsDatatypeEntry entry, ITypeBinder resolver)
            : base(entry, resolver)
        {
            this.category = DataTypeCategory.Struct;

            _baseTypeId = entry.dataType;
            _baseTypeName = entry.type;

            // Only the first subItems sub-entries are read, in order, so member order follows the
            // entry.
            for (int i = 0; i < entry.subItems; i++)
            {
                Internal.AdsDatatypeEntry subEntry = entry.subEntries[i];
                Member member = new Member(this, subEntry, resolver);
                _members.Add(member);
            }

        }

        #region IStructType Members

        public bool IsDerived
        {
            get { return _baseTypeId != AdsDatatypeId.ADST_VOID; }
        }

        public ReadOnlyMemberCollection Members
        {
            get { return new ReadOnlyMemberCollection(_members); }
        } 

        public string BaseTypeName
        {
            get { return _baseTypeName; }
        }

        public IDataType BaseType
        {
            get
            {
                // If resolution fails, _baseType stays null, so the lookup is tried again on the
                // next access and AllMembers stops at this level.
                if (this.IsDerived && _baseType == null)
                    resolver.TryResolveType(_baseTypeName, out _baseType);

                return _baseType; 
            }
        }

        public ReadOnlyMemberCollection AllMembers
        {
            get 
            {
                if (this.IsDerived)
                {
                    // The combined list is built once, on the first call, and reused afterwards.
                    if (_allMembers == null)
                    {
                        // copy my members
                        _allMembers = new MemberCollection(_members);

                        // ad basetype members
                        IDataType baseType = this.BaseType;
                        while (baseType != null)
                        {
                            // Each base is cast to IStructType. Members end up ordered as own
                            // members first, then the direct base's, then its base's, and so on.
                            IStructType itype = (IStructType)baseType;
                            _allMembers.AddRange(itype.Members);
                            baseType = itype.BaseType;
                        }
                    }

                    return new ReadOnlyMemberCollection(_allMembers); 
                }
                else
                    return new ReadOnlyMemberCollection(_members); 
            }
        }
        #endregion
    }
}
