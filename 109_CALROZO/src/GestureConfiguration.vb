''' <summary>
''' Groups the gestures assigned to one picture number. The number is fixed by the constructor and
''' exposed read-only, while four pan directions, zoom and rotate each get their own Gesture slot.
''' The slots start as Nothing and are filled through setters, and LoadFromFile is declared to
''' return these configurations as a List.
''' </summary>
Public Class GestureConfiguration

    Private _picNr As Integer

    ''' <summary>
    ''' This is the only place PicNr is set, so a configuration cannot later be moved to another
    ''' picture.
    ''' </summary>
    Public Sub New(picNr As Integer)
        _picNr = picNr
    End Sub

    Public ReadOnly Property PicNr As Integer
        Get
            Return _picNr
        End Get
    End Property

    ''' <summary>
    ''' Only references are stored, so one Gesture may sit in several slots and a change to it shows
    ''' in each.
    ''' </summary>
    Private _panLeftGesture As Gesture
    Private _panRightGesture As Gesture
    Private _panTopGesture As Gesture
    Private _panBottomGesture As Gesture
    Private _zoomGesture As Gesture
    Private _rotateGesture As Gesture

    Public Property PanLeftGesture As Gesture
        Get
            Return _panLeftGesture
        End Get
        Set(value As Gesture)
            _panLeftGesture = value
        End Set
    End Property

    Public Property PanRightGesture As Gesture
        Get
            Return _panRightGesture

        End Get
        Set(value As Gesture)
            _panRightGesture = value
        End Set
    End Property

    Public Property PanTopGesture As Gesture
        Get
            Return _panTopGesture
        End Get
        Set(value As Gesture)
            _panTopGesture = value
        End Set
    End Property

    Public Property PanBottomGesture As Gesture
        Get
            Return _panBottomGesture
        End Get
        Set(value As Gesture)
            _panBottomGesture = value
        End Set
    End Property

    Public Property ZoomGesture As Gesture
        Get
            Return _zoomGesture
        End Get
        Set(value As Gesture)
            _zoomGesture = value
        End Set
    End Property

    Public Property RotateGesture As Gesture
        Get
            Return _rotateGesture
        End Get
        Set(value As Gesture)
            _rotateGesture = value
        End Set
    End Property

    Public Shared Function LoadFromFile(path As String) As List(Of GestureConfiguration)

    End Function
End Class
