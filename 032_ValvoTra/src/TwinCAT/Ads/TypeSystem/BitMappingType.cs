/*
 * Primitive data type tagged with the ADS bit type id, where callers supply the name, size, binder
 * and .NET type, and a fixed true flag goes to the base constructor.
 */
using System;
using TwinCAT.TypeSystem;
using TwinCAT.TypeSystem.Generic;

namespace TwinCAT.Ads.TypeSystem
{
    public class BitMappingType : DataType
    {
        public BitMappingType(string name, int size, ITypeBinder resolver, Type dotnetType)
        :base(name, AdsDatatypeId.ADST_BIT, DataTypeCategory.Primitive, size, resolver, dotnetType, true)
        {
            
        }

    }
}
