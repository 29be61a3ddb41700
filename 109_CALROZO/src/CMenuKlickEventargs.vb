''' <summary>
''' Event payload for menu clicks, carrying an integer picture index and the CMenü that sent it;
''' until they are set, these read as 0 and Nothing.
''' </summary>
Public Class CMenüKlickEventArgs
    Inherits System.EventArgs

    Public Property BildIndex() As Integer
        Get
            Return Me.m_BildIndex

        End Get
        Set(ByVal Value As Integer)
            Me.m_BildIndex = Value
        End Set
    End Property

    Public Property Sender() As CMenü
        Get
            Return Me.m_Sender
        End Get
        Set(ByVal Value As CMenü)
            Me.m_Sender = Value
        End Set
    End Property

    Private m_BildIndex As Integer
    Private m_Sender As CMenü

End Class
