/*
 * Enum-category data type built from only a name and a binder, passing the ADST_BIGTYPE id and a
 * fixed size argument of 2 to the base constructor.
 */
using System;
using TwinCAT.TypeSystem;
using TwinCAT.TypeSystem.Generic;

namespace TwinCAT.Ads.TypeSystem
{
    public class EnumType : DataType, IEnumType
    {
        internal EnumType(
            string name, ITypeBinder resolver)
            : base(name, AdsDatatypeId.ADST_BIGTYPE, DataTypeCategory.Enum, 2, resolver)
        {

        }
    }
}
