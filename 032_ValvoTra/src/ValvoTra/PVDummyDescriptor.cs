/*
 * Describes a read-only string property of PVADR that carries only a name, a category and a
 * display name. A property grid can therefore show a labelled row for it without any value behind
 * it. Reading the value always returns null, while setting and resetting it do nothing.
 */
using System;
using System.ComponentModel;

namespace ValvoTra
{

    public class PVDummyDescriptor : PropertyDescriptor
    {

        private string _category;
        private string _displayName;

        public PVDummyDescriptor(string descName, Attribute[] attributes, string category, string displayName) : base(descName, attributes)
        {
            this._category = category;
            this._displayName = displayName;
        }

        public override bool CanResetValue(object component)
        {
            return false;
        }

        public override string DisplayName
        {
            get
            {
                return _displayName;
            }
        }

        public override string Category
        {
            get
            {
                return _category;
            }
        }

        public override Type ComponentType
        {
            get
            {
                return typeof(PVADR);
            }
        }

        /// <summary>
        /// Always returns null whatever the component is, so the grid row shows no value.
        /// </summary>
        public override object GetValue(object component)
        {
            return null;
        }

        /// <summary>
        /// Being read-only, together with a value that is never serialized and cannot be reset,
        /// keeps the grid from offering any edit for this row.
        /// </summary>
        public override bool IsReadOnly
        {
            get
            {
                return true;
            }
        }

        public override Type PropertyType
        {
            get
            {
                return typeof(string);
            }
        }

        public override void ResetValue(object component)
        {
        }

        public override void SetValue(object component, object value)
        {
        }

        public override bool ShouldSerializeValue(object component)
        {
            return false;
        }
    }
}
