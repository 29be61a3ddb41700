''' <summary>
''' Implements the DRANETRA channel interface for SNMP and can be disposed. Each interface member
''' returns at once. The order, init and shutdown calls leave their arguments and arrays as they
''' were. HostCallBack and DRANETRA_Version read back Nothing, so a value assigned to HostCallBack
''' is not kept. The order record Auftrag_Structure and the error fields describe a channel's state,
''' but the shown methods neither set nor read them.
''' </summary>
Public Class DRANETRA_TYPE_SNMP
    Implements Schnittstellen.iDRANETRA_Type
    Implements IDisposable

#Region "Klassenvariable"

    Private DRANETRA_Tag_Zeit As Integer
    ''' <summary>
    ''' Declared without bounds, so HD is Nothing until it is assigned or sized with ReDim.
    ''' </summary>
    Private HD() As Short
    Private Verb_Status As Schnittstellen.iDRANETRA_Status
    Private Fehler_Meldung As String
    Private DB_Fehler_Lock As Boolean
    ''' <summary>
    ''' Like HD, Init_Daten is Nothing until it is assigned or sized with ReDim.
    ''' </summary>
    Private Init_Daten() As Short
    Private Fehler_No As Short
    Private Error_status As Boolean
    Private Zeitdifferenz As Integer
    Private Fehler_Server As String
    Private Fehler_Gruppe As String
    Private Fehler_Item As String


    ''' <summary>
    ''' Structure is a value type, so assigning one copies every field, but the Daten array is
    ''' copied only as a reference and the copies share one buffer.
    ''' </summary>
    Public Structure Auftrag_Structure
        Dim GroupId As Short        'Gruppe (1=MB, 2=Redundant, 3=GD)
        Dim PvIndex As Short        'Art der Daten (PV/KW)
        Dim Offset As Short         'Adressenoffset
        Dim Count As Short          'Anzahl der Daten
        Dim VarTyp As Short         'Varianzgruppe in der PV
        Dim AuffrischModus As Short 'Spontan oder regelmäßig)
        Dim Intervall As Short      'Aktualisierungszeit S7
        Dim Datenbereich As Short   'Letzter Zeitstempel
        Dim Station As Short        'ID7 (S5, S7...)
        Dim VarZeit As Short        'Gruppe für unterschiedliche Zykluszeiten
        Dim KanalNR As Short        'Kanalnummer (Calrozo-Intern)
        Dim ServerName As String    'Server (je nach Protokoll)
        Dim TopicName As String     'Server (je nach Protokoll)
        Dim GlobalName As String    'Server (je nach Protokoll)
        Dim Auftragstyp As Short    'Auftragstyp
        Dim Zeitstempel As Long 'Zeit der letzten lesendern Anforderung
        Dim Daten() As Short        'Daten-Puffer DWORD für Bitbefehle
        Dim Inhalt As String        'Reserved
        Dim Aktiv As Boolean        'Auftrag aktiv
        Dim Timestamp As DateTime   'Zeit der letzten Anforderung
    End Structure

    Private Auftrag As Auftrag_Structure
    ''' <summary>
    ''' Security is Nothing until it is sized with ReDim, so indexing it first raises
    ''' NullReferenceException.
    ''' </summary>
    Private Security() As c_SNMP_Server.GETSET_Security_struct
#End Region


    ''' <summary>
    ''' iVKKDat is passed ByRef, so the caller's array could be replaced, yet the body leaves it
    ''' unchanged.
    ''' </summary>
    Public Sub DRANETRA_Auftrag(ByVal AuftragNR As Short, _
            ByRef iVKKDat() As Short, ByVal sServerName As String, _
            ByVal sTopicName As String, ByVal sGlobalName As String) _
                Implements Schnittstellen.iDRANETRA_Type.DRANETRA_Auftrag

    End Sub

    ''' <summary>
    ''' Four Byte arguments select this overload, and it returns 0 for any bytes.
    ''' </summary>
    Private Function Umrechnen(ByVal a As Byte, ByVal b As Byte, ByVal c As Byte, ByVal d As Byte) As Single


        Return 0

    End Function

    ''' <summary>
    ''' All three parameters are ByRef, but the body leaves the caller's variables unchanged.
    ''' </summary>
    Private Sub Umrechnen(ByRef a As Short, ByRef b As Byte, ByRef c As Byte)


    End Sub

    ''' <summary>
    ''' The getter yields Nothing and the setter drops Value, so a callback set here is never
    ''' called.
    ''' </summary>
    Public Property HostCallBack() As Schnittstellen.iDRANETRA_Status Implements Schnittstellen.iDRANETRA_Type.HostCallBack
        Get
            Return Nothing
        End Get
        Set(ByVal Value As Schnittstellen.iDRANETRA_Status)
        End Set
    End Property


    Public Sub DRANETRA_Beenden(ByRef iVKKInit() As Short) Implements Schnittstellen.iDRANETRA_Type.DRANETRA_Beenden

    End Sub


    Private Sub Add_Logline(ByVal a As String)




    End Sub

    Public Sub DRANETRA_INIT( _
        ByVal KanalNR As Short, _
        ByRef iVDF() As Short) Implements Schnittstellen.iDRANETRA_Type.DRANETRA_INIT

    End Sub

    ''' <summary>
    ''' Returns Nothing, so callers that format the version must handle Nothing.
    ''' </summary>
    Public ReadOnly Property DRANETRA_Version() As String Implements Schnittstellen.iDRANETRA_Type.DRANETRA_Version
        Get
            Return Nothing
        End Get
    End Property


#Region " IDisposable Support "
    ''' <summary>
    ''' Runs no cleanup, so repeated calls are harmless.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
    End Sub
#End Region

End Class
