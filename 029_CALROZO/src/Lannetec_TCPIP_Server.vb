Imports System.Runtime.CompilerServices
Imports System.Net.Sockets
Imports System.Threading
Imports System.IO
Imports System.Text.RegularExpressions

''' <summary>
''' Kapselt den Lannetec_Server in eine Klasse
''' </summary>
''' <remarks></remarks>
Public Class Lannetec_TCPIP_Server
    Implements IDisposable
#Region "Members"
    Dim TCP_Server_Th As Thread
    Dim TCP_Server As TcpListener
    Dim TCP_Server_Clients As Hashtable
    Dim byBanner As Byte()
    Dim BannerLaenge As Byte
    Dim mPort As Integer
    ''' <summary>
    ''' Shared, so this one stop flag applies to all server instances.
    ''' </summary>
    Private Shared m_bStop As Boolean
    Private WithEvents client As Lannetec_TCPIP_Client
    ''' <summary>
    ''' Enthält die Aufträge deren Antworten noch nicht empfangen wurden.
    ''' </summary>
    ''' <remarks></remarks>
    Dim m_htAuftragspuffer As Hashtable
    ''' <summary>
    ''' TextWriterobjekt für die trace-Klasse.
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared tw As IO.TextWriter
    Dim m_tw As IO.TextWriter
    Dim T0, T1, T2, T3, T4, T5, T6 As Integer
    ''' <summary>
    ''' RegularExpressions für die Kommandoerkennung
    ''' </summary>
    ''' <remarks></remarks>
    Dim m_rgxLese As System.Text.RegularExpressions.Regex
    Dim m_rgxRemAdr As System.Text.RegularExpressions.Regex
    Dim m_rgxAntwAdr As System.Text.RegularExpressions.Regex
    Dim m_rgxSchreib As System.Text.RegularExpressions.Regex
    Dim m_rgxDaten As System.Text.RegularExpressions.Regex
    Dim m_rgxLeseAntw As System.Text.RegularExpressions.Regex
    ''' <summary>
    ''' Ein extra Thread, der die angemeldeten Ereignis-Clients bei einer Veränderung der Variablen updaten soll.
    ''' </summary>
    ''' <remarks></remarks>
    Dim _updateThread As Thread
    ''' <summary>
    ''' Wird True, sofern der UpdateClient-Thread läuft, d.h. ein Clientupdate gerade in Arbeit ist.
    ''' </summary>
    ''' <remarks></remarks>
    Dim _updateThreadRunning As Boolean
    ''' <summary>
    ''' Wird True gesetzt, wenn der Updated-Thread beendet werden soll.
    ''' </summary>
    ''' <remarks></remarks>
    Dim _UpdateClientStop As Boolean
    ''' <summary>
    ''' Working list for the events.
    ''' </summary>
    ''' <remarks></remarks>
    Dim _ereignislist As ArrayList
    ''' <summary>
    ''' Liste der empfangenen Ereignisaufträge der derzeitig angemeldeten Clients
    ''' </summary>
    ''' <remarks></remarks>
    Dim _ereignislistHash As Hashtable
    ''' <summary>
    ''' Wird auf TRUE gesetzt, sobald sich ein Client mit Ereignisauftrag angemeldet hat
    ''' </summary>
    ''' <remarks></remarks>
    Dim EreignisAuftragFlag As Boolean
    ''' <summary>
    ''' Wird auf TRUE gesetzt wenn sich ein Client im ARRAYSTATUS angemeldet hat
    ''' </summary>
    ''' <remarks></remarks>
    Dim ArrayAuftragFlag As Boolean
#End Region

#Region "Properties"
    Public Shared ReadOnly Property ServerStopped As Boolean
        Get
            Return True
        End Get
    End Property
#End Region

#Region "Public Methods"
    ''' <summary>
    ''' Creates a new server class which waits for incoming client on a
    ''' specified port.
    ''' </summary>
    ''' <param name="Port">Port-Number to listen on for incoming connections</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal Port As Integer)
        MyBase.New()
        ' tw is shared, so building a second server replaces the trace writer for every instance.
        If tw IsNot Nothing Then tw.Close()
        tw = New IO.StreamWriter(System.String.Concat(tracepath, tracetoken))
        m_tw = tw
        TCP_Server_Clients = New Hashtable
        mPort = Port
        'Aufträge-Warteschlange wird initialisiert
        m_htAuftragspuffer = New Hashtable
        'Die flags für die Update-Arrays werden initialisiert
        EreignisAuftragFlag = False
        ArrayAuftragFlag = False

        Dim bConnectOK As Boolean
        bConnectOK = False

        ' The body sets bConnectOK itself, so it runs exactly once. The listener is created before
        ' the thread that waits for requests is started.
        Do Until bConnectOK = True
            TCP_Server = New TcpListener(mPort)
            ' Start Hauptthread: auf Anfragen warten
            TCP_Server_Th = New Thread(AddressOf AufAnfragenWarten)
            TCP_Server_Th.Start()
            bConnectOK = True
        Loop

        'Ereignisarraylist und Ereignishashtable werden initialisiert
        _ereignislist = New ArrayList
        _ereignislistHash = New Hashtable

        'die einzelnen Regex-Objekte für die Kommandoerkennung werden angelegt
        'Fall1 Leseauftrag
        m_rgxLese = New System.Text.RegularExpressions.Regex("(l|L) .{3}")
        ' Fall2:  Schreiben
        m_rgxSchreib = New System.Text.RegularExpressions.Regex("(s|S)( )(1[ ]\d{3,5}[ ])")
        ' Captures everything after either "S 1 <digits> " or "<digits> <digits> " as group 1, so
        ' "S 1 100 abc" yields "abc". Only an uppercase S matches here, while m_rgxSchreib also
        ' accepts a lowercase s.
        m_rgxDaten = New System.Text.RegularExpressions.Regex("(?:S 1 \d+ |\d+ \d+ )(?:(.*))")
        ' Fall3: Antwort empfangen
        m_rgxLeseAntw = New System.Text.RegularExpressions.Regex("^(?:(\d+) (\d+) )(?:(.*))$")

    End Sub

    Public Sub StopServer()
    End Sub

    Public Function GetClientCount() As Integer
        Return 0
    End Function

    Public Function GetClientList() As String
        Return Nothing
    End Function

    Private Sub AufAnfragenWarten()
    End Sub

    Private Sub MakeUniqueClientID(ByVal client As Lannetec_TCPIP_Client)
    End Sub

    Private Sub OnDisconnected(ByVal client As Lannetec_TCPIP_Client)
    End Sub

    Private Sub AuftragBearbeiten(ByRef client As Lannetec_TCPIP_Client)
    End Sub

    Private Sub UpdateClient()
    End Sub

    Private Function StrToPV(ByVal StringToParse As String) As ModGlobal.PVADR
        Return Nothing
    End Function

    Private Sub Schreibauftrag(ByVal adr As ModGlobal.PVADR, ByVal daten As String, ByVal Arrayflag As Boolean)
    End Sub

