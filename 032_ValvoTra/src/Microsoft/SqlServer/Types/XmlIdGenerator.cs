/*
 * Produces a run of new child paths under a parent, placed after an optional left sibling and
 * before an optional right sibling. Init checks the siblings against the parent and finds where
 * their components first differ. From that it seeds one (ord, bit offset) slot and an exclusive
 * right limit. GetNextID then raises that ord, writes it into a shared OrdPath buffer and trims
 * the length. Init must run before GetNextID, and every call returns that same buffer rewritten in
 * place.
 */
namespace Microsoft.SqlServer.Types
{
	internal class XmlIdGenerator
	{
		private static readonly int x_cMAX_XMLDT_Depth = 128;
		private readonly OrdPath m_ordpathCurrent = new OrdPath();
		private ushort m_ordcount;
		/// <summary>
		/// Exclusive bound for the next ord. stages[14].highOrd + 1, one past the largest encodable
		/// ord, means no right sibling limits it.
		/// </summary>
		private long m_rightLimit;
		/// <summary>
		/// Slots of ord and bit offset where ords are written. Slot m_ordcount - 1 is the active
		/// one, and Init leaves slot 0 active.
		/// </summary>
		private XmlIdGenerator.Ord[] m_ords;
		private OrdPathMark m_omParent;
		private bool m_fFakeLevelGenerated;
		private long m_rightLimit2;
		private bool m_fHaveNextID;
		private struct Ord
		{
			public long ord;
			public ushort bitOffset;
		}
		public XmlIdGenerator()
		{
			m_ords = new XmlIdGenerator.Ord[x_cMAX_XMLDT_Depth + 1];
		}
		public void Init(OrdPath pordpathParent, OrdPath pordpathLeft, OrdPath pordpathRight)
		{
			OrdPath.levelType levelType = default(OrdPath.levelType);
			OrdPath.levelType levelType2 = default(OrdPath.levelType);
			ushort usSegmentEndRoot = 0;
			ushort usSegmentEnd = 0;
			long ord = 0L;
			OrdPath.levelType levelType3 = default(OrdPath.levelType);
			long ord2 = 0L;
			OrdPath.levelType levelType4 = default(OrdPath.levelType);
			bool flag = false;
			bool flag2 = false;
			// A sibling counts as a bound only when its subType is SCHEMA; a parent is then
			// required and must be its ancestor.
			if (pordpathLeft != null && pordpathLeft.m_subType == OrdPath.subType.SCHEMA)
			{
				if (pordpathParent == null)
				{
					throw new HierarchyIdException(string.Format(ordpathres.Culture, ordpathres.BadOrdpath, new object[0]));
				}
				if (pordpathParent.IsAncestorOf(pordpathLeft, false))
				{
					ushort bitLength = pordpathParent.m_bitLength;
					SComponent sComponent = default(SComponent);
					pordpathLeft.ExtractComponent(ref bitLength, ref sComponent, ref levelType);
					flag = true;
				}
				else
				{
					throw new HierarchyIdException(string.Format(ordpathres.Culture, ordpathres.NotAChild, new object[]
					{
						"child1",
						pordpathLeft,
						pordpathParent
					}));
				}
			}
			if (pordpathRight != null && pordpathRight.m_subType == OrdPath.subType.SCHEMA)
			{
				if (pordpathParent == null)
				{
					throw new HierarchyIdException(string.Format(ordpathres.Culture, ordpathres.BadOrdpath, new object[0]));
				}
				if (pordpathParent.IsAncestorOf(pordpathRight, false))
				{
					ushort bitLength2 = pordpathParent.m_bitLength;
					SComponent sComponent = default(SComponent);
					pordpathRight.ExtractComponent(ref bitLength2, ref sComponent, ref levelType2);
					flag2 = true;
				}
				else
				{
					throw new HierarchyIdException(string.Format(ordpathres.Culture, ordpathres.NotAChild, new object[]
					{
						"child2",
						pordpathRight,
						pordpathParent
					}));
				}
			}
			// Starts with no right bound and no active slot; each branch below seeds slot 0, and
			// m_ordcount becomes 1 at the end.
			m_rightLimit = CStages.stages[14].highOrd + 1L;
			m_ordcount = 0;
			if (flag)
			{
				if (flag2)
				{
					usSegmentEndRoot = pordpathParent.m_bitLength;
					usSegmentEnd = usSegmentEndRoot;
					ushort rgbitOffset;
					// Walks both siblings one component at a time from the parent's end, with
					// rgbitOffset holding where the left sibling's current component starts. A
					// real-level component must be the sibling's last one, or the sibling is not a
					// direct child.
					while (true)
					{
						rgbitOffset = usSegmentEnd;
						pordpathLeft.ExtractOrdComponent(ref usSegmentEnd, ref ord, ref levelType3);
						if (levelType3 == OrdPath.levelType.REAL_LEVEL && usSegmentEnd != pordpathLeft.m_bitLength)
						{
							throw new HierarchyIdException(string.Format(ordpathres.Culture, ordpathres.NotAChild, new object[]
							{
								"child1",
								pordpathLeft,
								pordpathParent
							}));
						}
						pordpathRight.ExtractOrdComponent(ref usSegmentEndRoot, ref ord2, ref levelType4);
						if (levelType4 == OrdPath.levelType.REAL_LEVEL && usSegmentEndRoot != pordpathRight.m_bitLength)
						{
							throw new HierarchyIdException(string.Format(ordpathres.Culture, ordpathres.NotAChild, new object[]
							{
								"child2",
								pordpathRight,
								pordpathParent
							}));
						}
						// Stops at the first component that differs; matching real-level
						// components mean both siblings are the same child.
						if (ord != ord2 || levelType3 != levelType4)
						{
							break;
						}
						if (levelType3 == OrdPath.levelType.REAL_LEVEL)
						{
							throw new HierarchyIdException(string.Format(ordpathres.Culture, ordpathres.ChildOrder, new object[]
							{
								pordpathLeft,
								pordpathRight
							}));
						}
					}
					// The new id starts as a copy of the left sibling and is overwritten from
					// rgbitOffset.
					this.m_ordpathCurrent.op_Assign(pordpathLeft);
					if (ord > ord2)
					{
						throw new HierarchyIdException(string.Format(ordpathres.Culture, ordpathres.ChildOrder, new object[]
						{
							pordpathLeft,
							pordpathRight
						}));
					}
					// For equal ords of different level types, writes ord + 1 and a 0 bit, then
					// seeds two below the right sibling's next ord: if that ord is 10, the first
					// id ends in 9 and the next call reaches the limit 10.
					if (ord == ord2)
					{
						if (levelType3 == OrdPath.levelType.FAKE_LEVEL)
						{
							Module1.ni(0, 3, 0, 1, pordpathLeft, pordpathRight);
						}
						OrdPath ordpathCurrent = this.m_ordpathCurrent;
						ordpathCurrent.WriteOrd(ref rgbitOffset, ord + 1L);
						ordpathCurrent.AppendBits(ref rgbitOffset, 0uL, 1);
						pordpathRight.ExtractOrdComponentFake(pordpathParent, false, ref usSegmentEndRoot, ref ord2, ref levelType4);
						this.m_ords[0].ord = ord2 - 2L;
						this.m_ords[0].bitOffset = rgbitOffset;
						this.m_rightLimit = ord2;
					}
					else
					{
						// A gap of more than one leaves room at the same position: left 3 and
						// right 7 yield 4, 5 and 6 before the limit 7.
						if (ord2 > ord + 1L)
						{
							this.m_ords[0].ord = ord;
							this.m_ords[0].bitOffset = rgbitOffset;
							this.m_rightLimit = ord2;
						}
						else
						{
							// Adjacent ords such as 3 and 4 leave no room, so the left ord is kept
							// as a fake-level component and new ords follow it with no right
							// limit. They start after the left sibling's next ord if it has one,
							// and from 1 otherwise.
							this.m_ordpathCurrent.WriteOrdComponent(ref rgbitOffset, ord, OrdPath.levelType.FAKE_LEVEL);
							if (levelType3 == OrdPath.levelType.FAKE_LEVEL)
							{
								pordpathLeft.ExtractOrdComponentFake(pordpathParent, true, ref usSegmentEnd, ref ord, ref levelType3);
								this.m_ords[0].ord = ord;
							}
							else
							{
								this.m_ords[0].ord = 0L;
							}
							this.m_ords[0].bitOffset = rgbitOffset;
						}
					}
				}
				else
				{
					// With only a left bound, ids follow the left sibling's first ord below the
					// parent and have no right limit.
					this.m_ordpathCurrent.op_Assign(pordpathParent);
					usSegmentEnd = pordpathParent.m_bitLength;
					pordpathLeft.ExtractOrdComponentFake(pordpathParent, true, ref usSegmentEnd, ref ord, ref levelType3);
					this.m_ords[0].ord = ord;
					this.m_ords[0].bitOffset = pordpathParent.m_bitLength;
				}
			}
			else if (flag2)
			{
				// With only a right bound, the seed is two below the right sibling's first ord, so
				// the first id falls one below that ord, which becomes the limit.
				this.m_ordpathCurrent.op_Assign(pordpathParent);
				usSegmentEndRoot = pordpathParent.m_bitLength;
				pordpathRight.ExtractOrdComponentFake(pordpathParent, false, ref usSegmentEndRoot, ref ord2, ref levelType4);
				this.m_ords[0].ord = ord2 - 2L;
				this.m_ords[0].bitOffset = pordpathParent.m_bitLength;
				this.m_rightLimit = ord2;
			}
			else
			{
				// With no bounds, ids start at ord 1 directly under the parent, or under the root
				// when there is no parent.
				if (pordpathParent != null)
				{
					this.m_ordpathCurrent.op_Assign(pordpathParent);
					this.m_ords[0].bitOffset = pordpathParent.m_bitLength;
				}
				else
				{
					this.m_ordpathCurrent.SetToRoot();
					this.m_ords[0].bitOffset = 0;
				}
				this.m_ords[0].ord = 0L;
			}
			if (pordpathRight != null)
			{
				while (pordpathRight.m_bitLength != usSegmentEndRoot)
				{
					pordpathRight.ExtractOrdComponentFake(pordpathParent, false, ref usSegmentEndRoot, ref ord2, ref levelType4);
				}
			}
			if (pordpathLeft != null)
			{
				while (pordpathLeft.m_bitLength != usSegmentEnd)
				{
					pordpathLeft.ExtractOrdComponentFake(pordpathParent, true, ref usSegmentEnd, ref ord, ref levelType3);
				}
			}
			// Makes slot 0 active. The new id sits one level below the parent (level 1 with no
			// parent), and m_omParent keeps the parent's bit length.
			this.m_ordcount += 1;
			if (pordpathParent == null)
			{
				this.m_ordpathCurrent.m_level = 1u;
			}
			else
			{
				this.m_ordpathCurrent.m_level = pordpathParent.GetLevel() + 1u;
				OrdPathMark ordPathMark = default(OrdPathMark);
				ordPathMark.m_usBitLength = pordpathParent.m_bitLength;
				this.m_omParent = ordPathMark;
			}
			// Clearing m_fHaveNextID makes the first GetNextID compute a new ord.
			this.m_ordpathCurrent.m_parsedLevels = 0u;
			this.m_fFakeLevelGenerated = false;
			this.m_fHaveNextID = false;
		}
		/// <summary>
		/// Raises the active ord by one, writes it at its slot's offset followed by a 1 bit, and
		/// sets the path length there. The returned object is the generator's own buffer, so each
		/// call rewrites what earlier calls returned.
		/// </summary>
		public OrdPath GetNextID()
		{
			// When m_fHaveNextID is set, the current path is returned unchanged once and the flag
			// is cleared.
			if (this.m_fHaveNextID)
			{
				this.m_fHaveNextID = false;
			}
			else
			{
				ushort ordcount = this.m_ordcount;
				bool limitReached = false;
				// If the next ord would equal the right limit, writes the limit ord and a 0 bit,
				// which moves slot 0's offset past them for good. It then restarts at ord 0 with
				// no right limit: limit 7 gives 7, a 0 bit and 0, and later calls give 1, 2 and so
				// on.
				if (ordcount == 1)
				{
					long num = this.m_ords[0].ord + 1L;
					if (num == this.m_rightLimit)
					{
						OrdPath ordpathCurrent = this.m_ordpathCurrent;
						ordpathCurrent.WriteOrd(ref this.m_ords[0].bitOffset, num);
						ordpathCurrent.AppendBits(ref this.m_ords[0].bitOffset, 0uL, 1);
						this.m_ords[0].ord = 0L;
						this.m_rightLimit2 = this.m_rightLimit;
						this.m_rightLimit = CStages.stages[14].highOrd + 1L;
						limitReached = true;
					}
				}
				if (!limitReached)
				{
					int index = ordcount - 1;
					this.m_ords[index].ord = this.m_ords[index].ord + 1L;
					// An ord above stage 14's highOrd cannot be encoded, so it fails with
					// BadOrdpath.
					if (this.m_ords[(int)(this.m_ordcount - 1)].ord > CStages.stages[14].highOrd)
					{
						throw new HierarchyIdException(string.Format(ordpathres.Culture, ordpathres.BadOrdpath, new object[0]));
					}
				}
				int current = (int)(this.m_ordcount - 1);
				ushort bitOffset = this.m_ords[current].bitOffset;
				OrdPath ordpathCurrent2 = this.m_ordpathCurrent;
				ordpathCurrent2.WriteOrd(ref bitOffset, this.m_ords[current].ord);
				ordpathCurrent2.AppendBits(ref bitOffset, 1uL, 1);
				// Setting the length here drops every bit past the new ord, including left-sibling
				// components copied in by Init.
				this.m_ordpathCurrent.m_bitLength = bitOffset;
			}
			return this.m_ordpathCurrent;
		}
	}
}
