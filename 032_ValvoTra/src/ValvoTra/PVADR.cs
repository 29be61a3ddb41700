/*
 * Holds a process-variable address made of group, PV number, bit offset, bit count and array
 * index. It reads and writes that address as "GR/PV/Offset/BitAnzahl" text, optionally followed by
 * the " +++" marker. It resolves names and tooltips through GlobalFile.glbProject.VDF, indexed by
 * [GR, PV], so those calls need a loaded project whose table covers the address. isValid checks
 * the address against a PVRestrictions object, using the variable type from that same table.
 * Whenever the bit count is 32 or more, the constructors and the string methods force the offset
 * to 0.
 */
using System;
using System.ComponentModel;
using System.ComponentModel.Design;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using ValvoTra.CustomPropertyGrid;

namespace ValvoTra
{
    [TypeConverter(typeof(PVConverter))]
    [Editor(typeof(PVEditor), typeof(System.Drawing.Design.UITypeEditor))]
    public class PVADR
    {

        protected short m_GR;    // Gruppe
        protected short m_PV;    // PV-Adresse
        protected short m_Offset;   // Offset innerhalb des Bits  0 = nicht Bitadressiert  1-15 = 0-15
        protected short m_BitAnzahl; // Anzahl Bits zu verarbeiten  0 = Wort

        /// <summary>
        /// Element position used when the addressed variable has VariablenTyp 8. isValid checks it
        /// against that variable's Anzahl, and ToToolTipString appends it.
        /// </summary>
        protected int m_ArrayIndex;



        /// <summary>
        /// When true, ToString and ToToolTipString append the marker text held in
        /// m_BildOffset_Verwenden_Kennung.
        /// </summary>
        private bool m_BildOffset_Verwenden;
        private string m_BildOffset_Verwenden_Kennung;

        protected bool m_ArrayIndexOffset_Verwenden;

        public bool ArrayIndexOffset_Verwenden
        {
            get
            {
                return m_ArrayIndexOffset_Verwenden;
            }

            set
            {
                m_ArrayIndexOffset_Verwenden = value;
            }
        }

        public bool BildOffset_Verwenden
        {
            get
            {
                return m_BildOffset_Verwenden;
            }
            set
            {
                m_BildOffset_Verwenden = value;
            }
        }

        public PVADR()
        {

            m_BildOffset_Verwenden_Kennung = " +++";


            this.m_GR = 0;
            this.m_PV = 0;
            this.m_Offset = 0;
            this.m_BitAnzahl = 0;
            this.m_ArrayIndex = 0;
        }

        /// <summary>
        /// The checked casts throw OverflowException for values outside the short range. A count of
        /// 32 or more discards the offset, so (1, 2, 5, 32) is stored with offset 0.
        /// </summary>
        public PVADR(int Gruppe, int PVAdresse, int Off, int Anzahl, int ArrayOffset = 0)
        {
            m_BildOffset_Verwenden_Kennung = " +++";

            this.m_GR = checked((short)Gruppe);
            this.m_PV = checked((short)PVAdresse);
            if (Anzahl >= 32)
            {
                Off = 0;
            }
            this.m_Offset = checked((short)Off);
            this.m_BitAnzahl = checked((short)Anzahl);
            this.m_ArrayIndex = ArrayOffset;
        }

        /// <summary>
        /// Copies every field, including both flags, from the given address. An offset is dropped
        /// when the bit count is 32 or more.
        /// </summary>
        public PVADR(ref PVADR OldPVADR, int Mode)
        {

            m_BildOffset_Verwenden_Kennung = " +++";

            this.m_GR = OldPVADR.GR;
            this.m_PV = OldPVADR.PV;
            int offset = checked((int)OldPVADR.Offset);
            if (OldPVADR.BitAnzahl >= 32)
            {
                offset = 0;
            }
            this.m_Offset = checked((short)offset);
            this.m_BitAnzahl = OldPVADR.BitAnzahl;
            m_ArrayIndex = OldPVADR.ArrayIndex;
            m_ArrayIndexOffset_Verwenden = OldPVADR.ArrayIndexOffset_Verwenden;
            m_BildOffset_Verwenden = OldPVADR.BildOffset_Verwenden;
        }

