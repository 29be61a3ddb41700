' Wraps a List of IDbDataParameter so callers can gather command parameters, read them by position
' and pass them on as an array. Every member checks that the list exists, and reads past the end
' return Nothing instead of throwing.
Imports System
Imports System.Data
Imports System.Collections
Imports System.Collections.Generic

Public Class DBParamCollection
    Private _params As New List(Of IDbDataParameter)()

    Public Sub Add(ByVal value As IDbDataParameter)
        If _params IsNot Nothing Then
            _params.Add(value)
        End If
    End Sub

    Public Sub AddRange(ByVal collection As IEnumerable(Of IDbDataParameter))
        If _params IsNot Nothing Then
            _params.AddRange(collection)
        End If
    End Sub

    Public Sub Clear()
        If _params IsNot Nothing Then
            _params.Clear()
        End If
    End Sub

    Public Function ToArray() As IDbDataParameter()
        If _params IsNot Nothing Then
            Return _params.ToArray()
        End If

        Return Nothing
    End Function

    Default Public ReadOnly Property Item(ByVal index As Integer) As IDbDataParameter
        Get
            ' Only the upper bound is checked: with two parameters stored, index 2 or higher
            ' returns Nothing.
            If _params IsNot Nothing AndAlso _params.Count > index Then
                Return _params(index)
            End If
            Return Nothing
        End Get
    End Property

    Public ReadOnly Property Count() As Integer
        Get
            If _params IsNot Nothing Then
                Return _params.Count
            End If
            Return 0
        End Get
    End Property
End Class
