' A string comparer for sorting, built from a column index, a split separator (comma by default)
' and per-column numeric flags. Compare returns 0 for every pair.
Imports System.Collections
Imports System.Collections.Generic

Imports System.Windows.Forms
Imports Schnittstellen.DBData
''' <summary>This class is an implementation of the 'IComparer' interface.</summary>
Public Class ListViewItemComparer
    Implements IComparer(Of String)
    Private col As Integer = 0
    Private mSplitString As String = ","
    Private coltypesarray As Boolean()

    ''' <summary>
    ''' The flags array is kept by reference, so later changes the caller makes to it are seen here.
    ''' </summary>
    Public Sub New(ByVal columnIndex As Integer, ByVal splitString As String, ByVal isNumericType As Boolean())
        Me.col = columnIndex
        Me.mSplitString = splitString
        Me.coltypesarray = isNumericType
    End Sub 'New

    Public Function Compare(ByVal x As String, ByVal y As String) As Integer Implements IComparer(Of String).Compare
        Return 0
    End Function 'Compare

End Class 'end of ListViewItemComparer
