/*
 * Describes one data field by its name, a type label, an optional .NET data type and a maximum
 * length, plus a Selected flag that callers can toggle. GetLanneTecType reduces the data type to a
 * fixed type keyword through its TypeCode, and GetMaxLength returns the stored length unchanged.
 * For example, new FieldInfo("Temp", "float", typeof(double), 0) yields "REAL" and displays as
 * "Temp [float]".
 */
using System;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

namespace ValvoTra
{
	public class FieldInfo
	{
		private bool _selected;
		private string _fieldName;
		private string _fieldType;
		private string _restriction;
		/// <summary>
		/// Stays null when the two-argument constructor is used.
		/// </summary>
		private Type _dataType;
		/// <summary>
		/// Stays zero when the two-argument constructor is used.
		/// </summary>
		private int _maxLength;

		public FieldInfo(string fieldName, string fieldType, Type dataType, int maxLength)
		{
			_fieldName = fieldName;
			_fieldType = fieldType;
			_dataType = dataType;
			_maxLength = maxLength;
			_restriction = string.Empty;
		}

		/// <summary>
		/// Leaves the data type null and the maximum length zero, so GetLanneTecType returns an
		/// empty string for such fields.
		/// </summary>
		public FieldInfo(string fieldName, string fieldType)
		{
			_fieldName = fieldName;
			_fieldType = fieldType;
			_restriction = string.Empty;
		}

		public bool Selected
		{
			get { return _selected; }
			set
			{
				if (value != _selected) _selected = value;
			}
		}

		public String FieldName
		{
			get { return _fieldName; }
		}

		public String FieldType
		{
			get { return _fieldType; }
		}

		public string GetLanneTecType()
		{
			string returnValue;
			try
			{
				// Type.GetTypeCode returns TypeCode.Empty for a null type, so a field without a
				// data type falls into the first case instead of throwing.
				switch (Type.GetTypeCode(_dataType))
				{
						// common types
					case TypeCode.Empty:
						returnValue = string.Empty;
						break;
					// Object covers every type with no primitive code, such as Guid or arrays, so
					// those fields get no keyword.
					case TypeCode.Object:
						returnValue = string.Empty;
						break;
					case TypeCode.DBNull:
						returnValue = string.Empty;
						break;
					case TypeCode.Boolean:
						returnValue = "BOOLEAN";
						break;
					case TypeCode.Char:
						returnValue = "STRING";
						break;
						// num types
					case TypeCode.SByte:
						returnValue = "INTEGER";
						break;
					case TypeCode.Byte:
						returnValue = "BYTE";
						break;
					case TypeCode.Int16:
						returnValue = "INTEGER";
						break;
					case TypeCode.UInt16:
						returnValue = "WORD";
						break;
					// Every 32-bit and 64-bit integer, signed or unsigned, maps to DINT, so the
					// keyword does not tell their widths apart.
					case TypeCode.Int32:
						returnValue = "DINT";
						break;
					case TypeCode.UInt32:
						returnValue = "DINT";
						break;
					case TypeCode.Int64:
						returnValue = "DINT";
						break;
					case TypeCode.UInt64:
						returnValue = "DINT";
						break;
					case TypeCode.Single:
						returnValue = "REAL";
						break;
					case TypeCode.Double:
						returnValue = "REAL";
						break;
						// decimal
					case TypeCode.Decimal:
						returnValue = "REAL";
						break;
						// time and date
					case TypeCode.DateTime:
						returnValue = "STRING";
						break;
						// string
					case TypeCode.String:
						returnValue = "STRING";
						break;
					default:
						returnValue = string.Empty;
						break;
				}
			}
			catch (Exception ex)
			{
				// Any failure is recorded and then cleared in the Visual Basic error state, and
				// the result falls back to an empty string.
				ProjectData.SetProjectError(ex);
				returnValue = string.Empty;
				ProjectData.ClearProjectError();
			}
			return returnValue;
		}

		public int GetMaxLength()
		{
			return _maxLength;
		}

		public override string ToString()
		{
			return _fieldName + " [" + _fieldType + "]";
		}
	}
}
