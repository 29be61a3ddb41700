' Fills module-wide state from the program's text and binary files: field texts go into FTextHash,
' group names into glbGroupNames, global names into the VDF array, locale strings into sLocale and
' raw font lines into glbFieldFontList, while two binary readers return per-language font records
' and project header strings. Every StreamReader-based text loader first calls IsUniCode to choose
' between UTF-16 and the system default encoding, then splits each line at colons or an equals
' sign. Most loaders end at the first truly empty line, because ReadLine's empty result (or
' Nothing at end of file) ends the loop, but the two global-name readers run to end of stream.
' UpdateGlobalNametext is the incremental twin of LoadGlobalNametext and calls UpdateAuftrag for
' coupled entries whose name changed.
Option Strict Off
Option Explicit On

Imports System.IO
Imports System.Text

Partial Public Module ModGlobal


    ''' <summary>
    ''' Reads with File.OpenText's default decoding and, unlike LoadFieldtext, does not clear
    ''' FTextHash first, so entries accumulate across calls; a missing file yields the default
    ''' return value 0.
    ''' </summary>
    Function LoadFieldtextOld(ByVal Filename As String) As Long
        Dim tr As System.IO.TextReader

        If File.Exists(Filename) Then
            tr = File.OpenText(Filename)
            Dim s As String = " "
            Dim Index As Integer
            Dim Wert As String
            Dim Name As String
            Dim i As Integer
            Try
            ' The loop ends at the first empty line or at end of file, since VB compares Nothing
            ' equal to ""; whitespace-only lines do not end it and are skipped by the Trim test.
            While s <> ""
                s = tr.ReadLine
                If (Trim(s) <> "") Then
                    Index = InStr(s, ":")
                    If Index > 0 Then
                        ' Key and value are split at the second colon, so a line needs at least
                        ' two colons; lines with fewer are ignored.
                        i = InStr(Index + 1, s, ":")
                        If i > 0 Then
                            ' Example: "f3:12:Hello" gives Index = 3 and i = 6, so Name = "f3:12"
                            ' and Wert = "Hello"; any later colons stay inside Wert.
                            Wert = Right(s, Len(s) - i)
                            Name = Left(s, i - 1)
                            FTextHash.Add(Name, Wert)
                        End If
                    End If
                End If
            End While
            Finally
                tr.Close()
            End Try
            Return FTextHash.Count
        End If

    End Function
    ''' <summary>
    ''' Same parsing as LoadFieldtextOld, but the encoding is chosen by IsUniCode and FTextHash is
    ''' emptied first, so the returned count reflects this file only.
    ''' </summary>
    Function LoadFieldtext(ByVal Filename As String) As Long
        Dim tr As System.IO.StreamReader

        If File.Exists(Filename) Then
            If IsUniCode(Filename) Then
                tr = New System.IO.StreamReader(Filename, Encoding.Unicode)
            Else
                tr = New System.IO.StreamReader(Filename, Encoding.Default)
            End If

            Dim s As String = " "
            Dim Index As Integer
            Dim Wert As String
            Dim Name As String
            Dim i As Integer
            If (Not FTextHash Is Nothing) Then
                FTextHash.Clear()
            End If
            Try
            While s <> ""
                s = tr.ReadLine
                If (Trim(s) <> "") Then
                    Index = InStr(s, ":")
                    If Index > 0 Then
                        i = InStr(Index + 1, s, ":")
                        If i > 0 Then
                            Wert = Right(s, Len(s) - i)
                            Name = Left(s, i - 1)
                            FTextHash.Add(Name, Wert)
                        End If
                    End If
                End If
            End While
            Finally
                tr.Close()
            End Try
            Return FTextHash.Count
        End If

    End Function


    ''' <summary>
    ''' Reports a file as UTF-16 when its second byte is zero, which holds for little-endian UTF-16
    ''' text starting with an ASCII character; files shorter than two bytes and missing files give
    ''' False.
    ''' </summary>
    Function IsUniCode(ByVal Filename As String) As Boolean
        Dim fs As System.IO.FileStream

        If File.Exists(Filename) Then
            Dim temp(2) As Byte
            fs = New System.IO.FileStream(Filename, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.ReadWrite)
            If fs.Length >= 2 Then
                ' Only two of the three buffer elements are filled; temp(1) is the second byte of
                ' the file.
                fs.Read(temp, 0, 2)
                fs.Close()
                If temp(1) = 0 Then Return True Else Return False
            Else
                fs.Close()
                Return False
            End If
        End If
    End Function


    ''' <summary>
    ''' Parses "number:name" lines into glbGroupNames; only numbers 0 to 255 are stored, others are
    ''' dropped silently.
    ''' </summary>
    Function LoadGroupNames(ByVal filename As String) As Integer
        Dim tr As System.IO.StreamReader
        Try
            If File.Exists(filename) Then
                If IsUniCode(filename) Then
                    tr = New System.IO.StreamReader(filename, Encoding.Unicode)
                Else
                    tr = New System.IO.StreamReader(filename, Encoding.Default)
                End If


                Dim s As String = " "
                Dim Index As Integer
                Dim Wert As String
                Dim Name As String
                Dim Number As Integer
                While s <> ""
                    s = tr.ReadLine
                    If (Trim(s) <> "") Then
                        Index = InStr(1, s, ":")
                        If Index > 0 Then
                            ' Convert.ToInt16 throws on a non-numeric or out-of-range prefix,
                            ' which lands in the Catch, shows a message box and ends loading at
                            ' that line.
                            Number = Convert.ToInt16(Left(s, Index - 1))
                            ' Keeps everything after the first colon, so "3:Pumps:A" stores
                            ' "Pumps:A" under index 3.
                            s = Right(s, s.Length - Index)
                            If Number > -1 And Number < 256 Then
                                glbGroupNames(Number) = s
                            End If
                        End If
                    End If
                End While
                tr.Close()
                ' The result is 0 on success, on a missing file and after an exception alike, so
                ' callers cannot tell them apart by the return value.
                Return 0
            End If
        Catch ex As Exception
            MsgBox("error loading groupname!" & vbCrLf & ex.ToString)
        Finally
            ' Also runs after the explicit Close above; closing a StreamReader a second time has
            ' no effect.
            If tr IsNot Nothing Then tr.Close()
        End Try
    End Function

    ''' <summary>
    ''' Expects "VDF_PV:GrNr:FKZ:name" lines and stores the name in VDF(VDF_PV, GrNr).GlobalName
    ''' only when FKZ is -1 and VDF_PV is below 256.
    ''' </summary>
    Function LoadGlobalNametext(ByVal Filename As String) As Long
        Dim tr As System.IO.StreamReader
        Dim GrNr As Integer
        Dim Name As String
        Dim Wert As String
        Dim Index As Integer
        Dim VDF_PV As Integer
        Dim FKZ As Integer
        Dim Anzahl As Integer

        Try
            If File.Exists(Filename) Then

                If IsUniCode(Filename) Then
                    tr = New System.IO.StreamReader(Filename, Encoding.Unicode)
                Else
                    tr = New System.IO.StreamReader(Filename, Encoding.Default)
                End If

                Dim s As String = " "

                ' Reading runs to end of stream, so blank lines are skipped rather than ending the
                ' load.
                While Not tr.EndOfStream
                    s = tr.ReadLine
                    If (Trim(s) <> "") Then
                        Index = InStr(1, s, ":")
                        If Index > 0 Then
                            VDF_PV = Convert.ToInt16(Left(s, Index - 1))
                            ' Each stage cuts the parsed number and its colon off the front of s,
                            ' so after three stages s holds the name. Example: "5:2:-1:Tank A"
                            ' sets VDF(5,2).GlobalName to "Tank A".
                            s = Right(s, s.Length - Index)

                            Index = InStr(1, s, ":")
                            If Index > 0 Then
                                GrNr = Convert.ToInt16(Left(s, Index - 1))
                                s = Right(s, s.Length - Index)

                                Index = InStr(1, s, ":")
                                If Index > 0 Then
                                    FKZ = Convert.ToInt16(Left(s, Index - 1))
                                    s = Right(s, s.Length - Index)

                                    If FKZ = -1 Then
                                        If VDF_PV < 256 Then
                                            VDF(VDF_PV, GrNr).GlobalName = s
                                        End If
                                    End If
                                    ' Counts every line with three colons, including lines whose
                                    ' FKZ is not -1 and which therefore stored nothing.
                                    Anzahl += 1
                                End If
                            End If

                        Else
                            ' Reached only when a non-blank line has no colon at all; lines with
                            ' one or two colons are skipped without a message.
                            MsgBox("Unknown Format Text (" & Filename & ")" & vbNewLine & s)
                        End If
                    End If
                End While
                tr.Close()
                Return Anzahl

            End If
        Catch ex As Exception
            ' Parse errors from Convert.ToInt16 or an index outside VDF's bounds stop loading
            ' here, and the function then returns 0.
            MsgBox("error loading globalname!" & vbCrLf & ex.ToString)
        Finally
            If tr IsNot Nothing Then tr.Close()
        End Try
    End Function

    ''' <summary>
    ''' Parses the same format as LoadGlobalNametext but writes only names that differ from the
    ''' current ones, and clears names given as blank.
    ''' </summary>
    Function UpdateGlobalNametext(ByVal Filename As String) As Long
        Dim tr As System.IO.StreamReader
        Dim GrNr As Integer
        Dim Name As String
        Dim Wert As String
        Dim Index As Integer
        Dim VDF_PV As Integer
        Dim FKZ As Integer
        Dim Anzahl As Integer

        Try
            If File.Exists(Filename) Then


                If IsUniCode(Filename) Then
                    tr = New System.IO.StreamReader(Filename, Encoding.Unicode)
                Else
                    tr = New System.IO.StreamReader(Filename, Encoding.Default)
                End If

                Dim s As String = " "

                While Not tr.EndOfStream
                    s = tr.ReadLine
                    If (Trim(s) <> "") Then
                        Index = InStr(1, s, ":")
                        If Index > 0 Then
                            VDF_PV = Convert.ToInt16(Left(s, Index - 1))
                            s = Right(s, s.Length - Index)

                            Index = InStr(1, s, ":")
                            If Index > 0 Then
                                GrNr = Convert.ToInt16(Left(s, Index - 1))
                                s = Right(s, s.Length - Index)

                                Index = InStr(1, s, ":")
                                If Index > 0 Then
                                    FKZ = Convert.ToInt16(Left(s, Index - 1))
                                    s = Right(s, s.Length - Index)

                                    ' A blank name clears the entry without checking FKZ or
                                    ' VDF_PV, and such lines are not counted.
                                    If s.Trim.Length > 0 Then
                                        If FKZ = -1 Then
                                            If VDF_PV < 256 Then
                                                ' Comparing before writing keeps unchanged names
                                                ' from triggering UpdateAuftrag, so re-reading an
                                                ' unchanged file causes no follow-up work.
                                                If VDF(VDF_PV, GrNr).GlobalName Is Nothing OrElse VDF(VDF_PV, GrNr).GlobalName <> s Then
                                                    VDF(VDF_PV, GrNr).GlobalName = s
                                                    ' Only coupled entries (Kopplung set) are passed to
                                                    ' UpdateAuftrag after their name changes.
                                                    If VDF(VDF_PV, GrNr).Kopplung Then
                                                        UpdateAuftrag(VDF_PV, GrNr)
                                                    End If
                                                End If
                                            End If
                                        End If
                                        Anzahl += 1
                                    Else
                                        VDF(VDF_PV, GrNr).GlobalName = String.Empty
                                    End If

                                End If
                            End If

                        End If
                    End If
                End While
                tr.Close()
                Return Anzahl

            End If
        Catch

        Finally
            If tr IsNot Nothing Then tr.Close()
        End Try
    End Function

    Function LoadLocale(ByVal Number As Integer) As Boolean
        Dim filename As String
        Dim tr As IO.StreamReader
        Try
            ' Tries locale{Number}.ini, then locale0.ini, then locale.ini in m_appPath; Number = 3
            ' with no locale3.ini falls back to locale0.ini.
            filename = m_appPath & "locale" & Number.ToString & ".ini"

            If Not File.Exists(filename) Then
                filename = m_appPath & "locale0.ini"
            End If
            If Not File.Exists(filename) Then
                filename = m_appPath & "locale.ini"
            End If

            If File.Exists(filename) Then
                If ModGlobal.IsUniCode(filename) Then
                    tr = New System.IO.StreamReader(filename, Encoding.Unicode)
                Else
                    tr = New System.IO.StreamReader(filename, Encoding.Default)
                End If

                Dim s As String = " "
                Dim Index As Integer
                Dim Wert As String
                Dim Name As String
                Dim NewNumber As Integer

                While s <> ""
                    s = tr.ReadLine
                    If (Trim(s) <> "") Then
                        Index = InStr(s, "=")
                        If Index > 0 Then
                            ' Val reads the leading numeric part of the key, so a non-numeric key
                            ' gives 0 and overwrites sLocale(0).
                            NewNumber = Val(Left(s, Index - 1))
                            Wert = Right(s, Len(s) - Index)
                            ' Grows sLocale so NewNumber fits: with 10 elements, "12=Save" redims
                            ' to upper bound 12 (13 elements), keeping existing strings and
                            ' leaving 10 and 11 as Nothing.
                            If NewNumber >= sLocale.Length Then ReDim Preserve sLocale(NewNumber)
                            sLocale(NewNumber) = Wert
                        End If
                    End If
                End While
                tr.Close()
                ' Returns True only when a file was read; no file or any exception leaves the
                ' default False.
                Return True
            End If
        Catch
        End Try
    End Function
    ''' <summary>
    ''' Reads Projekt.AnzahlSprachen five-byte records starting at byte Offset: two bytes font
    ''' number, two bytes size, one style byte; returns Nothing when the file is missing.
    ''' </summary>
    Function LoadFieldFontExt(ByVal Filename As String, ByVal Offset As Integer) As StructFieldFontEx()
        Dim fs As IO.FileStream
        Dim Buffer() As Byte
        Dim local_buf() As Byte
        Dim i As Integer
        Dim Flag As Byte

        If File.Exists(Filename) Then
            fs = New System.IO.FileStream(Filename, IO.FileMode.Open, IO.FileAccess.Read)
            ReDim local_buf(2)
            ' ReDim takes an upper bound, so the buffer has one element more than the bytes read.
            ReDim Buffer(Projekt.AnzahlSprachen * 5) ' sometimes one additional byte

            fs.Seek(Offset, IO.SeekOrigin.Begin)
            fs.Read(Buffer, 0, Projekt.AnzahlSprachen * 5)

            Dim FE(Projekt.AnzahlSprachen - 1) As StructFieldFontEx

            fs.Close()
            Dim offs As Integer = 0
            For i = 0 To Projekt.AnzahlSprachen - 1
                FE(i).FontNR = B2I(Buffer(offs), Buffer(offs + 1))
                FE(i).Fontsize = B2I(Buffer(offs + 2), Buffer(offs + 3))
                ' Sizes of zero or below fall back to 8.
                If FE(i).Fontsize < 1 Then
                    FE(i).Fontsize = 8
                End If
                Flag = 0
                With FE(i)
                    Dim Data As Byte = Buffer(offs + 4)
                    ' The style byte is remapped: bits 1 and 2 swap places, as do bits 4 and 8,
                    ' while the rest pass through; Data = 5 gives Flag = 2 + 8 = 10.
                    If (Data And 1) > 0 Then Flag += 2
                    If (Data And 2) > 0 Then Flag += 1
                    If (Data And 4) > 0 Then Flag += 8
                    If (Data And 8) > 0 Then Flag += 4
                    If (Data And 16) > 0 Then Flag += 16
                    ' This bit is tested and copied with the mask given by ModGlobal.MaxBenutzer
                    ' rather than a literal.
                    If (Data And ModGlobal.MaxBenutzer) > 0 Then Flag += ModGlobal.MaxBenutzer
                    If (Data And 64) > 0 Then Flag += 64
                    If (Data And 128) > 0 Then Flag += 128
                    .FontParameter = Flag
                End With
                offs += 5
            Next
            Return FE
        Else
            Return Nothing
        End If
    End Function

    'f3:0:40:0;0;CNT
    Function LoadFieldFontList(ByVal Filename As String) As Boolean
        ' Stores each non-blank line unparsed in glbFieldFontList, replacing earlier contents, and
        ' stops at the first empty line; returns False only when the file is missing.
        Dim tr As System.IO.StreamReader
        Dim s As String = " "

        If File.Exists(Filename) Then
            If IsUniCode(Filename) Then
                tr = New System.IO.StreamReader(Filename, Encoding.Unicode)
            Else
                tr = New System.IO.StreamReader(Filename, Encoding.Default)
            End If

            Try
                ' An error while clearing the list is ignored so the lines are still added.
                glbFieldFontList.Clear()
            Catch
            End Try
            While s <> ""
                s = tr.ReadLine
                If (Trim(s) <> "") Then
                    glbFieldFontList.Add(s)
                End If
            End While
            tr.Close()

            Return True
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' Reads the whole project file into memory and, when byte 517 is non-zero, fills Info and
    ''' Datum from fixed offsets; otherwise it returns False and leaves both ByRef arguments
    ''' untouched.
    ''' </summary>
    Function Get_Project_Info(ByVal Projektname As String, ByRef Info As String, ByRef Datum As String) As Boolean
        Dim fs As System.IO.FileStream
        Dim Buffer() As Byte
        Dim ok As Boolean = True

        If File.Exists(Projektname) Then
            fs = New System.IO.FileStream(Projektname, IO.FileMode.Open, IO.FileAccess.Read)
            ReDim Buffer(fs.Length)
            fs.Read(Buffer, 0, fs.Length)
            fs.Close()

            If Buffer(517) = 0 Then ok = False

            If ok Then
                Dim temp As String = ""
                Dim Con As String = ""
                ' Info joins four trimmed fields at offsets 267, 327, 387 and 447, sixty bytes
                ' apart, each KanalKeinAuftragZurück bytes long and decoded with the system
                ' default encoding; empty fields leave no extra spaces after the final Trim.
                Con = System.Text.Encoding.Default.GetString(Buffer, 267, KanalKeinAuftragZurück)
                temp = temp + Con.Trim + " "

                Con = System.Text.Encoding.Default.GetString(Buffer, 327, KanalKeinAuftragZurück)
                temp = temp + Con.Trim + " "

                Con = System.Text.Encoding.Default.GetString(Buffer, 387, KanalKeinAuftragZurück)
                temp = temp + Con.Trim + " "

                Con = System.Text.Encoding.Default.GetString(Buffer, 447, KanalKeinAuftragZurück)
                temp = temp + Con.Trim + " "
                temp = temp.Trim
                Info = temp
                ' Datum is one more field of the same length taken from offset 935.
                Con = System.Text.Encoding.Default.GetString(Buffer, 935, KanalKeinAuftragZurück)
                Datum = Con.Trim
            End If
            Buffer = Nothing
            ' A missing file skips this Return and yields the default False.
            Return ok
        End If
    End Function

End Module
