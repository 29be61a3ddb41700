''' <summary>
''' Holds one fan's addresses, speeds, set value and failure state as six fields behind pass-through
''' properties that store whatever they are given. No member computes anything or ties one value to
''' another.
''' </summary>
Public Class FanInfo
    Private _FanAddress As String
    Private _LogicalAddress As String
    ''' <summary>
    ''' Nothing keeps CurrentSpeed within 0 and MaxSpeed, and SetValue is not compared with either,
    ''' so callers must check ranges themselves.
    ''' </summary>
    Private _CurrentSpeed As Integer
    Private _MaxSpeed As Integer
    Private _SetValue As Integer
    ''' <summary>
    ''' HasFailure is a String rather than a Boolean, so callers must compare its text, and it reads
    ''' as Nothing until set.
    ''' </summary>
    Private _HasFailure As String

    Public Property FanAddress As String
        Get
            Return _FanAddress
        End Get
        Set(value As String)
            _FanAddress = value
        End Set
    End Property

    Public Property LogicalAddress As String
        Get
            Return _LogicalAddress
        End Get
        Set(value As String)
            _LogicalAddress = value
        End Set
    End Property

    Public Property CurrentSpeed As Integer
        Get
            Return _CurrentSpeed
        End Get
        Set(value As Integer)
            _CurrentSpeed = value
        End Set
    End Property

    Public Property MaxSpeed As Integer
        Get
            Return _MaxSpeed
        End Get
        Set(value As Integer)
            _MaxSpeed = value
        End Set
    End Property

    Public Property SetValue As Integer
        Get
            Return _SetValue
        End Get
        Set(value As Integer)
            _SetValue = value
        End Set
    End Property

    Public Property HasFailure As String
        Get
            Return _HasFailure
        End Get
        Set(value As String)
            _HasFailure = value
        End Set
    End Property
End Class
