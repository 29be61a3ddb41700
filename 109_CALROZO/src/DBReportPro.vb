' Partial DBReportPro class, derived from CSteuerelement, that declares accessors for report lines
' and the X axis plus a file loader and a print-readiness check. Lines can be set by column name
' or by a gr/pv byte pair, and the X axis additionally by column number.
Imports Microsoft.VisualBasic.FileIO.FileSystem
Imports VB = Microsoft.VisualBasic
Imports Schnittstellen
Imports System.Runtime.InteropServices
Imports Microsoft.Reporting.WinForms


Partial Public Class DBReportPro
    Inherits CSteuerelement

    Public Function GetLineValueAtCursorInt(ByVal lineNo As Integer) As Integer

    End Function

    Public Function GetLineValueAtCursorReal(ByVal lineNo As Integer) As Single

    End Function
    Public Sub SetLine(ByVal index As Integer, ByVal column As String)

    End Sub

    Public Function GetLineString(ByVal index As Integer) As String

    End Function

    ''' <summary>
    ''' Overloads SetLine by signature, so a call passing two Byte values picks this form rather
    ''' than the column-name form.
    ''' </summary>
    Public Sub SetLine(ByVal index As Integer, ByVal gr As Byte, ByVal pv As Byte)

    End Sub

    Public Function GetLinePV(ByVal index As Integer) As String

    End Function

    Public Sub SetXAxis(ByVal columnNo As Integer)

    End Sub

    Public Function GetXAxis() As Integer

    End Function

    Public Sub SetXAxis(ByVal column As String)

    End Sub

    Public Function GetXAxisString() As String

    End Function

    Public Sub SetXAxis(ByVal gr As Byte, ByVal pv As Byte)

    End Sub

    Public Function GetXAxisPV() As String

    End Function

    ''' <summary>
    ''' If the caller omits them, the separator is a semicolon and Encoder is 0.
    ''' </summary>
    Public Sub LoadFile(ByVal filename As String, ByVal startRecord As Integer, ByVal endRecord As Integer, Optional ByVal sTrenner As String = ";", Optional ByVal Encoder As Integer = 0)

    End Sub
    ''' <summary>
    ''' Returns True with no condition, so any caller that checks readiness before printing always
    ''' proceeds.
    ''' </summary>
    Public Function readyToPrint() As Boolean
        Return True
    End Function
End Class
