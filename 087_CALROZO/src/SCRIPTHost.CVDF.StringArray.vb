' Gives group/PV-indexed and name-based access to the array variables held in ht_ARRAY: item and
' block writes to the 64-bit and string arrays, shift-register style insertion, sliced string
' reads, and saving and loading the integer array as a binary file. An entry is found by a
' six-character key made from the group and PV numbers, each zero-padded to three digits.
' Name-based overloads walk ht_ARRAY by position and compare each entry's VDF GlobalName
' case-insensitively, then hand off to the group/PV overload. The writers below change the entry's
' array, set Timestamp to Now and store the entry back into ht_ARRAY inside a SyncLock on
' ht_ARRAY.
Imports UL = Utility.Language
Imports ST = Utility.StringTools
Imports System.Data.SqlClient
Imports System.Math

Partial Public Class SCRIPTHost

    Partial Public Class CVDF
        Implements ScriptingInterfaces.Lannetec.IVDF
        Implements FB_Interfaces.Lannetec.IVDF

#Region "VDF Member"

        ''' <summary>
        ''' Finds the first entry whose VDF GlobalName matches and passes Values and Offset to the
        ''' group/PV overload; if no name matches, nothing is written.
        ''' </summary>
        Public Sub WriteQUADArray(ByVal Arrayname As String, ByVal Values() As Long, Optional ByVal Offset As Integer = 0, Optional ByVal Writemode As Integer = 0) Implements ScriptingInterfaces.Lannetec.IVDF.WriteQuadArray, FB_Interfaces.Lannetec.IVDF.WriteQuadArray
            For t1 As Integer = 0 To ht_ARRAY.Count - 1
                Dim iADS As ht_ARRAY_Content_Structure = CType(ht_ARRAY(t1), ht_ARRAY_Content_Structure)
                Dim GR As Integer = iADS.GR
                Dim PV As Integer = iADS.PV
                ' Only the stored name is trimmed, so Arrayname must not carry leading or trailing
                ' spaces or it never matches.
                If VDF(GR, PV).GlobalName.Trim.ToLower = Arrayname.ToLower Then
                    WriteQUADArray(GR, PV, Values, Offset)
                    Exit Sub
                End If
            Next
        End Sub

        Public Sub WriteQUADArrayItem(ByVal Gr As Integer, ByVal PV As Integer, ByVal Offset As Integer, ByVal Value As Long, Optional ByVal Writemode As Integer = 0) Implements ScriptingInterfaces.Lannetec.IVDF.WriteQuadArrayItem, FB_Interfaces.Lannetec.IVDF.WriteQuadArrayItem
            ' Key layout: Gr = 5, PV = 12 gives "005012"; group and PV numbers above 999 give a
            ' longer key.
            Dim key As String = Format(Gr, "000") & Format(PV, "000")
            If ht_ARRAY.ContainsKey(key) Then
                Dim iADS As New ht_ARRAY_Content_Structure
                iADS = CType(ht_ARRAY(key), ht_ARRAY_Content_Structure)
                ' An offset outside 0 to Length - 1 is ignored without error, and then the
                ' Timestamp is not touched either.
                If Offset >= 0 And Offset < iADS.INT64_ARRAY.Length Then
                    iADS.INT64_ARRAY(Offset) = Value
                    iADS.Timestamp = Now
                    ' The element and timestamp are set first; only the store of the entry back
                    ' into the table runs under the lock.
                    SyncLock ht_ARRAY
                        ht_ARRAY(key) = iADS
                    End SyncLock
                End If
            End If

        End Sub

        ''' <summary>
        ''' Writes a single element of the first array whose VDF GlobalName matches Arrayname;
        ''' returns quietly when none matches.
        ''' </summary>
        Public Sub WriteQUADArrayItem(ByVal Arrayname As String, ByVal Offset As Integer, ByVal Value As Long, Optional ByVal Writemode As Integer = 0) Implements ScriptingInterfaces.Lannetec.IVDF.WriteQuadArrayItem, FB_Interfaces.Lannetec.IVDF.WriteQuadArrayItem
            For t1 As Integer = 0 To ht_ARRAY.Count - 1
                Dim iADS As ht_ARRAY_Content_Structure = CType(ht_ARRAY(t1), ht_ARRAY_Content_Structure)
                Dim GR As Integer = iADS.GR
                Dim PV As Integer = iADS.PV
                If VDF(GR, PV).GlobalName.Trim.ToLower = Arrayname.ToLower Then
                    WriteQUADArrayItem(GR, PV, Offset, Value)
                    Exit Sub
                End If
            Next
        End Sub

        ''' <summary>
        ''' Pushes Value into a fixed-length array like a shift register: the oldest value at the
        ''' opposite end is dropped and the length stays the same.
        ''' </summary>
        Public Sub FifoQUADArray(ByVal Gr As Integer, ByVal Pv As Integer, ByVal Value As Long, Optional ByVal Direction As Integer = 0) Implements ScriptingInterfaces.Lannetec.IVDF.FifoQuadArray, FB_Interfaces.Lannetec.IVDF.FifoQuadArray
            Dim key As String = Format(Gr, "000") & Format(Pv, "000")
            If ht_ARRAY.ContainsKey(key) Then
                Dim iADS As New ht_ARRAY_Content_Structure
                iADS = CType(ht_ARRAY(key), ht_ARRAY_Content_Structure)
                Dim ALen As Integer = iADS.INT64_ARRAY.Length
                ' With fewer than two elements nothing is shifted and Value is not stored, yet the
                ' Timestamp below is still refreshed.
                If ALen >= 2 Then
                    If Direction = 0 Then
                        ' Direction 0 shifts toward index 0: [1, 2, 3] with Value 9 becomes [2, 3,
                        ' 9].
                        For t1 As Integer = 1 To ALen - 1
                            iADS.INT64_ARRAY(t1 - 1) = iADS.INT64_ARRAY(t1)
                        Next
                        iADS.INT64_ARRAY(ALen - 1) = Value
                    Else
                        ' Any other Direction shifts toward the end and inserts at index 0: [1, 2,
                        ' 3] with Value 9 becomes [9, 1, 2]. The loop runs backwards so each
                        ' element is copied before it is overwritten.
                        For t1 As Integer = ALen - 2 To 0 Step -1
                            iADS.INT64_ARRAY(t1 + 1) = iADS.INT64_ARRAY(t1)
                        Next
                        iADS.INT64_ARRAY(0) = Value
                    End If
                End If
                iADS.Timestamp = Now
                SyncLock ht_ARRAY
                    ht_ARRAY(key) = iADS
                End SyncLock
            End If
        End Sub

        ''' <summary>
        ''' Unlike the other name-based overloads this one keeps scanning after a match, so every
        ''' entry whose GlobalName matches gets the value pushed in.
        ''' </summary>
        Public Sub FifoQUADArray(ByVal Arrayname As String, ByVal Value As Long, Optional ByVal Direction As Integer = 0) Implements ScriptingInterfaces.Lannetec.IVDF.FifoQuadArray, FB_Interfaces.Lannetec.IVDF.FifoQuadArray
            For t1 As Integer = 0 To ht_ARRAY.Count - 1
                Dim iADS As ht_ARRAY_Content_Structure = CType(ht_ARRAY(t1), ht_ARRAY_Content_Structure)
                Dim GR As Integer = iADS.GR
                Dim PV As Integer = iADS.PV
                If VDF(GR, PV).GlobalName.Trim.ToLower = Arrayname.ToLower Then
                    FifoQUADArray(GR, PV, Value, Direction)
                End If
            Next
        End Sub

        ''' <summary>
        ''' Returns a slice of the string array: Offset is the first index and Anzahl the element
        ''' count, where -1 means up to the end.
        ''' </summary>
        Public Function ReadStringArray(ByVal Gr As Integer, ByVal PV As Integer, Optional ByVal Offset As Integer = 0, Optional ByVal Anzahl As Integer = -1) As String() Implements ScriptingInterfaces.Lannetec.IVDF.ReadStringArray, FB_Interfaces.Lannetec.IVDF.ReadStringArray
            Dim key As String = Format(Gr, "000") & Format(PV, "000")
            If ht_ARRAY.ContainsKey(key) Then
                Dim iADS As New ht_ARRAY_Content_Structure
                iADS = CType(ht_ARRAY(key), ht_ARRAY_Content_Structure)
                ' With the defaults it returns iADS.STRING_Array itself rather than a new array,
                ' so the caller holds the same array object as the entry.
                If Anzahl = -1 And Offset = 0 Then Return iADS.STRING_Array
                If Anzahl = -1 Then
                    ' Tail case: Length 5 and Offset 2 give tA = 3 and return elements 2, 3 and 4;
                    ' an Offset at or past the end makes tA zero or less and falls through to
                    ' Nothing.
                    Dim tA As Integer = iADS.STRING_Array.Length - Offset
                    If tA > 0 Then
                        Dim R(tA - 1) As String 'Indexcount
                        Dim c As Integer = 0
                        For t1 As Integer = Offset To iADS.STRING_Array.Length - 1
                            R(c) = iADS.STRING_Array(t1)
                            c += 1
                        Next
                        Return R
                    End If
                Else
                    ' Window case: Length 5, Offset 1 and Anzahl 3 return elements 1 to 3. An
                    ' Anzahl of 0 or below (other than -1), or a window running past the end,
                    ' returns Nothing instead of a shorter array.
                    Dim tA As Integer = Anzahl
                    If tA > 0 And Offset + tA <= iADS.STRING_Array.Length Then
                        Dim R(tA - 1) As String
                        Dim c As Integer = 0
                        For t1 As Integer = Offset To Offset + Anzahl - 1
                            If t1 < iADS.STRING_Array.Length Then
                                R(c) = iADS.STRING_Array(t1)
                                c += 1
                            End If
                        Next
                        Return R
                    End If
                End If
            End If
            ' Reached when the key is missing or the requested range is empty or out of bounds.
            Return Nothing
        End Function

        ''' <summary>
        ''' Reads from the first array whose VDF GlobalName matches; returns Nothing when no name
        ''' matches.
        ''' </summary>
        Public Function ReadStringArray(ByVal Arrayname As String, Optional ByVal Offset As Integer = 0, Optional ByVal Anzahl As Integer = -1) As String() Implements ScriptingInterfaces.Lannetec.IVDF.ReadStringArray, FB_Interfaces.Lannetec.IVDF.ReadStringArray
            For t1 As Integer = 0 To ht_ARRAY.Count - 1
                Dim iADS As ht_ARRAY_Content_Structure = CType(ht_ARRAY(t1), ht_ARRAY_Content_Structure)
                Dim GR As Integer = iADS.GR
                Dim PV As Integer = iADS.PV
                If VDF(GR, PV).GlobalName.Trim.ToLower = Arrayname.ToLower Then
                    Return ReadStringArray(GR, PV, Offset, Anzahl)
                End If
            Next
            Return Nothing
        End Function

        ''' <summary>
        ''' Returns Nothing both for an unknown key and for an offset outside the array, so callers
        ''' cannot tell those cases from a stored Nothing.
        ''' </summary>
        Public Function ReadStringArrayItem(ByVal Gr As Integer, ByVal PV As Integer, ByVal Offset As Integer) As String Implements ScriptingInterfaces.Lannetec.IVDF.ReadStringArrayItem, FB_Interfaces.Lannetec.IVDF.ReadStringArrayItem
            Dim key As String = Format(Gr, "000") & Format(PV, "000")
            If ht_ARRAY.ContainsKey(key) Then
                Dim iADS As New ht_ARRAY_Content_Structure
                iADS = CType(ht_ARRAY(key), ht_ARRAY_Content_Structure)
                If Offset >= 0 And Offset < iADS.STRING_Array.Length Then
                    Return iADS.STRING_Array(Offset)
                End If
            End If
            Return Nothing
        End Function

        ''' <summary>
        ''' Name-based single-element read; the first matching entry wins.
        ''' </summary>
        Public Function ReadStringArrayItem(ByVal Arrayname As String, ByVal Offset As Integer) As String Implements ScriptingInterfaces.Lannetec.IVDF.ReadStringArrayItem, FB_Interfaces.Lannetec.IVDF.ReadStringArrayItem
            For t1 As Integer = 0 To ht_ARRAY.Count - 1
                Dim iADS As ht_ARRAY_Content_Structure = CType(ht_ARRAY(t1), ht_ARRAY_Content_Structure)
                Dim GR As Integer = iADS.GR
                Dim PV As Integer = iADS.PV
                If VDF(GR, PV).GlobalName.Trim.ToLower = Arrayname.ToLower Then
                    Return ReadStringArrayItem(GR, PV, Offset)
                End If
            Next
            Return Nothing
        End Function

        ''' <summary>
        ''' Copies all of Values into the string array starting at index Offset.
        ''' </summary>
        Public Sub WriteStringArray(ByVal Gr As Integer, ByVal PV As Integer, ByVal Values() As String, Optional ByVal Offset As Integer = 0, Optional ByVal Writemode As Integer = 0) Implements ScriptingInterfaces.Lannetec.IVDF.WriteStringArray, FB_Interfaces.Lannetec.IVDF.WriteStringArray
            Dim key As String = Format(Gr, "000") & Format(PV, "000")
            If ht_ARRAY.ContainsKey(key) Then
                Dim iADS As New ht_ARRAY_Content_Structure
                iADS = CType(ht_ARRAY(key), ht_ARRAY_Content_Structure)
                ' Both branches run the same copy starting at Offset.
                If Offset = 0 Then
                    Try
                        ' Length 5 with Offset 3 accepts two values into indexes 3 and 4. A third
                        ' value, a null Values or a negative Offset makes Array.Copy throw, and
                        ' the empty Catch hides it.
                        Array.Copy(Values, 0, iADS.STRING_Array, Offset, Values.Length)
                    Catch ex As Exception

                    End Try
                Else
                    Try
                        Array.Copy(Values, 0, iADS.STRING_Array, Offset, Values.Length)

                    Catch ex As Exception

                    End Try
                End If
                ' The Timestamp is refreshed and the entry stored even when the copy above threw.
                iADS.Timestamp = Now
                SyncLock ht_ARRAY
                    ht_ARRAY(key) = iADS
                End SyncLock

            End If
        End Sub

        ''' <summary>
        ''' Block-writes into the first array whose VDF GlobalName matches Arrayname.
        ''' </summary>
        Public Sub WriteStringArray(ByVal Arrayname As String, ByVal Values() As String, Optional ByVal Offset As Integer = 0, Optional ByVal Writemode As Integer = 0) Implements ScriptingInterfaces.Lannetec.IVDF.WriteStringArray, FB_Interfaces.Lannetec.IVDF.WriteStringArray
            For t1 As Integer = 0 To ht_ARRAY.Count - 1
                Dim iADS As ht_ARRAY_Content_Structure = CType(ht_ARRAY(t1), ht_ARRAY_Content_Structure)
                Dim GR As Integer = iADS.GR
                Dim PV As Integer = iADS.PV
                If VDF(GR, PV).GlobalName.Trim.ToLower = Arrayname.ToLower Then
                    WriteStringArray(GR, PV, Values, Offset)
                    Exit Sub
                End If
            Next
        End Sub

        ''' <summary>
        ''' Out-of-range offsets are ignored, and then the Timestamp is left unchanged.
        ''' </summary>
        Public Sub WriteStringArrayItem(ByVal Gr As Integer, ByVal PV As Integer, ByVal Offset As Integer, ByVal Value As String, Optional ByVal Writemode As Integer = 0) Implements ScriptingInterfaces.Lannetec.IVDF.WriteStringArrayItem, FB_Interfaces.Lannetec.IVDF.WriteStringArrayItem
            Dim key As String = Format(Gr, "000") & Format(PV, "000")
            If ht_ARRAY.ContainsKey(key) Then
                Dim iADS As New ht_ARRAY_Content_Structure
                iADS = CType(ht_ARRAY(key), ht_ARRAY_Content_Structure)
                If Offset >= 0 And Offset < iADS.STRING_Array.Length Then
                    iADS.STRING_Array(Offset) = Value
                    iADS.Timestamp = Now
                    SyncLock ht_ARRAY
                        ht_ARRAY(key) = iADS
                    End SyncLock
                End If
            End If

        End Sub

        ''' <summary>
        ''' Writes one string into the first matching array by name.
        ''' </summary>
        Public Sub WriteStringArrayItem(ByVal Arrayname As String, ByVal Offset As Integer, ByVal Value As String, Optional ByVal Writemode As Integer = 0) Implements ScriptingInterfaces.Lannetec.IVDF.WriteStringArrayItem, FB_Interfaces.Lannetec.IVDF.WriteStringArrayItem
            For t1 As Integer = 0 To ht_ARRAY.Count - 1
                Dim iADS As ht_ARRAY_Content_Structure = CType(ht_ARRAY(t1), ht_ARRAY_Content_Structure)
                Dim GR As Integer = iADS.GR
                Dim PV As Integer = iADS.PV
                If VDF(GR, PV).GlobalName.Trim.ToLower = Arrayname.ToLower Then
                    WriteStringArrayItem(GR, PV, Offset, Value)
                    Exit Sub
                End If
            Next
        End Sub

        ''' <summary>
        ''' String version of FifoQUADArray: Direction 0 drops index 0 and appends at the end, any
        ''' other value drops the last element and inserts at index 0; arrays shorter than two only
        ''' get a new Timestamp.
        ''' </summary>
        Public Sub FifoStringArray(ByVal Gr As Integer, ByVal Pv As Integer, ByVal Value As String, Optional ByVal Direction As Integer = 0) Implements ScriptingInterfaces.Lannetec.IVDF.FifoStringArray, FB_Interfaces.Lannetec.IVDF.FifoStringArray
            Dim key As String = Format(Gr, "000") & Format(Pv, "000")
            If ht_ARRAY.ContainsKey(key) Then
                Dim iADS As New ht_ARRAY_Content_Structure
                iADS = CType(ht_ARRAY(key), ht_ARRAY_Content_Structure)
                Dim ALen As Integer = iADS.STRING_Array.Length
                If ALen >= 2 Then
                    If Direction = 0 Then
                        For t1 As Integer = 1 To ALen - 1
                            iADS.STRING_Array(t1 - 1) = iADS.STRING_Array(t1)
                        Next
                        iADS.STRING_Array(ALen - 1) = Value
                    Else
                        For t1 As Integer = ALen - 2 To 0 Step -1
                            iADS.STRING_Array(t1 + 1) = iADS.STRING_Array(t1)
                        Next
                        iADS.STRING_Array(0) = Value
                    End If
                End If
                iADS.Timestamp = Now
                SyncLock ht_ARRAY
                    ht_ARRAY(key) = iADS
                End SyncLock
            End If
        End Sub

        ''' <summary>
        ''' Keeps scanning after a match, so every entry whose name matches receives the value.
        ''' </summary>
        Public Sub FifoStringArray(ByVal Arrayname As String, ByVal Value As String, Optional ByVal Direction As Integer = 0) Implements ScriptingInterfaces.Lannetec.IVDF.FifoStringArray, FB_Interfaces.Lannetec.IVDF.FifoStringArray
            For t1 As Integer = 0 To ht_ARRAY.Count - 1
                Dim iADS As ht_ARRAY_Content_Structure = CType(ht_ARRAY(t1), ht_ARRAY_Content_Structure)
                Dim GR As Integer = iADS.GR
                Dim PV As Integer = iADS.PV
                If VDF(GR, PV).GlobalName.Trim.ToLower = Arrayname.ToLower Then
                    FifoStringArray(GR, PV, Value, Direction)
                End If
            Next
        End Sub

        ''' <summary>
        ''' Writes the entry's INT_ARRAY to Filename and returns the element count. It returns 0 on
        ''' an I/O error, and also when the key is missing or the variable type is not listed, since
        ''' the result is then never assigned.
        ''' </summary>
        Function Array_Save(ByVal GR As Integer, ByVal PV As Integer, ByVal Filename As String, Optional ByVal Overwrite As Integer = 0) As Integer Implements ScriptingInterfaces.Lannetec.IVDF.Array_Save, FB_Interfaces.Lannetec.IVDF.Array_Save
            Dim key As String = Format(GR, "000") & Format(PV, "000")
            If ht_ARRAY.ContainsKey(key) Then
                Dim iADS As New ht_ARRAY_Content_Structure
                iADS = CType(ht_ARRAY(key), ht_ARRAY_Content_Structure)

                ' Only these variable types are saved; for any other type no file is written.
                Select Case VDF(GR, PV).VariablenTyp
                    Case ModVar.VariablenTyp.Real159, ModVar.VariablenTyp.Real189, ModVar.VariablenTyp.Char, ModVar.VariablenTyp.String, ModVar.VariablenTyp.Animation
                        ' Any nonzero Overwrite counts as True and deletes an existing file first;
                        ' a failed delete is ignored.
                        If Overwrite Then
                            If System.IO.File.Exists(Filename) Then
                                Try
                                    System.IO.File.Delete(Filename)
                                Catch ex As Exception

                                End Try
                            End If
                        End If


                        Dim fs As System.IO.FileStream = Nothing
                        Try

                            ' FileMode.Create also truncates an existing file, so an existing file
                            ' is replaced even when Overwrite is 0.
                            fs = New System.IO.FileStream(Filename, IO.FileMode.Create)

                            Dim sr As New System.IO.BinaryWriter(fs)

                            Dim count As Integer = 0

                            ' Elements are written in index order with no header, so the file
                            ' holds only the raw values that Array_Load reads back as 4-byte
                            ' integers.
                            For t1 As Integer = 0 To iADS.INT_ARRAY.Length - 1
                                sr.Write(iADS.INT_ARRAY(t1))
                                count += 4

                            Next
                            sr.Close()
                            fs.Close()
                            Array_Save = iADS.INT_ARRAY.Length
                        Catch ex As Exception
                            Try
                                If fs IsNot Nothing Then fs.Close()
                            Catch
                            End Try
                            ' On any exception the stream is closed if it was opened and the
                            ' result is 0.
                            Array_Save = 0
                        End Try
                End Select
            End If
        End Function

        ''' <summary>
        ''' Fills the entry's INT_ARRAY from a file written by Array_Save and returns how many
        ''' elements were stored.
        ''' </summary>
        Function Array_Load(ByVal GR As Integer, ByVal PV As Integer, ByVal Filename As String) As Integer Implements ScriptingInterfaces.Lannetec.IVDF.Array_Load, FB_Interfaces.Lannetec.IVDF.Array_Load
            Dim key As String = Format(GR, "000") & Format(PV, "000")
            If ht_ARRAY.ContainsKey(key) Then
                Dim iADS As New ht_ARRAY_Content_Structure
                iADS = CType(ht_ARRAY(key), ht_ARRAY_Content_Structure)

                Select Case VDF(GR, PV).VariablenTyp
                    Case ModVar.VariablenTyp.Real159, ModVar.VariablenTyp.Real189, ModVar.VariablenTyp.Char, ModVar.VariablenTyp.String, ModVar.VariablenTyp.Animation
                        Dim fs As System.IO.FileStream = Nothing
                        Try
                            ' A missing file returns 0 and leaves the array untouched.
                            If Not System.IO.File.Exists(Filename) Then Return 0
                            ' Anzahl is the file size in bytes; each loop pass consumes 4 of them.
                            Dim Anzahl As Integer = CInt(New System.IO.FileInfo(Filename).Length)
                            fs = New System.IO.FileStream(Filename, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.Read)
                            Dim sr As New System.IO.BinaryReader(fs)
                            Dim Intvalues As Integer = 0
                            Dim count As Integer = 0
                            Dim wc As Integer = 0
                            ' A 40-byte file yields 10 values. With an 8-element array the first 8
                            ' are stored and the last 2 are read and discarded, so 8 is returned;
                            ' a 12-byte file stores 3 and leaves the rest of the array as it was.
                            While count < Anzahl
                                Intvalues = sr.ReadInt32
                                count += 4
                                ' Values beyond the array length are still read, so the loop
                                ' consumes the whole file.
                                If wc < iADS.INT_ARRAY.Length Then
                                    iADS.INT_ARRAY(wc) = Intvalues
                                    wc += 1
                                End If
                            End While
                            sr.Close()
                            fs.Close()
                            iADS.Timestamp = Now
                            SyncLock ht_ARRAY
                                ht_ARRAY(key) = iADS
                            End SyncLock
                            Try
                                ' Remanent variables are passed on to WriteArrayRemanentComplete
                                ' once loaded; its exceptions are swallowed so the load still
                                ' reports wc.
                                If VDF(GR, PV).Kopplung = ModVar.Kopplung.remanent Then WriteArrayRemanentComplete(GR, PV)
                            Catch ex As Exception

                            End Try
                            Array_Load = wc
                        Catch ex As Exception
                            If fs IsNot Nothing Then fs.Close()
                            ' Also reached when the file size is not a multiple of 4, because the
                            ' last ReadInt32 runs past the end. The values copied before that
                            ' point stay in the array, but the entry is not stored back and its
                            ' Timestamp is not set.
                            Array_Load = 0
                        End Try
                End Select
            End If
        End Function

#End Region

    End Class

End Class
