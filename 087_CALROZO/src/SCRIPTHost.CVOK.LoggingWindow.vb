' Exposes logging-window operations to scripts. Each public LW_ method takes a field number and
' does one of two things: it runs its DG_ counterpart directly, or, when the script engine is
' threaded or Projekt.FB is nonzero, it sets ModGlobal.Bildwechsel.ScriptAktiv and marshals that
' counterpart through fr. Setters are posted with BeginInvoke and return at once, while getters
' use Invoke so the caller waits for the value. The DG_ workers look up the DBReportPro for the
' field with GetDBRepByFieldNo and act only when one is returned, and most of them discard any
' exception in an empty Catch. ChangeRGBColor is a standalone helper that swaps the red and blue
' bytes of a packed colour.
Option Explicit On

Partial Public Class SCRIPTHost
    Partial Public Class CVOK
        Implements ScriptingInterfaces.Lannetec.IVOK, FB_Interfaces.Lannetec.IVOK


#Region "Logging Window"
        ''' <summary>
        ''' Dispatcher for the X-axis setting; every LW_ setter below follows this same shape, and
        ''' only the delegate type and the argument list differ.
        ''' </summary>
        Public Sub LW_SetXAxis(ByVal fieldNo As Integer, ByVal gr As Byte, ByVal pv As Byte) Implements FB_Interfaces.Lannetec.IVOK.LW_SetXAxis, ScriptingInterfaces.Lannetec.IVOK.LW_SetXAxis
            ' Either condition alone routes the call through fr; the worker runs on the calling
            ' thread only when the engine is not threaded and Projekt.FB is zero.
            If ModGlobal.ScriptEngine_Threaded OrElse Projekt.FB <> 0 Then
                ' The flag is set before the work is queued, so it is already true by the time the
                ' worker runs.
                ModGlobal.Bildwechsel.ScriptAktiv = True
                ' BeginInvoke returns without waiting, so the script continues before SetXAxis has
                ' been applied; the three arguments are passed as an Object array whose order must
                ' match the parameter list of DG_LW_SetXAxis3.
                fr.BeginInvoke(New DG_TYPE_LW_SetXAxis3(AddressOf DG_LW_SetXAxis3), fieldNo, gr, pv)
            Else
                ' Direct path: the worker runs synchronously, and the report has been updated by
                ' the time LW_SetXAxis returns.
                DG_LW_SetXAxis3(fieldNo, gr, pv)
            End If
        End Sub
        ''' <summary>
        ''' Worker for LW_SetXAxis: gr and pv are forwarded unchanged to SetXAxis, and a field
        ''' number with no report is a silent no-op.
        ''' </summary>
        Public Sub DG_LW_SetXAxis3(ByVal fieldNo As Integer, ByVal gr As Byte, ByVal pv As Byte)
            Dim DBRep As DBReportPro = Nothing
            Try
                ' GetDBRepByFieldNo can return Nothing, and this worker and the later ones test
                ' for that before touching the report.
                DBRep = GetDBRepByFieldNo(fieldNo)
                If DBRep IsNot Nothing Then
                    DBRep.SetXAxis(gr, pv)
                End If
            Catch ex As Exception

            Finally
                ' Setting the local to Nothing only drops this method's reference; nothing is
                ' disposed here.
                DBRep = Nothing
            End Try
        End Sub
        ''' <summary>
        ''' Sets the factor of one line, lineNo, in the field's report, using the same marshalling
        ''' as LW_SetXAxis.
        ''' </summary>
        Public Sub LW_SetFactor(ByVal fieldNo As Integer, ByVal lineNo As Integer, ByVal factor As Single) Implements FB_Interfaces.Lannetec.IVOK.LW_SetFactor, ScriptingInterfaces.Lannetec.IVOK.LW_SetFactor
            If ModGlobal.ScriptEngine_Threaded OrElse Projekt.FB <> 0 Then
                ModGlobal.Bildwechsel.ScriptAktiv = True
                fr.BeginInvoke(New DG_TYPE_LW_SetFactor(AddressOf DG_LW_SetFactor), fieldNo, lineNo, factor)
            Else
                DG_LW_SetFactor(fieldNo, lineNo, factor)
            End If
        End Sub
        ''' <summary>
        ''' Any exception from the lookup or from SetFactor ends in the empty Catch, so the script
        ''' gets no error signal either way.
        ''' </summary>
        Public Sub DG_LW_SetFactor(ByVal fieldNo As Integer, ByVal lineNo As Integer, ByVal factor As Single)
            Dim DBRep As DBReportPro = Nothing
            Try
                DBRep = GetDBRepByFieldNo(fieldNo)
                If DBRep IsNot Nothing Then
                    DBRep.SetFactor(lineNo, factor)
                End If
            Catch ex As Exception

            Finally
                DBRep = Nothing
            End Try
        End Sub
        Public Sub LW_SetOffset(ByVal fieldNo As Integer, ByVal lineNo As Integer, ByVal offset As Single) Implements FB_Interfaces.Lannetec.IVOK.LW_SetOffset, ScriptingInterfaces.Lannetec.IVOK.LW_SetOffset
            If ModGlobal.ScriptEngine_Threaded OrElse Projekt.FB <> 0 Then
                ModGlobal.Bildwechsel.ScriptAktiv = True
                fr.BeginInvoke(New DG_TYPE_LW_SetOffset(AddressOf DG_LW_SetOffset), fieldNo, lineNo, offset)
            Else
                DG_LW_SetOffset(fieldNo, lineNo, offset)
            End If
        End Sub
        ''' <summary>
        ''' Mirrors DG_LW_SetFactor but forwards to SetOffset, so a script sets a line's factor and
        ''' offset with two separate calls.
        ''' </summary>
        Public Sub DG_LW_SetOffset(ByVal fieldNo As Integer, ByVal lineNo As Integer, ByVal offset As Single)
            Dim DBRep As DBReportPro = Nothing
            Try
                DBRep = GetDBRepByFieldNo(fieldNo)
                If DBRep IsNot Nothing Then
                    DBRep.SetOffset(lineNo, offset)
                End If
            Catch ex As Exception

            Finally
                DBRep = Nothing
            End Try
        End Sub
        Public Sub LW_SetGridSize(ByVal fieldNo As Integer, ByVal gridWidth As Integer, ByVal gridHeight As Integer) Implements FB_Interfaces.Lannetec.IVOK.LW_SetGridSize, ScriptingInterfaces.Lannetec.IVOK.LW_SetGridSize
            If ModGlobal.ScriptEngine_Threaded OrElse Projekt.FB <> 0 Then
                ModGlobal.Bildwechsel.ScriptAktiv = True
                fr.BeginInvoke(New DG_TYPE_LW_SetGridSize(AddressOf DG_LW_SetGridSize), fieldNo, gridWidth, gridHeight)
            Else
                DG_LW_SetGridSize(fieldNo, gridWidth, gridHeight)
            End If
        End Sub
        Public Sub DG_LW_SetGridSize(ByVal fieldNo As Integer, ByVal gridWidth As Integer, ByVal gridHeight As Integer)
            Dim DBRep As DBReportPro = Nothing
            Try
                DBRep = GetDBRepByFieldNo(fieldNo)
                If DBRep IsNot Nothing Then
                    ' Width and height go straight into a Size with no range check, so (10, 5)
                    ' yields a GridSize of 10 by 5; what zero or negative values do is left to the
                    ' GridSize setter.
                    DBRep.GridSize = New Size(gridWidth, gridHeight)
                End If
            Catch ex As Exception

            Finally
                DBRep = Nothing
            End Try
        End Sub
        Public Sub LW_SetLineScale(ByVal fieldNo As Integer, ByVal lineNo As Integer, ByVal scaleNo As Integer) Implements FB_Interfaces.Lannetec.IVOK.LW_SetLineScale, ScriptingInterfaces.Lannetec.IVOK.LW_SetLineScale
            If ModGlobal.ScriptEngine_Threaded OrElse Projekt.FB <> 0 Then
                ModGlobal.Bildwechsel.ScriptAktiv = True
                fr.BeginInvoke(New DG_TYPE_LW_SetLineScale(AddressOf DG_LW_SetLineScale), fieldNo, lineNo, scaleNo)
            Else
                DG_LW_SetLineScale(fieldNo, lineNo, scaleNo)
            End If
        End Sub
        ''' <summary>
        ''' Passes lineNo and scaleNo unchanged to SetScaleFieldNr, assigning a scale number to one
        ''' line of the report.
        ''' </summary>
        Public Sub DG_LW_SetLineScale(ByVal fieldNo As Integer, ByVal lineNo As Integer, ByVal scaleNo As Integer)
            Dim DBRep As DBReportPro = Nothing
            Try
                DBRep = GetDBRepByFieldNo(fieldNo)
                If DBRep IsNot Nothing Then
                    DBRep.SetScaleFieldNr(lineNo, scaleNo)
                End If
            Catch ex As Exception

            Finally
                DBRep = Nothing
            End Try
        End Sub
        Public Sub LW_SetXAxisScale(ByVal fieldNo As Integer, ByVal scaleNo As Integer) Implements FB_Interfaces.Lannetec.IVOK.LW_SetXAxisScale, ScriptingInterfaces.Lannetec.IVOK.LW_SetXAxisScale
            If ModGlobal.ScriptEngine_Threaded OrElse Projekt.FB <> 0 Then
                ModGlobal.Bildwechsel.ScriptAktiv = True
                fr.BeginInvoke(New DG_TYPE_LW_SetXAxisScale(AddressOf DG_LW_SetXAxisScale), fieldNo, scaleNo)
            Else
                DG_LW_SetXAxisScale(fieldNo, scaleNo)
            End If
        End Sub
        ''' <summary>
        ''' Same lookup-and-forward pattern as above, applied to the X axis through
        ''' SetXAxisScaleFieldNr.
        ''' </summary>
        Public Sub DG_LW_SetXAxisScale(ByVal fieldNo As Integer, ByVal scaleNo As Integer)
            Dim DBRep As DBReportPro = Nothing
            Try
                DBRep = GetDBRepByFieldNo(fieldNo)
                If DBRep IsNot Nothing Then
                    DBRep.SetXAxisScaleFieldNr(scaleNo)
                End If
            Catch ex As Exception

            Finally
                DBRep = Nothing
            End Try
        End Sub
        Public Sub LW_SetXAxisStepping(ByVal fieldNo As Integer, ByVal stepping As Integer) Implements FB_Interfaces.Lannetec.IVOK.LW_SetXAxisStepping, ScriptingInterfaces.Lannetec.IVOK.LW_SetXAxisStepping
            If ModGlobal.ScriptEngine_Threaded OrElse Projekt.FB <> 0 Then
                ModGlobal.Bildwechsel.ScriptAktiv = True
                fr.BeginInvoke(New DG_TYPE_LW_SetXAxisStepping(AddressOf DG_LW_SetXAxisStepping), fieldNo, stepping)
            Else
                DG_LW_SetXAxisStepping(fieldNo, stepping)
            End If
        End Sub
        ''' <summary>
        ''' The stepping value reaches SetXAxisLabelingStepping unchecked, so zero or negative
        ''' values are handled, or rejected, only there.
        ''' </summary>
        Public Sub DG_LW_SetXAxisStepping(ByVal fieldNo As Integer, ByVal stepping As Integer)
            Dim DBRep As DBReportPro = Nothing
            Try
                DBRep = GetDBRepByFieldNo(fieldNo)
                If DBRep IsNot Nothing Then
                    DBRep.SetXAxisLabelingStepping(stepping)
                End If
            Catch ex As Exception

            Finally
                DBRep = Nothing
            End Try
        End Sub
        Public Sub LW_Print(ByVal fieldNo As Integer) Implements FB_Interfaces.Lannetec.IVOK.LW_Print, ScriptingInterfaces.Lannetec.IVOK.LW_Print
            If ModGlobal.ScriptEngine_Threaded OrElse Projekt.FB <> 0 Then
                ModGlobal.Bildwechsel.ScriptAktiv = True
                fr.BeginInvoke(New DG_TYPE_LW_Print(AddressOf DG_LW_Print), fieldNo)
            Else
                DG_LW_Print(fieldNo)
            End If
        End Sub
        Public Sub DG_LW_Print(ByVal fieldNo As Integer)
        End Sub

        Public Sub LW_Refresh(ByVal fieldNo As Integer) Implements FB_Interfaces.Lannetec.IVOK.LW_Refresh, ScriptingInterfaces.Lannetec.IVOK.LW_Refresh
            If ModGlobal.ScriptEngine_Threaded OrElse Projekt.FB <> 0 Then
                ModGlobal.Bildwechsel.ScriptAktiv = True
                fr.BeginInvoke(New DG_TYPE_LW_Refresh(AddressOf DG_LW_Refresh), fieldNo)
            Else
                DG_LW_Refresh(fieldNo)
            End If
        End Sub
        ''' <summary>
        ''' Private, so it is reachable only through LW_SetFilter's sibling LW_Refresh or the
        ''' delegate created there.
        ''' </summary>
        Private Sub DG_LW_Refresh(ByVal fieldNo As Integer)
            Dim DBRep As DBReportPro = Nothing
            DBRep = GetDBRepByFieldNo(fieldNo)
            If Not DBRep Is Nothing Then
                ' No Try surrounds this worker, so on the direct path an exception from
                ' GetDBRepByFieldNo or Refresh_Manuell propagates to the script.
                DBRep.Refresh_Manuell()
            End If
        End Sub
        ''' <summary>
        ''' The dates arrive as strings and are parsed only inside the worker, so a bad date string
        ''' never reaches the script as an error.
        ''' </summary>
        Public Sub LW_SetFilter(ByVal fieldNo As Integer, ByVal dateTimeField As String, ByVal startDate As String, ByVal endDate As String) Implements FB_Interfaces.Lannetec.IVOK.LW_SetFilter, ScriptingInterfaces.Lannetec.IVOK.LW_SetFilter
            If ModGlobal.ScriptEngine_Threaded OrElse Projekt.FB <> 0 Then
                ModGlobal.Bildwechsel.ScriptAktiv = True
                fr.BeginInvoke(New DG_TYPE_LW_SetFilter(AddressOf DG_LW_SetFilter), fieldNo, dateTimeField, startDate, endDate)
            Else
                DG_LW_SetFilter(fieldNo, dateTimeField, startDate, endDate)
            End If
        End Sub
        Public Sub DG_LW_SetFilter(ByVal fieldNo As Integer, ByVal dateTimeField As String, ByVal startDate As String, ByVal endDate As String)
            Dim DBRep As DBReportPro = Nothing
            Try
                ' A null or empty field name ends the call before any lookup takes place.
                If Not dateTimeField Is Nothing AndAlso dateTimeField <> String.Empty Then
                    DBRep = GetDBRepByFieldNo(fieldNo)
                    If DBRep IsNot Nothing Then
                        ' Only the MDB and SQL data sources accept the filter; for any other
                        ' DataSource value the call does nothing.
                        If DBRep.DataSource = DataSource.MDB OrElse DBRep.DataSource = DataSource.SQL Then
                            Dim sd As DateTime
                            Dim ed As DateTime
                            Try
                                ' DateTime.Parse uses the current culture. Both strings are parsed
                                ' before SetFilter runs, so if endDate fails the filter stays
                                ' unchanged even when startDate was valid.
                                sd = DateTime.Parse(startDate)
                                ed = DateTime.Parse(endDate)
                                DBRep.SetFilter(dateTimeField, sd, ed)
                            Catch ex As Exception
                            End Try
                        End If
                    End If
                End If
            Catch ex As Exception
            Finally
                DBRep = Nothing
            End Try
        End Sub

        ''' <summary>
        ''' The optional defaults are fixed here (startRecord and endRecord -1, separator ";",
        ''' Encoder 0) and passed explicitly, so the delegate always receives all six values.
        ''' </summary>
        Public Sub LW_LoadFile(ByVal fieldNo As Integer, ByVal filename As String, Optional ByVal startRecord As Integer = -1, Optional ByVal endRecord As Integer = -1, Optional ByVal sTrenner As String = ";", Optional ByVal Encoder As Integer = 0) Implements FB_Interfaces.Lannetec.IVOK.LW_LoadFile, ScriptingInterfaces.Lannetec.IVOK.LW_LoadFile
            If ModGlobal.ScriptEngine_Threaded OrElse Projekt.FB <> 0 Then
                ModGlobal.Bildwechsel.ScriptAktiv = True
                fr.BeginInvoke(New DG_TYPE_LW_LoadFile(AddressOf DG_LW_LoadFile), fieldNo, filename, startRecord, endRecord, sTrenner, Encoder)
            Else
                DG_LW_LoadFile(fieldNo, filename, startRecord, endRecord, sTrenner, Encoder)
            End If
        End Sub
        Public Sub DG_LW_LoadFile(ByVal fieldNo As Integer, ByVal filename As String, Optional ByVal startRecord As Integer = -1, Optional ByVal endRecord As Integer = -1, Optional ByVal sTrenner As String = ";", Optional ByVal Encoder As Integer = 0)
        End Sub

        Public Sub LW_ExportFile(ByVal fieldNo As Integer, ByVal filename As String, Optional ByVal sTrenner As String = ";", Optional ByVal Encoder As Integer = 0) Implements FB_Interfaces.Lannetec.IVOK.LW_ExportFile, ScriptingInterfaces.Lannetec.IVOK.LW_ExportFile
            If ModGlobal.ScriptEngine_Threaded OrElse Projekt.FB <> 0 Then
                ModGlobal.Bildwechsel.ScriptAktiv = True
                fr.BeginInvoke(New DG_TYPE_LW_ExportFile(AddressOf DG_LW_ExportFile), fieldNo, filename)
            Else
                DG_LW_ExportFile(fieldNo, filename)
            End If
        End Sub
        Public Sub DG_LW_ExportFile(ByVal fieldNo As Integer, ByVal filename As String)
        End Sub


        ''' <summary>
        ''' Modifiers defaults to an empty string and is passed through unchanged with KeyCode.
        ''' </summary>
        Public Sub LW_KeyPress(ByVal fieldNo As Integer, ByVal KeyCode As String, Optional ByVal Modifiers As String = "") Implements FB_Interfaces.Lannetec.IVOK.LW_KeyPress, ScriptingInterfaces.Lannetec.IVOK.LW_KeyPress
            If ModGlobal.ScriptEngine_Threaded OrElse Projekt.FB <> 0 Then
                ModGlobal.Bildwechsel.ScriptAktiv = True
                fr.BeginInvoke(New DG_TYPE_LW_KeyPress(AddressOf DG_LW_KeyPress), fieldNo, KeyCode, Modifiers)
            Else
                DG_LW_KeyPress(fieldNo, KeyCode, Modifiers)
            End If
        End Sub
        Public Sub DG_LW_KeyPress(ByVal fieldNo As Integer, ByVal KeyCode As String, Optional ByVal Modifiers As String = "")
        End Sub

        ''' <summary>
        ''' Unlike the setters this uses Invoke, which blocks until the worker has run and returns
        ''' its result as an Object; CBool converts it back to Boolean.
        ''' </summary>
        Public Function LW_ReadyToPrint(ByVal fieldNo As Integer) As Boolean Implements FB_Interfaces.Lannetec.IVOK.LW_ReadyToPrint, ScriptingInterfaces.Lannetec.IVOK.LW_ReadyToPrint
            If ModGlobal.ScriptEngine_Threaded OrElse Projekt.FB <> 0 Then
                ModGlobal.Bildwechsel.ScriptAktiv = True
                Return CBool(fr.Invoke(New DG_TYPE_LW_ReadyToPrint(AddressOf DG_LW_ReadyToPrint), fieldNo))
            Else
                Return DG_LW_ReadyToPrint(fieldNo)
            End If
        End Function
        Public Function DG_LW_ReadyToPrint(ByVal fieldNo As Integer) As Boolean
            Return False
        End Function

        Public Sub LW_SetSelectString(ByVal fieldNo As Integer, ByVal SelectString As String) Implements FB_Interfaces.Lannetec.IVOK.LW_SetSelectString, ScriptingInterfaces.Lannetec.IVOK.LW_SetSelectString
            If ModGlobal.ScriptEngine_Threaded OrElse Projekt.FB <> 0 Then
                ModGlobal.Bildwechsel.ScriptAktiv = True
                fr.BeginInvoke(New DG_TYPE_LW_SetSelectString(AddressOf DG_LW_SetSelectString), fieldNo, SelectString)
            Else
                DG_LW_SetSelectString(fieldNo, SelectString)
            End If
        End Sub
        ''' <summary>
        ''' Replaces the report's select string only when a non-empty value is given.
        ''' </summary>
        Public Sub DG_LW_SetSelectString(ByVal fieldNo As Integer, ByVal SelectString As String)
            Dim DBRep As DBReportPro = Nothing
            Try
                ' A null or empty SelectString is ignored, so this call cannot reset the select
                ' string to empty.
                If Not SelectString Is Nothing AndAlso SelectString <> String.Empty Then
                    DBRep = GetDBRepByFieldNo(fieldNo)
                    If DBRep IsNot Nothing Then
                        DBRep.SelectString = SelectString
                    End If
                End If
            Catch ex As Exception
            Finally
                DBRep = Nothing
            End Try
        End Sub

        Public Sub LW_SetDBConnection(ByVal fieldNo As Integer, ByVal DBConnection As String) Implements FB_Interfaces.Lannetec.IVOK.LW_SetDBConnection, ScriptingInterfaces.Lannetec.IVOK.LW_SetDBConnection
            If ModGlobal.ScriptEngine_Threaded OrElse Projekt.FB <> 0 Then
                ModGlobal.Bildwechsel.ScriptAktiv = True
                fr.BeginInvoke(New DG_TYPE_LW_SetDBConnection(AddressOf DG_LW_SetDBConnection), fieldNo, DBConnection)
            Else
                DG_LW_SetDBConnection(fieldNo, DBConnection)
            End If
        End Sub
        Public Sub DG_LW_SetDBConnection(ByVal fieldNo As Integer, ByVal DBConnection As String)
            Dim DBRep As DBReportPro = Nothing
            Try
                If Not DBConnection Is Nothing AndAlso DBConnection <> String.Empty Then
                    DBRep = GetDBRepByFieldNo(fieldNo)
                    If DBRep IsNot Nothing Then
                    End If
                End If
            Catch ex As Exception
            Finally
                DBRep = Nothing
            End Try
        End Sub

#End Region

#Region "Color"

        ''' <summary>
        ''' Swaps the red and blue channels of a packed colour integer.
        ''' </summary>
        Public Function ChangeRGBColor(ByVal Color1 As Integer) As Integer Implements ScriptingInterfaces.Lannetec.IVOK.ChangeRGBColor, FB_Interfaces.Lannetec.IVOK.ChangeRGBColor
            Dim c1 As Drawing.Color
            ' FromArgb(Integer) unpacks the value as AARRGGBB, so 0x00112233 gives A=0x00, R=0x11,
            ' G=0x22, B=0x33.
            c1 = Drawing.Color.FromArgb(Color1)
            ' Rebuilding the colour as (B, G, R) swaps the red and blue bytes, and the
            ' three-argument FromArgb sets alpha to 255, so the original alpha byte is lost.
            c1 = Drawing.Color.FromArgb(CInt(c1.B), CInt(c1.G), CInt(c1.R))
            ' For 0x00112233 the result is 0xFF332211, which is negative as a signed Integer;
            ' applying the function twice restores the colour bytes but not an alpha below 255.
            Return c1.ToArgb
        End Function

        ''' <summary>
        ''' Read-only query, so it needs the value back and, unlike the setters, cannot be
        ''' fire-and-forget.
        ''' </summary>
        Public Function LW_GetLineColor(ByVal fieldNo As Integer, ByVal lineNo As Integer) As Integer Implements FB_Interfaces.Lannetec.IVOK.LW_GetLineColor, ScriptingInterfaces.Lannetec.IVOK.LW_GetLineColor
            If ModGlobal.ScriptEngine_Threaded OrElse Projekt.FB <> 0 Then
                ModGlobal.Bildwechsel.ScriptAktiv = True
                ' Invoke waits for DG_LW_GetLineColor to finish, and CInt unboxes its Object
                ' result.
                Return CInt(fr.Invoke(New DG_TYPE_LW_GetLineColor(AddressOf DG_LW_GetLineColor), fieldNo, lineNo))
            Else
                Return DG_LW_GetLineColor(fieldNo, lineNo)
            End If
        End Function
        ''' <summary>
        ''' Returns 0, the Integer default, when no report is found or any exception occurs, because
        ''' control then falls off the end of the function; a caller cannot tell this apart from a
        ''' real colour value of 0.
        ''' </summary>
        Public Function DG_LW_GetLineColor(ByVal fieldNo As Integer, ByVal lineNo As Integer) As Integer
            Dim DBRep As DBReportPro = Nothing
            Try
                DBRep = GetDBRepByFieldNo(fieldNo)
                If DBRep IsNot Nothing Then
                    ' The value is returned exactly as GetLineColor packs it, with no channel swap
                    ' applied.
                    Return DBRep.GetLineColor(lineNo)
                End If
            Catch ex As Exception
            End Try
        End Function

        Public Function LW_GetBGColor(ByVal fieldNo As Integer) As Integer Implements FB_Interfaces.Lannetec.IVOK.LW_GetBGColor, ScriptingInterfaces.Lannetec.IVOK.LW_GetBGColor
            If ModGlobal.ScriptEngine_Threaded OrElse Projekt.FB <> 0 Then
                ModGlobal.Bildwechsel.ScriptAktiv = True
                ' The delegate targets DG_LW_GetbgColor under different casing, which Visual Basic
                ' resolves case-insensitively; CType unboxes the Object that Invoke returns.
                Return CType(fr.Invoke(New DG_TYPE_LW_GetBGColor(AddressOf DG_LW_GetbgColor), fieldNo), Integer)
            Else
                Return DG_LW_GetbgColor(fieldNo)
            End If
        End Function

#End Region

    End Class
End Class
