' Runs an SNMP agent on either IPv4 or IPv6, chosen by ProjektBearbeitung.SNMP_IPV6_IsChecked, and
' offers manager-side helpers for sending informs and for set and get requests to remote peers.
' SNMP_Start clears the lookup tables and reads port and identity settings through
' Read_SNMP_Server. It then creates the matching agent, registers users and variables on it, and
' starts listening; StopServer and Dispose undo this for the agent the flag selects. Incoming
' requests on the IPv4 agent go to requestReceived, which answers by SNMP version and, for v1,
' passes reads and writes on through ProjektBearbeitung.Sende_Get and Sende_Set. snmp_var_list
' (OID to snmp_variable) and snmp_VDF_list (address to PV_Struct) are shared by the lookup
' helpers, which chain them to turn an OID into a process value.
#Region "Imports"
Imports System.Data.OleDb
Imports Dart.Snmp
Imports Dart.Common
Imports System.Net
Imports System.Resources

#End Region

''' <summary>
''' Holds at most one live agent per SNMP_Start call. Which agent is created, stopped and used is
''' decided each time by ProjektBearbeitung.SNMP_IPV6_IsChecked. If that flag changes between
''' SNMP_Start and StopServer, StopServer looks at the other agent field instead.
''' </summary>
Public Class c_SNMP_Server : Implements IDisposable

#Region "Fields"
    Private SNMP_Server_Th As Threading.Thread

#Region "IPV4 Fields"

    ''' <summary>
    ''' IPv6 agent, created only when the IPv6 flag is set; it gets the users from add_Users and has
    ''' no RequestReceived handler.
    ''' </summary>
    Private WithEvents agent6 As Dart.Snmp.Agent
    ''' <summary>
    ''' IPv4 agent. The v2/v3 branches of requestReceived and manager1_Message read its
    ''' Listener.Users, so they depend on this field being set.
    ''' </summary>
    Private WithEvents agent1 As Dart.Snmp.Agent
    ''' <summary>
    ''' Manager used by snmp_Set, snmp_Get and sendRequest for user lookup and sending. WithEvents
    ''' lets the Handles clause on manager1_UserState follow whatever instance is assigned here.
    ''' </summary>
    Public WithEvents manager1 As Manager

#End Region

    ''' <summary>
    ''' Maps an OID string, in the form produced by NodeName.ToString, to its snmp_variable.
    ''' Add_SNMP_Var fills it, and a duplicate OID makes Hashtable.Add throw.
    ''' </summary>
    Private snmp_var_list As Hashtable
    Private snmp_User_list As Hashtable
    Private snmp_White_list As Hashtable
    ''' <summary>
    ''' This and the following pr_ fields are filled by Read_SNMP_Server from fixed object
    ''' positions; the _IPV6 set belongs to the IPv6 agent.
    ''' </summary>
    Private pr_Snmp_Port As Integer
    Private pr_Snmp_version As Integer
    Private pr_Snmp_Name As String
    Private pr_Snmp_Description As String
    Private pr_Snmp_Contact As String
    Private pr_Snmp_Location As String
    Private pr_Snmp_ObjectID As String
    Private pr_Snmp_Port_IPV6 As Integer
    Private pr_Snmp_version_IPV6 As Integer
    Private pr_Snmp_Name_IPV6 As String
    Private pr_Snmp_Description_IPV6 As String
    Private pr_Snmp_Contact_IPV6 As String
    Private pr_Snmp_Location_IPV6 As String
    Private pr_Snmp_ObjectID_IPV6 As String
    ''' <summary>
    ''' Maps an address string to a reduced PV_Struct. snmp_variable.sPV is the key that links an
    ''' entry of snmp_var_list to an entry here.
    ''' </summary>
    Private snmp_VDF_list As Hashtable

#End Region

#Region "User Defined Types"

    ''' <summary>
    ''' Addressing data for a remote SNMP peer. snmp_Set and snmp_Get join Username and Adresse as
    ''' "Username_Adresse" to find the matching User on manager1's listener, and snmp_Set treats
    ''' Name as the OID of the value.
    ''' </summary>
    Structure GETSET_Security_struct
        Dim NR As Integer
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

    ''' <summary>
    ''' Work item handed to sendRequest as its state object: Agent names the user that must exist on
    ''' manager1's listener, and Message is what gets sent.
    ''' </summary>
    Structure Request
        Dim Agent As String
        Dim Message As RequestMessage

    End Structure


    ''' <summary>
    ''' Typ selects the SNMP data type through CSetSNMPDatatyp. pv is the device address, and when
    ''' UnitID, DeviceAdress and Index are all zero no device command is issued. sPV is the key into
    ''' snmp_VDF_list.
    ''' </summary>
    Public Structure snmp_variable
        Dim nr As Integer
        Dim Name As String
        Dim OID As String
        Dim Typ As Integer
        Dim sPV As String
        Dim pv As PVADR
        Dim RW As Integer
        Dim Level As Integer
        Dim description As String

    End Structure

    ''' <summary>
    ''' User entry stored in snmp_User_list under Name by Add_SNMP_User.
    ''' </summary>
    Public Structure snmp_User
        Dim nr As Integer
        Dim Name As String
        Dim AuthMethod As String
        Dim PWAuthMethod As String
        Dim PrivMethod As String
        Dim PWPrivMethod As String
        Dim Level As Integer
        Dim description As String

    End Structure

#End Region

