Option Strict Off
Option Explicit On

Imports System
Imports System.Collections
Imports System.Data
Imports System.Data.SqlClient
Imports System.Data.SqlTypes
Imports System.Math
Imports FirebirdSql.Data.FirebirdClient
Imports FB_Interfaces

''' <summary>
''' Beinhaltet die Logik des CALROZO-Meldesystems
''' </summary>
''' <remarks></remarks>
Partial Public Class CMeldeSystem

    Private Structure StructMeldungenEx
        Public Meldung As CMeldeSystem.stcMeldung
        Public Geht As Boolean
    End Structure

    ''' <summary>
    ''' A history entry with NR = bit * 1000 + status. For example, bit 12 arriving with status 1
    ''' gives 12001, and status 0 marks an acknowledgement.
    ''' </summary>
    Public Structure TempMeldungStructure
        Public NR As Integer
        Public Zeitpunkt As Date
        Public Status As Integer
        Public Eintrag As String
    End Structure

    ''' <summary>
    ''' StehtAn means the alarm is currently active, and Quittiert means it has been acknowledged.
    ''' </summary>
    Public Structure stcMeldung
        Public Bit As Short
        Public Zeitpunkt As Date
        Public Quittiert As Boolean
        Public StehtAn As Boolean
        Public MsgProto As Boolean
        Public Text As String
    End Structure

    Private TempMeldungen As Queue
    Private MaxTempMeldungen As Integer
    Private m_TemPMeldungenChangedFlag As Boolean
    ''' <summary>
    ''' Set by every change to the history queue and cleared only by HoleTempMeldungsliste.
    ''' </summary>
    Public Function TempMeldungenChanged() As Boolean
        If m_TemPMeldungenChangedFlag Then
            Return True
        Else
            Return False
        End If
    End Function

    Public Function AnzahlTempMeldungen() As Integer
        SyncLock TempMeldungen.SyncRoot
            Return TempMeldungen.Count
        End SyncLock
    End Function
    ''' <summary>
    ''' Records an alarm state change in the short history. KommtGehtQuittiert becomes the status
    ''' part of NR; AddMeldung passes 1, and 0 is written as an acknowledgement.
    ''' </summary>
    Private Sub AddTempMeldung(ByVal meldung As CALROZO.CMeldeSystem.stcMeldung, ByVal KommtGehtQuittiert As Integer)
        Dim stM As New TempMeldungStructure
        SyncLock TempMeldungen.SyncRoot

            ' Prüfung, ob letzte Meldung noch in der Liste steht ist. Wenn Ja, dann brauchen wir nur den
            ' Zustand anzupassen.
            If TempMeldungen.Count > 0 Then
                Dim Position As Integer = TempMeldungen.Count - 1
                ' The search starts at the last index. An alarm with no history entry, and one
                ' whose only match is the newest entry, both take the Else branch below.
                Dim latestPosition As Integer = Position
                Dim I As Integer
                For I = 0 To Position
                    ' NR is Bit * 1000 + status, so dividing by 1000 recovers the bit. For
                    ' example, 12001 / 1000 = 12.001, which CType turns into 12. This holds only
                    ' while the status stays below 500, because CType to Integer rounds to the
                    ' nearest value instead of truncating.
                    Dim Meldebit As Integer = CType(CType(TempMeldungen.ToArray()(I), TempMeldungStructure).NR / 1000, Integer)
                    If Meldebit = meldung.Bit Then
                        latestPosition = I
                    End If
                Next I
                If latestPosition <> Position Then
                    Dim MTemp As TempMeldungStructure = CType(TempMeldungen.ToArray()(latestPosition), TempMeldungStructure)
                    ' Status 0 marks an acknowledged entry. Any other status means this alarm's
                    ' latest history entry is still open, so the new state is appended at once and
                    ' the method returns.
                    If MTemp.Status <> 0 Then
                        stM.NR = meldung.Bit * 1000 + KommtGehtQuittiert
                        stM.Status = KommtGehtQuittiert
                        stM.Zeitpunkt = meldung.Zeitpunkt

                        ' Status 0 is the acknowledgement state, and its text gets the " Quit"
                        ' suffix so the history shows it apart from the arrival.
                        If KommtGehtQuittiert = 0 Then
                            stM.Eintrag = meldung.Text & " Quit"
                        Else
                            stM.Eintrag = meldung.Text
                        End If
                        TempMeldungen.Enqueue(stM)
                        While TempMeldungen.Count > MaxTempMeldungen
                            TempMeldungen.Dequeue()
                        End While
                        m_TemPMeldungenChangedFlag = True
                        Return
                    Else
                        ' Letzten Eintrag löschen, da die Meldung schon aus der Liste raus ist!
                        TempMeldungen.Dequeue()
                        ' The Dequeue above removes the oldest entry at the head of the queue, not
                        ' the matched one. Execution then continues to trimming and the duplicate
                        ' check.
                        m_TemPMeldungenChangedFlag = True
                    End If
                Else
                    ' Erster Eintrag überspringen
                    stM.NR = meldung.Bit * 1000 + KommtGehtQuittiert
                    ' This path returns without the duplicate check and trims the queue to
                    ' MaxTempMeldungen before returning.
                    stM.Status = KommtGehtQuittiert
                    stM.Zeitpunkt = meldung.Zeitpunkt

                    If KommtGehtQuittiert = 0 Then
                        stM.Eintrag = meldung.Text & " Quit"
                    Else
                        stM.Eintrag = meldung.Text
                    End If
                    TempMeldungen.Enqueue(stM)
                    While TempMeldungen.Count > MaxTempMeldungen
                        TempMeldungen.Dequeue()
                    End While
                    m_TemPMeldungenChangedFlag = True
                    Return

                End If


            End If


            ' Trims from the head, the oldest entries, down to MaxTempMeldungen (20 from the
            ' constructor). This is reached only from an empty queue or from the
            ' acknowledged-entry branch.
            While TempMeldungen.Count > MaxTempMeldungen
                TempMeldungen.Dequeue()
                m_TemPMeldungenChangedFlag = True
            End While

            Dim xM As Object
            For Each xM In TempMeldungen
                Dim MM As TempMeldungStructure = xM

                ' An equal NR means the same bit already has an entry with the same status
                ' somewhere in the history, so nothing is added.
                If MM.NR = meldung.Bit * 1000 + KommtGehtQuittiert Then
                    Return
                End If
            Next

            stM.NR = meldung.Bit * 1000 + KommtGehtQuittiert
            stM.Status = KommtGehtQuittiert
            stM.Zeitpunkt = meldung.Zeitpunkt

            If KommtGehtQuittiert = 0 Then
                stM.Eintrag = meldung.Text & " Quit"
            Else
                stM.Eintrag = meldung.Text
            End If
            TempMeldungen.Enqueue(stM)
            m_TemPMeldungenChangedFlag = True
        End SyncLock

    End Sub


    Public Sub HoleTempMeldungsliste(ByRef Liste As DataView, ByVal Sortorder As Integer)
        SyncLock TempMeldungen.SyncRoot
            Dim dTable As New DataTable
            dTable.Columns.Add("NR", GetType(Integer))
            dTable.Columns.Add("Zeitpunkt", GetType(Date))
            dTable.Columns.Add("Status", GetType(Integer))
            dTable.Columns.Add("Eintrag", GetType(String))
            Dim I As Integer = 0
            ' Erst mal die Fehler
            Dim tempArr() As TempMeldungStructure = CType(New ArrayList(TempMeldungen).ToArray(GetType(TempMeldungStructure)), TempMeldungStructure())
            '' Desc sortieren
            Array.Reverse(tempArr)
            ' The queue is cleared and refilled in its original order, oldest entry first. The
            ' view's order comes only from Sort.
            CType(TempMeldungen, Queue).Clear()
            ' Reading the list consumes the change flag. TempMeldungenChanged stays False until
            ' AddTempMeldung changes the queue again.
            m_TemPMeldungenChangedFlag = False


            For Each Meldung As TempMeldungStructure In tempArr
                Dim Dr1 As DataRow = dTable.NewRow
                Dr1("NR") = Meldung.NR
                Dr1("Zeitpunkt") = Meldung.Zeitpunkt
                Dr1("Status") = Meldung.Status
                Dr1("Eintrag") = Meldung.Eintrag
                dTable.Rows.Add(Dr1)
                TempMeldungen.Enqueue(tempArr(tempArr.Length - 1 - I))
                I += 1
            Next
            Liste = New DataView()
            Liste.Table = dTable
            ' Sort codes are 0 for NR descending, 1 for NR ascending, 2 for time ascending and 3
            ' for time descending; any other value sorts as 0. Because NR is Bit * 1000 + status,
            ' NR order groups the entries by bit.
            Select Case Sortorder
                Case 0
                    Liste.Sort = "NR Desc"

                Case 1
                    Liste.Sort = "NR Asc"
                Case 2
                    Liste.Sort = "Zeitpunkt Asc"
                Case 3
                    Liste.Sort = "Zeitpunkt Desc"
                Case Else
                    Liste.Sort = "NR Desc"
            End Select
        End SyncLock

    End Sub


    ''' <summary>
    ''' The collections are created before any SyncLock on their SyncRoot, and every locking method
    ''' depends on this.
    ''' </summary>
    Public Sub New()
        TempMeldungen = New Queue
        m_htMeldungen = New Hashtable
        htMeldungenEx = New Stack
        SyncLock Me.TempMeldungen.SyncRoot
            MaxTempMeldungen = 20

        End SyncLock

    End Sub

    Private m_pvMeldebits As ModGlobal.PVADR
    Private m_pvRückmeldebits As ModGlobal.PVADR
    Private m_pvQuitBits As ModGlobal.PVADR
    Private m_pvSammel As ModGlobal.PVADR
    Private m_pvSammelQuit As ModGlobal.PVADR
    Private m_pvSammelVon As Integer
    Private m_pvSammelBis As Integer
    Private m_pvMeldebits_Bild As ModGlobal.PVADR
    Private m_pvMeldebits_Akustik As ModGlobal.PVADR

    Public Property Sammelmeldung_Von() As Integer
        Get
            Return Me.m_pvSammelVon
        End Get
        Set(ByVal Value As Integer)
            Me.m_pvSammelVon = Value
        End Set
    End Property

    Public Property Sammelmeldung_Bis() As Integer
        Get
            Return Me.m_pvSammelBis
        End Get
        Set(ByVal Value As Integer)
            Me.m_pvSammelBis = Value
        End Set
    End Property

    Private Sammelquittierung_Value As Boolean
    Private htMeldungenEx As Stack
    Public Property PV_Sammelmeldung() As ModGlobal.PVADR
        Get
            Return m_pvSammel
        End Get
        Set(ByVal Value As ModGlobal.PVADR)
            If Not m_pvSammel Is Nothing Then
                RemoveHandler m_pvSammel.ValueChanged, AddressOf Me.PrüfeSammel
                RemoveHandler m_pvSammel.ForceValueChanged, AddressOf Me.PrüfeSammel
            End If
            m_pvSammel = Value
            Try
                ' AddHandler on a Nothing value throws, and the exception is swallowed so the
                ' property is still stored. Handlers added to an earlier PVADR are removed
                ' above.
                AddHandler m_pvSammel.ValueChanged, AddressOf Me.PrüfeSammel
                AddHandler m_pvSammel.ForceValueChanged, AddressOf Me.PrüfeSammel
            Catch ex As Exception

            End Try
        End Set
    End Property
    Public Property PV_SammelQuittierung() As ModGlobal.PVADR
        Get
            Return m_pvSammelQuit
        End Get
        Set(ByVal Value As ModGlobal.PVADR)
            m_pvSammelQuit = Value
            Try
                ' No-op
            Catch ex As Exception

            End Try
        End Set
    End Property
    Private m_Anzahl_SammelMeldungen As Integer
    Public Property Anzahl_SammelMeldungen() As Integer
        Get
            Return m_Anzahl_SammelMeldungen
        End Get
        Set(ByVal Value As Integer)
            m_Anzahl_SammelMeldungen = Value
        End Set
    End Property

    Public Property Meldebits() As ModGlobal.PVADR
        Get
            Return m_pvMeldebits
        End Get
        Set(ByVal Value As ModGlobal.PVADR)
            m_pvMeldebits = Value
            Try
            Catch ex As Exception

            End Try
        End Set
    End Property
    Public Property Rückmeldebits() As ModGlobal.PVADR
        Get
            Return m_pvRückmeldebits
        End Get
        Set(ByVal Value As ModGlobal.PVADR)
            m_pvRückmeldebits = Value
        End Set
    End Property

    Public Property PV_Bildmeldung() As ModGlobal.PVADR
        Get
            Return Me.m_pvMeldebits_Bild
        End Get
        Set(ByVal Value As ModGlobal.PVADR)
            Me.m_pvMeldebits_Bild = Value
            Try
            Catch ex As Exception

            End Try
        End Set

    End Property

    Public Property PV_Akustikmeldung() As ModGlobal.PVADR
        Get
            Return Me.m_pvMeldebits_Akustik
        End Get
        Set(ByVal Value As ModGlobal.PVADR)
            If Not m_pvMeldebits_Akustik Is Nothing Then
                RemoveHandler m_pvMeldebits_Akustik.ValueChanged, AddressOf Me.PrüfeMeldebits_Akustik
                RemoveHandler m_pvMeldebits_Akustik.ForceValueChanged, AddressOf Me.PrüfeMeldebits_Akustik
            End If
            Me.m_pvMeldebits_Akustik = Value
            Try
                ' As with PV_Sammelmeldung, a Nothing value is stored and the handler failure is
                ' swallowed.
                AddHandler m_pvMeldebits_Akustik.ValueChanged, AddressOf Me.PrüfeMeldebits_Akustik
                AddHandler m_pvMeldebits_Akustik.ForceValueChanged, AddressOf Me.PrüfeMeldebits_Akustik
            Catch ex As Exception

            End Try
        End Set
    End Property
    Public Property Quittungsbits() As ModGlobal.PVADR
        Get
            Return m_pvQuitBits
        End Get
        Set(ByVal Value As ModGlobal.PVADR)
            If Not m_pvQuitBits Is Nothing Then
                RemoveHandler m_pvQuitBits.ValueChanged, AddressOf Me.PrüfeQuittungsbits
                RemoveHandler m_pvQuitBits.ForceValueChanged, AddressOf Me.PrüfeQuittungsbits
            End If
            m_pvQuitBits = Value
            Try
                ' As with PV_Sammelmeldung, a Nothing value is stored and the handler failure is
                ' swallowed.
                AddHandler m_pvQuitBits.ValueChanged, AddressOf Me.PrüfeQuittungsbits
                AddHandler m_pvQuitBits.ForceValueChanged, AddressOf Me.PrüfeQuittungsbits
            Catch ex As Exception

            End Try
        End Set
    End Property
    Private m_MeldePufferAktiv As Boolean
    Public Property MeldePufferAktiv() As Boolean
        Get
            Return m_MeldePufferAktiv
        End Get
        Set(ByVal Value As Boolean)
            m_MeldePufferAktiv = Value

        End Set
    End Property

    Public Sub HoleMeldungsliste(ByRef Liste As DataView, ByVal Sortorder As Integer)

        Dim dTable As New DataTable
        dTable.Columns.Add("NR", GetType(Integer))
        dTable.Columns.Add("Name", GetType(String))
        dTable.Columns.Add("Zeitpunkt", GetType(Date))
        dTable.Columns.Add("Status", GetType(Integer))
        dTable.Columns.Add("Quittiert", GetType(Boolean))

        Dim Meldung As stcMeldung = Nothing
        Dim I As Integer = 0
        Dim FARBE As Int32
        Dim FARBE_ROT As Int32

        ' Lock order is htMeldungenEx first, then m_htMeldungen inside it. AddMeldung holds
        ' m_htMeldungen and then TempMeldungen. New code must keep this order to avoid deadlocks.
        SyncLock Me.htMeldungenEx.SyncRoot
            Dim NrMeldungStr As String
            If htMeldungenEx.Count > 0 Then
                For Each Meldung In htMeldungenEx
                    SyncLock Me.m_htMeldungen.SyncRoot
                        ' The table is keyed by boxed Integer, and a boxed Short key never equals
                        ' it, hence CInt. Entries whose bit is no longer in the table are left out
                        ' of the list.
                        If Me.m_htMeldungen.ContainsKey(CInt(Meldung.Bit)) Then
                            NrMeldungStr = Meldung.Bit
                        Else
                            Continue For
                        End If

                    End SyncLock
                    Dim Dr1 As DataRow = dTable.NewRow
                    Dr1("NR") = NrMeldungStr
                    Dr1("Name") = Meldung.Text
                    Dr1("Zeitpunkt") = Meldung.Zeitpunkt
                    Dr1("Status") = 1
                    Dr1("Quittiert") = Meldung.Quittiert
                    dTable.Rows.Add(Dr1)

                Next

                Liste = New DataView()
                Liste.Table = dTable
                Select Case Sortorder
                    Case 0
                        Liste.Sort = "NR Desc"

                    Case 1
                        Liste.Sort = "NR Asc"
                    Case 2
                        Liste.Sort = "Zeitpunkt Asc"
                    Case 3
                        Liste.Sort = "Zeitpunkt Desc"
                    Case Else
                        Liste.Sort = "NR Desc"
                End Select

            Else
                ' With an empty stack the caller gets Nothing, not an empty view, and must check
                ' for it.
                Liste = Nothing
                Exit Sub
            End If

        End SyncLock

    End Sub
    Public Function IstQuittiert(ByVal bit As Integer) As Boolean

        ' m_AnzahlMeldungen is refreshed only in AddMeldung, so it can stay non-zero after entries
        ' were removed.
        If Me.m_AnzahlMeldungen = 0 Then Return True
        If Not Me.m_htMeldungen.ContainsKey(bit) Then Return False

        Return Me.m_htMeldungen(bit).Quittiert

    End Function

    Public Sub Sammelquittierung_Anstossen()
        ' 06.03.07 vv10d
        Me.Sammelquittierung_Value = True

    End Sub


    ''' <summary>
    ''' Setzt die jeweilige Meldung auf 'Quittiert', wenn alle drei Quittierungsbedingungen erfüllt sind.
    ''' </summary>
    ''' <param name="Bit">Meldebit</param>
    ''' <param name="log">Gibt an, ob die Quittierung protokolliert werden soll. Nur bei Quittierbefehl durch Bediener durchführen, bei Rückquittierung durch den Prozess NICHT protokollieren!</param>
    ''' <returns></returns>
    ''' <remarks>4.2.2007 modifiziert</remarks>
    Public Function QuittiereMeldung(ByVal Bit As Integer, ByVal log As Boolean) As Boolean
        Dim Meldung As stcMeldung = Nothing

        ' Returns True for an alarm already acknowledged and whenever m_AnzahlMeldungen is 0. It
        ' returns False only for a bit that is not in the table.
        If Me.IstQuittiert(Bit) Then Return True
        ' Nur quittieren, wenn die Meldung auch angestanden ist.
        ' Quittierparameter: Meldung steht noch an und Meldebit steht noch an.
        If Me.m_htMeldungen.ContainsKey(Bit) Then
            Meldung = CStructures.CopyStruct(Me.m_htMeldungen(Bit))
        Else
            Return False
        End If
        ' An alarm that is still active stays listed with Quittiert set, and the copy is stored
        ' back because it is a value type. An alarm that has already gone is removed, since
        ' acknowledgement is its last state. Logging afterwards passes Geht = Not StehtAn and runs
        ' only when MeldePufferAktiv and log are both True.
        If Meldung.StehtAn Then
            SyncLock Me.m_htMeldungen.SyncRoot
                Meldung.Quittiert = True
                Me.m_htMeldungen(Bit) = Meldung
            End SyncLock
        Else
            ' Wenn die Meldung "geht" schon quittiert ist, dann entfernen...
            RemoveMeldung(CType(Meldung.Bit, Integer))
        End If
        ' Und loggen!
        If Me.MeldePufferAktiv And log Then Me.MeldungProtokollieren(Meldung, Not Meldung.StehtAn)

        Return True
    End Function

    ''' <summary>
    ''' Gibt die Anzahl der aktuell anstehenden (gekommenen) Meldungen zurück.
    ''' </summary>
    ''' <returns>Anzahl der Meldungen</returns>
    ''' <remarks></remarks>
    Public Function AnzahlMeldungen() As Integer
        SyncLock Me.m_htMeldungen.SyncRoot
            Dim I As Integer
            Dim AnzMeldungen As Integer = 0

            If Not (m_htMeldungen Is Nothing) Then
                ' Counts every entry, including alarms that have gone but are not yet
                ' acknowledged.
                Return Me.m_htMeldungen.Count
            Else
                Return 0
            End If
        End SyncLock

    End Function

    Public Function _AnzahlMeldungen() As Integer
        ' This value is a snapshot from the last AddMeldung. RemoveMeldung does not update it, so
        ' it can exceed AnzahlMeldungen.
        Return Me.m_AnzahlMeldungen
    End Function
    ''' <summary>
    ''' Gibts die Anzahl der anstehenden Meldungen zurück, die nicht quittiert sind.
    ''' </summary>
    ''' <returns>Anzahl der Meldungen</returns>
    ''' <remarks></remarks>
    Public Function AnzahlUnquittierterMeldungen() As Integer
        SyncLock Me.m_htMeldungen.SyncRoot
            Dim I As Integer
            Dim AnzMeldungen As Integer = 0
            Dim Meldung As stcMeldung = Nothing

            If Not (m_htMeldungen Is Nothing) Then
                For Each Meldung In Me.m_htMeldungen.Values

                    ' Entries that have gone but are unacknowledged are not counted here, although
                    ' AnzahlMeldungen includes them.
                    If Meldung.StehtAn = True Then
                        If Meldung.Quittiert = False Then
                            AnzMeldungen += 1
                        End If
                    End If
                Next
                Return AnzMeldungen
            Else
                Return 0
            End If
        End SyncLock
    End Function


    Private m_AnzahlMeldungen As Integer
    Private m_JoHatSichGeändert As Boolean
    Private HTML_AktualisierenFlag As Boolean
    ''' <summary>
    ''' Wahr, wenn sich die Meldungsliste geändert hat, seit letztem Aktualisieren, falsch, wenn nicht.
    ''' </summary>
    ''' <returns>True/False</returns>
    ''' <remarks></remarks>
    Public Function HatSichwasGeändert() As Boolean
        Return Me.m_JoHatSichGeändert
    End Function

    Private m_lastChange As Date
    Public ReadOnly Property lastChange() As Date
        Get
            SyncLock Me.m_htMeldungen.SyncRoot
                Return Me.m_lastChange
            End SyncLock
        End Get
    End Property

    ''' <summary>
    ''' Entfernt alle nicht mehr anstehenden Störmeldungen
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub RemoveDuplicates()
        SyncLock Me.m_htMeldungen.SyncRoot
            Dim Meldung As stcMeldung = Nothing
            Dim I As Integer

            If Not (m_htMeldungen Is Nothing) Then
                ' The loop runs over a copy of the keys, so every alarm number is looked up. A
                ' missing key yields Nothing and is skipped. Removing by key inside the loop
                ' works because only the copy is being enumerated.
                For Each I In New ArrayList(Me.m_htMeldungen.Keys)
                    If Not (m_htMeldungen(I) Is Nothing) Then
                        Meldung = CType(Me.m_htMeldungen(I), stcMeldung)
                        If Meldung.StehtAn = False Then
                            m_htMeldungen.Remove(I)
                        End If
                    End If
                Next
            End If
        End SyncLock
    End Sub

    Private m_Druckerausgabe As String
    ''' <summary>
    ''' Entfernt das angegebene Bit aus der Störmeldungs-Liste
    ''' </summary>
    ''' <param name="MeldeNummer">Nummer der Meldung, die entfern werden soll.</param>
    ''' <remarks></remarks>
    Public Sub RemoveMeldung(ByVal MeldeNummer As Integer)
        SyncLock Me.m_htMeldungen.SyncRoot
            ' Numbers of zero or below are ignored. The count read by IstQuittiert is not changed
            ' here.
            If MeldeNummer > 0 Then
                If Not (m_htMeldungen Is Nothing) Then
                    If Me.m_htMeldungen.ContainsKey(MeldeNummer) Then
                        Me.m_htMeldungen.Remove(MeldeNummer)
                    End If
                End If
            End If
        End SyncLock
    End Sub

    Private NRAktuell As Integer
    Private NRErsteMeldung As Integer
    Private NRLetzteMeldung As Integer
    ''' <summary>
    ''' Fügt der Störmeldungsliste eine Störmeldung hinzu. (Kommt)
    ''' </summary>
    ''' <param name="MeldeNummer">Nummer der Meldung</param>
    ''' <param name="tMeldung">Text, der angezeigt werden soll</param>
    ''' <remarks></remarks>
    Public Sub AddMeldung(ByVal MeldeNummer As Integer, ByVal tMeldung As stcMeldung)

        Dim [iN] As Integer
        Dim Meldung As stcMeldung = Nothing
        Dim NrMeldungStr As String

        SyncLock Me.m_htMeldungen.SyncRoot
            ' Hier testen, ob temporäre Meldung schon angelegt
            Me.AddTempMeldung(tMeldung, 1)

            If Me.m_htMeldungen.ContainsKey(MeldeNummer) Then
                ' A returning alarm keeps its stored text but takes the new time and loses its
                ' acknowledgement, so it must be acknowledged again. stcMeldung is a value type,
                ' so the changed copy is written back.
                Meldung = Me.m_htMeldungen(MeldeNummer)
                Meldung.Bit = MeldeNummer
                Meldung.StehtAn = True
                Meldung.Quittiert = False
                Meldung.Zeitpunkt = tMeldung.Zeitpunkt
                Me.m_htMeldungen(MeldeNummer) = Meldung
            Else
                Meldung.Bit = MeldeNummer
                Meldung.StehtAn = True
                Meldung.Quittiert = False
                Meldung.Zeitpunkt = tMeldung.Zeitpunkt
                Meldung.Text = tMeldung.Text
                Me.m_htMeldungen.Add(MeldeNummer, Meldung)
            End If
            Me.m_AnzahlMeldungen = Me.m_htMeldungen.Count
        End SyncLock

    End Sub


    ''' <summary>
    ''' Überprüft, ob irgendein Meldebit angestanden ist.
    ''' Falls ja, wird 'Quittieren nicht möglich' aktiviert
    ''' </summary>
    ''' <remarks></remarks>
    Sub PrüfeMeldebits()

        Me.HTML_AktualisierenFlag = False

    End Sub


    Private m_lock As Object
    ''' <summary>
    ''' Lässt die aktuellen Meldungen in einer HTML-Datei erscheinen. Für Internet-Freigabe
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub generate_HTML_Meldeliste(Optional ByVal Filename As String = "")

    End Sub


    Public Sub externMeldung(ByVal SpMsgNr As Integer, ByVal SpMsgText As String, ByVal SpStatus As Integer)
        ' No-Op!
    End Sub


    ' Ermittle die aktuelle Anzahl der Meldungen
    Public Sub GetAFL_Msg(ByRef vaktiv As Integer, ByRef vaFMsg As Integer, ByRef vaLMSG As Integer)


        Try
            ' The outputs are always reset to 0, and any exception is swallowed.
            SyncLock Me.m_htMeldungen.SyncRoot
                ' zaktiv und zgeschlossen auf 0!
                vaktiv = 0
                vaFMsg = 0
                vaLMSG = 0


            End SyncLock
        Catch
        End Try
    End Sub

    Private m_PVBackup() As Int16
    Private m_QBBackup() As Int16
    Private m_iAktiv As Integer

    ''' <summary>
    ''' Prüft die Quittierungsvoraussetzungen anliegender Meldungen. Wenn alle Bedingungen erfüllt sind,
    ''' können die Meldungen quittiert werden.
    ''' </summary>
    ''' <remarks>Reihenfolgen quittierung durch HMI nicht weiter unterstützt</remarks>
    Private Function PrüfeQuittungsbits() As Boolean
        Return True
    End Function

    Private m_PVWert_Bild As Int16

    ''' <summary>
    ''' Überprüft, ob irgend eine Meldung angestanden ist, wenn ja wird die Funktion DG1_Bildmeldung aufgerufen und das angestandene Bild übergeben.
    ''' </summary>
    ''' <remarks>-Reihenfolgequittierung wird nicht mehr durchgeführt !!</remarks>
    Private Sub PrüfeMeldebits_Bild()

    End Sub

    ''' <summary>
    ''' Überprüft, ob irgend ein Bild angestanden ist, wenn ja wird das Bild angezeigt.
    ''' </summary>
    ''' <param name="PVWert">Wert, der angezeigt werden soll</param>
    ''' <remarks></remarks>
    Private Sub DG1_Bildmeldung(ByVal PVWert As Int16)

    End Sub

    ''' <summary>
    ''' Wird aufgerufen, wenn eine Meldung kommt oder geht.
    ''' Druckt die Meldung auf einen Drucker aus.
    ''' Löscht den Druckpuffer des Druckers
    ''' Stellt die Durckparamter ein. (Schriftgrad,Schriftart,usw.)
    ''' </summary>
    ''' <param name="meldung">Weitere Infos, wann und ob die Meldung aufgetreten ist.</param>
    ''' <remarks></remarks>
    Private Sub MeldungDrucken(ByVal meldung As stcMeldung, ByVal Geht As Boolean)

    End Sub

    ''' <summary>
    ''' Sendet einen Text an den MSGBOX-Server, der die Meldung in der Taskleiste unten platziert
    ''' </summary>
    ''' <param name="instring">Text der Meldung</param>
    ''' <remarks></remarks>
    Private Sub MsgBoxTop(ByVal instring As String)

    End Sub

    ''' <summary>
    ''' Wird aufgerufen, um die Meldung zu protokollieren.<br>Je nach dem, welcher Meldepuffer eingestellt wurde (SQL oder Datei), wird diese Funktion aufgerufen.</br>
    ''' </summary>
    ''' <param name="meldung"></param>
    ''' <param name="Geht"></param>
    ''' <remarks></remarks>
    Private Sub MeldungProtokollieren(ByVal meldung As stcMeldung, ByVal Geht As Boolean)
        Exit Sub

    End Sub

    ''' <summary>
    ''' Wird aufgerufen, wenn eine Meldung gekommen oder gegangen ist.
    ''' Damit kann das Meldesystem einen Text anzeigen, die Meldung drucken oder  einfach nur protokollieren.
    ''' Diese Funktion wird dann überschrieben.
    ''' </summary>
    ''' <param name="meldung">Meldung</param>
    ''' <param name="Geht">Wahr, wenn 'gegangene' Meldung, sonst falsch ('gekommene' Meldung)</param>
    ''' <remarks> -Kein SYNCLOCK Handling mehr !!
    '''</remarks>
    Private Sub MeldungProtokollierenMGD(ByVal meldung As stcMeldung, ByVal Geht As Boolean)
        Exit Sub


    End Sub

    Private Sub MeldungProtokollierenSQL(ByVal meldung As stcMeldung, ByVal Geht As Boolean)
        Exit Sub

    End Sub


    Private wspArbBereich_MELDE As DAO.Workspace
    Private priDBEng_MELDE As DAO.PrivDBEngine
    Private m_params As List(Of DBParamCollection)
    Private m_dbConnection As DBConnection
    Private m_lastTableName As String
    Private m_DBTableInitialized As Boolean
    Private m_threadRunning As Boolean

    Private Sub DB_Threaded()
        Exit Sub

    End Sub

    Private Function CreateTable() As Boolean
        Return True
    End Function


    Private Sub InsertIntoTable()
        Exit Sub

    End Sub


    Public Sub GetDBConnection()
        Exit Sub

    End Sub

    ' Überprüft, ob irgend ein Akustik-Signal angestanden ist, wenn ja wird das Signal durchgeschaltet.
    '01.09.06 vv10c Anpassungrn
    Private Sub PrüfeMeldebits_Akustik()

    End Sub

    Public Sub MsgProto(ByVal MeldeNr As Int16, ByVal Text As String, ByVal Status As String, ByVal dt As Date)

    End Sub


    Public Sub Meldesystem_shutdown()

        ' write remaining messages to file
        Me.MsgProto(CType(-1, Int16), "hallo", "ich", Date.Now)
        Me.MsgProto(CType(-2, Int16), "tschüß", "ich", Date.Now)

        ' Flush runs only when a protocol stream was opened.
        If Not Me.m_fsProto Is Nothing Then
            Me.m_fsProto.Flush()
        End If

    End Sub


    Private m_htMeldungen As Hashtable
    Private m_PVWert_Akustik As Int16
    Private m_fsProto As System.IO.FileStream

    Private Sub priv_Meldungen()
        Exit Sub

    End Sub


    Private m_iQuittiert As Integer
    Private Sub priv_MSEntwarnung(ByVal gValue As Boolean)
        Exit Sub

    End Sub

    '01.09.06 vv10c - zunächst nur mit Akustikmeldung und Quittierung
    Private Sub priv_Akustikmeldung(ByVal PVWert As Int16)
        ' Geht nicht mehr, Meldebits beziehen direkt aus Meldebyte

    End Sub

    Private thr_priv_Akustikmeldung_Value As Int16
    Private Sub thr_priv_Akustikmeldung()


    End Sub

End Class
