''' <summary>
''' One test a block: inputs set in the runtime's VDF, the block loaded and run by ModFB, outputs read back.
''' </summary>
Public Class Bausteine

    ''' <summary>
    ''' With both inputs at 1 the AND output is 1 and the negated output 0. Clearing the second
    ''' input swaps both outputs on the next run, so the result is recomputed from the current
    ''' inputs each time.
    ''' </summary>
    <Fact>
    Public Sub B015_AND()
        Lade("AND.FB", {P(0, 1, 0, 0, 1), P(1, 1, 0, 1, 1)}, {P(0, 1, 1, 0, 1), P(1, 1, 1, 1, 1)})
        Bit(1, 0, 0, 1) : Bit(1, 0, 1, 1)
        Lauf()
        Assert.Equal(1, Bit(1, 1, 0))
        Assert.Equal(0, Bit(1, 1, 1))
        Bit(1, 0, 1, 0)
        Lauf()
        Assert.Equal(0, Bit(1, 1, 0))
        Assert.Equal(1, Bit(1, 1, 1))
    End Sub

    <Fact>
    Public Sub B009_INT_to_Bits()
        ' The three output bits are the lowest bits of the integer input word.
        Lade("INT_to_Bits.FB", {P(0, 1, 0)}, {P(0, 2, 0, 0, 1), P(1, 2, 0, 1, 1), P(2, 2, 0, 2, 1)})
        cScriptVdf.WriteInt(1, 0, 5)
        Lauf()
        ' 5 is binary 101, so bits 0 and 2 are expected at 1 and bit 1 at 0.
        Assert.Equal({1, 0, 1}, {Bit(2, 0, 0), Bit(2, 0, 1), Bit(2, 0, 2)})
    End Sub

    ''' <summary>
    ''' The output stays 0 while only the first input bit is set. It rises once the second bit is
    ''' set as well. The final read of group 1 word 0 expects 0, so after a completed collection the
    ''' block has cleared the input bits it collected.
    ''' </summary>
    <Fact>
    Public Sub B063_BitCollector_SammeltAlleBitsUndSetztSieZurueck()
        Lade("BitCollector.FB", {P(0, 1, 0, 0, 1), P(1, 1, 0, 1, 1)}, {P(0, 2, 0, 0, 1), P(1, 2, 0, 1, 1)})
        Bit(1, 0, 0, 1)
        Lauf()
        Assert.Equal(0, Bit(2, 0, 0))
        Bit(1, 0, 1, 1)
        Lauf()
        Assert.Equal(1, Bit(2, 0, 0))
        Assert.Equal(0, cScriptVdf.ReadInt(1, 0))
    End Sub

    <Fact>
    Public Sub B095_RS_Flip_Flop()
        ' The first input sets the flip-flop and the second resets it. Q and its negation are the
        ' two output bits.
        Lade("RS_Flip_Flop.FB", {P(0, 1, 0, 0, 1), P(1, 1, 0, 1, 1)}, {P(0, 2, 0, 0, 1), P(1, 2, 0, 1, 1)})
        Bit(1, 0, 0, 1)
        Lauf()
        Assert.Equal({1, 0}, {Bit(2, 0, 0), Bit(2, 0, 1)})
        ' With the set input back at 0, Q must keep its 1. A run with no active input therefore
        ' leaves the stored state unchanged.
        Bit(1, 0, 0, 0)
        Lauf()
        Assert.Equal({1, 0}, {Bit(2, 0, 0), Bit(2, 0, 1)})
        Bit(1, 0, 1, 1)
        Lauf()
        Assert.Equal({0, 1}, {Bit(2, 0, 0), Bit(2, 0, 1)})
    End Sub

    ''' <summary>
    ''' The third parameter is a constant ("7") and does not come from a word. Equal inputs (7 and
    ''' 7) set the first output bit and clear the second. Raising the second input to 8 swaps the
    ''' two bits.
    ''' </summary>
    <Fact>
    Public Sub B125_Compare_INT()
        Lade("Compare_INT.FB", {P(0, 1, 0), P(1, 1, 1), P(2, 0, 0, 0, 0, "7")}, {P(0, 2, 0, 0, 1), P(1, 2, 0, 1, 1)})
        cScriptVdf.WriteInt(1, 0, 7) : cScriptVdf.WriteInt(1, 1, 7)
        Lauf()
        Assert.Equal({1, 0}, {Bit(2, 0, 0), Bit(2, 0, 1)})
        cScriptVdf.WriteInt(1, 1, 8)
        Lauf()
        Assert.Equal({0, 1}, {Bit(2, 0, 0), Bit(2, 0, 1)})
    End Sub

    <Fact>
    Public Sub B144_BCD32_to_DINT()
        Lade("BCD32_to_DINT.FB", {P(0, 1, 0)}, {P(0, 2, 0)})
        ' &H1234 holds the BCD digits 1, 2, 3 and 4, one per nibble. The decimal result read back
        ' is therefore 1234.
        cScriptVdf.WriteInt(1, 0, &H1234)
        Lauf()
        Assert.Equal(1234, cScriptVdf.ReadInt(2, 0))
    End Sub

    ''' <summary>
    ''' Only the third output bit (bit 2) is set before the run. The input word is then expected to
    ''' be 3, so the active bit's position is counted from 1.
    ''' </summary>
    <Fact>
    Public Sub B034_Value_to_Bits_AktivesBitGibtDenWert()
        Lade("Value_to_Bits.FB", {P(0, 1, 0)}, {P(0, 2, 0, 0, 1), P(1, 2, 0, 1, 1), P(2, 2, 0, 2, 1)})
        Bit(2, 0, 2, 1)
        Lauf()
        Assert.Equal(3, cScriptVdf.ReadInt(1, 0))
    End Sub

    <Fact>
    Public Sub B135_NoOfBit()
        Lade("NoOfBit.FB", {P(0, 1, 0, 0, 1), P(1, 1, 0, 1, 1), P(2, 1, 0, 2, 1)}, {P(0, 2, 0), P(1, 2, 1), P(2, 2, 2, 0, 1), P(3, 2, 2, 1, 1)})
        ' Input bits 0 and 2 out of three are set.
        Bit(1, 0, 0, 1) : Bit(1, 0, 2, 1)
        Lauf()
        ' The first output word holds 2, which is how many of the three bits are set. The second
        ' word holds 1, and of the two flag bits only the first is expected.
        Assert.Equal({2, 1}, {cScriptVdf.ReadInt(2, 0), cScriptVdf.ReadInt(2, 1)})
        Assert.Equal({1, 0}, {Bit(2, 2, 0), Bit(2, 2, 1)})
    End Sub

    ''' <summary>
    ''' The input is three bits wide and the output a byte plus a flag bit. Setting bit 0 gives 1
    ''' and raises the flag.
    ''' </summary>
    <Fact>
    Public Sub B146_One_of_16_DasZuletztGesetzteBitGilt()
        Lade("One_of_16.FB", {P(0, 1, 0, 0, 1), P(1, 1, 0, 1, 1), P(2, 1, 0, 2, 1)}, {P(0, 2, 0, 0, 8), P(1, 2, 1, 0, 1)})
        Bit(1, 0, 0, 1)
        Lauf()
        Assert.Equal({1, 1}, {cScriptVdf.ReadInt(2, 0), Bit(2, 1, 0)})
        ' Setting bit 2 while bit 0 is still set makes 3 the value. The final assert expects bit 0
        ' cleared and bit 2 kept, so the block leaves only the newest input bit standing.
        Bit(1, 0, 2, 1)
        Lauf(2)
        Assert.Equal(3, cScriptVdf.ReadInt(2, 0))
        Assert.Equal({0, 1}, {Bit(1, 0, 0), Bit(1, 0, 2)})
    End Sub

    <Fact>
    Public Sub B147_Flank_ZaehltSteigendeFlanken()
        ' The first output bit reports a 0→1 change and the second a 1→0 change. The 32-bit word
        ' at group 2 word 2 counts the rising changes.
        Lade("Flank.FB", {P(0, 1, 0, 0, 1)}, {P(0, 2, 0, 0, 1), P(1, 2, 0, 1, 1), P(2, 2, 2, 0, 32)})
        Bit(1, 0, 0, 1)
        Lauf()
        Assert.Equal(1, Bit(2, 0, 0))
        Bit(1, 0, 0, 0) : Lauf()
        Assert.Equal(1, Bit(2, 0, 1))
        Bit(1, 0, 0, 1) : Lauf()
        ' Two rising changes have occurred by now (0→1, 1→0, 0→1), so the count is 2.
        Assert.Equal(2, cScriptVdf.ReadDint(2, 2))
    End Sub

    <Fact>
    Public Sub B170_Bits_to_Value()
        ' Parameters 8 and 9 carry the constants "11" and "42". With only input bit 1 set, the
        ' output is 42, the constant at parameter 9 and not the 11 at parameter 8. The flag bit in
        ' word 1 reports that a value was given.
        Lade("Bits_to_Value.FB", {P(0, 1, 0, 0, 1), P(1, 1, 0, 1, 1), P(8, 0, 0, 0, 0, "11"), P(9, 0, 0, 0, 0, "42")}, {P(0, 2, 0), P(1, 2, 1, 0, 1)})
        Bit(1, 0, 1, 1)
        Lauf()
        Assert.Equal(42, cScriptVdf.ReadInt(2, 0))
        Assert.Equal(1, Bit(2, 1, 0))
    End Sub

    <Fact>
    Public Sub B065_Tv_Flip_Flop_KipptBeiJederSteigendenFlanke()
        Lade("Tv_Flip_Flop.FB", {P(0, 1, 0, 0, 1)}, {P(0, 2, 0, 0, 1), P(1, 2, 0, 1, 1)})
        Bit(1, 0, 0, 1) : Lauf()
        Assert.Equal({1, 0}, {Bit(2, 0, 0), Bit(2, 0, 1)})
        ' A second run with the input still at 1 leaves Q at 1. Only a new 0→1 change toggles it.
        Lauf()
        Assert.Equal(1, Bit(2, 0, 0))
        Bit(1, 0, 0, 0) : Lauf()
        ' The input goes back to 0 and then to 1 again. This second rising change is what flips Q
        ' to 0 and Q-negated to 1.
        Bit(1, 0, 0, 1) : Lauf()
        Assert.Equal({0, 1}, {Bit(2, 0, 0), Bit(2, 0, 1)})
    End Sub

    <Fact>
    Public Sub B091_DEC_BCD()
        Lade("DEC-BCD.FB", {P(0, 1, 0), P(1, 1, 1)}, {P(0, 2, 0), P(1, 2, 1)})
        ' Both directions are converted in one run. Decimal 1234 becomes &H1234, with each decimal
        ' digit in its own nibble, and &H567 becomes decimal 567.
        cScriptVdf.WriteInt(1, 0, 1234) : cScriptVdf.WriteInt(1, 1, &H567)
        Lauf()
        Assert.Equal(&H1234, cScriptVdf.ReadInt(2, 0))
        Assert.Equal(567, cScriptVdf.ReadInt(2, 1))
    End Sub

    <Fact>
    Public Sub B104_One_of_64()
        ' The input is a 16-bit block of switch bits and the output one byte.
        Lade("One_of_64.FB", {P(0, 1, 0, 0, 16)}, {P(0, 2, 0, 0, 8)})
        Bit(1, 0, 5, 1)
        Lauf()
        ' Input bit 5 set gives 6, so positions are counted from 1 as in the 16-bit variant.
        Assert.Equal(6, cScriptVdf.ReadInt(2, 0))
    End Sub

    <Fact>
    Public Sub B104_One_of_64_WiederEingeschaltetesBitWirdAktiv()
        Lade("One_of_64.FB", {P(0, 1, 0, 0, 16)}, {P(0, 2, 0, 0, 8)})
        ' The order of inputs is bit 2 on, bit 2 off, bit 5 on, and then bit 2 on again.
        Bit(1, 0, 2, 1) : Lauf()
        Bit(1, 0, 2, 0) : Lauf()
        Bit(1, 0, 5, 1) : Lauf()
        Bit(1, 0, 2, 1) : Lauf()
        ' The last bit switched on wins (3 = bit 2 + 1). The block clears the older bit 5 and
        ' keeps bit 2.
        Assert.Equal({3, 1, 0}, {cScriptVdf.ReadInt(2, 0), Bit(1, 0, 2), Bit(1, 0, 5)})
    End Sub

    <Fact>
    Public Sub B132_OOA_Switch()
        Lade("OOA_Switch.FB", {P(0, 1, 0, 0, 1), P(1, 1, 0, 1, 1), P(2, 1, 0, 2, 1)}, {P(0, 2, 0, 0, 2)})
        ' Three trigger bits give three values: bit 1 gives 1, bit 2 gives 2 and bit 0 gives 0.
        ' The output is two bits wide.
        Bit(1, 0, 1, 1) : Lauf()
        Assert.Equal(1, cScriptVdf.ReadInt(2, 0))
        Bit(1, 0, 2, 1) : Lauf()
        Assert.Equal(2, cScriptVdf.ReadInt(2, 0))
        Bit(1, 0, 0, 1) : Lauf()
        Assert.Equal(0, cScriptVdf.ReadInt(2, 0))
        ' Without an "on" input the "auto" trigger is cleared as well.
        Lade("OOA_Switch.FB", {P(0, 1, 0, 0, 1), P(2, 1, 0, 2, 1)}, {P(0, 2, 0, 0, 2)})
        Bit(1, 0, 2, 1) : Lauf()
        ' In this second load the "on" input (parameter 1) is not linked. The auto trigger still
        ' gives 2, and its bit is expected to be cleared.
        Assert.Equal({2, 0}, {cScriptVdf.ReadInt(2, 0), Bit(1, 0, 2)})
    End Sub

    <Fact>
    Public Sub B053_Percent_INT_InHundertstelProzent()
        Lade("Percent_INT.FB", {P(0, 1, 0), P(1, 1, 1)}, {P(0, 2, 0), P(1, 2, 1)})
        ' The inputs 1 and 3 sum to 4.
        cScriptVdf.WriteInt(1, 0, 1) : cScriptVdf.WriteInt(1, 1, 3)
        Lauf()
        ' 1 / 4 = 25 % and 3 / 4 = 75 %. The outputs 2500 and 7500 therefore give each share in
        ' hundredths of a percent.
        Assert.Equal({2500, 7500}, {cScriptVdf.ReadInt(2, 0), cScriptVdf.ReadInt(2, 1)})
    End Sub

    <Fact>
    Public Sub B061_Average_INT()
        ' Parameter 2 is the constant "9".
        Lade("Average_INT.FB", {P(0, 1, 0), P(1, 1, 1), P(2, 0, 0, 0, 0, "9")}, {P(0, 2, 0), P(1, 2, 1), P(2, 2, 2)})
        cScriptVdf.WriteInt(1, 0, 2) : cScriptVdf.WriteInt(1, 1, 4)
        Lauf()
        ' With inputs 2 and 4 and the constant 9, the outputs fit (2 + 4 + 9) / 3 = 5 as the mean,
        ' 2 as the minimum and 9 as the maximum.
        Assert.Equal({5, 2, 9}, {cScriptVdf.ReadInt(2, 0), cScriptVdf.ReadInt(2, 1), cScriptVdf.ReadInt(2, 2)})
    End Sub

    <Fact>
    Public Sub B107_Swi_to_Value()
        ' Parameter 0 is a 3-bit selector at 1/0 and parameter 1 an integer at 1/1. Parameter 3
        ' holds the constant 77.
        Lade("Swi_to_Value.FB", {P(0, 1, 0, 0, 3), P(1, 1, 1), P(3, 0, 0, 0, 0, "77")}, {P(0, 2, 0)})
        cScriptVdf.WriteInt(1, 1, 5)
        Lauf()
        ' With the selector at 0 the value of the integer input (5) is passed through.
        Assert.Equal(5, cScriptVdf.ReadInt(2, 0))
        cScriptVdf.WriteInt(1, 0, 2)
        Lauf()
        ' Selector value 2 picks the constant 77 given at parameter 3.
        Assert.Equal(77, cScriptVdf.ReadInt(2, 0))
    End Sub

    <Fact>
    Public Sub B108_Greater_Less_REAL()
        ' The lower limit 10 and the upper limit 20 are constants. The input is a 32-bit REAL.
        Lade("Greater_Less_REAL.FB", {P(0, 1, 0, 0, 32), P(1, 0, 0, 0, 0, "10"), P(2, 0, 0, 0, 0, "20")}, {P(0, 2, 0, 0, 1), P(1, 2, 0, 1, 1)})
        cScriptVdf.WriteReal(1, 0, 5.5F)
        Lauf()
        ' 5.5 lies below 10, so the first bit is set and the second cleared.
        Assert.Equal({1, 0}, {Bit(2, 0, 0), Bit(2, 0, 1)})
        cScriptVdf.WriteReal(1, 0, 25.0F)
        Lauf()
        ' 25.0 lies above 20, so the bits swap.
        Assert.Equal({0, 1}, {Bit(2, 0, 0), Bit(2, 0, 1)})
    End Sub

    <Fact>
    Public Sub B116_Real_S5Time()
        ' The REAL input is converted and the output read back as a time value.
        Lade("Real_S5Time.FB", {P(0, 1, 0, 0, 32)}, {P(0, 2, 0)})
        Lauf()
        cScriptVdf.WriteReal(1, 0, 5.0F)
        Lauf()
        ' The run before the write sees the input at its initial value. After 5.0 is written, the
        ' output read back through ReadSiT is expected to equal that same 5.0.
        Assert.Equal(5.0F, cScriptVdf.ReadSiT(2, 0))
    End Sub

    <Fact>
    Public Sub B154_Temp_Celsius_INT_Fahrenheit()
        ' Parameter 0 is a constant "1". The value goes from 1/1 to 2/1.
        Lade("Temp_Celsius_INT.FB", {P(1, 1, 1), P(0, 0, 0, 0, 0, "1")}, {P(1, 2, 1)})
        Lauf()
        cScriptVdf.WriteInt(1, 1, 212)
        Lauf()
        ' (212 − 32) × 5 / 9 = 100, so 212 °F comes out as 100 °C.
        Assert.Equal(100, cScriptVdf.ReadInt(2, 1))
    End Sub

    <Fact>
    Public Sub B161_Threshold_INT()
        ' The constants are 100 at parameter 0, 10 at parameter 1 and 20 at parameter 2. The
        ' measured value is read from 1/3.
        Lade("Threshold_INT.FB", {P(3, 1, 3), P(0, 0, 0, 0, 0, "100"), P(1, 0, 0, 0, 0, "10"), P(2, 0, 0, 0, 0, "20")}, {P(0, 2, 0), P(1, 2, 1), P(2, 2, 2, 0, 1), P(3, 2, 2, 1, 1), P(4, 2, 2, 2, 1)})
        cScriptVdf.WriteInt(1, 3, 85)
        Lauf()
        ' The two limits are 100 − 10 = 90 and 100 + 20 = 120.
        Assert.Equal({90, 120}, {cScriptVdf.ReadInt(2, 0), cScriptVdf.ReadInt(2, 1)})
        ' 85 lies below the lower limit 90. The three bits report this as 1, 1, 0.
        Assert.Equal({1, 1, 0}, {Bit(2, 2, 0), Bit(2, 2, 1), Bit(2, 2, 2)})
    End Sub

    <Fact>
    Public Sub B162_Length_mm_REAL_Zoll()
        ' Parameter 0 is the constant "1". The REAL goes from 1/2 to 2/2.
        Lade("Length_mm_REAL.FB", {P(1, 1, 2, 0, 32), P(0, 0, 0, 0, 0, "1")}, {P(1, 2, 2, 0, 32)})
        Lauf()
        cScriptVdf.WriteReal(1, 2, 2.0F)
        Lauf()
        ' 2 × 25.4 = 50.8, so 2 inches become 50.8 mm. The float compare allows three decimal
        ' places.
        Assert.Equal(50.8F, cScriptVdf.ReadReal(2, 2), 3)
        cScriptVdf.WriteReal(1, 2, 3.0F)
        Lauf()
        ' 3 × 25.4 = 76.2.
        Assert.Equal(76.2F, cScriptVdf.ReadReal(2, 2), 3)
    End Sub

    <Fact>
    Public Sub B137_MinMaxAv_REAL()
        ' The REAL value is at 1/0 and the reset bit at 1/2.0. The minimum goes to 2/0 and the
        ' maximum to 2/2, both 32 bits wide.
        Lade("MinMaxAv_REAL.FB", {P(0, 1, 0, 0, 32), P(1, 1, 2, 0, 1)}, {P(0, 2, 0, 0, 32), P(2, 2, 2, 0, 32)})
        ' The reset bit is set before the first value, so the block starts min and max from 5.0.
        cScriptVdf.WriteReal(1, 0, 5.0F) : Bit(1, 2, 0, 1)
        Lauf()
        cScriptVdf.WriteReal(1, 0, 2.0F) : Lauf()
        cScriptVdf.WriteReal(1, 0, 8.0F) : Lauf()
        ' After 5, 2 and 8 the minimum is 2 and the maximum is 8.
        Assert.Equal({2.0F, 8.0F}, {cScriptVdf.ReadReal(2, 0), cScriptVdf.ReadReal(2, 2)})
        ' The block has cleared the reset input after using it.
        Assert.Equal(0, Bit(1, 2, 0))
    End Sub

    <Fact>
    Public Sub B030_MinMaxAv_DINT()
        Lade("MinMaxAv_DINT.FB", {P(0, 1, 0, 0, 32), P(1, 1, 2, 0, 1)}, {P(0, 2, 0, 0, 32), P(2, 2, 2, 0, 32)})
        ' These values lie above the 16-bit range (50000, 20000, 80000), so the trace needs the
        ' 32-bit words.
        cScriptVdf.WriteDint(1, 0, 50000) : Bit(1, 2, 0, 1)
        Lauf()
        cScriptVdf.WriteDint(1, 0, 20000) : Lauf()
        cScriptVdf.WriteDint(1, 0, 80000) : Lauf()
        ' The minimum is 20000 and the maximum 80000.
        Assert.Equal({20000, 80000}, {cScriptVdf.ReadDint(2, 0), cScriptVdf.ReadDint(2, 2)})
    End Sub

    <Fact>
    Public Sub B126_MinMaxAv_INT()
        Lade("MinMaxAv_INT.FB", {P(0, 1, 0), P(1, 1, 2, 0, 1)}, {P(0, 2, 0), P(2, 2, 2)})
        ' This is the same trace in 16-bit words: 5 with reset, then 2, then 8.
        cScriptVdf.WriteInt(1, 0, 5) : Bit(1, 2, 0, 1)
        Lauf()
        cScriptVdf.WriteInt(1, 0, 2) : Lauf()
        cScriptVdf.WriteInt(1, 0, 8) : Lauf()
        ' The minimum is 2 and the maximum 8.
        Assert.Equal({2, 8}, {cScriptVdf.ReadInt(2, 0), cScriptVdf.ReadInt(2, 2)})
    End Sub

    <Fact>
    Public Sub B156_Random_INT_ImBereich_GleicheGrenzenLassenDenAusgang()
        Lade("Random_INT.FB", {P(0, 1, 0), P(1, 1, 1)}, {P(0, 2, 0)})
        ' The bounds are 10 and 20.
        cScriptVdf.WriteInt(1, 0, 10) : cScriptVdf.WriteInt(1, 1, 20)
        Dim hoechster As Integer = 0
        For i As Integer = 1 To 200
            Lauf()
            ' Every one of the 200 draws must lie within 10..20.
            Assert.InRange(cScriptVdf.ReadInt(2, 0), 10, 20)
            hoechster = Math.Max(hoechster, cScriptVdf.ReadInt(2, 0))
        Next
        ' The highest draw must reach 20, so the upper bound can come out itself.
        Assert.Equal(20, hoechster)
        ' The output is preset to −5 and the bounds made equal at 10.
        cScriptVdf.WriteInt(2, 0, -5) : cScriptVdf.WriteInt(1, 1, 10)
        Lauf()
        ' The preset −5 stays, so with equal bounds the block writes nothing.
        Assert.Equal(-5, cScriptVdf.ReadInt(2, 0))
    End Sub

    <Fact>
    Public Sub B042_Multi_PushButton_JedeTasteSchaltetUm()
        ' Each key drives its own output bit.
        Lade("Multi_PushButton.FB", {P(0, 1, 0, 0, 1), P(1, 1, 0, 1, 1)}, {P(0, 2, 0, 0, 1), P(1, 2, 0, 1, 1)})
        Bit(1, 0, 0, 1) : Lauf()
        Assert.Equal({1, 0}, {Bit(2, 0, 0), Bit(2, 0, 1)})
        ' Keeping key 0 pressed through a second run leaves output 0 on.
        Lauf()
        Assert.Equal(1, Bit(2, 0, 0))
        Bit(1, 0, 1, 1) : Lauf()
        ' Key 1 turns output 1 on and clears output 0.
        Assert.Equal({0, 1}, {Bit(2, 0, 0), Bit(2, 0, 1)})
    End Sub

    <Fact>
    Public Sub B083_One_of_16_bidirektional()
        ' The three input bits select a value and the output byte gets bit number + 1.
        Lade("One_of_16_bi.dir.FB", {P(0, 1, 0, 0, 1), P(1, 1, 0, 1, 1), P(2, 1, 0, 2, 1)}, {P(0, 2, 0, 0, 8), P(1, 2, 1, 0, 1)})
        Bit(1, 0, 1, 1) : Lauf()
        ' Bit 1 gives 2 and raises the flag bit.
        Assert.Equal({2, 1}, {cScriptVdf.ReadInt(2, 0), Bit(2, 1, 0)})
        Bit(1, 0, 2, 1) : Lauf(2)
        Assert.Equal(3, cScriptVdf.ReadInt(2, 0))
        ' After bit 2 is also set the value becomes 3, and the block has cleared bit 1.
        Assert.Equal(0, Bit(1, 0, 1))
    End Sub

    <Fact>
    Public Sub B171_BitCopy_Fl()
        ' One input bit is copied to three output bits in different words and at different
        ' offsets: 2/0.0, 2/0.3 and 2/1.0.
        Lade("BitCopy_Fl.FB", {P(0, 1, 0, 0, 1)}, {P(0, 2, 0, 0, 1), P(1, 2, 0, 3, 1), P(2, 2, 1, 0, 1)})
        Bit(1, 0, 0, 1) : Lauf()
        Assert.Equal({1, 1, 1}, {Bit(2, 0, 0), Bit(2, 0, 3), Bit(2, 1, 0)})
        Bit(1, 0, 0, 0) : Lauf()
        ' All three copies follow the input back to 0.
        Assert.Equal({0, 0, 0}, {Bit(2, 0, 0), Bit(2, 0, 3), Bit(2, 1, 0)})
    End Sub

    <Fact>
    Public Sub B133_PV_CheckModify_DINT()
        ' The 32-bit input at 1/0 feeds two output bits.
        Lade("PV-CheckkModify_DINT.FB", {P(0, 1, 0, 0, 32)}, {P(0, 2, 0, 0, 1), P(1, 2, 0, 1, 1)})
        cScriptVdf.WriteDint(1, 0, 70000) : Lauf()
        ' The first run with 70000 sets the first bit and clears the second.
        Assert.Equal({1, 0}, {Bit(2, 0, 0), Bit(2, 0, 1)})
        Lauf()
        ' A further run with the value unchanged is expected to have the second bit at 1.
        Assert.Equal(1, Bit(2, 0, 1))
    End Sub

    <Fact>
    Public Sub B074_Flank_count_BisZumMaximum()
        ' The up input is bit 0 and the reset input bit 2. The maximum is the constant 2 at
        ' parameter 3. The count goes to the 32-bit word 2/0 and the maximum flag to bit 2/2.0.
        Lade("Flank_count.FB", {P(0, 1, 0, 0, 1), P(2, 1, 0, 2, 1), P(3, 0, 0, 0, 0, "2")}, {P(0, 2, 0, 0, 32), P(1, 2, 2, 0, 1)})
        Bit(1, 0, 0, 1) : Lauf()
        ' After one rising edge the count is 1 and the flag is still 0.
        Assert.Equal({1, 0}, {cScriptVdf.ReadDint(2, 0), Bit(2, 2, 0)})
        Bit(1, 0, 0, 0) : Lauf()
        Bit(1, 0, 0, 1) : Lauf()
        ' After a second rising edge the count reaches the maximum 2 and the flag rises.
        Assert.Equal({2, 1}, {cScriptVdf.ReadDint(2, 0), Bit(2, 2, 0)})
        Bit(1, 0, 2, 1) : Lauf()
        ' The reset input brings both back to 0.
        Assert.Equal({0, 0}, {cScriptVdf.ReadDint(2, 0), Bit(2, 2, 0)})
    End Sub

    <Fact>
    Public Sub B074_Flank_count_MinAusPVNachKonstantemMax()
        ' The editor writes PRE only for a parameter with a constant: the min input after the constant max reads its PV.
        Lade("Flank_count.FB", {P(1, 1, 0, 1, 1), P(3, 0, 0, 0, 0, "5"), P(4, 1, 1)}, {P(0, 2, 0, 0, 32), P(2, 2, 2, 1, 1)})
        ' The minimum comes from 1/1, preset to −3. The down input is bit 1.
        cScriptVdf.WriteInt(1, 1, -3)
        Bit(1, 0, 1, 1) : Lauf()
        ' One down edge takes the count from 0 to −1. That is still above −3, so the minimum flag
        ' (2/2.1) stays 0.
        Assert.Equal({-1, 0}, {cScriptVdf.ReadDint(2, 0), Bit(2, 2, 1)})
    End Sub

    <Fact>
    Public Sub B163_OOA_Multi_Switch()
        ' The input is three bits at 1/0 and the output two bits at 2/0.
        Lade("OOA_Multi_Switch.FB", {P(0, 1, 0, 0, 3)}, {P(0, 2, 0, 0, 2)})
        ' Bit 1 gives 1 and bit 2 gives 2.
        Bit(1, 0, 1, 1) : Lauf()
        Assert.Equal(1, cScriptVdf.ReadInt(2, 0))
        Bit(1, 0, 2, 1) : Lauf()
        Assert.Equal(2, cScriptVdf.ReadInt(2, 0))
        Bit(1, 0, 0, 1) : Lauf()
        ' Bit 0 gives 0, and the block also clears the whole input word.
        Assert.Equal({0, 0}, {cScriptVdf.ReadInt(2, 0), cScriptVdf.ReadInt(1, 0)})
        ' The last channel (NR 15) with its own output while the first output is not linked.
        Lade("OOA_Multi_Switch.FB", {P(0, 1, 0, 0, 3), P(15, 1, 1, 0, 3)}, {P(15, 2, 1, 0, 2)})
        ' Channel 15's own trigger at 1/1.1 drives its own output at 2/1.
        Bit(1, 1, 1, 1) : Lauf()
        Assert.Equal(1, cScriptVdf.ReadInt(2, 1))
    End Sub

    <Fact>
    Public Sub B023_Integer_to_Integer_InBeideRichtungen()
        ' Parameter 0 is the constant "0". The pair is 1/1 and 2/1.
        Lade("Integer_to_Integer.FB", {P(1, 1, 1), P(0, 0, 0, 0, 0, "0")}, {P(1, 2, 1)})
        ' A change on the input side is copied to the output side.
        cScriptVdf.WriteInt(1, 1, 5) : Lauf()
        Assert.Equal(5, cScriptVdf.ReadInt(2, 1))
        ' A change written on the output side comes back to the input side. The block thus watches
        ' both words for a change.
        cScriptVdf.WriteInt(2, 1, 9) : Lauf()
        Assert.Equal(9, cScriptVdf.ReadInt(1, 1))
    End Sub

    <Fact>
    Public Sub B159_REAL_to_REAL_InBeideRichtungen()
        Lade("REAL_to_REAL.FB", {P(1, 1, 2, 0, 32), P(0, 0, 0, 0, 0, "0")}, {P(1, 2, 2, 0, 32)})
        ' This is the same two-way copy with REAL values: 1.5 goes forward and 2.25 comes back.
        cScriptVdf.WriteReal(1, 2, 1.5F) : Lauf()
        Assert.Equal(1.5F, cScriptVdf.ReadReal(2, 2))
        cScriptVdf.WriteReal(2, 2, 2.25F) : Lauf()
        Assert.Equal(2.25F, cScriptVdf.ReadReal(1, 2))
    End Sub

    <Fact>
    Public Sub B008_Heartbeat()
        ' Parameter 1 is the constant "1". The output bit is at 2/0.0 and a counter word at 2/1.
        Lade("Heartbeat.FB", {P(1, 0, 0, 0, 0, "1")}, {P(0, 2, 0, 0, 1), P(1, 2, 1)})
        Lauf()
        ' The first run sets the bit and the counter to 1.
        Assert.Equal({1, 1}, {Bit(2, 0, 0), cScriptVdf.ReadInt(2, 1)})
        Threading.Thread.Sleep(200)
        Lauf()
        ' After 200 ms the bit is 0 again.
        Assert.Equal(0, Bit(2, 0, 0))
    End Sub

    <Fact>
    Public Sub B103_ON_OFF_Pulse()
        ' The pulse length is 30, given as a constant at parameter 1. The output bit is at 2/0.0
        ' and a 32-bit count at 2/2.
        Lade("ON_OFF_Pulse.FB", {P(0, 1, 0, 0, 1), P(1, 0, 0, 0, 0, "30")}, {P(0, 2, 0, 0, 1), P(1, 2, 2, 0, 32)})
        Lauf()
        ' With the input at 0 no pulse is given.
        Assert.Equal(0, Bit(2, 0, 0))
        Bit(1, 0, 0, 1) : Lauf()
        ' The input change starts the pulse and counts it once.
        Assert.Equal({1, 1}, {Bit(2, 0, 0), cScriptVdf.ReadDint(2, 2)})
        Threading.Thread.Sleep(100)
        Lauf()
        ' After 100 ms, well past 30, the pulse has ended.
        Assert.Equal(0, Bit(2, 0, 0))
    End Sub

    <Fact>
    Public Sub B148_TIMER_LaeuftAbUndSetztStartZurueck()
        ' The timer's time is the constant 50 at parameter 1.
        Lade("TIMER.FB", {P(0, 1, 0, 0, 1), P(1, 0, 0, 0, 0, "50")}, {P(0, 2, 0, 0, 1)})
        Bit(1, 0, 0, 1) : Lauf()
        ' The timer has just started, so the output is still 0.
        Assert.Equal(0, Bit(2, 0, 0))
        ' A sleep of 120 ms leaves a margin over the 50 ms for scheduling delays.
        Threading.Thread.Sleep(120)
        Lauf()
        ' The timer has run out, so the output is 1 and the block has cleared its start input.
        Assert.Equal({1, 0}, {Bit(2, 0, 0), Bit(1, 0, 0)})
    End Sub

    <Fact>
    Public Sub B033_TODAY()
        ' The block has no inputs. Day and month go to one byte each and the year to a whole word.
        Lade("TODAY.FB", {}, {P(0, 2, 0, 0, 8), P(1, 2, 1, 0, 8), P(2, 2, 2)})
        Lauf()
        Assert.Equal({Now.Day, Now.Month, Now.Year}, {cScriptVdf.ReadInt(2, 0), cScriptVdf.ReadInt(2, 1), cScriptVdf.ReadInt(2, 2)})
    End Sub

    <Fact>
    Public Sub B050_Sun_time_Sommeranfang_OhneOrtKeineAusgabe()
        ' Parameters 0 to 5 are all constants: latitude 52.5, longitude 13.4, a summer-solstice
        ' date (year, month, day) and 2 at parameter 5.
        Lade("Sun_time.FB", {P(0, 0, 0, 0, 0, "52.5"), P(1, 0, 0, 0, 0, "13.4"), P(2, 0, 0, 0, 0, "2024"), P(3, 0, 0, 0, 0, "6"), P(4, 0, 0, 0, 0, "21"), P(5, 0, 0, 0, 0, "2")}, {P(0, 2, 0), P(1, 2, 1)})
        Lauf()
        ' The test accepts a window of 30 for each output instead of an exact value.
        Assert.InRange(cScriptVdf.ReadInt(2, 0), 270, 300)
        Assert.InRange(cScriptVdf.ReadInt(2, 1), 1280, 1310)
        ' With only the year given and no position, both outputs are expected to be 0.
        Lade("Sun_time.FB", {P(2, 0, 0, 0, 0, "2024")}, {P(0, 2, 0), P(1, 2, 1)})
        Lauf()
        Assert.Equal({0, 0}, {cScriptVdf.ReadInt(2, 0), cScriptVdf.ReadInt(2, 1)})
    End Sub

    <Fact>
    Public Sub B165_Stack_32_LeererStapelMeldet()
        ' Push is input bit 0 and pop bit 1. The count goes to 2/0 and the empty flag to 2/1.0.
        Lade("Stack_32.FB", {P(0, 1, 0, 0, 1), P(1, 1, 0, 1, 1), P(5, 1, 1, 0, 1)}, {P(0, 2, 0), P(5, 2, 1, 0, 1)})
        For i As Integer = 1 To 2
            ' Each push is a set followed by a clear, so every loop gives one rising edge.
            Bit(1, 0, 0, 1) : Lauf()
            Bit(1, 0, 0, 0) : Lauf()
        Next
        ' Two pushes give a count of 2.
        Assert.Equal(2, cScriptVdf.ReadInt(2, 0))
        Bit(1, 0, 1, 1) : Lauf()
        ' One pop leaves 1 entry, so the stack is not empty.
        Assert.Equal("1 0", cScriptVdf.ReadInt(2, 0) & " " & Bit(2, 1, 0))
        ' Each pop needs its own 0→1 change.
        Bit(1, 0, 1, 0) : Lauf() : Bit(1, 0, 1, 1) : Lauf()
        Bit(1, 0, 1, 0) : Lauf() : Bit(1, 0, 1, 1) : Lauf()
        ' The first of these two pops empties the stack. The second finds it empty, so the count
        ' stays 0 and the empty flag is 1.
        Assert.Equal("0 1", cScriptVdf.ReadInt(2, 0) & " " & Bit(2, 1, 0))
    End Sub

    <Fact>
    Public Sub B151_Compare_INT_Block()
        ' The compared range runs from word 1/0 (parameter 0) to word 1/3 (parameter 1).
        Lade("Compare_INT_Block.FB", {P(0, 1, 0), P(1, 1, 3)}, {P(0, 2, 0, 0, 1), P(1, 2, 0, 1, 1)})
        ' All four words get 6.
        For pv As Integer = 0 To 3
            cScriptVdf.WriteInt(1, pv, 6)
        Next
        Lauf()
        ' With all values equal the first bit is set and the second cleared.
        Assert.Equal({1, 0}, {Bit(2, 0, 0), Bit(2, 0, 1)})
        cScriptVdf.WriteInt(1, 2, 7)
        Lauf()
        ' One differing word (7 at 1/2) swaps the bits.
        Assert.Equal({0, 1}, {Bit(2, 0, 0), Bit(2, 0, 1)})
        ' With a hold time all equal 0s, as the cleared group has them, are shown too.
        Lade("Compare_INT_Block.FB", {P(0, 1, 0), P(1, 1, 3), P(6, 0, 0, 0, 0, "30000")}, {P(0, 2, 0, 0, 1), P(1, 2, 0, 1, 1)})
        Lauf()
        Assert.Equal({1, 0}, {Bit(2, 0, 0), Bit(2, 0, 1)})
    End Sub

    <Fact>
    Public Sub B164_Minute_Index_MinutenSeit2021()
        ' The constant "1530" at parameter 1 is a minute index to be split into its parts.
        Lade("Minute_Index.FB", {P(0, 0, 0, 0, 0, "5"), P(1, 0, 0, 0, 0, "1530")}, {P(0, 2, 0, 0, 32), P(1, 2, 2, 0, 1), P(2, 2, 3), P(3, 2, 4), P(4, 2, 5), P(5, 2, 6), P(6, 2, 7)})
        Lauf()
        ' The 32-bit output counts the minutes since the start of the index's base year. It may
        ' differ by one from the test's own count, since the two clock readings are a moment
        ' apart.
        Assert.InRange(cScriptVdf.ReadDint(2, 0), CInt((Now - New Date(2021, 1, 1)).TotalMinutes) - 1, CInt((Now - New Date(2021, 1, 1)).TotalMinutes) + 1)
        ' 1530 = 1440 + 90, which is one whole day plus 1 h 30 min. That gives day 2, month 1, the
        ' base year, hour 1 and minute 30.
        Assert.Equal({2, 1, 2021, 1, 30}, {cScriptVdf.ReadInt(2, 3), cScriptVdf.ReadInt(2, 4), cScriptVdf.ReadInt(2, 5), cScriptVdf.ReadInt(2, 6), cScriptVdf.ReadInt(2, 7)})
    End Sub

    <Fact>
    Public Sub B010_Heartb_Analyser_StillerPartnerIstFehler()
        ' The partner's bit is at 1/0.0 and the constant "1" at parameter 2. The outputs are OK
        ' (2/0.0), error (2/0.1) and a counter word (2/1).
        Lade("Heartb_Analyser.FB", {P(0, 1, 0, 0, 1), P(2, 0, 0, 0, 0, "1")}, {P(0, 2, 0, 0, 1), P(1, 2, 0, 1, 1), P(2, 2, 1)})
        Lauf()
        ' The partner's bit changes once.
        Bit(1, 0, 0, 1)
        Threading.Thread.Sleep(150) : Lauf()
        ' After 150 ms the change has been seen: OK is 1, error is 0 and the counter is 1.
        Assert.Equal({1, 0, 1}, {Bit(2, 0, 0), Bit(2, 0, 1), cScriptVdf.ReadInt(2, 1)})
        Threading.Thread.Sleep(150) : Lauf()
        ' The bit has not changed for a further 150 ms. This is judged a fault, so OK drops and
        ' error rises.
        Assert.Equal({0, 1}, {Bit(2, 0, 0), Bit(2, 0, 1)})
    End Sub

    <Fact>
    Public Sub B013_Step_Timer_ZaehltBisZumEndwert()
        ' The start input is bit 0. Parameters 3 to 6 are the constants 0 as start, 3 as end, 1 as
        ' step and 20. The value goes to 2/0, and 2/1.0 and 2/1.1 are status bits.
        Lade("Step_Timer.FB", {P(0, 1, 0, 0, 1), P(3, 0, 0, 0, 0, "0"), P(4, 0, 0, 0, 0, "3"), P(5, 0, 0, 0, 0, "1"), P(6, 0, 0, 0, 0, "20")}, {P(0, 2, 0), P(1, 2, 1, 0, 1), P(2, 2, 1, 1, 1)})
        Bit(1, 0, 0, 1)
        LaufBis(Function() Bit(2, 1, 1) = 1, 40, 30)
        ' The value ends at 3, the end bit is set and the start input is cleared by the block.
        Assert.Equal({3, 1, 0}, {cScriptVdf.ReadInt(2, 0), Bit(2, 1, 1), Bit(1, 0, 0)})
    End Sub

    <Fact>
    Public Sub B013_Step_Timer_ResetAuchBeiAnfangGleichEnde()
        ' The start and end values are both 3. The start and reset inputs are linked.
        Lade("Step_Timer.FB", {P(0, 1, 0, 0, 1), P(2, 1, 0, 2, 1), P(3, 0, 0, 0, 0, "3"), P(4, 0, 0, 0, 0, "3")}, {P(0, 2, 0), P(1, 2, 1, 0, 1), P(2, 2, 1, 1, 1)})
        ' The start input, the reset input and the end bit are all set before the single run.
        Bit(1, 0, 0, 1) : Bit(1, 0, 2, 1) : Bit(2, 1, 1, 1)
        Lauf()
        ' The reset is honoured even with start equal to end: all three bits are 0 and the value
        ' stands at the end value 3.
        Assert.Equal({0, 0, 0, 3}, {Bit(1, 0, 0), Bit(1, 0, 2), Bit(2, 1, 1), cScriptVdf.ReadInt(2, 0)})
    End Sub

    <Fact>
    Public Sub B100_TON_TOFF()
        ' The time is the constant 50 at parameter 1. TON is bit 2/0.0 and TOFF is bit 2/0.1.
        Lade("TON_TOFF.FB", {P(0, 1, 0, 0, 1), P(1, 0, 0, 0, 0, "50")}, {P(0, 2, 0, 0, 1), P(1, 2, 0, 1, 1)})
        Bit(1, 0, 0, 1) : Lauf()
        ' Switching on raises TOFF at once, while TON waits for the time.
        Assert.Equal({0, 1}, {Bit(2, 0, 0), Bit(2, 0, 1)})
        Threading.Thread.Sleep(100) : Lauf()
        ' After 100 ms, longer than 50, TON is 1.
        Assert.Equal(1, Bit(2, 0, 0))
        Bit(1, 0, 0, 0) : Lauf()
        ' Switching off drops TON at once and keeps TOFF running.
        Assert.Equal({0, 1}, {Bit(2, 0, 0), Bit(2, 0, 1)})
        Threading.Thread.Sleep(100) : Lauf()
        ' Once the time has passed, TOFF is 0 as well.
        Assert.Equal({0, 0}, {Bit(2, 0, 0), Bit(2, 0, 1)})
    End Sub

    <Fact>
    Public Sub B100_TON_TOFF_ResetImNachlaufSetztTOFFZurueck()
        ' The run-out time is long here (5000), so TOFF is certain to still be running when the
        ' reset arrives.
        Lade("TON_TOFF.FB", {P(0, 1, 0, 0, 1), P(1, 0, 0, 0, 0, "5000"), P(2, 1, 0, 1, 1)}, {P(0, 2, 0, 0, 1), P(1, 2, 0, 1, 1)})
        Bit(1, 0, 0, 1) : Lauf()
        Bit(1, 0, 0, 0) : Lauf()
        Assert.Equal(1, Bit(2, 0, 1))
        Bit(1, 0, 1, 1) : Lauf()
        ' The reset input, bit 1, clears both outputs at once during the run-out.
        Assert.Equal({0, 0}, {Bit(2, 0, 0), Bit(2, 0, 1)})
    End Sub

    <Fact>
    Public Sub B045_TON_AND()
        ' The two AND inputs are bits 0 and 1, and the delay is the constant 50 at parameter 2.
        Lade("TON_AND.FB", {P(0, 1, 0, 0, 1), P(1, 1, 0, 1, 1), P(2, 0, 0, 0, 0, "50")}, {P(0, 2, 0, 0, 1), P(1, 2, 0, 1, 1)})
        Bit(1, 0, 0, 1) : Lauf()
        Threading.Thread.Sleep(100) : Lauf()
        ' Only one input has been on for 100 ms, so the delayed output stays 0.
        Assert.Equal(0, Bit(2, 0, 0))
        Bit(1, 0, 1, 1) : Lauf()
        ' With both inputs on, the second output bit rises at once and the first still waits.
        Assert.Equal({0, 1}, {Bit(2, 0, 0), Bit(2, 0, 1)})
        Threading.Thread.Sleep(100) : Lauf()
        ' After the delay the first output is also 1.
        Assert.Equal(1, Bit(2, 0, 0))
    End Sub

    <Fact>
    Public Sub B057_Flick_Pulse()
        ' The on time and the off time are each the constant 30.
        Lade("Flick_Pulse.FB", {P(0, 1, 0, 0, 1), P(1, 0, 0, 0, 0, "30"), P(2, 0, 0, 0, 0, "30")}, {P(0, 2, 0, 0, 1), P(1, 2, 0, 1, 1)})
        Bit(1, 0, 0, 1) : Lauf()
        ' Right after switching on, both outputs are still 0.
        Assert.Equal({0, 0}, {Bit(2, 0, 0), Bit(2, 0, 1)})
        Threading.Thread.Sleep(80) : Lauf()
        ' 80 ms later both are 1.
        Assert.Equal({1, 1}, {Bit(2, 0, 0), Bit(2, 0, 1)})
        Threading.Thread.Sleep(80) : Lauf()
        ' Another 80 ms later both are 0 again, so the outputs alternate with the 30/30 timing.
        Assert.Equal({0, 0}, {Bit(2, 0, 0), Bit(2, 0, 1)})
    End Sub

    <Fact>
    Public Sub B152_FiFo_Ay_INT_MittelwertDesFelds()
        ' Parameter 1 is the array at 3/0, and the mean goes to 2/0.
        Lade("FiFo_Ay_INT.FB", {P(0, 1, 0), P(1, 3, 0, 0, 32)}, {P(0, 2, 0)})
        ' The array is given 4 places before the first run.
        Feld(3, 0, 4)
        For Each w As Integer In {4, 8, 12, 16}
            cScriptVdf.WriteInt(1, 0, w) : Lauf()
        Next
        ' The mean of 4, 8, 12 and 16 is 40 / 4 = 10.
        Assert.Equal(10, cScriptVdf.ReadInt(2, 0))
        ' The array keeps its 4 places, so values roll through it and do not extend it.
        Assert.Equal(4, cScriptVdf.Array_Length(3, 0))
    End Sub

    <Fact>
    Public Sub B110_VDF_to_ArrayINT_ZielOhneFeldIstFehler()
        ' All five parameters are constants. The target for parameter 0 is array group 3 number 1,
        ' which is absent at first.
        Lade("VDF_to_ArrayINT.FB", {P(0, 0, 0, 0, 0, "1"), P(1, 0, 0, 0, 0, "0"), P(2, 0, 0, 0, 0, "3"), P(3, 0, 0, 0, 0, "3"), P(4, 0, 0, 0, 0, "1")}, {P(0, 2, 0), P(1, 2, 1, 0, 1), P(2, 2, 1, 1, 1)})
        ' The "done" bit is preset to 1 so that the test can see it being cleared.
        Bit(2, 1, 0, 1) : Lauf()
        ' The missing target array is reported as −10.
        Assert.Equal(-10, cScriptVdf.ReadInt(2, 0))
        ' The error clears "done" and sets "done neg.".
        Assert.Equal({0, 1}, {Bit(2, 1, 0), Bit(2, 1, 1)})
        ' Once array 3/1 exists with 3 places, the same block copies into it.
        Feld(3, 1, 3)
        For pv As Integer = 0 To 2
            cScriptVdf.WriteInt(1, pv, 5 + pv)
        Next
        Lauf()
        ' The three words 1/0..1/2 written as 5, 6 and 7 appear as the array's items 0 to 2.
        Assert.Equal({5, 6, 7}, {cScriptVdf.ReadArrayItem(3, 1, 0), cScriptVdf.ReadArrayItem(3, 1, 1), cScriptVdf.ReadArrayItem(3, 1, 2)})
    End Sub

    <Fact>
    Public Sub B172_ArrayINT_Copy_ZuVieleElementeIstFehler()
        ' All seven parameters are constants. They are read here as source array 0, start index 1,
        ' count 2 and target array 1, and the exact order follows the block.
        Lade("ArrayINT_Copy.FB", {P(0, 0, 0, 0, 0, "3"), P(1, 0, 0, 0, 0, "0"), P(2, 0, 0, 0, 0, "3"), P(3, 0, 0, 0, 0, "1"), P(4, 0, 0, 0, 0, "1"), P(5, 0, 0, 0, 0, "0"), P(6, 0, 0, 0, 0, "2")}, {P(0, 2, 0), P(1, 2, 1, 0, 1)})
        Feld(3, 0, 3) : Feld(3, 1, 3)
        ' The source items 1 and 2 hold 11 and 12.
        cScriptVdf.WriteArrayItem(3, 0, 1, 11) : cScriptVdf.WriteArrayItem(3, 0, 2, 12)
        Lauf()
        ' The output word shows 2 copied items and the done bit is set.
        Assert.Equal({2, 1}, {cScriptVdf.ReadInt(2, 0), Bit(2, 1, 0)})
        ' Items 1 and 2 of the source land at items 0 and 1 of the target.
        Assert.Equal({11, 12}, {cScriptVdf.ReadArrayItem(3, 1, 0), cScriptVdf.ReadArrayItem(3, 1, 1)})
        ' The target is shrunk to one place, too few for the two items.
        Feld(3, 1, 1)
        Lauf()
        ' Too many elements for the target is reported as −13.
        Assert.Equal(-13, cScriptVdf.ReadInt(2, 0))
    End Sub

    <Fact>
    Public Sub B096_ByteChronoAy_SekundenJeZustand()
        ' The input bit is at 1/0.0 and the output a 32-bit array at 3/0 with 4 places.
        Lade("ByteChronoAy.FB", {P(0, 1, 0, 0, 1)}, {P(0, 3, 0, 0, 32)})
        Feld(3, 0, 4)
        Bit(1, 0, 0, 1)
        Lauf()
        ' Item 2 is read after the first run with the input bit at 1, as the baseline.
        Dim vorher As Integer = cScriptVdf.ReadArrayItem(3, 0, 2)
        Threading.Thread.Sleep(1100)
        Lauf()
        ' A sleep of 1.1 s adds 1 or 2 seconds to item 2, depending on where the second boundaries
        ' fall.
        Assert.InRange(cScriptVdf.ReadArrayItem(3, 0, 2) - vorher, 1, 2)
        ' Items 0 and 1 do not grow while the input is 1.
        Assert.Equal({0, 0}, {cScriptVdf.ReadArrayItem(3, 0, 0), cScriptVdf.ReadArrayItem(3, 0, 1)})
    End Sub

    <Fact>
    Public Sub B011_SwiChrono_SekundenJeSchalterstellung()
        ' The switch is two bits at 1/0. The times for positions are 32-bit words at 2/0 and 2/2.
        Lade("SwiChrono.FB", {P(0, 1, 0, 0, 2)}, {P(0, 2, 0, 0, 32), P(2, 2, 2, 0, 32)})
        ' Switch position 2 is set.
        cScriptVdf.WriteInt(1, 0, 2)
        Lauf()
        Dim vorher As Integer = cScriptVdf.ReadDint(2, 2)
        Threading.Thread.Sleep(1100)
        Lauf()
        ' The word at 2/2 gains 1 or 2 s in 1.1 s.
        Assert.InRange(cScriptVdf.ReadDint(2, 2) - vorher, 1, 2)
        ' The word at 2/0 stays 0.
        Assert.Equal(0, cScriptVdf.ReadDint(2, 0))
    End Sub

    <Fact>
    Public Sub B098_Chronometer_ZaehltEinSekunden()
        ' The run bit is 1/0.0 and the reset bit 1/0.1. The seconds go to 2/0 and a second count
        ' to 2/2.
        Lade("Chronometer.FB", {P(0, 1, 0, 0, 1), P(1, 1, 0, 1, 1)}, {P(0, 2, 0, 0, 32), P(1, 2, 2, 0, 32)})
        ' Reset and run are set together.
        Bit(1, 0, 1, 1) : Bit(1, 0, 0, 1)
        Lauf()
        ' The reset is consumed: the block clears it in the first run.
        Assert.Equal(0, Bit(1, 0, 1))
        Threading.Thread.Sleep(1100)
        Lauf()
        ' 1.1 s of running gives 1 or 2 seconds.
        Assert.InRange(cScriptVdf.ReadDint(2, 0), 1, 2)
        ' The word at 2/2 stays 0.
        Assert.Equal(0, cScriptVdf.ReadDint(2, 2))
    End Sub

    <Fact>
    Public Sub B093_Ramp_switch_RampeHinaufUndHinab()
        ' The constants are 0 at parameter 1, 1 at parameter 2, 10 at parameter 3 and 3 at
        ' parameter 4. The outputs are a bit at 2/0.0, a REAL at 2/2 and a word at 2/1.
        Lade("Ramp_switch.FB", {P(0, 1, 0, 0, 1), P(1, 0, 0, 0, 0, "0"), P(2, 0, 0, 0, 0, "1"), P(3, 0, 0, 0, 0, "10"), P(4, 0, 0, 0, 0, "3")}, {P(0, 2, 0, 0, 1), P(1, 2, 2, 0, 32), P(2, 2, 1)})
        Bit(1, 0, 0, 1)
        ' Ten runs 20 ms apart give the ramp time to climb.
        For i As Integer = 1 To 10
            Lauf() : Threading.Thread.Sleep(20)
        Next
        ' With the input on, the output bit is 1 and the integer output has reached 3.
        Assert.Equal({1, 3}, {Bit(2, 0, 0), cScriptVdf.ReadInt(2, 1)})
        ' The REAL output also shows 3.0.
        Assert.Equal(3.0F, cScriptVdf.ReadReal(2, 2))
        Bit(1, 0, 0, 0)
        For i As Integer = 1 To 10
            Lauf() : Threading.Thread.Sleep(20)
        Next
        ' With the input off for ten more runs, the ramp falls back to 0 and the bit clears.
        Assert.Equal({0, 0}, {Bit(2, 0, 0), cScriptVdf.ReadInt(2, 1)})
    End Sub

    <Fact>
    Public Sub B059_Step_value_PendeltZwischenMinUndMax()
        ' The start input is bit 0 and the reset input bit 5. The constants are 0, 1, 10 and 2 at
        ' parameters 1 to 4. The value is read at 2/2.
        Lade("Step_value.FB", {P(0, 1, 0, 0, 1), P(5, 1, 0, 5, 1), P(1, 0, 0, 0, 0, "0"), P(2, 0, 0, 0, 0, "1"), P(3, 0, 0, 0, 0, "10"), P(4, 0, 0, 0, 0, "2")}, {P(0, 2, 0, 0, 32), P(1, 2, 2)})
        Bit(1, 0, 0, 1)
        Dim werte As New List(Of Integer)
        ' Each of the 12 runs records the value, 20 ms apart.
        For i As Integer = 1 To 12
            Lauf() : werte.Add(cScriptVdf.ReadInt(2, 2)) : Threading.Thread.Sleep(20)
        Next
        ' The value never goes above the maximum 2.
        Assert.Equal(2, werte.Max)
        ' After the first 2 a smaller value appears, so the value turns back down instead of
        ' stopping at 2.
        Assert.Contains(werte.Skip(werte.IndexOf(2)), Function(w) w < 2)
        ' The reset bit brings the value back to 0.
        Bit(1, 0, 5, 1) : Lauf()
        ' The reset also clears the start input.
        Assert.Equal({0, 0}, {cScriptVdf.ReadInt(2, 2), Bit(1, 0, 0)})
    End Sub

    <Fact>
    Public Sub B025_CounterConv_ImpulseInMengen()
        ' The 32-bit pulse input is at 1/0 and a second input word at 1/2. The constant 2 is at
        ' parameter 1 and 7 at parameter 5.
        Lade("CounterConv.FB", {P(0, 1, 0, 0, 32), P(3, 1, 2), P(1, 0, 0, 0, 0, "2"), P(5, 0, 0, 0, 0, "7")}, {P(0, 2, 0, 0, 32), P(1, 2, 2)})
        cScriptVdf.WriteDint(1, 0, 1000) : cScriptVdf.WriteInt(1, 2, 40)
        ' The forecast divides by the seconds into the hour; in its first seconds it overflows and the block writes nothing.
        If Now.Minute = 0 AndAlso Now.Second < 5 Then Threading.Thread.Sleep(5000)
        Lauf()
        ' The expected values match 1000 × 2 + 7 = 2007 for the 32-bit total and 40 × 2 = 80 for
        ' the word.
        Assert.Equal({2007, 80}, {cScriptVdf.ReadDint(2, 0), cScriptVdf.ReadInt(2, 2)})
    End Sub

    ''' <summary>
    ''' This test drives ModGlobal's main loop directly and then starts a block that depends on that
    ''' loop having run.
    ''' </summary>
    <Fact>
    Public Sub Hochlauf_ProjektOhneSystemereignisPV_HauptschleifeMeldetDenStart()
        ' A project without a system-event PV, one channel whose first read has come back: the main loop notes the
        ' start-up before a version-gated block asks for it.
        If Kanal_Info Is Nothing Then KanäleAnlegen()
        ModGlobal.Projekt.Systemereignisse_PV.BitAnzahl = 0
        Kanal_Info(0).Aktiv = True
        ' One job for group 1, PV 39, already marked as having come back on its first read.
        kAuftraege(0).Add(New kAuftraege_Struct With {.GR = 1, .PV = 39, .Erstesmal_zurück = True})
        ErstesmalWurdeaufgefrischt = False
        glbSystemsteuerwort = ClearBit16(glbSystemsteuerwort, 0)
        Try
            ' MainSchleife is private and Shared, so it is reached through reflection and invoked
            ' with no target and no arguments.
            GetType(ModGlobal).GetMethod("MainSchleife", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static).Invoke(Nothing, Nothing)
            ' A single pass of the loop must have set the flag.
            Assert.True(ErstesmalWurdeaufgefrischt)
            ' The revise block needs the noted start-up, so it is loaded only after the loop.
            Lade("CounterRevise.FB", {P(8, 1, 0, 8, 1), P(0, 0, 0, 0, 0, "100000")}, {P(0, 3, 0, 0, 32), P(3, 2, 0, 3, 1)})
            Hochlauf()
        Finally
            ' The channel and its jobs are shared state. They are reset in Finally so that other
            ' tests do not find channel 0 active with a leftover job.
            Kanal_Info(0).Aktiv = False
            kAuftraege(0).Clear()
        End Try
    End Sub

    <Fact>
    Public Sub B085_CounterRevise_ZuKleinesFeldIstFehler()
        ' The trigger input is bit 8 at 1/0 and the constant 100000 is at parameter 0. The data
        ' array is 32-bit at 3/0 and the error bit is at 2/0.3.
        Lade("CounterRevise.FB", {P(8, 1, 0, 8, 1), P(0, 0, 0, 0, 0, "100000")}, {P(0, 3, 0, 0, 32), P(3, 2, 0, 3, 1)})
        Hochlauf()
        ' An array of 80 places is large enough.
        Feld(3, 0, 80)
        ' Counter 2 has no input: revise keeps its stored pair.
        cScriptVdf.WriteArrayItem(3, 0, 61, 5)
        Lauf()
        Bit(1, 0, 8, 1) : Lauf()
        ' 100000 is &H186A0. Its low 16 bits are &H86A0 in item 59 (masked, since the item may
        ' read back sign-extended) and its high word 1 is in item 60.
        Assert.Equal({&H86A0, 1}, {cScriptVdf.ReadArrayItem(3, 0, 59) And &HFFFF, cScriptVdf.ReadArrayItem(3, 0, 60)})
        Assert.Equal(5, cScriptVdf.ReadArrayItem(3, 0, 61))
        ' The error bit stays 0, and the trigger input is cleared after the revise.
        Assert.Equal({0, 0}, {Bit(2, 0, 3), Bit(1, 0, 8)})
        ' With only 10 places the same trigger must fail.
        Feld(3, 0, 10)
        Bit(1, 0, 8, 1) : Lauf()
        ' The error bit reports the array that is too small.
        Assert.Equal(1, Bit(2, 0, 3))
    End Sub

    <Fact>
    Public Sub B097_FText_for_recipe()
        ' The text number is built from the constant 100 and the input word at 1/0. The text goes
        ' to 2/0 (160 bits = 20 bytes).
        Lade("FText_for_recipe.FB", {P(1, 1, 0), P(0, 0, 0, 0, 0, "100")}, {P(0, 2, 0, 0, 160), P(1, 2, 20), P(2, 2, 21, 0, 1)})
        ' The text is stored under number 105, matching 100 + the 5 written below.
        Baustein().CALROZO.WriteFText(105, "Rezept Apfel")
        cScriptVdf.WriteInt(1, 0, 5)
        Lauf()
        ' The output holds the stored text, padded to the 20-byte field.
        Assert.Equal("Rezept Apfel", cScriptVdf.ReadASCII(2, 0, 20).Trim)
        ' The done bit at 2/21.0 is set.
        Assert.Equal({19521, 1}, {cScriptVdf.ReadInt(2, 20), Bit(2, 21, 0)})
    End Sub

    <Fact>
    Public Sub B153_HEX_DEC_InBeideRichtungen_AuchGetrennteAdressen()
        ' The HEX string is at 1/0 and the decimal value at 1/5. The outputs are the same words,
        ' so the block converts in place in both directions.
        Lade("HEX_DEC.FB", {P(0, 1, 0, 0, 32), P(1, 1, 5)}, {P(0, 1, 5), P(1, 1, 0, 0, 32)})
        cScriptVdf.WriteASCII(1, 0, "1F4")
        Lauf()
        ' &H1F4 = 256 + 15 × 16 + 4 = 500.
        Assert.Equal(500, cScriptVdf.ReadInt(1, 5))
        cScriptVdf.WriteInt(1, 5, 255)
        Lauf()
        ' 255 comes back as four uppercase hex digits with leading zeros.
        Assert.Equal("00FF", cScriptVdf.ReadASCII(1, 0, 4))
        ' With separate output addresses, the decimal result of the string goes to 2/0 instead.
        Lade("HEX_DEC.FB", {P(0, 1, 0, 0, 32), P(1, 1, 5)}, {P(0, 2, 0), P(1, 2, 5, 0, 32)})
        cScriptVdf.WriteASCII(1, 0, "1F4")
        Lauf()
        Assert.Equal(500, cScriptVdf.ReadInt(2, 0))
    End Sub

    <Fact>
    Public Sub B169_OpMain_Timer_WartungNachSchaltspielen()
        ' The switch input is bit 0, the reset bit 3 and the limit the constant 2. The count goes
        ' to 2/6 (32 bits) and the due bit to 2/10.0.
        Lade("OpMain_Timer.FB", {P(0, 1, 0, 0, 1), P(3, 1, 0, 3, 1), P(4, 0, 0, 0, 0, "2")}, {P(5, 2, 6, 0, 32), P(6, 2, 10, 0, 1)})
        ' Each loop is one switching cycle: on, then off.
        For i As Integer = 1 To 2
            Bit(1, 0, 0, 1) : Lauf()
            Bit(1, 0, 0, 0) : Lauf()
        Next
        ' Two cycles reach the limit, so the due bit rises.
        Assert.Equal({2, 1}, {cScriptVdf.ReadDint(2, 6), Bit(2, 10, 0)})
        Bit(1, 0, 3, 1) : Lauf()
        ' The reset clears the count and the due bit and is itself cleared.
        Assert.Equal({0, 0, 0}, {cScriptVdf.ReadDint(2, 6), Bit(2, 10, 0), Bit(1, 0, 3)})
    End Sub

    <Fact>
    Public Sub B094_RGB_LED_TasteSchaltetUm()
        ' The key is bit 0. Q is 2/0.0 and Q-negated is 2/0.1.
        Lade("RGB_LED.FB", {P(0, 1, 0, 0, 1)}, {P(0, 2, 0, 0, 1), P(1, 2, 0, 1, 1)})
        ' The first press switches on.
        Bit(1, 0, 0, 1) : Lauf()
        Assert.Equal({1, 0}, {Bit(2, 0, 0), Bit(2, 0, 1)})
        Bit(1, 0, 0, 0) : Lauf()
        ' A second press, after a release, switches off.
        Bit(1, 0, 0, 1) : Lauf()
        Assert.Equal({0, 1}, {Bit(2, 0, 0), Bit(2, 0, 1)})
    End Sub

    <Fact>
    Public Sub B094_RGB_LED_StatusVonAussenSchaltetQUndQneg()
        ' Here the status input, bit 1, is also linked.
        Lade("RGB_LED.FB", {P(0, 1, 0, 0, 1), P(1, 1, 0, 1, 1)}, {P(0, 2, 0, 0, 1), P(1, 2, 0, 1, 1)})
        Bit(1, 0, 0, 1) : Lauf()
        ' The key is released and at the same time the status reports the device on.
        Bit(1, 0, 0, 0) : Bit(1, 0, 1, 1) : Lauf()
        ' The device goes off by other means, then on again.
        Bit(1, 0, 1, 0) : Lauf()
        ' The status falling to 0 alone switches Q off and Q-negated on.
        Assert.Equal({0, 1}, {Bit(2, 0, 0), Bit(2, 0, 1)})
        Bit(1, 0, 1, 1) : Lauf()
        ' The status rising again switches Q back on without a key press.
        Assert.Equal({1, 0}, {Bit(2, 0, 0), Bit(2, 0, 1)})
    End Sub

    <Fact>
    Public Sub B130_MKT_ueberDemMittelwert()
        ' The constants are 83144 at parameter 1 and 1 at parameter 2. The value is at 1/0 and the
        ' result at 2/0, both REALs.
        Lade("MKT.FB", {P(0, 1, 0, 0, 32), P(1, 0, 0, 0, 0, "83144"), P(2, 0, 0, 0, 0, "1")}, {P(0, 2, 0, 0, 32)})
        cScriptVdf.WriteReal(1, 0, 25.0F) : Lauf()
        ' A single value of 25.0 gives 25.0.
        Assert.Equal(25.0, cScriptVdf.ReadReal(2, 0), 2)
        cScriptVdf.WriteReal(1, 0, 35.0F) : Lauf()
        ' After 25 and 35 the result lies above their mean 30 and not above the higher value 35.
        Assert.InRange(cScriptVdf.ReadReal(2, 0), 30.1F, 35.0F)
        ' No of values 0 on an empty list: the value still gives a result.
        Lade("MKT.FB", {P(0, 1, 0, 0, 32), P(1, 0, 0, 0, 0, "83144"), P(2, 0, 0, 0, 0, "1"), P(5, 0, 0, 0, 0, "0")}, {P(0, 2, 0, 0, 32)})
        cScriptVdf.WriteReal(1, 0, 25.0F) : Lauf()
        ' A single value still returns itself with parameter 5 at 0.
        Assert.Equal(25.0, cScriptVdf.ReadReal(2, 0), 2)
    End Sub

    <Fact>
    Public Sub B003_OEE_1_OhneLaufzeitKeineVerfuegbarkeit()
        ' K builds a constant parameter: it passes the number and the text and fills the other
        ' four arguments of P with 0.
        Dim K = Function(nr As Integer, w As String) P(nr, 0, 0, 0, 0, w)
        ' The constants are 100, 80, 50, 40 and 30.
        Lade("OEE_1.FB", {K(0, "100"), K(1, "80"), K(2, "50"), K(3, "40"), K(4, "30")}, {P(0, 2, 0), P(1, 2, 1), P(2, 2, 2), P(3, 2, 3)})
        Lauf()
        ' 80 / 100 = 0.80, 40 / 50 = 0.80 and 30 / 40 = 0.75, and their product is 0.48. In
        ' hundredths of a percent these are 8000, 8000, 7500 and 4800.
        Assert.Equal({8000, 8000, 7500, 4800}, {cScriptVdf.ReadInt(2, 0), cScriptVdf.ReadInt(2, 1), cScriptVdf.ReadInt(2, 2), cScriptVdf.ReadInt(2, 3)})
        Lade("OEE_1.FB", {K(0, "0"), K(1, "80"), K(2, "50"), K(3, "40"), K(4, "30")}, {P(0, 2, 0), P(3, 2, 3)})
        ' The outputs are preset to 1 so that the test can see the block overwrite them.
        cScriptVdf.WriteInt(2, 0, 1) : cScriptVdf.WriteInt(2, 3, 1)
        Lauf()
        ' A run time of 0 makes availability and the overall value 0.
        Assert.Equal({0, 0}, {cScriptVdf.ReadInt(2, 0), cScriptVdf.ReadInt(2, 3)})
    End Sub

    <Fact>
    Public Sub B062_TAy_G_Holidays_FeiertageImFeld_FalscheNummerNicht()
        ' The region number is read from 1/0. The constant 2 is at parameter 1 and the calendar
        ' array at 3/0.
        Lade("TAy_G_Holidays.FB", {P(0, 1, 0), P(1, 0, 0, 0, 0, "2")}, {P(0, 3, 0, 0, 32)})
        ' 2000 places cover the day entries.
        Feld(3, 0, 2000)
        cScriptVdf.WriteInt(1, 0, 1)
        Lauf()
        ' Items 20..414 are 12 months × 33 places (20 + (month − 1) × 33 + day − 1). For region 1
        ' no day is marked.
        Assert.Equal(0, Enumerable.Range(20, 395).Count(Function(i) cScriptVdf.ReadArrayItem(3, 0, i) <> 0))
        cScriptVdf.WriteInt(1, 0, 5)
        Lauf()
        ' For region 5, between 9 and 16 days are marked with 5.
        Assert.InRange(Enumerable.Range(20, 395).Count(Function(i) cScriptVdf.ReadArrayItem(3, 0, i) = 5), 9, 16)
    End Sub

    <Fact>
    Public Sub B060_TAy_DayCopy()
        ' The array at 4/0 must exist before the block is loaded.
        Feld(4, 0, 2000)
        ' The constant 1 is the source number and 3 the target number.
        Lade("TAy_DayCopy.FB", {P(0, 4, 0, 0, 32), P(1, 0, 0, 0, 0, "1"), P(2, 0, 0, 0, 0, "3")}, {P(0, 2, 0, 0, 1)})
        ' Entry n of a set lies at n × 100 + 337, so source 1 uses items 437 and 530 (437 + 93).
        cScriptVdf.WriteArrayItem(4, 0, 1 * 100 + 337, 7) : cScriptVdf.WriteArrayItem(4, 0, 1 * 100 + 337 + 93, 8)
        Lauf()
        ' Both values appear at set 3 (637 and 730), and the done bit is set.
        Assert.Equal({7, 8, 1}, {cScriptVdf.ReadArrayItem(4, 0, 3 * 100 + 337), cScriptVdf.ReadArrayItem(4, 0, 3 * 100 + 337 + 93), Bit(2, 0, 0)})
    End Sub

    <Fact>
    Public Sub B022_Copy_INT_Block_FalscheReihenfolgeNicht()
        ' Parameter 0 is the source word. The target range runs from 2/0 (parameter 0) to 2/3
        ' (parameter 1), and the done bit is at 2/10.0.
        Lade("Copy_INT_Block.FB", {P(0, 1, 0)}, {P(0, 2, 0), P(1, 2, 3), P(3, 2, 10, 0, 1)})
        cScriptVdf.WriteInt(1, 0, 9)
        Lauf()
        ' Words 2/0..2/3 get 9, and 2/4, just past the range, stays 0.
        Assert.Equal({9, 9, 9, 9, 0}, Enumerable.Range(0, 5).Select(Function(pv) cScriptVdf.ReadInt(2, pv)).ToArray)
        Assert.Equal(1, Bit(2, 10, 0))
        ' This time the range starts at group 3 and ends at group 2.
        Lade("Copy_INT_Block.FB", {P(0, 1, 0)}, {P(0, 3, 3), P(1, 2, 3)})
        cScriptVdf.WriteInt(1, 0, 9)
        Lauf()
        ' With that order nothing is written.
        Assert.Equal(0, cScriptVdf.ReadInt(3, 3))
    End Sub

    <Fact>
    Public Sub B035_Timer_switch_TagesartUndSondertag()
        ' The day-type array at 4/1 must exist before the load.
        Feld(4, 1, 2000)
        Lade("Timer_switch.FB", {P(0, 4, 1, 0, 32)}, {})
        Lauf()
        ' With no special day marked, item 2 holds today's weekday, counted with Monday as 1.
        Assert.Equal(Weekday(Now, FirstDayOfWeek.Monday), cScriptVdf.ReadArrayItem(4, 1, 2))
        ' Today's entry is 20 + (month − 1) × 33 + day − 1, the same layout as the holiday array.
        ' It is marked with 1.
        cScriptVdf.WriteArrayItem(4, 1, 20 + (Now.Month - 1) * 33 + Now.Day - 1, 1)
        Lauf()
        ' A marked day puts its type in item 1 and clears item 2.
        Assert.Equal({1, 0}, {cScriptVdf.ReadArrayItem(4, 1, 1), cScriptVdf.ReadArrayItem(4, 1, 2)})
    End Sub

    <Fact>
    Public Sub B114_ASCII_COMM_OhneBefehlsdatei404()
        ' A file name in the temp folder made unique with a new GUID, which does not exist yet.
        Dim datei As String = IO.Path.Combine(IO.Path.GetTempPath(), "fehlt_" & Guid.NewGuid.ToString("N") & ".csv")
        Lade("ASCII_COMM.FB", {P(0, 0, 0, 0, 0, datei), P(1, 1, 0, 0, 1), P(2, 1, 2), P(8, 1, 1, 3, 1), P(9, 0, 0, 0, 0, "1")}, {P(6, 2, 7), P(7, 2, 8)})
        Lauf()
        ' With no command file the status is 404.
        Assert.Equal(404, cScriptVdf.ReadInt(2, 7))
        ' The file given and reloaded, the block sends its cycle command, switched on by a bit at offset 3.
        IO.File.WriteAllText(datei, "Nr;Name;Befehl;Pos;Neg;FPos;FNeg" & vbLf & "1;Abfrage;ABC;0;0;0;0" & vbLf)
        ' Input bit 0 reloads the file, and the bit at 1/1.3 switches on the cycle command.
        Bit(1, 0, 0, 1) : Bit(1, 1, 3, 1) : Lauf()
        ' The file is deleted before the asserts so that it is removed even if an assert fails.
        IO.File.Delete(datei)
        ' The status is now 0 and the second word 3.
        Assert.Equal({0, 3}, {cScriptVdf.ReadInt(2, 7), cScriptVdf.ReadInt(2, 8)})
    End Sub

    <Fact>
    Public Sub B075_Set_GValue_SchritteBisZurGrenze()
        ' Bit 0 steps up and bit 1 steps down. The constants are 0 as minimum, 2 as step and 5 as
        ' maximum.
        Lade("Set_GValue.FB", {P(0, 1, 0, 0, 1), P(1, 1, 0, 1, 1), P(2, 0, 0, 0, 0, "0"), P(3, 0, 0, 0, 0, "2"), P(4, 0, 0, 0, 0, "5")}, {P(1, 2, 0)})
        ' The steps give 2, 4 and then 5, since 4 + 2 = 6 is limited to the maximum 5.
        For Each erwartet As Integer In {2, 4, 5}
            Bit(1, 0, 0, 1) : Lauf()
            Assert.Equal(erwartet, cScriptVdf.ReadInt(2, 0))
            Bit(1, 0, 0, 0) : Lauf()
        Next
        Bit(1, 0, 1, 1) : Lauf()
        ' One step down from 5 gives 3.
        Assert.Equal(3, cScriptVdf.ReadInt(2, 0))
    End Sub

    <Fact>
    Public Sub B026_Service_Indicator_FaelligkeitUndFalschesDatum()
        ' The due date is ten days from today.
        Dim d As Date = Today.AddDays(10)
        ' This K takes an integer and passes its text as the constant.
        Dim K = Function(nr As Integer, w As Integer) P(nr, 0, 0, 0, 0, w.ToString)
        Dim aus As String() = {P(0, 2, 0), P(1, 2, 1, 0, 1), P(2, 2, 1, 1, 1), P(6, 2, 7)}
        Lade("Service_Indicator.FB", {K(0, d.Day), K(1, d.Month), K(2, d.Year), K(3, 20), K(4, 0), K(5, 0), K(6, 0), K(7, 0)}, aus)
        Lauf()
        ' Ten days remain, the "due soon" bit is set (the constant 20 at parameter 3 is more than
        ' 10) and the overdue bit and error word are 0.
        Assert.Equal({10, 1, 0, 0}, {cScriptVdf.ReadInt(2, 0), Bit(2, 1, 0), Bit(2, 1, 1), cScriptVdf.ReadInt(2, 7)})
        ' Day 32 is not a valid date.
        Lade("Service_Indicator.FB", {K(0, 32), K(1, d.Month), K(2, d.Year), K(3, 20), K(4, 0), K(5, 0), K(6, 0), K(7, 0)}, aus)
        Lauf()
        ' The invalid date is reported as 1.
        Assert.Equal(1, cScriptVdf.ReadInt(2, 7))
    End Sub

    <Fact>
    Public Sub B020_AverageStatsAy_INTEGER_ZuKleinesFeld()
        ' This array of 10 places is far too small.
        Feld(4, 2, 10)
        Lade("AverageStatsAy_INTEGER.FB", {P(0, 1, 0)}, {P(0, 4, 2, 0, 32)})
        Lauf()
        ' The error text names the required size and the array's address. Only its start is
        ' compared.
        Assert.StartsWith("FB AverageStatistic - Array < 370 at PV= 4/2", Baustein().FB_ErrorText)
    End Sub

    <Fact>
    Public Sub B028_Sum_Array_INTEGER_ZuKleinesFeld()
        ' The array at 4/3 gets 10 places, less than the required 264.
        Feld(4, 3, 10)
        Lade("Sum_Array_INTEGER.FB", {P(0, 1, 0)}, {P(0, 4, 3, 0, 32)})
        Lauf()
        Assert.StartsWith("FB SUM Statistic - Array < 264 at PV= 4/3", Baustein().FB_ErrorText)
    End Sub

    <Fact>
    Public Sub B028_Sum_Array_INTEGER_KomplettResetNichtOhneTagesreset()
        ' The array gets exactly 264 places, so the size check passes.
        Feld(4, 3, 264)
        Lade("Sum_Array_INTEGER.FB", {P(0, 1, 0), P(3, 1, 1, 0, 1), P(4, 1, 1, 1, 1)}, {P(0, 4, 3, 0, 32)})
        ' Both reset inputs are set: bit 0 at 1/1 and bit 1, the full reset.
        Bit(1, 1, 0, 1) : Bit(1, 1, 1, 1)
        Lauf()
        ' Only the first reset is consumed. The full reset stays set, since it does not act
        ' without the day reset.
        Assert.Equal({1, 0}, {Bit(1, 1, 0), Bit(1, 1, 1)})
    End Sub

    <Fact>
    Public Sub B047_AverageStatsAy_REAL_ZuKleinesFeld()
        ' The REAL variant rejects this 10-place array as well.
        Feld(4, 4, 10)
        Lade("AverageStatsAy_REAL.FB", {P(0, 1, 0, 0, 32)}, {P(0, 4, 4, 0, 32)})
        Lauf()
        ' Only the common start of the error text is fixed here.
        Assert.StartsWith("FB AverageStatistic - Array < ", Baustein().FB_ErrorText)
    End Sub

    <Fact>
    Public Sub B043_On_Off_Multi_Timer_ImpulsJeRichtung_SperreHaeltFest()
        ' The enable input is bit 0, the constant 1 is the time and bit 3 is the trigger. The
        ' outputs are the impulse for "on" at 2/0.0 and for "off" at 2/0.8.
        Lade("On_Off_Multi_Timer.FB", {P(0, 1, 0, 0, 1), P(2, 0, 0, 0, 0, "1"), P(3, 1, 0, 3, 1)}, {P(0, 2, 0, 0, 1), P(8, 2, 0, 8, 1)})
        Bit(1, 0, 3, 1) : Lauf()
        ' Switching the trigger on gives the "on" impulse.
        Assert.Equal({1, 0}, {Bit(2, 0, 0), Bit(2, 0, 8)})
        Threading.Thread.Sleep(150) : Lauf()
        ' After 150 ms the impulse is over.
        Assert.Equal(0, Bit(2, 0, 0))
        Bit(1, 0, 3, 0) : Lauf()
        ' Switching the trigger off gives the "off" impulse.
        Assert.Equal({0, 1}, {Bit(2, 0, 0), Bit(2, 0, 8)})
        Bit(1, 0, 0, 1) : Bit(1, 0, 3, 1) : Lauf()
        ' With the lock (bit 0) set, the trigger gives no impulse and is cleared.
        Assert.Equal({0, 0, 0}, {Bit(2, 0, 0), Bit(2, 0, 8), Bit(1, 0, 3)})
    End Sub

    <Fact>
    Public Sub B043_On_Off_Multi_Timer_SperreLaesstUnverbundeneKanaeleInRuhe()
        ' Only the lock is linked, and there are no outputs.
        Lade("On_Off_Multi_Timer.FB", {P(0, 1, 0, 0, 1)}, {})
        ' The word at 0/0 is not linked to the block.
        Bit(0, 0, 0, 1) : Bit(1, 0, 0, 1) : Lauf()
        ' Its bit is read back after the run. The next line clears it before the assert, so a
        ' failing assert leaves no set bit behind for other tests.
        Dim fremd As Integer = Bit(0, 0, 0)
        Bit(0, 0, 0, 0)
        Assert.Equal(1, fremd)
    End Sub

    <Fact>
    Public Sub B068_Jalousie_FaehrtAbUndGegentasteHaelt()
        ' Down is bit 0 and up bit 1. The travel time is the constant 20 at parameter 3. The
        ' outputs are a down bit, an up bit and a position word at 2/1.
        Lade("Jalousie.FB", {P(0, 1, 0, 0, 1), P(1, 1, 0, 1, 1), P(3, 0, 0, 0, 0, "20")}, {P(0, 2, 0, 0, 1), P(1, 2, 0, 1, 1), P(2, 2, 1)})
        Bit(1, 0, 1, 1) : Lauf()
        ' The up key starts the up output.
        Assert.Equal({0, 1}, {Bit(2, 0, 0), Bit(2, 0, 1)})
        Bit(1, 0, 1, 0) : Threading.Thread.Sleep(300) : Lauf()
        ' It keeps running after the key is released.
        Assert.Equal(1, Bit(2, 0, 1))
        ' The opposite key stops the travel.
        Bit(1, 0, 0, 1) : Lauf()
        Assert.Equal({0, 0}, {Bit(2, 0, 0), Bit(2, 0, 1)})
        ' After about 300 ms of travel the position lies between 3 and 5.
        Assert.InRange(cScriptVdf.ReadInt(2, 1), 3, 5)
    End Sub

    <Fact>
    Public Sub B031_AC_AF_Ventilation_KuehlungKlappeNachTemperatur()
        Dim K = Function(nr As Integer, w As Integer) P(nr, 0, 0, 0, 0, w.ToString)
        ' The run bit and temperature (1/1) are inputs. The constants set mode 2, the flap limits,
        ' the temperature thresholds (220 among them) and 20 and 100. The outputs are the cooling
        ' bit, the flap position at 2/1 and a word at 2/3.
        Lade("AC_AF_Ventilation.FB", {P(0, 1, 0, 0, 1), P(7, 1, 1), K(1, 2), K(2, 100), K(3, 150), K(4, 10), K(5, 220), K(6, 0), K(9, 20), K(10, 100)}, {P(0, 2, 0, 0, 1), P(1, 2, 1), P(3, 2, 3)})
        Hochlauf()
        Bit(1, 0, 0, 1) : cScriptVdf.WriteInt(1, 1, 260) : Lauf()
        ' At 260 cooling is on and the flap fully open (100).
        Assert.Equal({1, 100, 21}, {Bit(2, 0, 0), cScriptVdf.ReadInt(2, 1), cScriptVdf.ReadInt(2, 3)})
        cScriptVdf.WriteInt(1, 1, 240) : Lauf()
        ' At 240 the flap closes to 60.
        Assert.Equal(60, cScriptVdf.ReadInt(2, 1))
        cScriptVdf.WriteInt(1, 1, 220) : Lauf()
        ' At 220, the threshold at parameter 5, cooling ends and the flap is 0.
        Assert.Equal({0, 0, 28}, {Bit(2, 0, 0), cScriptVdf.ReadInt(2, 1), cScriptVdf.ReadInt(2, 3)})
    End Sub

    <Fact>
    Public Sub B031_AC_AF_Ventilation_SpuelungEndetVorDerKuehlung()
        Dim K = Function(nr As Integer, w As Integer) P(nr, 0, 0, 0, 0, w.ToString)
        ' This is the same setup in mode 3 (parameter 1).
        Lade("AC_AF_Ventilation.FB", {P(0, 1, 0, 0, 1), P(7, 1, 1), K(1, 3), K(2, 100), K(3, 150), K(4, 10), K(5, 220), K(6, 0), K(9, 20), K(10, 100)}, {P(0, 2, 0, 0, 1), P(1, 2, 1), P(3, 2, 3)})
        Hochlauf()
        Bit(1, 0, 0, 1) : cScriptVdf.WriteInt(1, 1, 260) : Lauf()
        ' Dropping to 90 at once ends everything. The third word holds 16 and not the 28 of mode
        ' 2.
        cScriptVdf.WriteInt(1, 1, 90) : Lauf()
        Assert.Equal({0, 0, 16}, {Bit(2, 0, 0), cScriptVdf.ReadInt(2, 1), cScriptVdf.ReadInt(2, 3)})
    End Sub

    <Fact>
    Public Sub B111_CounterStatsAy_LaufendeUndFertigeMinute()
        ' The statistics array gets 80 places.
        Feld(4, 5, 80)
        ' The counter is a 32-bit value at 1/0 and the reset bit is at 1/2.0. The minute bit is at
        ' 2/0.1.
        Lade("CounterStatsAy.FB", {P(0, 1, 0, 0, 32), P(1, 1, 2, 0, 1)}, {P(0, 4, 5, 0, 32), P(1, 2, 0, 1, 1)})
        Hochlauf()
        cScriptVdf.WriteDint(1, 0, 1000)
        ' A wait of more than 5 s before the first real run.
        Threading.Thread.Sleep(5100) : Lauf()
        ' The reset is given once and then released.
        Bit(1, 2, 0, 1) : Lauf()
        Bit(1, 2, 0, 0)
        cScriptVdf.WriteDint(1, 0, 1250) : Lauf()
        ' The running minute shows the growth since the reset: 1250 − 1000 = 250.
        Assert.Equal(250, cScriptVdf.ReadArrayItem(4, 5, 1))
        ' Item 36 holds the last minute seen. Setting it to the previous minute ((minute + 59) Mod
        ' 60, so 0 gives 59) makes the next run close the minute.
        cScriptVdf.WriteArrayItem(4, 5, 36, (Now.Minute + 59) Mod 60) : Lauf()
        ' The closed minute moves 250 to item 0, clears item 1 and raises the bit.
        Assert.Equal({250, 0, 1}, {cScriptVdf.ReadArrayItem(4, 5, 0), cScriptVdf.ReadArrayItem(4, 5, 1), Bit(2, 0, 1)})
    End Sub

    <Fact>
    Public Sub B016_OEE_PT_4S_ProduktionszeitUndSchichtwechsel_ZuVielAusbringung()
        ' The two arrays must exist before loading, with 150 and 70 places.
        Feld(4, 6, 150) : Feld(4, 7, 70)
        Dim K = Function(nr As Integer, w As String) P(nr, 0, 0, 0, 0, w)
        ' The production bit is at 1/0.0, the shift number at 1/1 and a third input at 1/2. The
        ' constants are 480, 6000 and 7000. The outputs are two arrays, one byte and a word at
        ' 2/1.
        Lade("OEE_PT_4S.FB", {P(0, 1, 0, 0, 1), P(1, 1, 1), P(2, 1, 2), K(6, "480"), K(7, "6000"), K(8, "7000")}, {P(0, 4, 6, 0, 32), P(2, 2, 0, 0, 8), P(8, 4, 7, 0, 32), P(12, 2, 1)})
        Hochlauf()
        Bit(1, 0, 0, 1) : Lauf()
        ' The block counts production time by the clock's second changes since its last run that saw one (so the
        ' run that starts production may count one already), also right after a reset. This run wakes just after a
        ' second begins, so the shift change below runs within that second.
        Threading.Thread.Sleep(1050 - Date.Now.Millisecond) : Lauf()
        ' Item 134 holds the production time counted so far: 1 to 3 seconds.
        Assert.InRange(cScriptVdf.ReadArrayItem(4, 6, 134), 1, 3)
        ' The shift number goes to 1.
        cScriptVdf.WriteInt(1, 1, 1) : Lauf()
        ' The shift change puts 1 in the output byte, clears item 134 and sets the word at 2/1 to
        ' 4.
        Assert.Equal({1, 0, 4}, {cScriptVdf.ReadInt(2, 0), cScriptVdf.ReadArrayItem(4, 6, 134), cScriptVdf.ReadInt(2, 1)})
        ' The listed items of the second array hold 480, 6000, 6000 and 10000.
        Assert.Equal({480, 6000, 6000, 10000}, {cScriptVdf.ReadArrayItem(4, 7, 51), cScriptVdf.ReadArrayItem(4, 7, 54), cScriptVdf.ReadArrayItem(4, 7, 56), cScriptVdf.ReadArrayItem(4, 7, 68)})
    End Sub

    <Fact>
    Public Sub B102_Massage_Box_OeffnetBeiFlankeUndMeldetDenKlick()
        ' K builds a constant parameter from its text, as in the tests above.
        Dim K = Function(nr As Integer, w As String) P(nr, 0, 0, 0, 0, w)
        ImFenster(Function() True)
        ' The inputs are the show bit at 1/0.0 and a second bit at 1/0.1. The texts are the title,
        ' the message and two button captions. The outputs are a word at 2/0 and a bit at 2/1.0.
        Lade("Massage_Box.FB", {P(0, 1, 0, 0, 1), P(1, 1, 0, 1, 1), K(2, "Pumpe"), K(3, "Druck zu hoch"), K(4, "OK"), K(5, "Quittieren")}, {P(0, 2, 0), P(1, 2, 1, 0, 1)})
        ' The output bit is preset to 1 so that the block can be seen clearing it when the box
        ' opens.
        Bit(2, 1, 0, 1) : Bit(1, 0, 0, 1) : Lauf()
        ' The box opens with the title from parameter 2.
        Assert.Equal("Pumpe", Meldefenster(True))
        ' The label shows the message, the second button the caption from parameter 5, and the
        ' output bit is now 0.
        Assert.Equal({"Druck zu hoch", "Quittieren", "0"}, ImFenster(Function() {Teil("Label1").Text, Teil("Button2").Text, CStr(Bit(2, 1, 0))}))
        ImFenster(Function()
                      ' The click is made on the window's thread.
                      CType(Teil("Button2"), System.Windows.Forms.Button).PerformClick()
                      Return True
                  End Function)
        Lauf()
        Meldefenster(False)
        ' The second button is reported as 2, and the bit is raised again.
        Assert.Equal({2, 1}, {cScriptVdf.ReadInt(2, 0), Bit(2, 1, 0)})
    End Sub

    <Fact>
    Public Sub B054_Massage_Box_FT_TitelAusFText_SchliessenAufAnforderung_TextnummerZuGross()
        Dim K = Function(nr As Integer, w As String) P(nr, 0, 0, 0, 0, w)
        ImFenster(Function() True)
        ' Title number 105 and a message number that is too large (5000) are constants. The close
        ' input is bit 1.
        Lade("Massage_Box_FT.FB", {P(0, 1, 0, 0, 1), P(1, 1, 0, 1, 1), K(2, "105"), K(3, "5000"), K(4, "105")}, {P(1, 2, 1, 0, 1)})
        ' The title is given as the text numbered 105.
        Baustein().CALROZO.WriteFText(105, "Heizung")
        Bit(1, 0, 0, 1) : Lauf()
        Assert.Equal("Heizung", Meldefenster(True))
        ' The oversized message number shows "Msg ?".
        Assert.Equal("Msg ?", ImFenster(Function() Teil("Label1").Text))
        ' The close input shuts the box.
        Bit(1, 0, 1, 1) : Lauf()
        Meldefenster(False)
        ' Closing sets the output bit and clears the close input.
        Assert.Equal({1, 0}, {Bit(2, 1, 0), Bit(1, 0, 1)})
    End Sub

    <Fact>
    Public Sub B092_Mail_Msg_List_SchicktEinGesetztesBitPerMail()
        ' The alarm bit is linked at 1/0.0. The outputs are a status word at 2/0 and the message
        ' number at 2/1.
        Lade("Mail_Msg_List.FB", {P(1, 1, 0, 0, 1)}, {P(0, 2, 0), P(1, 2, 1)})
        Lauf()
        ' No list file in the project folder.
        Assert.Equal(80, cScriptVdf.ReadInt(2, 0))
        Dim projekt As String = IO.Path.Combine(IO.Path.GetTempPath(), "fb_" & Guid.NewGuid.ToString("N"))
        IO.Directory.CreateDirectory(projekt)
        ' The mail program is copied next to the list, into the project folder.
        IO.File.Copy(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "mailsend.exe"), IO.Path.Combine(projekt, "mailsend.exe"))
        ' Four semicolons appended to every row, giving each row four more empty columns.
        Dim leer As String = New String(";"c, 4)
        ' The list has a header row, a row with the plant and message titles plus the mail
        ' parameters, and message 1, whose bit lies at 3/0.0.
        IO.File.WriteAllLines(IO.Path.Combine(projekt, "CALLARO_Email_List.csv"), {
            "No;PV_Gr;PV_No;PV_AP;PV_Offs;;;;;;;;;;Param;Email_Adr_S1" & leer,
            "Anlage;;;;;;;;;Meldung;;;;;-smtp localhost;wart@example.org" & leer,
            "1;3;0;0;0;;;;;Pumpe;;;;;;" & leer})
        m_ProjectFolder = projekt & IO.Path.DirectorySeparatorChar
        ' Bit 3/0.0 raises message 1.
        Bit(1, 0, 0, 1) : Bit(3, 0, 0, 1)
        Lauf()
        ' The message number output names message 1.
        Assert.Equal(1, cScriptVdf.ReadInt(2, 1))
        Dim post As String = IO.Path.Combine(projekt, "mailsend.txt")
        ' The mail program runs on its own, so the test waits up to 100 × 100 ms = 10 s for its
        ' file.
        For i As Integer = 1 To 100
            If IO.File.Exists(post) Then Exit For
            Threading.Thread.Sleep(100)
        Next
        Dim mail As String = IO.File.ReadAllText(post)
        ' The folder is removed before the assert so that a failing assert leaves no temp folder
        ' behind.
        IO.Directory.Delete(projekt, True)
        ' The subject combines the list's plant and message titles with the message number and
        ' text.
        Assert.StartsWith("To: wart@example.org" & vbLf & "Subject: CALLARO-Msg Anlage 1 - Meldung Pumpe", mail)
    End Sub
    <Fact>
    Public Sub B090_CALLARO_Msg_List_GibtEinGesetztesBitDemMeldeserver()
        ' The outputs are status (2/0), message number (2/1), send ID (2/2), a result code (2/5)
        ' and the ID it belongs to (2/6).
        Lade("CALLARO_Msg_List.FB", {P(1, 1, 0, 0, 1)}, {P(0, 2, 0), P(1, 2, 1), P(2, 2, 2), P(5, 2, 5), P(6, 2, 6)})
        ' No list file yet.
        Lauf()
        Assert.Equal(80, cScriptVdf.ReadInt(2, 0))
        ' This folder path already ends in the separator, so the list file name is simply
        ' appended.
        Dim projekt As String = IO.Path.Combine(IO.Path.GetTempPath(), "fb_" & Guid.NewGuid.ToString("N")) & IO.Path.DirectorySeparatorChar
        IO.Directory.CreateDirectory(projekt)
        Dim leer As String = New String(";"c, 4)
        ' The second row holds the folder path in its eleventh column. Messages 1 and 9 are at
        ' 3/0.0 and 3/0.1.
        IO.File.WriteAllLines(projekt & "CALLARO_MSG_List.csv", {
            "No;PV_Gr;PV_No;PV_AP;PV_Offs;;;;;;;;;;sender;destination_S1" & leer,
            "Anlage;;;;;;;;;Meldung;" & projekt & ";;;;anlage@example.org;wart@example.org" & leer,
            "1;3;0;0;0;;;;;Pumpe;true;;;;;" & leer, "9;3;0;0;1;;;;;Ventil;true;;;;;" & leer})
        m_ProjectFolder = projekt
        Bit(1, 0, 0, 1) : Bit(3, 0, 0, 1)
        Lauf()
        ' The ID under which the message was handed on.
        Dim id As Integer = cScriptVdf.ReadInt(2, 2)
        ' The status is 0 and the message number 1.
        Assert.Equal({0, 1}, {cScriptVdf.ReadInt(2, 0), cScriptVdf.ReadInt(2, 1)})
        Assert.True(id > 0)
        ' No mail server here: the runtime's message server reports the failed send back.
        For i As Integer = 1 To 100
            ' The block is run every 100 ms for up to 10 s, until a result arrives.
            Threading.Thread.Sleep(100)
            Lauf()
            If cScriptVdf.ReadInt(2, 5) <> 0 Then Exit For
        Next
        ' A result code above 2 reports the failure.
        Assert.True(cScriptVdf.ReadInt(2, 5) > 2)
        ' The result belongs to the message just sent.
        Assert.Equal(id, cScriptVdf.ReadInt(2, 6))
        ' Message number 9 lies above the list's last row (3): its ID is kept and polled as well.
        Bit(3, 0, 1, 1)
        ' The wait ends once message 9 has its own new ID and a result for that ID has arrived.
        LaufBis(Function() cScriptVdf.ReadInt(2, 1) = 9 AndAlso cScriptVdf.ReadInt(2, 2) <> id AndAlso cScriptVdf.ReadInt(2, 6) = cScriptVdf.ReadInt(2, 2), 100, 100)
        ' The temporary project folder is deleted.
        IO.Directory.Delete(projekt, True)
    End Sub
    <Fact>
    Public Sub B067_SendOut_Notific_GibtEineMeldungDemMeldeserver()
        ' Alarm bits as the project's message system has them (GetPVAdr 21).
        Projekt.MeldeBits_PV.GR = 3 : Projekt.MeldeBits_PV.PV = 0 : Projekt.MeldeBits_PV.BitAnzahl = 16
        ' The constant 1 is at parameter 0 and the recipient at parameter 2. The block has no
        ' linked outputs.
        Lade("SendOut_Notific.FB", {P(0, 0, 0, 0, 0, "1"), P(2, 0, 0, 0, 0, "wart@example.org")}, {})
        ' The alarm address is set only around start-up.
        Hochlauf()
        ' Projekt.MeldeBits_PV is cleared right after Hochlauf, so the later runs rely on what the
        ' block took over during it.
        Projekt.MeldeBits_PV = Nothing
        ' Alarm bit 1 is set.
        Bit(3, 0, 1, 1)
        Lauf()
        ' The first run waits a second before anything is sent.
        Threading.Thread.Sleep(1100)
        Lauf()
        ' The list of sent messages is a private Shared field of a type found by name, so it is
        ' read through reflection. The newest entry is the last one.
        Dim liste As ArrayList = CType(GetType(ModGlobal).Assembly.GetType("CALROZO.SELRETO.LORBEVEXHandling").GetField("LORBEVEXResult", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static).GetValue(Nothing), ArrayList)
        Dim mail As Object = liste(liste.Count - 1)
        Assert.Equal({"EMAIL", "wart@example.org"}, {mail.Typ, mail.Empaenger})
        ' Bit 1 appears as message "# 2", since alarms are counted from 1.
        Assert.StartsWith("# 2" & vbCrLf, CStr(mail.Inhalt))
    End Sub

    <Fact>
    Public Sub B067_SendOut_Notific_WenigerAls16Meldungen()
        ' Ten alarm bits, fewer than a full 16-bit word.
        Projekt.MeldeBits_PV.GR = 3 : Projekt.MeldeBits_PV.PV = 0 : Projekt.MeldeBits_PV.BitAnzahl = 10
        Lade("SendOut_Notific.FB", {P(0, 0, 0, 0, 0, "1"), P(2, 0, 0, 0, 0, "zehn@example.org")}, {})
        Hochlauf()
        Projekt.MeldeBits_PV = Nothing
        Bit(3, 0, 1, 1)
        ' The first run waits a second before sending, so the test runs again after 1.1 s.
        Lauf() : Threading.Thread.Sleep(1100) : Lauf()
        Dim liste As ArrayList = CType(GetType(ModGlobal).Assembly.GetType("CALROZO.SELRETO.LORBEVEXHandling").GetField("LORBEVEXResult", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static).GetValue(Nothing), ArrayList)
        Dim mail As Object = liste(liste.Count - 1)
        ' Bit 1 still gives "# 2" with only 10 alarm bits.
        Assert.Equal({"zehn@example.org", "# 2"}, {mail.Empaenger, Left(CStr(mail.Inhalt), 3)})
    End Sub
    <Fact>
    Public Sub B086_File_Send_SchicktDieDateienDesSendeordners()
        Dim projekt As String = IO.Path.Combine(IO.Path.GetTempPath(), "fb_" & Guid.NewGuid.ToString("N"))
        ' One folder for sending and one for the done files, both inside a new temp project
        ' folder.
        Dim senden As String = IO.Path.Combine(projekt, "senden"), fertig As String = IO.Path.Combine(projekt, "fertig")
        ' Mode 1 sends each file through the runtime's message server; timeout 5 s.
        Lade("File_Send.FB", {P(0, 1, 0, 0, 1), P(1, 0, 0, 0, 0, "1"), P(2, 0, 0, 0, 0, "0"), P(3, 0, 0, 0, 0, senden), P(4, 0, 0, 0, 0, fertig),
             P(5, 0, 0, 0, 0, "anlage@example.org"), P(8, 0, 0, 0, 0, "wart@example.org"), P(9, 0, 0, 0, 0, " "), P(10, 0, 0, 0, 0, "200"), P(11, 0, 0, 0, 0, "50")},
             {P(2, 2, 2), P(3, 2, 3), P(5, 2, 5, 0, 1), P(7, 2, 7)})
        ' A single file is to be sent.
        IO.Directory.CreateDirectory(senden)
        IO.File.WriteAllText(IO.Path.Combine(senden, "bericht.txt"), "x")
        ' The project folder is the temp folder with a trailing separator.
        m_ProjectFolder = projekt & IO.Path.DirectorySeparatorChar
        Bit(1, 0, 0, 1)
        Lauf()
        ' No mail server here: the file counts as failed and goes to the error folder.
        Dim fehler As String = IO.Path.Combine(fertig, "Error", Format(Now, "yyyy_MM_dd"), "bericht.txt")
        Dim da As Boolean = IO.File.Exists(fehler)
        ' The folder is deleted before the asserts so that it is removed even if one fails.
        IO.Directory.Delete(projekt, True)
        Assert.True(da)
        ' Each of the three counters reads 1.
        Assert.Equal({1, 1, 1}, {cScriptVdf.ReadInt(2, 2), cScriptVdf.ReadInt(2, 3), cScriptVdf.ReadInt(2, 7)})
        ' The done bit is set.
        Assert.Equal(1, Bit(2, 5, 0))
    End Sub

    <Fact>
    Public Sub B051_DB_player_BlaettertDurchDieDatensaetze()
        ' Die Datensätze liegen in MariaDB auf dieser Maschine (Datenbank calrozo_test, Benutzer calrozo, von .ci/run angelegt).
        Dim verbindung As String = "Server=localhost;Uid=calrozo;Pwd=calrozo;SslMode=None;Connection Timeout=5;Default Command Timeout=10;"
        ' The connection string targets the local server with short timeouts, so that a missing
        ' server fails fast.
        Using con As New MySql.Data.MySqlClient.MySqlConnection(verbindung)
            con.Open()
            Using cmd = con.CreateCommand
                ' The table is dropped and rebuilt, so every run starts from the same three rows.
                cmd.CommandText = "CREATE DATABASE IF NOT EXISTS calrozo_test; DROP TABLE IF EXISTS calrozo_test.SAETZE; CREATE TABLE calrozo_test.SAETZE (NR INT PRIMARY KEY, WERT INT)"
                cmd.ExecuteNonQuery()
                cmd.CommandText = "INSERT INTO calrozo_test.SAETZE VALUES (@nr, @wert)"
                For nr As Integer = 1 To 3
                    ' The same command object is reused. Its parameters are cleared each time,
                    ' since AddWithValue would otherwise add a second @nr and @wert.
                    cmd.Parameters.Clear()
                    cmd.Parameters.AddWithValue("@nr", nr)
                    ' Rows NR 1 to 3 get the values 10, 20 and 30.
                    cmd.Parameters.AddWithValue("@wert", nr * 10)
                    cmd.ExecuteNonQuery()
                Next
            End Using
        End Using
        ' DBConnections.xml des Projekts, gelesen von der Laufzeit selbst (ohne MN2 lädt LoadProject sie nicht).
        Dim xml As String = IO.Path.Combine(IO.Path.GetTempPath(), "DBConnections_" & Guid.NewGuid.ToString("N") & ".xml")
        ' A connection file like the project's, pointing at the table just created.
        IO.File.WriteAllText(xml, "<LanneTec_DB_Connections><DBConnection_1><Name>Saetze</Name><DBMS>2</DBMS><Server>localhost</Server><User>calrozo</User><Password>calrozo</Password>" &
                             "<Database>calrozo_test</Database><Table>SAETZE</Table><Parameters>SslMode=None;Connection Timeout=5;Default Command Timeout=10;</Parameters></DBConnection_1></LanneTec_DB_Connections>")
        ' The connections are read into the project, and the file is deleted right after.
        ModGlobal.Projekt.DB_Connections = DBConnection.LoadConnections(xml)
        IO.File.Delete(xml)
        ' Eingänge 2..10 als Bits in 1/0, Soll-Satzzeiger 1/1, Verzögerung (ms) 1/2; Ausgänge: Bits in 2/0, Anzahl 2/1, Satzzeiger 2/2.
        Dim fb = Lade("DB_player.FB", {P(2, 1, 0, 0, 1), P(3, 1, 0, 1, 1), P(4, 1, 0, 2, 1), P(5, 1, 0, 3, 1), P(6, 1, 0, 4, 1), P(7, 1, 0, 5, 1), P(8, 1, 0, 6, 1), P(9, 1, 0, 7, 1), P(10, 1, 1), P(11, 1, 2),
                                         P(0, 0, 0, 0, 0, "1"), P(1, 0, 0, 0, 0, "Saetze"), P(12, 0, 0, 0, 0, "2"), P(13, 0, 0, 0, 0, "SELECT NR, WERT FROM SAETZE ORDER BY NR")},
                     {P(0, 2, 0, 0, 1), P(1, 2, 0, 1, 1), P(2, 2, 0, 2, 1), P(3, 2, 1), P(4, 2, 2)})
        ' A delay of 10 between records.
        cScriptVdf.WriteInt(1, 2, 10)
        ' Das Laden läuft im Thread der Verbindung; höchstens 10 s warten.
        LaufBis(Function() Bit(2, 0, 2) = 0, 100, 100)
        Lauf()
        ' After loading, the first bit is set and the loading bit cleared. There are 3 records and
        ' the pointer is at 0.
        Assert.Equal({1, 0, 3, 0}, {Bit(2, 0, 0), Bit(2, 0, 2), cScriptVdf.ReadInt(2, 1), cScriptVdf.ReadInt(2, 2)})
        ' Eingang, Satzzeiger danach und der Wert seines Datensatzes.
        For Each schritt In {({5, 1, 20}), ({3, 2, 30}), ({4, 1, 20}), ({2, 0, 10}), ({7, 2, 30}), ({6, 0, 10})}
            Bit(1, 0, schritt(0), 1)
            Lauf()
            ' Each input bit is cleared once it is used.
            Assert.Equal({0, schritt(1)}, {Bit(1, 0, schritt(0)), cScriptVdf.ReadInt(2, 2)})
            Assert.Equal(schritt(2), CInt(fb.CALROZO.DB_GetValue("Saetze", cScriptVdf.ReadInt(2, 2), "WERT")))
        Next
        ' Soll-Satzzeiger; der Ausgang folgt, sobald der Zeiger steht.
        cScriptVdf.WriteInt(1, 1, 2)
        Lauf(3)
        Assert.Equal(2, cScriptVdf.ReadInt(2, 2))
        cScriptVdf.WriteInt(1, 1, 0)
        ' A target of 0 also moves the pointer back.
        Lauf(3)
        Assert.Equal(0, cScriptVdf.ReadInt(2, 2))
        ' Vorwärts abspielen: ein Satz je Verzögerung bis zum letzten, dann Fertig und der Eingang gelöscht.
        Bit(1, 0, 0, 1)
        LaufBis(Function() Bit(2, 0, 1) = 1, 50, 20)
        ' Playback stops at the last record (pointer 2), sets Done and clears the input.
        Assert.Equal({1, 0, 2}, {Bit(2, 0, 1), Bit(1, 0, 0), cScriptVdf.ReadInt(2, 2)})
        ' Vom letzten Satz aus beginnt das Abspielen beim ersten.
        cScriptVdf.WriteInt(1, 2, 500)
        Bit(1, 0, 0, 1)
        Lauf()
        ' Starting from the last record, playback goes back to pointer 0.
        Assert.Equal(0, cScriptVdf.ReadInt(2, 2))
        LaufBis(Function() Bit(2, 0, 1) = 1, 50, 50)
    End Sub

    <Fact>
    Public Sub B073_WE_Color_FaerbtWochenendenImGewaehltenBild_OhneFarbeNicht()
        ' The calendar screen: a switch for each January day, fields 100 to 130.
        ImFenster(Function()
                      ' Fields 100 to 130 give 31 switches, one for each day of January.
                      For n As Integer = 100 To 130
                          fr.Controls.Add(New CSchalter With {.Feldnummer = n})
                      Next
                      Return True
                  End Function)
        ' The inputs are the screen number (1/0), three 32-bit colours (1/1, 1/3, 1/5) and the
        ' first field number (1/7). The outputs are an OK bit (2/0.0) and an error bit (2/0.1).
        Lade("WE_Color.FB", {P(0, 1, 0), P(1, 1, 1, 0, 32), P(2, 1, 3, 0, 32), P(3, 1, 5, 0, 32), P(4, 1, 7)}, {P(0, 2, 0, 0, 1), P(1, 2, 0, 1, 1)})
        ' This local Feld reads attribute 8 of a field by its number and hides the helper of the
        ' same name.
        Dim Feld = Function(n As Integer) Baustein().CALROZO.ReadFattr(n, 8)
        ' Screen 7 and first field 100.
        cScriptVdf.WriteInt(1, 0, 7) : cScriptVdf.WriteInt(1, 7, 100)
        ' Colours as BGR: green weekdays, red Saturdays, blue Sundays.
        cScriptVdf.WriteDint(1, 1, &HFF00) : cScriptVdf.WriteDint(1, 3, &HFF) : cScriptVdf.WriteDint(1, 5, &HFF0000)
        ' Shown screen 3 does not match screen 7, and the error bit is preset.
        fr.m_iBildIndex = 3 : Bit(2, 0, 1, 1)
        Lauf()
        ' On another screen nothing is coloured: field 100 stays 0 and the error bit stays set.
        Assert.Equal({0, 1, 0}, {Bit(2, 0, 0), Bit(2, 0, 1), Feld(100)})
        ' The screen that the runtime shows (999/990) is the chosen one, but the Sunday colour is missing.
        fr.m_iBildIndex = 7 : cScriptVdf.WriteDint(1, 5, -1)
        Lauf()
        ' With the colour missing the days are left uncoloured.
        Assert.Equal({0, 1, 0}, {Bit(2, 0, 0), Bit(2, 0, 1), Feld(100)})
        cScriptVdf.WriteDint(1, 5, &HFF0000)
        Lauf()
        ' With all three colours given, the block reports OK.
        Assert.Equal({1, 0}, {Bit(2, 0, 0), Bit(2, 0, 1)})
        For Tag As Integer = 1 To 31
            ' Lime is pure green (0, 255, 0), the same as the BGR &HFF00.
            Dim farbe As Drawing.Color = Drawing.Color.Lime
            Select Case New Date(Now.Year, 1, Tag).DayOfWeek
                Case DayOfWeek.Saturday : farbe = Drawing.Color.Red
                Case DayOfWeek.Sunday : farbe = Drawing.Color.Blue
            End Select
            ' Day 1 is field 100, so day n is field 99 + n.
            Assert.Equal(farbe.ToArgb, Feld(99 + Tag))
        Next
    End Sub

    <Fact>
    Public Sub B131_VKK_Status_SchaltetKanaeleUndMeldetIhreAuftraege_FalscheNummerNicht()
        ' The status array at 4/131 gets 256 places.
        Feld(4, 131, 256)
        ' The off, on and select bits, the selection array at 3/0, the clear bit (bit 6) and the
        ' restart number at 1/1 are inputs. Channels 11 to 13 are the range.
        Lade("VKK_Status.FB", {P(0, 1, 0, 0, 1), P(1, 1, 0, 1, 1), P(2, 1, 0, 2, 1), P(3, 3, 0), P(6, 1, 0, 6, 1), P(7, 1, 1), P(4, 0, 0, 0, 0, "11"), P(5, 0, 0, 0, 0, "13")},
             {P(0, 4, 131), P(1, 2, 0), P(2, 2, 1, 0, 1), P(3, 2, 1, 1, 1)})
        Feld(3, 0, 16)
        ' Channels 11 to 13 as LoadProject and initKanäle leave them: configured and active; the jobs as CCallBack counts them.
        If Projekt.Kanal Is Nothing Then Projekt.Initialize()
        For k As Integer = 10 To 12
            ' Indices 10 to 12 are channels 11 to 13.
            Projekt.Kanal(k, 0) = 15 : Kanal_Info(k).Aktiv = True
        Next
        ' Each channel has its own count of good and bad jobs.
        Kanal_Info(10).GuteAufträge = 5 : Kanal_Info(11).GuteAufträge = 3 : Kanal_Info(11).SchlechteAufträge = 2 : Kanal_Info(12).SchlechteAufträge = 4
        Dim Status = Function() {cScriptVdf.ReadArrayItem(4, 131, 11), cScriptVdf.ReadArrayItem(4, 131, 12), cScriptVdf.ReadArrayItem(4, 131, 13), cScriptVdf.ReadInt(2, 0), Bit(2, 1, 0), Bit(2, 1, 1)}
        ' The block's host is read through its IVOK interface.
        Dim VOK As FB_Interfaces.Lannetec.IVOK = Baustein().CALROZO
        Lauf()
        Assert.Equal({2, 3, 4, 2, 1, 1}, Status())
        ' off (all): every channel of the range inactive, the selection all set
        Bit(1, 0, 0, 1) : Lauf()
        ' After "off (all)" all three statuses are 1 and the selection bits are cleared.
        Assert.Equal({1, 1, 1, 1, 0, 0}, Status())
        ' Channel 12 is inactive, the off bit is consumed and the last selection word is all set
        ' (−1).
        Assert.Equal({False, 0, -1}, {Kanal_Info(11).Aktiv, Bit(1, 0, 0), cScriptVdf.ReadArrayItem(3, 0, 15)})
        ' the selection with the bit of channel 12 clear switches it on; its next good job reports it
        cScriptVdf.WriteArrayItem(3, 0, 0, -1 Xor 2 ^ 11) : Kanal_Info(11).GuteAufträge += 1
        Bit(1, 0, 2, 1) : Lauf()
        Assert.Equal({1, 2, 1, 1, 0, 0}, Status())
        ' IVOK reports the same statuses.
        Assert.Equal({1, 2, 1}, {VOK.GetVkkStat(11), VOK.GetVkkStat(12), VOK.GetVkkStat(13)})
        ' on (all), counters cleared and a restart of channel 12 in one run
        Bit(1, 0, 1, 1) : Bit(1, 0, 6, 1) : cScriptVdf.WriteInt(1, 1, 12) : Lauf()
        Assert.Equal({2, 3, 2, 0, 0}, {VOK.GetVkkStat(11), VOK.GetVkkStat(12), VOK.GetVkkStat(13), VOK.GetVkkGoodJobs(11), VOK.GetVkkBadJobs(13)})
        ' All three requests are consumed, and the first selection word is 0.
        Assert.Equal({0, 0, 0, 0}, {Bit(1, 0, 1), Bit(1, 0, 6), cScriptVdf.ReadInt(1, 1), cScriptVdf.ReadArrayItem(3, 0, 0)})
        ' a restart number outside 1..243 is left standing
        cScriptVdf.WriteInt(1, 1, 250) : Lauf()
        ' 250 lies outside 1..243 and is not consumed.
        Assert.Equal(250, cScriptVdf.ReadInt(1, 1))
        For k As Integer = 10 To 12
            ' The channels are reset so that other tests do not see them.
            Projekt.Kanal(k, 0) = 0 : Kanal_Info(k) = Nothing
        Next
    End Sub

    <Fact>
    Public Sub B131_VKK_Status_ZuKleinesFeldBleibtLeer()
        ' The array has one place too few: 255 instead of 256.
        Feld(4, 132, 255)
        Lade("VKK_Status.FB", {P(4, 0, 0, 0, 0, "11")}, {P(0, 4, 132), P(1, 2, 0)})
        If Projekt.Kanal Is Nothing Then Projekt.Initialize()
        Projekt.Kanal(10, 0) = 15 : Kanal_Info(10).Aktiv = True : Kanal_Info(10).GuteAufträge = 1
        Lauf()
        ' The status goes into neither the array nor any error text, but the word at 2/0 still
        ' reports 2.
        Assert.Equal({0, 2}, {cScriptVdf.ReadArrayItem(4, 132, 11), cScriptVdf.ReadInt(2, 0)})
        Assert.Equal("", Baustein().FB_ErrorText)
        Projekt.Kanal(10, 0) = 0 : Kanal_Info(10) = Nothing
    End Sub

    <Fact>
    Public Sub B131_VKK_Status_Kanal32IstImZweitenAuswahlwort()
        ' Channel 32 is both the first and the last of the range.
        Lade("VKK_Status.FB", {P(0, 1, 0, 0, 1), P(3, 3, 0), P(4, 0, 0, 0, 0, "32"), P(5, 0, 0, 0, 0, "32")}, {})
        Feld(3, 0, 16)
        ' "off (all)" for channel 32 alone sets the selection word of channels 17 to 32, not the next one.
        Bit(1, 0, 0, 1) : Lauf()
        ' (32 − 1) \ 16 = 1, so channel 32 is bit 15 of word 1. Word 1 is all set and word 2 stays
        ' 0.
        Assert.Equal({-1, 0}, {cScriptVdf.ReadArrayItem(3, 0, 1), cScriptVdf.ReadArrayItem(3, 0, 2)})
    End Sub

    <Fact>
    Public Sub B138_EXE_WORKLOAD_SpeicherUndHandlesDesTestprozesses_UnbekanntePIDMeldet()
        ' The test's own process ID.
        Dim pid As Integer = Process.GetCurrentProcess.Id
        ' A 32-bit REAL at 2/0, 32-bit values at 2/2 and 2/4, a status word at 2/6 and 32 bits at
        ' 2/7.
        Dim Aus As String() = {P(0, 2, 0, 0, 32), P(1, 2, 2, 0, 32), P(3, 2, 4, 0, 32), P(5, 2, 6), P(6, 2, 7, 0, 32)}
        Lade("EXE_WORKLOAD.FB", {P(1, 0, 0, 0, 0, CStr(pid))}, Aus)
        Try
            ' The block polls once a second from its start, by its PID input also before its first run: the run
            ' waits for that first lookup (a pass over /proc, slow under load), which sets the block's Pid.
            Dim Info As Reflection.FieldInfo = Baustein.GetType.GetField("glbProcessInfo", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
            Dim Ende As Date = Now.AddSeconds(30)
            ' The loop waits at most 30 s for the private Pid field to be set.
            Do While CInt(Info.FieldType.GetField("Pid").GetValue(Info.GetValue(Baustein))) = 0 AndAlso Now < Ende
                Threading.Thread.Sleep(100)
            Loop
            Lauf()
            ' The PID output shows the test process.
            Assert.Equal(pid, cScriptVdf.ReadDint(2, 4))
            LaufBis(Function() cScriptVdf.ReadReal(2, 0) > 0 AndAlso cScriptVdf.ReadDint(2, 4) = pid)
            Assert.Equal(1, cScriptVdf.ReadInt(2, 6))
            ' The value at 2/2 is expected above 0.
            Assert.True(cScriptVdf.ReadDint(2, 2) > 0)
            ' The value at 2/7 lies between 0 and the process's age in seconds, plus 1.
            Assert.InRange(cScriptVdf.ReadDint(2, 7), 0, CInt((Now - Process.GetCurrentProcess.StartTime).TotalSeconds) + 1)
        Finally
            ' The block is closed whatever happens, before the next load.
            Baustein.FB_Close()
        End Try
        ' 9999999 is taken to be a process that does not exist.
        Lade("EXE_WORKLOAD.FB", {P(1, 0, 0, 0, 0, "9999999")}, Aus)
        Try
            LaufBis(Function() cScriptVdf.ReadInt(2, 6) = 2, 150)
            ' The PID reads −1 and the value at 2/2 is 0.
            Assert.Equal({-1, 0}, {cScriptVdf.ReadDint(2, 4), cScriptVdf.ReadDint(2, 2)})
        Finally
            Baustein.FB_Close()
        End Try
    End Sub

    <Fact>
    Public Sub B141_SYVALOR_BenutzerAnlegenUndPerRFIDFinden_DoppelteChipNr()
        ' The input list: user number (2/0), flags at 2/2, chip no. (2/1), name (40 bytes at 1/0),
        ' password (20 bytes at 1/20), code (20 bytes at 1/30), and two command bits.
        Dim Ein As String() = {P(0, 2, 0), P(1, 2, 2, 0, 1), P(3, 2, 1), P(4, 1, 0, 0, 320), P(5, 1, 20, 0, 160), P(6, 1, 30, 0, 160), P(8, 2, 2, 3, 1), P(9, 2, 2, 4, 1)}
        ' The output list: the user array at 4/141, the user shown (2/3) and five status bits at
        ' 2/4.
        Dim Aus As String() = {P(0, 4, 141), P(1, 2, 3), P(2, 2, 4, 0, 1), P(3, 2, 4, 1, 1), P(4, 2, 4, 2, 1), P(5, 2, 4, 3, 1), P(6, 2, 4, 4, 1)}
        ' The user list: 70 words for each of 128 users.
        Feld(4, 141, 128 * 70 + 1)
        Lade("SYVALOR.FB", Ein, Aus)
        Lauf()
        ' User 0: chip no., name, password, admin and the code the reader gives.
        cScriptVdf.WriteInt(2, 1, 4711) : cScriptVdf.WriteASCII(1, 0, "Meier", 0, 40) : cScriptVdf.WriteASCII(1, 20, "geheim", 0, 20)
        ' The admin bit is set.
        cScriptVdf.WriteASCII(1, 30, "04A1B2C3D4", 0, 20) : Bit(2, 2, 3, 1)
        Lauf()
        ' No error bits are set.
        Assert.Equal({0, 0, 0}, {Bit(2, 4, 0), Bit(2, 4, 1), Bit(2, 4, 2)})
        ' "Next user" stores user 0 in the list.
        Bit(2, 2, 0, 1) : Lauf()
        ' User 1 is now shown, and bit 4 reports the storing.
        Assert.Equal({1, 1}, {cScriptVdf.ReadInt(2, 3), Bit(2, 4, 4)})
        ' Chip no. 4712 is free; user 0's 4711 is reported for user 1.
        cScriptVdf.WriteInt(2, 1, 4712) : Lauf()
        Assert.Equal(0, Bit(2, 4, 0))
        cScriptVdf.WriteInt(2, 1, 4711) : Lauf()
        ' 4711 already belongs to user 0, so bit 0 reports a duplicate.
        Assert.Equal(1, Bit(2, 4, 0))
        ' A new block, as after a restart, reads the list and finds user 0 by its code.
        Lade("SYVALOR.FB", Ein, Aus)
        ' User number 5 first.
        cScriptVdf.WriteInt(2, 0, 5) : Lauf()
        ' "Search user" waits for the reader.
        Bit(2, 2, 4, 1) : Lauf()
        ' Bit 3 means waiting. User 5 is still shown.
        Assert.Equal({1, 5}, {Bit(2, 4, 3), cScriptVdf.ReadInt(2, 3)})
        cScriptVdf.WriteASCII(1, 30, "04A1B2C3D4", 0, 20) : Lauf()
        ' The code finds user 0 with chip no. 4711, and the admin bit is restored.
        Assert.Equal({0, 4711, 1}, {cScriptVdf.ReadInt(2, 3), cScriptVdf.ReadInt(2, 1), Bit(2, 2, 3)})
        Assert.Equal("Meier", cScriptVdf.ReadASCII(1, 0, 40).Trim)
    End Sub

    <Fact>
    Public Sub B141_SYVALOR_SpeichernNimmtDieEingabenDesBenutzers()
        Feld(4, 141, 128 * 70 + 1)
        ' Save is bit 5 at 2/2.
        Lade("SYVALOR.FB", {P(0, 2, 0), P(3, 2, 1), P(4, 1, 0, 0, 320), P(6, 1, 30, 0, 160), P(11, 2, 2, 5, 1)}, {P(0, 4, 141)})
        Lauf()
        cScriptVdf.WriteInt(2, 1, 4800) : cScriptVdf.WriteASCII(1, 0, "Schulz", 0, 40) : cScriptVdf.WriteASCII(1, 30, "04AABBCCDD", 0, 20)
        Lauf()
        ' "Save" without a change of user: the list holds user 0 with the chip no. entered.
        Bit(2, 2, 5, 1) : Lauf()
        ' The save bit is consumed, and item 0 of the list holds chip no. 4800.
        Assert.Equal({0, 4800}, {Bit(2, 2, 5), cScriptVdf.ReadArrayItem(4, 141, 0)})
    End Sub
End Class
