' The nested CVDF class gives scripts access to the shared ModGlobal.VDF table of variables, which
' is indexed by group and PV number. Writes to mode, coupling, interval and global name take a
' lock on that table. A change of mode or coupling then asks ModGlobal to update or clear the jobs
' tied to the variable. The class also converts between integers, BCD, binary strings, pairs of
' 16-bit words and a packed three-digit decimal format. SiTtoReal and RealToSiT build on IntToBin,
' BCDDezToBin and BintoInt. Most members swallow exceptions, so an index out of range or a value
' that does not fit a byte ends the call without any effect beyond the writes already made.
Partial Public Class SCRIPTHost

    Partial Public Class CVDF
        Implements ScriptingInterfaces.Lannetec.IVDF, FB_Interfaces.Lannetec.IVDF

        Public Sub WriteModus(ByVal vaGruppe As Integer, ByVal vaPVNR As Integer, ByVal vaModus As Integer) Implements ScriptingInterfaces.Lannetec.IVDF.WriteModus, FB_Interfaces.Lannetec.IVDF.WriteModus
            Dim altModus As Integer
            Dim i As Integer
            Try
                ' A mode of -1 is a command, not a stored value: it resets the variable's
                ' refreshed state and leaves Modus untouched.
                If vaModus = -1 Then
                    ModGlobal.VDF_Aufgefrischt_Reset(vaGruppe, vaPVNR)
                    Exit Sub
                End If
                ' The old mode is read before anything is written, so the transition check further
                ' down still sees the previous value.
                altModus = ModGlobal.VDF(vaGruppe, vaPVNR).Modus
                SyncLock ModGlobal.VDF
                    If ModGlobal.VDF(vaGruppe, vaPVNR).Anzahl > 0 Then
                        ' When Anzahl is above zero, the entry spans Anzahl+1 consecutive PV slots
                        ' and every one gets the new value; for example, Anzahl 2 at PV 10 writes
                        ' PVs 10, 11 and 12. CByte throws for values outside 0–255, and the Catch
                        ' then ends the method with nothing written.
                        For i = 1 To ModGlobal.VDF(vaGruppe, vaPVNR).Anzahl + 1
                            ModGlobal.VDF(vaGruppe, vaPVNR + i - 1).Modus = CByte(vaModus)
                        Next
                    Else
                        ModGlobal.VDF(vaGruppe, vaPVNR).Modus = CByte(vaModus)
                    End If
                End SyncLock
                ' Jobs are updated only when the mode leaves 4 for 0, 1, 2 or 5; every other
                ' transition changes the table alone.
                Select Case altModus
                    Case 4
                        Select Case vaModus
                            Case 0, 1, 2, 5
                                ModGlobal.UpdateAuftrag(vaGruppe, vaPVNR)
                        End Select
                End Select
            Catch
            End Try
        End Sub

        Public Sub WriteVKKNR(ByVal vaGruppe As Integer, ByVal vaPVNR As Integer, ByVal vaVKKNR As Integer) Implements ScriptingInterfaces.Lannetec.IVDF.WriteVkkNR, FB_Interfaces.Lannetec.IVDF.WriteVkkNR
            Dim alteKopplung As Integer
            Dim i As Integer
            Try
                alteKopplung = ModGlobal.VDF(vaGruppe, vaPVNR).Kopplung
                ' Writing the current coupling again returns early, so jobs are neither cleared
                ' nor rebuilt.
                If vaVKKNR = alteKopplung Then
                    Exit Sub
                End If
                ' Any job under the old coupling is cleared before the new channel number is
                ' stored.
                If alteKopplung > 0 Then ModGlobal.ClearAuftrag(vaGruppe, vaPVNR)
                SyncLock ModGlobal.VDF
                    If ModGlobal.VDF(vaGruppe, vaPVNR).Anzahl > 0 Then
                        For i = 1 To ModGlobal.VDF(vaGruppe, vaPVNR).Anzahl + 1
                            ModGlobal.VDF(vaGruppe, vaPVNR + i - 1).Kopplung = CByte(vaVKKNR)
                        Next
                    Else
                        ModGlobal.VDF(vaGruppe, vaPVNR).Kopplung = CByte(vaVKKNR)
                    End If
                End SyncLock
                ' The mode is read from the first slot of the span. A nonzero coupling rebuilds
                ' the job only for modes 0, 1, 2 and 5, while coupling 0 clears it.
                If vaVKKNR > 0 Then
                    Select Case ModGlobal.VDF(vaGruppe, vaPVNR).Modus
                        Case 0, 1, 2, 5
                            ModGlobal.UpdateAuftrag(vaGruppe, vaPVNR)
                    End Select
                Else
                    ModGlobal.ClearAuftrag(vaGruppe, vaPVNR)
                End If
            Catch
            End Try
        End Sub

        Public Sub WriteInterv(ByVal vaGruppe As Integer, ByVal vaPVNR As Integer, ByVal vaInterv As Integer) Implements ScriptingInterfaces.Lannetec.IVDF.WriteInterv, FB_Interfaces.Lannetec.IVDF.WriteInterv
            Try
                Dim i As Integer
                ' Uses the same span rule as WriteModus, but no job is touched afterwards.
                SyncLock ModGlobal.VDF
                    If ModGlobal.VDF(vaGruppe, vaPVNR).Anzahl > 0 Then
                        For i = 1 To ModGlobal.VDF(vaGruppe, vaPVNR).Anzahl + 1
                            ModGlobal.VDF(vaGruppe, vaPVNR + i - 1).Intervall = CByte(vaInterv)
                        Next
                    Else
                        ModGlobal.VDF(vaGruppe, vaPVNR).Intervall = CByte(vaInterv)
                    End If
                End SyncLock
            Catch
            End Try
        End Sub

        Public Sub WriteGlobName(ByVal vaGruppe As Integer, ByVal vaPVNR As Integer, ByVal vaGlName As String, Optional ByVal Writemode As Integer = 0) Implements ScriptingInterfaces.Lannetec.IVDF.WriteGlobName, FB_Interfaces.Lannetec.IVDF.WriteGlobName
            Dim kanal As Integer
            Dim kanalTyp As Short
            Dim auftrag As ModGlobal.kAuftraege_Struct
            Dim i As Integer
            Try
                If ModGlobal.glbScrXWriteFlag Then Writemode = 1
                SyncLock ModGlobal.VDF
                    ' Only the addressed slot gets the name, even when the entry spans several
                    ' PVs.
                    ModGlobal.VDF(vaGruppe, vaPVNR).GlobalName = vaGlName
                End SyncLock
                kanal = ModGlobal.VDF(vaGruppe, vaPVNR).Kopplung
                If kanal > 0 Then
                    ' Kopplung is stored one-based, with 0 meaning no channel, so it is shifted
                    ' down to index Projekt.Kanal and kAuftraege; Kopplung 3 uses index 2.
                    kanal -= 1
                    kanalTyp = ModGlobal.Projekt.Kanal(kanal, 0)
                    If kanalTyp <> 0 Then
                        Select Case kanalTyp
                            ' Column 0 of Projekt.Kanal holds the channel type. Only type 15, with
                            ' the variable in mode 2 or 5, resets the job's flags.
                            Case 15
                                Select Case ModGlobal.VDF(vaGruppe, vaPVNR).Modus
                                    Case 2, 5
                                        If ModGlobal.kAuftraege(kanal).Count <> 0 Then
                                            SyncLock ModGlobal.kAuftraege(kanal)
                                                ' The first job matching this group and PV is found,
                                                ' its EreignisFlag and Wurdeaufgerufen are cleared,
                                                ' and it is written back into slot i so the list
                                                ' entry carries the change.
                                                For i = 0 To ModGlobal.kAuftraege(kanal).Count - 1
                                                    auftrag = CType(ModGlobal.kAuftraege(kanal)(i), ModGlobal.kAuftraege_Struct)
                                                    If auftrag.GR = vaGruppe And auftrag.PV = vaPVNR Then
                                                        auftrag.EreignisFlag = False
                                                        auftrag.Wurdeaufgerufen = False
                                                        ModGlobal.kAuftraege(kanal)(i) = auftrag
                                                        Exit For
                                                    End If
                                                Next
                                            End SyncLock
                                        End If
                                End Select
                        End Select
                    End If
                End If
            Catch
            End Try
        End Sub

        Public Function ReadGlobName(ByVal vaGruppe As Integer, ByVal vaPVNR As Integer) As String Implements ScriptingInterfaces.Lannetec.IVDF.ReadGlobName, FB_Interfaces.Lannetec.IVDF.ReadGlobName
            Try
                ' A name of Nothing or an index that throws both yield an empty string, so callers
                ' never receive Nothing.
                If ModGlobal.VDF(vaGruppe, vaPVNR).GlobalName IsNot Nothing Then
                    Return ModGlobal.VDF(vaGruppe, vaPVNR).GlobalName
                End If
                Return ""
            Catch
                Return ""
            End Try
        End Function

        Public Sub ReLoad(Optional ByVal vaGruppe As Integer = -1, Optional ByVal vaPVNR As Integer = -1) Implements ScriptingInterfaces.Lannetec.IVDF.ReLoad, FB_Interfaces.Lannetec.IVDF.ReLoad
            ModGlobal.UpdateVDF_Setup(vaGruppe, vaPVNR)
            ' The old picture index is copied before it is reset to -1; reversing these two lines
            ' would copy -1.
            ModGlobal.glbMenüBildWechsel = ModGlobal.glbBildIndexAlt
            ModGlobal.glbBildIndexAlt = -1
        End Sub

        Public Sub WriteBitName(ByVal GR As Integer, ByVal PV As Integer, ByVal offset As Integer, ByVal Value As String) Implements ScriptingInterfaces.Lannetec.IVDF.WriteBitName, FB_Interfaces.Lannetec.IVDF.WriteBitName
        End Sub

        Public Function ReadBitName(ByVal gr As Integer, ByVal pv As Integer, ByVal offset As Integer) As String Implements ScriptingInterfaces.Lannetec.IVDF.ReadBitName, FB_Interfaces.Lannetec.IVDF.ReadBitName
            Return ""
        End Function

        ''' <summary>
        ''' The low 16 bits are read as a string, most significant bit first. Characters 3–4 are the
        ''' exponent and the next three nibbles are digits, and the top two bits are ignored. For
        ''' example, &amp;H2123 gives exponent 2 and digits 1, 2, 3, which is 123 × 1 = 123.
        ''' Exponent 0 on the same digits gives 1.23.
        ''' </summary>
        Public Function SiTtoReal(ByVal iZahl As Integer) As Single
            Dim exponent, ziffer1, ziffer2, ziffer3 As Integer
            Dim wert As Single
            Dim bits As String = IntToBin(iZahl)
            exponent = BintoInt(Mid(bits, 3, 2))
            ziffer1 = BintoInt(Mid(bits, 5, 4))
            ziffer2 = BintoInt(Mid(bits, 9, 4))
            ziffer3 = BintoInt(Mid(bits, 13, 4))
            bits = Trim(Str(ziffer1)) & Trim(Str(ziffer2)) & Trim(Str(ziffer3))
            wert = CSng(Val(bits))
            If exponent = 3 Then wert *= 10
            If exponent = 2 Then wert *= 1
            If exponent = 1 Then wert = CSng(wert * 0.1)
            If exponent = 0 Then wert = CSng(wert * 0.01)
            Return wert
        End Function

        ''' <summary>
        ''' This is the encoder matching SiTtoReal. The sign is dropped, values above 9999.9999 are
        ''' clamped to 9999, and On Error Resume Next continues past any failing step. For example,
        ''' 12.3 gets exponent 1 and digits "123", giving &amp;H1123, which decodes back as 123 ×
        ''' 0.1.
        ''' </summary>
        Public Function RealToSiT(ByVal iZahl As Single) As Integer
            On Error Resume Next
            Dim i, exponent As Integer
            Dim zahlText As String = ""
            Dim ziffern As String = ""
            If iZahl < 0 Then
                iZahl *= -1
            End If
            If iZahl > 9999.9999 Then
                iZahl = 9999
            End If
            zahlText = iZahl.ToString()
            For i = 1 To Len(zahlText)
                ' Converts a comma decimal separator, produced under some cultures, to a dot so
                ' the dot-stripping below still finds it.
                If Mid(zahlText, i, 1) = "," Then
                    Mid(zahlText, i, 1) = "."
                End If
            Next
            ' From 100 up, the first three characters are the leading integer digits and any
            ' further digits are lost. For example, 1234.5 keeps "123" with exponent 3 and decodes
            ' as 1230.
            If iZahl > 999.99999 Then
                exponent = 3
                zahlText = Left(zahlText, 3)
            ElseIf iZahl > 99.9999999 Then
                exponent = 2
                zahlText = Left(zahlText, 3)
            Else
                If iZahl > 9.9999999 Then
                    exponent = 1
                Else
                    exponent = 0
                End If
                ' Below 100 the dot is removed so fractional digits fill the three places. Short
                ' results are padded on decode because Val("") is 0: 5 becomes digits 5, 0, 0,
                ' which decodes as 500 × 0.01 = 5.
                For i = 1 To Len(zahlText)
                    If Mid(zahlText, i, 1) <> "." Then
                        ziffern &= Mid(zahlText, i, 1)
                    End If
                Next
                zahlText = ziffern
                zahlText = Left(zahlText, 3)
            End If
            ' Assembles 16 bits: the exponent nibble, whose top two bits stay zero for 0–3,
            ' followed by three digit nibbles.
            zahlText = BCDDezToBin(exponent) & BCDDezToBin(CInt(Val(Mid(zahlText, 1, 1)))) & BCDDezToBin(CInt(Val(Mid(zahlText, 2, 1)))) & BCDDezToBin(CInt(Val(Mid(zahlText, 3, 1))))
            Return BintoInt(zahlText)
        End Function

        Public Function Get_OPC_QUALITY(ByVal GR As Integer, ByVal PV As Integer) As Integer Implements ScriptingInterfaces.Lannetec.IVDF.Get_OPC_QUALITY, FB_Interfaces.Lannetec.IVDF.Get_OPC_QUALITY
            Dim result As Integer
            Return result
        End Function

        Public Function Get_OPC_TimeStamp(ByVal GR As Integer, ByVal PV As Integer) As Long Implements ScriptingInterfaces.Lannetec.IVDF.Get_OPC_TimeStamp, FB_Interfaces.Lannetec.IVDF.Get_OPC_TimeStamp
            Dim result As Long
            Return result
        End Function

        ''' <summary>
        ''' Zeit der letzten Änderung der Variablen (LastChangeDate, gesetzt beim Lesen vom Kanal
        ''' und beim Schreiben von Arrays) in Ticks.
        ''' </summary>
        Public Function GetLastChangeDate(ByVal GR As Integer, ByVal PV As Integer) As Long Implements ScriptingInterfaces.Lannetec.IVDF.GetLastChangeDate, FB_Interfaces.Lannetec.IVDF.GetLastChangeDate
            ' Ticks are 100-nanosecond intervals since 1 January of year 1, so SetLastChangeDate
            ' accepts this value back unchanged. There is no Try here, so a bad index throws to
            ' the caller.
            Return VDF(GR, PV).LastChangeDate.Ticks
        End Function

        Public Sub SetLastChangeDate(ByVal GR As Integer, ByVal PV As Integer, ByVal Value As Long) Implements ScriptingInterfaces.Lannetec.IVDF.SetLastChangeDate, FB_Interfaces.Lannetec.IVDF.SetLastChangeDate
            VDF(GR, PV).LastChangeDate = New Date(Value)
        End Sub

        Public Function GetLastChangeDateString(ByVal GR As Integer, ByVal PV As Integer) As String Implements ScriptingInterfaces.Lannetec.IVDF.GetLastChangeDateString, FB_Interfaces.Lannetec.IVDF.GetLastChangeDateString
            ' The text form uses the current culture, as does CDate in SetLastChangeDateString,
            ' which throws for text it cannot parse.
            Return VDF(GR, PV).LastChangeDate.ToString
        End Function

        Public Sub SetLastChangeDateString(ByVal GR As Integer, ByVal PV As Integer, ByVal Value As String) Implements ScriptingInterfaces.Lannetec.IVDF.SetLastChangeDateString, FB_Interfaces.Lannetec.IVDF.SetLastChangeDateString
            VDF(GR, PV).LastChangeDate = CDate(Value)
        End Sub

        ''' <summary>
        ''' Gruppe und PV der Variablen mit diesem Globalnamen (VDF_Globalnamen.txt), ohne Beachtung
        ''' der Groß-/Kleinschreibung; False, wenn keine so heißt.
        ''' </summary>
        Private Function GlobalnameSuchen(ByVal GlobalName As String, ByRef Gruppe As Integer, ByRef PVNR As Integer) As Boolean
            ' Scans groups, then PVs, and returns the first match. Because Gruppe and PVNR are the
            ' loop variables and passed ByRef, a match leaves them pointing at it. Trim turns a
            ' Nothing name into "", and a blank search name never matches.
            For Gruppe = 0 To MaxGR - 1
                For PVNR = 0 To MaxPV - 1
                    If String.Compare(Trim(VDF(Gruppe, PVNR).GlobalName), Trim(GlobalName), True) = 0 AndAlso Trim(GlobalName) <> "" Then Return True
                Next
            Next
            Return False
        End Function

        Public Function Int2Dint(ByVal iZahl1 As Integer, ByVal iZahl2 As Integer) As Integer Implements ScriptingInterfaces.Lannetec.IVDF.Int2Dint, FB_Interfaces.Lannetec.IVDF.Int2Dint
            Dim result As Integer
            ' CShort throws OverflowException outside −32768 to 32767, and nothing here catches
            ' it, so a word of 40000 raises instead of wrapping.
            Return [Global].Int16ToInt32(result, CShort(iZahl1), CShort(iZahl2))
        End Function

        Public Sub Dint2Int(ByRef iZahl0 As Integer, ByRef iZahl1 As Integer, ByRef iZahl2 As Integer) Implements ScriptingInterfaces.Lannetec.IVDF.Dint2Int, FB_Interfaces.Lannetec.IVDF.Dint2Int
            [Global].Int32ToInt16(iZahl0, iZahl1, iZahl2)
        End Sub

        Public Function GetDintLow(ByVal iZahl1 As Integer) As Integer Implements ScriptingInterfaces.Lannetec.IVDF.GetDintLow, FB_Interfaces.Lannetec.IVDF.GetDintLow
            Dim low, high As Integer
            ' The Int32 is split into two 16-bit parts by [Global].Int32ToInt16, and only the part
            ' this method is named for is returned; GetDintHigh does the same for the other part.
            [Global].Int32ToInt16(iZahl1, low, high)
            Return low
        End Function

        Public Function GetDintHigh(ByVal iZahl1 As Integer) As Integer Implements ScriptingInterfaces.Lannetec.IVDF.GetDintHigh, FB_Interfaces.Lannetec.IVDF.GetDintHigh
            Dim low, high As Integer
            [Global].Int32ToInt16(iZahl1, low, high)
            Return high
        End Function

        Public Function Int2Real(ByVal iZahl1 As Integer, ByVal iZahl2 As Integer) As Single Implements ScriptingInterfaces.Lannetec.IVDF.Int2Real, FB_Interfaces.Lannetec.IVDF.Int2Real
            ' The word pair is narrowed with CShort exactly as in Int2Dint, with the same overflow
            ' behaviour.
            Return [Global].Int16ToSingle(CShort(iZahl1), CShort(iZahl2))
        End Function

        Public Sub Real2Int(ByRef iZahl0 As Single, ByRef iZahl1 As Integer, ByRef iZahl2 As Integer) Implements ScriptingInterfaces.Lannetec.IVDF.Real2Int, FB_Interfaces.Lannetec.IVDF.Real2Int
            [Global].SingleToInt16(iZahl0, iZahl1, iZahl2)
        End Sub

        Public Function GetRealLow(ByVal iZahl1 As Single) As Integer Implements ScriptingInterfaces.Lannetec.IVDF.GetRealLow, FB_Interfaces.Lannetec.IVDF.GetRealLow
            Dim low, high As Integer
            [Global].SingleToInt16(iZahl1, low, high)
            Return low
        End Function

        Public Function GetRealHigh(ByVal iZahl1 As Single) As Integer Implements ScriptingInterfaces.Lannetec.IVDF.GetRealHigh, FB_Interfaces.Lannetec.IVDF.GetRealHigh
            Dim low, high As Integer
            [Global].SingleToInt16(iZahl1, low, high)
            Return high
        End Function

        Public Function Hex2Int(ByVal sZahl As String) As Integer Implements ScriptingInterfaces.Lannetec.IVDF.Hex2Int, FB_Interfaces.Lannetec.IVDF.Hex2Int
            ' For a String, comparing with Nothing is also true for "", so the length test below
            ' it is never reached with an empty string.
            If sZahl = Nothing Then
                Return 0
            ElseIf sZahl.Length = 0 Then
                Return 0
            Else
                ' Val stops at the first character that is not a hex digit, so "1A" gives 26 and
                ' "1G" gives 1.
                Return Convert.ToInt32(Val("&H" & sZahl))
            End If
        End Function

        ''' <summary>
        ''' Reads the hex digits of the value as decimal digits: &amp;H1234 (4660) gives "1234",
        ''' which becomes 1234. A nibble above 9 ends the parse there, so &amp;H1A gives 1.
        ''' </summary>
        Public Function BCD2INT(ByVal iZahl As Integer) As Integer Implements ScriptingInterfaces.Lannetec.IVDF.BCD2INT, FB_Interfaces.Lannetec.IVDF.BCD2INT
            Dim hexText As String = Hex(iZahl)
            Return Convert.ToInt32(Val(hexText))
        End Function

        Public Function Int2BCD(ByVal iZahl As Integer) As Integer Implements ScriptingInterfaces.Lannetec.IVDF.Int2BCD, FB_Interfaces.Lannetec.IVDF.Int2BCD
            Dim dezText As String = iZahl.ToString()
            ' This is the inverse of BCD2INT: the decimal digits are reread as hex, so 1234
            ' becomes &H1234, which is 4660.
            Return Convert.ToInt32(Val("&H" & dezText))
        End Function

        Public Function BCDDezToBin(ByVal iZahl As Integer) As String
            On Error Resume Next
            Dim i As Integer
            Dim bits As String = ""
            ' Only bits 3 down to 0 are emitted, most significant first, so 5 gives "0101" and
            ' higher bits are ignored.
            For i = 3 To 0 Step -1
                If CInt(iZahl And CLng(2 ^ i)) > 0 Then
                    bits &= "1"
                Else
                    bits &= "0"
                End If
            Next
            Return bits
        End Function

        Public Function IntToBin(ByVal iZahl As Integer) As String
            Dim i As Integer
            Dim bits As String = ""
            ' Emits bits 15 down to 0, so 5 gives "0000000000000101" and bits above 15 are
            ' dropped.
            For i = 15 To 0 Step -1
                If CInt(iZahl And CLng(2 ^ i)) > 0 Then
                    bits &= "1"
                Else
                    bits &= "0"
                End If
            Next
            Return bits
        End Function

        Public Function BintoInt(ByVal sInstring As String) As Integer
            Dim i As Integer
            Dim summe As Long
            Dim hexText As String = ""
            ' Only the first 16 characters count. The rightmost character is bit 0, and any
            ' character other than "1" counts as 0.
            If Len(sInstring) > 16 Then sInstring = Left(sInstring, 16)
            For i = Len(sInstring) To 1 Step -1
                If Mid(sInstring, i, 1) = "1" Then summe += CLng(2 ^ (Len(sInstring) - i))
            Next
            hexText = Hex(summe)
            hexText = Right("0000" & hexText, 4)
            Return CInt(Val("&H" & hexText))
        End Function

        Public Function Refresh(ByVal Gr As Integer, Optional ByVal PV As Integer = -1) As Boolean Implements ScriptingInterfaces.Lannetec.IVDF.Refresh, FB_Interfaces.Lannetec.IVDF.Refresh
            Dim result As Boolean
            Try
                ' If VDF_Auffrischen throws, result keeps its default of False, so the caller
                ' cannot tell a failure from an unrefreshed variable.
                result = ModGlobal.VDF_Auffrischen(Gr, PV)
            Catch ex As Exception
            End Try
            Return result
        End Function

        Public Delegate Sub DG_TYPE_Vdf_WriteInt(ByVal Gruppe As Integer, ByVal PVNR As Integer, ByVal Wert As Integer)

    End Class

End Class
