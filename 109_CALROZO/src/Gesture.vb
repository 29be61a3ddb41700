' Holds one gesture's settings: the action to run, a picture number, a ModGlobal.PVADR value and
' an Active flag, each in a private field behind a read/write property that stores the value
' unchanged.
Imports System.Xml

Public Class Gesture

    Private _action As GestureAction

    Public Property Action As GestureAction
        Get
            Return _action
        End Get
        Set(value As GestureAction)
            _action = value
        End Set
    End Property

    Private _picture As Integer

    ''' <summary>
    ''' No range is enforced, so zero or negative picture numbers are stored as given.
    ''' </summary>
    Public Property Picture As Integer
        Get
            Return _picture
        End Get
        Set(value As Integer)
            _picture = value
        End Set
    End Property

    Private _PVAdr As ModGlobal.PVADR

    Public Property PVAdr As ModGlobal.PVADR
        Get
            Return _PVAdr
        End Get
        Set(value As ModGlobal.PVADR)
            _PVAdr = value
        End Set
    End Property

    Private _active As Boolean

    Public Property Active As Boolean
        Get
            Return _active

        End Get
        Set(value As Boolean)
            _active = value
        End Set
    End Property

    Public Shared Function FromXML(xmlNode As XmlNode) As Gesture

    End Function
End Class
