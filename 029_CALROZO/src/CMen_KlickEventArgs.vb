''' <summary>
''' Event data for a menu click, holding the picture index and the CMenü that raised it; both stay 0
''' and Nothing until set.
''' </summary>
Public Class CMenüKlickEventArgs
    Inherits EventArgs
    Private m_BildIndex As Integer = Nothing
    Private m_sender As CMenü = Nothing

    Public Property BildIndex As Integer
        Get
            Return m_BildIndex
        End Get
        Set(value As Integer)
            m_BildIndex = value
        End Set
    End Property

    Public Property Sender() As CMenü
        Get
            Return m_sender
        End Get
        Set(ByVal value As CMenü)
            m_sender = value
        End Set
    End Property

End Class
