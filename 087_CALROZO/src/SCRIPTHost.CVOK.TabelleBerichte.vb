' Exposes script-callable table and report operations through the nested CVOK class, and each
' interface method here is mapped to the matching member of both IVOK interfaces. Table calls find
' a CTabelle among fr.Controls by field number. They fill it from a string array, a CSV file or an
' XLSX file, or export its contents back to those formats. File reading and writing run on the
' calling thread, and only the table access itself goes through Invoke, which waits for and
' returns the result. Report calls find a DBReportPro through GetDBRepByFieldNo and set line
' colours, styles, modes, value counts, lines and the X axis. Each of these either runs its DG_
' worker directly or marks Bildwechsel.ScriptAktiv and queues the worker with BeginInvoke.
Partial Public Class SCRIPTHost

#Region "Interface IVOK"

    ''' <summary>
    ''' Zugriff auf die CALROZO-Script-Funktionen
    ''' </summary>
    Partial Public Class CVOK
        Implements ScriptingInterfaces.Lannetec.IVOK
        Implements FB_Interfaces.Lannetec.IVOK

#Region "Tabelle (Liste)"
        ''' <summary>
        ''' Returns the first CTabelle in fr.Controls whose Feldnummer equals Feldnr, or Nothing
        ''' when none matches. Only the direct entries of that collection are scanned, not nested
        ''' containers. Any exception, such as a failed cast to CSteuerelement, also yields Nothing,
        ''' so callers cannot tell an error from a missing table.
        ''' </summary>
        Private Function GetTabByFieldNr(Feldnr As Integer) As CTabelle
            Try
                Dim gef As CTabelle = Nothing
                For Each ctrl As Control In fr.Controls
                    If TypeOf (ctrl) Is CTabelle Then
                        ' The cast to CSteuerelement is what exposes Feldnummer; when field
                        ' numbers are duplicated, the loop stops at the earliest control in
                        ' collection order.
                        If CType(ctrl, CSteuerelement).Feldnummer = Feldnr Then
                            gef = ctrl
                            Exit For
                        End If
                    End If
                Next
                Return gef
            Catch ex As Exception
                Return Nothing
            End Try
        End Function

        ''' <summary>
        ''' Invoke runs DG_TABImport_Stringarray and hands its Integer code back to the script, so
        ''' the caller waits until the table has been loaded.
        ''' </summary>
        Public Function TABImport_Stringarray(fieldNr As Integer, ByRef TT As String(,), Optional rowHeight As Integer = 20, Optional rowHeaderWidth As Integer = 30, Optional columnWidth As Integer = 50, Optional fontName As String = "", Optional fontSize As Integer = 0, Optional alignment As Integer = 0, Optional fontStyle As Integer = 0, Optional UseHeaders As Boolean = True) As Integer Implements ScriptingInterfaces.Lannetec.IVOK.TABImport_StringArray, FB_Interfaces.Lannetec.IVOK.TABImport_StringArray
            ' außerhalb Centrl .NET-Formular UI-Thread ausführen
            ' Invoke any functionality dependent on the Windows command
            Return fr.Invoke(New DG_TYPE_TABImport_Stringarray(AddressOf DG_TABImport_Stringarray), fieldNr, TT, rowHeight, rowHeaderWidth, columnWidth, fontName, fontSize, alignment, fontStyle, UseHeaders)
        End Function
        ''' <summary>
        ''' Worker for TABImport_Stringarray: resolves or creates the table, then loads TT into it
        ''' through TabShowTable_IMPORT with the given row, column, font and alignment options.
        ''' Returns 0 after loading and -5 when TT is Nothing.
        ''' </summary>
        Public Function DG_TABImport_Stringarray(fieldNr As Integer, ByRef TT As String(,), Optional rowHeight As Integer = 20, Optional rowHeaderWidth As Integer = 30, Optional columnWidth As Integer = 50, Optional fontName As String = "", Optional fontSize As Integer = 0, Optional alignment As Integer = 0, Optional fontStyle As Integer = 0, Optional UseHeaders As Boolean = True) As Integer
            Dim rc As Integer = 0
            Dim gef As CTabelle = Nothing
            gef = GetTabByFieldNr(fieldNr)
            ' When no table carries this field number, a new CTabelle is created and initialised
            ' with position and size 1 before the data is loaded into it.
            If gef Is Nothing Then
                ' Tabelle erstmal einfügen
                Dim newLeft As Integer = 1
                Dim newTop As Integer = 1
                Dim newheight As Integer = 1
                Dim newWidth As Integer = 1
                gef = New CTabelle
                gef.TabInit(fieldNr, newLeft, newTop, newWidth, newheight)
            End If
            If gef IsNot Nothing Then
                ' A Nothing array is reported as -5 instead of being passed to
                ' TabShowTable_IMPORT.
                If Not TT Is Nothing Then
                    gef.TabShowTable_IMPORT(TT, rowHeight, rowHeaderWidth, columnWidth, fontName, fontSize, alignment, fontStyle, UseHeaders)
                Else
                    rc = -5
                End If
            Else
                rc = -4
            End If
            Return rc
        End Function

        ''' <summary>
        ''' Reads the file with Read_CSV using separator sTrenner and Encoder, then hands the
        ''' resulting array to TABImport_Stringarray. The file read therefore runs on the caller's
        ''' thread, and only the table update is invoked.
        ''' </summary>
        Public Function TABImport_CSV(fieldNr As Integer, Filename As String, Optional rowHeight As Integer = 20, Optional rowHeaderWidth As Integer = 30, Optional columnWidth As Integer = 50, Optional fontName As String = "", Optional fontSize As Integer = 0, Optional alignment As Integer = 0, Optional fontStyle As Integer = 0, Optional UseHeaders As Boolean = True, Optional sTrenner As String = ";", Optional Encoder As Integer = 0) As Integer Implements ScriptingInterfaces.Lannetec.IVOK.TABImport_CSV, FB_Interfaces.Lannetec.IVOK.TABImport_CSV
            Dim rc As Integer
            ' With the default sTrenner, fields are split at semicolons, so a line such as a;b;c
            ' yields three columns.
            Dim Tab As String(,) = Read_CSV(Filename, sTrenner, Encoder)
            If Tab IsNot Nothing Then
                rc = TABImport_Stringarray(fieldNr, Tab, rowHeight, rowHeaderWidth, columnWidth, fontName, fontSize, alignment, fontStyle, UseHeaders)
            Else
            End If
            Return rc
        End Function
        ''' <summary>
        ''' Accepts only a name ending in .xlsx in any letter case, or one with no extension, in
        ''' which case .XLSX is appended. For example, report becomes report.XLSX, while report.csv
        ''' gives Ext ".CSV" and returns 0 at once.
        ''' </summary>
        Public Function TABImport_XLSX(fieldNr As Integer, Filename As String, Optional TableName As String = "", Optional rowHeight As Integer = 20, Optional rowHeaderWidth As Integer = 30, Optional columnWidth As Integer = 50, Optional fontName As String = "", Optional fontSize As Integer = 0, Optional alignment As Integer = 0, Optional fontStyle As Integer = 0, Optional UseHeaders As Boolean = True) As Integer Implements ScriptingInterfaces.Lannetec.IVOK.TABImport_XLSX, FB_Interfaces.Lannetec.IVOK.TABImport_XLSX
            Dim rc As Integer
            ' ToUpper makes the comparison case-insensitive, so ".xlsx" and ".Xlsx" both match
            ' ".XLSX".
            Dim Ext As String = System.IO.Path.GetExtension(Filename).ToUpper
            If Ext = ".XLSX" Then
            ElseIf Ext = "" Then
                Filename = Filename & ".XLSX"
            Else
                Return 0   ' keine Datei 
            End If
            ' The existence check uses the possibly extended name, so report is looked up as
            ' report.XLSX and a missing file returns 0 without calling Read_XLSX.
            If Not System.IO.File.Exists(Filename) Then
                Return 0   ' keine Datei 
            End If
            ' The workbook read runs on the calling thread; only the following import of the array
            ' is invoked.
            Dim Tab As String(,) = Read_XLSX(Filename, TableName)
            If Tab IsNot Nothing Then
                rc = TABImport_Stringarray(fieldNr, Tab, rowHeight, rowHeaderWidth, columnWidth, fontName, fontSize, alignment, fontStyle, UseHeaders)
            Else
            End If
            Return rc
        End Function

        ''' <summary>
        ''' Invoke makes the caller wait for DG_TABexport_Stringarray. It returns the array produced
        ''' by CTabelle.TabExport, or Nothing when no table has field number fieldNr.
        ''' </summary>
        Public Function TABExport_Stringarray(fieldNr As Integer) As String(,) Implements ScriptingInterfaces.Lannetec.IVOK.TABExport_StringArray, FB_Interfaces.Lannetec.IVOK.TABExport_StringArray
            ' außerhalb Centrl .NET-Formular UI-Thread ausführen
            ' Invoke any functionality dependent on the Windows command
            Return fr.Invoke(New DG_TYPE_TABExport_Stringarray(AddressOf DG_TABexport_Stringarray), fieldNr)
        End Function
        Public Function DG_TABexport_Stringarray(fieldNr As Integer) As String(,)
            Dim gef As CTabelle = Nothing
            gef = GetTabByFieldNr(fieldNr)
            If gef IsNot Nothing Then
                Return gef.TabExport
            End If
            Return Nothing
        End Function

        ''' <summary>
        ''' Fetches the table through TABExport_Stringarray and passes it to WriteCSV with the given
        ''' separator, Encoder and Overwrite values. Nothing is written when no table matches
        ''' vaFeldNr.
        ''' </summary>
        Public Function TABExport_CSV(vaFeldNr As Integer, Filename As String, Optional sTrenner As String = ";", Optional Encoder As Integer = 0, Optional Overwrite As Integer = 0) As Integer Implements ScriptingInterfaces.Lannetec.IVOK.TABExport_CSV, FB_Interfaces.Lannetec.IVOK.TABExport_CSV
            Dim rc As Integer
            Dim Tab As String(,) = TABExport_Stringarray(vaFeldNr)
            If Tab IsNot Nothing Then
                WriteCSV(Filename, Tab, sTrenner, Encoder, Overwrite)
            Else
            End If
            Return rc
        End Function


        ''' <summary>
        ''' Uses the same extension rule as TABImport_XLSX: report is written as report.XLSX, and
        ''' any other extension returns 0 before the table is read. Unlike the import, there is no
        ''' existence check, since the file is the target.
        ''' </summary>
        Public Function TABExport_XLSX(vaFeldNr As Integer, Filename As String, Optional TableName As String = "") As Integer Implements ScriptingInterfaces.Lannetec.IVOK.TABExport_XLSX, FB_Interfaces.Lannetec.IVOK.TABExport_XLSX
            Dim rc As Integer
            Dim Ext As String = System.IO.Path.GetExtension(Filename).ToUpper
            If Ext = ".XLSX" Then
            ElseIf Ext = "" Then
                Filename = Filename & ".XLSX"
            Else
                Return 0   ' andere Datei nicht erlaubt
            End If
            ' The table is fetched only after the file name has passed the extension check, so a
            ' rejected name never touches the table.
            Dim Tab As String(,) = TABExport_Stringarray(vaFeldNr)
            If Tab IsNot Nothing Then
                Write_XLSX(Filename, Tab, TableName, 0)
            Else
            End If
            Return rc
        End Function

