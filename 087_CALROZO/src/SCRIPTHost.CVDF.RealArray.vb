' Keeps the array values stored in the shared ModGlobal.ht_ARRAY table, whose entries are keyed by
' the group and position numbers formatted as a six-digit string, and lets scripts read, write,
' shift and average them. Every numeric overload looks the record up by that key, edits a field of
' the record, stamps Timestamp and stores the record back under a SyncLock on the table. Every
' name overload walks the table's entries by position, matches the entry's VDF GlobalName, and
' forwards to the numeric overload. The Real methods keep no storage of their own: they widen
' Single values into DOUBLE_ARRAY or narrow what they read back from it. The QUAD methods work on
' INT64_ARRAY.
Imports ScriptingInterfaces.Lannetec
Imports System.Resources
Imports System.Linq
Imports Microsoft.VisualBasic
Imports System
Imports System.Runtime.InteropServices
Imports System.Net.Sockets
Imports MySql.Data.MySqlClient
Imports VB = Microsoft.VisualBasic
Imports System.Windows.Forms
Imports FirebirdSql.Data.Client
Imports FirebirdSql.Data
Imports FB_Interfaces.Lannetec
Imports Utility


Partial Public Class SCRIPTHost


    Partial Public Class CVDF
        Implements ScriptingInterfaces.Lannetec.IVDF
        Implements FB_Interfaces.Lannetec.IVDF

        ''' <summary>
        ''' Finds the first table entry whose VDF global name matches Arrayname, ignoring case, and
        ''' forwards Values and Offset to the numeric overload. If no entry matches, nothing is
        ''' written.
        ''' </summary>
        Public Sub WriteDOUBLEArray(ByVal Arrayname As String, ByVal Values() As Double, Optional ByVal Offset As Integer = 0, Optional ByVal Writemode As Integer = 0) Implements ScriptingInterfaces.Lannetec.IVDF.WriteDoubleArray, FB_Interfaces.Lannetec.IVDF.WriteDoubleArray
            Dim ArrayDef As ModGlobal.ht_ARRAY_Content_Structure
            Dim Gr As Integer
            Dim Pv As Integer
            ' The scan stops at the first match, so if two entries carry the same global name,
            ' only the one earlier in table order is ever reached by name.
            For j As Integer = 0 To ModGlobal.ht_ARRAY.Count - 1
                ArrayDef = DirectCast(ModGlobal.ht_ARRAY.Item(j), ModGlobal.ht_ARRAY_Content_Structure)
                Gr = ArrayDef.GR
                Pv = ArrayDef.PV
                ' Only the stored name is trimmed, so an Arrayname with leading or trailing spaces
                ' never matches.
                If VDF(Gr, Pv).GlobalName.Trim.ToLower = Arrayname.ToLower Then
                    WriteDOUBLEArray(Gr, Pv, Values, Offset)
                    Exit For
                End If
            Next
        End Sub

        ''' <summary>
        ''' Overwrites one element of DOUBLE_ARRAY. Nothing happens if the key is missing or Offset
        ''' is out of range.
        ''' </summary>
        Public Sub WriteDOUBLEArrayItem(ByVal Gr As Integer, ByVal PV As Integer, ByVal Offset As Integer, ByVal Value As Double, Optional ByVal Writemode As Integer = 0) Implements ScriptingInterfaces.Lannetec.IVDF.WriteDoubleArrayItem, FB_Interfaces.Lannetec.IVDF.WriteDoubleArrayItem
            ' Builds the table key, for example Gr 5 and PV 12 give "005012".
            Dim s As String = Format(Gr, "000") & Format(PV, "000")
            If ModGlobal.ht_ARRAY.ContainsKey(s) Then
                Dim Val As New ModGlobal.ht_ARRAY_Content_Structure
                Val = DirectCast(ModGlobal.ht_ARRAY.Item(s), ModGlobal.ht_ARRAY_Content_Structure)
                ' Accepts only 0 <= Offset < Length. For a 4-element array, Offset 4 or -1 is
                ' dropped silently and Timestamp stays unchanged.
                If Offset >= 0 And Offset < Val.DOUBLE_ARRAY.Length Then
                    Val.DOUBLE_ARRAY(Offset) = Value
                    Val.Timestamp = Now
                    ' The lock covers only the store back into the table, not the read and edit of
                    ' the record before it.
                    SyncLock ModGlobal.ht_ARRAY
                        ModGlobal.ht_ARRAY.Item(s) = Val
                    End SyncLock
                End If
            End If
        End Sub

        ''' <summary>
        ''' Resolves Arrayname to Gr and Pv in the same way as the name overload of
        ''' WriteDOUBLEArray. Only the first matching entry is written, and an unknown name writes
        ''' nothing.
        ''' </summary>
        Public Sub WriteDOUBLEArrayItem(ByVal Arrayname As String, ByVal Offset As Integer, ByVal Value As Double, Optional ByVal Writemode As Integer = 0) Implements ScriptingInterfaces.Lannetec.IVDF.WriteDoubleArrayItem, FB_Interfaces.Lannetec.IVDF.WriteDoubleArrayItem
            Dim ArrayDef As ModGlobal.ht_ARRAY_Content_Structure
            Dim Gr As Integer
            Dim Pv As Integer
            For j As Integer = 0 To ModGlobal.ht_ARRAY.Count - 1
                ArrayDef = DirectCast(ModGlobal.ht_ARRAY.Item(j), ModGlobal.ht_ARRAY_Content_Structure)
                Gr = ArrayDef.GR
                Pv = ArrayDef.PV
                If VDF(Gr, Pv).GlobalName.Trim.ToLower = Arrayname.ToLower Then
                    WriteDOUBLEArrayItem(Gr, Pv, Offset, Value)
                    Exit For
                End If
            Next
        End Sub

        ''' <summary>
        ''' Pushes Value into a fixed-length DOUBLE_ARRAY and drops the element at the far end.
        ''' Direction 0 drops index 0 and appends at the end, so [1,2,3] with 9 gives [2,3,9]. Any
        ''' other Direction drops the last element and inserts at the front, giving [9,1,2].
        ''' </summary>
        Public Sub FifoDOUBLEArray(ByVal Gr As Integer, ByVal Pv As Integer, ByVal Value As Double, Optional ByVal Direction As Integer = 0) Implements ScriptingInterfaces.Lannetec.IVDF.FifoDoubleArray, FB_Interfaces.Lannetec.IVDF.FifoDoubleArray
            Dim s As String = Format(Gr, "000") & Format(Pv, "000")
            If ModGlobal.ht_ARRAY.ContainsKey(s) Then
                Dim Val As New ModGlobal.ht_ARRAY_Content_Structure
                Val = DirectCast(ModGlobal.ht_ARRAY.Item(s), ModGlobal.ht_ARRAY_Content_Structure)
                Dim Länge As Integer = Val.DOUBLE_ARRAY.Length
                ' With fewer than two elements the values are left as they are, but Timestamp is
                ' still refreshed and the record is stored back.
                If Länge >= 2 Then
                    If Direction = 0 Then
                        ' The loop runs upward so that each element is read before the step that
                        ' overwrites it.
                        For j As Integer = 1 To Länge - 1
                            Val.DOUBLE_ARRAY(j - 1) = Val.DOUBLE_ARRAY(j)
                        Next
                        Val.DOUBLE_ARRAY(Länge - 1) = Value
                    Else
                        ' The loop runs downward from the second-to-last index, so that no element
                        ' is overwritten before it has been moved one place to the right.
                        For j As Integer = Länge - 2 To 0 Step -1
                            Val.DOUBLE_ARRAY(j + 1) = Val.DOUBLE_ARRAY(j)
                        Next
                        Val.DOUBLE_ARRAY(0) = Value
                    End If
                End If
                ' Timestamp is set whenever the key exists, including when the array was too short
                ' to shift.
                Val.Timestamp = Now
                SyncLock ModGlobal.ht_ARRAY
                    ModGlobal.ht_ARRAY.Item(s) = Val
                End SyncLock
            End If
        End Sub

        ''' <summary>
        ''' Name overload that forwards Value and Direction to the first entry whose global name
        ''' matches. An unknown name leaves the table untouched.
        ''' </summary>
        Public Sub FifoDOUBLEArray(ByVal Arrayname As String, ByVal Value As Double, Optional ByVal Direction As Integer = 0) Implements ScriptingInterfaces.Lannetec.IVDF.FifoDoubleArray, FB_Interfaces.Lannetec.IVDF.FifoDoubleArray
            Dim ArrayDef As ModGlobal.ht_ARRAY_Content_Structure
            Dim Gr As Integer
            Dim Pv As Integer
            For j As Integer = 0 To ModGlobal.ht_ARRAY.Count - 1
                ArrayDef = DirectCast(ModGlobal.ht_ARRAY.Item(j), ModGlobal.ht_ARRAY_Content_Structure)
                Gr = ArrayDef.GR
                Pv = ArrayDef.PV
                If VDF(Gr, Pv).GlobalName.Trim.ToLower = Arrayname.ToLower Then
                    FifoDOUBLEArray(Gr, Pv, Value, Direction)
                    Exit For
                End If
            Next
        End Sub

        ''' <summary>
        ''' Returns the arithmetic mean of every element of DOUBLE_ARRAY, for example [2,4,9] gives
        ''' 15/3 = 5.
        ''' </summary>
        Public Function AverageDoubleArray(ByVal Gr As Integer, ByVal Pv As Integer) As Double Implements ScriptingInterfaces.Lannetec.IVDF.AverageDoubleArray, FB_Interfaces.Lannetec.IVDF.AverageDoubleArray
            Dim s As String = Format(Gr, "000") & Format(Pv, "000")
            If ModGlobal.ht_ARRAY.ContainsKey(s) Then
                Dim Val As New ModGlobal.ht_ARRAY_Content_Structure
                Dim sum As Double
                Val = DirectCast(ModGlobal.ht_ARRAY.Item(s), ModGlobal.ht_ARRAY_Content_Structure)
                Dim Länge As Integer = Val.DOUBLE_ARRAY.Length
                For j As Integer = 0 To Länge - 1
                    sum += Val.DOUBLE_ARRAY(j)
                Next
                ' The sum is a Double, so an empty array gives 0.0/0, which is NaN rather than an
                ' exception.
                Return Convert.ToDouble(sum / Länge)
            Else
                ' A missing key gives 0.0, which callers cannot tell apart from a real average of
                ' zero.
                Return 0.0
            End If
        End Function

        ''' <summary>
        ''' w keeps its default of 0 when no entry matches, so an unknown name also returns 0.
        ''' </summary>
        Public Function AverageDoubleArray(ByVal Arrayname As String) As Double Implements ScriptingInterfaces.Lannetec.IVDF.AverageDoubleArray, FB_Interfaces.Lannetec.IVDF.AverageDoubleArray
            Dim ArrayDef As ModGlobal.ht_ARRAY_Content_Structure
            Dim Gr As Integer
            Dim Pv As Integer
            Dim w As Double
            For j As Integer = 0 To ModGlobal.ht_ARRAY.Count - 1
                ArrayDef = DirectCast(ModGlobal.ht_ARRAY.Item(j), ModGlobal.ht_ARRAY_Content_Structure)
                Gr = ArrayDef.GR
                Pv = ArrayDef.PV
                If VDF(Gr, Pv).GlobalName.Trim.ToLower = Arrayname.ToLower Then
                    w = AverageDoubleArray(Gr, Pv)
                    Exit For
                End If
            Next
            Return w
        End Function

        ''' <summary>
        ''' Reads the requested range through ReadDoubleArray and narrows each value to Single. Any
        ''' exception in this body, including one caused by Values being Nothing, is swallowed, and
        ''' the function then returns Nothing.
        ''' </summary>
        Public Function ReadRealArray(ByVal Gr As Integer, ByVal PV As Integer, Optional ByVal Offset As Integer = 0, Optional ByVal Anzahl As Integer = -1) As Single() Implements ScriptingInterfaces.Lannetec.IVDF.ReadRealArray, FB_Interfaces.Lannetec.IVDF.ReadRealArray
            Try
                Dim Values() As Double = ReadDoubleArray(Gr, PV, Offset, Anzahl)
                ' The buffer is sized to exactly the number of Double values returned, so Offset
                ' and Anzahl are fully handled by ReadDoubleArray.
                Dim Buffer(Values.Length - 1) As Single
                For k As Integer = 0 To Buffer.Length - 1
                    ' The narrowing loses precision beyond about seven significant digits, and
                    ' values outside the Single range become infinity.
                    Buffer(k) = CSng(Values(k))
                Next
                Return Buffer
            Catch ex As Exception
            End Try
        End Function

        ''' <summary>
        ''' Unlike the numeric overload, this one has no Try, so an exception here, such as Values
        ''' being Nothing, reaches the caller.
        ''' </summary>
        Public Function ReadRealArray(ByVal Arrayname As String, Optional ByVal Offset As Integer = 0, Optional ByVal Anzahl As Integer = -1) As Single() Implements ScriptingInterfaces.Lannetec.IVDF.ReadRealArray, FB_Interfaces.Lannetec.IVDF.ReadRealArray
            Dim Values() As Double = ReadDoubleArray(Arrayname, Offset, Anzahl)
            Dim Buffer(Values.Length - 1) As Single
            For k As Integer = 0 To Buffer.Length - 1
                Buffer(k) = CSng(Values(k))
            Next
            Return Buffer
        End Function

        ''' <summary>
        ''' Narrows the single Double element read by ReadDOUBLEArrayItem to Single.
        ''' </summary>
        Public Function ReadRealArrayItem(ByVal Gr As Integer, ByVal PV As Integer, ByVal Offset As Integer) As Single Implements ScriptingInterfaces.Lannetec.IVDF.ReadRealArrayItem, FB_Interfaces.Lannetec.IVDF.ReadRealArrayItem
            Return Convert.ToSingle(ReadDOUBLEArrayItem(Gr, PV, Offset))
        End Function

        Public Function ReadRealArrayItem(ByVal Arrayname As String, ByVal Offset As Integer) As Single Implements ScriptingInterfaces.Lannetec.IVDF.ReadRealArrayItem, FB_Interfaces.Lannetec.IVDF.ReadRealArrayItem
            Return Convert.ToSingle(ReadDOUBLEArrayItem(Arrayname, Offset))
        End Function

        ''' <summary>
        ''' Widens Values into a new Double buffer and hands it to WriteDOUBLEArray, so a real array
        ''' is written into the same DOUBLE_ARRAY storage that the Double methods use.
        ''' </summary>
        Public Sub WriteRealArray(ByVal Gr As Integer, ByVal PV As Integer, ByVal Values() As Single, Optional ByVal Offset As Integer = 0, Optional ByVal Writemode As Integer = 0) Implements ScriptingInterfaces.Lannetec.IVDF.WriteRealArray, FB_Interfaces.Lannetec.IVDF.WriteRealArray
            Dim Buffer(Values.Length - 1) As Double
            ' Array.Copy performs the Single-to-Double widening element by element. An empty
            ' Values array gives an empty buffer.
            Array.Copy(Values, 0, Buffer, 0, Buffer.Length)
            WriteDOUBLEArray(Gr, PV, Buffer, Offset)
        End Sub

        Public Sub WriteRealArray(ByVal Arrayname As String, ByVal Values() As Single, Optional ByVal Offset As Integer = 0, Optional ByVal Writemode As Integer = 0) Implements ScriptingInterfaces.Lannetec.IVDF.WriteRealArray, FB_Interfaces.Lannetec.IVDF.WriteRealArray
            Dim Buffer(Values.Length - 1) As Double
            Array.Copy(Values, 0, Buffer, 0, Buffer.Length)
            WriteDOUBLEArray(Arrayname, Buffer, Offset)
        End Sub

        ''' <summary>
        ''' Value is widened implicitly to Double and then written with the same bounds rules as
        ''' WriteDOUBLEArrayItem.
        ''' </summary>
        Public Sub WriteRealArrayItem(ByVal Gr As Integer, ByVal PV As Integer, ByVal Offset As Integer, ByVal Value As Single, Optional ByVal Writemode As Integer = 0) Implements ScriptingInterfaces.Lannetec.IVDF.WriteRealArrayItem, FB_Interfaces.Lannetec.IVDF.WriteRealArrayItem
            WriteDOUBLEArrayItem(Gr, PV, Offset, Value)
        End Sub

        Public Sub WriteRealArrayItem(ByVal Arrayname As String, ByVal Offset As Integer, ByVal Value As Single, Optional ByVal Writemode As Integer = 0) Implements ScriptingInterfaces.Lannetec.IVDF.WriteRealArrayItem, FB_Interfaces.Lannetec.IVDF.WriteRealArrayItem
            WriteDOUBLEArrayItem(Arrayname, Offset, Value)
        End Sub

        ''' <summary>
        ''' Works the same way as FifoDOUBLEArray on the shared DOUBLE_ARRAY, except that the Single
        ''' Value is widened when it is stored. Direction 0 appends at the end, and any other value
        ''' inserts at index 0.
        ''' </summary>
        Public Sub FifoRealArray(ByVal Gr As Integer, ByVal Pv As Integer, ByVal Value As Single, Optional ByVal Direction As Integer = 0) Implements ScriptingInterfaces.Lannetec.IVDF.FifoRealArray, FB_Interfaces.Lannetec.IVDF.FifoRealArray
            Dim s As String = Format(Gr, "000") & Format(Pv, "000")
            If ModGlobal.ht_ARRAY.ContainsKey(s) Then
                Dim Val As New ModGlobal.ht_ARRAY_Content_Structure
                Val = DirectCast(ModGlobal.ht_ARRAY.Item(s), ModGlobal.ht_ARRAY_Content_Structure)
                Dim Länge As Integer = Val.DOUBLE_ARRAY.Length
                If Länge >= 2 Then
                    If Direction = 0 Then
                        For j As Integer = 1 To Länge - 1
                            Val.DOUBLE_ARRAY(j - 1) = Val.DOUBLE_ARRAY(j)
                        Next
                        ' The new value goes into the last slot only after every element has moved
                        ' one place toward index 0.
                        Val.DOUBLE_ARRAY(Länge - 1) = Value
                    Else
                        For j As Integer = Länge - 2 To 0 Step -1
                            Val.DOUBLE_ARRAY(j + 1) = Val.DOUBLE_ARRAY(j)
                        Next
                        Val.DOUBLE_ARRAY(0) = Value
                    End If
                End If
                Val.Timestamp = Now
                SyncLock ModGlobal.ht_ARRAY
                    ModGlobal.ht_ARRAY.Item(s) = Val
                End SyncLock
            End If
        End Sub

        ''' <summary>
        ''' Forwards to FifoRealArray for the first entry whose global name matches. An unknown name
        ''' changes nothing.
        ''' </summary>
        Public Sub FifoRealArray(ByVal Arrayname As String, ByVal Value As Single, Optional ByVal Direction As Integer = 0) Implements ScriptingInterfaces.Lannetec.IVDF.FifoRealArray, FB_Interfaces.Lannetec.IVDF.FifoRealArray
            Dim ArrayDef As ModGlobal.ht_ARRAY_Content_Structure
            Dim Gr As Integer
            Dim Pv As Integer
            For j As Integer = 0 To ModGlobal.ht_ARRAY.Count - 1
                ArrayDef = DirectCast(ModGlobal.ht_ARRAY.Item(j), ModGlobal.ht_ARRAY_Content_Structure)
                Gr = ArrayDef.GR
                Pv = ArrayDef.PV
                If VDF(Gr, Pv).GlobalName.Trim.ToLower = Arrayname.ToLower Then
                    FifoRealArray(Gr, Pv, Value, Direction)
                    Exit For
                End If
            Next
        End Sub

        ''' <summary>
        ''' Averages DOUBLE_ARRAY in Double and narrows only the final result, so rounding from
        ''' Single conversion does not build up across the sum.
        ''' </summary>
        Public Function AverageRealArray(ByVal Gr As Integer, ByVal Pv As Integer) As Single Implements ScriptingInterfaces.Lannetec.IVDF.AverageRealArray, FB_Interfaces.Lannetec.IVDF.AverageRealArray
            Dim s As String = Format(Gr, "000") & Format(Pv, "000")
            If ModGlobal.ht_ARRAY.ContainsKey(s) Then
                Dim Val As New ModGlobal.ht_ARRAY_Content_Structure
                Dim sum As Double
                Val = DirectCast(ModGlobal.ht_ARRAY.Item(s), ModGlobal.ht_ARRAY_Content_Structure)
                Dim Länge As Integer = Val.DOUBLE_ARRAY.Length
                For j As Integer = 0 To Länge - 1
                    sum += Val.DOUBLE_ARRAY(j)
                Next
                ' An empty array yields NaN, because the Double division happens before the
                ' conversion to Single.
                Return Convert.ToSingle(sum / Länge)
            Else
                Return 0.0F
            End If
        End Function

        ''' <summary>
        ''' Returns 0 when no entry's global name matches, since w keeps its default.
        ''' </summary>
        Public Function AverageRealArray(ByVal Arrayname As String) As Single Implements ScriptingInterfaces.Lannetec.IVDF.AverageRealArray, FB_Interfaces.Lannetec.IVDF.AverageRealArray
            Dim ArrayDef As ModGlobal.ht_ARRAY_Content_Structure
            Dim Gr As Integer
            Dim Pv As Integer
            Dim w As Single
            For j As Integer = 0 To ModGlobal.ht_ARRAY.Count - 1
                ArrayDef = DirectCast(ModGlobal.ht_ARRAY.Item(j), ModGlobal.ht_ARRAY_Content_Structure)
                Gr = ArrayDef.GR
                Pv = ArrayDef.PV
                If VDF(Gr, Pv).GlobalName.Trim.ToLower = Arrayname.ToLower Then
                    w = AverageRealArray(Gr, Pv)
                    Exit For
                End If
            Next
            Return w
        End Function

        ''' <summary>
        ''' Returns part or all of INT64_ARRAY depending on Offset and Anzahl, where Anzahl -1 means
        ''' everything from Offset onward. Any combination that the branches below reject, and a
        ''' missing key, all end in Nothing.
        ''' </summary>
        Public Function ReadQUADArray(ByVal Gr As Integer, ByVal PV As Integer, Optional ByVal Offset As Integer = 0, Optional ByVal Anzahl As Integer = -1) As Long() Implements ScriptingInterfaces.Lannetec.IVDF.ReadQuadArray, FB_Interfaces.Lannetec.IVDF.ReadQuadArray
            Dim i As String = Format(Gr, "000") & Format(PV, "000")
            If ModGlobal.ht_ARRAY.ContainsKey(i) Then
                Dim Val As New ModGlobal.ht_ARRAY_Content_Structure
                Val = DirectCast(ModGlobal.ht_ARRAY.Item(i), ModGlobal.ht_ARRAY_Content_Structure)
                ' The default arguments return the stored INT64_ARRAY without building a new
                ' buffer.
                If Anzahl = -1 And Offset = 0 Then
                    Return Val.INT64_ARRAY
                ElseIf Anzahl = -1 Then
                    Dim Länge As Integer = Val.INT64_ARRAY.Length - Offset
                    ' An Offset at or beyond the end makes Länge zero or negative, so control
                    ' falls through to Return Nothing.
                    If Länge > 0 Then
                        Dim Buffer(Länge - 1) As Long
                        Dim j As Integer = 0
                        For u As Integer = Offset To Val.INT64_ARRAY.Length - 1
                            Buffer(j) = Val.INT64_ARRAY(u)
                            j += 1
                        Next
                        Return Buffer
                    End If
                Else
                    ' Window copy of exactly Anzahl elements, which must lie wholly inside the
                    ' array.
                    Dim Länge As Integer = Anzahl
                    ' For a length of 10, Offset 4 and Anzahl 3 return indices 4 to 6. Offset 8
                    ' and Anzahl 3 need 11 elements, so the result is Nothing, and so is Anzahl 0.
                    If Länge > 0 And Offset + Länge <= Val.INT64_ARRAY.Length Then
                        Dim Buffer(Länge - 1) As Long
                        Dim j As Integer = 0
                        For u As Integer = Offset To Offset + Anzahl - 1
                            If u < Val.INT64_ARRAY.Length Then
                                Buffer(j) = Val.INT64_ARRAY(u)
                                j += 1
                            End If
                        Next
                        Return Buffer
                    End If
                End If
            End If
            ' This is reached when the key is missing or when a requested range was rejected
            ' above.
            Return Nothing
        End Function

        ''' <summary>
        ''' Returns the result for the first entry whose global name matches, or Nothing when no
        ''' name matches.
        ''' </summary>
        Public Function ReadQUADArray(ByVal Arrayname As String, Optional ByVal Offset As Integer = 0, Optional ByVal Anzahl As Integer = -1) As Long() Implements ScriptingInterfaces.Lannetec.IVDF.ReadQuadArray, FB_Interfaces.Lannetec.IVDF.ReadQuadArray
            Dim ArrayDef As ModGlobal.ht_ARRAY_Content_Structure
            Dim Gr As Integer
            Dim Pv As Integer
            For j As Integer = 0 To ModGlobal.ht_ARRAY.Count - 1
                ArrayDef = DirectCast(ModGlobal.ht_ARRAY.Item(j), ModGlobal.ht_ARRAY_Content_Structure)
                Gr = ArrayDef.GR
                Pv = ArrayDef.PV
                If VDF(Gr, Pv).GlobalName.Trim.ToLower = Arrayname.ToLower Then
                    Return ReadQUADArray(Gr, Pv, Offset, Anzahl)
                End If
            Next
            Return Nothing
        End Function

        ''' <summary>
        ''' Returns one Int64 element. An out-of-range Offset and a missing key both give 0, which
        ''' is the same as a stored 0.
        ''' </summary>
        Public Function ReadQUADArrayItem(ByVal Gr As Integer, ByVal PV As Integer, ByVal Offset As Integer) As Long Implements ScriptingInterfaces.Lannetec.IVDF.ReadQuadArrayItem, FB_Interfaces.Lannetec.IVDF.ReadQuadArrayItem
            Dim s As String = Format(Gr, "000") & Format(PV, "000")
            If ModGlobal.ht_ARRAY.ContainsKey(s) Then
                Dim Val As New ModGlobal.ht_ARRAY_Content_Structure
                Val = DirectCast(ModGlobal.ht_ARRAY.Item(s), ModGlobal.ht_ARRAY_Content_Structure)
                If Offset >= 0 And Offset < Val.INT64_ARRAY.Length Then
                    Return Val.INT64_ARRAY(Offset)
                Else
                    Return 0
                End If
            Else
                Return 0
            End If
        End Function

        ''' <summary>
        ''' The first matching name decides the result, and an unknown name gives 0.
        ''' </summary>
        Public Function ReadQUADArrayItem(ByVal Arrayname As String, ByVal Offset As Integer) As Long Implements ScriptingInterfaces.Lannetec.IVDF.ReadQuadArrayItem, FB_Interfaces.Lannetec.IVDF.ReadQuadArrayItem
            Dim ArrayDef As ModGlobal.ht_ARRAY_Content_Structure
            Dim Gr As Integer
            Dim Pv As Integer
            For j As Integer = 0 To ModGlobal.ht_ARRAY.Count - 1
                ArrayDef = DirectCast(ModGlobal.ht_ARRAY.Item(j), ModGlobal.ht_ARRAY_Content_Structure)
                Gr = ArrayDef.GR
                Pv = ArrayDef.PV
                If VDF(Gr, Pv).GlobalName.Trim.ToLower = Arrayname.ToLower Then
                    Return ReadQUADArrayItem(Gr, Pv, Offset)
                End If
            Next
            Return 0
        End Function

        ''' <summary>
        ''' Replaces or overlays INT64_ARRAY and then refreshes Timestamp. Nothing happens if the
        ''' key is missing.
        ''' </summary>
        Public Sub WriteQUADArray(ByVal Gr As Integer, ByVal PV As Integer, ByVal Values() As Long, Optional ByVal Offset As Integer = 0, Optional ByVal Writemode As Integer = 0) Implements ScriptingInterfaces.Lannetec.IVDF.WriteQuadArray, FB_Interfaces.Lannetec.IVDF.WriteQuadArray
            Dim s As String = Format(Gr, "000") & Format(PV, "000")
            If ModGlobal.ht_ARRAY.ContainsKey(s) Then
                Dim arf As New ModGlobal.ht_ARRAY_Content_Structure
                arf = DirectCast(ModGlobal.ht_ARRAY.Item(s), ModGlobal.ht_ARRAY_Content_Structure)
                ' With Offset 0 the stored array is replaced by Values as a whole, so the array
                ' takes on Values' length, whether that is longer or shorter.
                If Offset = 0 Then
                    arf.INT64_ARRAY = Values
                Else
                    Try
                        ' With a non-zero Offset, Values is copied into the existing array. For a
                        ' length of 5, Offset 3 with two values fills indices 3 and 4. Three
                        ' values would run past the end, so Array.Copy throws before copying
                        ' anything, the exception is swallowed, and the array stays unchanged.
                        Array.Copy(Values, 0, arf.INT64_ARRAY, Offset, Values.Length)
                    Catch ex As Exception
                    End Try
                End If
                ' Timestamp is refreshed and the record is stored back even when the copy above
                ' failed.
                arf.Timestamp = Now
                SyncLock ModGlobal.ht_ARRAY
                    ModGlobal.ht_ARRAY.Item(s) = arf
                End SyncLock
            End If
        End Sub
    End Class

End Class
