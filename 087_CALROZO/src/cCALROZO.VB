Partial Public Class SCRIPTHost


Partial Public Class CVOK
    Implements ScriptingInterfaces.Lannetec.IVOK
    Implements FB_Interfaces.Lannetec.IVOK

#Region "Anzeige DG ++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++"

    Public Function DG_LW_GetbgColor(ByVal fieldNo As Integer) As Integer

        Dim backcolor As Integer
        Dim dg As DBReportPro = Nothing

        Try
            dg = GetDBRepByFieldNo(fieldNo)
            If Not dg Is Nothing Then
                backcolor = dg.GetBackColor
                Return backcolor
            End If

            Return backcolor

        Catch
        End Try

        Return backcolor
    End Function
    Function LW_GetGridColor(fieldNo As Integer) As Integer Implements ScriptingInterfaces.Lannetec.IVOK.LW_GetGridColor, FB_Interfaces.Lannetec.IVOK.LW_GetGridColor
        If ModGlobal.ScriptEngine_Threaded = True Or Projekt.FB <> 0 Then
            Bildwechsel.ScriptAktiv = True
            Dim d As New DG_TYPE_LW_GetgridColor(AddressOf DG_LW_GetGridColor)
            Return fr.Invoke(d, New Object() {fieldNo})
        Else
            Return DG_LW_GetGridColor(fieldNo)
        End If
    End Function
    Public Function DG_LW_GetGridColor(ByVal fieldNo As Integer) As Integer

        Dim gridColor As Integer
        Dim dg As DBReportPro = Nothing

        Try
            dg = GetDBRepByFieldNo(fieldNo)
            If Not dg Is Nothing Then
                gridColor = dg.GetGridColor
                Return gridColor
            End If

            Return gridColor

        Catch
        End Try

        Return gridColor
    End Function
    Function LW_GetLineStyle(fieldNo As Integer, lineNo As Integer) As Integer Implements ScriptingInterfaces.Lannetec.IVOK.LW_GetLineStyle, FB_Interfaces.Lannetec.IVOK.LW_GetLineStyle
        If ModGlobal.ScriptEngine_Threaded = True Or Projekt.FB <> 0 Then
            Bildwechsel.ScriptAktiv = True
            Dim d As New DG_TYPE_LW_GetLinestyle(AddressOf DG_LW_GetLineStyle)
            Return fr.Invoke(d, New Object() {fieldNo, lineNo})
        Else
            Return DG_LW_GetLineStyle(fieldNo, lineNo)
        End If
    End Function
    Public Function DG_LW_GetLineStyle(ByVal fieldNo As Integer, ByVal lineNo As Integer) As Integer

        Dim lstyle As Integer
        Dim dg As DBReportPro = Nothing

        Try
            dg = GetDBRepByFieldNo(fieldNo)
            If Not dg Is Nothing Then
                lstyle = dg.GetLineStyle(lineNo)
                Return lstyle
            End If

            Return lstyle

        Catch
        End Try

        Return lstyle
    End Function
    Function LW_GetLineMode(fieldNo As Integer, lineNo As Integer) As Integer Implements ScriptingInterfaces.Lannetec.IVOK.LW_GetLineMode, FB_Interfaces.Lannetec.IVOK.LW_GetLineMode
        If ModGlobal.ScriptEngine_Threaded = True Or Projekt.FB <> 0 Then
            Bildwechsel.ScriptAktiv = True
            Dim d As New DG_TYPE_LW_GetLineMode(AddressOf DG_LW_GetLineMode)
            Return fr.Invoke(d, New Object() {fieldNo, lineNo})
        Else
            Return DG_LW_GetLineMode(fieldNo, lineNo)
        End If
    End Function
    Public Function DG_LW_GetLineMode(ByVal fieldNo As Integer, ByVal lineNo As Integer) As Integer

        Dim lmode As Integer
        Dim dg As DBReportPro = Nothing

        Try
            dg = GetDBRepByFieldNo(fieldNo)
            If Not dg Is Nothing Then
                lmode = dg.GetLineMode(lineNo)
                Return lmode
            End If

            Return lmode

        Catch
        End Try

        Return lmode
    End Function
    Function LW_GetValueCount(fieldNo As Integer) As Integer Implements ScriptingInterfaces.Lannetec.IVOK.LW_GetValueCount, FB_Interfaces.Lannetec.IVOK.LW_GetValueCount
        If ModGlobal.ScriptEngine_Threaded = True Or Projekt.FB <> 0 Then
            Bildwechsel.ScriptAktiv = True
            Dim d As New DG_TYPE_LW_GetValueCount(AddressOf DG_LW_GetValueCount)
            Return fr.Invoke(d, New Object() {fieldNo})
        Else
            Return DG_LW_GetValueCount(fieldNo)
        End If
    End Function

    Public Function DG_LW_GetValueCount(ByVal fieldNo As Integer) As Integer

        Dim valcount As Integer
        Dim dg As DBReportPro = Nothing

        Try
            dg = GetDBRepByFieldNo(fieldNo)
            If Not dg Is Nothing Then
                valcount = dg.GetValueCount()
                Return valcount
            End If

            Return valcount

        Catch
        End Try

        Return valcount
    End Function
    Function LW_GetLine(fieldNo As Integer, lineNo As Integer) As Integer Implements ScriptingInterfaces.Lannetec.IVOK.LW_GetLine, FB_Interfaces.Lannetec.IVOK.LW_GetLine
        If ModGlobal.ScriptEngine_Threaded Or Projekt.FB <> 0 Then
            Bildwechsel.ScriptAktiv = True
            Dim d As New DG_TYPE_LW_GetLine(AddressOf DG_LW_GetLine)
            Return fr.Invoke(d, New Object() {fieldNo, lineNo})
        Else
            Return DG_LW_GetLine(fieldNo, lineNo)
        End If
    End Function
    Public Function DG_LW_GetLine(ByVal fieldNo As Integer, ByVal lineNo As Integer) As Integer

        Dim val As Integer
        Dim dg As DBReportPro = Nothing

        Try
            dg = GetDBRepByFieldNo(fieldNo)
            If Not dg Is Nothing Then
                val = dg.GetLine(lineNo)
                Return val
            End If

            Return val

        Catch
        End Try

        Return val
    End Function
    Function LW_GetLineValueAtCursorInt(fieldNo As Integer, lineNo As Integer) As Integer Implements ScriptingInterfaces.Lannetec.IVOK.LW_GetLineValueAtCursorInt, FB_Interfaces.Lannetec.IVOK.LW_GetLineValueAtCursorInt
        If ModGlobal.ScriptEngine_Threaded = True Or Projekt.FB <> 0 Then
            Bildwechsel.ScriptAktiv = True
            Dim d As New DG_TYPE_LW_GetLineValueAtCursorInt(AddressOf DG_LW_GetLineValueAtCursorInt)
            Return fr.Invoke(d, New Object() {fieldNo, lineNo})
        Else
            Return DG_LW_GetLineValueAtCursorInt(fieldNo, lineNo)
        End If
    End Function
    Public Function DG_LW_GetLineValueAtCursorInt(ByVal fieldNo As Integer, ByVal lineNo As Integer) As Integer

        Dim val As Integer
        Dim dg As DBReportPro = Nothing

        Try
            dg = GetDBRepByFieldNo(fieldNo)
            If Not dg Is Nothing Then
                val = dg.GetLineValueAtCursorInt(lineNo)
                Return val
            End If

            Return val

        Catch
        End Try

        Return val
    End Function
    Function LW_GetLineValueAtCursorReal(fieldNo As Integer, lineNo As Integer) As Single Implements ScriptingInterfaces.Lannetec.IVOK.LW_GetLineValueAtCursorReal, FB_Interfaces.Lannetec.IVOK.LW_GetLineValueAtCursorReal
        If ModGlobal.ScriptEngine_Threaded = True Or Projekt.FB <> 0 Then
            Bildwechsel.ScriptAktiv = True
            Dim d As New DG_TYPE_LW_GetLineValueAtCursorReal(AddressOf DG_LW_GetLineValueAtCursorReal)
            Return fr.Invoke(d, New Object() {fieldNo, lineNo})
        Else
            Return DG_LW_GetLineValueAtCursorReal(fieldNo, lineNo)
        End If
    End Function
    Public Function DG_LW_GetLineValueAtCursorReal(ByVal fieldNo As Integer, ByVal lineNo As Integer) As Single

        Dim val As Single
        Dim dg As DBReportPro = Nothing

        Try
            dg = GetDBRepByFieldNo(fieldNo)
            If Not dg Is Nothing Then
                val = dg.GetLineValueAtCursorReal(lineNo)
                Return val
            End If

            Return val

        Catch
        End Try

        Return val
    End Function
    Function LW_GetLineString(fieldNo As Integer, lineNo As Integer) As String Implements ScriptingInterfaces.Lannetec.IVOK.LW_GetLineString, FB_Interfaces.Lannetec.IVOK.LW_GetLineString
        If ModGlobal.ScriptEngine_Threaded = True Or Projekt.FB <> 0 Then
            Bildwechsel.ScriptAktiv = True
            Dim d As New DG_TYPE_LW_GetLineString(AddressOf DG_LW_GetLineString)
            Return fr.Invoke(d, New Object() {fieldNo, lineNo})
        Else
            Return DG_LW_GetLineString(fieldNo, lineNo)
        End If
    End Function
    Public Function DG_LW_GetLineString(ByVal fieldNo As Integer, ByVal lineNo As Integer) As String

        Dim val As String = Nothing
        Dim dg As DBReportPro = Nothing

        Try
            dg = GetDBRepByFieldNo(fieldNo)
            If Not dg Is Nothing Then
                val = dg.GetLineString(lineNo)
                Return val
            End If

            Return val

        Catch
        End Try

        Return val
    End Function
    Function LW_GetLinePV(fieldNo As Integer, lineNo As Integer) As String Implements ScriptingInterfaces.Lannetec.IVOK.LW_GetLinePV, FB_Interfaces.Lannetec.IVOK.LW_GetLinePV
        If ModGlobal.ScriptEngine_Threaded = True Or Projekt.FB <> 0 Then
            Bildwechsel.ScriptAktiv = True
            Dim d As New DG_TYPE_LW_GetLinePV(AddressOf DG_LW_GetLinePV)
            Return fr.Invoke(d, New Object() {fieldNo, lineNo})
        Else
            Return DG_LW_GetLinePV(fieldNo, lineNo)
        End If
    End Function
    Public Function DG_LW_GetLinePV(ByVal fieldNo As Integer, ByVal lineNo As Integer) As String

        Dim val As String = Nothing
        Dim dg As DBReportPro = Nothing

        Try
            dg = GetDBRepByFieldNo(fieldNo)
            If Not dg Is Nothing Then
                val = dg.GetLinePV(lineNo)
                Return val
            End If

            Return val

        Catch
        End Try

        Return val
    End Function

    Function LW_GetXAxis(fieldNo As Integer) As Integer Implements ScriptingInterfaces.Lannetec.IVOK.LW_GetXAxis, FB_Interfaces.Lannetec.IVOK.LW_GetXAxis
        If ModGlobal.ScriptEngine_Threaded = True Or Projekt.FB <> 0 Then
            Bildwechsel.ScriptAktiv = True
            Dim d As New DG_TYPE_LW_GetXAxis(AddressOf DG_LW_GetXAxis)
            Return fr.Invoke(d, New Object() {fieldNo})
        Else
            Return DG_LW_GetXAxis(fieldNo)
        End If
    End Function

    Public Function DG_LW_GetXAxis(ByVal fieldNo As Integer) As Integer

        Dim val As Integer
        Dim dg As DBReportPro = Nothing

        Try
            dg = GetDBRepByFieldNo(fieldNo)
            If Not dg Is Nothing Then
                val = dg.GetXAxis()
                Return val
            End If

            Return val

        Catch
        End Try

        Return val
    End Function
    Function LW_GetXAxisString(fieldNo As Integer) As String Implements ScriptingInterfaces.Lannetec.IVOK.LW_GetXAxisString, FB_Interfaces.Lannetec.IVOK.LW_GetXAxisString
        If ModGlobal.ScriptEngine_Threaded = True Or Projekt.FB <> 0 Then
            Bildwechsel.ScriptAktiv = True
            Dim d As New DG_TYPE_LW_GetXAxisString(AddressOf DG_LW_GetXAxisString)
            Return fr.Invoke(d, New Object() {fieldNo})
        Else
            Return DG_LW_GetXAxisString(fieldNo)
        End If
    End Function
    Public Function DG_LW_GetXAxisString(ByVal fieldNo As Integer) As String

        Dim val As String = Nothing
        Dim dg As DBReportPro = Nothing

        Try
            dg = GetDBRepByFieldNo(fieldNo)
            If Not dg Is Nothing Then
                val = dg.GetXAxisString()
                Return val
            End If

            Return val

        Catch
        End Try

        Return val
    End Function
    Function LW_GetXAxisPV(fieldNo As Integer) As String Implements ScriptingInterfaces.Lannetec.IVOK.LW_GetXAxisPV, FB_Interfaces.Lannetec.IVOK.LW_GetXAxisPV
        If ModGlobal.ScriptEngine_Threaded = True Or Projekt.FB <> 0 Then
            Bildwechsel.ScriptAktiv = True
            Dim d As New DG_TYPE_LW_GetXAxisPV(AddressOf DG_LW_GetXAxisPV)
            Return fr.Invoke(d, New Object() {fieldNo})
        Else
            Return DG_LW_GetXAxisPV(fieldNo)
        End If
    End Function
    Public Function DG_LW_GetXAxisPV(ByVal fieldNo As Integer) As String

        Dim val As String = Nothing
        Dim dg As DBReportPro = Nothing

        Try
            dg = GetDBRepByFieldNo(fieldNo)
            If Not dg Is Nothing Then
                val = dg.GetXAxisPV()
                Return val
            End If

            Return val

        Catch
        End Try

        Return val
    End Function
    Function LW_GetFactor(fieldNo As Integer, lineNo As Integer) As Single Implements ScriptingInterfaces.Lannetec.IVOK.LW_GetFactor, FB_Interfaces.Lannetec.IVOK.LW_GetFactor
        If ModGlobal.ScriptEngine_Threaded = True Or Projekt.FB <> 0 Then
            Bildwechsel.ScriptAktiv = True
            Dim d As New DG_TYPE_LW_GetFactor(AddressOf DG_LW_GetFactor)
            Return fr.Invoke(d, New Object() {fieldNo, lineNo})
        Else
            Return DG_LW_GetFactor(fieldNo, lineNo)
        End If
    End Function
    Public Function DG_LW_GetFactor(ByVal fieldNo As Integer, ByVal lineNo As Integer) As Single

        Dim val As Single
        Dim dg As DBReportPro = Nothing

        Try
            dg = GetDBRepByFieldNo(fieldNo)
            If Not dg Is Nothing Then
                val = dg.GetFactor(lineNo)
                Return val
            End If

            Return val

        Catch
        End Try

        Return val
    End Function
    Function LW_GetOffset(fieldNo As Integer, lineNo As Integer) As Single Implements ScriptingInterfaces.Lannetec.IVOK.LW_GetOffset, FB_Interfaces.Lannetec.IVOK.LW_GetOffset
        If ModGlobal.ScriptEngine_Threaded = True Or Projekt.FB <> 0 Then
            Bildwechsel.ScriptAktiv = True
            Dim d As New DG_TYPE_LW_GetOffset(AddressOf DG_LW_GetOffset)
            Return fr.Invoke(d, New Object() {fieldNo, lineNo})
        Else
            Return DG_LW_GetOffset(fieldNo, lineNo)
        End If
    End Function
    Public Function DG_LW_GetOffset(ByVal fieldNo As Integer, ByVal lineNo As Integer) As Single

        Dim val As Single
        Dim dg As DBReportPro = Nothing

        Try
            dg = GetDBRepByFieldNo(fieldNo)
            If Not dg Is Nothing Then
                val = dg.GetOffset(lineNo)
                Return val
            End If

            Return val

        Catch
        End Try

        Return val
    End Function

    Function LW_GetGridWidth(fieldNo As Integer) As Integer Implements ScriptingInterfaces.Lannetec.IVOK.LW_GetGridWidth, FB_Interfaces.Lannetec.IVOK.LW_GetGridWidth
        If ModGlobal.ScriptEngine_Threaded = True Or Projekt.FB <> 0 Then
            Bildwechsel.ScriptAktiv = True
            Dim d As New DG_TYPE_LW_GetGridWidth(AddressOf DG_LW_GetGridWidth)
            Return fr.Invoke(d, New Object() {fieldNo})
        Else
            Return DG_LW_GetGridWidth(fieldNo)
        End If
    End Function

    Public Function DG_LW_GetGridWidth(ByVal fieldNo As Integer) As Integer

        Dim gridWidth As Integer
        Dim dg As DBReportPro = Nothing

        Try
            dg = GetDBRepByFieldNo(fieldNo)
            If Not dg Is Nothing Then
                gridWidth = dg.GetGridWidth
                Return gridWidth
            End If

            Return gridWidth

        Catch
        End Try

        Return gridWidth
    End Function
    Function LW_GetGridHeight(fieldNo As Integer) As Integer Implements ScriptingInterfaces.Lannetec.IVOK.LW_GetGridHeight, FB_Interfaces.Lannetec.IVOK.LW_GetGridHeight
        If ModGlobal.ScriptEngine_Threaded = True Or Projekt.FB <> 0 Then
            Bildwechsel.ScriptAktiv = True
            Dim d As New DG_TYPE_LW_GetGridHeight(AddressOf DG_LW_GetGridHeight)
            Return fr.Invoke(d, New Object() {fieldNo})
        Else
            Return DG_LW_GetGridHeight(fieldNo)
        End If
    End Function

    Public Function DG_LW_GetGridHeight(ByVal fieldNo As Integer) As Integer

        Dim gridHeight As Integer
        Dim dg As DBReportPro = Nothing

        Try
            dg = GetDBRepByFieldNo(fieldNo)
            If Not dg Is Nothing Then
                gridHeight = dg.GetGridHeight
                Return gridHeight
            End If

            Return gridHeight

        Catch
        End Try

        Return gridHeight
    End Function
    Function LW_GetLineScale(fieldNo As Integer, lineNo As Integer) As Integer Implements ScriptingInterfaces.Lannetec.IVOK.LW_GetLineScale, FB_Interfaces.Lannetec.IVOK.LW_GetLineScale
        If ModGlobal.ScriptEngine_Threaded = True Or Projekt.FB <> 0 Then
            Bildwechsel.ScriptAktiv = True
            Dim d As New DG_TYPE_LW_Getlinescale(AddressOf DG_LW_Getlinescale)
            Return fr.Invoke(d, New Object() {fieldNo, lineNo})
        Else
            Return DG_LW_Getlinescale(fieldNo, lineNo)
        End If
    End Function

    Public Function DG_LW_Getlinescale(ByVal fieldNo As Integer, ByVal lineNo As Integer) As Integer
        Dim linescale As Integer
        Dim dg As DBReportPro = Nothing
        Try
            dg = GetDBRepByFieldNo(fieldNo)
            If Not dg Is Nothing Then
                linescale = dg.GetScaleFieldNr(lineNo)
                Return linescale
            End If
            Return linescale
        Catch
        End Try
        Return linescale
    End Function

#End Region

End Class
End Class
