/*
 * Stores a hierarchy path as a packed bit string and converts it between dotted text, binary form
 * and level operations. Each component is written most significant bit first as a stage code, an
 * ord value with marker bits inserted, and one level bit: 1 where a '/' ends a level and 0 where a
 * '.' continues it. InitFromString, WriteOrd and AppendBits build the bits, and ParseCodeBits,
 * ExtractOrd and GetBits read them back through the CStages tables. Comparisons work directly on
 * the bits, so an ancestor sorts before its descendants. Level data is cached lazily:
 * ParseTheBinary fills m_level and a five-slot ring of level boundaries, SetToAncestor consumes
 * that ring, and truncating methods reset it.
 */
using System;
using System.Text;

namespace Microsoft.SqlServer.Types
{
	internal class OrdPath
	{
		/// <summary>
		/// Separates an ordinary path from a value made by SetToDescendantLimit; equality and
		/// ancestry tests treat the two kinds as different even when their bits match.
		/// </summary>
		public OrdPath.SubType m_subType;

		/// <summary>
		/// Packed bits, most significant bit first in each byte; only the first (m_bitLength + 7) /
		/// 8 bytes are meaningful, and AppendBits stops at 7136 bits, which is 892 * 8.
		/// </summary>
		public byte[] m_bytes;

		/// <summary>
		/// Number of meaningful bits, with 0 meaning the root; the truncating methods clear the
		/// bits after this length in the last used byte, so byte-wise comparisons see zeros there.
		/// </summary>
		public ushort m_bitLength;

		/// <summary>
		/// Count of '/'-ended levels, or uint.MaxValue while not yet computed; GetLevel and
		/// SetToAncestor call ParseTheBinary to fill it.
		/// </summary>
		public uint m_level;

		/// <summary>
		/// How many slots of m_bitOffsets hold valid boundaries, at most 5; once SetToAncestor has
		/// used them all it reparses the shortened bits.
		/// </summary>
		public uint m_parsedLevels;

		/// <summary>
		/// Ring index of the slot that holds the parent's bit length; each step up one level moves
		/// it back one slot, wrapping from 0 to 4.
		/// </summary>
		public uint m_parentBitLengthIndex;

		/// <summary>
		/// Ring of five bit lengths at which levels end; ParseTheBinary presets slot 0 to 0 for the
		/// root.
		/// </summary>
		public ushort[] m_bitOffsets;

		public OrdPath(OrdPath source)
		{
			this.m_bytes = new byte[892];
			this.m_bitOffsets = new ushort[5];
			// Buffers are allocated first because op_Assign copies into them instead of replacing
			// them.
			this.op_Assign(source);
		}

		public OrdPath(byte[] bytes, uint byteLength)
		{
			this.m_bytes = new byte[892];
			this.m_bitOffsets = new ushort[5];
			this.Init(bytes, byteLength);
		}

		public OrdPath(string chDottedString)
		{
			this.m_bytes = new byte[892];
			this.m_bitOffsets = new ushort[5];
			this.InitFromString(chDottedString);
		}

		/// <summary>
		/// Builds a one-level path and sets the level cache exactly as ParseTheBinary would, so
		/// SetToAncestor(1) reaches the root without parsing.
		/// </summary>
		public OrdPath(long rank)
		{
			this.m_subType = OrdPath.SubType.ORDPATH;
			this.m_bytes = new byte[892];
			this.m_bitOffsets = new ushort[5];
			ushort num = 0;
			this.WriteOrd(ref num, rank);
			// The trailing 1 marks the single component as ending a child level.
			this.AppendBits(ref num, 1uL, 1);
			this.m_bitLength = num;
			this.m_level = 1u;
			this.m_parsedLevels = 1u;
			this.m_parentBitLengthIndex = 0u;
			this.m_bitOffsets[0] = 0;
		}

		public OrdPath()
		{
			this.m_subType = OrdPath.SubType.ORDPATH;
			this.m_bitLength = 0;
			this.m_level = 0u;
			this.m_parsedLevels = 0u;
			this.m_bytes = new byte[892];
			this.m_bitOffsets = new ushort[5];
		}

		[global::System.Runtime.CompilerServices.SpecialName]
		public OrdPath op_Assign(OrdPath source)
		{
			// This uses the overloaded != operator, so a source that is equal in subtype and bits
			// leaves this instance unchanged, cached level fields included.
			if (this != source)
			{
				this.m_subType = source.m_subType;
				this.m_level = source.m_level;
				this.m_parentBitLengthIndex = source.m_parentBitLengthIndex;
				this.m_parsedLevels = source.m_parsedLevels;
				this.m_bitLength = source.m_bitLength;
				// The offset ring is copied only when the source holds cached levels; otherwise
				// m_parsedLevels of 0 marks the copied ring as unused anyway.
				if (source.m_parsedLevels > 0u)
				{
					ushort[] bitOffsets = source.m_bitOffsets;
					global::System.Array.Copy(bitOffsets, this.m_bitOffsets, bitOffsets.Length);
				}
				ushort bitLength = this.m_bitLength;
				if (bitLength > 0)
				{
					// Copies only the used bytes, rounded up; 13 bits copies 2 bytes.
					global::System.Array.Copy(source.m_bytes, this.m_bytes, (int)(bitLength + 7) / 8);
				}
			}
			return this;
		}

		/// <summary>
		/// Replaces both buffers with fresh zeroed arrays and leaves the length and level fields as
		/// they are.
		/// </summary>
		public void InitArrays()
		{
			this.m_bytes = new byte[892];
			this.m_bitOffsets = new ushort[5];
		}

