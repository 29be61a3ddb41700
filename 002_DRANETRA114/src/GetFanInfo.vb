Public Class GetFanInfo
    ''' <summary>
    ''' Result starts as an empty FanInfo list, but its setter still accepts Nothing.
    ''' </summary>
    Private _Result As List(Of FanInfo) = New List(Of FanInfo)()

    Public Property Result As List(Of FanInfo)
        Get
            Return _Result
        End Get
        Set(value As List(Of FanInfo))
            _Result = value
        End Set
    End Property
End Class
