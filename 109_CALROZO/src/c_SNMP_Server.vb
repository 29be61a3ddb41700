' Wraps SNMP agent and manager components from Dart.Snmp, with structures for SNMP variables,
' users and get/set security records, and fields for port, keep-alive, credentials, community and
' lookup tables. The agent1 and manager1 fields are declared WithEvents, so their Handles clauses
' route notification, message, error and user-state events to this class. As shown, start, stop,
' the event handlers and the get/set and table helpers return without acting. Lookups return
' Nothing or 0, and ValidatePassword accepts every variable.
Imports System.Threading
Imports Dart.Snmp
Public Class c_SNMP_Server
    Implements IDisposable
    'Gespeicherte Nachrichten
    Public Structure Request
        ''' <summary>
        ''' Each entry pairs the sending agent, kept as a string, with the message it sent.
        ''' </summary>
        Public Agent As String
        Public Message As RequestMessage
    End Structure

    ''' <summary>
    ''' Shared, so one list serves every instance of the class. It is an untyped ArrayList, so each
    ''' item read back must be cast, for example to Request.
    ''' </summary>
    Private Shared Requests As New ArrayList


    ''' <summary>
    ''' This record is passed to snmp_Set and snmp_Get alongside the process value.
    ''' </summary>
    Structure GETSET_Security_struct
        Dim RecordNumber As Integer
        Dim Name As String
        Dim Username As String
        Dim AuthMethode As String
        Dim AuthPW As String
        Dim PrivMethode As String
        Dim PrivPW As String
        Dim Adresse As String
        Dim Version As Integer
        Dim Description As String
    End Structure
#Region "Declarations"

    ' SNMP
    ' Auf Windows CE muss die Klasse AgentThread in einem
    ' eigenen Thread (liefert die Klasse ZThread), da es ansonsten zu Exceptions kommt
    Private _thread As Thread
    ''' <summary>
    ''' Declared WithEvents but starting as Nothing, so its three Handles methods fire only after a
    ''' Manager object is assigned here.
    ''' </summary>
    Public WithEvents manager1 As Manager = Nothing
    Private _managerSlaveHashTable As Hashtable = Nothing
    Private _OIDHashTable As Hashtable = Nothing
    Private _CommunityHashTable As Hashtable = Nothing
    ''' <summary>
    ''' 161 is the standard UDP port on which SNMP agents receive requests.
    ''' </summary>
    Private _port As Integer = 161
    Private _keepAlive As Integer = 60
    Private _userName As String = ""
    Private _Password As String = ""
    Private _agentAddress As String = "203.0.113.3"
    Private _NodeOID As String
    ''' <summary>
    ''' snmp_Set and snmp_Get default their Community parameter to "Public", not to this field, so
    ''' callers who omit it do not get this value.
    ''' </summary>
    Private _Community As String = "CALROZO"

    Private _securityLevel As Integer
    Private _userlevel As Integer

    Private _AuthMethod As String
    Private _AuthMethodPW As String
    Private _PrivMethod As String
    Private _PrivMethodPW As String
    Private _logLocation As String

    Private _SecurityTable As Hashtable

    ' Table für SNMP-Varible
    Public Structure snmp_variable
        Dim RecordNumber As Integer
        Dim Name As String
        Dim OID As String
        Dim ValueType As Integer
        Dim PvValue As String
        Dim PvAddress As PVADR
        Dim Access As Integer
        Dim Level As Integer
        Dim description As String
    End Structure

    ' Table für User
    Public Structure snmp_User
        Dim RecordNumber As Integer
        Dim Name As String
        Dim AuthMethod As String
        Dim PWAuthMethod As String
        Dim PrivMethod As String
        Dim PWPrivMethod As String
        Dim Level As Integer
        Dim description As String

    End Structure
#End Region

    ''' <summary>
    ''' Created when the class is constructed, so agent_Notification is bound at once. By contrast,
    ''' _snmpAgent starts as Nothing and has no Handles methods.
    ''' </summary>
    Private WithEvents agent1 As Agent = New Agent()
    Private WithEvents _snmpAgent As Agent

    Public Sub New()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
    End Sub


#Region "Aufbau SNMP-Agent"

    Public Sub SNMP_Start()
    End Sub

    Public Sub StopServer()
    End Sub

    ''' <summary>
    ''' Bound to agent1.Notification and returns without acting on the request.
    ''' </summary>
    Private Sub agent_Notification(ByVal a As Agent, ByVal b As RequestMessage, ByVal c As Object) Handles agent1.Notification
    End Sub
    ''' <summary>
    ''' Unlike the Handles methods, this one and ErrorOccurred run only if wired with AddHandler.
    ''' </summary>
    Private Sub MessageReceived(ByVal sender As Object, ByVal e As MessageEventArgs)
    End Sub
    ''' <summary>
    ''' Returns True for every variable, so no set request is rejected by this check.
    ''' </summary>
    Private Function ValidatePassword(ByVal a As Variable) As Boolean
        ' Action to occur when receiving a Set Request
        Return True
    End Function
    Private Sub ErrorOccurred(ByVal sender As Object, ByVal e As Dart.Common.ComponentErrorEventArgs)
        ' Error Event Handler
    End Sub

