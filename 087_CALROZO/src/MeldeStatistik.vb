''' <summary>
''' Collects messages by their integer number, each holding a list of time entries with a start, go
''' and acknowledge timestamp, and totals how often and how long the messages were active. Add looks
''' up a message by number and passes the status and time on to SetTime, or creates a new MeldeInfo
''' if the number is not in the list yet. Status "-N" opens a new time entry, while "-G" and "-Q"
''' stamp the newest entry. Dauer measures each entry, MeldeInfo.GesamtZeit sums these per message,
''' and the outer GesamtZeit sums them over all messages. Sort orders messages by number through
''' MeldeComparer.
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

    ''' <summary>
    ''' The linear search keeps message numbers unique. Only the first entry with a matching number
    ''' is updated, and the text is ignored for an existing message, so the text from the first call
    ''' stays.
    ''' </summary>
    Public Sub Add(ByVal nr As Integer, ByVal text As String, ByVal status As String, ByVal time As Date)
        If Not _meldungen Is Nothing Then
            Dim found As Boolean = False

            For i As Integer = 0 To _meldungen.Count - 1
                If Not _meldungen(i) Is Nothing Then
                    If _meldungen(i).Nr = nr Then
                        _meldungen(i).SetTime(time, status)
                        found = True
                        Exit For
                    End If
                End If
            Next

            If Not found Then
                _meldungen.Add(New MeldeStatistik.MeldeInfo(nr, text, status, time))
            End If
        End If
    End Sub

    ''' <summary>
    ''' Any exception from the comparer or the sort is swallowed, so the caller cannot tell whether
    ''' the list was sorted.
    ''' </summary>
    Public Sub Sort()
        Try
            If Not _meldungen Is Nothing Then
                _meldungen.Sort(New CALROZO.MeldeStatistik.MeldeComparer())
            End If
        Catch : End Try
    End Sub

    ''' <summary>
    ''' If the list is Nothing, Clear also recreates it, which makes Add and the totals usable
    ''' again.
    ''' </summary>
    Public Sub Clear()
        If Not _meldungen Is Nothing Then
            _meldungen.Clear()
        Else
            _meldungen = New List(Of MeldeStatistik.MeldeInfo)
        End If
    End Sub

    ''' <summary>
    ''' Entries that are Nothing are skipped. An empty list gives a zero TimeSpan.
    ''' </summary>
    Public Function GesamtZeit() As TimeSpan
        Dim gesamt As New TimeSpan()

        If Not _meldungen Is Nothing AndAlso _meldungen.Count > 0 Then
            For i As Integer = 0 To _meldungen.Count - 1
                If Not _meldungen(i) Is Nothing Then
                    gesamt = gesamt.Add(_meldungen(i).GesamtZeit)
                End If
            Next
        End If

        Return gesamt
    End Function

    ''' <summary>
    ''' On any exception the total falls back to 0 rather than a partial sum.
    ''' </summary>
    Public Function GesamtAnzahl() As Integer
        Dim gesamt As Integer = 0
        Try
            If Not _meldungen Is Nothing AndAlso _meldungen.Count > 0 Then
                For i As Integer = 0 To _meldungen.Count - 1
                    If Not _meldungen(i) Is Nothing Then
                        gesamt += _meldungen(i).Anzahl
                    End If
                Next
            End If
        Catch : gesamt = 0 : End Try
        Return gesamt
    End Function

    Public Class MeldeInfo
        Private _nr As Integer
        Private _text As String
        Private _zeiten As List(Of MeldeZeiten)

        ''' <summary>
        ''' A trimmed, case-insensitive "-N" opens the first entry at the given time. Any other
        ''' status, including Nothing, opens an entry at midnight of that day and then applies the
        ''' status. For example, a first event "-G" at 14:30 produces an entry from 00:00 to 14:30,
        ''' so the message counts as active since midnight.
        ''' </summary>
        Public Sub New(nr As Integer, text As String, status As String, time As Date)
            _nr = nr
            _text = text
            _zeiten = New List(Of MeldeZeiten)

            If Not status Is Nothing AndAlso String.Compare(status.Trim, "-N", True) = 0 Then
                _zeiten.Add(New MeldeZeiten(time))
            Else
                _zeiten.Add(New MeldeZeiten(New Date(time.Year, time.Month, time.Day, 0, 0, 0)))
                SetTime(time, status)
            End If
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

        ''' <summary>
        ''' Select Case True runs only the first branch whose comparison holds. "-G" and "-Q" change
        ''' only the last entry and do nothing when the list is empty. An empty, unknown or Nothing
        ''' status leaves the entries unchanged.
        ''' </summary>
        Public Sub SetTime(ByVal time As Date, ByVal status As String)
            If Not status Is Nothing AndAlso status <> String.Empty Then
                If Not _zeiten Is Nothing Then
                    Dim ind As Integer, ind2 As Integer
                    Select Case True
                        Case String.Compare(status.Trim, "-N", True) = 0
                            _zeiten.Add(New MeldeZeiten(time))
                        Case String.Compare(status.Trim, "-G", True) = 0
                            If _zeiten.Count > 0 Then
                                ind = _zeiten.Count - 1
                                _zeiten.Item(ind).Geht = time
                            End If
                        Case String.Compare(status.Trim, "-Q", True) = 0
                            If _zeiten.Count > 0 Then
                                ind2 = _zeiten.Count - 1
                                _zeiten.Item(ind2).Quittiert = time
                            End If
                    End Select
                End If
            End If
        End Sub

        ''' <summary>
        ''' If a Dauer call throws, the whole sum for this message resets to zero.
        ''' </summary>
        Public Function GesamtZeit() As TimeSpan
            Dim gesamt As New TimeSpan()
            Try
                If Not _zeiten Is Nothing AndAlso _zeiten.Count > 0 Then
                    For i As Integer = 0 To _zeiten.Count - 1
                        If Not _zeiten(i) Is Nothing Then
                            gesamt = gesamt.Add(_zeiten(i).Dauer)
                        End If
                    Next
                End If
            Catch : gesamt = New TimeSpan(0) : End Try
            Return gesamt
        End Function

        ''' <summary>
        ''' Anzahl equals the number of time entries. That is the entry opened by the constructor
        ''' plus one for each later "-N". The value is 0 when the list is Nothing or empty, because
        ''' New Integer is 0.
        ''' </summary>
        Public Function Anzahl() As Integer
            Dim anz As New Integer
            Try
                If Not _zeiten Is Nothing AndAlso _zeiten.Count > 0 Then
                    Return _zeiten.Count
                End If
            Catch : End Try
            Return anz
        End Function
    End Class
    Public Class MeldeZeiten
        Private _kommt As Date
        Private _geht As Date
        Private _quittiert As Date

        ''' <summary>
        ''' Geht and Quittiert start as the default Date, and Dauer reads that value as "not gone
        ''' yet".
        ''' </summary>
        Public Sub New(ByVal kommt As Date)
            _kommt = kommt
            _geht = New Date()
            _quittiert = New Date()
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
                ' Assigning an unchanged value is skipped. Setting the default Date again keeps
                ' the entry open for Dauer.
                If Not value = _geht Then
                    _geht = value
                End If
            End Set
        End Property

        Public Property Quittiert() As Date
            Get
                Return _quittiert
            End Get
            Set(ByVal value As Date)
                If Not value = _quittiert Then
                    _quittiert = value
                End If
            End Set
        End Property

        ''' <summary>
        ''' With a go time set, Dauer is simply Geht minus Kommt. While open, an entry started today
        ''' at 08:00 yields its time up to now, so at 10:30 the result is 2:30. Checking year, month
        ''' and day together amounts to comparing the date part with Today.
        ''' </summary>
        Public Function Dauer() As TimeSpan
            Dim dauerTime As New TimeSpan()
            Try
                If Not _geht = New Date() Then
                    dauerTime = _geht.Subtract(_kommt)
                Else
                    If _kommt.Year = Today.Year Then
                        If _kommt.Month = Today.Month Then
                            If _kommt.Day = Today.Day Then
                                dauerTime = Now.Subtract(_kommt)
                                Exit Try
                            End If
                        End If
                    End If
                    ' An open entry from an earlier day is capped at that day's end. For example,
                    ' a start at 22:00 gives 1:59:59.999.
                    Dim d As New Date(_kommt.Year, _kommt.Month, _kommt.Day, 23, 59, 59, 999)
                    dauerTime = d.Subtract(_kommt)
                End If
            Catch : dauerTime = New TimeSpan(0) : End Try
            Return dauerTime
        End Function
    End Class
    Public Class MeldeComparer
        Implements IComparer(Of MeldeInfo)
        ''' <summary>
        ''' Comparison is by Nr only. When either side is Nothing, or on an exception, the result is
        ''' 0, so the pair counts as equal.
        ''' </summary>
        Public Function Compare(x As CALROZO.MeldeStatistik.MeldeInfo, y As CALROZO.MeldeStatistik.MeldeInfo) As Integer Implements System.Collections.Generic.IComparer(Of CALROZO.MeldeStatistik.MeldeInfo).Compare
            Try
                If Not x Is Nothing AndAlso Not y Is Nothing Then
                    If x.Nr > y.Nr Then
                        Return 1
                    ElseIf x.Nr < y.Nr Then
                        Return -1
                    Else
                        Return 0
                    End If
                End If
            Catch : End Try
            Return 0
        End Function
    End Class
End Class
