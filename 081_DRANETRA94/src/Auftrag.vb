''' <summary>
''' Holds one job as plain read/write properties: an integer ID, zone and device strings, two free
''' string arguments and the integers GR and PV, with setters that store values unchecked.
''' </summary>
Public Class Auftrag
    ''' <summary>
    ''' String fields stay Nothing and integer fields stay 0 until their property is set, so readers
    ''' must allow for unset values.
    ''' </summary>
    Private _ID As Integer
    Private _Zone As String
    Private _Device As String
    Private _Arg1 As String
    Private _Arg2 As String
    Private _GR As Integer
    Private _PV As Integer

    Public Property ID() As Integer
        Get
            Return _ID
        End Get
        Set(ByVal value As Integer)
            _ID = value
        End Set
    End Property
    Public Property Zone() As String
        Get
            Return _Zone
        End Get
        Set(ByVal value As String)
            _Zone = value
        End Set
    End Property
    Public Property Device() As String
        Get
            Return _Device
        End Get
        Set(ByVal value As String)
            _Device = value
        End Set
    End Property
    Public Property Arg1() As String
        Get
            Return _Arg1
        End Get
        Set(ByVal value As String)
            _Arg1 = value
        End Set
    End Property
    Public Property Arg2() As String
        Get
            Return _Arg2
        End Get
        Set(ByVal value As String)
            _Arg2 = value
        End Set
    End Property
    ''' <summary>
    ''' GR and PV are plain integers with no range check, so zero or negative values are kept as
    ''' given.
    ''' </summary>
    Public Property GR() As Integer
        Get
            Return _GR
        End Get
        Set(ByVal value As Integer)
            _GR = value
        End Set
    End Property
    Public Property PV() As Integer
        Get
            Return _PV
        End Get
        Set(ByVal value As Integer)
            _PV = value
        End Set
    End Property
End Class
