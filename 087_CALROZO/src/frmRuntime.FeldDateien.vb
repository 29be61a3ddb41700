' Builds screen field objects from fixed-layout binary records, then does related lookups for the
' current picture: pixel lists from m_pixelBuf, the per-picture FLOODFILL file, the list of input
' fields, and the background image path. FeldDateiZuordnen reads one record through Int16Lesen,
' Int32Lesen and StringLesen. Each reader advances the shared MemoryStream, so the order of reads
' must match the record layout byte for byte. It then merges values from ExtData and can shift
' addresses by the glb_BildOffset_* values. Finally it registers the field in htCtl and adds the
' data addresses the field needs to BildVDFListe.
Imports System.Drawing.Drawing2D
Imports System.IO
Imports System.Text
Imports Microsoft.WindowsCE.Forms

Partial Public Class frmRuntime
    Inherits System.Windows.Forms.Form

    'Aufbau einer VDF-Liste(wichitg für Datenzuordnung bei CALROZO_DRV)

    'Typ für die InputFeld-List

#Region "Handling Files"
    'Abrufdaten bei Öffnen der Datei feststellen
    '************************************************************
    '* Datum     : 06.01.05                                     *
    '* Function  : FeldZuordnen                                 *
    '* Parameter :                                              *
    '* Ergebnis  : Datenfeldnr.                                 *
    '************************************************************
    Private Function FeldDateiZuordnen(ByVal ms As MemoryStream, ByVal aFieldFontEx() As StructFieldFontEx, ByRef tExtData As ExtData, Optional ByVal Protokollfeld As Boolean = False) As [Global].CControl

        ' Feld is created before the Try, so a partly filled control is still returned at the end
        ' if a read throws.
        Dim Feld As [Global].CControl
        Feld = New [Global].CControl

        Try
            ' These are Integer rather than Byte so a shifted address can go past 0..255 and be
            ' corrected before it is narrowed back to Byte.
            Dim X As Integer
            Dim Y As Integer
            Dim X1 As Integer
            Dim Y1 As Integer
            Dim X2 As Integer
            Dim Y2 As Integer
            Dim X3 As Integer
            Dim Y3 As Integer

            'aFieldFontEx: Übersetzungen holen
            If (aFieldFontEx Is Nothing) Then
            Else
                ' A null or empty translation array leaves FieldFontEx as the new control created
                ' it.
                If aFieldFontEx.Length > 0 Then
                    ReDim Feld.FieldFontEx(Projekt.AnzahlSprachen - 1)
                    Feld.FieldFontEx = aFieldFontEx
                End If
            End If


            'xtData: Sachen aus object holen
            Feld.LayerNR = tExtData.LayerNR

            Feld.Effect = tExtData.Effect


            Feld.Rounded = tExtData.Rounded

            Feld.Status1 = tExtData.statusGr
            Feld.Status2 = tExtData.statusPV
            Feld.Status3 = tExtData.statusOffset
            Feld.Status4 = tExtData.statusBitanzahl

            ' The stream record starts here and totals 316 bytes. FeldNum 2, name 30, type 2, four
            ' positions 8, Adresse 5, Formel 30, Nachkomma 1, MinAdr 5, MaxAdr 5, four flag bytes
            ' 4, MinGrenz 5, MaxGrenz 5, FüNull 1, Offset 4, Aufruf 30, Hotkey 30, colours 64,
            ' fonts 60, text heights 3, TextPara 6, TextVote 16. Adding or moving one read shifts
            ' every later field.
            Feld.FeldNum = Int16Lesen(ms)
            Feld.FeldNam = StringLesen(ms, 30)
            Feld.Feldtyp = Int16Lesen(ms)
            Feld.Position1 = Int16Lesen(ms)
            Feld.Position2 = Int16Lesen(ms)
            Feld.Position3 = Int16Lesen(ms)
            Feld.Position4 = Int16Lesen(ms)
            Feld.Adresse1 = CType(ms.ReadByte(), Byte)
            Feld.Adresse2 = CType(ms.ReadByte(), Byte)
            Feld.Adresse3 = CType(ms.ReadByte(), Byte)
            Feld.Adresse4 = Int16Lesen(ms)
            Feld.Formel = StringLesen(ms, 30)
            Feld.Nachkomma = CType(ms.ReadByte(), Byte)
            Feld.MinAdr1 = CType(ms.ReadByte(), Byte)
            Feld.MinAdr2 = CType(ms.ReadByte(), Byte)
            Feld.MinAdr3 = CType(ms.ReadByte(), Byte)
            Feld.MinAdr4 = Int16Lesen(ms)
            Feld.MaxAdr1 = CType(ms.ReadByte(), Byte)
            Feld.MaxAdr2 = CType(ms.ReadByte(), Byte)
            Feld.MaxAdr3 = CType(ms.ReadByte(), Byte)
            Feld.MaxAdr4 = Int16Lesen(ms)
            Feld.EinFeld = CType(ms.ReadByte(), Byte)
            Feld.Passwort = CType(ms.ReadByte(), Byte)
            Feld.Winkel = CType(ms.ReadByte(), Byte)
            Feld.D3Darst = CType(ms.ReadByte(), Byte)
            Feld.MinGrenz1 = CType(ms.ReadByte(), Byte)
            Feld.MinGrenz2 = CType(ms.ReadByte(), Byte)
            Feld.MinGrenz3 = CType(ms.ReadByte(), Byte)
            Feld.MinGrenz4 = Int16Lesen(ms)
            Feld.MaxGrenz1 = CType(ms.ReadByte(), Byte)
            Feld.MaxGrenz2 = CType(ms.ReadByte(), Byte)
            Feld.MaxGrenz3 = CType(ms.ReadByte(), Byte)
            Feld.MaxGrenz4 = Int16Lesen(ms)
            Feld.FüNull = CType(ms.ReadByte(), Byte)
            Feld.Offset = Int32Lesen(ms)

            Feld.Aufruf = StringLesen(ms, 30)
            Feld.Hotkey = StringLesen(ms, 30)
            ' Sixteen 4-byte colour values, written one by one in index order 0 to 15.
            Feld.Farbwahl(0) = Int32Lesen(ms)
            Feld.Farbwahl(1) = Int32Lesen(ms)
            Feld.Farbwahl(2) = Int32Lesen(ms)
            Feld.Farbwahl(3) = Int32Lesen(ms)
            Feld.Farbwahl(4) = Int32Lesen(ms)
            Feld.Farbwahl(5) = Int32Lesen(ms)
            Feld.Farbwahl(6) = Int32Lesen(ms)
            Feld.Farbwahl(7) = Int32Lesen(ms)
            Feld.Farbwahl(8) = Int32Lesen(ms)
            Feld.Farbwahl(9) = Int32Lesen(ms)
            Feld.Farbwahl(10) = Int32Lesen(ms)
            Feld.Farbwahl(11) = Int32Lesen(ms)
            Feld.Farbwahl(12) = Int32Lesen(ms)
            Feld.Farbwahl(13) = Int32Lesen(ms)
            Feld.Farbwahl(14) = Int32Lesen(ms)
            Feld.Farbwahl(15) = Int32Lesen(ms)
            ' Three fixed 20-byte font name fields, each trimmed by StringLesen.
            Feld.Schrift(0) = StringLesen(ms, 20)
            Feld.Schrift(1) = StringLesen(ms, 20)
            Feld.Schrift(2) = StringLesen(ms, 20)
            Feld.TextHöhe(0) = CType(ms.ReadByte(), Byte)
            Feld.TextHöhe(1) = CType(ms.ReadByte(), Byte)
            Feld.TextHöhe(2) = CType(ms.ReadByte(), Byte)
            Feld.TextPara(0) = CType(ms.ReadByte(), Byte)
            Feld.TextPara(1) = CType(ms.ReadByte(), Byte)
            Feld.TextPara(2) = CType(ms.ReadByte(), Byte)
            Feld.TextPara(3) = CType(ms.ReadByte(), Byte)
            Feld.TextPara(4) = CType(ms.ReadByte(), Byte)
            Feld.TextPara(5) = CType(ms.ReadByte(), Byte)
            Feld.TextVote(0) = Int16Lesen(ms)
            Feld.TextVote(1) = Int16Lesen(ms)
            Feld.TextVote(2) = Int16Lesen(ms)
            Feld.TextVote(3) = Int16Lesen(ms)
            Feld.TextVote(4) = Int16Lesen(ms)
            Feld.TextVote(5) = Int16Lesen(ms)
            Feld.TextVote(6) = Int16Lesen(ms)
            Feld.TextVote(7) = Int16Lesen(ms)


            ' These values come from ExtData, not from the stream, so they can be assigned in any
            ' order after the reads.
            Feld.BildOffset_GR = tExtData.BildOffset_GR
            Feld.BildOffset_PV = tExtData.BildOffset_PV
            Feld.BildOffset_Array = tExtData.BildOffset_Array

            Feld.ContainerNR = tExtData.ContainerNR

            Dim iii As Integer = Feld.FeldNum
            iii = iii


            Feld.HauptArrayIndex = tExtData.HauptArrayIndex
            Feld.MinArrayIndex = tExtData.MinArrayIndex
            Feld.MaxArrayIndex = tExtData.MaxArrayIndex

            Feld.MinGWArrayIndex = tExtData.MinGWArrayIndex
            Feld.MaxGWArrayIndex = tExtData.MaxGWArrayIndex

            Feld.StatusArrayIndex = tExtData.StatusArrayIndex

            ' Bit 0 of Bildoffsetverwenden shifts Adresse1/Adresse2 by the global offsets. The
            ' pair is handled as a two-digit base-256 number, and PV carries into GR. Example: GR
            ' 3, PV 250, PV offset 10 gives Y 260, so Y 4 and X 4. PV 5 with offset -10 gives Y
            ' -5, so Y 251 and X 2.
            If IsBit16(tExtData.Bildoffsetverwenden, 0) Then
                X = Feld.Adresse1 + glb_BildOffset_GR
                Y = Feld.Adresse2 + glb_BildOffset_PV

                If Y >= 256 Then
                    Y -= 256
                    X += 1
                End If

                If Y < 0 Then
                    Y += 256
                    X -= 1
                End If

                ' Only one carry or borrow step is made, so anything still out of range is
                ' clamped. Y 600 becomes 344 and then 255; X below 0 becomes 0.
                If X < 0 Then X = 0
                If Y < 0 Then Y = 0
                If X >= 256 Then X = 255
                If Y >= 256 Then Y = 255

                Feld.Adresse1 = CType(X, Byte)
                Feld.Adresse2 = CType(Y, Byte)
            End If

            ' Bit 1 applies the same carry-and-clamp shift to MinAdr1/MinAdr2.
            If IsBit16(tExtData.Bildoffsetverwenden, 1) Then
                X1 = Feld.MinAdr1 + glb_BildOffset_GR
                Y1 = Feld.MinAdr2 + glb_BildOffset_PV

                If Y1 >= 256 Then
                    Y1 -= 256
                    X1 += 1
                End If

                If Y1 < 0 Then
                    Y1 += 256
                    X1 -= 1
                End If

                If X1 < 0 Then X1 = 0
                If Y1 < 0 Then Y1 = 0
                If X1 >= 256 Then X1 = 255
                If Y1 >= 256 Then Y1 = 255

                Feld.MinAdr1 = CType(X1, Byte)
                Feld.MinAdr2 = CType(Y1, Byte)

            End If

            ' Bit 2 applies the same carry-and-clamp shift to MaxAdr1/MaxAdr2.
            If IsBit16(tExtData.Bildoffsetverwenden, 2) Then
                X2 = Feld.MaxAdr1 + glb_BildOffset_GR
                Y2 = Feld.MaxAdr2 + glb_BildOffset_PV

                If Y2 >= 256 Then Y2 -= 256 : X2 += 1
                If Y2 < 0 Then Y2 += 256 : X2 -= 1

                If X2 < 0 Then X2 = 0
                If Y2 < 0 Then Y2 = 0
                If X2 >= 256 Then X2 = 255
                If Y2 >= 256 Then Y2 = 255

                Feld.MaxAdr1 = CType(X2, Byte)
                Feld.MaxAdr2 = CType(Y2, Byte)
            End If

            ' Bit 3 applies the same carry-and-clamp shift to MinGrenz1/MinGrenz2. This happens
            ' before the VDF registration below reads them.
            If IsBit16(tExtData.Bildoffsetverwenden, 3) Then
                X3 = Feld.MinGrenz1 + glb_BildOffset_GR
                Y3 = Feld.MinGrenz2 + glb_BildOffset_PV

                If Y3 >= 256 Then Y3 -= 256 : X3 += 1
                If Y3 < 0 Then Y3 += 256 : X3 -= 1

                If X3 < 0 Then X3 = 0
                If Y3 < 0 Then Y3 = 0
                If X3 >= 256 Then X3 = 255
                If Y3 >= 256 Then Y3 = 255

                Feld.MinGrenz1 = CType(X3, Byte)
                Feld.MinGrenz2 = CType(Y3, Byte)
            End If

            ' Bit 4 applies the same carry-and-clamp shift to MaxGrenz1/MaxGrenz2.
            If IsBit16(tExtData.Bildoffsetverwenden, 4) Then
                Dim X4 As Integer = Feld.MaxGrenz1 + glb_BildOffset_GR
                Dim Y4 As Integer = Feld.MaxGrenz2 + glb_BildOffset_PV

                If Y4 >= 256 Then Y4 -= 256 : X4 += 1
                If Y4 < 0 Then Y4 += 256 : X4 -= 1

                If X4 < 0 Then X4 = 0
                If Y4 < 0 Then Y4 = 0
                If X4 >= 256 Then X4 = 255
                If Y4 >= 256 Then Y4 = 255

                Feld.MaxGrenz1 = CType(X4, Byte)
                Feld.MaxGrenz2 = CType(Y4, Byte)
            End If

            ' Bit 5 shifts Status1/Status2, which were taken from ExtData above and not from the
            ' stream.
            If IsBit16(tExtData.Bildoffsetverwenden, 5) Then
                Dim X5 As Integer = Feld.Status1 + glb_BildOffset_GR
                Dim Y5 As Integer = Feld.Status2 + glb_BildOffset_PV

                If Y5 >= 256 Then Y5 -= 256 : X5 += 1
                If Y5 < 0 Then Y5 += 256 : X5 -= 1

                If X5 < 0 Then X5 = 0
                If Y5 < 0 Then Y5 = 0
                If X5 >= 256 Then X5 = 255
                If Y5 >= 256 Then Y5 = 255

                Feld.Status1 = CType(X5, Byte)
                Feld.Status2 = CType(Y5, Byte)
            End If

            ' Bits 14 down to 9 add glb_BildOffset_Array to the array index fields. There is no
            ' clamping here, so the sum may be negative or large.
            If IsBit16(tExtData.Bildoffsetverwenden, 14) Then
                Feld.BildOffset_Array = Feld.BildOffset_Array + glb_BildOffset_Array
            End If

            If IsBit16(tExtData.Bildoffsetverwenden, 13) Then
                Feld.MinArrayIndex = Feld.MinArrayIndex + glb_BildOffset_Array
            End If

            If IsBit16(tExtData.Bildoffsetverwenden, 12) Then
                Feld.MaxArrayIndex = Feld.MaxArrayIndex + glb_BildOffset_Array
            End If

            If IsBit16(tExtData.Bildoffsetverwenden, 11) Then
                Feld.MinGWArrayIndex = Feld.MinGWArrayIndex + glb_BildOffset_Array
            End If

            If IsBit16(tExtData.Bildoffsetverwenden, 10) Then
                Feld.MaxGWArrayIndex = Feld.MaxGWArrayIndex + glb_BildOffset_Array
            End If

            If IsBit16(tExtData.Bildoffsetverwenden, 9) Then
                Feld.StatusArrayIndex = Feld.StatusArrayIndex + glb_BildOffset_Array
            End If

            Feld.FieldGroupableBlocked = tExtData.FieldGroupableBlocked

            ' Protocol fields return here, before htCtl and BildVDFListe are touched. They are
            ' never registered as controls and add no data addresses.
            If Protokollfeld Then
                Return Feld
            End If

            'Steuerlementeliste eintragen
            htCtl.Add(htCtl.Count, Feld)

            'Vdf-Liste vorbereiten
            Select Case Feld.Feldtyp
                ' Types 1 and 19 register the MinGrenz group as a data address first, then the
                ' main Adresse group. An entry is added only when its bit count is positive and
                ' the list does not already contain it. When m_bBildImBild is set, only entries
                ' newly added here also go into m_VDFListenEinträge. Entries already in the list
                ' are not recorded there.
                Case 1
                    If Feld.MinGrenz4 <> 0 Then
                        Dim tVDFNecessaryBit As PVADR
                        tVDFNecessaryBit.GR = Feld.MinGrenz1
                        tVDFNecessaryBit.PV = Feld.MinGrenz2
                        tVDFNecessaryBit.Offset = Feld.MinGrenz3
                        tVDFNecessaryBit.BitAnzahl = Feld.MinGrenz4

                        ' The outer check lets any nonzero count through; this one also rejects
                        ' negative counts for types 1 and 19.
                        If tVDFNecessaryBit.BitAnzahl > 0 Then
                            If Not BildVDFListe.Contains(tVDFNecessaryBit) Then
                                BildVDFListe.Add(tVDFNecessaryBit)

                                If m_bBildImBild Then
                                    Me.m_VDFListenEinträge.Add(tVDFNecessaryBit)
                                End If
                            End If
                        End If
                    End If

                    If Feld.Adresse4 <> 0 Then
                        Dim tVDFNecessaryBit As PVADR
                        tVDFNecessaryBit.GR = Feld.Adresse1
                        tVDFNecessaryBit.PV = Feld.Adresse2
                        tVDFNecessaryBit.Offset = Feld.Adresse3
                        tVDFNecessaryBit.BitAnzahl = Feld.Adresse4

                        If tVDFNecessaryBit.BitAnzahl > 0 Then
                            If Not BildVDFListe.Contains(tVDFNecessaryBit) Then
                                BildVDFListe.Add(tVDFNecessaryBit)
                                If m_bBildImBild Then
                                    Me.m_VDFListenEinträge.Add(tVDFNecessaryBit)
                                End If
                            End If
                        End If
                    End If
                ' Type 19 follows exactly the same two-step registration as type 1.
                Case 19
                    If Feld.MinGrenz4 <> 0 Then
                        Dim tVDFNecessaryBit As PVADR
                        tVDFNecessaryBit.GR = Feld.MinGrenz1
                        tVDFNecessaryBit.PV = Feld.MinGrenz2
                        tVDFNecessaryBit.Offset = Feld.MinGrenz3
                        tVDFNecessaryBit.BitAnzahl = Feld.MinGrenz4

                        If tVDFNecessaryBit.BitAnzahl > 0 Then
                            If Not BildVDFListe.Contains(tVDFNecessaryBit) Then
                                BildVDFListe.Add(tVDFNecessaryBit)
                                If m_bBildImBild Then
                                    Me.m_VDFListenEinträge.Add(tVDFNecessaryBit)
                                End If
                            End If
                        End If
                    End If

                    If Feld.Adresse4 <> 0 Then
                        Dim tVDFNecessaryBit As PVADR
                        tVDFNecessaryBit.GR = Feld.Adresse1
                        tVDFNecessaryBit.PV = Feld.Adresse2
                        tVDFNecessaryBit.Offset = Feld.Adresse3
                        tVDFNecessaryBit.BitAnzahl = Feld.Adresse4

                        If tVDFNecessaryBit.BitAnzahl > 0 Then
                            If Not BildVDFListe.Contains(tVDFNecessaryBit) Then
                                BildVDFListe.Add(tVDFNecessaryBit)
                                If m_bBildImBild Then
                                    Me.m_VDFListenEinträge.Add(tVDFNecessaryBit)
                                End If
                            End If
                        End If
                    End If
                ' Every other field type registers only the main Adresse group. Here any nonzero
                ' Adresse4 is added, negative values included.
                Case Else
                    If Feld.Adresse4 <> 0 Then
                        Dim tVDFNecessaryBit As PVADR
                        tVDFNecessaryBit.GR = Feld.Adresse1
                        tVDFNecessaryBit.PV = Feld.Adresse2
                        tVDFNecessaryBit.Offset = Feld.Adresse3
                        tVDFNecessaryBit.BitAnzahl = Feld.Adresse4

                        If Not BildVDFListe.Contains(tVDFNecessaryBit) Then
                            BildVDFListe.Add(tVDFNecessaryBit)
                            If m_bBildImBild Then
                                Me.m_VDFListenEinträge.Add(tVDFNecessaryBit)
                            End If
                        End If
                    End If
            End Select

        Catch ex As Exception
            ' Any exception is shown in a message box and Feld is still returned. Depending on
            ' where the failure happened, it may be missing from htCtl or BildVDFListe.
            cScriptCALROZO.eMsgbox("Error FeldDateizuordnen " & vbNewLine & ex.StackTrace & vbNewLine & vbNewLine & ex.Message.ToString)
        End Try
        Return Feld
    End Function

    ''' <summary>
    ''' Reads two bytes at the current position and converts them in the platform byte order via
    ''' BitConverter. The result is sign-extended, so bytes FF FF return -1. If fewer than two bytes
    ''' remain, the missing bytes stay zero: a single remaining 05 yields 5.
    ''' </summary>
    Private Function Int16Lesen(ByVal ms As MemoryStream) As Integer
        Dim P As Integer
        Dim B(2) As Byte
        Dim X As Int16

        '2 Bytes lesen
        P = ms.Read(B, 0, 2)
        X = BitConverter.ToInt16(B, 0)
        Return CInt(X)
    End Function

    ''' <summary>
    ''' Like the overload above, but first seeks to an absolute offset from the start of the stream.
    ''' The stream is left at offset + 2, so later sequential reads continue from there.
    ''' </summary>
    Private Function Int16Lesen(ByVal ms As MemoryStream, ByVal offset As Integer) As Integer
        Dim P As Integer
        Dim B(2) As Byte
        Dim X As Int16

        '2 Bytes lesen
        ms.Seek(offset, SeekOrigin.Begin)
        P = ms.Read(B, 0, 2)
        X = BitConverter.ToInt16(B, 0)
        Return CInt(X)
    End Function

    ''' <summary>
    ''' Reads four bytes and converts them with BitConverter. A short read leaves the missing bytes
    ''' zero, as in Int16Lesen.
    ''' </summary>
    Private Function Int32Lesen(ByVal ms As MemoryStream) As Integer
        Dim P As Integer
        Dim B(4) As Byte
        Dim X As Int32

        '4 Bytes lesen
        P = ms.Read(B, 0, 4)
        X = BitConverter.ToInt32(B, 0)
        Return X
    End Function

    ''' <summary>
    ''' Reads a fixed-width text field of count bytes and decodes it with the system default ANSI
    ''' code page. The stream always advances by the full field width, whatever the text length.
    ''' </summary>
    Private Function StringLesen(ByVal ms As MemoryStream, ByVal count As Integer) As String
        Dim P As Integer
        Dim B(count) As Byte
        Dim s As String

        P = ms.Read(B, 0, count)
        s = System.Text.Encoding.Default.GetString(B, 0, count)
        ' This caps the result at count characters in case decoding produced more.
        If s.Length > count Then
            s = s.Remove(count, s.Length - count)
        End If
        ' Trailing whitespace padding is removed, so a 30-byte name holding "Motor" followed by
        ' spaces returns "Motor".
        s = s.TrimEnd()

        Return s
    End Function


#End Region

#Region "BildAufbau.bin"
    '**************************************
    'Pixeldaten für ausgewähltes Feld in BildAufbau.bin suchen und als point() zurückgeben
    'Dateiformat: 2 Bytes Anzahl Pixel, je Feld dann 2 Bytes Feldindex, 4 Bytes Anzahl Datenbytes, dann bis zu Datenbytes
    Public Function GetPixelData(Feldnr As Integer) As Point()
        ' Buflge is the read position in m_pixelBuf and starts after the 2-byte header. Each entry
        ' holds a 2-byte field number, a 4-byte data length, and then that many bytes. The data is
        ' pairs of Int16 X and Y, four bytes per point.
        Dim Buflge As Integer = 2
        Dim Anzahl As Int16, sFeld As Int16, iFeld As Int32

        ' A buffer too short for the header yields an empty array. Other misses return Nothing, so
        ' callers must handle both.
        If m_pixelBuf.Length < 2 Then Return New Point() {}

        Anzahl = BitConverter.ToInt16(m_pixelBuf, 0)
        Do While Buflge < m_pixelBuf.Length
            sFeld = BitConverter.ToInt16(m_pixelBuf, Buflge)
            ' On a match, Buflge moves to the length field. A zero length or data running past the
            ' buffer ends the search and returns Nothing.
            If sFeld = Feldnr Then
                'Anzahl Bytes ab offset Buflge +2
                Buflge += 2
                iFeld = BitConverter.ToInt32(m_pixelBuf, Buflge)
                If iFeld = 0 Or Buflge + 4 + iFeld > m_pixelBuf.Length Then Exit Do

                Buflge += 4
                ' One point per four data bytes. A length of 8 gives two points, read at Buflge
                ' and at Buflge + 4.
                Dim ret(CInt(iFeld / 4) - 1) As Point

                Dim pair As Point
                For i As Integer = Buflge To Buflge + iFeld - 2 Step 4
                    pair = New Point(BitConverter.ToInt16(m_pixelBuf, i), BitConverter.ToInt16(m_pixelBuf, i + 2))
                    ret(CInt((i - Buflge) / 4)) = pair
                Next

                Return ret
            Else
                ' On a non-matching entry, the search skips the 2-byte field number, the 4-byte
                ' length and the data. It stops if the length is zero or reaches the end of the
                ' buffer.
                Buflge += 2
                iFeld = BitConverter.ToInt32(m_pixelBuf, Buflge)
                If iFeld = 0 Or Buflge + iFeld >= m_pixelBuf.Length Then Exit Do
                Buflge += 4 + (iFeld)

            End If
        Loop

        Return Nothing
    End Function

#End Region

#Region "Bildaufbau.frm berechnen"
    'Bildaufbauborder für Bild lesen, als byte() zurück geben
    'Dateiformat FLOODFILL_xxx.bin: 
    '2 Bytes Bildnr, 2 Bytes Nummer Floodfills
    '2 Bytes Farbe ... Häufigkeitsreihenfolge, letze Farbe erster Aufbauschritt, erste Farbe letzer Aufbauschritt
    '4 Byte Anzahl Bytes folgend, 2 x 3 Bytes Offset in X und Restpixelanzahl hintereinander, N x 3 Bytes Offset in X und Restpixelanzahl hintereinander
    Public Function ReadFloodFill() As Byte()
        ' The file name comes from the project folder and the current picture index padded to
        ' three digits. Index 7 gives FLOODFILL_007.bin. A missing file returns an empty array.
        ' There is no Catch, so read errors reach the caller, but the Finally still closes the
        ' stream.
        Dim ret() As Byte = New Byte() {}
        Dim f As FileStream = Nothing
        Try
            If File.Exists(m_ProjectFolder & "FLOODFILL_" & m_iBildIndex.ToString("D3") & ".bin") Then
                f = File.OpenRead(m_ProjectFolder & "FLOODFILL_" & m_iBildIndex.ToString("D3") & ".bin")
                ' The array is sized to the whole file, and the entire content is returned
                ' unparsed.
                ReDim ret(CInt(f.Length) - 1)
                f.Read(ret, 0, CInt(f.Length))
            End If
        Finally
            If f IsNot Nothing Then f.Close()
        End Try
        Return ret
    End Function

#Region "BildErstellen"
    Public Sub BildErstellen_ende(ByVal Bildindex As Integer)
    End Sub


#End Region


#End Region


#Region "EingabeFeldListe"
    '**********************************************************************
    '* Funktion: EingabeFeldListeAnlegen                                                             *
    '* Datum   : 08.09.07                                                  *
    '**********************************************************
    Public Sub EingabeFeldListeAnlegen()
        ' Rebuilds Eingabefeldliste, keyed by field number, from the form's controls. A control is
        ' listed only if it is a CSteuerelement and an input field. It must be neither Disabled,
        ' DisabledAndInactive nor Invisible, and it must be Visible unless it is a CTabelle. The
        ' lock keeps other users of the list from seeing it half rebuilt.
        Try
            Dim bFirstEingabeField As Boolean = False
            Dim sw1, sw2 As Integer
            sw1 = Environment.TickCount
            sw2 = Environment.TickCount
            ' -2 means the current input field was not found among the listed controls. Later this
            ' maps AktuellesEingabeFeld to -1.
            Dim FirstEingabeFieldNum As Integer = -2


            Dim ctr As CSteuerelement
            Dim obj As System.Windows.Forms.Control
            Dim i As Integer

            Dim bVisible As Boolean
            SyncLock Eingabefeldliste
                Eingabefeldliste.Clear()

                For Each obj In Me.Controls
                    If TypeOf obj Is CSteuerelement Then
                        ctr = CType(obj, CSteuerelement)

                        ' The counter i is shared across all CSteuerelement controls. Index is
                        ' therefore the position among all such controls in Controls order, not
                        ' among input fields only.
                        bFirstEingabeField = False

                        If ctr.Eingabefeld Then
                            If Not ctr.Status.Disabled Then
                                If Not ctr.Status.DisabledAndInactive Then
                                    If Not ctr.Status.Invisible Then
                                        bVisible = False
                                        If TypeOf obj Is CTabelle Then
                                            bVisible = True
                                        Else
                                            If ctr.Visible Then bVisible = True
                                        End If

                                        If bVisible Then
                                            m_FeldEingabe.NR = ctr.Feldnummer
                                            m_FeldEingabe.X = ctr.Left
                                            ' Y is stored relative to m_statusLeisteOffset, not in
                                            ' raw form coordinates.
                                            m_FeldEingabe.Y = ctr.Top - m_statusLeisteOffset
                                            m_FeldEingabe.W = ctr.Width
                                            m_FeldEingabe.H = ctr.Height
                                            m_FeldEingabe.Index = i


                                            Try
                                                ' For a duplicate field number, the first control
                                                ' keeps the entry and later ones are only logged.
                                                If Eingabefeldliste.ContainsKey(ctr.Feldnummer) Then
                                                    DebugMeldung("Duplicate Fieldnumber for input-field list :" & ctr.Feldnummer.ToString & " " & ctr.Feldname, 0)
                                                Else
                                                    Eingabefeldliste.Add(ctr.Feldnummer, m_FeldEingabe)
                                                End If
                                            Catch ex As Exception
                                                Dim msg As String = ex.ToString
                                                msg = msg
                                            End Try
                                            ' The current index survives only if it belongs to a
                                            ' listed control. If AktuellesEingabeFeld is 3 and
                                            ' control 3 is disabled, it becomes -1.
                                            If AktuellesEingabeFeld = i Then
                                                FirstEingabeFieldNum = i
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                        ' This increment sits outside all the filters, so skipped controls still
                        ' use up an index and stored indices stay aligned with control order.
                        i += 1 'wird benötigt für den Index
                    End If
                Next
            End SyncLock
            sw2 = Environment.TickCount
            If FirstEingabeFieldNum > -2 Then
                AktuellesEingabeFeld = FirstEingabeFieldNum
            Else 'Es sind nur PV auf diesem Bild
                AktuellesEingabeFeld = -1
            End If
        Catch ex As Exception
            ' On an exception the message is shown and AktuellesEingabeFeld is left unchanged,
            ' because the update above is skipped.
            cScriptCALROZO.eMsgbox("EingabeFeldListeAnlegen()" & vbNewLine & ex.ToString)
        End Try
    End Sub

#End Region

#Region "dynamisches Restladen"
    ''' <summary>
    ''' A non-empty m_strLetzterHGBildPfad is reused. Otherwise the default BILD_nnn.png for the
    ''' current picture index is used, for example BILD_012.png for index 12. Loading itself is
    ''' delegated to the String overload.
    ''' </summary>
    Public Sub SetzeHintergrundbild(lowQuality As Boolean)
        Dim Pfad As String = m_ProjectFolder & "BILD_" & m_iBildIndex.ToString("D3") & ".png"
        If m_strLetzterHGBildPfad.Length < 1 Then
            Me.SetzeHintergrundbild(Pfad)
        Else
            Me.SetzeHintergrundbild(m_strLetzterHGBildPfad)
        End If
    End Sub
#End Region


End Class
