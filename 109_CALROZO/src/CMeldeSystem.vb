' Declares the message record structures and the fields a message-handling object keeps, and
' creates its containers when it is constructed. The constructor is the only member shown that
' changes any field. It creates a synchronized queue for incoming messages, a stack for the active
' list, a hashtable for message texts and five process-variable address objects. The public
' properties and methods return fixed values (True, 0 or Nothing) and leave every field as it is,
' so callers get the same results whatever they pass or set.
Option Strict Off
Option Explicit On

Imports System.Data.OleDb
Imports System.IO
Imports VB = Microsoft.VisualBasic
Imports System.Threading
Imports FirebirdSql.Data.FirebirdClient
Imports MySql.Data.MySqlClient

Imports System.Data.SqlClient

Public Class CMeldeSystem

    Public Structure TempMeldungStructure
        'Enthält bootstandkorrigierte Meldungen
        Public NR As Integer
        Public Zeitpunkt As Date
        Public Status As Integer
        Public Eintrag As String

    End Structure
    ''' <summary>
    ''' Members declared with Dim inside a Structure are Public, so all six fields can be reached
    ''' from outside, as in TempMeldungStructure. Because it is a value type, a stcMeldung passed
    ''' ByVal (as to AddMeldung) is a copy, and changes made inside the callee do not reach the
    ''' caller.
    ''' </summary>
    Public Structure stcMeldung ' Meldungsanzeige
        Dim Bit As Short
        Dim Zeitpunkt As Date
        Dim Quittiert As Boolean
        Dim StehtAn As Boolean
        Dim MsgProto As Boolean ' wurde bereits im Meldungsprotokoll abgelegt
        Dim Text As String
    End Structure


    ''' <summary>
    ''' Pairs one message record with a pending flag. Because stcMeldung is a structure, Record
    ''' holds its own copy, so changing the source record after assignment does not change Record.
    ''' </summary>
    Private Structure PendingEntry
        Dim Record As stcMeldung
        Dim IsPending As Boolean
    End Structure


    ' Speicherung der aktuellen Meldungen
    Dim MeldungsPuffer As Queue
    Private MeldungsAnzahl As Integer ' Anzahl an Meldungen
    Dim RfrshAF As Boolean ' Refresh Activation Flag
    Dim AFLptr As Integer ' Lesezeiger in den Puffer
    Dim AFLActive As Boolean ' Zeigt an, dass der Meldepuffer aktiv ist
    Dim MeldungenChanged As Boolean
    Dim MeldeListe As Stack ' Die derzeit aktiven Meldungen

    ''' <summary>
    ''' New creates instances for five of these address fields. The two Sammelmeldung address fields
    ''' further down get no value there and keep their default until something assigns them.
    ''' </summary>
    Private Meldebits_Adr As ModGlobal.PVADR
    Private Rückmeldebits_Adr As ModGlobal.PVADR
    Private Bildmeldung_Adr As ModGlobal.PVADR
    Private Akustikmeldung_Adr As ModGlobal.PVADR
    Private Quittungsbits_Adr As ModGlobal.PVADR
    Private SammelmeldungenAnzahl As Integer
    Private MaxMeldungen As Integer
    Private Sammelmeldung_Start_PVADR As ModGlobal.PVADR
    Private Sammelmeldung_Ende_PVADR As ModGlobal.PVADR

    ''' <summary>
    ''' Non-generic Hashtable created in New. Keys and values are typed Object, so reads need a
    ''' conversion, which is implicit here because Option Strict is Off. A missing key yields
    ''' Nothing rather than an exception.
    ''' </summary>
    Private Meldungentext As Hashtable
    Private MEldungenPufferEinsStatus As Short ' Hier wird gespeichert, welchen Wert die erste Meldung hatte
    Private MEldungenPufferEndeStatus As Short
    Private MEldungenProtokoll As System.IO.FileStream
    Private AlteMeldeProtokollGefüllt As Integer
    Private NeueMeldeProtokollGefüllt As Integer
    ''' <summary>
    ''' Neither array is allocated in New, so both stay Nothing until an array is assigned, and
    ''' indexing them before that throws NullReferenceException.
    ''' </summary>
    Private PufferEins_bits() As Short
    Private PufferEnde_bits() As Short
    Private Meldezyklus As Integer
    Private FirstZyklus As Boolean
    Private MeldesystemAktiv As Boolean
    Dim Zeitpunkt_Test0 As Date
    Private Meldesystem_Log As String
    Dim Meldeprotokollschritte As Integer
    Private MeldebausteinStart As Integer
    Private MeldebausteinEnde As Integer

    ' Bereich für alten Meldebaustein
    Private DaoWorkspace As DAO.Workspace
    ''' <summary>
    ''' Not set in New, so the DAO objects start as Nothing, and DaoOffen and DaoInitialisiert start
    ''' False from the Boolean default.
    ''' </summary>
    Private DaoEngine As DAO.PrivDBEngine
    Private DaoDatenbank As String
    Private DaoOffen As Boolean

    Private DaoInitialisiert As Boolean

    'Bereich für MsgProto()
    Private ProtoLock As Object ' in MsgProto() Objekt lock()
    Private ProtoConnection As DBConnection
    ''' <summary>
    ''' Stays Nothing until a list is assigned, while ProtoZaehler below starts at 0 from the Short
    ''' default.
    ''' </summary>
    Private ProtoParameter As List(Of DBParamCollection)
    Private ProtoZaehler As Short

    Public Function TempMeldungenChanged() As Boolean
        Return True
    End Function
    Public Function AnzahlTempMeldungen() As Integer
        Return 0
    End Function
    Private Sub AddTempMeldung(a As stcMeldung, b As Integer)

    End Sub
    Public Sub HoleTempMeldungsliste(ByRef Liste As DataView, Sortorder As Integer)


    End Sub
    ''' <summary>
    ''' Gives AFLptr and AFLActive their type defaults explicitly, then builds the containers.
    ''' Fields not touched here, such as counters, flags, arrays, DAO and protocol members, keep 0,
    ''' False or Nothing.
    ''' </summary>
    Public Sub New()
        AFLptr = 0
        AFLActive = False

        ' Queue.Synchronized wraps the new queue so that each single Enqueue, Dequeue or Count
        ' call is locked. A sequence of calls, such as checking Count and then dequeuing, or
        ' enumerating the queue, is not atomic and needs SyncLock on MeldungsPuffer.SyncRoot.
        MeldungsPuffer = Queue.Synchronized(New Queue()) ' Kollektion der Meldungen
        Meldebits_Adr = New ModGlobal.PVADR
        Bildmeldung_Adr = New ModGlobal.PVADR
        Akustikmeldung_Adr = New ModGlobal.PVADR
        Quittungsbits_Adr = New ModGlobal.PVADR
        Rückmeldebits_Adr = New ModGlobal.PVADR

        ' Stack returns items last-in first-out, so enumerating MeldeListe yields the most
        ' recently pushed message first. Unlike MeldungsPuffer, it is not wrapped for thread
        ' safety.
        MeldeListe = New Stack

        Meldungentext = New Hashtable

    End Sub

    Public Property Sammelmeldung_Von As Integer
        Get
            Return 0
        End Get
        Set(value As Integer)
        End Set
    End Property
    Public Property Sammelmeldung_Bis As Integer
        Get
            Return 0
        End Get
        Set(value As Integer)
        End Set
    End Property
    ''' <summary>
    ''' Returning Nothing as a PVADR gives the default of that type. That is a null reference if
    ''' PVADR is a class, or an instance with every field at its default if it is a structure.
    ''' </summary>
    Public Property PV_Sammelmeldung As ModGlobal.PVADR
        Get
            Return Nothing
        End Get
        Set(value As ModGlobal.PVADR)
        End Set
    End Property
    Public Property PV_SammelQuittierung As ModGlobal.PVADR
        Get
            Return Nothing
        End Get
        Set(value As ModGlobal.PVADR)
        End Set
    End Property
    Public Property Anzahl_SammelMeldungen As Integer
        Get
            Return 0
        End Get
        Set(value As Integer)
        End Set
    End Property
    Public Property Meldebits As ModGlobal.PVADR
        Get
            Return Nothing
        End Get
        Set(value As ModGlobal.PVADR)
        End Set
    End Property
    Public Property Rückmeldebits As ModGlobal.PVADR
        Get
            Return Nothing
        End Get
        Set(value As ModGlobal.PVADR)
        End Set
    End Property
    Public Property PV_Bildmeldung As ModGlobal.PVADR
        Get
            Return Nothing
        End Get
        Set(value As ModGlobal.PVADR)
        End Set
    End Property
    Public Property PV_Akustikmeldung As ModGlobal.PVADR
        Get
            Return Nothing
        End Get
        Set(value As ModGlobal.PVADR)
        End Set
    End Property
    Public Property Quittungsbits As ModGlobal.PVADR
        Get
            Return Nothing
        End Get
        Set(value As ModGlobal.PVADR)
        End Set
    End Property
    Public Property MeldePufferAktiv As Boolean
        Get
            Return True
        End Get
        Set(value As Boolean)
        End Set
    End Property

    Public Sub HoleMeldungsliste(ByRef Liste As DataView, Sortorder As Integer)

    End Sub
    Public Function IstQuittiert(ByVal bit As Integer) As Boolean
        Return True
    End Function
    Public Sub Sammelquittierung_Anstossen()

    End Sub
    Public Function QuittiereMeldung(ByVal Bit As Integer, ByVal log As Boolean) As Boolean
        Return True
    End Function
    Public Function AnzahlMeldungen() As Integer
        Return 0
    End Function

    Public Function _AnzahlMeldungen() As Integer
        Return 0
    End Function
    Public Function AnzahlUnquittierterMeldungen() As Integer
        Return 0
    End Function

    Public Function HatSichwasGeändert() As Boolean ' Liefert Wahr wenn sich, unter berücksichtigung des Filters, eine Änderung ergeben hat
        Return True
    End Function
    ''' <summary>
    ''' Returning Nothing from a DateTime property yields DateTime.MinValue, so callers get that
    ''' value rather than a null reference.
    ''' </summary>
    Public ReadOnly Property lastChange As System.DateTime
        Get
            Return Nothing
        End Get
    End Property

    Public Sub RemoveDuplicates()

    End Sub
    Public Sub RemoveMeldung(ByVal MeldeNummer As Integer)

    End Sub

    Public Sub AddMeldung(ByVal MeldeNummer As Integer, ByVal tMeldung As stcMeldung)

    End Sub

    Public Sub PrüfeMeldebits()
    End Sub
    Public Sub generate_HTML_Meldeliste(Optional ByVal Filename As String = "")

    End Sub
    Public Sub externMeldung(ByVal SpMsgNr As Integer, SpMsgText As String, SpStatus As Integer)

    End Sub
    Public Sub GetAFL_Msg(ByRef vaktiv As Integer, ByRef vaFMsg As Integer, ByRef vaLMSG As Integer)

    End Sub
    Private Function HatMeldungen() As Boolean
        Return True
    End Function

    Private Sub PruefeMeldepuffer()
    End Sub
    Private Sub VerarbeiteGruppe(ByVal a As Short)
    End Sub
    Private Sub SetzeMeldung(ByVal a As stcMeldung, b As Boolean)
    End Sub

    Private Sub AktualisiereMeldung(ByVal a As stcMeldung, b As Boolean)
    End Sub
    Private Sub SchreibeLog(ByVal a As String)
    End Sub
    Private Sub ErgaenzeMeldung(ByVal a As stcMeldung, b As Boolean)
    End Sub
    Private Sub SetzeMeldungsStatus(ByVal a As stcMeldung, b As Boolean)
    End Sub
    Private Sub Verarbeite()
    End Sub
    Private Function IstBereit() As Boolean
        Return True
    End Function
    Private Sub Aufraeumen()
    End Sub

    'Bereich für MsgProto()

    Public Sub GetDBConnection()

    End Sub
    Private Sub OeffneDBConnection()
    End Sub
    Public Sub MsgProto(ByVal MeldeNr As Short, Text As String, Status As String, dt As System.DateTime)

    End Sub

    Public Sub Meldesystem_shutdown()
    End Sub
    Private Sub SchliesseProtokoll()

    End Sub
    Private Sub SetzeThreadAktiv(ByVal a As Boolean)
    End Sub
    Private Sub SetzeStatus(ByVal a As Short)
    End Sub

    Private Sub StarteThread()
    End Sub
End Class