#Region "Property"

#End Region

#Region "Methods"
    ''' <summary>
    ''' Each agent is stopped before disposal and its field set to Nothing, so a repeated Dispose
    ''' finds nothing left to do. StopServer only acts on the agent picked by the current IPv6 flag.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        If Not Me.agent1 Is Nothing Then
            Me.StopServer()
            Me.agent1.Dispose()
            Me.agent1 = Nothing
        End If
        If Not Me.agent6 Is Nothing Then
            Me.StopServer()
            Me.agent6.Dispose()
            Me.agent6 = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Order matters here. The tables are replaced first so lookups start empty. Read_SNMP_Server
    ''' must run before the agent is built because it supplies the port. Variables and users are
    ''' added before Listen so they exist when the first request arrives. Any exception is logged
    ''' and swallowed, and whatever was already created stays in place.
    ''' </summary>
    Public Sub SNMP_Start()


        With Me
            ' Initialize the agent.
            Try

                ' A repeated call drops every earlier entry of the four tables.
                Me.snmp_var_list = New Hashtable
                Me.snmp_User_list = New Hashtable
                Me.snmp_White_list = New Hashtable
                Me.snmp_VDF_list = New Hashtable

                Me.Read_SNMP_Server()


                If Not ProjektBearbeitung.SNMP_IPV6_IsChecked Then
                    ' Binds all local IPv4 addresses on pr_Snmp_Port. If Read_SNMP_Server found no
                    ' settings, the port keeps its previous value, which is 0 on first use.
                    Me.agent1 = New Agent(New IPEndPoint(System.Net.IPAddress.Any, Me.pr_Snmp_Port))

                    Me.add_variables()

                    ' Start listening.
                    AddHandler Me.agent1.RequestReceived, New Agent.RequestReceivedHandler(AddressOf requestReceived)
                    ' Only the IPv4 agent gets requestReceived; both agents share the Message and
                    ' Error handlers.
                    AddHandler Me.agent1.Message, AddressOf agent1_Message
                    AddHandler Me.agent1.Error, AddressOf agent1_Error
                    Me.agent1.Listen()
                Else
                    ' The IPv6 agent binds all local IPv6 addresses on its own port; add_Users
                    ' registers its users and its one variable.
                    Me.agent6 = New Agent(New IPEndPoint(System.Net.IPAddress.IPv6Any, Me.pr_Snmp_Port_IPV6))
                    Me.add_Users()
                    ' Start listening.
                    AddHandler Me.agent6.Message, AddressOf agent1_Message
                    AddHandler Me.agent6.Error, AddressOf agent1_Error
                    Me.agent6.Listen()
                End If

            Catch ex As System.OutOfMemoryException
                ProjektBearbeitung.loggerStatus.Error(ex.Message & ex.StackTrace)
                Exit Sub
            Catch ex As System.InvalidOperationException                      ' An SNMP host is already running at this address.
                ProjektBearbeitung.loggerStatus.Error(ex.Message & ex.StackTrace)
                Exit Sub
            Catch ex As Exception
                ProjektBearbeitung.loggerStatus.Error(ex.Message & ex.StackTrace)
                Exit Sub
            End Try
        End With '(Me) 
    End Sub
    ''' <summary>
    ''' Picks the agent by re-reading the IPv6 flag, and returns early if that agent was never
    ''' created. Stop is skipped when the agent is already Stopped, so a second call does nothing.
    ''' RemoveHandler with a new delegate still detaches the handler, because delegates for the same
    ''' target and method compare equal.
    ''' </summary>
    Public Sub StopServer()



        Try
            ' Stop the agent.
            If Not ProjektBearbeitung.SNMP_IPV6_IsChecked Then
                If Me.agent1 Is Nothing Then Exit Sub
                With Me.agent1

                    If Not .State = ServiceState.Stopped Then
                        .Stop()
                        RemoveHandler .RequestReceived, New Agent.RequestReceivedHandler(AddressOf requestReceived)
                        RemoveHandler .Error, AddressOf agent1_Error
                    End If
                End With 'Me.agent1
            Else
                If Me.agent6 Is Nothing Then Exit Sub
                With Me.agent6

                    If Not .State = ServiceState.Stopped Then
                        .Stop()

                        RemoveHandler .Error, AddressOf agent1_Error
                    End If

                End With  'Me.agent6
            End If
        Catch ex As Exception
            ProjektBearbeitung.loggerStatus.Error(ex.Message & ex.StackTrace)
            Exit Sub
        End Try
    End Sub
    ''' <summary>
    ''' Wired only to agent1. For v1, bindings are handled from last to first; each one gets its own
    ''' reply and is then removed, until the request is empty. For v2 and v3, GetBulk requests are
    ''' split into per-binding response messages, and every other request type gets one
    ''' library-built response.
    ''' </summary>
    Private Sub requestReceived(ByVal agent As Agent, ByVal request As RequestMessage, ByVal state As Object)

        Select Case request.Version
            Case SnmpVersion.V1
                Dim req As RequestMessage = request

                ' Handle request.
                While request.Count <> 0
                    ' Reads the last binding so that RemoveAt(Count - 1) below shrinks the list
                    ' from the end. With three bindings, the indices visited are 2, 1, 0.
                    Dim r As VariableBinding = CType(request(request.Count - 1), VariableBinding)
                    ' Prepare response variable binding.

                    Dim sVar As snmp_variable
                    Dim sv As snmp_variable

                    With ProjektBearbeitung
                        ' Looks up the binding's OID. When there is no entry, sVar keeps its
                        ' default with Name Nothing, and both Get and Set branches skip their
                        ' work.
                        sVar = .CTypeImproved(Me.snmp_var_list.Item(r.Name.ToString))
                        Select Case request.Type
                            Case MessageType.GetRequest
                                If Not (sVar.Name Is Nothing) Then
                                    ' Only the data type from sVar.Typ is placed in the binding
                                    ' here; the value itself comes from CtypeProtVar in the reply
                                    ' below.
                                    r.Data = .CSetSNMPDatatyp(sVar.Typ)

                                    ' An all-zero address marks a variable with no device behind
                                    ' it; any other address makes Sende_Get run with the command
                                    ' built by CStructToCComand.
                                    If sVar.pv.UnitID = 0 AndAlso sVar.pv.DeviceAdress = 0 AndAlso sVar.pv.Index = 0 Then
                                    Else
                                        ProjektBearbeitung.Sende_Get(.CStructToCComand(sVar.pv))
                                    End If


                                End If

                            Case MessageType.SetRequest
                                If Not (sVar.Name Is Nothing) Then

                                    If Not (sVar.pv.UnitID = 0 AndAlso sVar.pv.DeviceAdress = 0 AndAlso sVar.pv.Index = 0) Then
                                        ' The requested new value is passed as text through
                                        ' r.Data.ToString().
                                        ProjektBearbeitung.Sende_Set(.CStructToCComand(sVar.pv), r.Data.ToString())
                                    End If
                                End If
                        End Select


                        ' A reply goes out for every binding, including OIDs missing from
                        ' snmp_var_list. It carries the request's community and the value
                        ' CtypeProtVar derives from the binding's pv.
                        agent.Reply(versionServer, request.Community, .CtypeProtVar(sVar.pv))
                    End With
                    request.RemoveAt(request.Count - 1)
                End While


            Case SnmpVersion.V2, SnmpVersion.V3


                ' Handle request.
                If request.Type = MessageType.GetBulkRequest Then
                    Dim getBulkRequest As GetBulkRequestMessage = request
                    Dim i As Integer = 0

                    ' Each non-repeater binding gets its own response message, which is sent at
                    ' once. The loop stops at NonRepeaters or Count, whichever is smaller, and i
                    ' then marks the first repeater. With NonRepeaters 1 and Count 3, one reply
                    ' goes out for binding 0 and i ends at 1.
                    While i < getBulkRequest.NonRepeaters AndAlso i < getBulkRequest.Count
                        ' Prepare non repeater response variable binding.
                        Dim getBulkResponse As GetBulkResponseMessage = CType(getBulkRequest.GetResponse(versionServer, Me.agent1.Listener.Users), GetBulkResponseMessage)
                        ' NonRepeaters is copied so each partial response reports the same value
                        ' as the request.
                        getBulkResponse.NonRepeaters = getBulkRequest.NonRepeaters
                        getBulkResponse.Add(getBulkRequest(i))
                        i += 1
                        agent.Reply(getBulkResponse, state)
                    End While

                    ' Prepare max repetitions of each non repeater response variable binding.
                    Dim j As Integer = 0
                    ' Keyed by request binding index k, holding that binding's response message.
                    ' Each repeater thereby gathers all of its repetitions in one message across
                    ' the outer loop.
                    Dim list As Hashtable = New Hashtable()

                    ' The outer loop runs MaxRepetitions times over all repeaters. With
                    ' NonRepeaters 1, Count 3 and MaxRepetitions 2, there are four inner passes,
                    ' touching keys 1 and 2 twice each.
                    While j < getBulkRequest.MaxRepetitions
                        Dim k As Integer = i

                        While k < getBulkRequest.Count
                            ' Get next response variable binding.
                            Dim getBulkRequestVariableBinding As VariableBinding = getBulkRequest(k)
                            Dim getBulkResponseVariableBinding As VariableBinding
                            Dim getBulkResponse As GetBulkResponseMessage

                            If list.ContainsKey(k) Then
                                getBulkResponse = CType(list(k), GetBulkResponseMessage)
                            Else
                                getBulkResponse = CType(getBulkRequest.GetResponse(versionServer, Me.agent1.Listener.Users), GetBulkResponseMessage)
                                list.Add(k, getBulkResponse)
                            End If

                            ' Continues from the last binding already in this response, so each
                            ' repetition builds on the result of the previous one.
                            getBulkResponseVariableBinding = getBulkResponse(getBulkResponse.Count - 1)

                            Dim [nothing] As Boolean = False

                            ' A binding without data falls back to the request binding and is
                            ' flagged, so it is not appended again further down.
                            If getBulkResponseVariableBinding.Data Is Nothing Then
                                getBulkResponseVariableBinding = getBulkRequestVariableBinding

                                [nothing] = True
                            End If

                            ' Get next response variable binding name.
                            Dim name As NodeName
                            Dim data As ISnmpData

                            If Not [nothing] Then
                                With getBulkResponseVariableBinding
                                    name = .Name
                                    data = .Data
                                End With
                            Else
                                name = getBulkResponseVariableBinding.Name
                                ' Perform last reading if length of name raised.
                                data = New Null()
                            End If

                            ' Handle response variable binding.
                            If Not updateVariable(New Variable(name, data)) Then

                                ' Get association session user.
                                Dim association As Association = agent.Listener.Associations(request.Community)

                                ' Exclude object identifier if performing last reading in agents tree.
                                getBulkResponse.RemoveAt(getBulkResponse.Count - 1)
                            End If

                            ' Add next response variable binding for non repeater.
                            If Not [nothing] Then
                                ' Appends the binding once more, so the response grows by one
                                ' entry per repetition. updateVariable returns True, so the
                                ' removal above never runs.
                                getBulkResponse.Add(getBulkResponseVariableBinding)
                            End If

                            k += 1
                        End While

                        j += 1
                    End While

                    ' Send and dispose response.
                    For Each key As Integer In CType(list.Clone(), Hashtable).Keys
                        ' Keys come from a clone of the table. Empty responses are not sent, and
                        ' every response is disposed after its turn.
                        Dim getBulkResponse As GetBulkResponseMessage = list(key)

                        If getBulkResponse.Count <> 0 Then
                            agent.Reply(getBulkResponse, state)
                        End If

                        getBulkResponse.Dispose()
                    Next
                Else
                    ' The library builds the response from the request and agent1's users;
                    ' bindings are then walked from the last index downward.
                    Dim response As Message = request.GetResponse(versionServer, Me.agent1.Listener.Users)

                    ' Handle request.
                    Dim index As Integer = request.Count - 1

                    While request.Count <> 0
                        ' Get next response variable binding.
                        Dim requestVariableBinding As VariableBinding = request(index)
                        ' Prepare response variable binding.
                        Dim responseVariableBinding As VariableBinding = response(index)
                        Dim [nothing] As Boolean = False

                        ' A response binding without data is replaced by the request binding, and
                        ' the flag records this.
                        If responseVariableBinding.Data Is Nothing Then
                            responseVariableBinding = requestVariableBinding

                            [nothing] = True
                        End If

                        ' Get next response variable binding name.
                        Dim name As NodeName
                        Dim data As ISnmpData

                        If Not [nothing] Then
                            With responseVariableBinding
                                name = .Name
                                data = .Data
                            End With
                        Else
                            name = responseVariableBinding.Name
                            data = New Null()
                        End If

                        ' Handle response variable binding.
                        If Not updateVariable(requestVariableBinding) Then

                            Continue While
                        End If
                        ' updateVariable returns True, so every binding is removed and index steps
                        ' down by one. The loop ends once the request is empty.
                        request.RemoveAt(index)
                        index -= 1
                    End While

                    ' Send response for request.
                    If response.Count > 0 Then

                        ' The response is sent only if the library left bindings in it.
                        agent.Reply(response, state)

                    End If
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Both agents route their messages here. Only TrapV2 is used: its PDU text goes to
    ''' Set_Saw_SNMPTrap_Text, and other message types are ignored.
    ''' </summary>
    Private Sub agent1_Message(ByVal sender As Object, ByVal e As MessageEventArgs)
        Select Case e.Message.Type
            Case MessageType.TrapV2
                ProjektBearbeitung.Set_Saw_SNMPTrap_Text(e.Message.GetPdu.ToString)

        End Select
    End Sub

    '
    ' Updates variable.
    '
    Private Function updateVariable(ByVal variable As Variable) As Boolean

        ' Returns True for every variable. Callers in requestReceived therefore take the keep
        ' path, and as a GetRequest handler it changes no value.
        Return True
    End Function
    ''' <summary>
    ''' Error events from either agent; only the exception message is passed on to the SNMP output.
    ''' </summary>
    Private Sub agent1_Error(ByVal sender As Object, ByVal e As ComponentErrorEventArgs)
        ProjektBearbeitung.Write_SNMP_Output(e.Exception.Message)

    End Sub

    ''' <summary>
    ''' Returns Nothing for Sprachausgabe, and since no other path sets a result, it returns Nothing
    ''' for every app index.
    ''' </summary>
    Public Function agent_SendTrap(ByVal DestinationIP As String, ByVal Destinationport As String, _
    ByVal id As Integer, ByVal SubID As Integer, ByVal OID As String, ByVal Nachricht As String)
        Select Case ProjektBearbeitung.AppIDX
            Case enumAppInterpreterIdx.Sprachausgabe

                Return Nothing
        End Select


    End Function


    ''' <summary>
    ''' The event log entry is written before any sending is tried. Only the Sprachausgabe app index
    ''' sends anything, and it needs the user senderv2 on the active agent. add_variables and
    ''' add_Users create that user, so SNMP_Start must have run first.
    ''' </summary>
    Public Sub agent_SendNotification(ByVal DestinationIP As String, ByVal Destinationport As Integer, ByVal ID As String, ByVal OID As String, ByVal Content As String)
        ProjektBearbeitung.Ereignisdokumentation_Thread_schreiben("SNMP Trapaussendung fehlgeschlagen!", Content)
        Select Case ProjektBearbeitung.AppIDX
            Case enumAppInterpreterIdx.Sprachausgabe

                ' Takes senderv2 from whichever agent the IPv6 flag selects.
                Dim user1 As User = If(ProjektBearbeitung.SNMP_IPV6_IsChecked, Me.agent6, Me.agent1).Listener.Users("senderv2")
                Dim requestv2 As Request
                If user1 Is Nothing Then Exit Sub


                ' This local Manager hides the manager1 field. It is created, started on the
                ' inform default port, and disposed within this call.
                Dim manager1 As Manager = New Manager()
                With manager1
                    .Listeners.Add(InformRequestMessage.DefaultPort)
                    .Start()
                    Select Case OID
                        ' Only this OID builds a message: an inform carrying ID, UnitName joined
                        ' to DeviceAdress with "_", and Content, under OIDs taken from
                        ' ProcessList.
                        Case ".1.3.6.1.4.1.21084.1.3"
                            ' The agent entity clears a fault in a managed object instance.
                            requestv2.Message = InformRequestMessage.[New](1, VersionCode.V2, modGlobal.Community, New Variable(ProcessList(".1.3.6.1.4.1.21084.1.3.1").Entity.NodeInfo.Oid, New OctetString(ID)), New Variable(ProcessList(".1.3.6.1.4.1.21084.1.3.2").Entity.NodeInfo.Oid, New OctetString(modGlobal.UnitName & "_" & DeviceAdress)), New Variable(ProcessList(".1.3.6.1.4.1.21084.1.3.3").Entity.NodeInfo.Oid, New OctetString(Content)))

                    End Select
                End With
                ' Any other OID leaves requestv2.Message at Nothing, so nothing is sent and the
                ' manager is still disposed.
                If requestv2.Message IsNot Nothing Then manager1.Send(requestv2.Message, Me, DestinationIP)
                manager1.Dispose()
            Case enumAppInterpreterIdx.Prozessvisualisierung

        End Select
    End Sub

    ''' <summary>
    ''' Only records the message in the event log; nothing is sent.
    ''' </summary>
    Public Sub agent_SendInformation(ByVal DestinationIP As String, ByVal Destinationport As Integer, ByVal ID As String, ByVal OID As String, ByVal Content As String)
        ProjektBearbeitung.Ereignisdokumentation_Thread_schreiben("SNMP Meldungsaussendung", Content)
    End Sub

    ''' <summary>
    ''' Stores a reduced copy of the PV: the first 11 characters of RID plus "0:0:0", Index 0, all
    ''' other fields at their defaults. For example, RID "ABCDEFGHIJK1:2:3" is stored as
    ''' "ABCDEFGHIJK0:0:0". A duplicate address makes Hashtable.Add throw.
    ''' </summary>
    Private Function Add_VDF_list(ByVal SNMP_PV_Struct As PV_Struct, ByVal adress As String)
        With ProjektBearbeitung
            Dim index As Integer = .SNMP_Server.snmp_VDF_list.Count + 1
            Dim PV As PV_Struct
            PV.RID = Mid(SNMP_PV_Struct.RID, 1, 11) & "0:0:0"
            PV.Index = 0

            Me.snmp_VDF_list.Add(adress, PV)
        End With
    End Function

    ''' <summary>
    ''' Two-step lookup: OID to snmp_variable, then its sPV to the stored PV_Struct. A miss at
    ''' either step returns a default PV_Struct whose RID is Nothing, which manager1_Message tests
    ''' for.
    ''' </summary>
    Private Function Get_VDF_ListEntry(ByVal OID As String) As PV_Struct

        With ProjektBearbeitung
            Dim sVar_User As snmp_variable
            If Me.snmp_var_list.ContainsKey(OID) Then
                sVar_User = .CTypeImproved(Me.snmp_var_list.Item(OID))
            Else
                Return Nothing
            End If

            Dim PV As PV_Struct
            If Me.snmp_VDF_list.ContainsKey(sVar_User.sPV) Then
                PV = CType(Me.snmp_VDF_list.Item(sVar_User.sPV), PV_Struct)
                Return PV
            Else
                Return Nothing
            End If

        End With
    End Function
    ''' <summary>
    ''' Exits quietly unless a user named "Username_Adresse" exists on manager1. Otherwise it finds
    ''' the stored PV for the OID in SNMP_struct.Name. Index 0 takes the local field-list path; any
    ''' other index writes through SNMP_Set_SPS_Data.
    ''' </summary>
    Public Sub snmp_Set(ByVal SNMP_struct As GETSET_Security_struct, ByVal PV As PV_Struct, ByVal sValue As String, Optional ByVal Community As String = "Public")
        Dim ComputerName As String = SNMP_struct.Username & "_" & SNMP_struct.Adresse
        With ProjektBearbeitung
            Dim user1 As User = Me.manager1.Listener.Users(ComputerName)
            If user1 Is Nothing Then Exit Sub
            Dim Var_New As Dart.Snmp.Variable
            Dim Var_Org As Dart.Snmp.Variable
            Dim SNMP_Request As Boolean = False
            Dim sVar_Org As snmp_variable
            Dim sVar_New As snmp_variable
            Dim SNMPVersion As SnmpVersion
            Dim st As PV_Struct
            Dim Resultvariable As Dart.Snmp.Variable
            Dim Ergebnisliste As Hashtable
            Dim pvs As DictionaryEntry

            ' If the cleaned OID is not itself a VDF key, Get_VDF_ListEntry resolves it through
            ' sPV. Otherwise the VDF entries are scanned for the key equal to the sPV of that
            ' OID's variable. When nothing matches, st stays at its default with Index 0.
            If Not (Me.snmp_VDF_list.ContainsKey(Me.GetCleanOID(SNMP_struct.Name))) Then

                st = Me.Get_VDF_ListEntry(Me.GetCleanOID(SNMP_struct.Name))
            Else
                For Each pvs In Me.snmp_VDF_list
                    If CType(Me.snmp_var_list.Item(Me.GetCleanOID(SNMP_struct.Name)), snmp_variable).sPV = pvs.Key Then
                        st = CType(pvs.Value, PV_Struct)
                        Exit For
                    End If
                Next
            End If

            Dim CPV As PV_Struct

            ' On the Index 0 path, CPV is the caller's PV. VarTyp 20 is not logged, and every
            ' other type logs the sent value.
            If st.Index = 0 Then
                Ergebnisliste = .Get_FieldList(st)
                CPV = PV
                Select Case CPV.VarTyp
                    Case 20
                    Case Else
                        .Ereignisdokumentation_Thread_schreiben("SNMP Request gesendet ", sValue)
                End Select

            Else
                Resultvariable = .SNMP_Set_SPS_Data(Me.manager1, ComputerName, GetCleanOID(SNMP_struct.Name), sValue)
                ' Only an ObjectIdentifier result is processed; result data of any other type is
                ' ignored.
                Select Case Resultvariable.Data.GetType.ToString
                    Case GetType(Dart.Snmp.[ObjectIdentifier]).ToString
                        Ergebnisliste = .Get_FieldList(st, CType(Resultvariable.Data, ObjectIdentifier))
                        CPV = st
                        Select Case CPV.VarTyp
                            Case 20
                            Case Else
                                .Ereignisdokumentation_Thread_schreiben("SNMP Request gesendet ", sValue)
                        End Select

                End Select
            End If
        End With

    End Sub

    ''' <summary>
    ''' Strips leading dots so ".1.3.6" and "1.3.6" give the same lookup key. rightstring is given
    ''' Length - 1 so that one leading dot is dropped per pass. Null or empty input is returned
    ''' unchanged.
    ''' </summary>
    Private Function GetCleanOID(IN_OID As String) As String
        If String.IsNullOrEmpty(IN_OID) Then
            Return IN_OID
        End If

        Do While IN_OID.Chars(0) = "."
            IN_OID = rightstring(IN_OID, IN_OID.Length - 1)

        Loop

        Return IN_OID
    End Function
    ''' <summary>
    ''' Maps pr_Snmp_version 0 to V1 and both 1 and 2 to V2; other values leave SNMPVersion at its
    ''' default. It sends no request itself. It adds a listener on the get default port and a
    ''' NodeFinder that passes messages to manager1_Message, and each call adds another listener.
    ''' </summary>
    Public Sub snmp_Get(ByVal SNMP_struct As GETSET_Security_struct, ByVal PV As PV_Struct, Optional ByVal Community As String = "Public")
        Dim sVar_Org As snmp_variable
        Dim SNMPVersion As SnmpVersion
        Dim ComputerName As String = SNMP_struct.Username & "_" & SNMP_struct.Adresse


        sVar_Org.sPV = PV.RID
        Dim nodeFinderListener As NodeFinder

        Select Case Me.pr_Snmp_version
            Case 0
                SNMPVersion = SnmpVersion.V1
            Case 1
                SNMPVersion = SnmpVersion.V2
            Case 2
                SNMPVersion = SnmpVersion.V2

        End Select

        With manager1

            .Listeners.Add(GetRequestMessage.DefaultPort)
            nodeFinderListener = New NodeFinder(.Listeners, New MessageEventHandler(AddressOf manager1_Message))
            .Start()

        End With


    End Sub

    ''' <summary>
    ''' state must be a Request. If its Agent names no user on manager1's listener, nothing is sent.
    ''' </summary>
    Private Sub sendRequest(ByVal slave As ManagerSlave, ByVal state As Object)
        Dim AccountData As Request = CType(state, Request)
        With ProjektBearbeitung
            Dim user1 As User = Me.manager1.Listener.Users(AccountData.Agent)
            If user1 Is Nothing Then
                Exit Sub
            End If
            Me.manager1.Send(AccountData.Message, Me, slave.Agent)

        End With

    End Sub

    ''' <summary>
    ''' Builds a response with version code 0 from agent1's users and stops if none comes back. For
    ''' each binding with a known OID, the PDU is rescanned for the same name and the VDF entry is
    ''' looked up. Only VarTyp 20 with a RID writes ObjectIdentifier data through Set_Datatyps,
    ''' VarTyp 263 does nothing, and unknown OIDs raise a message box.
    ''' </summary>
    Private Sub manager1_Message(ByVal sender As Object, ByVal e As MessageEventArgs)

        Dim ResultMessage As Message = e.Message.GetResponse(00, Me.agent1.Listener.Users)

        Dim rm As RequestMessage
        Dim Ergebnisstruktur As PV_Struct


        Dim stringVariable As Dart.Snmp.Variable
        Dim gpv As PV_Struct
        Dim OID As String
        If ResultMessage Is Nothing Then
            Exit Sub
        End If
        With ProjektBearbeitung
            For Each rm In ResultMessage.GetPdu

                Dim sVar_User As snmp_variable
                If Me.snmp_var_list.ContainsKey(rm.Name.ToString) Then
                    sVar_User = .CTypeImproved(Me.snmp_var_list.Item(rm.Name.ToString))
                    For Each stringVariable In CType(ResultMessage.GetPdu(), RequestMessage)
                        If stringVariable.Name.ToString <> rm.Name.ToString Then Continue For

                        Ergebnisstruktur = .CTypeImproved(Me.Get_VDF_ListEntry(rm.Name.ToString))
                        If Not (Ergebnisstruktur.RID Is Nothing) Then
                            OID = Ergebnisstruktur.RID
                            Select Case Ergebnisstruktur.VarTyp
                                Case 20



                                    .Set_Datatyps(Ergebnisstruktur, CType(stringVariable.Data, [ObjectIdentifier]))

                                Case 263
                            End Select

                        End If

                    Next
                Else
                    MessageBox.Show("SNMP Server: snmp_Var_List enthaelt keinen String!")
                End If
            Next
        End With
    End Sub
    ''' <summary>
    ''' Writes into the caller's struct through ByRef. Digital points accept only "0" or "1"; any
    ''' other text shows a message with a caption from Sprachumschaltung_lesen and leaves gpv
    ''' unchanged. Analog and discrete points are left untouched, and all other types store the text
    ''' in Str_Value.
    ''' </summary>
    Private Sub Datenzuordnen(ByVal sValue As String, ByRef gpv As PV_Struct)
        With ProjektBearbeitung
            Select Case gpv.DatPointTyp
                Case enumDatapointType.Edatatyp_digital_
                    If sValue = "0" Then
                        gpv.Datatypes.Digital = 0
                    ElseIf sValue = "1" Then
                        gpv.Datatypes.Digital = 1
                    Else
                        MessageBox.Show("Status nur auf Ein (1) oder Aus (0) setzbar!", .Sprachumschaltung_lesen(466, 9))
                        Exit Sub
                    End If
                Case enumDatapointType.Edatatyp_Analog_, enumDatapointType.Edatatyp_discret_

                Case Else
                    gpv.Datatypes.Str_Value = sValue

            End Select

        End With
    End Sub


    ''' <summary>
    ''' Only the Sprachausgabe app index reports the error, through Fehlermeldung_Ausgeben; other
    ''' app indexes do nothing.
    ''' </summary>
    Private Sub manager1_Error(ByVal sender As Object, ByVal e As ComponentErrorEventArgs)
        Select Case ProjektBearbeitung.AppIDX
            Case enumAppInterpreterIdx.Sprachausgabe
                ProjektBearbeitung.Fehlermeldung_Ausgeben(e.Exception, 30, 28)
            Case enumAppInterpreterIdx.Prozessvisualisierung

        End Select

    End Sub


    ''' <summary>
    ''' Registers users only on the IPv6 agent: two manager users, one of them with DES privacy,
    ''' plus trap and inform recipients, all using MD5 with fixed keys. senderv2 gets no keys, only
    ''' a view that includes the subtree base.2.7.0. One variable, base.5.0, is then added with no
    ''' value.
    ''' </summary>
    Private Sub add_Users()
        ' Add user for communication with manager.
        With ProjektBearbeitung


            Dim user4 As User = New User("manageriso", AuthenticationProtocol.MD5, "authkey")
            Dim user6 As User = New User("manageriso6", AuthenticationProtocol.MD5, "authkey", PrivacyProtocol.DES, "privkey")

            ' Add users.
            Me.agent6.Listener.Users.Add(user4)
            Me.agent6.Listener.Users.Add(user6)

            Dim user7 As User = New User("traprecipient", AuthenticationProtocol.MD5, "authkey")
            Dim user8 As User = New User("trapreceiver", AuthenticationProtocol.MD5, "authkey")
            Me.agent6.Listener.Users.Add(user7)
            Me.agent6.Listener.Users.Add(user8)

            Dim user9 As User = New User("informrecipient", AuthenticationProtocol.MD5, "authkey")

            Me.agent6.Listener.Users.Add(user9)

            ' Add user for notification communication.
            Dim user10 As User = New User("senderv2")
            ' The same base OID serves both the senderv2 view and the variable name.
            Dim oid_cdhs As ObjectIdentifier = New ObjectIdentifier(New UInteger() {1, 3, 6, 1, 4, 1, 21084})
            Dim oid_containsv2trap As ObjectIdentifier = oid_cdhs.Append(New UInteger() {2, 7, 0})
            Dim viewv2 As View = New View("system_view", 1)
            viewv2.Add(oid_containsv2trap, ViewNodeType.Include)
            user10.View = viewv2

            ' Add user.
            Me.agent6.Listener.Users.Add(user10)


            ' Add variables.
            Dim name1 As NodeName = oid_cdhs.Append(New UInteger() {5, 0})
            Me.addVariableIPV6(name1, Nothing)
        End With
    End Sub


    ''' <summary>
    ''' IPv4 counterpart of add_Users. It adds one variable under the Snmp_Entity OID plus 5.0 and
    ''' the senderv2 user with the same view, but no authenticating users. ProcessList must contain
    ''' "Snmp_Entity".
    ''' </summary>
    Private Sub add_variables()
        ' Add example variables.
        With ProjektBearbeitung

            Dim name As NodeName = ProcessList("Snmp_Entity").Entity.NodeInfo.Oid.Append(New UInteger() {5, 0})
            Me.addVariable(name, Nothing)

            ' Add user for notification communication.
            Dim user10 As User = New User("senderv2")
            Dim viewv2 As View = New View("system_view", 1)
            viewv2.Add(New ObjectIdentifier(New UInteger() {1, 3, 6, 1, 4, 1, 21084}).Append(New UInteger() {2, 7, 0}), ViewNodeType.Include)
            user10.View = viewv2
            Me.agent1.Listener.Users.Add(user10)
        End With
    End Sub

    ''' <summary>
    ''' The SyncLock on the listener serializes this with other code that locks the same listener.
    ''' The variable starts with the given text, and updateVariable is attached to its GetRequest
    ''' event.
    ''' </summary>
    Private Sub addVariable(ByVal name As NodeName, ByVal value As String)
        With ProjektBearbeitung
            SyncLock (Me.agent1.Listener)
                ' Add example variable.
                Dim variable As Variable = Me.agent1.Listener.Variables.Add(name, New OctetString(value))

                ' Define read access.
                AddHandler variable.GetRequest, AddressOf updateVariable

            End SyncLock
        End With

    End Sub

    ''' <summary>
    ''' Same as addVariable, for the IPv6 agent's listener.
    ''' </summary>
    Private Sub addVariableIPV6(ByVal name As NodeName, ByVal value As String)

        With ProjektBearbeitung
            SyncLock (Me.agent6.Listener)
                ' Add example variable.
                Dim variable As Variable = Me.agent6.Listener.Variables.Add(name, New OctetString(value))

                ' Define read access.
                AddHandler variable.GetRequest, AddressOf updateVariable

            End SyncLock
        End With

    End Sub

    Private Function Read_SNMP_WhiteList() As Integer
    End Function

    ''' <summary>
    ''' If no SNMP entries exist, it logs a debug note and leaves the pr_ fields unchanged.
    ''' Otherwise objects 2 to 7 give the IPv4 port, version, name, description, contact and
    ''' location, and objects 9 to 14 give the same for IPv6; position 8 is not read. Both ObjectID
    ''' fields get a fixed prefix. The function returns 0 on every path.
    ''' </summary>
    Private Function Read_SNMP_Server() As Integer
        With ProjektBearbeitung

            Dim jumble As Random = New Random(System.DateTime.Now.Second)


            Dim SNMP_Server As System.Collections.Hashtable = .GET_SNMP_Entry_All
            If SNMP_Server Is Nothing Then
                .logger.Debug("Register möglicherweise nicht vorhanden")
                Return 0
            End If

            ' The entry is found under the Name of ProcessList("SNMP_Server").
            Dim st As ObjektStruktur = CType(SNMP_Server.Item(ProcessList("SNMP_Server").Name), ObjektStruktur)
            Dim index As Integer
            Me.pr_Snmp_Port = CInt(st.Objects.Item(2).Datatypes.I32_Value)
            Me.pr_Snmp_version = CInt(st.Objects.Item(3).Datatypes.I32_Value)
            Me.pr_Snmp_Name = CStr(st.Objects.Item(4).Datatypes.Str_Value)
            Me.pr_Snmp_Description = CStr(st.Objects.Item(5).Datatypes.Str_Value)
            Me.pr_Snmp_Contact = CStr(st.Objects.Item(6).Datatypes.Str_Value)
            Me.pr_Snmp_Location = CStr(st.Objects.Item(7).Datatypes.Str_Value)
            Me.pr_Snmp_ObjectID = "1.3.6.1.4.1.21084.1.5."
            Me.pr_Snmp_Port_IPV6 = CInt(st.Objects.Item(9).Datatypes.I32_Value)
            Me.pr_Snmp_version_IPV6 = CInt(st.Objects.Item(10).Datatypes.I32_Value)
            Me.pr_Snmp_Name_IPV6 = CStr(st.Objects.Item(11).Datatypes.Str_Value)
            Me.pr_Snmp_Description_IPV6 = CStr(st.Objects.Item(12).Datatypes.Str_Value)
            Me.pr_Snmp_Contact_IPV6 = CStr(st.Objects.Item(13).Datatypes.Str_Value)
            Me.pr_Snmp_Location_IPV6 = CStr(st.Objects.Item(14).Datatypes.Str_Value)
            Me.pr_Snmp_ObjectID_IPV6 = "1.3.6.1.4.1.21084.1.5."
        End With 'ProjektBearbeitung
    End Function

    Private Function Read_SNMP_Users() As Integer
        With ProjektBearbeitung

        End With 'ProjektBearbeitung
    End Function

    Private Function Read_SNMP_VARS() As Integer
        With ProjektBearbeitung

        End With 'ProjektBearbeitung
    End Function

    ''' <summary>
    ''' Keyed by OID, which is the form requestReceived looks up; a duplicate OID makes
    ''' Hashtable.Add throw.
    ''' </summary>
    Private Function Add_SNMP_Var(ByVal StrSNMP_Var As snmp_variable)
        With ProjektBearbeitung
            Dim index As Integer = .SNMP_Server.snmp_var_list.Count + 1
            Me.snmp_var_list.Add(StrSNMP_Var.OID, StrSNMP_Var)
        End With
    End Function

    ''' <summary>
    ''' Keyed by user Name; a duplicate name makes Hashtable.Add throw.
    ''' </summary>
    Private Function Add_SNMP_User(ByVal StrSNMP_User As snmp_User)
        With ProjektBearbeitung
            Me.snmp_User_list.Add(StrSNMP_User.Name, StrSNMP_User)
        End With
    End Function
    ''' <summary>
    ''' Attached through Handles to whichever Manager is assigned to manager1; it does nothing with
    ''' the event.
    ''' </summary>
    Private Sub manager1_UserState(ByVal sender As Object, ByVal e As Dart.Common.UserStateEventArgs) Handles manager1.UserState

    End Sub



#End Region
End Class
