/*
 * Works out, for one field and address role, which bit counts and offsets a process variable may
 * use. The main constructor derives these from the field's concrete type, and the other
 * constructors take them directly from the caller. Callers read the results through the get
 * properties, and the equality operators compare two instances by bit count and offset only.
 */
using Microsoft.VisualBasic.CompilerServices;

namespace ValvoTra
{
	public class PVRestrictions
	{
		private Feld @field;

		private OffsetMode allowedOffset;

		private BitCountMode allowedBitCount;

		private SpecialSelectionMode specialSelection;

		private AdressTyp aTyp;

		private int lBorder;

		private int uBorder;

		/// <summary>
		/// Only this constructor sets field and aTyp and derives the modes. lBorder stays 0, and
		/// uBorder stays 0 unless getAllowedValues sets it.
		/// </summary>
		public PVRestrictions(Feld f, AdressTyp typ)
		{
			field = f;
			aTyp = typ;
			getAllowedValues();
		}

		/// <summary>
		/// Field and address type stay unset here, so getField returns null.
		/// </summary>
		public PVRestrictions(OffsetMode off, BitCountMode bit)
		{
			allowedBitCount = bit;
			allowedOffset = off;
		}

		public PVRestrictions(OffsetMode off, BitCountMode bit, SpecialSelectionMode specialSelection)
		{
			allowedBitCount = bit;
			allowedOffset = off;
			this.specialSelection = specialSelection;
		}

		public PVRestrictions(OffsetMode off, BitCountMode bit, int lBorder, int uBorder)
		{
			allowedBitCount = bit;
			allowedOffset = off;
			this.lBorder = lBorder;
			this.uBorder = uBorder;
		}

		/// <summary>
		/// The first matching type test wins, so branch order matters. A status address gets
		/// ZeroOr16Only and zeroOnly whatever the field is. Any field type not listed falls back to
		/// BitCount16 with a free offset.
		/// </summary>
		private void getAllowedValues()
		{
			if (aTyp == AdressTyp.Statusadresse)
			{
				allowedBitCount = BitCountMode.ZeroOr16Only;
				allowedOffset = OffsetMode.zeroOnly;
			}
			else
			{
				checked
				{
					if (field is Feld_Dezimal || field is Feld_AnalogBalken || field is Skala)
					{
						// Feld_Dezimal also matches this branch and is then raised to BitCount64,
						// while the other two types keep BitCount32.
						allowedBitCount = BitCountMode.BitCount32;
						if (field is Feld_Dezimal)
						{
							allowedBitCount = BitCountMode.BitCount64;
						}
						allowedOffset = OffsetMode.free;
						return;
					}
					if (field is Feld_ASCII || field is Feld_LinienAnimation || field is Feld_Protokollblock || field is Feld_Chart)
					{
						allowedBitCount = BitCountMode.WordSelection;
						allowedOffset = OffsetMode.zeroOnly;
						int gruppe = -1;
						int pv = -1;
						// gruppe and pv stay -1 unless this is the main address of a Feld_ASCII
						// that has an address, so the upper border is computed only in that case.
						if (aTyp == AdressTyp.Hauptadresse && field is Feld_ASCII && ((Feld_ASCII)field).Adresse != null)
						{
							gruppe = ((Feld_ASCII)field).Adresse.GR;
							pv = ((Feld_ASCII)field).Adresse.PV;
						}
						if (gruppe > -1 && pv > -1)
						{
							byte variablenTyp = GlobalFile.glbProject.VDF[gruppe, pv].VariablenTyp;
							if (variablenTyp == 8)
							{
								int arrayIndex = 0;
								if (field is Feld_ASCII)
								{
									arrayIndex = ((Feld_ASCII)field).Hauptadresse_ArrayIndex;
								}
								if (field is Feld_Chart)
								{
									arrayIndex = ((Feld_Chart)field).Hauptadresse_ArrayIndex;
								}
								// Anzahl + 1 elements exist, and the border counts those from the
								// array index onward. For example, Anzahl 9 and index 3 give 10 -
								// 3 = 7.
								int anzahl = GlobalFile.glbProject.VDF[gruppe, pv].Anzahl + 1;
								uBorder = anzahl - arrayIndex;
							}
						}
					}
					else if (field is Feld_Taster)
					{
						// For any other address type, allowedBitCount keeps its default value,
						// while the offset is still set to free.
						switch (aTyp)
						{
						case AdressTyp.Hauptadresse:
							allowedBitCount = BitCountMode.ZeroAndOneOnly;
							break;
						case AdressTyp.Nebenadresse:
							allowedBitCount = BitCountMode.BitCount16;
							break;
						}
						allowedOffset = OffsetMode.free;
					}
					else if (field is DBReportPro)
					{
						// For any address type other than these two, both modes keep their default
						// values.
						switch (aTyp)
						{
						case AdressTyp.Hauptadresse:
							allowedBitCount = BitCountMode.WordSelection;
							allowedOffset = OffsetMode.zeroOnly;
							break;
						case AdressTyp.Nebenadresse:
							allowedBitCount = BitCountMode.BitCount32;
							allowedOffset = OffsetMode.free;
							break;
						}
					}
					else if (field is Feld_LinienDiagramm)
					{
						switch (aTyp)
						{
						case AdressTyp.Hauptadresse:
							allowedBitCount = BitCountMode.WordSelection;
							break;
						case AdressTyp.Nebenadresse:
							allowedBitCount = BitCountMode.BitCount32;
							break;
						}
						allowedOffset = OffsetMode.zeroOnly;
					}
					else if (field is Feld_Zeit || field is Feld_Datum || field is Feld_Tabelle)
					{
						allowedBitCount = BitCountMode.ZeroOr16Only;
						allowedOffset = OffsetMode.zeroOnly;
					}
					else if (field is Feld_BitSchalter)
					{
						allowedBitCount = BitCountMode.BitCount16;
						allowedOffset = OffsetMode.zeroOnly;
					}
					else
					{
						allowedBitCount = BitCountMode.BitCount16;
						allowedOffset = OffsetMode.free;
					}
				}
			}
		}

		/// <summary>
		/// Two null references are equal, and one null is unequal to anything. Borders, field,
		/// address type and special selection are not compared, so instances that differ only in
		/// those are equal.
		/// </summary>
		public static bool operator ==(PVRestrictions res1, PVRestrictions res2)
		{
			if (res1 is null || res2 is null) return res1 is null && res2 is null;
			return res1.allowedBitCount == res2.allowedBitCount && res1.allowedOffset == res2.allowedOffset;
		}

		public static bool operator !=(PVRestrictions res1, PVRestrictions res2)
		{
			return !(res1 == res2);
		}

		public OffsetMode getOffset
		{
			get
			{
				return allowedOffset;
			}
		}

		public BitCountMode getBitCount
		{
			get
			{
				return allowedBitCount;
			}
		}

		public Feld getField
		{
			get
			{
				return field;
			}
		}

		public AdressTyp getAdressType
		{
			get
			{
				return aTyp;
			}
		}

		public int getUBorder
		{
			get
			{
				return uBorder;
			}
		}

		public int getLBorder
		{
			get
			{
				return lBorder;
			}
		}

		public SpecialSelectionMode getSpecialSelection
		{
			get
			{
				return specialSelection;
			}
		}
	}
}