		public void Init(byte[] bytes, uint byteLength)
		{
			this.m_subType = OrdPath.SubType.ORDPATH;
			// uint.MaxValue marks the level as unknown until ParseTheBinary runs.
			this.m_level = uint.MaxValue;
			this.m_parsedLevels = 0u;
			if (byteLength > 892u)
			{
				throw new HierarchyIdException(string.Format(ordpathres.Culture, ordpathres.BadOrdpath, new object[0]));
			}
			// ComputeBitLength finds the end of the path at the last set bit of the last byte, so
			// that byte must not be zero.
			if (byteLength > 0u && bytes[(int)byteLength - 1] == 0)
			{
				throw new HierarchyIdException(string.Format(ordpathres.Culture, ordpathres.BadOrdpath, new object[0]));
			}
			global::System.Array.Copy(bytes, this.m_bytes, (int)byteLength);
			this.ComputeBitLength(byteLength);
		}

		[return: global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.U1)]
		public static bool operator ==(OrdPath hid1, OrdPath hid2)
		{
			return ((object)hid1 == null) ? ((object)hid2 == null) : ((object)hid2 != null && hid1.op_Equality(hid2));
		}

		[return: global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.U1)]
		[global::System.Runtime.CompilerServices.SpecialName]
		public bool op_Equality(OrdPath other)
		{
			// A descendant limit never equals an ordinary path, even one with the same bits.
			if (this.m_subType != other.m_subType)
			{
				return false;
			}
			ushort bitLength = this.m_bitLength;
			return bitLength == other.m_bitLength && CExtractor.CompareBits(this.m_bytes, other.m_bytes, (uint)bitLength) == 0;
		}

		[return: global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.U1)]
		public static bool operator !=(OrdPath hid1, OrdPath hid2)
		{
			return !(((object)hid1 == null) ? ((object)hid2 == null) : ((object)hid2 != null && hid1.op_Equality(hid2)));
		}

		[return: global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.U1)]
		[global::System.Runtime.CompilerServices.SpecialName]
		public bool op_Inequality(OrdPath other)
		{
			return !this.op_Equality(other);
		}

		[return: global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.U1)]
		public static bool operator >(OrdPath hid1, OrdPath hid2)
		{
			return hid1.op_GreaterThan(hid2);
		}

		[global::System.Runtime.CompilerServices.SpecialName]
		[return: global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.U1)]
		public bool op_GreaterThan(OrdPath other)
		{
			ushort bitLength = this.m_bitLength;
			ushort bitLength2 = other.m_bitLength;
			// Compares only the shared prefix first. For /1/ against /1/2/ the prefixes match, so
			// the longer one is greater and an ancestor always sorts before its descendants.
			CompareBMP compareBMP = CExtractor.CompareBits(this.m_bytes, other.m_bytes, (uint)((bitLength < bitLength2) ? bitLength : bitLength2));
			if (compareBMP != CompareBMP.x_cmpEq)
			{
				return compareBMP == CompareBMP.x_cmpGt;
			}
			return bitLength > bitLength2;
		}

		[return: global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.U1)]
		public static bool operator <(OrdPath hid1, OrdPath hid2)
		{
			// The other operators are built from op_GreaterThan by swapping or negating it, so all
			// of them agree on a single order.
			return hid2.op_GreaterThan(hid1);
		}

		[return: global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.U1)]
		[global::System.Runtime.CompilerServices.SpecialName]
		public bool op_LessThan(OrdPath other)
		{
			return other.op_GreaterThan(this);
		}

		[return: global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.U1)]
		public static bool operator >=(OrdPath hid1, OrdPath hid2)
		{
			return !hid2.op_GreaterThan(hid1);
		}

		[global::System.Runtime.CompilerServices.SpecialName]
		[return: global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.U1)]
		public bool op_GreaterThanOrEqual(OrdPath other)
		{
			return !other.op_GreaterThan(this);
		}

		[return: global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.U1)]
		public static bool operator <=(OrdPath hid1, OrdPath hid2)
		{
			return !hid1.op_GreaterThan(hid2);
		}

		[return: global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.U1)]
		[global::System.Runtime.CompilerServices.SpecialName]
		public bool op_LessThanOrEqual(OrdPath other)
		{
			return !this.op_GreaterThan(other);
		}

		[return: global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.U1)]
		public bool IsEqual(byte[] bytes, uint byteLength)
		{
			// Compares at byte level, which works because the bits after m_bitLength in the last
			// byte are kept clear.
			uint num = (uint)(this.m_bitLength + 7) / 8u;
			// Two empty paths match without calling CompareBytes.
			return num == byteLength && (num == 0u || CExtractor.CompareBytes(this.m_bytes, bytes, num) == 0);
		}

		/// <summary>
		/// Only the length and cache are reset; the old bytes stay in the buffer but are no longer
		/// counted.
		/// </summary>
		public void SetToRoot()
		{
			this.m_subType = OrdPath.SubType.ORDPATH;
			this.m_bitLength = 0;
			this.m_level = 0u;
			this.m_parsedLevels = 0u;
		}

		[return: global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.U1)]
		public bool IsRoot()
		{
			return this.m_subType == OrdPath.SubType.ORDPATH && this.m_bitLength == 0;
		}

		public uint GetLevel()
		{
			// The level is computed on first request and then cached.
			if (this.m_level == uint.MaxValue)
			{
				this.ParseTheBinary();
			}
			return this.m_level;
		}

		[return: global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.U1)]
		public static bool SetToAncestor(byte[] bytes, ref uint byteLength, uint levelsUp)
		{
			WordTwoBytes wordTwoBytes = default(WordTwoBytes);
			WordTwoBytes wordTwoBytes2 = default(WordTwoBytes);
			if (levelsUp == 0u)
			{
				return true;
			}
			uint num = byteLength;
			// The root has no ancestor.
			if (num == 0u)
			{
				return false;
			}
			uint num2 = num;
			byte b = bytes[(int)num2 - 1];
			int shift;
			// Counts the trailing zero bits of the last byte, so shifting the last two bytes right
			// by shift puts the path's final bit at bit 0; a last byte of 0x58 gives a shift of 3.
			if ((b & 15) != 0)
			{
				if ((b & 3) != 0)
				{
					shift = ((b & 1) != 0) ? 0 : 1;
				}
				else
				{
					shift = ((b & 7) != 0) ? 2 : 3;
				}
			}
			else if ((b & 63) != 0)
			{
				shift = ((b & 31) != 0) ? 4 : 5;
			}
			else
			{
				shift = ((b & 127) != 0) ? 6 : 7;
			}
			// Total bit length of the path, for example 2 bytes with a shift of 3 gives 13.
			ushort num3 = (ushort)((ushort)num * 8u - (uint)shift);
			// Each pass of the outer loop removes one whole level.
			while (num3 != 0)
			{
				byte code;
				do
				{
					if (num2 >= 2u)
					{
						wordTwoBytes.bytes.bHighByte = bytes[(int)num2 - 2];
					}
					else
					{
						// With only one byte left, a high byte of 1 stands in for the bit before
						// the path, so a component that starts at bit 0 reports a code of 1.
						wordTwoBytes.bytes.bHighByte = 1;
					}
					wordTwoBytes.bytes.bLowByte = bytes[(int)num2 - 1];
					wordTwoBytes2.wTwoBytes = (ushort)(wordTwoBytes.wTwoBytes >> shift);
					byte b2 = wordTwoBytes2.bytes.bLowByte;
					// The first three tests recognise short trailing components from fixed
					// patterns in the last eight bits (101 or 001 over five bits, 1100 over six
					// bits). The top bit of each pattern is the bit just before the component,
					// which becomes code.
					byte b3 = (byte)(b2 & 56);
					if (b3 == 40)
					{
						if (num3 < 5)
						{
							throw new HierarchyIdException(string.Format(ordpathres.Culture, ordpathres.BadOrdpath, new object[0]));
						}
						num3 = (ushort)(num3 - 5);
						code = 1;
					}
					else if ((byte)(b2 & 120) == 96)
					{
						if (num3 < 6)
						{
							throw new HierarchyIdException(string.Format(ordpathres.Culture, ordpathres.BadOrdpath, new object[0]));
						}
						num3 = (ushort)(num3 - 6);
						code = 1;
					}
					else if (b3 == 8)
					{
						if (num3 < 5)
						{
							throw new HierarchyIdException(string.Format(ordpathres.Culture, ordpathres.BadOrdpath, new object[0]));
						}
						num3 = (ushort)(num3 - 5);
						code = 0;
					}
					else
					{
						// General case: num4 runs upward from 7 to 14 and num5 runs downward from
						// 6 to 2. Each step tries whichever next candidate has the smaller
						// totalLength, with ties going to the upward run, and the search accepts
						// the first candidate whose starting byte decodes to that stage.
						int num4 = 7;
						int num5 = 6;
						int num6;
						ushort num7;
						do
						{
							if (num4 > 14)
							{
								if (num5 < 2)
								{
									throw new HierarchyIdException(string.Format(ordpathres.Culture, ordpathres.BadOrdpath, new object[0]));
								}
								num6 = num5;
								num5--;
							}
							else if (num5 < 2 || (uint)CStages.stages[num4].totalLength <= (uint)CStages.stages[num5].totalLength)
							{
								num6 = num4;
								num4++;
							}
							else
							{
								num6 = num5;
								num5--;
							}
							if ((uint)num3 < (uint)CStages.stages[num6].totalLength)
							{
								throw new HierarchyIdException(string.Format(ordpathres.Culture, ordpathres.BadOrdpath, new object[0]));
							}
							num7 = (ushort)((uint)num3 - (uint)CStages.stages[num6].totalLength);
							if (num7 == 0)
							{
								// A candidate that would start at bit 0 gets the sentinel high
								// byte, so its code reads 1.
								wordTwoBytes2.bytes.bHighByte = 1;
								wordTwoBytes2.bytes.bLowByte = bytes[0];
							}
							else
							{
								// Otherwise the window starts at bit num7 - 1: that bit lands at
								// bit 8 and the candidate's first eight bits land in the low byte.
								uint num8 = (uint)(num7 - 1);
								uint num9 = num8 >> 3;
								wordTwoBytes.bytes.bHighByte = bytes[(int)num9];
								if (num9 < byteLength - 1u)
								{
									wordTwoBytes.bytes.bLowByte = bytes[(int)num9 + 1];
								}
								wordTwoBytes2.wTwoBytes = (ushort)(wordTwoBytes.wTwoBytes >> (int)(7u - (num8 & 7u)));
							}
						}
						while (CStages.decode[(int)wordTwoBytes2.bytes.bLowByte] != num6);
						num3 = num7;
						// The code is the level bit of the component before the stripped one.
						code = (byte)(wordTwoBytes2.bytes.bHighByte & 1);
					}
					// Recomputes the byte count and shift for the new end; num3 = 13 gives num2 =
					// 2 and shift = 3.
					int num10 = num3 + 7;
					num2 = (uint)(num10 / 8);
					shift = 7 - num10 % 8;
				}
				while (code == 0);
				levelsUp -= 1u;
				if (levelsUp == 0u)
				{
					// Truncates so the path ends with the 1 bit that was read as code, then clears
					// the unused low bits of the last byte.
					byteLength = num2;
					if (shift != 0)
					{
						int num11 = (int)num2 - 1;
						bytes[num11] = (byte)(bytes[num11] & ~((1u << shift) - 1u));
					}
					return true;
				}
			}
			// The bytes and byteLength are written only on success, so a false result leaves them
			// unchanged.
			return false;
		}

		public void SetToAncestor(OrdPathMark mark)
		{
			ushort usBitLength = mark.m_usBitLength;
			// Only ever shortens the path; a mark at or beyond the current length leaves it
			// unchanged.
			if (usBitLength < this.m_bitLength)
			{
				if (usBitLength != 0)
				{
					// For a mark of 13 bits this targets byte 1 and clears its low 3 bits.
					int num = (usBitLength + 7) / 8 - 1;
					byte[] bytes = this.m_bytes;
					bytes[num] = (byte)(bytes[num] & ~((1u << (7 - (usBitLength - 1) % 8)) - 1u));
				}
				this.m_bitLength = usBitLength;
				// The cached boundaries may point past the new end, so the level cache is marked
				// unknown.
				this.m_level = uint.MaxValue;
				this.m_parsedLevels = 0u;
			}
		}

		public void SetToAncestor(uint levelsUp)
		{
			// A descendant limit has no ancestors.
			int num = (this.m_subType == OrdPath.SubType.ORDPATH) ? 1 : 0;
			if (num == 0)
			{
				throw new HierarchyIdException(string.Format(ordpathres.Culture, ordpathres.BadOrdpath, new object[0]));
			}
			if (this.m_level == uint.MaxValue)
			{
				this.ParseTheBinary();
			}
			// levelsUp equal to the level reaches the root; any larger value throws.
			if (levelsUp > this.m_level)
			{
				throw new HierarchyIdException(string.Format(ordpathres.Culture, ordpathres.BadOrdpath, new object[0]));
			}
			while (0u < levelsUp)
			{
				// Once the ring is used up, the bits cut so far are parsed again to refill up to
				// five boundaries.
				if (this.m_parsedLevels == 0u)
				{
					this.ParseTheBinary();
				}
				uint parentBitLengthIndex = this.m_parentBitLengthIndex;
				// The parent's boundary becomes the new length, and the ring index steps back one
				// slot for the next level.
				this.m_bitLength = this.m_bitOffsets[(int)parentBitLengthIndex];
				if (parentBitLengthIndex == 0u)
				{
					this.m_parentBitLengthIndex = 4u;
				}
				else
				{
					this.m_parentBitLengthIndex = (parentBitLengthIndex - 1u);
				}
				this.m_parsedLevels -= 1u;
				this.m_level -= 1u;
				levelsUp -= 1u;
			}
			ushort bitLength = this.m_bitLength;
			// Clears the bits after the new length; for 13 bits, b is 5 and the low 3 bits of byte
			// 1 are cleared.
			int b = bitLength % 8;
			if (b != 0)
			{
				int num3 = bitLength >> 3;
				byte[] bytes = this.m_bytes;
				bytes[num3] = (byte)(bytes[num3] & ~((128 >> (b - 1)) - 1));
			}
		}

		public void SetToDescendantLimit()
		{
			OrdPath.SubType subType = this.m_subType;
			int num = (subType == OrdPath.SubType.ORDPATH) ? 1 : 0;
			if (num == 0)
			{
				throw new HierarchyIdException(string.Format(ordpathres.Culture, ordpathres.BadOrdpath, new object[0]));
			}
			// The root has no bits to increment, so it first becomes a single child component at
			// stage 14's highest ord.
			if (subType == OrdPath.SubType.ORDPATH && this.m_bitLength == 0)
			{
				ushort num2 = 0;
				long highOrd = CStages.stages[14].highOrd;
				this.WriteOrd(ref num2, highOrd);
				this.AppendBits(ref num2, 1uL, 1);
				this.m_bitLength = num2;
			}
			ushort num3 = (ushort)(this.m_bitLength - 1u);
			// For a length of 13 this is bit 12, so byte 1 with mask 0x08.
			byte b = (byte)(128 >> (num3 % 8));
			ushort num4 = (ushort)(num3 >> 3);
			this.m_bytes[num4] += b;
			// A byte that wraps to zero carries into the byte before it; a carry out of byte 0
			// throws.
			if (this.m_bytes[num4] == 0)
			{
				do
				{
					if (num4 == 0)
					{
						throw new HierarchyIdException(string.Format(ordpathres.Culture, ordpathres.BadOrdpath, new object[0]));
					}
					num4 -= 1;
					this.m_bytes[num4] += 1;
				}
				while (this.m_bytes[num4] == 0);
			}
			// After this point IsValid is false and the ancestry tests return false.
			this.m_subType = OrdPath.SubType.DESCENDANT_LIMIT;
		}

		[return: global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.U1)]
		public bool IsAncestorOf(byte[] bytes, uint byteLength, [global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.U1)] bool fSelfIsAncestor)
		{
			ushort bitLength = this.m_bitLength;
			uint num = (uint)((bitLength + 7) / 8);
			if (num > byteLength)
			{
				return false;
			}
			byte[] ownBytes = this.m_bytes;
			if (CExtractor.CompareBits(ownBytes, bytes, bitLength) != 0)
			{
				return false;
			}
			// Same byte count: the bits already match over this length, so differing last bytes
			// mean the other path has extra bits in the shared last byte. For example, 13 bits
			// against 15 bits returns true.
			if (num == byteLength)
			{
				if (num != 0u)
				{
					int num2 = (int)num - 1;
					if (bytes[num2] != ownBytes[num2])
					{
						return true;
					}
				}
				// The two paths are identical, so the result depends on whether a path counts as
				// its own ancestor.
				if (!fSelfIsAncestor)
				{
					return false;
				}
			}
			return true;
		}

		[return: global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.U1)]
		public bool IsAncestorOf(OrdPath descendant, [global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.U1)] bool fSelfIsAncestor)
		{
			if (this.m_subType == OrdPath.SubType.ORDPATH && descendant.m_subType == OrdPath.SubType.ORDPATH)
			{
				ushort bitLength = descendant.m_bitLength;
				ushort bitLength2 = this.m_bitLength;
				// The descendant must be no shorter than this path, equal length counts only when
				// fSelfIsAncestor is set, and the shorter length must match bit for bit.
				return bitLength >= bitLength2 && (bitLength != bitLength2 || fSelfIsAncestor) && CExtractor.CompareBits(this.m_bytes, descendant.m_bytes, (uint)bitLength2) == 0;
			}
			return false;
		}

		[return: global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.U1)]
		public bool IsAncestorOfPath(OrdPath descendant, [global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.U1)] bool fSelfIsAncestor)
		{
			return this.IsAncestorOf(descendant, fSelfIsAncestor);
		}

		[return: global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.U1)]
		public bool IsValid()
		{
			return this.m_subType == OrdPath.SubType.ORDPATH;
		}

		[return: global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.U1)]
		public bool IsDescendantLimit()
		{
			return OrdPath.SubType.DESCENDANT_LIMIT == this.m_subType;
		}

		public byte[] GetBinary(ref uint byteLength)
		{
			// Returns the internal buffer itself, so only the first byteLength bytes are
			// meaningful and later changes to this path also change what the caller holds.
			byteLength = (uint)((int)(this.m_bitLength + 7) / 8);
			return this.m_bytes;
		}

		public override string ToString()
		{
			// Decodes one component at a time until the full bit length is consumed, printing each
			// ord followed by '/' or '.' from its level bit. The root prints "/", and a path built
			// from "1.2" prints "/1.2/".
			StringBuilder stringBuilder = new StringBuilder("/");
			ushort bitLength = this.m_bitLength;
			if (bitLength != 0)
			{
				ushort num = 0;
				do
				{
					SComponent sComponent = default(SComponent);
					OrdPath.levelType levelType = OrdPath.levelType.CHILD_LEVEL;
					this.ExtractComponent(ref num, ref sComponent, ref levelType);
					stringBuilder.Append(sComponent.ord);
					stringBuilder.Append((levelType == OrdPath.levelType.CHILD_LEVEL) ? "/" : ".");
				}
				while ((uint)num < (uint)this.m_bitLength);
			}
			return stringBuilder.ToString();
		}

		/// <summary>
		/// Records the current length so SetToAncestor(OrdPathMark) can cut back to it later.
		/// </summary>
		public OrdPathMark GetMark()
		{
			OrdPathMark result = default(OrdPathMark);
			result.m_usBitLength = this.m_bitLength;
			return result;
		}

		public void ComputeBitLength(uint byteLength)
		{
			// Drops the trailing zero bits but keeps the last set bit as part of the path; 2 bytes
			// ending in 0x58 give 16 - 3 = 13 bits.
			ushort num = (ushort)((ushort)byteLength * 8u);
			if (byteLength != 0u)
			{
				byte b = this.m_bytes[(int)byteLength - 1];
				byte b2 = 1;
				if ((b & 1) == 0)
				{
					do
					{
						num = (ushort)(num - 1);
						b2 = (byte)((uint)b2 << 1);
					}
					while ((byte)(b2 & b) == 0);
				}
			}
			this.m_bitLength = num;
		}

		public void GetBits(ushort startBit, ushort nBits, ref ulong bits)
		{
			// Reading past the path's end throws instead of returning stale buffer bits.
			if (startBit + nBits > this.m_bitLength)
			{
				throw new HierarchyIdException(string.Format(ordpathres.Culture, ordpathres.BadOrdpath, new object[0]));
			}
			int num = startBit % 8;
			int num2 = 8 - num;
			int num3 = (nBits < num2) ? nBits : num2;
			int num4 = startBit >> 3;
			// Takes the bits of the first, partial byte, right-aligned, then ORs in whole bytes
			// and a final partial byte. For byte 0xB4 with startBit 2 and nBits 3, the result is
			// 110, which is 6.
			bits = (((ulong)this.m_bytes[num4] >> (8 - num3 - num)) & (ulong)((1 << num3) - 1)) << (nBits - num3);
			num4++;
			int num5 = nBits - num3;
			if (num5 > 0)
			{
				int num6 = num5 - 8;
				int num7 = 8 - num5;
				do
				{
					if (num5 >= 8)
					{
						bits |= (ulong)this.m_bytes[num4] << num6;
					}
					else
					{
						bits |= (ulong)this.m_bytes[num4] >> num7;
					}
					num4++;
					num5 -= 8;
					num6 -= 8;
					num7 += 8;
				}
				while (num5 > 0);
			}
		}

		public void AppendBits(ref ushort bitOffset, ulong x, ushort nBits)
		{
			if (nBits != 0)
			{
				ushort num = bitOffset;
				// 7136 bits is the capacity of the 892-byte buffer.
				if (num + nBits > 7136)
				{
					throw new HierarchyIdException(string.Format(ordpathres.Culture, ordpathres.ResultTooLong, new object[]
					{
						"GetDescendant"
					}));
				}
				int num2 = num % 8;
				int num3 = 8 - num2;
				int num4 = (nBits < num3) ? nBits : num3;
				int num5 = num >> 3;
				int num6 = nBits - num4;
				int num7 = 8 - num4 - num2;
				// Keeps the num2 bits already in the first byte and clears everything after the
				// newly written bits. With bitOffset 3, x of 5 and nBits 3, bits 3 to 5 become 101
				// and bits 6 to 7 are cleared.
				this.m_bytes[num5] = (byte)((this.m_bytes[num5] & (((1 << num2) - 1) << num3)) | ((byte)((x >> num6) << num7) & (byte)(((1 << num4) - 1) << num7)));
				num5++;
				if (num6 > 0)
				{
					int num8 = num6 - 8;
					int num9 = 8 - num6;
					do
					{
						ulong num10;
						if (num6 > 8)
						{
							num10 = x >> num8;
						}
						else
						{
							num10 = x << num9;
						}
						// Later bytes are written whole, so the bits after the new end in the last
						// byte come out as zero.
						this.m_bytes[num5] = (byte)num10;
						num5++;
						num6 -= 8;
						num8 -= 8;
						num9 += 8;
					}
					while (num6 > 0);
				}
				bitOffset = (ushort)(bitOffset + nBits);
			}
		}

		public void ParseCodeBits(ref ushort startBit, ref uint stage)
		{
			ushort bitLength = this.m_bitLength;
			ushort num = startBit;
			if (bitLength == num)
			{
				throw new HierarchyIdException(string.Format(ordpathres.Culture, ordpathres.BadOrdpath, new object[0]));
			}
			// Near the end fewer than eight bits remain; they are left-aligned and zero-padded
			// before the table lookup.
			int remaining = bitLength - num;
			ushort num2 = (ushort)((remaining < 8) ? remaining : 8);
			ulong bits = 0uL;
			this.GetBits(num, num2, ref bits);
			byte b = (byte)((uint)bits << (8 - num2));
			uint num3 = (uint)CStages.decode[(int)b];
			stage = num3;
			// 255 in the decode table means the bits start no known stage.
			if (num3 == 255u)
			{
				throw new HierarchyIdException(string.Format(ordpathres.Culture, ordpathres.BadOrdpath, new object[0]));
			}
			// Only the code bits are consumed; the ord bits follow at the new startBit.
			startBit = (ushort)((uint)CStages.stages[(int)num3].codeLength + (uint)startBit);
		}

		public void ExtractComponent(ref ushort bitOffset, ref SComponent component, ref OrdPath.levelType type)
		{
			uint num = 0u;
			this.ParseCodeBits(ref bitOffset, ref num);
			ulong b = 0uL;
			switch (num)
			{
			// Stages 0 and 1 are the codes written by WriteNamespacePrefix and WriteAttribute, so
			// they are not valid here.
			case 0u:
			case 1u:
				throw new HierarchyIdException(string.Format(ordpathres.Culture, ordpathres.BadOrdpath, new object[0]));
			}
			component.type = SComponent.ESType.ORD_COMPONENT;
			this.ExtractOrd(ref bitOffset, num, ref component.ord);
			this.GetBits(bitOffset, 1, ref b);
			bitOffset += 1;
			OrdPath.levelType levelType = (b == 1uL) ? OrdPath.levelType.CHILD_LEVEL : OrdPath.levelType.FAKE_LEVEL;
			type = levelType;
			if (component.type == SComponent.ESType.ORD_COMPONENT && levelType == OrdPath.levelType.FAKE_LEVEL)
			{
				// Components followed by '.' were stored one higher by WriteComponent and
				// WriteOrdComponent; subtracting 1 restores the written value.
				component.ord -= 1L;
			}
		}

		public void ExtractOrdComponent(ref ushort bitOffset, ref long ord, ref OrdPath.levelType type)
		{
			uint num = 0u;
			this.ParseCodeBits(ref bitOffset, ref num);
			// As in ExtractComponent, stages 0 and 1 are rejected.
			if (num < 2u)
			{
				throw new HierarchyIdException(string.Format(ordpathres.Culture, ordpathres.BadOrdpath, new object[0]));
			}
			this.ExtractOrd(ref bitOffset, num, ref ord);
			ulong b = 0uL;
			this.GetBits(bitOffset, 1, ref b);
			bitOffset += 1;
			OrdPath.levelType levelType = (b == 1uL) ? OrdPath.levelType.CHILD_LEVEL : OrdPath.levelType.FAKE_LEVEL;
			type = levelType;
			if (levelType == OrdPath.levelType.FAKE_LEVEL)
			{
				ord -= 1L;
			}
		}

		public void ExtractOrdComponentFake(OrdPath parent, [global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.U1)] bool fLeft, ref ushort bitOffset, ref long ord, ref OrdPath.levelType type)
		{
			this.ExtractOrdComponent(ref bitOffset, ref ord, ref type);
			// '.' components may appear anywhere, but a '/' component must be the last one; child1
			// or child2 names the failing argument.
			if (type == OrdPath.levelType.CHILD_LEVEL && bitOffset != this.m_bitLength)
			{
				string text = fLeft ? "child1" : "child2";
				throw new HierarchyIdException(string.Format(ordpathres.Culture, ordpathres.NotAChild, new object[]
				{
					text,
					this,
					parent
				}));
			}
		}

		public void ExtractOrd(ref ushort bitOffset, uint stage, ref long ord)
		{
			ulong num = 0uL;
			// Reads the stage's full expanded ord field and moves the offset past it.
			this.GetBits(bitOffset, CStages.stages[(int)stage].ordLengthExpanded, ref num);
			bitOffset = (ushort)((uint)CStages.stages[(int)stage].ordLengthExpanded + (uint)bitOffset);
			if (CStages.stages[(int)stage].ordLengthExpanded > 3U)
			{
				if (CStages.stages[(int)stage].ordLengthExpanded > 5U)
				{
					if (CStages.stages[(int)stage].ordLengthExpanded > 9U)
					{
						if (CStages.stages[(int)stage].ordLengthExpanded > 16U)
						{
							if (CStages.stages[(int)stage].ordLengthExpanded > 38U)
							{
								// Each step keeps the bits below its mask and shifts the higher
								// bits down by one, which drops the marker bit at position 38,
								// then 16, 9, 5 and 3. This undoes WriteOrd; for example, 13
								// (1101) comes back as 5.
								num = ((((num >> 1) ^ num) & 274877906943UL) ^ num >> 1);
							}
							num = ((((num >> 1) ^ num) & 65535UL) ^ num >> 1);
						}
						num = ((((num >> 1) ^ num) & 511UL) ^ num >> 1);
					}
					num = ((((num >> 1) ^ num) & 31UL) ^ num >> 1);
				}
				num = ((((num >> 1) ^ num) & 7UL) ^ num >> 1);
			}
			// Ords are stored as offsets from the stage's lowOrd.
			ord = CStages.stages[(int)stage].lowOrd + (long)num;
		}

		public void WriteComponent(ref ushort bitOffset, ref SComponent component, OrdPath.levelType type)
		{
			SComponent.ESType type2 = component.type;
			// Ord components carry a level bit; prefix and attribute components use their own
			// layouts, and any other type writes nothing.
			if (type2 != SComponent.ESType.ORD_COMPONENT)
			{
				if (type2 != SComponent.ESType.NAMESPACE_PREFIX_COMPONENT)
				{
					if (type2 == SComponent.ESType.ATTRIBUTE_COMPONENT)
					{
						this.WriteAttribute(ref bitOffset, component.ord, component.lNID);
					}
				}
				else
				{
					this.WriteNamespacePrefix(ref bitOffset, component.ord, component.lNID);
				}
			}
			else
			{
				long num = component.ord;
				if (type == OrdPath.levelType.FAKE_LEVEL)
				{
					num += 1L;
				}
				this.WriteOrd(ref bitOffset, num);
				this.AppendBits(ref bitOffset, unchecked((ulong)((type == OrdPath.levelType.CHILD_LEVEL) ? 1UL : 0UL)), 1);
			}
		}

		public void WriteNamespacePrefix(ref ushort bitOffset, long ord, int lNID)
		{
			// Layout: stage 0 code, ord + 1 with a 0 level bit, then lNID with a 1 level bit.
			this.AppendBits(ref bitOffset, (uint)CStages.stages[0].code, CStages.stages[0].codeLength);
			this.WriteOrd(ref bitOffset, ord + 1L);
			this.AppendBits(ref bitOffset, 0uL, 1);
			this.WriteOrd(ref bitOffset, (long)lNID);
			this.AppendBits(ref bitOffset, 1uL, 1);
		}

		public void WriteAttribute(ref ushort bitOffset, long ord, int lNID)
		{
			// Same layout as WriteNamespacePrefix, with the stage 1 code.
			this.AppendBits(ref bitOffset, (uint)CStages.stages[1].code, CStages.stages[1].codeLength);
			this.WriteOrd(ref bitOffset, ord + 1L);
			this.AppendBits(ref bitOffset, 0uL, 1);
			this.WriteOrd(ref bitOffset, (long)lNID);
			this.AppendBits(ref bitOffset, 1uL, 1);
		}

		public void WriteOrd(ref ushort bitOffset, long ord)
		{
			// Values outside the range from stage 2's lowOrd to stage 14's highOrd are passed to
			// CExtractor.ReportError.
			if (ord < CStages.stages[2].lowOrd || ord > CStages.stages[14].highOrd)
			{
				CExtractor.ReportError(0, 5, 0, 1);
			}
			uint num = CExtractor.FindStage(ord);
			this.AppendBits(ref bitOffset, (uint)CStages.stages[num].code, CStages.stages[num].codeLength);
			// Only the offset within the chosen stage is stored.
			long num2 = ord - CStages.stages[num].lowOrd;
			if (CStages.stages[num].ordLengthExpanded > 3U)
			{
				// Inserts a 1 bit at position 3, so an offset of 5 (101) becomes 13 (1101). Longer
				// stages then insert 0 bits at positions 5, 9, 16 and 38 in that order. Going from
				// low to high matters, because each position refers to the value after the earlier
				// insertions.
				num2 = (num2 & 7L | 8L) | (num2 & -8L) << 1;
				if (CStages.stages[num].ordLengthExpanded > 5U)
				{
					num2 = (num2 & 31L) | (num2 & -32L) << 1;
					if (CStages.stages[num].ordLengthExpanded > 9U)
					{
						num2 = (num2 & 511L) | (num2 & -512L) << 1;
						if (CStages.stages[num].ordLengthExpanded > 16U)
						{
							num2 = (num2 & 65535L) | (num2 & -65536L) << 1;
							if (CStages.stages[num].ordLengthExpanded > 38U)
							{
								num2 = (num2 & 274877906943L) | (num2 & -274877906944L) << 1;
							}
						}
					}
				}
			}
			this.AppendBits(ref bitOffset, (ulong)num2, CStages.stages[num].ordLengthExpanded);
		}

		public void WriteOrdComponent(ref ushort bitOffset, long ord, OrdPath.levelType type)
		{
			// '.' components are stored one higher, matching the subtraction in
			// ExtractOrdComponent.
			if (type == OrdPath.levelType.FAKE_LEVEL)
			{
				ord += 1L;
			}
			this.WriteOrd(ref bitOffset, ord);
			this.AppendBits(ref bitOffset, (ulong)((type == OrdPath.levelType.CHILD_LEVEL) ? 1UL : 0UL), 1);
		}

		public void ParseTheBinary()
		{
			if (this.m_bitLength == 0)
			{
				this.m_level = 0u;
				return;
			}
			uint num = this.m_parsedLevels;
			// The ring already holds a consistent parse, so parsing is skipped; a full ring of
			// five is also kept as is.
			if (num >= 1u && this.m_parentBitLengthIndex == num - 1u && this.m_bitOffsets[0] == 0)
			{
				return;
			}
			if (num == 5u)
			{
				return;
			}
			this.m_level = 1u;
			this.m_bitOffsets[0] = 0;
			int num2 = 0;
			byte b = CStages.decode[(int)this.m_bytes[0]];
			// Starting at -1 makes num3, after each totalLength is added, the index of the
			// component's last bit, which is its level bit.
			int num3 = -1;
			ushort bitLength = this.m_bitLength;
			int num4 = bitLength - 1;
			int num5 = (bitLength + 7) / 8;
			WordTwoBytes wordTwoBytes = default(WordTwoBytes);
			WordTwoBytes wordTwoBytes2 = default(WordTwoBytes);
			bool reachedEnd = false;
			while (b != 255)
			{
				if (b < 2)
				{
					throw new HierarchyIdException(string.Format(ordpathres.Culture, ordpathres.BadOrdpath, new object[0]));
				}
				num3 += CStages.stages[(int)b].totalLength;
				// The final component is never recorded as a boundary, so the last slot written
				// belongs to the parent.
				if (num3 >= num4)
				{
					reachedEnd = true;
					break;
				}
				int num6 = num3 >> 3;
				wordTwoBytes.bytes.bHighByte = this.m_bytes[num6];
				if (num6 + 1 < num5)
				{
					wordTwoBytes.bytes.bLowByte = this.m_bytes[num6 + 1];
				}
				else
				{
					wordTwoBytes.bytes.bLowByte = 0;
				}
				// Puts the level bit at num3 into bit 8 and the next component's first eight bits
				// into the low byte.
				ushort num7 = (ushort)(wordTwoBytes.wTwoBytes >> (~num3 & 7));
				wordTwoBytes2.wTwoBytes = num7;
				b = CStages.decode[(int)wordTwoBytes2.bytes.bLowByte];
				if ((num7 & 256) != 0)
				{
					num2++;
					if (num2 == 5)
					{
						num2 = 0;
						this.m_level += 5u;
					}
					// The boundary stored is the length of the path up to and including that level
					// bit.
					this.m_bitOffsets[num2] = (ushort)(num3 + 1);
				}
				wordTwoBytes = default(WordTwoBytes);
				wordTwoBytes2 = default(WordTwoBytes);
			}
			if (!reachedEnd)
			{
				throw new HierarchyIdException(string.Format(ordpathres.Culture, ordpathres.BadOrdpath, new object[0]));
			}
			// The last component must end exactly on the final bit.
			if (num3 != num4)
			{
				throw new HierarchyIdException(string.Format(ordpathres.Culture, ordpathres.BadOrdpath, new object[0]));
			}
			// The level is 1 plus the number of boundaries. For two levels with the first level
			// bit at bit 9, slot 1 holds 10, the level is 2 and the parent index is 1.
			this.m_level += (uint)num2;
			this.m_parsedLevels = (this.m_level < 5u) ? this.m_level : 5u;
			this.m_parentBitLengthIndex = (uint)num2;
		}

		public void InitFromString(string chDottedString)
		{
			OrdPath.levelType levelType = OrdPath.levelType.CHILD_LEVEL;
			uint length = (uint)chDottedString.Length;
			bool flag = false;
			uint num = 0u;
			ushort num2 = 0;
			this.m_subType = OrdPath.SubType.ORDPATH;
			this.m_level = 0u;
			this.m_parsedLevels = 0u;
			this.m_bitLength = 0;
			while (num < length)
			{
				bool flag2 = false;
				if (chDottedString[(int)num] == '-')
				{
					flag2 = true;
					num += 1u;
				}
				long num3 = 0L;
				uint num4 = num;
				// At most 18 digits are read per number; a 19th digit is then treated as an
				// unknown separator and rejected.
				uint num7 = (num + 18u < length) ? (num + 18u) : length;
				while (num < num7 && char.IsDigit(chDottedString[(int)num]))
				{
					// A digit after a leading zero is rejected, so "0" is accepted and "05" is
					// not.
					if (num4 != num && num3 == 0L)
					{
						throw new HierarchyIdException(string.Format(ordpathres.Culture, ordpathres.BadOrdpathString, new object[]
						{
							"/" + chDottedString + "/"
						}));
					}
					num3 = (int)char.GetNumericValue(chDottedString[(int)num]) + num3 * 10L;
					num += 1u;
				}
				// Having no digits at all is an error; this covers a leading '/', "//" and a lone
				// '-'.
				if (num == num4)
				{
					flag = true;
					break;
				}
				if (flag2)
				{
					num3 = -num3;
					// "-0" is rejected.
					if (num3 == 0L)
					{
						throw new HierarchyIdException(string.Format(ordpathres.Culture, ordpathres.BadOrdpathString, new object[]
						{
							"/" + chDottedString + "/"
						}));
					}
				}
				if (num == length)
				{
					levelType = OrdPath.levelType.CHILD_LEVEL;
					this.m_level += 1u;
				}
				else
				{
					switch (chDottedString[(int)num])
					{
					case '.':
						levelType = OrdPath.levelType.FAKE_LEVEL;
						break;
					case '/':
						levelType = OrdPath.levelType.CHILD_LEVEL;
						this.m_level += 1u;
						break;
					default:
						flag = true;
						break;
					}
					// A separator as the last character is an error, so "1/" is rejected.
					num += 1u;
					if (num == length)
					{
						flag = true;
						break;
					}
				}
				if (flag)
				{
					break;
				}
				// HierarchyIdException from encoding, such as the AppendBits length limit, is
				// reported as a bad path string.
				try
				{
					this.WriteOrdComponent(ref num2, num3, levelType);
				}
				catch (HierarchyIdException)
				{
					throw new HierarchyIdException(string.Format(ordpathres.Culture, ordpathres.BadOrdpathString, new object[]
					{
						"/" + chDottedString + "/"
					}));
				}
				// A '@' right after a separator is rejected here.
				if (num < length && chDottedString[(int)num] == '@')
				{
					throw new HierarchyIdException(string.Format(ordpathres.Culture, ordpathres.BadOrdpathString, new object[]
					{
						"/" + chDottedString + "/"
					}));
				}
			}
			this.m_bitLength = num2;
			if (flag)
			{
				throw new HierarchyIdException(string.Format(ordpathres.Culture, ordpathres.BadOrdpathString, new object[]
				{
					"/" + chDottedString + "/"
				}));
			}
		}

		public enum SubType
		{
			/// <summary>
			/// Set only by SetToDescendantLimit.
			/// </summary>
			DESCENDANT_LIMIT = 1,
			ORDPATH = 0
		}

		public enum levelType
		{
			/// <summary>
			/// CHILD_LEVEL is written as a 1 bit and prints as '/'; FAKE_LEVEL is written as a 0
			/// bit, prints as '.', and its ord is stored one higher.
			/// </summary>
			CHILD_LEVEL,
			FAKE_LEVEL
		}
	}
}
