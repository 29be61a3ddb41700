''' <summary>
''' A TCP client wrapper holding a System.Net.Sockets.TcpClient, a port, a byte buffer, a thread
''' field and a Hashtable, plus an in-memory table of process-variable records indexed by group and
''' variable number. Its public methods take connection parameters, credentials, file names, action
''' codes and ArrayLists of variables. Its events carry no data, so subscribers read results from
''' the public fields and the buffer accessors. It implements IDisposable.
''' </summary>
Public Class c_CALROZO_Service_client
    Implements IDisposable
    ''' <summary>
    ''' No event declares parameters, so a handler can only learn what arrived by reading public
    ''' members such as Event_Array, ht_ARRAY, _lastParameter or GetBuffer.
    ''' </summary>
    Public Event DatenErhalten()
    Public Event Connected()
    Public Event Disconnected()
    Public Event EventErhaltenNormal()
    Public Event EventErhaltenArray()
    Public Event ErrorMessage()
    Dim objClient As System.Net.Sockets.TcpClient
    Dim MyPort As Integer

    Dim myBytearray As Byte()
    Dim lengthD As Integer
    Public _lastParameter As Long
    Dim threadNetworkData As Threading.Thread
    Private bTCPConnected As Boolean
    Public Event_Array As Short()

    ''' <summary>
    ''' Each entry has one array per element type. Arrays are reference types, so copying this
    ''' structure copies only the references, and both copies share the same array contents.
    ''' </summary>
    Public Structure HT_ARRAY_Content_Structure
        Dim GR As Integer
        Dim PV As Integer
        Dim Anzahl As Integer
        Dim Offset As Integer
        Dim Gelesen As Integer
        Dim InBearbeitung As Boolean
        Dim Timestamp As Date
        Dim Vartyp As Integer
        Dim INT_ARRAY() As Integer
        Dim DOUBLE_ARRAY() As Double
        Dim INT64_ARRAY() As Long
        Dim STRING_Array() As String
    End Structure


    ''' <summary>
    ''' PV_Struct is a value type. Setting a member through _pvTable(g, p) changes the stored
    ''' element, but copying an element into a local variable and then changing the local leaves the
    ''' table unchanged.
    ''' </summary>
    Public Structure PV_Struct
        Public GlobalName As String
        Public VariablenTyp As Byte
        Public Kopplung As Byte
        Public StationsNR As Byte
        Public DatenBereich As Short
        Public Offset As Short
        Public Anzahl As Short
        Public Modus As Byte
        Public Intervall As Byte
        Public Vorgabe As Short
        Public GeändertFlag As Boolean
        Public SchreibenFlag As Boolean
        Public SchreibenZeitstempel As Long
        Public Reserve As Short
        Public Wert As Short
        Public Gelesen As Boolean
        Public PV As Integer
        Public GR As Integer
        Public RemanentWert As Short
        Public LastChangeDate As Date
        Public Monitoring As Boolean
        Public ScriptMonitoringRead As Boolean
        Public ScriptMonitoringWrite As Boolean
        Public FBMonitoringRead As Boolean
        Public FBMonitoringWrite As Boolean
        Public OPC_QUALITY As Integer
        Public OPC_TimeStamp As Long
        Public ValidOnlineValue As Boolean
    End Structure

    Public Property Token As String
        Get

        End Get
        Set(ByVal Value As String)
        End Set
    End Property


    Public Function Connect(ByVal ipAdresse As String, ByVal Port As Integer, Optional ByVal TimeOut As Integer = 2000) As Integer

    End Function

    Public Function Anmeldung(Username As String, Password As String) As Integer

    End Function
    Public Sub Send_Get_File(ByVal Filename As String)


    End Sub

    Public Sub Send_Put_File(ByVal Filename As String, DestinationFile As String)

    End Sub
    Public Sub Send_Get_Status()

    End Sub


    Public Sub Send_Aktion_Data(ByVal Aktion As Integer, ByVal b As Byte())

    End Sub
    Public Sub Send_LZ(ByVal Parameter1 As Long)

    End Sub
    Public Sub SendSimple(ByVal Aktion As Integer, ByVal Parameter1 As Long)

    End Sub

    Public Sub Send_Get_PV(ByVal L_PV As ArrayList, Optional ByVal Eventmodus As Boolean = False)

    End Sub
    Public Sub Send_Get_PV_Array(ByVal L_PV As ArrayList, Optional ByVal Eventmodus As Boolean = False)

    End Sub
    Public Sub Send_GET_Group(ByVal GR As Integer)

    End Sub

    Public Sub Send_Set_PV(ByVal L_PV As ArrayList)

    End Sub

    Public Function IsConnected() As Boolean

    End Function

    Public Sub Close()

    End Sub

    Private Sub Receive()

    End Sub

    Public ht_ARRAY As Hashtable

    Public Function IsDataAvailable() As Integer

    End Function

    Public m_LastFile As String
    Dim s_LetzterBefehl As String
    Private Sub p_CALROZO_Kommunikation_Error(ByVal Error_Text As String)

    End Sub

    Public m_CALROZOProjekt As String
    Public m_VersionInfo As String
    Public m_ProjektInfo As String
    Public m_LizenzInfo As String
    Public m_ProjektDirectorys As String
    Public m_ServiceTime As String
    Public m_ServiceDate As String
    Private Sub p_Service_Receive_Status()

    End Sub

    Private Sub p_Event_Data()

    End Sub

    Public Function GetBuffer() As Byte()

    End Function

    ''' <summary>
    ''' This overload returns 0 for any Offset. The parameter has no declared type, so it is an
    ''' Object.
    ''' </summary>
    Public Function GetBuffer(Offset) As Byte
        Return 0
    End Function

    Public Function GetBufferLength() As Integer

    End Function

    Public Sub LoeschePuffer()

    End Sub


#Region "PV-Daten Array (schneller Speicherzugriff)"
    ''' <summary>
    ''' VB array declarations give upper bounds, so _pvTable has indices 0 to 256 in each dimension.
    ''' That makes 257 × 257 = 66,049 PV_Struct elements, allocated with each instance.
    ''' </summary>
    Public Const MaxGR = 256
    Public Const MaxPV = 256
    Public _pvTable(MaxGR, MaxPV) As c_CALROZO_Service_client.PV_Struct

#End Region

    Public sErrorMessage As String
    Dim s_Password As String
    Dim ccrypt As cCrypt

    ''' <summary>
    ''' Because this implements IDisposable.Dispose, a Using block around an instance calls it on
    ''' exit.
    ''' </summary>
    Public Sub Dispose() Implements System.IDisposable.Dispose

    End Sub

#Region "Client Part"

#End Region


End Class