#End Region

#Region " Leseantwort32 - entgegennehmen oder erzeugen ?"
    Private Sub Leseantwort32(ByRef client As Lannetec_TCPIP_Client, ByVal remotePV As ModGlobal.PVADR32, ByVal strAntwortadr As String, ByVal ArrayFlag As Boolean, ByVal EreignisFlag As Boolean)
    End Sub
#End Region

#Region "overridden base classes Methods"
    Public Sub Dispose() Implements IDisposable.Dispose
        If m_tw IsNot Nothing AndAlso tw Is m_tw Then
            tw.Close()
            tw = Nothing
        End If
        m_tw = Nothing
    End Sub
#End Region

#Region "Events"
    Private Sub client_Disconnected(ByVal Sender As Lannetec_TCPIP_Client)
    End Sub
#End Region

#Region "struct EventVDF"
    ''' <summary>
    ''' This is a value type, so an entry read out of a Hashtable or ArrayList is a copy. Changes to
    ''' it must be written back to the collection.
    ''' </summary>
    Private Structure EventVDF
        Dim cSocketID As String '(SocketID)
        Dim sPV As ModGlobal.PVADR32 'Sendeadresse
        Dim dPV As ModGlobal.PVADR 'Zieladresse
        Dim ArrayFlag As Boolean
        Dim sLeseAnfrage As String
        Dim sLeseAntwort As String
        Dim sAntwortAdr As String
    End Structure
#End Region

End Class
