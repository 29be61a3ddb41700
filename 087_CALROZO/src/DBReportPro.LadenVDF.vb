' Reads the per-variable arrays held in ht_ARRAY into the chart series (pr_values,
' pr_stringValues) or into semicolon-separated table rows, depending on pr_view, and also measures
' the longest such array and formats timestamps for the active database system. Each displayed
' slot index is mapped through pr_pvHashKeys to a key in ht_ARRAY. ModGlobal.VDF(GR,
' PV).VariablenTyp then decides which typed array of the entry is read. In the diagram path the
' values can be averaged in blocks, and per-slot and overall minima and maxima are widened. In the
' table path the sequence is OnTableBeginUpdate, then OnSetTableHeaders only when the headers
' changed, then OnAddTableItems, then OnTableEndUpdate.
Imports System.Threading
Imports CALROZO.ModLOGGING
Imports CALROZO.ModGlobal

Partial Public Class DBReportPro
	Inherits CSteuerelement


	''Hier sind alle die Members, die mit LoadDataVDF befüllt werden


    Private Sub LoadDataVDF(ByVal startIndex As Integer, ByVal recordCount As Integer, ByVal blockSize As Integer)
        ' a holds the slot index being processed, taken from pr_displayValues or pr_xMarking. b
        ' holds the last array index to read, clamped to the selected array's bounds.
        Dim a As Integer, b As Integer
        Dim cnt As Integer
        Dim dummy As Int32, pvHASHKey As String = Nothing

        Dim aztl_tmp As String()

        Dim hl_config As List(Of String)

        Dim b_gotNewHeaders As Boolean = False

        ' Holds the ht_ARRAY entry for the current slot. Its GR and PV pick the ModGlobal.VDF
        ' descriptor, and its typed arrays hold the data.
        Dim av_ht_ARRAY_Content As ht_ARRAY_Content_Structure
        Dim ax As Integer = 0
        ' Running sum and element count of the block being averaged in the diagram path. They are
        ' reset to the closing value and 1 each time a block is closed.
        Dim lastvaluesum As Single
        Dim lastvaluesum_c As Integer


        aztl_tmp = Nothing

        Try
			' Records the last index this request covers. For example, startIndex 100 with
			' recordCount 50 gives 149, and this is set even when nothing is loaded afterwards.
			pr_lastByteRead = startIndex + recordCount - 1

            ' With ht_ARRAY missing or empty, nothing is touched: neither series nor table rows
            ' are cleared.
            If Not ht_ARRAY Is Nothing Then
                '' alle bytes checken
                If ht_ARRAY.Count > 0 Then
                    Select Case pr_view
                        ' The diagram path fills one Single series per displayed slot. It
                        ' optionally averages every blockSize consecutive samples into a single
                        ' point.
                        Case DBReportView.Diagram
                            '' nur die keys lesen
                            For x As Integer = 0 To pr_displayValues.Length
                                ' The loop runs one index past the end of pr_displayValues. That
                                ' extra pass loads the slot named by pr_xMarking, so the x-axis
                                ' series is loaded alongside the displayed ones.
                                If x < pr_displayValues.Length Then
                                    a = pr_displayValues(x)
                                Else
                                    a = pr_xMarking
                                End If
                                ' Slots outside 0 to MAX_ABSOLUT - 1 are skipped silently, which
                                ' also keeps pr_pvHashKeys and pr_values from being indexed out of
                                ' range.
                                If a >= 0 AndAlso a <= MAX_ABSOLUT - 1 Then
                                    pvHASHKey = pr_pvHashKeys(a)

                                    ' Only slots with a non-empty key that is present in ht_ARRAY
                                    ' are loaded. For any other slot, its previous series is left
                                    ' as it was.
                                    If Not pvHASHKey Is Nothing AndAlso pvHASHKey <> String.Empty AndAlso ht_ARRAY.ContainsKey(pvHASHKey) Then
                                        av_ht_ARRAY_Content = CType(ht_ARRAY(pvHASHKey), ht_ARRAY_Content_Structure)

                                        ' The series is created on first use and otherwise
                                        ' emptied, so each call replaces the slot's data instead
                                        ' of appending to it. A string list is only cleared here,
                                        ' never created.
                                        If pr_values(a) Is Nothing Then pr_values(a) = New ThreadSafeList(Of Single) Else pr_values(a).Clear()
                                        If Not pr_stringValues(a) Is Nothing Then pr_stringValues(a).Clear()

                                        ' With blockSize 0 or 1, every sample in the range is
                                        ' copied as is (the Else branch). Larger values switch to
                                        ' block averaging, where Mod blockSize is then always well
                                        ' defined.
                                        If blockSize > 1 Then
                                            cnt = 0
                                            lastvaluesum = 0
                                            lastvaluesum_c = 0
                                            dummy = CInt(blockSize / 2)

                                            ' VariablenTyp decides which typed array of the entry
                                            ' is read. Codes 8, 9, 12, 13 and 14 use INT_ARRAY, 15
                                            ' and 18 use DOUBLE_ARRAY, 17 uses INT64_ARRAY, and 16
                                            ' uses STRING_Array. Any other code loads nothing, but
                                            ' the series has already been cleared.
                                            Select Case ModGlobal.VDF(av_ht_ARRAY_Content.GR, av_ht_ARRAY_Content.PV).VariablenTyp
                                                Case 8, 9, 12, 13, 14
                                                    '' integer types

                                                    If recordCount > 0 Then
                                                        '' wenn dannween größer als av_maxAdresse_a(a) dann
                                                        '' nimm lastbyteread bis av_maxAdresse_a(a) (lokaler wert)
                                                        b = Math.Min(startIndex + recordCount - 1, av_ht_ARRAY_Content.INT_ARRAY.Length - 1)
                                                    Else
                                                        ' A recordCount of zero or less means read from
                                                        ' startIndex to the end of the array. For example,
                                                        ' startIndex 10 with recordCount 20 over 25 elements
                                                        ' gives b = 24.
                                                        b = av_ht_ARRAY_Content.INT_ARRAY.Length - 1
                                                    End If

                                                    ' The range is read only if startIndex lies inside
                                                    ' the array and b is not before it. A startIndex of
                                                    ' 30 over 25 elements therefore leaves the series
                                                    ' empty.
                                                    If startIndex < av_ht_ARRAY_Content.INT_ARRAY.Length AndAlso b < av_ht_ARRAY_Content.INT_ARRAY.Length AndAlso b >= startIndex Then
                                                        For y As Integer = startIndex To b
                                                            ' A block is closed at every blockSize-th index
                                                            ' after startIndex. With startIndex 10 and blockSize
                                                            ' 4 this happens at y = 14, 18, 22 and so on. The
                                                            ' value at a closing index starts the sum of the
                                                            ' next block.
                                                            If y > startIndex AndAlso (y - startIndex) Mod blockSize = 0 Then
                                                                '' Wert der vor blocksize-Zyklen reingekommen ist für den Durchschnittswert speichern
                                                                '' falls das letzte element ein ganzes blocksize elemente ausmacht
                                                                '' ist lastvaluesum=0
                                                                Try
                                                                    ' The block average is the sum over the count. For
                                                                    ' example, with startIndex 0, blockSize 3 and values
                                                                    ' 2, 4, 6, 8, the closing index 3 adds (2 + 4 + 6) /
                                                                    ' 3 = 4, and the sum restarts at 8 with a count of
                                                                    ' 1.
                                                                    lastvaluesum = lastvaluesum / lastvaluesum_c
                                                                    pr_values(a).Add(lastvaluesum)

                                                                    If lastvaluesum < pr_minValues(a) Then pr_minValues(a) = lastvaluesum
                                                                    If lastvaluesum > pr_maxValues(a) Then pr_maxValues(a) = lastvaluesum

                                                                Catch
                                                                    ' If forming or storing the average fails, a 0 is
                                                                    ' appended instead, so the series still gets one
                                                                    ' point for this block.
                                                                    pr_values(a).Add(0)
                                                                End Try

                                                                ' Sum and count restart here with the closing value,
                                                                ' so the next block averages only its own values.
                                                                lastvaluesum = av_ht_ARRAY_Content.INT_ARRAY(y)
                                                                lastvaluesum_c = 1
                                                            Else
                                                                Try
                                                                    ' Values between closing indices are added to the
                                                                    ' running sum. If adding fails, the sum is reset to
                                                                    ' 0 but the count is kept.
                                                                    lastvaluesum += av_ht_ARRAY_Content.INT_ARRAY(y)
                                                                    lastvaluesum_c += 1
                                                                Catch
                                                                    lastvaluesum = 0
                                                                End Try
                                                            End If
                                                        Next

                                                        '' falls das letzte element übrig ist, dieses muss trotzdem
                                                        '' reingeblockt werden
                                                        If lastvaluesum_c <> 0 Then
                                                            ' After the loop, the remaining block adds a single
                                                            ' point: the last element of the whole array, not
                                                            ' the average of the remaining values. Minima and
                                                            ' maxima are not updated for this point.
                                                            pr_values(a).Add(av_ht_ARRAY_Content.INT_ARRAY(av_ht_ARRAY_Content.INT_ARRAY.Length - 1))
                                                        End If
                                                    End If

                                                ' Same block logic as the integer case, but read
                                                ' from DOUBLE_ARRAY. Each value is stored as a
                                                ' Single when it is added to the series.
                                                Case 15, 18
                                                    '' double

                                                    If recordCount > 0 Then
                                                        '' wenn dannween größer als av_maxAdresse_a(a) dann
                                                        '' nimm lastbyteread bis av_maxAdresse_a(a) (lokaler wert)
                                                        b = Math.Min(startIndex + recordCount - 1, av_ht_ARRAY_Content.DOUBLE_ARRAY.Length - 1)
                                                    Else
                                                        b = av_ht_ARRAY_Content.DOUBLE_ARRAY.Length - 1
                                                    End If

                                                    If startIndex < av_ht_ARRAY_Content.DOUBLE_ARRAY.Length AndAlso b < av_ht_ARRAY_Content.DOUBLE_ARRAY.Length AndAlso b >= startIndex Then

                                                        For y As Integer = startIndex To b
                                                            ' A block closes when (y - startIndex) is a positive
                                                            ' multiple of blockSize. The closing value then
                                                            ' starts the next block's sum.
                                                            If y > startIndex AndAlso (y - startIndex) Mod blockSize = 0 Then
                                                                '' Wert der vor blocksize-Zyklen reingekommen ist für den Durchschnittswert speichern
                                                                Try
                                                                    lastvaluesum = lastvaluesum / lastvaluesum_c
                                                                    pr_values(a).Add(lastvaluesum)

                                                                    If lastvaluesum < pr_minValues(a) Then pr_minValues(a) = lastvaluesum
                                                                    If lastvaluesum > pr_maxValues(a) Then pr_maxValues(a) = lastvaluesum

                                                                Catch
                                                                    pr_values(a).Add(0)
                                                                End Try

                                                                lastvaluesum = av_ht_ARRAY_Content.DOUBLE_ARRAY(y)
                                                                lastvaluesum_c = 1
                                                            Else
                                                                Try
                                                                    lastvaluesum += av_ht_ARRAY_Content.DOUBLE_ARRAY(y)
                                                                    lastvaluesum_c += 1
                                                                Catch
                                                                    lastvaluesum = 0
                                                                End Try
                                                            End If
                                                        Next


                                                        '' falls das letzte element übrig ist, dieses muss trotzdem
                                                        '' reingeblockt werden
                                                        If lastvaluesum_c <> 0 Then
                                                            pr_values(a).Add(av_ht_ARRAY_Content.DOUBLE_ARRAY(av_ht_ARRAY_Content.DOUBLE_ARRAY.Length - 1))
                                                        End If
                                                    End If

                                                ' Same block logic over INT64_ARRAY. The Int64
                                                ' values are summed and stored as Single.
                                                Case 17
                                                    '' int64
                                                    If recordCount > 0 Then
                                                        '' wenn dannween größer als av_maxAdresse_a(a) dann
                                                        '' nimm lastbyteread bis av_maxAdresse_a(a) (lokaler wert)
                                                        b = Math.Min(startIndex + recordCount - 1, av_ht_ARRAY_Content.INT64_ARRAY.Length - 1)
                                                    Else
                                                        b = av_ht_ARRAY_Content.INT64_ARRAY.Length - 1
                                                    End If

                                                    If startIndex < av_ht_ARRAY_Content.INT64_ARRAY.Length AndAlso b < av_ht_ARRAY_Content.INT64_ARRAY.Length AndAlso b >= startIndex Then

                                                        For y As Integer = startIndex To b
                                                            If y > startIndex AndAlso (y - startIndex) Mod blockSize = 0 Then
                                                                Try
                                                                    lastvaluesum = lastvaluesum / lastvaluesum_c
                                                                    pr_values(a).Add(lastvaluesum)

                                                                    If lastvaluesum < pr_minValues(a) Then pr_minValues(a) = lastvaluesum
                                                                    If lastvaluesum > pr_maxValues(a) Then pr_maxValues(a) = lastvaluesum

                                                                Catch
                                                                    pr_values(a).Add(0)
                                                                End Try

                                                                '' Wert der vor blocksize-Zyklen reingekommen ist für den Durchschnittswert speichern
                                                                lastvaluesum = av_ht_ARRAY_Content.INT64_ARRAY(y)
                                                                lastvaluesum_c = 1
                                                            Else
                                                                Try
                                                                    lastvaluesum += av_ht_ARRAY_Content.INT64_ARRAY(y)
                                                                    lastvaluesum_c += 1
                                                                Catch
                                                                    lastvaluesum = 0
                                                                End Try
                                                            End If
                                                        Next

                                                        '' falls das letzte element übrig ist, dieses muss trotzdem
                                                        '' reingeblockt werden
                                                        If lastvaluesum_c <> 0 Then
                                                            pr_values(a).Add(av_ht_ARRAY_Content.INT64_ARRAY(av_ht_ARRAY_Content.INT64_ARRAY.Length - 1))
                                                        End If
                                                    End If

                                                ' Strings are not averaged. At each closing index,
                                                ' only the string at that index is appended.
                                                Case 16
                                                    '' String

                                                    If recordCount > 0 Then
                                                        '' wenn dannween größer als av_maxAdresse_a(a) dann
                                                        '' nimm lastbyteread bis av_maxAdresse_a(a) (lokaler wert)
                                                        b = Math.Min(startIndex + recordCount - 1, av_ht_ARRAY_Content.STRING_Array.Length - 1)
                                                    Else
                                                        b = av_ht_ARRAY_Content.STRING_Array.Length - 1
                                                    End If

                                                    If startIndex < av_ht_ARRAY_Content.STRING_Array.Length AndAlso b < av_ht_ARRAY_Content.STRING_Array.Length AndAlso b >= startIndex Then

                                                        For y As Integer = startIndex To b
                                                            ' With startIndex 0 and blockSize 4, the strings at
                                                            ' indices 4, 8, 12 and so on are kept. Index 0 and
                                                            ' the final partial block add nothing.
                                                            If y > startIndex AndAlso (y - startIndex) Mod blockSize = 0 Then
                                                                pr_stringValues(a).Add(av_ht_ARRAY_Content.STRING_Array(y))
                                                            End If
                                                        Next
                                                    End If
                                            End Select
                                        Else
                                            ' Unblocked path: every element from startIndex to b
                                            ' is copied into the slot's list, and the numeric
                                            ' cases widen the slot's minimum and maximum as they
                                            ' go.
                                            Select Case ModGlobal.VDF(av_ht_ARRAY_Content.GR, av_ht_ARRAY_Content.PV).VariablenTyp
                                                Case 8, 9, 12, 13, 14
                                                    '' integer types

                                                    If recordCount > 0 Then
                                                        '' wenn dannween größer als av_maxAdresse_a(a) dann
                                                        '' nimm lastbyteread bis av_maxAdresse_a(a) (lokaler wert)
                                                        b = Math.Min(startIndex + recordCount - 1, av_ht_ARRAY_Content.INT_ARRAY.Length - 1)
                                                    Else
                                                        b = av_ht_ARRAY_Content.INT_ARRAY.Length - 1
                                                    End If

                                                    If startIndex < av_ht_ARRAY_Content.INT_ARRAY.Length AndAlso b < av_ht_ARRAY_Content.INT_ARRAY.Length AndAlso b >= startIndex Then

                                                        For y As Integer = startIndex To b
                                                            ' Integer samples are stored as Single.
                                                            pr_values(a).Add(av_ht_ARRAY_Content.INT_ARRAY(y))

                                                            ' Per-slot minima and maxima are only ever lowered
                                                            ' or raised here, never reset. Values from earlier
                                                            ' loads therefore still bound the new ones.
                                                            If av_ht_ARRAY_Content.INT_ARRAY(y) < pr_minValues(a) Then pr_minValues(a) = av_ht_ARRAY_Content.INT_ARRAY(y)

                                                            If av_ht_ARRAY_Content.INT_ARRAY(y) > pr_maxValues(a) Then pr_maxValues(a) = av_ht_ARRAY_Content.INT_ARRAY(y)
                                                        Next
                                                    End If

                                                Case 15, 18
                                                    '' double
                                                    If recordCount > 0 Then
                                                        '' wenn dannween größer als av_maxAdresse_a(a) dann
                                                        '' nimm lastbyteread bis av_maxAdresse_a(a) (lokaler wert)
                                                        b = Math.Min(startIndex + recordCount - 1, av_ht_ARRAY_Content.DOUBLE_ARRAY.Length - 1)
                                                    Else
                                                        b = av_ht_ARRAY_Content.DOUBLE_ARRAY.Length - 1
                                                    End If

                                                    If startIndex < av_ht_ARRAY_Content.DOUBLE_ARRAY.Length AndAlso b < av_ht_ARRAY_Content.DOUBLE_ARRAY.Length AndAlso b >= startIndex Then

                                                        For y As Integer = startIndex To b
                                                            ' Double samples are narrowed to Single when added.
                                                            ' The minimum and maximum comparisons below use the
                                                            ' unnarrowed double value.
                                                            pr_values(a).Add(av_ht_ARRAY_Content.DOUBLE_ARRAY(y))

                                                            If av_ht_ARRAY_Content.DOUBLE_ARRAY(y) < pr_minValues(a) Then pr_minValues(a) = av_ht_ARRAY_Content.DOUBLE_ARRAY(y)

                                                            If av_ht_ARRAY_Content.DOUBLE_ARRAY(y) > pr_maxValues(a) Then pr_maxValues(a) = av_ht_ARRAY_Content.DOUBLE_ARRAY(y)
                                                        Next
                                                    End If

                                                Case 17
                                                    '' int64
                                                    If recordCount > 0 Then
                                                        '' wenn dannween größer als av_maxAdresse_a(a) dann
                                                        '' nimm lastbyteread bis av_maxAdresse_a(a) (lokaler wert)
                                                        b = Math.Min(startIndex + recordCount - 1, av_ht_ARRAY_Content.INT64_ARRAY.Length - 1)
                                                    Else
                                                        b = av_ht_ARRAY_Content.INT64_ARRAY.Length - 1
                                                    End If

                                                    If startIndex < av_ht_ARRAY_Content.INT64_ARRAY.Length AndAlso b < av_ht_ARRAY_Content.INT64_ARRAY.Length AndAlso b >= startIndex Then

                                                        For y As Integer = startIndex To b
                                                            ' Int64 samples go into the Single series. The
                                                            ' comparisons below read the array value again for
                                                            ' each check.
                                                            pr_values(a).Add(av_ht_ARRAY_Content.INT64_ARRAY(y))

                                                            If av_ht_ARRAY_Content.INT64_ARRAY(y) < pr_minValues(a) Then pr_minValues(a) = av_ht_ARRAY_Content.INT64_ARRAY(y)

                                                            If av_ht_ARRAY_Content.INT64_ARRAY(y) > pr_maxValues(a) Then pr_maxValues(a) = av_ht_ARRAY_Content.INT64_ARRAY(y)
                                                        Next
                                                    End If

                                                Case 16
                                                    '' String
                                                    If recordCount > 0 Then
                                                        '' wenn dannween größer als av_maxAdresse_a(a) dann
                                                        '' nimm lastbyteread bis av_maxAdresse_a(a) (lokaler wert)
                                                        b = Math.Min(startIndex + recordCount - 1, av_ht_ARRAY_Content.STRING_Array.Length - 1)
                                                    Else
                                                        b = av_ht_ARRAY_Content.STRING_Array.Length - 1
                                                    End If

                                                    If startIndex < av_ht_ARRAY_Content.STRING_Array.Length AndAlso b < av_ht_ARRAY_Content.STRING_Array.Length AndAlso b >= startIndex Then

                                                        For y As Integer = startIndex To b
                                                            ' Strings are appended in full order. Numeric minima
                                                            ' and maxima are untouched for string variables, but
                                                            ' the overall minimum and maximum below are still
                                                            ' compared against the slot's stored values.
                                                            pr_stringValues(a).Add(av_ht_ARRAY_Content.STRING_Array(y))
                                                        Next
                                                    End If
                                            End Select
                                        End If

                                        ' The overall minimum follows the slot minima only when
                                        ' MinAdresse.BitAnzahl is zero or below. Otherwise
                                        ' pr_minValue is not changed here.
                                        If MinAdresse.BitAnzahl <= 0 AndAlso pr_minValues(a) < pr_minValue Then
                                            pr_minValue = pr_minValues(a)
                                        End If

                                        ' The same rule applies to the overall maximum, using
                                        ' MaxAdresse.BitAnzahl.
                                        If MaxAdresse.BitAnzahl <= 0 AndAlso pr_maxValues(a) > pr_maxValue Then
                                            pr_maxValue = pr_maxValues(a)
                                        End If

                                    End If
                                End If
                            Next

                        ' The table path ignores startIndex, recordCount and blockSize. It loads
                        ' every element of each displayed variable and builds one text row per
                        ' array index.
                        Case DBReportView.Table

                            ' Counts the columns that pass the key check. The second pass below
                            ' uses this count to leave out the separator after the last column.
                            Dim ai_displayValuesCnt As Integer = 0
                            ' Largest array length among the displayed variables, which becomes
                            ' the number of table rows. It stays 0 if no variable qualifies.
                            Dim ai_maxArrayLengthForConfig As Integer = 0

                            ' Column headers are collected in the same order as the columns that
                            ' are later written into the rows.
                            hl_config = New List(Of String)

                            '' nur daten lesen, alle zeiten vergleichen
                            For y As Integer = 0 To pr_displayValues.Length - 1

                                ' Unlike the diagram path, this loop stops at the last display
                                ' entry, so pr_xMarking is not included as a column.
                                a = pr_displayValues(y)

                                If a >= 0 AndAlso a <= MAX_ABSOLUT - 1 Then
                                    pvHASHKey = pr_pvHashKeys(a)

                                    If Not pvHASHKey Is Nothing AndAlso pvHASHKey <> String.Empty AndAlso ht_ARRAY.ContainsKey(pvHASHKey) Then
                                        ai_displayValuesCnt += 1

                                        av_ht_ARRAY_Content = CType(ht_ARRAY(pvHASHKey), ht_ARRAY_Content_Structure)

                                        If pr_values(a) Is Nothing Then pr_values(a) = New ThreadSafeList(Of Single) Else pr_values(a).Clear()
                                        If Not pr_stringValues(a) Is Nothing Then pr_stringValues(a).Clear()

                                        ' The header is the variable's GlobalName when one is set.
                                        ' Otherwise it is built from GR and PV.
                                        If Not ModGlobal.VDF(av_ht_ARRAY_Content.GR, av_ht_ARRAY_Content.PV).GlobalName Is Nothing AndAlso ModGlobal.VDF(av_ht_ARRAY_Content.GR, av_ht_ARRAY_Content.PV).GlobalName <> String.Empty Then
                                            hl_config.Add(ModGlobal.VDF(av_ht_ARRAY_Content.GR, av_ht_ARRAY_Content.PV).GlobalName)
                                        Else
                                            ' GR and PV are zero-padded to three digits, for
                                            ' example GR 3 and PV 17 give "003/017".
                                            hl_config.Add(Format(av_ht_ARRAY_Content.GR, "000") & "/" & Format(av_ht_ARRAY_Content.PV, "000"))
                                        End If

                                        ' The whole array is copied into the slot's list so the
                                        ' series matches the table, and the longest length seen so
                                        ' far is tracked.
                                        Select Case ModGlobal.VDF(av_ht_ARRAY_Content.GR, av_ht_ARRAY_Content.PV).VariablenTyp
                                            Case 8, 9, 12, 13, 14
                                                ' The length is compared only when the array exists.
                                                ' The loop below reads Length without that check.
                                                If Not av_ht_ARRAY_Content.INT_ARRAY Is Nothing AndAlso av_ht_ARRAY_Content.INT_ARRAY.Length > ai_maxArrayLengthForConfig Then
                                                    ai_maxArrayLengthForConfig = av_ht_ARRAY_Content.INT_ARRAY.Length
                                                End If

                                                For x As Integer = 0 To av_ht_ARRAY_Content.INT_ARRAY.Length - 1
                                                    pr_values(a).Add(av_ht_ARRAY_Content.INT_ARRAY(x))
                                                Next

                                            Case 15, 18
                                                If Not av_ht_ARRAY_Content.DOUBLE_ARRAY Is Nothing AndAlso av_ht_ARRAY_Content.DOUBLE_ARRAY.Length > ai_maxArrayLengthForConfig Then
                                                    ai_maxArrayLengthForConfig = av_ht_ARRAY_Content.DOUBLE_ARRAY.Length
                                                End If

                                                For x As Integer = 0 To av_ht_ARRAY_Content.DOUBLE_ARRAY.Length - 1
                                                    pr_values(a).Add(av_ht_ARRAY_Content.DOUBLE_ARRAY(x))
                                                Next

                                            Case 17
                                                If Not av_ht_ARRAY_Content.INT64_ARRAY Is Nothing AndAlso av_ht_ARRAY_Content.INT64_ARRAY.Length > ai_maxArrayLengthForConfig Then
                                                    ai_maxArrayLengthForConfig = av_ht_ARRAY_Content.INT64_ARRAY.Length
                                                End If

                                                For x As Integer = 0 To av_ht_ARRAY_Content.INT64_ARRAY.Length - 1
                                                    pr_values(a).Add(av_ht_ARRAY_Content.INT64_ARRAY(x))
                                                Next

                                            Case 16
                                                If Not av_ht_ARRAY_Content.STRING_Array Is Nothing AndAlso av_ht_ARRAY_Content.STRING_Array.Length > ai_maxArrayLengthForConfig Then
                                                    ai_maxArrayLengthForConfig = av_ht_ARRAY_Content.STRING_Array.Length
                                                End If

                                                For x As Integer = 0 To av_ht_ARRAY_Content.STRING_Array.Length - 1
                                                    pr_stringValues(a).Add(av_ht_ARRAY_Content.STRING_Array(x))
                                                Next
                                        End Select
                                    End If
                                End If
                            Next

                            ' Announces the table update before the row buffer, headers and rows
                            ' are changed. OnTableEndUpdate closes it at the end of this path.
                            OnTableBeginUpdate()

                            ' The row buffer is created on first use and reused afterwards.
                            If pr_stringTableItems Is Nothing Then pr_stringTableItems = New List(Of String)

                            ' The buffer is grown or shrunk to exactly ai_maxArrayLengthForConfig
                            ' rows. For example, 3 existing rows with a longest array of 5 add 2
                            ' empty rows, and 0 qualifying variables remove every row.
                            If ai_maxArrayLengthForConfig > pr_stringTableItems.Count Then
                                For x As Integer = pr_stringTableItems.Count To ai_maxArrayLengthForConfig - 1
                                    pr_stringTableItems.Add(String.Empty)
                                Next
                            ElseIf ai_maxArrayLengthForConfig < pr_stringTableItems.Count Then
                                pr_stringTableItems.RemoveRange(ai_maxArrayLengthForConfig, pr_stringTableItems.Count - ai_maxArrayLengthForConfig)
                            End If


                            ' Every row is blanked so the columns below can be appended to it from
                            ' scratch.
                            For x As Integer = 0 To pr_stringTableItems.Count - 1
                                pr_stringTableItems(x) = String.Empty
                            Next

                            ' A snapshot of the collected headers, used both for the comparison
                            ' and as the new header array.
                            aztl_tmp = hl_config.ToArray

                            '' herausfinden ob neue spaltenbeschriftungen anders sind
                            '' bzw. auch ob tatsaechlich datensaetze enthalten sind

                            If pr_TableHeaders Is Nothing OrElse pr_TableHeaders.Length <> hl_config.Count Then
                                ' A missing header array or a different column count always counts
                                ' as a header change.
                                b_gotNewHeaders = True
                            Else
                                ' Headers are compared by position and ignoring case. The first
                                ' difference triggers a header update, so a change in letter case
                                ' alone does not.
                                For fm_i As Integer = 0 To Math.Min(aztl_tmp.Length, MAX_ABSOLUT) - 1
                                    If String.Compare(aztl_tmp(fm_i), pr_TableHeaders(fm_i), True) <> 0 Then
                                        b_gotNewHeaders = True
                                        Exit For
                                    End If
                                Next
                            End If

                            ' OnSetTableHeaders is raised only when the headers actually changed,
                            ' which avoids rebuilding the columns on every load.
                            If b_gotNewHeaders Then
                                pr_TableHeaders = aztl_tmp
                                OnSetTableHeaders()
                            End If

                            '' daten in die spalten schreiben, mit null auffüllen
                            '' wenn keine daten oder neu schreiben

                            For p As Integer = 0 To pr_displayValues.Length - 1
                                ' This second pass applies the same slot and key checks as the
                                ' first, so the columns keep their header order and ax reaches
                                ' ai_displayValuesCnt - 1 at the last column.
                                a = pr_displayValues(p)
                                '' checken ob key vorhanden
                                If a >= 0 AndAlso a <= MAX_ABSOLUT - 1 Then
                                    pvHASHKey = pr_pvHashKeys(a)

                                    If Not pvHASHKey Is Nothing AndAlso pvHASHKey <> String.Empty AndAlso ht_ARRAY.ContainsKey(pvHASHKey) Then
                                        av_ht_ARRAY_Content = CType(ht_ARRAY(pvHASHKey), ht_ARRAY_Content_Structure)

                                        ' Each column appends its value to every row. For example,
                                        ' columns of lengths 3 and 1 produce the rows "5;7", "6;"
                                        ' and "8;".
                                        Select Case ModGlobal.VDF(av_ht_ARRAY_Content.GR, av_ht_ARRAY_Content.PV).VariablenTyp
                                            Case 8, 9, 12, 13, 14
                                                '' integer
                                                For x As Integer = 0 To pr_stringTableItems.Count - 1
                                                    ' Rows beyond this variable's own array get no
                                                    ' value, which leaves an empty cell between the
                                                    ' separators.
                                                    If av_ht_ARRAY_Content.INT_ARRAY.Length > x Then
                                                        pr_stringTableItems(x) &= av_ht_ARRAY_Content.INT_ARRAY(x).ToString
                                                    End If

                                                    ' A separator follows every column except the last
                                                    ' counted one, so rows have no trailing semicolon.
                                                    If ax < ai_displayValuesCnt - 1 Then
                                                        pr_stringTableItems(x) &= ";"
                                                    End If
                                                Next

                                            Case 15, 18
                                                ' These branches walk every row. Rows past the end
                                                ' of the variable's own array get only the
                                                ' separator.
                                                For x As Integer = 0 To pr_stringTableItems.Count - 1
                                                    If av_ht_ARRAY_Content.DOUBLE_ARRAY.Length > x Then
                                                        pr_stringTableItems(x) &= av_ht_ARRAY_Content.DOUBLE_ARRAY(x).ToString
                                                    End If

                                                    If ax < ai_displayValuesCnt - 1 Then
                                                        pr_stringTableItems(x) &= ";"
                                                    End If
                                                Next

                                            Case 17
                                                For x As Integer = 0 To pr_stringTableItems.Count - 1
                                                    If av_ht_ARRAY_Content.INT64_ARRAY.Length > x Then
                                                        pr_stringTableItems(x) &= av_ht_ARRAY_Content.INT64_ARRAY(x).ToString
                                                    End If

                                                    If ax < ai_displayValuesCnt - 1 Then
                                                        pr_stringTableItems(x) &= ";"
                                                    End If
                                                Next

                                            Case 16
                                                For x As Integer = 0 To pr_stringTableItems.Count - 1
                                                    If av_ht_ARRAY_Content.STRING_Array.Length > x Then
                                                        pr_stringTableItems(x) &= av_ht_ARRAY_Content.STRING_Array(x).ToString
                                                    End If

                                                    If ax < ai_displayValuesCnt - 1 Then
                                                        pr_stringTableItems(x) &= ";"
                                                    End If
                                                Next
                                        End Select

                                        ' ax advances only for columns that were written, keeping
                                        ' it in step with ai_displayValuesCnt.
                                        ax += 1
                                    End If
                                End If
                            Next

                            ' The finished rows are handed over through OnAddTableItems, and the
                            ' buffer is emptied right afterwards.
                            OnAddTableItems()

                            ' Clearing the buffer means the next call resizes it up from zero
                            ' rows.
                            If Not pr_stringTableItems Is Nothing Then pr_stringTableItems.Clear()

                            ' Closes the update opened by OnTableBeginUpdate. If an exception is
                            ' thrown earlier, this call and OnAddTableItems are skipped.
                            OnTableEndUpdate()
                    End Select
                End If
            End If

        Catch ex As ThreadAbortException
        Catch ex As Exception
            ' Any other failure, including one in the middle of a series or the table, is only
            ' logged with its message. The data loaded up to that point stays in place.
            Call DB_Logging(GetErrorSourceString() & " LoadDataVDF() ", ex.Message)
        Finally
            ' Local references are dropped in every case. hl_config exists only in the table path
            ' and is emptied before it is released.
            aztl_tmp = Nothing
            pvHASHKey = Nothing

            av_ht_ARRAY_Content = Nothing

            If Not hl_config Is Nothing Then
                hl_config.Clear()
                hl_config = Nothing
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Returns the largest array length among the displayed variables whose keys are present in
    ''' ht_ARRAY, choosing the array by VariablenTyp as LoadDataVDF does. It returns 0 when ht_ARRAY
    ''' is missing or empty or when no slot qualifies. After a logged exception, it returns the
    ''' largest length found up to that point.
    ''' </summary>
    Private Function GetMaxArrayLength() As Integer
        Dim v As Integer
        Dim a As Integer
        Dim pvHASHKey As String = Nothing
        Dim av_ht_ARRAY_Content As ht_ARRAY_Content_Structure

        Try
            '' sucht die anzahl der werte höchste zahl von GetMaxArrayLength
            If Not ht_ARRAY Is Nothing Then
                If ht_ARRAY.Count > 0 Then

                    ' Unlike the diagram load, only the entries of pr_displayValues are checked
                    ' here, without pr_xMarking.
                    For z As Integer = 0 To pr_displayValues.Length - 1

                        a = pr_displayValues(z)

                        If a >= 0 AndAlso a <= MAX_ABSOLUT - 1 Then
                            pvHASHKey = pr_pvHashKeys(a)

                            If Not pvHASHKey Is Nothing AndAlso pvHASHKey <> String.Empty AndAlso ht_ARRAY.ContainsKey(pvHASHKey) Then
                                av_ht_ARRAY_Content = CType(ht_ARRAY(pvHASHKey), ht_ARRAY_Content_Structure)

                                ' Null arrays are skipped. An unknown VariablenTyp leaves the
                                ' current maximum unchanged.
                                Select Case ModGlobal.VDF(av_ht_ARRAY_Content.GR, av_ht_ARRAY_Content.PV).VariablenTyp
                                    Case 8, 9, 12, 13, 14
                                        If Not av_ht_ARRAY_Content.INT_ARRAY Is Nothing AndAlso av_ht_ARRAY_Content.INT_ARRAY.Length > v Then
                                            v = av_ht_ARRAY_Content.INT_ARRAY.Length
                                        End If

                                    Case 15, 18
                                        If Not av_ht_ARRAY_Content.DOUBLE_ARRAY Is Nothing AndAlso av_ht_ARRAY_Content.DOUBLE_ARRAY.Length > v Then
                                            v = av_ht_ARRAY_Content.DOUBLE_ARRAY.Length
                                        End If

                                    Case 17
                                        If Not av_ht_ARRAY_Content.INT64_ARRAY Is Nothing AndAlso av_ht_ARRAY_Content.INT64_ARRAY.Length > v Then
                                            v = av_ht_ARRAY_Content.INT64_ARRAY.Length
                                        End If

                                    Case 16
                                        If Not av_ht_ARRAY_Content.STRING_Array Is Nothing AndAlso av_ht_ARRAY_Content.STRING_Array.Length > v Then
                                            v = av_ht_ARRAY_Content.STRING_Array.Length
                                        End If
                                End Select

                            End If
                        End If
                    Next
                End If
            End If

        Catch ex As ThreadAbortException
        Catch ex As Exception
            Call DB_Logging(GetErrorSourceString() & " getmaxArrayLength() ", ex.Message)
        Finally
            pvHASHKey = Nothing
            av_ht_ARRAY_Content = Nothing
        End Try

        ' v starts at 0 as an Integer local, so the result is never negative.
        Return v
    End Function

    ''' <summary>
    ''' Formats a timestamp as text for the database system of pr_DBConnection. Microsoft SQL Server
    ''' gets "yyyyMMdd HH:mm:ss" and MySQL gets "yyyy-MM-dd HH:mm:ss". Any other system gets
    ''' DateTime.ToString, whose layout follows the current culture.
    ''' </summary>
    Private Function DateTime2String(ByVal Datum_xpd As DateTime) As String
        Dim strReturnDT As String

        Select Case pr_DBConnection.DBMS
            Case DBMS.Microsoft_SQL_Server
                strReturnDT = String.Empty
                ' The date parts are joined without separators and followed by a 24-hour time,
                ' giving eight digits, a space and HH:mm:ss.
                strReturnDT = Format(Datum_xpd, "yyyy")
                strReturnDT &= Format(Datum_xpd, "MM")
                strReturnDT &= Format(Datum_xpd, "dd")
                strReturnDT &= " " & Format(Datum_xpd, "HH:mm:ss")

                Return strReturnDT

            Case DBMS.MySQL
                Dim strDate As String = String.Empty
                ' The same parts are used here, but joined with hyphens for the MySQL date layout.
                strDate = Format(Datum_xpd, "yyyy") & "-"
                strDate &= Format(Datum_xpd, "MM") & "-"
                strDate &= Format(Datum_xpd, "dd")
                strDate &= " " & Format(Datum_xpd, "HH:mm:ss")

                Return strDate

            Case Else
                ' Other systems get no fixed pattern, so the result can change with the culture
                ' settings of the machine.
                Return Datum_xpd.ToString
        End Select
    End Function

End Class
