/*
 * Exposes five flag bits of one project entry's Vorgabe value as boolean properties for a property
 * grid, with localized display names. A StatusBits object is tied to the entry at VDF[gr, pv] and
 * reads or writes its bits on every property access, so it holds no copy of the value; writes also
 * set the project's change flag. It implements ICustomTypeDescriptor so the grid receives
 * StatusBitPropertyDescriptor wrappers. These wrappers translate names through GlobalFile.Language
 * and convert string or bool input before assigning the matching property.
 */
using System;
using System.Windows.Forms;
using System.ComponentModel;
using System.Reflection;
using System.Runtime.CompilerServices;
using System.Drawing.Design;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;


namespace ValvoTra
{
    #region Class StatusBits

    public class StatusBits : ICustomTypeDescriptor
    {
        /// <summary>
        /// Each member's numeric value, 0 to 4, equals the bit position SetBitStatus uses for it,
        /// and GetBitStatus tests the matching mask 1 &lt;&lt; position.
        /// </summary>
        enum Bit
        {
            Disabled,
            Activate,
            Invisible,
            Inactive,
            DisabledAndInactive
        }
        /// <summary>
        /// Indices into GlobalFile.glbProject.VDF; reads and writes happen only when both lie in
        /// 0..255.
        /// </summary>
        private int _gr;
        private int _pv;
        /// <summary>
        /// Built once per instance and returned unchanged by both GetProperties overloads.
        /// </summary>
        private PropertyDescriptorCollection _propsCollection;

        /// <summary>
        /// gr and pv are stored without range checks. An out-of-range pair makes every bit read
        /// false and every write do nothing.
        /// </summary>
        public StatusBits(int gr, int pv)
        {
            _gr = gr;
            _pv = pv;

            // Starts empty and gets one wrapper per reflected public property.
            _propsCollection = new PropertyDescriptorCollection(null);

            // wrap the properties with our descriptor
            // we use reflection to retrieve the PD's, here
            foreach (PropertyDescriptor pd in TypeDescriptor.GetProperties(
                typeof(StatusBits)))
            {
                _propsCollection.Add(new StatusBitPropertyDescriptor(pd));
            }
        }

        /// <summary>
        /// Returns empty text, so a grid cell that shows this object as a whole displays nothing.
        /// </summary>
        public override string ToString()
        {
            return string.Empty;
        }

        /// <summary>
        /// Reads the current Vorgabe and tests one mask; a Vorgabe of 0x0A reports Activate (0x02)
        /// and Inactive (0x08) as true and the other three as false. If the indices are out of
        /// range or VDF is null, vorgabe stays 0 and every bit reads false. An exception is logged
        /// and shown, and the call also returns false.
        /// </summary>
        private bool GetBitStatus(Bit bit)
        {
            short vorgabe = 0;

            try
            {

                if (_gr >= 0 && _gr <= 255 && _pv >= 0 && _pv <= 255 && GlobalFile.glbProject.VDF != null)
                    vorgabe = GlobalFile.glbProject.VDF[_gr, _pv].Vorgabe;

                switch(bit)
                {
                    case Bit.Disabled:
                        return((vorgabe & 0x01) == 0x01);
                    case Bit.Activate:
                        return ((vorgabe & 0x02) == 0x02);
                    case Bit.Invisible:
                        return ((vorgabe & 0x04) == 0x04);
                    case Bit.Inactive:
                        return ((vorgabe & 0x08) == 0x08);
                    case Bit.DisabledAndInactive:
                        return ((vorgabe & 0x10) == 0x10);
                }
            }
            catch (Exception e)
            {
                GlobalFile.WriteToErrorLog(e.ToString());
                Interaction.MsgBox(e.ToString());
            }

            return false;
        }

        /// <summary>
        /// Reads the stored Vorgabe, changes one bit, writes the whole value back and marks the
        /// project changed, even when the bit already had the requested state. Out-of-range indices
        /// or a null VDF leave everything untouched, and exceptions are logged and shown.
        /// </summary>
        private void SetBitStatus(Bit bit, bool status)
        {
            try
            {

                // These are the same range and null checks as in GetBitStatus; they guard both the
                // read and the write.
                if (_gr >= 0 && _gr <= 255 && _pv >= 0 && _pv <= 255 && GlobalFile.glbProject.VDF != null)
                {
                    short vorgabe = GlobalFile.glbProject.VDF[_gr, _pv].Vorgabe;

                    switch (bit)
                    {
                        case Bit.Disabled:
                            if (status)
                                vorgabe = GlobalFile.SetBit16(ref vorgabe, 0);
                            else
                                vorgabe = GlobalFile.ClearBit16(ref vorgabe, 0);
                            break;
                        case Bit.Activate:
                            if (status)
                                vorgabe = GlobalFile.SetBit16(ref vorgabe, 1);
                            else
                                vorgabe = GlobalFile.ClearBit16(ref vorgabe, 1);
                            break;
                        case Bit.Invisible:
                            if (status)
                                vorgabe = GlobalFile.SetBit16(ref vorgabe, 2);
                            else
                                vorgabe = GlobalFile.ClearBit16(ref vorgabe, 2);
                            break;
                        case Bit.Inactive:
                            if (status)
                                vorgabe = GlobalFile.SetBit16(ref vorgabe, 3);
                            else
                                vorgabe = GlobalFile.ClearBit16(ref vorgabe, 3);
                            break;
                        case Bit.DisabledAndInactive:
                            if (status)
                                vorgabe = GlobalFile.SetBit16(ref vorgabe, 4);
                            else
                                vorgabe = GlobalFile.ClearBit16(ref vorgabe, 4);
                            break;
                    }

                    // vorgabe is a local short, so the change reaches the project only through
                    // this assignment.
                    GlobalFile.glbProject.VDF[_gr, _pv].Vorgabe = vorgabe;
                    GlobalFile.SetChangeFlag(true);
                }
            }
            catch (Exception e)
            {
                GlobalFile.WriteToErrorLog(e.ToString());
                Interaction.MsgBox(e.ToString());
            }
        }