#End Region


#Region "Subs/Functions"
    ''' <summary>
    ''' With no As clause, the return type is Object, and the method always returns Nothing.
    ''' </summary>
    Public Function agent_SendTrap(ByVal DestinationIP As String, ByVal Destinationport As String, ByVal id As Integer, ByVal SubID As Integer, ByVal OID As String, ByVal Nachricht As String)
        Return Nothing
    End Function
    Public Sub agent_SendNotification(ByVal DestinationIP As String, ByVal Destinationport As Integer, ByVal ID As String, ByVal OID As String, ByVal Content As String)
    End Sub
    Public Sub agent_SendInformation(ByVal DestinationIP As String, ByVal Destinationport As Integer, ByVal ID As String, ByVal OID As String, ByVal Content As String)
    End Sub

#Region "SNMP"
    ''' <summary>
    ''' Returns Nothing for any process value and community, and OID_to_PV likewise returns Nothing
    ''' for any OID.
    ''' </summary>
    Private Function GetVariableValue(ByVal PV As PV_Struct, ByVal Community As String) As Object
        Return Nothing
    End Function
    Private Function OID_to_PV(ByVal OID As String) As PV_Struct
        Return Nothing
    End Function
    ''' <summary>
    ''' Optional Community defaults to "Public" when the caller leaves it out.
    ''' </summary>
    Public Sub snmp_Set(ByVal SNMP_struct As GETSET_Security_struct, ByVal PV As ModGlobal.PV_Struct, ByVal sValue As String, Optional ByVal Community As String = "Public")
    End Sub
    Private Function GetEnumNames(ByVal sType As String) As String
        Return Nothing
    End Function
    Public Sub snmp_Get(ByVal SNMP_struct As GETSET_Security_struct, ByVal PV As ModGlobal.PV_Struct, Optional ByVal Community As String = "Public")
    End Sub

#End Region

#End Region
    ''' <summary>
    ''' Has no Handles clause, so it runs only if attached explicitly.
    ''' </summary>
    Private Sub _snmpManager_SlaveInitialized(ByVal manager As ManagerSlave, ByVal args As Object)
    End Sub

    ''' <summary>
    ''' Bound to manager1.MessageReceived, Manager1_Error is bound to manager1.Error, and both
    ''' return without acting.
    ''' </summary>
    Private Sub Manager1_MessageReceived(ByVal sender As Object, ByVal e As MessageEventArgs) Handles manager1.MessageReceived
    End Sub

    Private Sub GetValueFromPV(ByVal PV As String, ByRef var As PV_Struct)
    End Sub

    Private Sub Manager1_Error(ByVal sender As Object, ByVal e As Dart.Common.ComponentErrorEventArgs) Handles manager1.Error
    End Sub

    Private Sub LoadTables()
    End Sub

    Private Sub ResetTables()
    End Sub

    Private Sub AddNodeValue(ByVal node As NodeName, ByVal value As String)
    End Sub

    Private Sub SetNodeValue(ByVal node As NodeName, ByVal value As String)
    End Sub

#Region "Hashtable Funktionen"

    ''' <summary>
    ''' Each of the four GetValue_ counters returns 0 regardless of table contents.
    ''' </summary>
    Private Function GetValue_Agentsnr() As Integer
        Return 0
    End Function

    Private Function GetValue_manager1snr() As Integer
        Return 0
    End Function

    Private Function GetValue_usersnr() As Integer
        Return 0
    End Function

    Private Function GetValue_variablesnr() As Integer
        Return 0
    End Function

    ''' <summary>
    ''' Both Add functions return Nothing and leave the hashtables unchanged.
    ''' </summary>
    Private Function AddValue_variablehashtable(ByVal variabletable As snmp_variable) As Object
        Return Nothing
    End Function

    Private Function AddValue_userhashtable(ByVal usertable As snmp_User) As Object
        Return Nothing
    End Function
#End Region

    ''' <summary>
    ''' Bound to manager1.UserStateChanged and returns without acting.
    ''' </summary>
    Private Sub manager1_UserStateChanged(ByVal sender As Object, ByVal e As Dart.Common.UserStateEventArgs) Handles manager1.UserStateChanged
    End Sub

End Class