#End Region


#Region "Fertige Berichte"

        ''' <summary>
        ''' Sets the colour of line lineNo in the report with field number fieldNo from ARGB byte
        ''' components, each in the range 0 to 255.
        ''' </summary>
        Public Sub LW_SetLineColor(fieldNo As Integer, lineNo As Integer, alpha As Byte, red As Byte, green As Byte, blue As Byte) Implements ScriptingInterfaces.Lannetec.IVOK.LW_SetLineColor, FB_Interfaces.Lannetec.IVOK.LW_SetLineColor
            ' In threaded script mode, or when Projekt.FB is set, the call marks
            ' Bildwechsel.ScriptAktiv and queues the worker with BeginInvoke, returning before the
            ' colour is applied. Otherwise the worker runs directly on the current thread.
            If ScriptEngine_Threaded OrElse Projekt.FB Then
                Bildwechsel.ScriptAktiv = True
                fr.BeginInvoke(New DG_TYPE_LW_SetLineColor(AddressOf DG_LW_SetLineColor), fieldNo, lineNo, alpha, red, green, blue)
            Else
                DG_LW_SetLineColor(fieldNo, lineNo, alpha, red, green, blue)
            End If
        End Sub
        ''' <summary>
        ''' Looks up the report with GetDBRepByFieldNo and applies the colour. An unknown field
        ''' number does nothing, and any exception is swallowed by the empty Catch, so a queued call
        ''' that fails leaves the script without any feedback.
        ''' </summary>
        Public Sub DG_LW_SetLineColor(fieldNo As Integer, lineNo As Integer, alpha As Byte, red As Byte, green As Byte, blue As Byte)
            Dim gef As DBReportPro = Nothing
            Try
                gef = GetDBRepByFieldNo(fieldNo)
                If gef IsNot Nothing Then
                    gef.SetLineColor(lineNo, alpha, red, green, blue)
                End If
            Catch
            Finally
                gef = Nothing
            End Try
        End Sub

        ''' <summary>
        ''' Sets the report's background colour from ARGB bytes; dispatch and error handling follow
        ''' LW_SetLineColor.
        ''' </summary>
        Public Sub LW_SetBGColor(fieldNo As Integer, alpha As Byte, red As Byte, green As Byte, blue As Byte) Implements ScriptingInterfaces.Lannetec.IVOK.LW_SetBGColor, FB_Interfaces.Lannetec.IVOK.LW_SetBGColor
            If ScriptEngine_Threaded OrElse Projekt.FB Then
                Bildwechsel.ScriptAktiv = True
                fr.BeginInvoke(New DG_TYPE_LW_SetBGColor(AddressOf DG_LW_SetBGColor), fieldNo, alpha, red, green, blue)
            Else
                DG_LW_SetBGColor(fieldNo, alpha, red, green, blue)
            End If
        End Sub
        Public Sub DG_LW_SetBGColor(fieldNo As Integer, alpha As Byte, red As Byte, green As Byte, blue As Byte)
            Dim gef As DBReportPro = Nothing
            Try
                gef = GetDBRepByFieldNo(fieldNo)
                If gef IsNot Nothing Then
                    gef.SetBackColor(alpha, red, green, blue)
                End If
            Catch
            Finally
                gef = Nothing
            End Try
        End Sub

        ''' <summary>
        ''' Sets the grid colour from ARGB bytes, with the same queued-or-direct dispatch and silent
        ''' failure as the other LW_ calls.
        ''' </summary>
        Public Sub LW_SetGridColor(fieldNo As Integer, alpha As Byte, red As Byte, green As Byte, blue As Byte) Implements ScriptingInterfaces.Lannetec.IVOK.LW_SetGridColor, FB_Interfaces.Lannetec.IVOK.LW_SetGridColor
            If ScriptEngine_Threaded OrElse Projekt.FB Then
                Bildwechsel.ScriptAktiv = True
                fr.BeginInvoke(New DG_TYPE_LW_SetGridColor(AddressOf DG_LW_SetGridColor), fieldNo, alpha, red, green, blue)
            Else
                DG_LW_SetGridColor(fieldNo, alpha, red, green, blue)
            End If
        End Sub
        Public Sub DG_LW_SetGridColor(fieldNo As Integer, alpha As Byte, red As Byte, green As Byte, blue As Byte)
            Dim gef As DBReportPro = Nothing
            Try
                gef = GetDBRepByFieldNo(fieldNo)
                If gef IsNot Nothing Then
                    gef.SetGridColor(alpha, red, green, blue)
                End If
            Catch
            Finally
                gef = Nothing
            End Try
        End Sub

        ''' <summary>
        ''' Passes the filled flag for line lineNo to DBReportPro.SetLineStyle. It uses the same
        ''' dispatch rule, so in threaded mode the style changes only when the queued worker runs.
        ''' </summary>
        Public Sub LW_SetLineStyle(fieldNo As Integer, lineNo As Integer, filled As Boolean) Implements ScriptingInterfaces.Lannetec.IVOK.LW_SetLineStyle, FB_Interfaces.Lannetec.IVOK.LW_SetLineStyle
            If ScriptEngine_Threaded OrElse Projekt.FB Then
                Bildwechsel.ScriptAktiv = True
                fr.BeginInvoke(New DG_TYPE_LW_SetLineStyle(AddressOf DG_LW_SetLineStyle), fieldNo, lineNo, filled)
            Else
                DG_LW_SetLineStyle(fieldNo, lineNo, filled)
            End If
        End Sub
        Public Sub DG_LW_SetLineStyle(fieldNo As Integer, lineNo As Integer, filled As Boolean)
            Dim gef As DBReportPro = Nothing
            Try
                gef = GetDBRepByFieldNo(fieldNo)
                If gef IsNot Nothing Then
                    gef.SetLineStyle(lineNo, filled)
                End If
            Catch
            Finally
                gef = Nothing
            End Try
        End Sub

        ''' <summary>
        ''' Passes the binary flag for line lineNo to DBReportPro.SetLineMode, using the same
        ''' dispatch rule.
        ''' </summary>
        Public Sub LW_SetLineMode(fieldNo As Integer, lineNo As Integer, binary As Boolean) Implements ScriptingInterfaces.Lannetec.IVOK.LW_SetLineMode, FB_Interfaces.Lannetec.IVOK.LW_SetLineMode
            If ScriptEngine_Threaded OrElse Projekt.FB Then
                Bildwechsel.ScriptAktiv = True
                fr.BeginInvoke(New DG_TYPE_LW_SetLineMode(AddressOf DG_LW_SetLineMode), fieldNo, lineNo, binary)
            Else
                DG_LW_SetLineMode(fieldNo, lineNo, binary)
            End If
        End Sub
        Public Sub DG_LW_SetLineMode(fieldNo As Integer, lineNo As Integer, binary As Boolean)
            Dim gef As DBReportPro = Nothing
            Try
                gef = GetDBRepByFieldNo(fieldNo)
                If gef IsNot Nothing Then
                    gef.SetLineMode(lineNo, binary)
                End If
            Catch
            Finally
                gef = Nothing
            End Try
        End Sub


        ''' <summary>
        ''' Forwards valueCount to DBReportPro.SetValueCount, with no range check in this layer; any
        ''' rejection happens inside the report and is swallowed by the worker.
        ''' </summary>
        Public Sub LW_SetValueCount(fieldNo As Integer, valueCount As Integer) Implements ScriptingInterfaces.Lannetec.IVOK.LW_SetValueCount, FB_Interfaces.Lannetec.IVOK.LW_SetValueCount
            If ScriptEngine_Threaded OrElse Projekt.FB Then
                Bildwechsel.ScriptAktiv = True
                fr.BeginInvoke(New DG_TYPE_LW_SetValueCount(AddressOf DG_LW_SetValueCount), fieldNo, valueCount)
            Else
                DG_LW_SetValueCount(fieldNo, valueCount)
            End If
        End Sub
        Public Sub DG_LW_SetValueCount(fieldNo As Integer, valueCount As Integer)
            Dim gef As DBReportPro = Nothing
            Try
                gef = GetDBRepByFieldNo(fieldNo)
                If gef IsNot Nothing Then
                    gef.SetValueCount(valueCount)
                End If
            Catch
            Finally
                gef = Nothing
            End Try
        End Sub

        ''' <summary>
        ''' Overload that picks the data column for line lineNo by number; its worker DG_LW_SetLine1
        ''' calls the Integer overload of DBReportPro.SetLine.
        ''' </summary>
        Public Sub LW_SetLine(fieldNo As Integer, lineNo As Integer, columnNo As Integer) Implements ScriptingInterfaces.Lannetec.IVOK.LW_SetLine, FB_Interfaces.Lannetec.IVOK.LW_SetLine
            If ScriptEngine_Threaded OrElse Projekt.FB Then
                Bildwechsel.ScriptAktiv = True
                fr.BeginInvoke(New DG_TYPE_LW_SetLine1(AddressOf DG_LW_SetLine1), fieldNo, lineNo, columnNo)
            Else
                DG_LW_SetLine1(fieldNo, lineNo, columnNo)
            End If
        End Sub
        Public Sub DG_LW_SetLine1(fieldNo As Integer, lineNo As Integer, columnNo As Integer)
            Dim gef As DBReportPro = Nothing
            Try
                gef = GetDBRepByFieldNo(fieldNo)
                If gef IsNot Nothing Then
                    gef.SetLine(lineNo, columnNo)
                End If
            Catch
            Finally
                gef = Nothing
            End Try
        End Sub

        ''' <summary>
        ''' Overload that picks the column by name. This method and LW_SetLine3 both implement the
        ''' interface member LW_SetLine and differ only in their parameters, each with its own
        ''' delegate type and worker.
        ''' </summary>
        Public Sub LW_SetLine(fieldNo As Integer, lineNo As Integer, column As String) Implements ScriptingInterfaces.Lannetec.IVOK.LW_SetLine, FB_Interfaces.Lannetec.IVOK.LW_SetLine
            If ScriptEngine_Threaded OrElse Projekt.FB Then
                Bildwechsel.ScriptAktiv = True
                fr.BeginInvoke(New DG_TYPE_LW_SetLine2(AddressOf DG_LW_SetLine2), fieldNo, lineNo, column)
            Else
                DG_LW_SetLine2(fieldNo, lineNo, column)
            End If
        End Sub
        Public Sub DG_LW_SetLine2(fieldNo As Integer, lineNo As Integer, column As String)
            Dim gef As DBReportPro = Nothing
            Try
                gef = GetDBRepByFieldNo(fieldNo)
                If gef IsNot Nothing Then
                    gef.SetLine(lineNo, column)
                End If
            Catch
            Finally
                gef = Nothing
            End Try
        End Sub

        ''' <summary>
        ''' Third variant mapped to LW_SetLine on both interfaces; it passes the bytes gr and pv
        ''' unchanged to the three-argument DBReportPro.SetLine.
        ''' </summary>
        Public Sub LW_SetLine3(fieldNo As Integer, lineNo As Integer, gr As Byte, pv As Byte) Implements ScriptingInterfaces.Lannetec.IVOK.LW_SetLine, FB_Interfaces.Lannetec.IVOK.LW_SetLine
            If ScriptEngine_Threaded OrElse Projekt.FB Then
                Bildwechsel.ScriptAktiv = True
                fr.BeginInvoke(New DG_TYPE_LW_SetLine3(AddressOf DG_LW_SetLine3), fieldNo, lineNo, gr, pv)
            Else
                DG_LW_SetLine3(fieldNo, lineNo, gr, pv)
            End If
        End Sub
        Public Sub DG_LW_SetLine3(fieldNo As Integer, lineNo As Integer, gr As Byte, pv As Byte)
            Dim gef As DBReportPro = Nothing
            Try
                gef = GetDBRepByFieldNo(fieldNo)
                If gef IsNot Nothing Then
                    gef.SetLine(lineNo, gr, pv)
                End If
            Catch
            Finally
                gef = Nothing
            End Try
        End Sub

        ''' <summary>
        ''' Sets the X axis by column number through DG_LW_SetXAxis1 and
        ''' DBReportPro.SetXAxis(Integer).
        ''' </summary>
        Public Sub LW_SetXAxis(fieldNo As Integer, columnNo As Integer) Implements ScriptingInterfaces.Lannetec.IVOK.LW_SetXAxis, FB_Interfaces.Lannetec.IVOK.LW_SetXAxis
            If ScriptEngine_Threaded OrElse Projekt.FB Then
                Bildwechsel.ScriptAktiv = True
                fr.BeginInvoke(New DG_TYPE_LW_SetXAxis1(AddressOf DG_LW_SetXAxis1), fieldNo, columnNo)
            Else
                DG_LW_SetXAxis1(fieldNo, columnNo)
            End If
        End Sub
        Public Sub DG_LW_SetXAxis1(fieldNo As Integer, columnNo As Integer)
            Dim gef As DBReportPro = Nothing
            Try
                gef = GetDBRepByFieldNo(fieldNo)
                If gef IsNot Nothing Then
                    gef.SetXAxis(columnNo)
                End If
            Catch
            Finally
                gef = Nothing
            End Try
        End Sub

        ''' <summary>
        ''' Sets the X axis by column name through DG_LW_SetXAxis2. As with every LW_ call, a bad
        ''' name or number gives the script no feedback.
        ''' </summary>
        Public Sub LW_SetXAxis(fieldNo As Integer, column As String) Implements ScriptingInterfaces.Lannetec.IVOK.LW_SetXAxis, FB_Interfaces.Lannetec.IVOK.LW_SetXAxis
            If ScriptEngine_Threaded OrElse Projekt.FB Then
                Bildwechsel.ScriptAktiv = True
                fr.BeginInvoke(New DG_TYPE_LW_SetXAxis2(AddressOf DG_LW_SetXAxis2), fieldNo, column)
            Else
                DG_LW_SetXAxis2(fieldNo, column)
            End If
        End Sub
        Public Sub DG_LW_SetXAxis2(fieldNo As Integer, column As String)
            Dim gef As DBReportPro = Nothing
            Try
                gef = GetDBRepByFieldNo(fieldNo)
                If gef IsNot Nothing Then
                    gef.SetXAxis(column)
                End If
            Catch
            Finally
                gef = Nothing
            End Try
        End Sub



#End Region


    End Class

#End Region

End Class
