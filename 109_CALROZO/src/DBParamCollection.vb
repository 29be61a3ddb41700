' Gathers database command parameters one at a time or in bulk, then exposes them by zero-based
' index or as an array; every member passes straight through to the private list.
Option Explicit On
Option Strict On


Imports System.Data
Public Class DBParamCollection
    Private paramList As New List(Of System.Data.IDbDataParameter)

#Region " Public Methods "
    Public Sub Add(ByVal value As IDbDataParameter)
        paramList.Add(value)
    End Sub
    Public Sub AddRange(ByVal collection As IEnumerable(Of IDbDataParameter))
        paramList.AddRange(collection)
    End Sub
    Public Sub Clear()
        paramList.Clear()
    End Sub
    ''' <summary>
    ''' List.ToArray builds a new array, so later Add or Clear calls leave arrays already returned
    ''' unchanged.
    ''' </summary>
    Public Function ToArray() As System.Data.IDbDataParameter()
        Return paramList.ToArray
    End Function
#End Region

#Region " Public Properties "
    Default Public ReadOnly Property Item(ByVal index As Integer) As System.Data.IDbDataParameter
        Get
            Return paramList(index)
        End Get
    End Property
    Public ReadOnly Property Count() As Integer
        Get
            Return paramList.Count
        End Get
    End Property
#End Region

End Class