        /// <summary>
        /// Parses text such as "3/12/4/8" into GR 3, PV 12, Offset 4 and BitAnzahl 8.
        /// Conversion.Val reads only the leading number of each part. If there are fewer than three
        /// slashes, the remaining fields keep their default of 0.
        /// </summary>
        public PVADR(string pvAdr)
        {
            m_BildOffset_Verwenden_Kennung = " +++";

            checked
            {
                // The marker is removed before parsing, so BildOffset_Verwenden is not set from
                // the text and keeps its default of false.
                pvAdr = Strings.Replace(pvAdr, m_BildOffset_Verwenden_Kennung, "");
                int i = Strings.InStr(1, pvAdr, "/");
                if (i > 0)
                {
                    this.m_GR = (short)Math.Round(Conversion.Val(Strings.Left(pvAdr, i - 1)));
                    // GR and PV are clamped to the range 0 to 255, and the offset to the range 0
                    // to 15. The bit count is only kept non-negative.
                    if (this.m_GR > 255) this.m_GR = 255;
                    if (this.m_GR < 0) this.m_GR = 0;
                    pvAdr = Strings.Right(pvAdr, Strings.Len(pvAdr) - i);
                    i = Strings.InStr(1, pvAdr, "/");
                    if (i > 0)
                    {
                        this.m_PV = (short)Math.Round(Conversion.Val(Strings.Left(pvAdr, i - 1)));
                        if (this.m_PV > 255) this.m_PV = 255;
                        if (this.m_PV < 0) this.m_PV = 0;
                        pvAdr = Strings.Right(pvAdr, Strings.Len(pvAdr) - i);
                        i = Strings.InStr(1, pvAdr, "/");
                        if (i > 0)
                        {
                            this.m_Offset = (short)Math.Round(Conversion.Val(Strings.Left(pvAdr, i - 1)));
                            if (this.m_Offset < 0) this.m_Offset = 0;
                            if (this.m_Offset > 15) this.m_Offset = 15;
                            pvAdr = Strings.Right(pvAdr, Strings.Len(pvAdr) - i);
                            if (Conversion.Val(pvAdr) > 32768d)
                            {
                                pvAdr = (32768.0d).ToString();
                            }
                            this.m_BitAnzahl = (short)Math.Round(Conversion.Val(pvAdr));
                            if (this.m_BitAnzahl < 0) this.m_BitAnzahl = 0;
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Two addresses are equal when group, PV, offset and bit count match. ArrayIndex and both
        /// flags are not compared.
        /// </summary>
        public override bool Equals(object obj)
        {
            if (obj is PVADR)
            {
                PVADR other = (PVADR)obj;
                if (other != null)
                {
                    if (other.GR == this.m_GR && other.PV == this.m_PV && other.Offset == this.m_Offset && other.BitAnzahl == this.m_BitAnzahl)
                    {
                        return true;
                    }
                }
            }

            return false;
        }

        /// <summary>
        /// Changes this.Offset to 0 as a side effect when the bit count is 32 or more. For example,
        /// GR 1, PV 2, bit count 32 with the flag set gives "1/2/0/32 +++".
        /// </summary>
        public override string ToString()
        {
            string[] result;
            checked
            {
                if ((int)this.BitAnzahl >= 32)
                {
                    this.Offset = 0;
                }
                if (BildOffset_Verwenden)
                {
                    result = new string[8] { this.GR.ToString(), "/", this.PV.ToString(), "/", this.Offset.ToString(), "/", this.BitAnzahl.ToString(), m_BildOffset_Verwenden_Kennung };
                }
                else
                {
                    result = new string[7] { this.GR.ToString(), "/", this.PV.ToString(), "/", this.Offset.ToString(), "/", this.BitAnzahl.ToString() };
                }
                return string.Concat(result);
            }
        }

        /// <summary>
        /// Builds the same slash form as ToString. When the variable type in VDF is 8, it adds the
        /// array index, giving for example "1/2/0/16 -3". It likewise sets Offset to 0 when the bit
        /// count is 32 or more.
        /// </summary>
        public string ToToolTipString()
        {
            if ((int)this.BitAnzahl >= 32)
            {
                this.Offset = 0;
            }
            string txt;
            string[] parts = new string[7];
            short part = this.GR;
            parts[0] = part.ToString();
            parts[1] = "/";
            part = this.PV;
            parts[2] = part.ToString();
            parts[3] = "/";
            part = this.Offset;
            parts[4] = part.ToString();
            parts[5] = "/";
            part = this.BitAnzahl;
            parts[6] = part.ToString();
            txt = string.Concat(parts);
            if (GlobalFile.glbProject.VDF[this.GR, (int)this.PV].VariablenTyp == 8)
            {
                txt = (txt + " -" + this.ArrayIndex.ToString());
            }
            if (BildOffset_Verwenden)
            {
                return txt + m_BildOffset_Verwenden_Kennung;
            }
            return txt;
        }

        public string ToWebRemoteString()
        {
            // Comma-separated form of all five fields, for example "1,2,0,16,3".
            return ((int)this.GR).ToString() + "," + ((int)this.PV).ToString() + "," + ((int)this.Offset).ToString() + "," + ((int)this.BitAnzahl).ToString() + "," + this.ArrayIndex.ToString();
        }

        /// <summary>
        /// Shifts GR, PV and ArrayIndex by the given amounts and leaves Offset and BitAnzahl
        /// unchanged. For example, GR 1 with Offset_GR 2 is written as 3.
        /// </summary>
        public string ToWebRemoteString(int Offset_GR, int Offset_pv, int Offset_ArrayIndex)
        {
            return checked((int)Math.Round(this.GR + (double)Offset_GR)).ToString() + "," + checked((int)Math.Round((double)this.PV + (double)Offset_pv)).ToString() + "," + ((int)this.Offset).ToString() + "," + ((int)this.BitAnzahl).ToString() + "," + checked((int)Math.Round(this.ArrayIndex + (double)Offset_ArrayIndex)).ToString();
        }

        [PropertyOrder(1)]
        public short GR
        {
            get
            {
                return this.m_GR;
            }
            set
            {
                this.m_GR = value;
            }
        }

        [PropertyOrder(2)]
        public short PV
        {
            get
            {
                return this.m_PV;
            }
            set
            {
                this.m_PV = value;
            }
        }

        [PropertyOrder(3)]
        public short Offset
        {
            get
            {
                return this.m_Offset;
            }
            set
            {
                this.m_Offset = value;
            }
        }

        [PropertyOrder(4)]
        public short BitAnzahl
        {
            get
            {
                return this.m_BitAnzahl;
            }
            set
            {
                this.m_BitAnzahl = value;
            }
        }

        [PropertyOrder(5)]
        public int ArrayIndex
        {
            get
            {
                return this.m_ArrayIndex;
            }
            set
            {
                this.m_ArrayIndex = value;
            }
        }

        [Browsable(false)]
        [PropertyOrder(5)]
        public string Name
        {
            get
            {
                return GetName();
            }
        }

        [PropertyOrder(6)]
        public string getInfo
        {
            get
            {
                return GlobalFile.MakeInfoFromPV(this);
            }
        }

        private string GetName()

        {
            // An offset from 1 to 15 selects that entry of the variable's BitNamen. An offset of 0
            // or anything outside that range gives the variable's GlobalName.
            if (this.m_Offset > 0 & this.m_Offset <= 15)
            {
                return GlobalFile.glbProject.VDF[this.m_GR, (int)this.m_PV].BitNamen[(int)this.m_Offset];
            }
            else
            {
                return GlobalFile.glbProject.VDF[this.m_GR, (int)this.m_PV].GlobalName;
            }
        }

        /// <summary>
        /// Checks run in a fixed order and return false at the first failure. First the sign and
        /// the 0 to 255 range are checked. Then array variables (type 8) are checked only against
        /// their length. All other variables are checked for word overflow, then against the offset
        /// mode, then against the bit-count mode. Any mode that no case handles passes.
        /// </summary>
        public bool isValid(PVRestrictions res)
        {
            checked
            {
                if (GR < 0 | PV < 0 | Offset < 0 | BitAnzahl < 0)
                {
                    return false;
                }
                if (GR > 255 | PV > 255)
                {
                    return false;
                }
                byte typ = GlobalFile.glbProject.VDF[this.GR, (int)this.PV].VariablenTyp;
                if (typ == 8)
                {
                    // Integer division turns the bit count into words. For example, ArrayIndex 3
                    // with BitAnzahl 32 uses 3 + 2 = 5, which passes when Anzahl is 4 because
                    // maxLength is 5.
                    int maxLength = GlobalFile.glbProject.VDF[this.GR, (int)this.PV].Anzahl + 1;
                    int index = ArrayIndex;
                    if (index + BitAnzahl / 16 > maxLength)
                    {
                        return false;
                    }
                    return true;
                }
                else
                {
                    // Each PV number stands for 16 bits out of a 4096-bit range. For example, PV
                    // 255 with 32 bits gives 4080 + 32 = 4112, which fails.
                    if (this.PV * 16 + (int)this.BitAnzahl > 4096)
                    {
                        return false;
                    }
                    switch (res.getOffset)
                    {
                        case OffsetMode.free:
                            {
                                if ((int)this.Offset > 15)
                                {
                                    return false;
                                }

                                break;
                            }

                        case OffsetMode.zeroOnly:
                            {
                                if ((int)this.Offset != 0)
                                {
                                    return false;
                                }

                                break;
                            }
                    }

                    switch (res.getBitCount)
                    {
                        case BitCountMode.BitCount16:
                            {
                                if (this.BitAnzahl > 16)
                                {
                                    return false;
                                }

                                // The bits must fit in one word. For example, offset 10 with 8
                                // bits gives 18, which fails.
                                if ((short)(Offset + BitAnzahl) > 16)
                                {
                                    return false;
                                }

                                break;
                            }

                        case BitCountMode.BitCount32:
                            {
                                if (BitAnzahl > 16)
                                {
                                    // The only count above 16 allowed here is exactly 32 at offset
                                    // 0. That case breaks out before the one-word check below.
                                    if (Offset == 0 && BitAnzahl == 32)
                                    {
                                        break;
                                    }
                                    else
                                    {
                                        return false;
                                    }
                                }

                                if ((short)(Offset + BitAnzahl) > 16)
                                {
                                    return false;
                                }

                                break;
                            }

                        case BitCountMode.WordSelection:
                            {
                                if ((int)this.BitAnzahl % 16 != 0)
                                {
                                    return false;
                                }
                                // The selected words must end by PV 256. For example, PV 250 with
                                // 128 bits gives 250 + 8 = 258, which fails.
                                if (PV + (double)BitAnzahl / 16 > 256)
                                {
                                    return false;
                                }
                                // Because the count must already be a multiple of 16, this rejects
                                // 16 and 32 for a Feld_LinienAnimation field, but allows 0 and 48
                                // or more.
                                if ((object)res.getField is Feld_LinienAnimation && BitAnzahl > 0 && BitAnzahl < 48)
                                {
                                    return false;
                                }
                                if (BitAnzahl > 4096)
                                {
                                    return false;
                                }

                                break;
                            }

                        case BitCountMode.ZeroAndOneOnly:
                            {
                                if ((int)this.BitAnzahl > 1)
                                {
                                    return false;
                                }

                                break;
                            }

                        case BitCountMode.ZeroOr16Only:
                            {
                                bool canCheckValidity = (int)this.BitAnzahl > 0 && this.BitAnzahl != 16;
                                if (canCheckValidity == true)
                                {
                                    return false;
                                }
                                break;
                            }
                        case BitCountMode.BitCount64:
                            {
                                if (BitAnzahl > 16)
                                {
                                    // Because | binds more tightly than &&, this allows 32 or 64
                                    // bits, but only at offset 0.
                                    if (Offset == 0 && BitAnzahl == 32 | BitAnzahl == 64)
                                    {
                                        break;
                                    }
                                    else
                                    {
                                        return false;
                                    }
                                }

                                if ((short)(Offset + BitAnzahl) > 16)
                                {
                                    return false;
                                }

                                break;
                            }
                    }
                }

                return true;
            }
        }
    }
}
