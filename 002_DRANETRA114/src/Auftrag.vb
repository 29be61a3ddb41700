''' <summary>
''' Holds one Auftrag's values as nine private fields, each exposed by a property that reads and
''' writes its own field directly with no checks, conversion or links between values. Any Integer or
''' String a caller passes is stored as given.
''' </summary>
Public Class Auftrag
    ''' <summary>
    ''' Integer fields start at 0 until a setter runs, so an unset AuftragsID, ID or Anzahl cannot
    ''' be told apart from one set to 0.
    ''' </summary>
    Private _AuftragsID As Integer
    Private _InterfaceID As Integer
    Private _Group As Integer
    Private _ID As Integer
    ''' <summary>
    ''' Arg1 and Arg2 have no initializer, so they read as Nothing until assigned, and the setters
    ''' also accept Nothing.
    ''' </summary>
    Private _Arg1 As String
    Private _Arg2 As String
    Private _GR As Integer
    Private _PV As Integer
    Private _Anzahl As Integer

    Public Property AuftragsID As Integer
        Get
            Return _AuftragsID
        End Get
        Set(value As Integer)
            _AuftragsID = value
        End Set
    End Property

    Public Property InterfaceID As Integer
        Get
            Return _InterfaceID
        End Get
        Set(value As Integer)
            _InterfaceID = value
        End Set
    End Property

    Public Property Group As Integer
        Get
            Return _Group
        End Get
        Set(value As Integer)
            _Group = value
        End Set
    End Property

    Public Property ID As Integer
        Get
            Return _ID
        End Get
        Set(value As Integer)
            _ID = value
        End Set
    End Property

    Public Property Arg1 As String
        Get
            Return _Arg1
        End Get
        Set(value As String)
            _Arg1 = value
        End Set
    End Property

    Public Property Arg2 As String
        Get
            Return _Arg2
        End Get
        Set(value As String)
            _Arg2 = value
        End Set
    End Property

    Public Property GR As Integer
        Get
            Return _GR
        End Get
        Set(value As Integer)
            _GR = value
        End Set
    End Property

    Public Property PV As Integer
        Get
            Return _PV
        End Get
        Set(value As Integer)
            _PV = value
        End Set
    End Property

    Public Property Anzahl As Integer
        Get
            Return _Anzahl
        End Get
        Set(value As Integer)
            _Anzahl = value
        End Set
    End Property
End Class
