/*
 * Holds a PVADR address whose text form uses "-" before the bit count, as in "1/2/3-4", and is
 * shown through its own converter and editor. Unlike PVADR, its constructors do no clamping and do
 * not zero the offset for large bit counts. ToString never appends the marker.
 */
using System;
using System.ComponentModel;
using System.ComponentModel.Design;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using ValvoTra.CustomPropertyGrid;

namespace ValvoTra
{

    [TypeConverter(typeof(SpecialPVConverter))]
    [Editor(typeof(SpecialPVEditor), typeof(System.Drawing.Design.UITypeEditor))]
    public class SpecialPVADR : PVADR
    {

        public SpecialPVADR()
        {
            this.m_GR = 0;
            this.m_PV = 0;
            this.m_Offset = 0;
            this.m_BitAnzahl = 0;
        }

        /// <summary>
        /// The checked casts throw OverflowException outside the short range. The offset is kept
        /// even when the count is 32 or more.
        /// </summary>
        public SpecialPVADR(int Gruppe, int PVAdresse, int Off, int Anzahl)
        {
            this.m_GR = checked((short)Gruppe);
            this.m_PV = checked((short)PVAdresse);
            this.m_Offset = checked((short)Off);
            this.m_BitAnzahl = checked((short)Anzahl);
        }

        /// <summary>
        /// Turning every "-" into "/" lets "1/2/3-4" parse as GR 1, PV 2, Offset 3 and BitAnzahl 4.
        /// Values are not clamped, and the base PVADR(string) parsing is not used.
        /// </summary>
        public SpecialPVADR(string pvAdr)
        {
            checked
            {
                pvAdr = pvAdr.Replace("-", "/");
                int i = Strings.InStr(1, pvAdr, "/");
                if (i > 0)
                {
                    this.m_GR = (short)Math.Round(Conversion.Val(Strings.Left(pvAdr, i - 1)));
                    pvAdr = Strings.Right(pvAdr, Strings.Len(pvAdr) - i);
                    i = Strings.InStr(1, pvAdr, "/");
                    if (i > 0)
                    {
                        this.m_PV = (short)Math.Round(Conversion.Val(Strings.Left(pvAdr, i - 1)));
                        pvAdr = Strings.Right(pvAdr, Strings.Len(pvAdr) - i);
                        i = Strings.InStr(1, pvAdr, "/");
                        if (i > 0)
                        {
                            this.m_Offset = (short)Math.Round(Conversion.Val(Strings.Left(pvAdr, i - 1)));
                            pvAdr = Strings.Right(pvAdr, Strings.Len(pvAdr) - i);
                            this.m_BitAnzahl = (short)Math.Round(Conversion.Val(pvAdr));
                        }
                    }
                }
            }
        }

        public override string ToString()
        {
            // Writes the dash form that the string constructor reads back, so ToString and parsing
            // round-trip.
            return this.GR.ToString() + "/" + this.PV.ToString() + "/" + this.Offset.ToString() + "-" + this.BitAnzahl.ToString();
        }
    }
}
