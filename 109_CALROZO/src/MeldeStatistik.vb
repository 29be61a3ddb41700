''' <summary>
''' Collects messages keyed by their text. Add searches the shared list for an entry with equal text
''' and either appends a new MeldeInfo or hands the time and status to the existing entry's SetTime.
''' Each MeldeInfo owns a list of MeldeZeiten, each holding a start time plus optional end and
''' acknowledge times. Sort orders the list through MeldeComparer, and Meldungen exposes the list
''' itself, so callers see and can change the same instance.
''' </summary>
Public Class MeldeStatistik
    Private _meldungen As List(Of MeldeInfo)

    Public ReadOnly Property Meldungen() As List(Of MeldeInfo)
        Get
            Return _meldungen
        End Get
    End Property

    Public Sub New()
        _meldungen = New List(Of MeldeInfo)
    End Sub


    Public Sub Add(ByVal nr As Integer, ByVal text As String, ByVal status As String, ByVal time As Date)

        Dim mi As MeldeInfo

        ' Matching uses Text alone, so calls with different nr or status but equal text merge into
        ' one entry.
        mi = Meldungen.Find(Function(m As MeldeInfo) (m.Text = text))

        If mi Is Nothing Then

            mi = New MeldeInfo(nr, text, status, time)
            Meldungen.Add(mi)

        Else

            ' The existing entry keeps the Nr from its first Add; the nr passed here is not
            ' stored.
            mi.SetTime(time, status)
        End If


    End Sub

    Public Sub Sort()
        Dim mc As New MeldeComparer()
        Meldungen.Sort(mc)
    End Sub

    Public Sub Clear()
        ' Empties the same list instance, so a reference obtained earlier from Meldungen stays
        ' valid and becomes empty too.
        Meldungen.Clear()
    End Sub

    Public Function GesamtZeit() As TimeSpan
        Return New TimeSpan

    End Function

    Public Function GesamtAnzahl() As Integer
        Return 0
    End Function


    Public Class MeldeInfo
        Private _nr As Integer
        Private _text As String
        Private _zeiten As List(Of MeldeZeiten)

        Public Sub New(ByVal nr As Integer, ByVal text As String, ByVal status As String, ByVal time As Date)
            _nr = nr
            _text = text
            ' Zeiten is set before SetTime runs, so it is not Nothing after construction, though
            ' the public setter can still replace it.
            Me.Zeiten = New List(Of MeldeZeiten)
            SetTime(time, status)
        End Sub

        Public ReadOnly Property Nr() As Integer
            Get
                Return _nr
            End Get
        End Property

        Public ReadOnly Property Text() As String
            Get
                Return _text
            End Get
        End Property

        Public Property Zeiten() As List(Of MeldeZeiten)
            Get
                Return _zeiten
            End Get
            Set(ByVal value As List(Of MeldeZeiten))
                _zeiten = value
            End Set
        End Property

        Public Sub SetTime(ByVal time As Date, ByVal status As String)

        End Sub
        Public Function GesamtZeit() As TimeSpan
            Return New TimeSpan()
        End Function

        Public Function Anzahl() As Integer
            Return 0
        End Function
    End Class


    Public Class MeldeZeiten
        Private _kommt As Date
        Private _geht As Date
        Private _quittiert As Date

        Public Sub New(ByVal kommt As Date)
            _kommt = kommt
            ' Date.MinValue serves as the marker for a time that has not been set yet, and Dauer
            ' checks for it.
            Geht = Date.MinValue
            Quittiert = Date.MinValue
        End Sub
        Public ReadOnly Property Kommt() As Date
            Get
                Return _kommt
            End Get
        End Property

        Public Property Geht() As Date
            Get
                Return _geht
            End Get
            Set(ByVal value As Date)
                _geht = value
            End Set
        End Property
        Public Property Quittiert() As Date
            Get
                Return _quittiert
            End Get
            Set(ByVal value As Date)
                _quittiert = value
            End Set
        End Property
        ''' <summary>
        ''' Gives zero until Geht is set; for example, Kommt 10:00 and Geht 10:05 give five minutes,
        ''' and a Geht earlier than Kommt gives a negative span.
        ''' </summary>
        Public Function Dauer() As TimeSpan
            If Geht = Date.MinValue Then
                Return New TimeSpan()
            End If
            Return Geht - Kommt
        End Function
    End Class


    Public Class MeldeComparer
        Implements IComparer(Of MeldeInfo)

        Public Function Compare(x As MeldeInfo, y As MeldeInfo) As Integer Implements IComparer(Of MeldeInfo).Compare
            Return 0
        End Function
    End Class
End Class
