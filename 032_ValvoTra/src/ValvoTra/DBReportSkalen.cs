/*
 * Presents up to ten report scale slots plus an X-axis scale as editable integer properties, with
 * -1 marking a slot as unassigned. The constructor fills every slot with -1 and then wraps each
 * reflected public property in DBReportSkalenPropertyDescriptor, and GetProperties hands that same
 * wrapped collection to whatever inspects the object. The wrapper gives each property a localized
 * label and passes reads and writes through to the real property. Each setter raises the global
 * change flag only when the value actually differs, and ToString summarises how many distinct
 * scales are in use.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using ValvoTra.CustomPropertyGrid;

namespace ValvoTra
{
    public class DBReportSkalen : ICustomTypeDescriptor
    {
        /// <summary>
        /// Slot count for _scales; Skala1 to Skala10 read and write indices 0 to 9, so this must
        /// stay at least 10.
        /// </summary>
        int MAX = 10;
        public DBReportSkalen()
        {
            _propsCollection = new PropertyDescriptorCollection(null);
            _scales = new Int32[MAX];
            // Every slot starts at -1, which ToString treats as unassigned because it only counts
            // values of zero or more.
            for (int i = 0; i <= _scales.Length - 1; i++)
            {
                _scales[i] = -1;
            }
            _xAxisScale = -1;
            // Reads properties by type rather than by instance, so this reflection lookup does not
            // call back into this object's GetProperties while the collection is still being
            // built.
            foreach (System.ComponentModel.PropertyDescriptor propDesc in TypeDescriptor.GetProperties(typeof(DBReportSkalen))) { _propsCollection.Add(new DBReportSkalenPropertyDescriptor(propDesc)); }
        }

        /// <summary>
        /// Counts distinct assigned scales across all slots and the X axis, e.g. slots {2, 2, 5,
        /// -1, ...} with XSkala 5 give {2, 5}, a count of 2 and the plural label.
        /// </summary>
        public override string ToString()
        {
            List<int> scalesUsed = new List<int>();
            // Collects each non-negative value once, so two slots sharing one scale count as one.
            if (_scales != null && _scales.Length > 0)
            {
                for (int i = 0; i <= _scales.Length - 1; i++)
                {
					if (_scales[i] >= 0)
					{
						if (!scalesUsed.Contains(_scales[i]))
						{
                            scalesUsed.Add(_scales[i]);
                        }
                    }
                }
            }
            // The X-axis scale joins the same set, so it adds nothing if a slot already uses that
            // value.
            if (_xAxisScale >= 0)
            {
                if (!scalesUsed.Contains(_xAxisScale))
                {
                    scalesUsed.Add(_xAxisScale);
                }
            }
            // Only a count of exactly one takes the singular text; zero and counts above one share
            // the plural text.
            if (scalesUsed.Count == 1)
            {
                return "(" + scalesUsed.Count + " " + GlobalFile.Language.GetString("*SkalaAssigned") + ")";
            }
            else
            {
                return "(" + scalesUsed.Count + " " + GlobalFile.Language.GetString("*SkalaAssignedMany") + ")";
            }
        }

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

		public EventDescriptorCollection GetEvents(Attribute[] attributes)
		{
			return TypeDescriptor.GetEvents(this, attributes, true);
		}

		/// <summary>
		/// Every descriptor acts on this same instance, since the wrapped properties are declared
		/// on this class.
		/// </summary>
		public object GetPropertyOwner(PropertyDescriptor pd)
		{
			return this;
		}

		public TypeConverter GetConverter()
		{
			return TypeDescriptor.GetConverter(this, true);
		}

		/// <summary>
		/// Returns the prebuilt wrapped collection, so a grid sees the localized names instead of
		/// the raw ones.
		/// </summary>
		public PropertyDescriptorCollection GetProperties()
		{
			return _propsCollection;
		}

		/// <summary>
		/// The attribute filter is ignored and the full wrapped collection is always returned.
		/// </summary>
		public PropertyDescriptorCollection GetProperties(Attribute[] attributes)
		{
			return GetProperties();
		}

		public object GetEditor(Type editorBaseType)
		{
			return TypeDescriptor.GetEditor(this, editorBaseType, true);
		}

        /// <summary>
        /// Each SkalaN maps to slot N-1; the converter attribute sets how the integer is shown and
        /// parsed in the grid.
        /// </summary>
        [PropertyOrder(2)]
        [TypeConverter(typeof(DBReportSkalaConverter))]
        public int Skala1
        {
            get { return _scales[0]; }
            set
            {
                // Comparing first keeps an unchanged write from setting the global change flag.
                if (value != _scales[0])
                {
                    _scales[0] = value;
                    GlobalFile.SetChangeFlag(true);
                }
            }
        }

        [PropertyOrder(3)]
        [TypeConverter(typeof(DBReportSkalaConverter))]
        public int Skala2
        {
            get { return _scales[1]; }
            set
            {
                if (value != _scales[1])
                {
                    _scales[1] = value;
                    GlobalFile.SetChangeFlag(true);
                }
            }
        }


        [TypeConverter(typeof(DBReportSkalaConverter))]
        [PropertyOrder(4)]
        public int Skala3
        {
            get { return _scales[2]; }
            set
            {
                if (value != _scales[2])
                {
                    _scales[2] = value;
                    GlobalFile.SetChangeFlag(true);
                }
            }
        }

        [PropertyOrder(5)]
        [TypeConverter(typeof(DBReportSkalaConverter))]
        public int Skala4
        {
            get { return _scales[3]; }
            set
            {
                if (value != _scales[3])
                {
                    _scales[3] = value;
                    GlobalFile.SetChangeFlag(true);
                }
            }
        }

        [PropertyOrder(6)]
        [TypeConverter(typeof(DBReportSkalaConverter))]
        public int Skala5
        {
            get { return _scales[4]; }
            set
            {
                if (value != _scales[4])
                {
                    _scales[4] = value;
                    GlobalFile.SetChangeFlag(true);
                }
            }
        }

        [PropertyOrder(7)]
        [TypeConverter(typeof(DBReportSkalaConverter))]
        public int Skala6
        {
            get { return _scales[5]; }
            set
            {
                if (value != _scales[5])
                {
                    _scales[5] = value;
                    GlobalFile.SetChangeFlag(true);
                }
            }
        }

        [PropertyOrder(8)]
        [TypeConverter(typeof(DBReportSkalaConverter))]
        public int Skala7
        {
            get { return _scales[6]; }
            set
            {
                if (value != _scales[6])
                {
                    _scales[6] = value;
                    GlobalFile.SetChangeFlag(true);
                }
            }
        }

        [TypeConverter(typeof(DBReportSkalaConverter))]
        [PropertyOrder(9)]
        public int Skala8
        {
            get { return _scales[7]; }
            set
            {
                if (value != _scales[7])
                {
                    _scales[7] = value;
                    GlobalFile.SetChangeFlag(true);
                }
            }
        }

        [PropertyOrder(10)]
        [TypeConverter(typeof(DBReportSkalaConverter))]
        public int Skala9
        {
            get { return _scales[8]; }
            set
            {
                if (value != _scales[8])
                {
                    _scales[8] = value;
                    GlobalFile.SetChangeFlag(true);
                }
            }
        }

        [TypeConverter(typeof(DBReportSkalaConverter))]
        [PropertyOrder(11)]
        public int Skala10
        {
            get { return _scales[9]; }
            set
            {
                if (value != _scales[9])
                {
                    _scales[9] = value;
                    GlobalFile.SetChangeFlag(true);
                }
            }
        }

        /// <summary>
        /// XSkala has the lowest PropertyOrder value of the eleven scale properties and is stored
        /// apart from the _scales array.
        /// </summary>
        [PropertyOrder(1)]
        [TypeConverter(typeof(DBReportSkalaConverter))]
        public int XSkala
        {
            get { return _xAxisScale; }
            set
            {
                if (value != _xAxisScale)
                {
                    _xAxisScale = value;
                    GlobalFile.SetChangeFlag(true);
                }
            }
        }

        private int[] _scales;
        private int _xAxisScale;
        PropertyDescriptorCollection _propsCollection;
    }

    /// <summary>
    /// Wraps a reflected property descriptor, passing everything through to it except the display
    /// name and error handling on writes.
    /// </summary>
    public class DBReportSkalenPropertyDescriptor : PropertyDescriptor
	{
		/// <summary>
		/// Passing PropDesc to the base constructor carries over its name and attributes, and the
		/// field keeps it for delegation.
		/// </summary>
		public DBReportSkalenPropertyDescriptor(PropertyDescriptor PropDesc) : base(PropDesc)
		{
			_PropDesc = PropDesc;
		}


		public override String Category
		{
			get { return _PropDesc.Category; }
		}

		public override object GetEditor(Type editorBaseType)
		{
			return _PropDesc.GetEditor(editorBaseType);
		}

		/// <summary>
		/// Turns internal property names into localized labels, e.g. "Skala3" becomes the
		/// *SkalaWert text followed by " 3".
		/// </summary>
		public override string DisplayName
		{
			get
			{
				string strPropName = _PropDesc.Name;
				if (strPropName == "Skala1")
				{
					return GlobalFile.Language.GetString("*SkalaWert") + " 1";
				}
				else if (strPropName == "Skala2")
				{
					return GlobalFile.Language.GetString("*SkalaWert") + " 2";
				}
                else if (strPropName == "Skala3")
                {
                    return GlobalFile.Language.GetString("*SkalaWert") + " 3";
                }
                else if (strPropName == "Skala4")
                {
                    return GlobalFile.Language.GetString("*SkalaWert") + " 4";
                }
                else if (strPropName == "Skala5")
                {
                    return GlobalFile.Language.GetString("*SkalaWert") + " 5";
                }
                else if (strPropName == "Skala6")
                {
                    return GlobalFile.Language.GetString("*SkalaWert") + " 6";
                }
                else if (strPropName == "Skala7")
                {
                    return GlobalFile.Language.GetString("*SkalaWert") + " 7";
                }
                else if (strPropName == "Skala8")
                {
                    return GlobalFile.Language.GetString("*SkalaWert") + " 8";
                }
                else if (strPropName == "Skala9")
                {
                    return GlobalFile.Language.GetString("*SkalaWert") + " 9";
                }
                else if (strPropName == "Skala10")
                {
                    return GlobalFile.Language.GetString("*SkalaWert") + " 10";
                }
                else if (strPropName == "XSkala")
                {
                    return GlobalFile.Language.GetString("*SkalaXAxis");
                }
                else
                {
					// Any name not listed above falls back to the raw property name.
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
			get { return _PropDesc.IsReadOnly; }
		}


		public override object GetValue(object component)
		{
			return _PropDesc.GetValue(component);
		}


		public override Type PropertyType
		{
			get { return _PropDesc.PropertyType; }
		}


		public override void ResetValue(object component)
		{
			_PropDesc.ResetValue(component);
		}

		public override bool CanResetValue(object component)
		{
			return _PropDesc.CanResetValue(component);
		}


		/// <summary>
		/// Any exception thrown by the wrapped setter, for example by conversion or the property
		/// itself, is caught and discarded, so the caller gets no error.
		/// </summary>
		public override void SetValue(object component, object value)
		{
			try
			{
				_PropDesc.SetValue(component, value);
			}
			catch (Exception)
			{
			}
		}


		public override bool ShouldSerializeValue(object component)
		{
			return _PropDesc.ShouldSerializeValue(component);
		}
		
		private PropertyDescriptor _PropDesc;
	}
}
