/*
 * Builds the tables for a variable-length bit code of ords, once, in the static constructor. Each
 * of fifteen stages pairs a prefix code of codeLength bits with a payload of ordLength bits.
 * Stages 2 to 14 are chained so their lowOrd..highOrd ranges cover the integers around zero
 * without gaps. decode maps a leading byte to the stage whose prefix starts it. The steps run in
 * order: literal fields, then sizes, then ranges upward from stage 7, then ranges downward, then
 * the byte table.
 */
namespace Microsoft.SqlServer.Types
{
	internal struct CStages
	{
		/// <summary>
		/// Indexed by stage number. Stages 0 and 1 have a prefix code but no payload, so the size
		/// and range loops start at stage 2 and leave their totalLength, lowOrd and highOrd at 0.
		/// </summary>
		public static readonly Stage[] stages;
		/// <summary>
		/// Maps a byte to the stage whose code fills its top bits, or to 255 when no stage code
		/// matches.
		/// </summary>
		public static readonly byte[] decode;
		static CStages()
		{
			CStages.stages = new Stage[15];
			CStages.stages[0].ordLength = 0;
			CStages.stages[0].ordLengthExpanded = 0;
			CStages.stages[0].code = 2;
			CStages.stages[0].codeLength = 6;
			CStages.stages[0].totalLength = 0;
			CStages.stages[0].highOrd = 0L;
			CStages.stages[0].lowOrd = 0L;
			CStages.stages[1].ordLength = 0;
			CStages.stages[1].ordLengthExpanded = 0;
			CStages.stages[1].code = 3;
			CStages.stages[1].codeLength = 6;
			CStages.stages[1].totalLength = 0;
			CStages.stages[1].highOrd = 0L;
			CStages.stages[1].lowOrd = 0L;
			CStages.stages[2].ordLength = 48;
			CStages.stages[2].ordLengthExpanded = 53;
			CStages.stages[2].code = 4;
			CStages.stages[2].codeLength = 6;
			CStages.stages[2].totalLength = 0;
			CStages.stages[2].highOrd = 0L;
			CStages.stages[2].lowOrd = 0L;
			CStages.stages[3].ordLength = 32;
			CStages.stages[3].ordLengthExpanded = 36;
			CStages.stages[3].code = 5;
			CStages.stages[3].codeLength = 6;
			CStages.stages[3].totalLength = 0;
			CStages.stages[3].highOrd = 0L;
			CStages.stages[3].lowOrd = 0L;
			CStages.stages[4].ordLength = 12;
			CStages.stages[4].ordLengthExpanded = 15;
			CStages.stages[4].code = 6;
			CStages.stages[4].codeLength = 6;
			CStages.stages[4].totalLength = 0;
			CStages.stages[4].highOrd = 0L;
			CStages.stages[4].lowOrd = 0L;
			CStages.stages[5].ordLength = 6;
			CStages.stages[5].ordLengthExpanded = 8;
			CStages.stages[5].code = 2;
			CStages.stages[5].codeLength = 4;
			CStages.stages[5].totalLength = 0;
			CStages.stages[5].highOrd = 0L;
			CStages.stages[5].lowOrd = 0L;
			CStages.stages[6].ordLength = 3;
			CStages.stages[6].ordLengthExpanded = 3;
			CStages.stages[6].code = 7;
			CStages.stages[6].codeLength = 5;
			CStages.stages[6].totalLength = 0;
			CStages.stages[6].highOrd = 0L;
			CStages.stages[6].lowOrd = 0L;
			CStages.stages[7].ordLength = 2;
			CStages.stages[7].ordLengthExpanded = 2;
			CStages.stages[7].code = 1;
			CStages.stages[7].codeLength = 2;
			CStages.stages[7].totalLength = 0;
			CStages.stages[7].highOrd = 0L;
			CStages.stages[7].lowOrd = 0L;
			CStages.stages[8].ordLength = 2;
			CStages.stages[8].ordLengthExpanded = 2;
			CStages.stages[8].code = 4;
			CStages.stages[8].codeLength = 3;
			CStages.stages[8].totalLength = 0;
			CStages.stages[8].highOrd = 0L;
			CStages.stages[8].lowOrd = 0L;
			CStages.stages[9].ordLength = 3;
			CStages.stages[9].ordLengthExpanded = 3;
			CStages.stages[9].code = 5;
			CStages.stages[9].codeLength = 3;
			CStages.stages[9].totalLength = 0;
			CStages.stages[9].highOrd = 0L;
			CStages.stages[9].lowOrd = 0L;
			CStages.stages[10].ordLength = 6;
			CStages.stages[10].ordLengthExpanded = 8;
			CStages.stages[10].code = 6;
			CStages.stages[10].codeLength = 3;
			CStages.stages[10].totalLength = 0;
			CStages.stages[10].highOrd = 0L;
			CStages.stages[10].lowOrd = 0L;
			CStages.stages[11].ordLength = 10;
			CStages.stages[11].ordLengthExpanded = 13;
			CStages.stages[11].code = 14;
			CStages.stages[11].codeLength = 4;
			CStages.stages[11].totalLength = 0;
			CStages.stages[11].highOrd = 0L;
			CStages.stages[11].lowOrd = 0L;
			CStages.stages[12].ordLength = 12;
			CStages.stages[12].ordLengthExpanded = 15;
			CStages.stages[12].code = 30;
			CStages.stages[12].codeLength = 5;
			CStages.stages[12].totalLength = 0;
			CStages.stages[12].highOrd = 0L;
			CStages.stages[12].lowOrd = 0L;
			CStages.stages[13].ordLength = 32;
			CStages.stages[13].ordLengthExpanded = 36;
			CStages.stages[13].code = 62;
			CStages.stages[13].codeLength = 6;
			CStages.stages[13].totalLength = 0;
			CStages.stages[13].highOrd = 0L;
			CStages.stages[13].lowOrd = 0L;
			CStages.stages[14].ordLength = 48;
			CStages.stages[14].ordLengthExpanded = 53;
			CStages.stages[14].code = 63;
			CStages.stages[14].codeLength = 6;
			CStages.stages[14].totalLength = 0;
			CStages.stages[14].highOrd = 0L;
			CStages.stages[14].lowOrd = 0L;
			// totalLength is the expanded payload plus the prefix plus one bit: stage 2 gives 53 +
			// 6 + 1 = 60, and stage 7 gives 2 + 2 + 1 = 5.
			int i=2;
			do
			{
				int codeLength = CStages.stages[i].codeLength;
				ushort totalLength = (ushort)((int)CStages.stages[i].ordLengthExpanded + codeLength + 1);
				CStages.stages[i].totalLength = totalLength;
				i++;
			}
			while (i <= 14);
			// Stage 7 anchors the ranges at zero: its 2-bit payload covers 0 to 3.
			CStages.stages[7].lowOrd = 0L;
			long num = (long)((1 << (int)CStages.stages[7].ordLength)-1);
			CStages.stages[7].highOrd = num;
			// Each higher stage begins right after the one below it: stage 8 is 4..7, stage 9 is
			// 8..15, stage 10 is 16..79, stage 11 is 80..1103, stage 12 is 1104..5199, and stage
			// 13 starts at 5200.
			int j=8;
			do
			{
				int num2 = j - 1;
				long num3 = 1L << (int)(CStages.stages[num2].ordLength & 63);
				long num4 = CStages.stages[num2].lowOrd + num3;
				CStages.stages[j].lowOrd = num4;
				long num5 = (1L << (int)(CStages.stages[j].ordLength & 63))-1L;
				long num6 = CStages.stages[j].lowOrd + num5;
				CStages.stages[j].highOrd = num6;
				j++;
			}
			while (j < 15);
			// Stages 6 down to 2 extend below zero, each ending one under the next stage's lowOrd
			// and spanning 2^ordLength values: stage 6 is -8..-1, stage 5 is -72..-9 and stage 4
			// is -4168..-73.
			int k=6;
			do
			{
				long num7 = 1L << (int)(CStages.stages[k].ordLength & 63);
				int num8 = k + 1;
				long num9 = CStages.stages[num8].lowOrd - num7;
				CStages.stages[k].lowOrd = num9;
				long num10 = CStages.stages[num8].lowOrd - 1L;
				CStages.stages[k].highOrd = num10;
				k--;
			}
			while (k >= 2);
			// Every byte starts at 255, so bytes no prefix claims, such as 0 to 7, stay marked as
			// matching no stage.
			CStages.decode = new byte[256];
			int l=0;
			do
			{
				CStages.decode[l] = 255;
				l++;
			}
			while (l < 256);
			// For a stage with an n-bit code, every byte whose top n bits equal that code maps to
			// the stage: stage 7's code 01 fills bytes 64 to 127, and stage 0's code 000010 fills
			// bytes 8 to 11.
			int m=0;
			do
			{
				uint num11 = (uint)(8 - CStages.stages[m].codeLength);
				uint num12 = 1u << (int)(num11 & 31u);
				uint num13 = 0u;
				if (0u < num12)
				{
					byte b = (byte)m;
					do
					{
						CStages.decode[CStages.stages[m].code << (int)(num11 & 31u) | (int)num13] = b;
						num13 += 1u;
					}
					while (num13 < num12);
				}
				m++;
			}
			while (m < 15);
		}
	}
}