        #region ICustomTypeDescriptor interface definitions
        // Most members can simply returned the default TypeDescriptor information.
        // Only PropertyDescriptors and events need to be provided by the
        // custom ICustomTypeDescriptor implementation to really customize
        // the type's appearance, or behavior, in a designer
        // (s) MSDN for more info.
        public AttributeCollection GetAttributes()
        {
            return TypeDescriptor.GetAttributes(this, true);
        }

        public string GetClassName()
        {
            return TypeDescriptor.GetClassName(this, true);
        }

        public string GetComponentName()
        {
            return TypeDescriptor.GetComponentName(this, true);
        }

        public EventDescriptor GetDefaultEvent()
        {
            return TypeDescriptor.GetDefaultEvent(this, true);
        }

        public PropertyDescriptor GetDefaultProperty()
        {
            return TypeDescriptor.GetDefaultProperty(this, true);
        }

        public EventDescriptorCollection GetEvents()
        {
            return TypeDescriptor.GetEvents(this, true);
        }

        public EventDescriptorCollection GetEvents(
            Attribute[] attributes)
        {
            return TypeDescriptor.GetEvents(this, attributes, true);
        }

        /// <summary>
        /// The grid reads and writes values on this instance itself.
        /// </summary>
        public object GetPropertyOwner(PropertyDescriptor pd)
        {
            return this;
        }

        public TypeConverter GetConverter()
        {
            return TypeDescriptor.GetConverter(this, true);
        }

        // This is the important one, which returns the own
        // PropertyDescriptors (==StatusBitPropertyDescriptor)
        public PropertyDescriptorCollection GetProperties()
        {
            return _propsCollection;
        }

        // parameterized overload - but not used, here
        public PropertyDescriptorCollection GetProperties(
            Attribute[] attributes)
        {
            // Attribute filters are ignored, and the full wrapped collection is returned.
            return GetProperties();
        }

        // special get-editor overload, here default
        public object GetEditor(Type editorBaseType)
        {
            return TypeDescriptor.GetEditor(this, editorBaseType, true);
        }
        #endregion

        /// <summary>
        /// Each bit property goes to VDF[_gr, _pv] through GetBitStatus and SetBitStatus on every
        /// access, so the grid always shows the stored state.
        /// </summary>
        [TypeConverter(typeof(BooleanConverter))]
        [CustomPropertyGrid.PropertyOrderAttribute(2)]
        public Boolean DisabledBit
        {
            get
            {
                return GetBitStatus(Bit.Disabled);
            }
            set
            {
                SetBitStatus(Bit.Disabled, value);
            }
        }

        [TypeConverter(typeof(BooleanConverter))]
        [CustomPropertyGrid.PropertyOrderAttribute(2)]
        public Boolean ActivateBit
        {
            get
            {
                return GetBitStatus(Bit.Activate);
            }
            set
            {
                SetBitStatus(Bit.Activate, value);
            }
        }

        [TypeConverter(typeof(BooleanConverter))]
        [CustomPropertyGrid.PropertyOrderAttribute(2)]
        public Boolean InvisibleBit
        {
            get
            {
                return GetBitStatus(Bit.Invisible);
            }
            set
            {
                SetBitStatus(Bit.Invisible, value);
            }
        }

        [TypeConverter(typeof(BooleanConverter))]
        [CustomPropertyGrid.PropertyOrderAttribute(2)]
        public Boolean InactiveBit
        {
            get
            {
                return GetBitStatus(Bit.Inactive);
            }
            set
            {
                SetBitStatus(Bit.Inactive, value);
            }
        }

        [TypeConverter(typeof(BooleanConverter))]
        [CustomPropertyGrid.PropertyOrderAttribute(2)]
        public Boolean DisabledAndInactiveBit
        {
            get
            {
                return GetBitStatus(Bit.DisabledAndInactive);
            }
            set
            {
                SetBitStatus(Bit.DisabledAndInactive, value);
            }
        }
    }

    #endregion

    #region Class PropertyDescriptor

