''' <summary>
''' Wraps a list of DataPoint lists in Result, which starts as an empty outer list; the setter
''' accepts any list or Nothing.
''' </summary>
Public Class GetAvailableDataPoints
    Private _Result As List(Of List(Of DataPoint)) = New List(Of List(Of DataPoint))()

    Public Property Result As List(Of List(Of DataPoint))
        Get
            Return _Result
        End Get
        Set(value As List(Of List(Of DataPoint)))
            _Result = value
        End Set
    End Property
End Class
