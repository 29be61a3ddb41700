/*
 * Presents one property of a wrapped object to the property grid and forwards every read and write
 * to the object returned by ChannelPropertyDescriptorWrapper.Unwrap. The display name and
 * read-only state come from the project's own CustomPropertyGrid attributes when the inner
 * descriptor carries them.
 */
using System;
using System.Runtime.CompilerServices;
using System.ComponentModel;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

namespace ValvoTra
{
	public class ChannelPropertyDescriptor : PropertyDescriptor
	{
        private PropertyDescriptor _PropDesc;
        private bool _ReadOnly;

        /// <summary>
        /// Passing PropDesc to the base copies its name and attributes. All behaviour below is
        /// delegated to the stored descriptor.
        /// </summary>
        public ChannelPropertyDescriptor(PropertyDescriptor PropDesc) : base((MemberDescriptor) PropDesc)
        {
            _ReadOnly = false;
            _PropDesc = PropDesc;
        }

        /// <summary>
        /// Default used by IsReadOnly when the property carries no
        /// CustomPropertyGrid.ReadOnlyAttribute.
        /// </summary>
        public bool ReadOnly
        {
            get { return _ReadOnly; }
            set { _ReadOnly = value; }
        }

		public override string Category
		{
			get { return _PropDesc.Category; }
		}

		public override string DisplayName
		{
			get
			{
				// Falls back to the plain property name when the attribute is absent.
				CustomPropertyGrid.DisplayNameAttribute attr = (CustomPropertyGrid.DisplayNameAttribute) _PropDesc.Attributes[typeof(CustomPropertyGrid.DisplayNameAttribute)];
				if (!((attr == null) || Information.IsNothing(attr)))
				{
					return attr.ToString();
				}
				else
				{
					return _PropDesc.Name;
				}
				
			}
		}

		public override Type ComponentType
		{
			get { return _PropDesc.ComponentType; }
		}

		public override bool IsReadOnly
		{
			get
			{
				CustomPropertyGrid.ReadOnlyAttribute attr = (CustomPropertyGrid.ReadOnlyAttribute) _PropDesc.Attributes[typeof(CustomPropertyGrid.ReadOnlyAttribute)];
				if (!((attr == null) || Information.IsNothing(attr)))
				{
					// The attribute's value is written into _ReadOnly on every read, so the
					// attribute always wins over anything set through the ReadOnly setter.
					_ReadOnly = attr.isReadOnly;
				}
				return _ReadOnly;
			}
		}

		public override Type PropertyType
		{
			get { return _PropDesc.PropertyType; }
		}

		public override bool CanResetValue(object component)
		{
			// Each member that takes a component expects the grid's wrapper object and unwraps it
			// before calling the inner descriptor. A bare Channel passed here fails the cast.
			return _PropDesc.CanResetValue(RuntimeHelpers.GetObjectValue(((ChannelPropertyDescriptorWrapper) RuntimeHelpers.GetObjectValue(component)).Unwrap));
		}

		public override object GetValue(object component)
		{
			// A null component yields null instead of a cast failure.
			if (!(component == null))
			{
				return _PropDesc.GetValue(RuntimeHelpers.GetObjectValue(((ChannelPropertyDescriptorWrapper) RuntimeHelpers.GetObjectValue(component)).Unwrap));
			}
			else
			{
				return null;
			}
			
		}

		public override void ResetValue(object component)
		{
			_PropDesc.ResetValue(RuntimeHelpers.GetObjectValue(((ChannelPropertyDescriptorWrapper) RuntimeHelpers.GetObjectValue(component)).Unwrap));
		}

		public override void SetValue(object component, object value)
		{
			// Exceptions thrown by the inner setter are caught and not rethrown, so the call
			// returns normally even when the value is rejected.
			try
			{
				_PropDesc.SetValue(RuntimeHelpers.GetObjectValue(((ChannelPropertyDescriptorWrapper) RuntimeHelpers.GetObjectValue(component)).Unwrap), RuntimeHelpers.GetObjectValue(value));
			}
			catch (Exception exception1)
			{
                ProjectData.SetProjectError(exception1);
                Exception exception = exception1;
                ProjectData.ClearProjectError();
			}
		}

		public override bool ShouldSerializeValue(object component)
		{
			return _PropDesc.ShouldSerializeValue(RuntimeHelpers.GetObjectValue(((ChannelPropertyDescriptorWrapper) RuntimeHelpers.GetObjectValue(component)).Unwrap));
		}
	}
}
