' Implements the numeric, bit, text, floating-point and 64-bit accessors of the two IVDF
' interfaces for the nested CVDF class, on top of the shared VDF(Gruppe, PVNR) table of 16-bit
' words. Reads take values straight from VDF entries or from LeseASCII and LesePV64. Writes build
' a PVADR of group, PV number and bit width and hand it to SchreibePV16, SchreibeASCII,
' SchreibePV64 or schreibepvxx. Values wider than one word span consecutive PV numbers. Several
' writers share one Writemode rule: glbScrXWriteFlag forces mode 1 (write even when unchanged),
' mode 0 writes only on change, and mode 2 also drops the write while the coupled channel's
' Schreibauftrag queue holds entries.
#Region "Imports"
Option Strict Off
Option Explicit On

Imports ScriptingInterfaces
Imports System.Data.Common
Imports System.Math
Imports System.Xml.Serialization


#End Region
Partial Public Class SCRIPTHost

    Partial Public Class CVDF
        Implements ScriptingInterfaces.Lannetec.IVDF
        Implements FB_Interfaces.Lannetec.IVDF

        Public Function ReadDint(ByVal GlobalName As String) As Integer Implements ScriptingInterfaces.Lannetec.IVDF.ReadDint, FB_Interfaces.Lannetec.IVDF.ReadDint
        End Function

        ''' <summary>
        ''' Returns a 32-bit value built from the words at PVNR and PVNR+1, or a timer's remaining
        ''' milliseconds for group 997. Any exception leaves Rueckgabe at 0, which is returned.
        ''' </summary>
        Public Function ReadDint(ByVal Gruppe As Integer, ByVal PVNR As Integer) As Integer Implements ScriptingInterfaces.Lannetec.IVDF.ReadDint, FB_Interfaces.Lannetec.IVDF.ReadDint
            Dim Rueckgabe As Integer
            Dim Hilfswert As Integer
            Try
                Dim Wert As Integer
                Dim Kopplung As Integer
                ' Group 997 reads ScriptTimer slots 0 to 99. A PVNR outside that range falls
                ' through to the normal VDF read below.
                If Gruppe = 997 Then
                    Dim Rest As Long = -1
                    If PVNR > -1 And PVNR < 100 Then
                        If ScriptTimer(PVNR).Counter > 0 Then
                            Dim Vergangen As TimeSpan = DateTime.Now.Subtract(ScriptTimer(PVNR).Create_TimeStamp)
                            ' Remaining time is Counter minus elapsed milliseconds, and CLng
                            ' rounds. For example, Counter 5000 set 1200.4 ms ago gives 3799.6,
                            ' which becomes 3800. Counter 1000 set 1500 ms ago gives -500, so 0 is
                            ' returned.
                            Rest = CLng(ScriptTimer(PVNR).Counter - Vergangen.TotalMilliseconds)
                            If Rest < 0 Then
                                Return 0
                            End If
                            ' Clamping keeps Convert.ToInt32 from overflowing for very large
                            ' counters.
                            If Rest > 2147483647 Then Rest = 2147483647
                            If Rest < -2147483648 Then Rest = -2147483648
                        Else
                            ' A timer with a counter of 0 or less reports 0 remaining.
                            Rest = 0
                        End If
                        Return Convert.ToInt32(Rest)
                    End If
                End If
                ' A non-zero Kopplung selects a Kanal_Info entry (Kopplung - 1). Its Vkk32B_HL
                ' flag swaps the order in which the two words are passed to Int16ToInt32.
                ' Uncoupled entries always use PVNR first.
                Kopplung = VDF(Gruppe, PVNR).Kopplung
                If Kopplung <> 0 Then
                    If Kanal_Info(Kopplung - 1).Vkk32B_HL Then
                        Wert = Int16ToInt32(Hilfswert, VDF(Gruppe, PVNR + 1).Wert, VDF(Gruppe, PVNR).Wert)
                    Else
                        Wert = Int16ToInt32(Hilfswert, VDF(Gruppe, PVNR).Wert, VDF(Gruppe, PVNR + 1).Wert)
                    End If
                Else
                    Wert = Int16ToInt32(Hilfswert, VDF(Gruppe, PVNR).Wert, VDF(Gruppe, PVNR + 1).Wert)
                End If
                Rueckgabe = Wert
            Catch ex As Exception
            End Try
            Return Rueckgabe
        End Function

        Public Sub WriteBitB(ByVal GlobalName As String, ByVal Offset As Integer, ByVal BitCount As Integer, ByVal Wert As Integer, Optional ByVal Writemode As Integer = 0) Implements ScriptingInterfaces.Lannetec.IVDF.WriteBitB, FB_Interfaces.Lannetec.IVDF.WriteBitB
        End Sub

        Public Sub WriteBitB(ByVal GlobalName As String, ByVal Wert As Integer, Optional ByVal Writemode As Integer = 0) Implements ScriptingInterfaces.Lannetec.IVDF.WriteBitB, FB_Interfaces.Lannetec.IVDF.WriteBitB
        End Sub

        ''' <summary>
        ''' Replaces BitCount bits at Offset inside the 16-bit word at (Gruppe, PVNR) and writes the
        ''' whole word back through SchreibePV16. Work runs under a lock on VDF, so concurrent
        ''' callers of this method cannot interleave their read-modify-write.
        ''' </summary>
        Public Sub WriteBitB(ByVal Gruppe As Integer, ByVal PVNR As Integer, ByVal Offset As Integer, ByVal BitCount As Integer, ByVal Wert As Integer, Optional ByVal Writemode As Integer = 0) Implements ScriptingInterfaces.Lannetec.IVDF.WriteBitB, FB_Interfaces.Lannetec.IVDF.WriteBitB
            Dim AltWert As Integer
            Dim NeuWert As Integer
            Dim BitWert As Integer
            Dim Adresse As PVADR
            Dim Kanal As Integer
            Dim Adresse2 As PVADR
            Dim Kanal2 As Integer
            Dim Fehler As Exception
            SyncLock VDF
                Try
                    ' The global flag overrides the caller's mode, forcing an unconditional write.
                    If glbScrXWriteFlag Then Writemode = 1
                    If BitCount = 1 Then
                        ' For a single bit, the old bit is compared with Wert itself. Abs maps -1,
                        ' the result of CInt on a True Boolean, to 1, so Wert must be 0 or 1 for
                        ' an unchanged bit to be recognised.
                        BitWert = CInt(IsBit16(VDF(Gruppe, PVNR).Wert, CByte(Offset)))
                        AltWert = Math.Abs(BitWert)
                        NeuWert = SetBits16(Convert.ToInt16(VDF(Gruppe, PVNR).Wert), Convert.ToInt16(Wert), Convert.ToByte(Offset), Convert.ToByte(BitCount))
                        If Not (AltWert = Wert) Or Writemode = 1 Then
                            ' Mode 2 skips the write while the coupled channel still has queued
                            ' write jobs. Kopplung 0 gives Kanal -1 and never blocks.
                            If Writemode = 2 Then
                                Kanal = VDF(Gruppe, PVNR).Kopplung - 1
                                If Kanal > -1 AndAlso Schreibauftrag(Kanal).Count > 0 Then
                                    Exit Sub
                                End If
                            End If
                            Adresse.GR = Convert.ToInt16(Gruppe)
                            Adresse.PV = Convert.ToInt16(PVNR)
                            Adresse.BitAnzahl = 16
                            ' The full 16-bit word is written, not just the changed bits.
                            SchreibePV16(Convert.ToInt16(NeuWert), Adresse, -1)
                        End If
                        Exit Sub
                    End If
                    ' For multi-bit fields, change is detected by comparing the whole word before
                    ' and after SetBits16.
                    AltWert = VDF(Gruppe, PVNR).Wert
                    NeuWert = SetBits16(Convert.ToInt16(AltWert), Convert.ToInt16(Wert), Convert.ToByte(Offset), Convert.ToByte(BitCount))
                    If Not (AltWert = NeuWert) Or Writemode = 1 Then
                        If Writemode = 2 Then
                            Kanal2 = VDF(Gruppe, PVNR).Kopplung - 1
                            If Kanal2 > -1 AndAlso Schreibauftrag(Kanal2).Count > 0 Then
                                Exit Sub
                            End If
                        End If
                        Adresse2.GR = Convert.ToInt16(Gruppe)
                        Adresse2.PV = Convert.ToInt16(PVNR)
                        Adresse2.BitAnzahl = 16
                        SchreibePV16(Convert.ToInt16(NeuWert), Adresse2, -1)
                    End If
                Catch ex As Exception
                    ' The exception is kept only in a local and is not rethrown, so the caller
                    ' sees no failure.
                    Fehler = ex
                End Try
            End SyncLock
        End Sub

        Public Function ReadBitB(ByVal GlobalName As String, ByVal Offset As Integer, ByVal BitAnzahl As Integer) As Integer Implements ScriptingInterfaces.Lannetec.IVDF.ReadBitB, FB_Interfaces.Lannetec.IVDF.ReadBitB
        End Function

        Public Function ReadBitB(ByVal GlobalName As String) As Integer Implements ScriptingInterfaces.Lannetec.IVDF.ReadBitB, FB_Interfaces.Lannetec.IVDF.ReadBitB
        End Function

        ''' <summary>
        ''' Extracts BitCount bits starting at Offset from the word via GetBits16. CByte throws for
        ''' values outside 0 to 255, and that or any other failure returns 0.
        ''' </summary>
        Public Function ReadBitB(ByVal Gruppe As Integer, ByVal PVNR As Integer, ByVal Offset As Integer, ByVal BitCount As Integer) As Integer Implements ScriptingInterfaces.Lannetec.IVDF.ReadBitB, FB_Interfaces.Lannetec.IVDF.ReadBitB
            Dim Rueckgabe As Integer
            Try
                Dim Bits As Integer
                Bits = GetBits16(VDF(Gruppe, PVNR).Wert, CByte(Offset), CByte(BitCount))
                Rueckgabe = Bits
            Catch ex As Exception
            End Try
            Return Rueckgabe
        End Function

        Public Sub WriteASCII(ByVal GlobalName As String, ByVal Wert As String, Optional ByVal Writemode As Integer = 0, Optional ByVal Writelength As Integer = -1) Implements ScriptingInterfaces.Lannetec.IVDF.WriteASCII, FB_Interfaces.Lannetec.IVDF.WriteASCII
        End Sub

        ''' <summary>
        ''' Writes a string starting at PVNR, two characters per PV, and compares it with the text
        ''' already stored unless the mode forces the write.
        ''' </summary>
        Public Sub WriteASCII(ByVal Gruppe As Integer, ByVal PVNR As Integer, ByVal Wert As String, Optional ByVal Writemode As Integer = 0, Optional ByVal Writelength As Integer = -1) Implements ScriptingInterfaces.Lannetec.IVDF.WriteASCII, FB_Interfaces.Lannetec.IVDF.WriteASCII
            Dim AltText As String
            Dim Adresse As PVADR
            Try
                If glbScrXWriteFlag Then Writemode = 1
                ' A positive Writelength pads with spaces or truncates to exactly that length. For
                ' example, "AB" with Writelength 5 becomes "AB   ".
                If Writelength > 0 Then Wert = Left(Wert & Space(Writelength), Writelength)
                ' An odd length gets one trailing space so the text fills whole 16-bit words.
                If Wert.Length Mod 2 > 0 Then Wert &= " "
                ' Truncation keeps the text within PV 255. For example, PVNR 250 with 20
                ' characters gives 250 + 10 = 260, so the text is cut to (256 - 250) * 2 = 12
                ' characters, covering PVs 250 to 255.
                If PVNR + Wert.Length \ 2 >= 256 Then Wert = Left(Wert, (256 - PVNR) * 2)
                Adresse.GR = Convert.ToInt16(Gruppe)
                Adresse.PV = Convert.ToInt16(PVNR)
                Adresse.BitAnzahl = CShort(Wert.Length * 8)
                ' The current text is read with the same address and bit width, so the comparison
                ' below covers exactly the span being written.
                AltText = LeseASCII(Adresse, -1, False)
                ' Mode 1 writes before any comparison, so the old text only matters in modes 0 and
                ' 2.
                If Writemode = 1 Then
                    Dim Ziel As New PVADR
                    Ziel.GR = CShort(Gruppe)
                    Ziel.PV = CShort(PVNR)
                    Ziel.BitAnzahl = CShort(Wert.Length * 8)
                    SchreibeASCII(Wert, Ziel, -1)
                    Exit Sub
                End If
                ' Modes 0 and 2 write only when the stored text differs. Mode 2 also waits for the
                ' coupled channel's queue to be empty.
                If AltText <> Wert Then
                    If Writemode = 2 Then
                        Dim Kanal As Integer = VDF(Gruppe, PVNR).Kopplung - 1
                        If Kanal > -1 AndAlso Schreibauftrag(Kanal).Count > 0 Then
                            Exit Sub
                        End If
                    End If
                    Dim Ziel2 As New PVADR
                    Ziel2.GR = CShort(Gruppe)
                    Ziel2.PV = CShort(PVNR)
                    Ziel2.BitAnzahl = CShort(Wert.Length * 8)
                    SchreibeASCII(Wert, Ziel2, -1)
                End If
            Catch ex As Exception
                Dim Meldung As String = ex.ToString()
            End Try
        End Sub

        Public Function ReadASCII(ByVal GlobalName As String, Optional ByVal Count As Integer = -1) As String Implements ScriptingInterfaces.Lannetec.IVDF.ReadASCII, FB_Interfaces.Lannetec.IVDF.ReadASCII
            Return ""
        End Function

        ''' <summary>
        ''' Reads Count characters starting at PVNR. Negative group or PV numbers and any exception
        ''' return an empty string.
        ''' </summary>
        Public Function ReadASCII(ByVal Gruppe As Integer, ByVal PVNR As Integer, ByVal Count As Integer) As String Implements ScriptingInterfaces.Lannetec.IVDF.ReadASCII, FB_Interfaces.Lannetec.IVDF.ReadASCII
            Dim Adresse As PVADR
            Dim Rueckgabe As String
            Try
                If Gruppe < 0 OrElse PVNR < 0 Then
                    Return ""
                End If
                Dim Text As String
                ' Group 999, PV 974 is served from the logger instead of the VDF table. Other PVs
                ' of group 999 are read normally.
                If Gruppe = 999 Then
                    Dim Fehlertext As String
                    Dim i As Integer
                    Select Case PVNR
                        Case 974
                            Fehlertext = ""
                            If Protokollierung IsNot Nothing Then
                                ' Indices 0 to 16 are scanned, and the first non-empty SQL error
                                ' message wins. If none is found, or there is no logger, the
                                ' result is spaces.
                                For i = 0 To 16
                                    If Protokollierung.GetLastSQLError(i) IsNot Nothing AndAlso Protokollierung.GetLastSQLError(i).Length > 0 Then
                                        Fehlertext = Protokollierung.GetLastSQLError(i)
                                        Exit For
                                    End If
                                Next
                            End If
                            ' PadRight then Substring forces the result to exactly Count
                            ' characters. A negative Count throws, and the catch below turns that
                            ' into an empty string.
                            Fehlertext = Fehlertext.PadRight(Count).Substring(0, Count)
                            Return Fehlertext
                    End Select
                End If
                Adresse.GR = Convert.ToInt16(Gruppe)
                Adresse.PV = Convert.ToInt16(PVNR)
                Adresse.BitAnzahl = CShort(Count * 8)
                Text = ""
                ' This method differs from ReadASCIIRaw only in passing True as the third
                ' LeseASCII argument.
                Text = LeseASCII(Adresse, -1, True)
                Rueckgabe = Text
            Catch ex As Exception
                Rueckgabe = ""
            End Try
            Return Rueckgabe
        End Function

        ''' <summary>
        ''' Same flow as ReadASCII, including the group 999 / PV 974 error text, but calls LeseASCII
        ''' with False as its third argument.
        ''' </summary>
        Public Function ReadASCIIRaw(ByVal Gruppe As Integer, ByVal PVNR As Integer, ByVal Count As Integer) As String Implements ScriptingInterfaces.Lannetec.IVDF.ReadASCIIRAW, FB_Interfaces.Lannetec.IVDF.ReadASCIIRAW
            Dim Adresse As PVADR
            Dim Rueckgabe As String
            Try
                If Gruppe < 0 OrElse PVNR < 0 Then
                    Return ""
                End If
                Dim Text As String
                If Gruppe = 999 Then
                    Dim Fehlertext As String
                    Dim i As Integer
                    Select Case PVNR
                        Case 974
                            Fehlertext = ""
                            If Protokollierung IsNot Nothing Then
                                For i = 0 To 16
                                    If Protokollierung.GetLastSQLError(i) IsNot Nothing AndAlso Protokollierung.GetLastSQLError(i).Length > 0 Then
                                        Fehlertext = Protokollierung.GetLastSQLError(i)
                                        Exit For
                                    End If
                                Next
                            End If
                            Fehlertext = Fehlertext.PadRight(Count).Substring(0, Count)
                            Return Fehlertext
                    End Select
                End If
                Adresse.GR = Convert.ToInt16(Gruppe)
                Adresse.PV = Convert.ToInt16(PVNR)
                Adresse.BitAnzahl = CShort(Count * 8)
                Text = ""
                Text = LeseASCII(Adresse, -1, False)
                Rueckgabe = Text
            Catch ex As Exception
                Rueckgabe = ""
            End Try
            Return Rueckgabe
        End Function

        ''' <summary>
        ''' Copies Anzahl consecutive words starting at PV Offset into a new array. An Anzahl of 0
        ''' yields an empty array.
        ''' </summary>
        Public Function ReadIntB(ByVal Gruppe As Integer, ByVal Offset As Integer, ByVal Anzahl As Integer) As Integer() Implements ScriptingInterfaces.Lannetec.IVDF.ReadIntB, FB_Interfaces.Lannetec.IVDF.ReadIntB
            Dim Werte(Anzahl - 1) As Integer
            Try
                Dim i As Integer
                For i = 0 To Anzahl - 1
                    Werte(i) = VDF(Gruppe, Offset + i).Wert
                Next
                ' If a read fails partway, the array is still returned, with the remaining
                ' elements left at 0.
                Return Werte
            Catch ex As Exception
            End Try
            Return Werte
        End Function

        ''' <summary>
        ''' Bulk write that passes the possibly forced Writemode on to schreibepvxx. Failures are
        ''' swallowed.
        ''' </summary>
        Public Sub WriteIntB(ByVal Gruppe As Integer, ByVal Offset As Integer, ByVal Anzahl As Integer, ByVal MyArray() As Integer, Optional ByVal Writemode As Integer = 0) Implements ScriptingInterfaces.Lannetec.IVDF.WriteIntB, FB_Interfaces.Lannetec.IVDF.WriteIntB
            Try
                If glbScrXWriteFlag Then Writemode = 1
                schreibepvxx(Gruppe, Offset, Anzahl, MyArray, Writemode)
            Catch ex As Exception
            End Try
        End Sub

        ''' <summary>
        ''' Triggers VDF_Speichern and ignores any exception it raises.
        ''' </summary>
        Public Sub SaveVDF() Implements ScriptingInterfaces.Lannetec.IVDF.SaveVDF, FB_Interfaces.Lannetec.IVDF.SaveVDF
            Try
                VDF_Speichern()
            Catch ex As Exception
            End Try
        End Sub

        Public Sub WriteSiT(ByVal GlobalName As String, ByVal Wert As Single, Optional ByVal Writemode As Integer = 0) Implements ScriptingInterfaces.Lannetec.IVDF.WriteSiT, FB_Interfaces.Lannetec.IVDF.WriteSiT
        End Sub

        ''' <summary>
        ''' Stores a Single as one 16-bit word encoded by RealToSiT, following the shared Writemode
        ''' rule.
        ''' </summary>
        Public Sub WriteSiT(ByVal Gruppe As Integer, ByVal PVNR As Integer, ByVal Wert As Single, Optional ByVal Writemode As Integer = 0) Implements ScriptingInterfaces.Lannetec.IVDF.WriteSiT, FB_Interfaces.Lannetec.IVDF.WriteSiT
            Dim SiTWert As Integer
            Dim Adresse As PVADR
            Try
                If glbScrXWriteFlag Then Writemode = 1
                SiTWert = RealToSiT(Wert)
                ' Change is judged on the encoded word. Two reals that encode to the same word
                ' therefore cause no write in mode 0.
                If Not (SiTWert = VDF(Gruppe, PVNR).Wert) Or Writemode = 1 Then
                    If Writemode = 2 Then
                        Dim Kanal As Integer = VDF(Gruppe, PVNR).Kopplung - 1
                        If Kanal > -1 AndAlso Schreibauftrag(Kanal).Count > 0 Then
                            Exit Sub
                        End If
                    End If
                    Adresse.PV = Convert.ToInt16(PVNR)
                    Adresse.GR = Convert.ToInt16(Gruppe)
                    Adresse.BitAnzahl = 16
                    ' CShort throws if RealToSiT returns a value outside the Int16 range, and the
                    ' catch drops the write.
                    SchreibePV16(CShort(SiTWert), Adresse, -1)
                End If
            Catch ex As Exception
            End Try
        End Sub

        Public Function ReadSiT(ByVal GlobalName As String) As Single Implements ScriptingInterfaces.Lannetec.IVDF.ReadSiT, FB_Interfaces.Lannetec.IVDF.ReadSiT
        End Function

        ''' <summary>
        ''' Decodes the stored word with SiTtoReal and returns 0 on any failure.
        ''' </summary>
        Public Function ReadSiT(ByVal Gruppe As Integer, ByVal PVNR As Integer) As Single Implements ScriptingInterfaces.Lannetec.IVDF.ReadSiT, FB_Interfaces.Lannetec.IVDF.ReadSiT
            Dim Rueckgabe As Single
            Try
                Rueckgabe = SiTtoReal(VDF(Gruppe, PVNR).Wert)
            Catch ex As Exception
                Rueckgabe = 0
            End Try
            Return Rueckgabe
        End Function

        Public Sub WriteDouble(ByVal GlobalName As String, ByVal Wert As Double, Optional ByVal Writemode As Integer = 0) Implements ScriptingInterfaces.Lannetec.IVDF.WriteDouble, FB_Interfaces.Lannetec.IVDF.WriteDouble
        End Sub
        ''' <summary>
        ''' Splits the eight IEEE bytes of Wert into four words written to PVNR through PVNR+3. Each
        ''' word is written unconditionally and separately, and exceptions reach the caller.
        ''' </summary>
        Public Sub WriteDouble(ByVal Gruppe As Integer, ByVal PVNR As Integer, ByVal Wert As Double, Optional ByVal Writemode As Integer = 0) Implements ScriptingInterfaces.Lannetec.IVDF.WriteDouble, FB_Interfaces.Lannetec.IVDF.WriteDouble
            If glbScrXWriteFlag Then Writemode = 1
            Dim b(7) As Byte
            Dim d As Integer
            ' BitConverter uses machine byte order. On a little-endian host, 1.0 yields bytes 00
            ' 00 00 00 00 00 F0 3F, so PVNR to PVNR+2 receive 0 and PVNR+3 receives 0x3FF0
            ' (16368).
            b = BitConverter.GetBytes(Wert)
            For d = 0 To 3

                Dim b1 As Int16 = BitConverter.ToInt16(b, d * 2)
                Dim pv As PVADR
                pv.PV = PVNR + d
                pv.GR = Gruppe
                pv.BitAnzahl = 16
                SchreibePV16(b1, pv, -1)

            Next d

        End Sub

        Public Function ReadDouble(ByVal GlobalName As String) As Double Implements ScriptingInterfaces.Lannetec.IVDF.ReadDouble, FB_Interfaces.Lannetec.IVDF.ReadDouble
        End Function

        ''' <summary>
        ''' Reassembles a Double from the four words at PVNR to PVNR+3, reversing WriteDouble. There
        ''' is no exception handling.
        ''' </summary>
        Public Function ReadDouble(ByVal Gruppe As Integer, ByVal PVNR As Integer) As Double Implements ScriptingInterfaces.Lannetec.IVDF.ReadDouble, FB_Interfaces.Lannetec.IVDF.ReadDouble
            Dim b() As Byte
            Dim c() As Byte
            Dim d() As Byte
            Dim e() As Byte

            ' Each GetBytes result must be two bytes long so the copies at offsets 0, 2, 4 and 6
            ' exactly tile the eight-byte buffer.
            b = BitConverter.GetBytes(VDF(Gruppe, PVNR + 0).Wert)
            c = BitConverter.GetBytes(VDF(Gruppe, PVNR + 1).Wert)
            d = BitConverter.GetBytes(VDF(Gruppe, PVNR + 2).Wert)
            e = BitConverter.GetBytes(VDF(Gruppe, PVNR + 3).Wert)

            Dim a(7) As Byte
            'Systembedingter Cast => Little Endian

            b.CopyTo(a, 0)
            c.CopyTo(a, 2)
            d.CopyTo(a, 4)
            e.CopyTo(a, 6)


            Dim rueckgabe As Double
            rueckgabe = BitConverter.ToDouble(a, 0)
            Return rueckgabe
        End Function

        Public Sub WriteQuad(ByVal GlobalName As String, ByVal Wert As Long, Optional ByVal Writemode As Integer = 0) Implements ScriptingInterfaces.Lannetec.IVDF.WriteQuad, FB_Interfaces.Lannetec.IVDF.WriteQuad
        End Sub


        ''' <summary>
        ''' Splits a Long into four words, lowest-order first on a little-endian host, and hands
        ''' them to SchreibePV64 as one 64-bit write. For example, 65537 gives words 1, 1, 0, 0.
        ''' </summary>
        Public Sub WriteQuad(ByVal Gruppe As Integer, ByVal PVNR As Integer, ByVal Wert As Long, Optional ByVal Writemode As Integer = 0) Implements ScriptingInterfaces.Lannetec.IVDF.WriteQuad, FB_Interfaces.Lannetec.IVDF.WriteQuad
            If glbScrXWriteFlag Then Writemode = 1
            Dim w As PVADR
            w.GR = Gruppe
            w.PV = PVNR
            w.BitAnzahl = 64
            Dim b(7) As Byte
            b = BitConverter.GetBytes(Wert)
            Dim w1 As Int16 = BitConverter.ToInt16(b, 0)
            Dim w2 As Int16 = BitConverter.ToInt16(b, 2)
            Dim w3 As Int16 = BitConverter.ToInt16(b, 4)
            Dim w4 As Int16 = BitConverter.ToInt16(b, 6)
            SchreibePV64(w1, w2, w3, w4, w)
        End Sub

        Public Function ReadQuad(ByVal GlobalName As String) As Long Implements ScriptingInterfaces.Lannetec.IVDF.ReadQuad, FB_Interfaces.Lannetec.IVDF.ReadQuad
        End Function

        ''' <summary>
        ''' Reads a 64-bit value through LesePV64. Only group and PV are set, so BitAnzahl keeps its
        ''' default of 0.
        ''' </summary>
        Public Function ReadQuad(ByVal Gruppe As Integer, ByVal PVNR As Integer) As Long Implements ScriptingInterfaces.Lannetec.IVDF.ReadQuad, FB_Interfaces.Lannetec.IVDF.ReadQuad
            Dim Adresse As PVADR

            Adresse.GR = Gruppe
            Adresse.PV = PVNR
            Return LesePV64(Adresse)
        End Function

        Public Sub WriteWord(ByVal GlobalName As String, ByVal Wert As Integer, Optional ByVal Writemode As Integer = 0) Implements ScriptingInterfaces.Lannetec.IVDF.WriteWord, FB_Interfaces.Lannetec.IVDF.WriteWord
        End Sub

        ''' <summary>
        ''' Writes the low 16 bits of Wert unconditionally. For example, 70000 (0x11170) stores
        ''' 0x1170, which is 4464, and -1 stores -1.
        ''' </summary>
        Public Sub WriteWord(ByVal Gruppe As Integer, ByVal PVNR As Integer, ByVal Wert As Integer, Optional ByVal Writemode As Integer = 0) Implements ScriptingInterfaces.Lannetec.IVDF.WriteWord, FB_Interfaces.Lannetec.IVDF.WriteWord
            If glbScrXWriteFlag Then Writemode = 1
            Dim Bytes(2) As Byte
            Dim WertB As Int16
            Dim pv As PVADR

            Bytes = BitConverter.GetBytes(Wert)
            WertB = BitConverter.ToInt16(Bytes, 0)
            pv.PV = PVNR
            pv.GR = Gruppe
            pv.BitAnzahl = 16

            SchreibePV16(WertB, pv, -1)
        End Sub

        Public Function ReadWord(ByVal GlobalName As String) As Integer Implements ScriptingInterfaces.Lannetec.IVDF.ReadWord, FB_Interfaces.Lannetec.IVDF.ReadWord
        End Function

        ''' <summary>
        ''' Formats the stored word as hexadecimal and converts the "&amp;H"-prefixed string back to
        ''' an Integer through late-bound conversion under Option Strict Off. For example, 255
        ''' becomes "&amp;HFF" and then 255.
        ''' </summary>
        Public Function ReadWord(ByVal Gruppe As Integer, ByVal PVNR As Integer) As Integer Implements ScriptingInterfaces.Lannetec.IVDF.ReadWord, FB_Interfaces.Lannetec.IVDF.ReadWord
            Dim Rueckgabe As Integer
            Rueckgabe = "&H" & Hex(VDF(Gruppe, PVNR).Wert)
            Return Rueckgabe
        End Function
    End Class


End Class