    /// <summary>
    /// Wraps one reflected property descriptor and passes most members through to it, replacing
    /// only the display name and the value-setting logic.
    /// </summary>
    public class StatusBitPropertyDescriptor : PropertyDescriptor
    {
        /// <summary>
        /// The wrapped descriptor. Its Name selects both the language key and the StatusBits
        /// property that SetValue assigns.
        /// </summary>
        private PropertyDescriptor _PropDesc;

        public StatusBitPropertyDescriptor(PropertyDescriptor PropDesc)
            : base(PropDesc)
        {
            _PropDesc = PropDesc;
        }

        /// <summary>
        /// Category, editor, component type, read-only state and property type all come from the
        /// wrapped descriptor, so attributes on the StatusBits properties still apply.
        /// </summary>
        public override string Category
        {
            get
            {
                return _PropDesc.Category;
            }
        }

        public override object GetEditor(Type editorBaseType)
        {
            return _PropDesc.GetEditor(editorBaseType);
        }

        /// <summary>
        /// Maps the five bit property names, matched case-sensitively, to language ids with a
        /// leading '*'. GetString strips the '*' before the lookup, so "InactiveBit" is looked up
        /// as "inactivebit". Any other property keeps its own name.
        /// </summary>
        public override string DisplayName
        {
            get
            {
                string name;
                name = _PropDesc.Name;

                if (string.Compare(name, "DisabledBit",false) == 0)
                    return GlobalFile.Language.GetString("*DisabledBit");
                else if (string.Compare(name, "ActivateBit",false) == 0)
                    return GlobalFile.Language.GetString("*ActivateBit");
                else if (string.Compare(name, "InvisibleBit", false) == 0)
                    return GlobalFile.Language.GetString("*InvisibleBit");
                else if (string.Compare(name, "InactiveBit", false) == 0)
                    return GlobalFile.Language.GetString("*InactiveBit");
                else if (string.Compare(name, "DisabledAndInactiveBit", false) == 0)
                    return GlobalFile.Language.GetString("*DisabledAndInactiveBit");

                return _PropDesc.Name;
            }
        }

        public override Type ComponentType
        {
            get
            {
                return _PropDesc.ComponentType;
            }
        }

        public override bool IsReadOnly
        {
            get
            {
                return _PropDesc.IsReadOnly;
            }
        }

        public override Type PropertyType
        {
            get
            {
                return _PropDesc.PropertyType;
            }
        }

        /// <summary>
        /// Reset and serialization queries are answered unchanged by the wrapped descriptor.
        /// </summary>
        public override bool CanResetValue(object component)
        {
            return _PropDesc.CanResetValue(RuntimeHelpers.GetObjectValue(component));
        }

        /// <summary>
        /// Reading goes through the wrapped descriptor to the property getter, so values come from
        /// GetBitStatus without conversion.
        /// </summary>
        public override object GetValue(object component)
        {
            return _PropDesc.GetValue(RuntimeHelpers.GetObjectValue(component));
        }

        public override void ResetValue(object component)
        {
            _PropDesc.ResetValue(RuntimeHelpers.GetObjectValue(component));
        }

        /// <summary>
        /// Converts the grid's input to a bool. A string counts as true only when it equals the
        /// localized "*Yes" text, ignoring case; a bool is taken as is; null or any other type
        /// gives false. The wrapped descriptor's name, also compared ignoring case, then picks
        /// which StatusBits property receives the value. Components that are not StatusBits are
        /// ignored, and any exception is discarded.
        /// </summary>
        public override void SetValue(object component, object value)
        {
            Boolean status = false;
            try
            {
                if (_PropDesc != null && component is StatusBits)
                {
                    // A null value leaves status false, so the chosen bit is cleared.
                    if (value != null)
                    {
                        if (value is string)
                        {
                            // If the "yes" entry is missing, GetString returns "ERR: 'Yes'", and
                            // the typed text is compared against that string instead.
                            if (string.Compare(value.ToString(), GlobalFile.Language.GetString("*Yes"), true) == 0)
                                status = true;
                            else
                                status = false;
                        }
                        else if (value is bool)
                        {
                            status = (Boolean)value;
                        }
                    }


                    //Pay attention to the property's name - might change!!
                    if (string.Compare(_PropDesc.Name, "DisabledBit", true) == 0)
                        ((StatusBits)component).DisabledBit = status;
                    else if (string.Compare(_PropDesc.Name, "ActivateBit", true) == 0)
                        ((StatusBits)component).ActivateBit = status;
                    else if (string.Compare(_PropDesc.Name, "InvisibleBit", true) == 0)
                        ((StatusBits)component).InvisibleBit = status;
                    else if (string.Compare(_PropDesc.Name, "InactiveBit", true) == 0)
                        ((StatusBits)component).InactiveBit = status;
                    else if (string.Compare(_PropDesc.Name, "DisabledAndInactiveBit", true) == 0)
                        ((StatusBits)component).DisabledAndInactiveBit = status;
                }
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                ProjectData.ClearProjectError();
            } //do nothing on error!!
        }

        public override bool ShouldSerializeValue(object component)
        {
            return _PropDesc.ShouldSerializeValue(RuntimeHelpers.GetObjectValue(component));
        }
    }

    #endregion

}
