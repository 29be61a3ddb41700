' Runs an SNMP agent on IPv4, and optionally IPv6, that serves values read from the pv addresses
' listed in SNMP_VARS.CSV, and also acts as an SNMP manager that sends Get and Set requests to
' remote agents and writes their answers into VDF. The constructor starts a worker thread that
' loads four CSV files from m_ProjectFolder, registers users and variables with the Dart agents,
' and starts them with requestReceived as the callback. That thread then refreshes every served
' value about every three seconds until BeendenFlag is set. Incoming requests are filtered by
' version mask and address whitelist in requestReceived, and accepted Set requests are marshaled
' to the Message event and written back through updateVariable. On the manager side, snmp_Get and
' snmp_Set record an address:OID key in snmp_VDF_list, sendRequest runs the exchange on a manager
' slave, and manager1_Message looks the key up again so Datenzuordnen can convert the answer.
Imports Dart.Snmp.SimpleType
Imports System.Collections.Generic
Imports Dart.Snmp
Imports System.Threading
Imports System.IO
Imports Dart.Common

''' <summary>
''' Every member is an instance member, so each c_SNMP_Server runs its own thread and agents, and
''' two instances would both try to bind pr_Snmp_Port.
''' </summary>
Public Class c_SNMP_Server
    Implements IDisposable

    ''' <summary>
    ''' Worker thread running SNMP_Start; apart from BeendenFlag, the StopServer abort is what ends
    ''' its loop.
    ''' </summary>
    Dim SNMP_Server_Th As Thread
    ''' <summary>
    ''' IPv4 agent, created on the worker thread inside SNMP_Start, so it is still Nothing right
    ''' after New; trap sending, updateVariable and add_Users all depend on startup having reached
    ''' that point.
    ''' </summary>
    WithEvents agent1 As Dart.Snmp.Agent
    ''' <summary>
    ''' IPv6 agent, only created when row 2 of SNMP_CFG.CSV gives a port of 0 or more, so every use
    ''' is guarded by an Is Nothing check; its Message event goes to the same handler as agent1.
    ''' </summary>
    WithEvents agent6 As Dart.Snmp.Agent
    ''' <summary>
    ''' Manager for outbound Get and Set; it is created with the instance, so snmp_Get and snmp_Set
    ''' do not depend on the agents having started.
    ''' </summary>
    Public WithEvents manager1 As New Dart.Snmp.Manager
    ''' <summary>
    ''' Served variables from SNMP_VARS.CSV, keyed by the trimmed OID text; read by the poll loop,
    ''' by requestReceived to refuse writes to read-only OIDs, and by updateVariable.
    ''' </summary>
    Dim snmp_var_list As New Hashtable
    ''' <summary>
    ''' Users from SNMP_USERS.CSV keyed by name; consumed once by add_Users at startup.
    ''' </summary>
    Dim snmp_User_list As New Hashtable
    ''' <summary>
    ''' Allowed source addresses keyed by the text IPAddress.ToString produces; an empty table lets
    ''' every client through.
    ''' </summary>
    Dim snmp_White_list As New Hashtable

    ''' <summary>
    ''' IPv4 settings; row 1 of SNMP_CFG.CSV overrides these defaults, and a port of 0 falls back to
    ''' 161.
    ''' </summary>
    Dim pr_Snmp_Port As Integer = 161
    ''' <summary>
    ''' Bit mask of accepted SNMP versions, checked in requestReceived for requests on both agents:
    ''' 1 allows v1, 2 allows v2c, 4 allows v3. The default 4 admits only v3; 7 admits all three.
    ''' </summary>
    Dim pr_Snmp_version As Integer = 4
    Dim pr_Snmp_Name As String = "CALLARO"
    Dim pr_Snmp_Description As String = "CALLARO VGATE SNMP SERVER IPV4"
    Dim pr_Snmp_Contact As String = "Example Automation Ltd, Sample Street 1, 12345 Sampletown, Germany"
    Dim pr_Snmp_Location As String = "NOT DEFINED"
    Dim pr_Snmp_ObjectID As String = "1.1"

    ''' <summary>
    ''' IPv6 settings from row 2 of SNMP_CFG.CSV; the -1 port default means no IPv6 agent is
    ''' created.
    ''' </summary>
    Dim pr_Snmp_Port_IPV6 As Integer = -1
    Dim pr_Snmp_version_IPV6 As Integer = 4
    Dim pr_Snmp_Name_IPV6 As String = "CALLARO"
    Dim pr_Snmp_Description_IPV6 As String = "CALLARO VGATE SNMP SERVER IPV6"
    Dim pr_Snmp_Contact_IPV6 As String = "Example Automation Ltd, Sample Street 1, 12345 Sampletown, Germany"
    Dim pr_Snmp_Location_IPV6 As String = "NOT DEFINED"
    Dim pr_Snmp_ObjectID_IPV6 As String = "1.1"

    ''' <summary>
    ''' Maps address:OID keys written by snmp_Get and snmp_Set to the PV_Struct that should receive
    ''' the answer; manager1_Message rebuilds the same key from the marshaled state.
    ''' </summary>
    Dim snmp_VDF_list As New Hashtable

    Public Sub Dispose() Implements IDisposable.Dispose
        Try
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Starts the worker immediately, so the constructor returns before any configuration is read
    ''' or any agent exists.
    ''' </summary>
    Public Sub New()
        SNMP_Server_Th = New Thread(AddressOf SNMP_Start)
        SNMP_Server_Th.Start()
    End Sub
    ''' <summary>
    ''' Order matters: Read_SNMP_Server must run before the agents are created, because the IPv6
    ''' port decides whether agent6 exists. Users and variables must be loaded before add_Users and
    ''' add_variables register them, and before Start opens the sockets. After startup, the same
    ''' thread becomes the refresh loop.
    ''' </summary>
    Public Sub SNMP_Start()
        Try

            Read_SNMP_Server()
            agent1 = New Dart.Snmp.Agent
            If pr_Snmp_Port_IPV6 > -1 Then
                agent6 = New Dart.Snmp.Agent
            End If
            Read_SNMP_WhiteList()
            ' r1 and r2 only feed the startup log message.
            Dim r1 As Integer = Read_SNMP_Users()
            Dim r2 As Integer = Read_SNMP_VARS()
            ' A rejected endpoint only shows a message box; startup still goes on to add users and
            ' variables and to call Start.
            Try
                agent1.LocalEndPoint = New System.Net.IPEndPoint(System.Net.IPAddress.Any, pr_Snmp_Port)
            Catch ex As Exception
                MsgBox("Error snmp IPV4 start with port " & pr_Snmp_Port.ToString)
            End Try

            Try
                If Not agent6 Is Nothing Then agent6.LocalEndPoint = New System.Net.IPEndPoint(System.Net.IPAddress.IPv6Any, pr_Snmp_Port_IPV6)
            Catch ex As Exception
                MsgBox("Error snmp IPV6 start with port " & pr_Snmp_Port_IPV6.ToString)
            End Try

            add_Users()
            add_variables()


            ' Both agents use requestReceived as callback with Nothing as state, because the
            ' callback takes everything it needs from the agent and request it is given.
            Try
                agent1.Start(AddressOf requestReceived, Nothing)
                If DebugMode Then DebugMeldung("SNMP Server IPV4 started " & r1.ToString & " users, " & r2.ToString & " vars", 2)
            Catch ex As Exception
                DebugMeldung("ERR SNMP Server IPV4 start: " & ex.ToString, 1)
            End Try

            Try
                If Not agent6 Is Nothing Then
                    agent6.Start(AddressOf requestReceived, Nothing)
                    If DebugMode Then DebugMeldung("SNMP Server IPV6 started ", 2)
                End If
            Catch ex As Exception
                DebugMeldung("ERR SNMP Server IPV6 start: " & ex.ToString, 1)
            End Try

            ' TTimer holds the last seen second and cnt counts changes of it, so values are pushed
            ' on every third change. Example: seconds 10, 11, 12, 13 give cnt 1, 2, 3, and the
            ' refresh runs at 13 before cnt is reset. A wrap from 59 to 0 counts as one change
            ' like any other.
            Dim TTimer As Integer = Second(Now)
            Dim cnt As Integer = 0
            ' Raised from inside the worker after startup, so configuration loading itself ran at
            ' normal priority.
            SNMP_Server_Th.Priority = ThreadPriority.AboveNormal
            ' Runs until the global BeendenFlag becomes True; nothing in this class sets it.
            Do Until BeendenFlag

                If TTimer <> Second(Now) Then
                    cnt += 1
                    TTimer = Second(Now)
                    If cnt >= 3 Then
                        Dim val = snmp_var_list.Values
                        If Not val Is Nothing Then
                            For Each SNMP_Var As snmp_variable In val
                                Dim newVal As String = ""
                                Try
                                    ' Typ 6 (STRING in the CSV) is served as OctetString and every
                                    ' other Typ as Integer. The agent value is compared as text
                                    ' with the freshly read value and replaced only when they
                                    ' differ.
                                    If SNMP_Var.Typ = 6 Then
                                        newVal = LeseASCII(SNMP_Var.pv, , True)
                                        If agent1.Variables.ContainsKey(SNMP_Var.OID) Then
                                            If agent1.Variables(SNMP_Var.OID).Value.ToString <> newVal Then agent1.Variables(SNMP_Var.OID).Value = New OctetString(newVal)
                                        End If
                                        If Not agent6 Is Nothing Then
                                            If agent6.Variables.ContainsKey(SNMP_Var.OID) Then
                                                If agent6.Variables(SNMP_Var.OID).Value.ToString <> newVal Then agent6.Variables(SNMP_Var.OID).Value = New OctetString(newVal)
                                            End If
                                        End If
                                    Else
                                        Dim nv As Integer
                                        ' BitAnzahl picks the reader, LesePV16 below 16 and LesePV
                                        ' otherwise; add_variables and updateVariable use the same
                                        ' rule, so all three read a pv the same way.
                                        If SNMP_Var.pv.BitAnzahl < 16 Then
                                            nv = LesePV16(SNMP_Var.pv)
                                        Else
                                            nv = LesePV(SNMP_Var.pv)
                                        End If
                                        newVal = nv.ToString
                                        If agent1.Variables.ContainsKey(SNMP_Var.OID) Then
                                            If agent1.Variables(SNMP_Var.OID).Value.ToString <> newVal Then agent1.Variables(SNMP_Var.OID).Value = New Dart.Snmp.SimpleType.Integer(nv)
                                        End If
                                        If Not agent6 Is Nothing Then
                                            If agent6.Variables.ContainsKey(SNMP_Var.OID) Then
                                                If agent6.Variables(SNMP_Var.OID).Value.ToString <> newVal Then agent6.Variables(SNMP_Var.OID).Value = New Dart.Snmp.SimpleType.Integer(nv)
                                            End If
                                        End If
                                    End If

                                Catch EX As Exception
                                    ' A failure on one variable is logged and the loop moves on,
                                    ' so one bad pv does not stop the refresh of the others.
                                    If DebugMode Then DebugMeldung("ERR updating snmp var:" & SNMP_Var.Name & " : " & EX.ToString, 1)
                                End Try
                            Next
                        End If
                        cnt = 0
                    End If

                Else
                    ' Sleeps only while the second is unchanged, which keeps the loop from
                    ' spinning; a refresh pass itself does not sleep.
                    Thread.Sleep(10)
                End If
            Loop

        Catch ex As Exception
            DebugMeldung("ERR SNMP Server : " & ex.ToString, 2)

        End Try
    End Sub
    ''' <summary>
    ''' Closes agent1, aborts the worker, then closes agent6; an exception at any step skips the
    ''' remaining ones, but Finally still logs the stop.
    ''' </summary>
    Public Sub StopServer()
        Try
            agent1.Close()
            SNMP_Server_Th.Abort()
            If Not agent6 Is Nothing Then
                agent6.Close()
            End If

        Catch ex As Exception
        Finally
            DebugMeldung("SNMP Server stopped ", 2)
        End Try
    End Sub

    ''' <summary>
    ''' Called by either agent for each incoming request, in three stages. First, a wrong version or
    ''' source address gets an AuthorizationError. Second, a Set touching a read-only configured OID
    ''' gets NotWritable. Otherwise the default response is sent, and a successful Set is handed to
    ''' the Message event so the pv gets written.
    ''' </summary>
    Private Sub requestReceived(ByVal agent As Dart.Snmp.Agent, ByVal request As Dart.Snmp.RequestMessage, ByVal state As Object)
        ' process the request!!!

        Dim v1 As Integer = pr_Snmp_version And 1
        Dim v2 As Integer = pr_Snmp_version And 2
        Dim v3 As Integer = pr_Snmp_version And 4
        Dim badversion As Boolean = False
        ' request.Version carries the SNMP wire values 0 for v1, 1 for v2c and 3 for v3. Example:
        ' with mask 4, a v2c request gives v2 = 0, so badversion is set. A version value matching
        ' none of these lines is not rejected here.
        If request.Version = 0 And v1 = 0 Then badversion = True
        If request.Version = 1 And v2 = 0 Then badversion = True
        If request.Version = 3 And v3 = 0 Then badversion = True
        DebugMeldung("kam was..." & request.Origin.Address.ToString, 0)
        ' The whitelist match is exact on the address text, so a client must be listed in the same
        ' textual form ToString produces.
        If snmp_White_list.Count > 0 Then
            If Not snmp_White_list.ContainsKey(request.Origin.Address.ToString) Then badversion = True
        End If

        If badversion Then
            ' The error reply starts from the default response; ErrorIndex 1 points at the first
            ' varbind, whose value is overwritten with Integer 0. The Try covers a request that
            ' has no varbinds.
            Dim br = agent.CreateDefaultResponse(request)
            br.ErrorIndex = 1
            Try
                Dim bi As New Dart.Snmp.SimpleType.Integer(0)
                br.Variables.Item(0).Value = bi
            Catch ex As Exception
            End Try
            br.ErrorStatus = Dart.Snmp.ErrorStatus.AuthorizationError
            agent.Send(br, request.Origin)
            Return
        End If

        ' The write check runs before any response is built: the first varbind whose OID is
        ' configured with RW = 0 ends the scan with a NotWritable reply. OIDs not in
        ' snmp_var_list, such as the system variables, are not checked here.
        If TypeOf request Is Dart.Snmp.SetMessage Then
            If snmp_var_list.Count > 0 Then
                Dim ro As Boolean = False
                For Each var As Variable In request.Variables
                    If snmp_var_list.ContainsKey(var.Id) Then
                        Dim SNMP_Var As snmp_variable = snmp_var_list(var.Id)
                        If SNMP_Var.RW = 0 Then
                            Dim br = agent.CreateDefaultResponse(request)
                            br.ErrorIndex = 1
                            Try
                            Catch ex As Exception
                            End Try
                            br.ErrorStatus = Dart.Snmp.ErrorStatus.NotWritable
                            agent.Send(br, request.Origin)
                            ro = True
                            Exit For
                        End If
                    End If
                Next
                ' ro ends the handler so no second reply is sent for the same request.
                If ro Then Exit Sub
            End If
        End If

        Dim resp = agent.CreateDefaultResponse(request)
        agent.Send(resp, request.Origin)
        ' Only GetMessage requests are counted; the global counter wraps once it passes 32000,
        ' e.g. 32000 becomes 32001 and the next request resets it to 0.
        If TypeOf request Is Dart.Snmp.GetMessage Then
            SNMP_Server_Aufträge_Read += 1
            If SNMP_Server_Aufträge_Read > 32000 Then SNMP_Server_Aufträge_Read = 0
        End If


        ' The pv write happens after the reply is sent and only when that reply carries NoError.
        ' Marshal raises the agent's Message event with this request, and agent1_Message turns it
        ' into updateVariable calls.
        If TypeOf request Is Dart.Snmp.SetMessage Then
            If resp.ErrorStatus <> ErrorStatus.NoError Then Exit Sub
            agent.Marshal(New Dart.Snmp.RequestMessage() {request}, Nothing)

        End If


    End Sub

    ''' <summary>
    ''' Handles Message from both agents. Only the first message of the batch is inspected, which
    ''' matches the single request requestReceived marshals. Every varbind of a Set goes to
    ''' updateVariable, whose result is ignored here.
    ''' </summary>
    Private Sub agent1_Message(ByVal sender As Object, ByVal e As Dart.Snmp.MessageEventArgs) Handles agent1.Message, agent6.Message

        If TypeOf e.Messages(0) Is Dart.Snmp.SetMessage Then
            Dim req As Dart.Snmp.SetMessage = TryCast(e.Messages(0), Dart.Snmp.SetMessage)
            For Each variable As Variable In req.Variables
                updateVariable(variable)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Writes one incoming Set varbind to its pv. Returns False for read-only entries or on an
    ''' exception, and True otherwise, including when the OID is not configured. The pv is written
    ''' only when its current value, read as in the poll loop, differs as text from the incoming
    ''' value. The Variable is then also stored in agent1.Variables.
    ''' </summary>
    Private Function updateVariable(ByVal variable As Variable) As Boolean
        Try
            If DebugMode Then DebugMeldung("SNMP Set ", 2)
            Dim SNMP_Var As snmp_variable
            If snmp_var_list.Count > 0 Then
                If snmp_var_list.ContainsKey(variable.Id) Then
                    SNMP_Var = snmp_var_list(variable.Id)
                    If SNMP_Var.RW = 0 Then Return False
                    Select Case SNMP_Var.Typ
                        Case 6
                            Dim newVal As String = LeseASCII(SNMP_Var.pv, , True)
                            If newVal <> variable.Value.ToString Then
                                newVal = variable.Value.ToString
                                agent1.Variables(variable.Id) = variable
                                SchreibeASCII(newVal, SNMP_Var.pv)
                                SNMP_Server_Aufträge_Write += 1
                                If SNMP_Server_Aufträge_Write > 32000 Then SNMP_Server_Aufträge_Write = 0
                            End If
                        Case Else
                            Dim nv As Integer
                            If SNMP_Var.pv.BitAnzahl < 16 Then
                                nv = LesePV16(SNMP_Var.pv)
                            Else
                                nv = LesePV(SNMP_Var.pv)
                            End If
                            Dim newVal As String = nv.ToString
                            If newVal <> variable.Value.ToString Then
                                newVal = variable.Value.ToString
                                agent1.Variables(variable.Id) = variable
                                ' Numeric values reach SchreibePV as the text form of the incoming
                                ' value, whatever its SNMP type.
                                SchreibePV(variable.Value.ToString, SNMP_Var.pv)
                                SNMP_Server_Aufträge_Write += 1
                                If SNMP_Server_Aufträge_Write > 32000 Then SNMP_Server_Aufträge_Write = 0
                            End If
                    End Select
                End If
            End If
        Catch ex As Exception
            ' A failed write shows a message box on the thread raising the Message event and
            ' reports False.
            MessageBox.Show(ex.Message)
            Return False
        End Try
        Return True
    End Function
    ''' <summary>
    ''' Handles only agent1's Error event.
    ''' </summary>
    Private Sub agent1_Error(ByVal sender As Object, ByVal e As Dart.Common.ComponentErrorEventArgs) Handles agent1.Error
        DebugMeldung(e.GetException.Message, 0)
    End Sub
    ''' <summary>
    ''' Sends a trap built from id, SubID and OID, with Nachricht as an optional single varbind.
    ''' Returns the text of the Send result, an empty string if no send succeeded, Nothing for a
    ''' missing or too short destination, and "0" after an unhandled exception. It is declared
    ''' without a return type, so the result is an Object.
    ''' </summary>
    Function agent_SendTrap(ByVal DestinationIP As String, ByVal Destinationport As String, ByVal id As Integer, ByVal SubID As Integer, ByVal OID As String, ByVal Nachricht As String)
        ' This Static local lives across calls of this instance, so the extra localhost copy of an
        ' IPv6 trap is sent only for the first IPv6 trap.
        Static bdebugipv4 As Boolean
        Dim ipv6 As Boolean = False
        Try
            If DestinationIP Is Nothing OrElse DestinationIP.Length < 2 Then
                Return Nothing
            End If
            Try
                ' Any colon marks the destination as IPv6, so the port must come in
                ' Destinationport and not as host:port in DestinationIP.
                If InStr(1, DestinationIP, ":") > 0 Then ipv6 = True
            Catch ex As Exception
                If DebugMode Then DebugMeldung("exception parsing destinatonIP :" & ex.ToString, 0)

            End Try

            ' id is clamped to 0..6, the generic trap range: -3 becomes 0 and 9 becomes 6.
            If id < 0 Then id = 0
            If id > 6 Then id = 6
            Dim trapmsg As Dart.Snmp.TrapMessage
            Try
                trapmsg = New TrapMessage(id, SubID, OID)
            Catch ex As Exception
                If DebugMode Then DebugMeldung("exception generate trap response message :" & ex.ToString, 0)

            End Try

            'hier variable hinzufügen id;subID;oid;value

            Try
                If Not Nachricht Is Nothing AndAlso Nachricht.Trim.Length > 0 Then
                    Dim varc As New Dart.Snmp.VariableCollection
                    ' A leading = asks for an Integer varbind from the remaining text, e.g. "=42"
                    ' sends Integer 42; any other text is sent as an OctetString. Both use OID as
                    ' the varbind id. Non-numeric text after = throws into the surrounding Catch,
                    ' and the trap then goes out without varbinds.
                    If Microsoft.VisualBasic.Left(Nachricht, 1) = "=" Then
                        Nachricht = Microsoft.VisualBasic.Right(Nachricht, Nachricht.Length - 1)
                        Dim intval As New Dart.Snmp.SimpleType.Integer(Nachricht)

                        Dim var As New Dart.Snmp.Variable(OID, intval)
                        varc.Add(var)
                    Else
                        Dim octval As New Dart.Snmp.SimpleType.OctetString(Nachricht)
                        Dim var As New Dart.Snmp.Variable(OID, octval)
                        varc.Add(var)
                    End If
                    Try
                        If Not varc Is Nothing AndAlso varc.Count > 0 Then
                            trapmsg.Variables = varc
                        Else
                            If DebugMode Then DebugMeldung("keine variablen in der nachricht !", 0)
                        End If
                    Catch ex As Exception
                        If DebugMode Then DebugMeldung("kann der nachricht keine variable zuordnen  :" & ex.ToString, 1)

                    End Try
                Else
                    If DebugMode Then DebugMeldung(" nachricht ist leer", 0)
                End If
            Catch ex As Exception
                If DebugMode Then DebugMeldung("exception nachricht inhalt :" & ex.ToString, 1)
            End Try
            Try
                trapmsg.AgentAddress = agent1.LocalEndPoint.Address.ToString
            Catch ex As Exception
                If DebugMode Then DebugMeldung("exception generate endpoint SNMP_sendtrap:" & ex.ToString, 1)

            End Try

            ' The port defaults to 162. A non-empty Destinationport is converted to Integer
            ' implicitly, so text like "abc" throws to the outer Catch and the function returns
            ' "0".
            Dim destport As Integer = 162
            If Not Destinationport Is Nothing AndAlso Destinationport.Length > 0 Then destport = Destinationport
            Dim SNDRV As String = ""
            Dim SendOK As Boolean = False
            If Not ipv6 Then

                If DebugMode Then DebugMeldung("sending ipv4 trap to " & DestinationIP & "#" & destport.ToString, 1)
                Try
                    SNDRV = agent1.Send(trapmsg, DestinationIP, destport).ToString
                    SendOK = True
                Catch ex As Exception
                    If DebugMode Then DebugMeldung("ERRR sending ipv4 trap to " & DestinationIP & "#" & destport.ToString & " " & ex.ToString, 1)
                End Try

            Else
                If Not bdebugipv4 Then
                    bdebugipv4 = True
                    If DebugMode Then DebugMeldung("sending ipv4 trap to 127.0.0.1#" & destport.ToString, 1)
                    If Not agent1 Is Nothing Then
                        Try
                            agent1.Send(trapmsg, "127.0.0.1", destport)
                        Catch ex As Exception
                            If DebugMode Then DebugMeldung("exception sending localhost " & ex.ToString, 1)

                        End Try
                    Else
                        If DebugMode Then DebugMeldung("agent 1 is nothing ", 1)

                    End If
                End If

                If DebugMode Then DebugMeldung("sending ipv6 trap to " & DestinationIP & "#" & destport.ToString, 1)

                If Not agent6 Is Nothing Then
                    Try
                        SNDRV = agent6.Send(trapmsg, DestinationIP, destport).ToString
                        SendOK = True
                    Catch ex As Exception
                        If DebugMode Then DebugMeldung("exception sending to :" & DestinationIP & " ERR=" & ex.ToString, 1)
                    End Try

                Else

                    If DebugMode Then DebugMeldung("agent 6 is nothing ", 1)


                End If
            End If

            If DebugMode Then If SendOK Then DebugMeldung(ipv6.ToString & " SNMP TRAP Send to " & DestinationIP & "#" & Destinationport & " = " & SNDRV, 1)


            agent_SendTrap = SNDRV
        Catch ex As Exception
            If DebugMode Then DebugMeldung(ipv6.ToString & " SNMP Error TRAP Send " & ex.ToString, 1)
            agent_SendTrap = "0"
        End Try
    End Function

    ''' <summary>
    ''' Sends a notification with OID and Content through agent1 under the fixed message Id 4711;
    ''' errors are only logged.
    ''' </summary>
    Public Sub agent_SendNotification(ByVal DestinationIP As String, ByVal Destinationport As Integer, ByVal ID As String, ByVal OID As String, ByVal Content As String)
        Try
            Dim trapmsg As New Dart.Snmp.NotificationMessage(OID, Content)
            trapmsg.Id = 4711
            agent1.Send(trapmsg, DestinationIP, Destinationport)
        Catch ex As Exception
            DebugMeldung("ERR SNMP Notification Send to " & DestinationIP & "#" & Destinationport.ToString & " " & ex.ToString, 1)
        End Try
    End Sub


    ''' <summary>
    ''' Sends an inform with community INFO and Id 4711 through agent1; any error is swallowed
    ''' without logging.
    ''' </summary>
    Public Sub agent_SendInformation(ByVal DestinationIP As String, ByVal Destinationport As Integer, ByVal ID As String, ByVal OID As String, ByVal Content As String)
        Try
            Dim trapmsg As New Dart.Snmp.InformMessage
            trapmsg.Community = "INFO"
            trapmsg.Id = 4711
            agent1.Send(trapmsg, DestinationIP, Destinationport)
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Records where a manager answer must go, keyed as the remote address plus a colon plus the
    ''' cleaned OID, e.g. hostA:1161:1.3.6.1.2.1.1.5.0. A key already present is kept and False
    ''' returned, so the first PV_Struct registered for an address and OID receives every later
    ''' answer for it.
    ''' </summary>
    Private Function Add_VDF_list(ByVal SNMP_PV_Struct As PV_Struct, ByVal adress As String)
        Try
            Dim Key As String = adress & ":" & SNMP_PV_Struct.GlobalName
            If snmp_VDF_list.Count > 0 Then
                If snmp_VDF_list.ContainsKey(Key) Then
                    Return False
                End If
            End If
            snmp_VDF_list.Add(Key, SNMP_PV_Struct)
            Return True
        Catch ex As Exception
        End Try

    End Function
    ''' <summary>
    ''' A missing key or any error yields a PV_Struct whose GR and PV are -1, which manager1_Message
    ''' treats as an unknown OID.
    ''' </summary>
    Private Function Get_VDF_ListEntry(ByVal OID As String) As PV_Struct
        Dim noResult As PV_Struct
        Dim tmp As PV_Struct
        noResult.GR = -1
        noResult.PV = -1
        Try
            If snmp_VDF_list.Count > 0 Then
                If snmp_VDF_list.ContainsKey(OID) Then
                    tmp = snmp_VDF_list(OID)
                    Return tmp
                Else
                    Return noResult
                End If
            Else
                Return noResult
            End If
        Catch ex As Exception
            Return noResult
        End Try
    End Function
    ''' <summary>
    ''' Describes a remote agent. Adresse is host or host:port, with 161 used when no port is given
    ''' (see sendRequest). A non-empty Username switches to v3 with the method and password fields;
    ''' otherwise Version 2 means v2c, 3 means v3 and anything else v1.
    ''' </summary>
    Structure GETSET_Security_struct
        Public NR As Integer
        Public Name As String
        Public Username As String
        Public AuthMethode As String
        Public AuthPW As String
        Public PrivMethode As String
        Public PrivPW As String
        Public Adresse As String
        Public Version As Integer
        Public Description As String
    End Structure

    ''' <summary>
    ''' Builds a SetMessage for PV's OID with sValue converted to an SNMP type, and sends it
    ''' asynchronously through manager1. A missing address or OID returns silently. There is no Try
    ''' here, so a conversion error in sValue, or a Nothing Username, propagates to the caller.
    ''' </summary>
    Sub snmp_Set(ByVal SNMP_struct As GETSET_Security_struct, ByVal PV As PV_Struct, ByVal sValue As String, Optional Community As String = "Public")
        If SNMP_struct.Adresse Is Nothing OrElse SNMP_struct.Adresse.Length < 1 Then Return
        If PV.GlobalName Is Nothing OrElse PV.GlobalName.Length < 1 Then Return
        ' Both the VDF key and the varbind use the cleaned OID, so answers quoting the numeric OID
        ' find the entry.
        PV.GlobalName = GetCleanOID(PV.GlobalName)
        Add_VDF_list(PV, SNMP_struct.Adresse)
        Dim msg As New Dart.Snmp.SetMessage
        Dim sec As New Dart.Snmp.Security
        Dim var As Dart.Snmp.Variable
        ' Any username forces v3, whatever Version was configured; unknown method names fall back
        ' to None instead of failing.
        If SNMP_struct.Username.Length > 0 Then
            SNMP_struct.Version = 3
            sec.Username = SNMP_struct.Username
            sec.AuthenticationPassword = SNMP_struct.AuthPW
            Select Case SNMP_struct.AuthMethode.ToUpper
                Case "SHA"
                    sec.AuthenticationProtocol = Dart.Snmp.AuthenticationProtocol.Sha
                Case "MD5"
                    sec.AuthenticationProtocol = Dart.Snmp.AuthenticationProtocol.Md5
                Case Else
                    sec.AuthenticationProtocol = Dart.Snmp.AuthenticationProtocol.None
            End Select
            sec.PrivacyPassword = SNMP_struct.PrivPW
            Select Case SNMP_struct.PrivMethode.ToUpper
                Case "DES"
                    sec.PrivacyProtocol = Dart.Snmp.PrivacyProtocol.Des
                Case "AES128"
                    sec.PrivacyProtocol = Dart.Snmp.PrivacyProtocol.Aes128
                Case "AES192"
                    sec.PrivacyProtocol = Dart.Snmp.PrivacyProtocol.Aes192
                Case "AES256"
                    sec.PrivacyProtocol = Dart.Snmp.PrivacyProtocol.Aes256
                Case "TRIPLEDES"
                    sec.PrivacyProtocol = Dart.Snmp.PrivacyProtocol.TripleDes
                Case Else
                    sec.PrivacyProtocol = Dart.Snmp.PrivacyProtocol.None
            End Select
        End If
        Select Case SNMP_struct.Version
            Case 2
                msg.Version = Dart.Snmp.SnmpVersion.V2
            Case 3
                msg.Version = Dart.Snmp.SnmpVersion.V3
            Case Else
                msg.Version = Dart.Snmp.SnmpVersion.V1
        End Select
        msg.Community = Community

        ' DatenBereich picks the SNMP type: 1 Counter, 2 Counter64, 3 Gauge, 4 TimeTicks, 5
        ' UInteger. When VariablenTyp is 6, 7 gives Integer and anything else OctetString; for
        ' other VariablenTyp values, 6 gives OctetString and anything else Integer. Example:
        ' VariablenTyp 3 with DatenBereich 0 sends Integer(sValue).
        Select Case PV.VariablenTyp
            Case 6
                Select Case PV.DatenBereich
                    Case 1
                        Dim mytype As New Dart.Snmp.SimpleType.Counter(sValue)
                        var = New Dart.Snmp.Variable(PV.GlobalName, mytype)
                    Case 2
                        Dim mytype As New Dart.Snmp.SimpleType.Counter64(sValue)
                        var = New Dart.Snmp.Variable(PV.GlobalName, mytype)
                    Case 3
                        Dim mytype As New Dart.Snmp.SimpleType.Gauge(sValue)
                        var = New Dart.Snmp.Variable(PV.GlobalName, mytype)
                    Case 4
                        Dim mytype As New Dart.Snmp.SimpleType.TimeTicks(sValue)
                        var = New Dart.Snmp.Variable(PV.GlobalName, mytype)
                    Case 5
                        Dim mytype As New Dart.Snmp.SimpleType.UInteger(sValue)
                        var = New Dart.Snmp.Variable(PV.GlobalName, mytype)
                    Case 7
                        Dim mytype As New Dart.Snmp.SimpleType.Integer(sValue)
                        var = New Dart.Snmp.Variable(PV.GlobalName, mytype)
                    Case Else
                        Dim mytype As New Dart.Snmp.SimpleType.OctetString(sValue)
                        var = New Dart.Snmp.Variable(PV.GlobalName, mytype)
                End Select
                msg.Variables.Add(var)
            Case Else
                Select Case PV.DatenBereich
                    Case 1
                        Dim mytype As New Dart.Snmp.SimpleType.Counter(sValue)
                        var = New Dart.Snmp.Variable(PV.GlobalName, mytype)
                    Case 2
                        Dim mytype As New Dart.Snmp.SimpleType.Counter64(sValue)
                        var = New Dart.Snmp.Variable(PV.GlobalName, mytype)
                    Case 3
                        Dim mytype As New Dart.Snmp.SimpleType.Gauge(sValue)
                        var = New Dart.Snmp.Variable(PV.GlobalName, mytype)
                    Case 4
                        Dim mytype As New Dart.Snmp.SimpleType.TimeTicks(sValue)
                        var = New Dart.Snmp.Variable(PV.GlobalName, mytype)
                    Case 5
                        Dim mytype As New Dart.Snmp.SimpleType.UInteger(sValue)
                        var = New Dart.Snmp.Variable(PV.GlobalName, mytype)
                    Case 6
                        Dim mytype As New Dart.Snmp.SimpleType.OctetString(sValue)
                        var = New Dart.Snmp.Variable(PV.GlobalName, mytype)
                    Case Else
                        Dim mytype As New Dart.Snmp.SimpleType.Integer(sValue)
                        var = New Dart.Snmp.Variable(PV.GlobalName, mytype)
                End Select
                msg.Variables.Add(var)
        End Select

        ' Security is attached only for v3; v1 and v2c rely on Community alone.
        If msg.Version = Dart.Snmp.SnmpVersion.V3 Then
            msg.Security = sec
        Else
        End If
        ' Request bundles target and message as the state object that manager1.Start hands to
        ' sendRequest.
        Dim request As Request
        request.Agent = SNMP_struct.Adresse
        request.Message = msg
        manager1.Start(AddressOf sendRequest, request)

    End Sub

    ''' <summary>
    ''' Anything from the first // on counts as a trailing remark and is cut, with the rest trimmed;
    ''' without // no trimming happens. Common system-group names then map case-insensitively to
    ''' numeric OIDs. Example: "sysName // device" becomes 1.3.6.1.2.1.1.5.0. The scalar names get
    ''' the .0 instance suffix, but sysORLastChange and sysORTable do not. Unknown names and numeric
    ''' OIDs come back unchanged.
    ''' </summary>
    Private Function GetCleanOID(ByVal IN_OID As String) As String
        If InStr(1, IN_OID, "//") > 0 Then
            IN_OID = Microsoft.VisualBasic.Left(IN_OID, InStr(1, IN_OID, "//") - 1).Trim
        End If
        Select Case IN_OID.ToLower
            Case "sysdescr", "sysdescription"
                IN_OID = "1.3.6.1.2.1.1.1.0"
            Case "sysobjectid"
                IN_OID = "1.3.6.1.2.1.1.2.0"
            Case "sysuptime"
                IN_OID = "1.3.6.1.2.1.1.3.0"
            Case "syscontact"
                IN_OID = "1.3.6.1.2.1.1.4.0"
            Case "sysname"
                IN_OID = "1.3.6.1.2.1.1.5.0"
            Case "syslocation"
                IN_OID = "1.3.6.1.2.1.1.6.0"
            Case "sysservices"
                IN_OID = "1.3.6.1.2.1.1.7.0"
            Case "sysorlastchange"
                IN_OID = "1.3.6.1.2.1.1.8"
            Case "sysortable"
                IN_OID = "1.3.6.1.2.1.1.9"
        End Select
        Return IN_OID
    End Function
    ''' <summary>
    ''' Follows the same steps as snmp_Set, but builds a GetMessage whose varbind carries a zero or
    ''' empty placeholder of the expected type, and only logs errors. The answer arrives later
    ''' through sendRequest and manager1_Message, not as a return value.
    ''' </summary>
    Sub snmp_Get(ByVal SNMP_struct As GETSET_Security_struct, ByVal PV As PV_Struct, Optional Community As String = "Public")
        Try
            If SNMP_struct.Adresse Is Nothing OrElse SNMP_struct.Adresse.Length < 1 Then Return
            If PV.GlobalName Is Nothing OrElse PV.GlobalName.Length < 1 Then Return
            PV.GlobalName = GetCleanOID(PV.GlobalName)

            Add_VDF_list(PV, SNMP_struct.Adresse)
            DebugMeldung("snmp_get:" & SNMP_struct.Adresse, 0)
            Dim msg As New Dart.Snmp.GetMessage

            Dim sec As New Dart.Snmp.Security

            Dim var As Dart.Snmp.Variable

            ' Here v3 is kept only with SHA or MD5 authentication. An unknown auth method resets
            ' Version to 1 at once, and privacy alone cannot restore v3. Examples: SHA without
            ' privacy stays v3; MD5 with AES128 stays v3; no auth with AES256 ends as v1, and the
            ' security settings are then not attached.
            If SNMP_struct.Username.Length > 0 Then
                SNMP_struct.Version = 3
                sec.Username = SNMP_struct.Username
                sec.AuthenticationPassword = SNMP_struct.AuthPW
                Select Case SNMP_struct.AuthMethode.ToUpper
                    Case "SHA"
                        sec.AuthenticationProtocol = Dart.Snmp.AuthenticationProtocol.Sha
                    Case "MD5"
                        sec.AuthenticationProtocol = Dart.Snmp.AuthenticationProtocol.Md5
                    Case Else
                        sec.AuthenticationProtocol = Dart.Snmp.AuthenticationProtocol.None
                        SNMP_struct.Version = 1
                End Select
                sec.PrivacyPassword = SNMP_struct.PrivPW
                Select Case SNMP_struct.PrivMethode.ToUpper
                    Case "DES"
                        sec.PrivacyProtocol = Dart.Snmp.PrivacyProtocol.Des
                    Case "AES128"
                        sec.PrivacyProtocol = Dart.Snmp.PrivacyProtocol.Aes128
                    Case "AES192"
                        sec.PrivacyProtocol = Dart.Snmp.PrivacyProtocol.Aes192
                    Case "AES256"
                        sec.PrivacyProtocol = Dart.Snmp.PrivacyProtocol.Aes256
                    Case "TRIPLEDES"
                        sec.PrivacyProtocol = Dart.Snmp.PrivacyProtocol.TripleDes
                    Case Else
                        sec.PrivacyProtocol = Dart.Snmp.PrivacyProtocol.None
                        If sec.AuthenticationProtocol = Dart.Snmp.AuthenticationProtocol.None Then SNMP_struct.Version = 1
                End Select
            End If
            Select Case SNMP_struct.Version
                Case 2
                    msg.Version = Dart.Snmp.SnmpVersion.V2
                Case 3
                    msg.Version = Dart.Snmp.SnmpVersion.V3
                Case Else
                    msg.Version = Dart.Snmp.SnmpVersion.V1
            End Select
            msg.Community = Community


            ' The placeholder only names the wanted OID and type; its type follows the same
            ' DatenBereich and VariablenTyp table as snmp_Set.
            Select Case PV.VariablenTyp
                Case 6
                    Select Case PV.DatenBereich
                        Case 1
                            Dim mytype As New Counter(0)
                            var = New Variable(PV.GlobalName, mytype)
                        Case 2
                            Dim mytype As New Counter64("0")
                            var = New Variable(PV.GlobalName, mytype)
                        Case 3
                            Dim mytype As New Gauge(0)
                            var = New Variable(PV.GlobalName, mytype)
                        Case 4
                            Dim mytype As New TimeTicks(0)
                            var = New Variable(PV.GlobalName, mytype)
                        Case 5
                            Dim mytype As New Dart.Snmp.SimpleType.UInteger(0)
                            var = New Variable(PV.GlobalName, mytype)
                        Case 7
                            Dim mytype As New Dart.Snmp.SimpleType.Integer(0)
                            var = New Variable(PV.GlobalName, mytype)
                        Case Else
                            Dim mytype As New OctetString("")
                            var = New Variable(PV.GlobalName, mytype)
                    End Select
                    msg.Variables.Add(var)
                Case Else
                    Select Case PV.DatenBereich
                        Case 1
                            Dim mytype As New Counter(0)
                            var = New Variable(PV.GlobalName, mytype)
                        Case 2
                            Dim mytype As New Counter64("0")
                            var = New Variable(PV.GlobalName, mytype)
                        Case 3
                            Dim mytype As New Gauge(0)
                            var = New Variable(PV.GlobalName, mytype)
                        Case 4
                            Dim mytype As New TimeTicks(0)
                            var = New Variable(PV.GlobalName, mytype)
                        Case 5
                            Dim mytype As New Dart.Snmp.SimpleType.UInteger(0)
                            var = New Variable(PV.GlobalName, mytype)
                        Case 6
                            Dim mytype As New OctetString("")
                            var = New Variable(PV.GlobalName, mytype)
                        Case Else
                            Dim mytype As New Dart.Snmp.SimpleType.Integer(0)
                            var = New Variable(PV.GlobalName, mytype)
                    End Select
                    msg.Variables.Add(var)
            End Select
            If msg.Version = Dart.Snmp.SnmpVersion.V3 Then
                msg.Security = sec
            Else

            End If

            Dim request As Request

            request.Agent = SNMP_struct.Adresse
            request.Message = msg
            DebugMeldung("neuen request Agent:" & request.Agent, 0)
            DebugMeldung("neuen request ID=" & request.Message.Id.ToString & " " & request.Message.Version.ToString, 0)
            ' Variables(0) exists because each branch above adds exactly one varbind.
            DebugMeldung("neuen request ID=" & request.Message.Variables(0).Id, 0)

            manager1.Start(AddressOf sendRequest, request)
        Catch ex As Exception
            DebugMeldung("ERR SNMP_GET:" & ex.ToString, 1)
        End Try
    End Sub

    ''' <summary>
    ''' Agent keeps the address text so that the answer can be matched back to its snmp_VDF_list
    ''' key.
    ''' </summary>
    Structure Request
        Dim Agent As String
        Dim Message As Dart.Snmp.RequestMessage
    End Structure
    ''' <summary>
    ''' Runs on the manager slave and blocks on GetResponse. Agent text host:port is split at the
    ''' first colon, e.g. hostA:1161 gives server hostA and port 1161; without a colon port 161 is
    ''' used. Answers without error are marshaled to manager1_Message with the Agent text as state.
    ''' Error statuses are only logged, and exceptions, including a non-numeric port, go to
    ''' manager1_Error.
    ''' </summary>
    Private Sub sendRequest(ByVal slave As Dart.Snmp.ManagerSlave, ByVal state As Object)
        Dim request As Request = state
        Try
            'crate request and run synchronously
            Dim resp As Dart.Snmp.ResponseMessage
            If InStr(1, request.Agent, ":") > 0 Then
                Dim server As String = Microsoft.VisualBasic.Left(request.Agent, InStr(1, request.Agent, ":") - 1)
                Dim Port As Integer = Microsoft.VisualBasic.Right(request.Agent, request.Agent.Length - InStr(1, request.Agent, ":"))
                DebugMeldung("SendRequest an " & server & " mit Port= " & Port.ToString, 0)
                resp = slave.GetResponse(request.Message, server, Port)
            Else
                resp = slave.GetResponse(request.Message, request.Agent, 161)
            End If


            If resp.ErrorStatus > 0 Then
                If DebugMode Then DebugMeldung("ERR SNMP Get Response:" & resp.Id.ToString & " : " & resp.ErrorStatus.ToString, 1)
            Else
                slave.Manager.Marshal(New Dart.Snmp.MessageBase() {resp}, request.Agent)
            End If
        Catch ex As Exception
            slave.Manager.Marshal(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the key from e.State (the Agent text) and the first varbind's OID, then checks it
    ''' against snmp_VDF_list. The value text of Response messages goes to Datenzuordnen. The
    ''' answer's OID must match the cleaned OID exactly, otherwise it is logged as unknown.
    ''' </summary>
    Private Sub manager1_Message(ByVal sender As Object, ByVal e As Dart.Snmp.MessageEventArgs) Handles manager1.Message
        Try
            Dim i As Integer
            For i = 0 To e.Messages.Length - 1
                Dim value As String = ""
                value = e.Messages(i).Variables(0).Id

                DebugMeldung("incoming message: " & value, 0)
                If value.Length > 0 Then
                    Dim vdf As PV_Struct = Get_VDF_ListEntry(e.State & ":" & value)

                    If vdf.GR > -1 AndAlso vdf.PV > -1 Then
                        If TypeOf e.Messages(i) Is Dart.Snmp.ResponseMessage Then
                            Datenzuordnen(e.Messages(i).Variables(0).Value.ToString, vdf)
                        End If
                        If TypeOf e.Messages(i) Is Dart.Snmp.SetMessage Then
                        End If
                    Else
                        If DebugMode Then DebugMeldung("ERR unknown OID:" & value, 1)

                    End If
                End If
            Next
        Catch ex As Exception
            If DebugMode Then DebugMeldung("ERR SNMP Get ResponseMessage:" & ex.ToString, 1)
        End Try

    End Sub

    ''' <summary>
    ''' Writes an answer's text into VDF starting at (GR, PV), converting by the entry's
    ''' VariablenTyp and spreading wider types over the following PV indices. Each conversion uses
    ''' implicit VB conversion inside its own Try; text that fails to convert leaves the default 0,
    ''' False or empty value, which is still written.
    ''' </summary>
    Private Sub Datenzuordnen(ByVal sValue As String, ByRef gpv As PV_Struct)
        Dim GR As Integer = gpv.GR
        Dim PV As Integer = gpv.PV

        Try
            DebugMeldung(" datenzuordnen (" & GR.ToString & "/" & PV.ToString & ") ", 0)
            ' ValidOnlineValue is set before the Modus check, so an answer marks the entry valid
            ' even when Modus 4 blocks the write. For non-struct types with Anzahl > 0, the flag
            ' goes on Anzahl entries starting at PV itself, e.g. Anzahl 2 marks PV and PV+1.
            VDF(GR, PV).ValidOnlineValue = True
            Select Case VDF(GR, PV).VariablenTyp
                Case PV_Typ.VT_STRUCT
                Case Else
                    If VDF(GR, PV).Anzahl > 0 Then
                        For i As Integer = 0 To VDF(GR, PV).Anzahl - 1
                            VDF(GR, PV + i).ValidOnlineValue = True
                        Next
                    End If
            End Select

        Catch ex As Exception

        End Try
        Dim sw As Short
        Dim uw As Short

        ' Modus 4 ignores answers, and GeändertFlag is not set either. Modus 5 accepts this one
        ' answer and switches to 4, so only the first answer after Modus becomes 5 is written.
        Select Case VDF(GR, PV).Modus
            Case 4
                Exit Sub
            Case 5
                VDF(GR, PV).Modus = 4
        End Select

        Select Case VDF(GR, PV).VariablenTyp

            Case PV_Typ.VT_ABSOLUT
                Dim value As Short
                Try

                    If Not sValue Is Nothing Then value = sValue
                Catch ex As Exception
                    If DebugMode Then DebugMeldung("ERROR DataChange Convert VDF_Absolut (" & GR.ToString & "/" & PV.ToString & ") " & ex.ToString, 0)
                End Try
                VDF(GR, PV).Wert = value
            Case PV_Typ.VT_BOOLEAN
                Dim wbool As Boolean
                Try
                    ' Text that does not convert to Boolean leaves wbool False, so 0 is written; a
                    ' True value becomes 1.
                    If Not sValue Is Nothing Then wbool = sValue
                Catch ex As Exception
                    If DebugMode Then DebugMeldung("ERROR DataChange Convert BOOLEAN (" & GR.ToString & "/" & PV.ToString & ") " & ex.ToString, 0)
                End Try
                If Not wbool Then
                    VDF(GR, PV).Wert = 0
                Else
                    VDF(GR, PV).Wert = 1
                End If
            Case PV_Typ.VT_BYTE
                Dim byt As Byte
                Try
                    If Not sValue Is Nothing Then byt = sValue
                Catch ex As Exception
                    If DebugMode Then DebugMeldung("ERROR DataChange Convert BYTE (" & GR.ToString & "/" & PV.ToString & ") " & ex.ToString, 0)
                End Try
                VDF(GR, PV).Wert = byt
            Case PV_Typ.VT_INT
                Dim w As Int16
                Try
                    If Not sValue Is Nothing Then w = sValue
                Catch ex As Exception
                    If DebugMode Then DebugMeldung("ERROR DataChange Convert INT (" & GR.ToString & "/" & PV.ToString & ") " & ex.ToString, 0)
                End Try

                VDF(GR, PV).Wert = w

            Case PV_Typ.VT_DINT
                Dim dw As Integer = 0
                Try
                    If Not sValue Is Nothing Then dw = sValue
                Catch ex As Exception
                    If DebugMode Then DebugMeldung("ERROR DataChange Convert DINT (" & GR.ToString & "/" & PV.ToString & ") " & ex.ToString, 0)
                End Try

                ' DINT and REAL fill two entries: the two Short results land at PV and PV+1 in the
                ' order the helper returns them.
                Int32ToInt16(dw, sw, uw)
                VDF(GR, PV).Wert = sw
                VDF(GR, PV + 1).Wert = uw

            Case PV_Typ.VT_REAL
                Dim sing As Single
                Try
                    If Not sValue Is Nothing Then sing = sValue
                Catch ex As Exception
                    If DebugMode Then DebugMeldung("ERROR DataChange Convert REAL (" & GR.ToString & "/" & PV.ToString & ") " & ex.ToString, 0)
                End Try
                Dim r1 As Int16
                Dim r2 As Int16
                SingleToInt16(sing, r1, r2)

                VDF(GR, PV).Wert = r1
                VDF(GR, PV + 1).Wert = r2


            Case PV_Typ.VT_ASCII

                Dim sAsc As String
                Try

                    If Not sValue Is Nothing Then sAsc = sValue.ToString
                Catch ex As Exception
                    If DebugMode Then DebugMeldung("ERROR DataChange Convert ASCII (" & GR.ToString & "/" & PV.ToString & ") " & ex.ToString, 0)
                End Try
                ' ASCII fills Anzahl+1 entries with two characters each: the text is padded with
                ' spaces or cut to exactly (Anzahl+1)*2 characters. Each pair becomes one 16-bit
                ' value with the first character in the high byte. Example: Anzahl 1 and "AB" give
                ' "AB  ", so PV gets &H4142 = 16706 and PV+1 gets &H2020 = 8224.
                Dim AllASCI = (VDF(GR, PV).Anzahl + 1)
                If sAsc = Nothing Then sAsc = String.Empty
                If sAsc.Length < (AllASCI * 2) Then
                    sAsc = sAsc & Space(AllASCI * 2 - sAsc.Length)
                End If
                If sAsc.Length > (AllASCI * 2) Then
                    sAsc = Left(sAsc, (AllASCI * 2))
                End If

                Dim h1 As Integer
                Dim h2 As String
                Dim zh As Integer
                Dim zs As Integer
                ' Right keeps only the low two hex digits of each character code. A pair whose
                ' first code is &H80 or higher makes zh exceed 32767, and CShort throws. No Try
                ' covers this loop, so the exception leaves Datenzuordnen for manager1_Message's
                ' Catch, and GeändertFlag stays unset.
                For h1 = 1 To sAsc.Length Step 2
                    h2 = Microsoft.VisualBasic.Right("00" & Microsoft.VisualBasic.Hex(Asc(Microsoft.VisualBasic.Mid(sAsc, h1, 1))), 2)
                    h2 = h2 & Microsoft.VisualBasic.Right("00" & Microsoft.VisualBasic.Hex(Asc(Microsoft.VisualBasic.Mid(sAsc, h1 + 1, 1))), 2)
                    zh = Microsoft.VisualBasic.Val("&H" & h2)
                    VDF(GR, PV + zs).Wert = CShort(zh)
                    zs += 1
                Next

            Case PV_Typ.VT_WORD
                Dim w As Int16 = 0
                Try
                    ' WORD text must fit 0..65535 for CUShort before UInt16ToInt16 maps it to the
                    ' stored Short; out-of-range text is logged and 0 is written.
                    If Not sValue Is Nothing Then w = UInt16ToInt16(CUShort(sValue))
                Catch ex As Exception
                    If DebugMode Then DebugMeldung("ERROR DataChange Convert WORD (" & GR.ToString & "/" & PV.ToString & ") " & ex.ToString, 1)
                End Try

                VDF(GR, PV).Wert = w


            Case PV_Typ.VT_QUAD
                Dim dw As Long
                Try
                    If Not sValue Is Nothing Then dw = sValue
                Catch ex As Exception
                    If DebugMode Then DebugMeldung("ERROR DataChange Convert Quad (" & GR.ToString & "/" & PV.ToString & ") " & ex.ToString, 0)
                End Try

                Dim int1 As Int16
                Dim int2 As Int16
                Dim int3 As Int16
                Dim int4 As Int16
                ' Quad and Double fill four entries, PV through PV+3, in the order the helper
                ' returns them.
                QuadToInt16(dw, int1, int2, int3, int4)
                VDF(GR, PV + 0).Wert = int1
                VDF(GR, PV + 1).Wert = int2
                VDF(GR, PV + 2).Wert = int3
                VDF(GR, PV + 3).Wert = int4

            Case PV_Typ.VT_Double
                Dim dw As Double
                Try
                    If Not sValue Is Nothing Then dw = sValue
                Catch ex As Exception
                    If DebugMode Then DebugMeldung("ERROR DataChange Convert Double (" & GR.ToString & "/" & PV.ToString & ") " & ex.ToString, 0)
                End Try

                Dim dv1 As Int16
                Dim dv2 As Int16
                Dim dv3 As Int16
                Dim dv4 As Int16
                DoubleToInt16(dw, dv1, dv2, dv3, dv4)

                VDF(GR, PV + 0).Wert = dv1
                VDF(GR, PV + 1).Wert = dv2
                VDF(GR, PV + 2).Wert = dv3
                VDF(GR, PV + 3).Wert = dv4


            ' A struct gets no value written; only ValidOnlineValue and GeändertFlag are touched.
            Case PV_Typ.VT_STRUCT


        End Select

        ' Every type that gets past the Modus check ends here.
        VDF(GR, PV).GeändertFlag = True

    End Sub
    ''' <summary>
    ''' Receives exceptions marshaled by sendRequest as well as the manager's own errors; only the
    ''' message text is logged.
    ''' </summary>
    Private Sub manager1_Error(ByVal sender As Object, ByVal e As ComponentErrorEventArgs) Handles manager1.Error
        Dim value As String = ""
        value = e.GetException.Message
        DebugMeldung("ERR SNMP Get/Set :" & value, 1)
    End Sub

    ''' <summary>
    ''' Registers each loaded user with agent1's authoritative engine and, when present, agent6's. A
    ''' user with neither method configured gets a default Passwords object; otherwise unknown
    ''' method names fall back to None. The Try wraps the whole loop, so one failing user stops
    ''' registration of every later one.
    ''' </summary>
    Private Sub add_Users()
        Try
            If snmp_User_list.Count > 0 Then
                Dim Users = snmp_User_list.Values
                For Each usr As snmp_User In Users
                    Dim passwords As Dart.Snmp.Passwords
                    Dim auth As Int32
                    Dim priv As Int32
                    If usr.PrivMethod.Length < 1 AndAlso usr.AuthMethod.Length < 1 Then
                        passwords = New Dart.Snmp.Passwords

                    Else
                        Select Case usr.AuthMethod.ToUpper
                            Case "SHA"
                                auth = Dart.Snmp.AuthenticationProtocol.Sha
                            Case "MD5"
                                auth = Dart.Snmp.AuthenticationProtocol.Md5
                            Case Else
                                auth = Dart.Snmp.AuthenticationProtocol.None
                        End Select
                        Select Case usr.PrivMethod.ToUpper
                            Case "DES"
                                priv = Dart.Snmp.PrivacyProtocol.Des
                            Case "AES128"
                                priv = Dart.Snmp.PrivacyProtocol.Aes128
                            Case "AES192"
                                priv = Dart.Snmp.PrivacyProtocol.Aes192
                            Case "AES256"
                                priv = Dart.Snmp.PrivacyProtocol.Aes256
                            Case "TRIPLEDES"
                                priv = Dart.Snmp.PrivacyProtocol.TripleDes
                            Case Else
                                priv = Dart.Snmp.PrivacyProtocol.None
                        End Select
                        passwords = New Dart.Snmp.Passwords(usr.PWAuthMethod, auth, usr.PWPrivMethod, priv)
                    End If
                    agent1.AuthoritativeEngine.Users.Add(usr.Name, passwords)
                    If Not agent6 Is Nothing Then agent6.AuthoritativeEngine.Users.Add(usr.Name, passwords)

                Next
            End If
        Catch ex As Exception
            If DebugMode Then DebugMeldung("ERR adding snmp user:" & ex.ToString, 1)
        End Try


    End Sub
    ''' <summary>
    ''' Registers the standard system variables on each agent from the pr_Snmp settings, with
    ''' SysServices as "0". Then it adds one Variable per configured OID with its current pv value.
    ''' Each configured variable has its own Try, so a failing one is logged and the rest are still
    ''' added. The poll loop only updates OIDs that made it in here.
    ''' </summary>
    Private Sub add_variables()
        Try
            addVariable(Dart.Snmp.NodeName.SysName, pr_Snmp_Name)
            addVariable(Dart.Snmp.NodeName.SysDescr, pr_Snmp_Description)
            addVariable(Dart.Snmp.NodeName.SysContact, pr_Snmp_Contact)
            addVariable(Dart.Snmp.NodeName.SysLocation, pr_Snmp_Location)
            addVariable(Dart.Snmp.NodeName.SysObjectId, pr_Snmp_ObjectID)
            addVariable(Dart.Snmp.NodeName.SysServices, "0")
            addVariableIPV6(Dart.Snmp.NodeName.SysName, pr_Snmp_Name_IPV6)
            addVariableIPV6(Dart.Snmp.NodeName.SysDescr, pr_Snmp_Description_IPV6)
            addVariableIPV6(Dart.Snmp.NodeName.SysContact, pr_Snmp_Contact_IPV6)
            addVariableIPV6(Dart.Snmp.NodeName.SysLocation, pr_Snmp_Location_IPV6)
            addVariableIPV6(Dart.Snmp.NodeName.SysObjectId, pr_Snmp_ObjectID_IPV6)
            addVariableIPV6(Dart.Snmp.NodeName.SysServices, "0")

            Dim val = snmp_var_list.Values
            For Each SNMP_Var As snmp_variable In val
                Dim newVal As String = ""
                Try
                    If SNMP_Var.Typ = 6 Then
                        newVal = LeseASCII(SNMP_Var.pv, , True)
                        Dim oct As New Dart.Snmp.SimpleType.OctetString(newVal)
                        Dim var As New Dart.Snmp.Variable(SNMP_Var.OID, oct)
                        agent1.Variables.Add(SNMP_Var.OID, var)
                        If Not agent6 Is Nothing Then agent6.Variables.Add(SNMP_Var.OID, var)
                    Else
                        Dim nv As Integer
                        If SNMP_Var.pv.BitAnzahl < 16 Then
                            nv = LesePV16(SNMP_Var.pv)
                        Else
                            nv = LesePV(SNMP_Var.pv)
                        End If
                        Dim oct As New Dart.Snmp.SimpleType.Integer(nv)
                        Dim var As New Dart.Snmp.Variable(SNMP_Var.OID, oct)
                        agent1.Variables.Add(SNMP_Var.OID, var)
                        If Not agent6 Is Nothing Then agent6.Variables.Add(SNMP_Var.OID, var)
                    End If

                Catch EX As Exception
                    If DebugMode Then DebugMeldung("ERR adding snmp var:" & SNMP_Var.Name & " : " & EX.ToString, 1)
                End Try
            Next
        Catch ex As Exception
            If DebugMode Then DebugMeldung("ERR adding snmp vars:" & ex.ToString, 1)

        End Try
    End Sub
    Private Sub addVariable(ByVal name As Dart.Snmp.NodeName, ByVal value As String)
        Try
            ' Mib.CreateVariable resolves the node name, and the variable is stored under its
            ' resulting Id; failures log the numeric NodeName value.
            Dim variable As Dart.Snmp.Variable = agent1.Mib.CreateVariable(name, value)
            agent1.Variables.Add(variable.Id, variable)
        Catch ex As Exception
            DebugMeldung("ERR adding snmp std vars:" & CInt(name) & " " & ex.ToString, 1)
        End Try

    End Sub
    ''' <summary>
    ''' Does for agent6 what addVariable does for agent1, and does nothing when no IPv6 agent was
    ''' created.
    ''' </summary>
    Private Sub addVariableIPV6(ByVal name As Dart.Snmp.NodeName, ByVal value As String)
        Try
            If Not agent6 Is Nothing Then
                Dim variable As Dart.Snmp.Variable = agent6.Mib.CreateVariable(name, value)
                agent6.Variables.Add(variable.Id, variable)
            End If
        Catch ex As Exception
            DebugMeldung("ERR adding snmp std vars:" & CInt(name) & " " & ex.ToString, 1)
        End Try

    End Sub
    ''' <summary>
    ''' Reads SNMP_WhiteList.CSV from m_ProjectFolder. Row 0 is skipped as a header, and column 0 of
    ''' each later row becomes an allowed address; duplicates are skipped. A missing file leaves the
    ''' list empty, which requestReceived treats as allow-all.
    ''' </summary>
    Private Function Read_SNMP_WhiteList() As Integer
        Try
            Dim Filename As String = System.IO.Path.Combine(m_ProjectFolder, "SNMP_WhiteList.CSV")
            If System.IO.File.Exists(Filename) Then
                Dim csv(,) As String = ReadCSV(Filename, ";")
                If Not csv Is Nothing Then
                    Dim lbound, ubound As Integer
                    lbound = csv.GetUpperBound(0)
                    ubound = csv.GetUpperBound(1)
                    If ubound < 0 Then Return 0 'keine daten vorhanden
                    For i As Integer = 1 To lbound
                        If snmp_White_list.Count > 0 Then
                            If snmp_White_list.ContainsKey(csv(i, 0)) Then Continue For
                            snmp_White_list.Add(csv(i, 0), csv(i, 0))
                        Else
                            snmp_White_list.Add(csv(i, 0), csv(i, 0))
                        End If
                    Next
                End If
            Else
            End If
        Catch ex As Exception
            If DebugMode Then DebugMeldung("ERR read snmp_white list:" & ex.ToString, 1)
        Finally
            Read_SNMP_WhiteList = snmp_White_list.Count
        End Try
    End Function
    ''' <summary>
    ''' Reads SNMP_CFG.CSV. Row 1 holds the IPv4 settings and row 2 the IPv6 settings, each as port;
    ''' version mask; name; description; contact; location; object id. At least two columns are
    ''' needed, and later columns are used only when present. A non-numeric port or version throws,
    ''' skipping the remaining fields and the zero fallbacks.
    ''' </summary>
    Private Function Read_SNMP_Server() As Integer
        Try
            Dim Filename As String = System.IO.Path.Combine(m_ProjectFolder, "SNMP_CFG.CSV")
            If System.IO.File.Exists(Filename) Then
                Dim csv(,) As String = ReadCSV(Filename, ";")
                If Not csv Is Nothing Then
                    Dim lbound, ubound As Integer
                    lbound = csv.GetUpperBound(0)
                    ubound = csv.GetUpperBound(1)
                    If ubound >= 1 Then
                        For i As Integer = 1 To lbound
                            If i = 1 Then
                                If ubound > 0 Then pr_Snmp_Port = CInt(csv(i, 0))
                                If ubound > 0 Then pr_Snmp_version = CInt(csv(i, 1))
                                If ubound > 1 Then pr_Snmp_Name = csv(i, 2)
                                If ubound > 2 Then pr_Snmp_Description = csv(i, 3)
                                If ubound > 3 Then pr_Snmp_Contact = csv(i, 4)
                                If ubound > 4 Then pr_Snmp_Location = csv(i, 5)
                                If ubound > 5 Then pr_Snmp_ObjectID = csv(i, 6)
                            End If
                            If i = 2 Then
                                If ubound > 0 Then pr_Snmp_Port_IPV6 = CInt(csv(i, 0))
                                If ubound > 0 Then pr_Snmp_version_IPV6 = CInt(csv(i, 1))
                                If ubound > 1 Then pr_Snmp_Name_IPV6 = csv(i, 2)
                                If ubound > 2 Then pr_Snmp_Description_IPV6 = csv(i, 3)
                                If ubound > 3 Then pr_Snmp_Contact_IPV6 = csv(i, 4)
                                If ubound > 4 Then pr_Snmp_Location_IPV6 = csv(i, 5)
                                If ubound > 5 Then pr_Snmp_ObjectID_IPV6 = csv(i, 6)
                            End If
                        Next
                    End If
                End If
            Else
            End If
            ' Port 0 becomes 161 and version mask 0 becomes 4 (v3 only). The IPv6 port is not
            ' defaulted, so an IPv6 port of 0 still creates agent6.
            If pr_Snmp_Port = 0 Then pr_Snmp_Port = 161
            If pr_Snmp_version = 0 Then pr_Snmp_version = 4
            If pr_Snmp_version_IPV6 = 0 Then pr_Snmp_version_IPV6 = 4
        Catch ex As Exception
            If DebugMode Then DebugMeldung("ERR read snmp_server list:" & ex.ToString, 1)
        Finally
            ' Reports 1 in every case; SNMP_Start ignores the result.
            Read_SNMP_Server = 1
        End Try
    End Function
    ''' <summary>
    ''' Reads SNMP_USERS.CSV. After the header row, the columns are nr; name; auth method; auth
    ''' password; privacy method; privacy password; level. Files with fewer than seven columns add
    ''' nothing. Names and methods are trimmed, while passwords are kept verbatim. A non-numeric nr
    ''' or level throws and ends reading at that row.
    ''' </summary>
    Private Function Read_SNMP_Users() As Integer
        Try
            Dim Filename As String = System.IO.Path.Combine(m_ProjectFolder, "SNMP_USERS.CSV")
            If System.IO.File.Exists(Filename) Then
                Dim csv(,) As String = ReadCSV(Filename, ";")
                If Not csv Is Nothing Then
                    Dim lbound, ubound As Integer
                    lbound = csv.GetUpperBound(0)
                    ubound = csv.GetUpperBound(1)
                    If ubound < 6 Then Return 0 'keine daten vorhanden
                    Dim StrSNMP_User As snmp_User
                    For i As Integer = 1 To lbound
                        StrSNMP_User.nr = csv(i, 0)
                        StrSNMP_User.Name = csv(i, 1).Trim
                        StrSNMP_User.AuthMethod = csv(i, 2).Trim
                        StrSNMP_User.PWAuthMethod = csv(i, 3)
                        StrSNMP_User.PrivMethod = csv(i, 4).Trim
                        StrSNMP_User.PWPrivMethod = csv(i, 5)
                        StrSNMP_User.Level = CInt(csv(i, 6))
                        If Add_SNMP_User(StrSNMP_User) Then Continue For
                        If DebugMode Then DebugMeldung("Cannot add snmp_user to list:" & StrSNMP_User.Name, 1)
                    Next
                End If
            End If

        Catch ex As Exception
            If DebugMode Then DebugMeldung("ERR read snmp_user list:" & ex.ToString, 1)
        Finally
            Read_SNMP_Users = snmp_User_list.Count
        End Try
    End Function
    ''' <summary>
    ''' Reads SNMP_VARS.CSV. After the header row, the columns are nr; name; OID; type; pv address;
    ''' RW; level; description, so at least eight columns are needed. The pv address text is
    ''' resolved once, through GetPV_Address.
    ''' </summary>
    Private Function Read_SNMP_VARS() As Integer
        Try
            Dim Filename As String = System.IO.Path.Combine(m_ProjectFolder, "SNMP_VARS.CSV")
            If System.IO.File.Exists(Filename) Then
                Dim csv(,) As String = ReadCSV(Filename, ";")
                If Not csv Is Nothing Then
                    Dim lbound, ubound As Integer
                    lbound = csv.GetUpperBound(0)
                    ubound = csv.GetUpperBound(1)
                    If ubound < 7 Then Return 0 'keine daten vorhanden
                    Dim StrSNMP_Var As snmp_variable
                    For i As Integer = 1 To lbound
                        StrSNMP_Var.nr = csv(i, 0)
                        StrSNMP_Var.Name = csv(i, 1).Trim
                        StrSNMP_Var.OID = csv(i, 2).Trim
                        ' Type text maps to Typ: BIT 1, BYTE 2, INT, INTEGER, INTEGER32 and WORD
                        ' 3, STRING 6, anything else 0. In this class, only 6 changes how a value
                        ' is served or written.
                        Select Case csv(i, 3).Trim.ToUpper
                            Case "BIT"
                                StrSNMP_Var.Typ = 1
                            Case "BYTE"
                                StrSNMP_Var.Typ = 2
                            Case "INT", "INTEGER", "INTEGER32"
                                StrSNMP_Var.Typ = 3
                            Case "STRING"
                                StrSNMP_Var.Typ = 6
                            Case "WORD"
                                StrSNMP_Var.Typ = 3
                            Case Else
                                StrSNMP_Var.Typ = 0
                        End Select

                        StrSNMP_Var.sPV = csv(i, 4).Trim
                        StrSNMP_Var.pv = GetPV_Address(StrSNMP_Var.sPV)
                        ' RW 0 makes the OID read-only for incoming Sets; a non-numeric RW or
                        ' level throws and ends reading at this row.
                        StrSNMP_Var.RW = csv(i, 5)
                        StrSNMP_Var.Level = csv(i, 6)
                        StrSNMP_Var.description = csv(i, 7).Trim
                        If Add_SNMP_Var(StrSNMP_Var) Then Continue For
                        If DebugMode Then DebugMeldung("Cannot add snmp_var to list:" & StrSNMP_Var.Name, 1)
                    Next
                End If
            End If

        Catch ex As Exception
            If DebugMode Then DebugMeldung("ERR read snmp_var list:" & ex.ToString, 1)
        Finally
            Read_SNMP_VARS = snmp_var_list.Count
        End Try
    End Function
    ''' <summary>
    ''' One served variable: OID is its key in snmp_var_list, and pv is the resolved address that
    ''' the poll loop reads and updateVariable writes.
    ''' </summary>
    Structure snmp_variable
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
    ''' One SNMPv3 user from SNMP_USERS.CSV; PWAuthMethod and PWPrivMethod hold the passwords that
    ''' add_Users passes to Dart.Snmp.Passwords.
    ''' </summary>
    Structure snmp_User
        Dim nr As Integer
        Dim Name As String
        Dim AuthMethod As String
        Dim PWAuthMethod As String
        Dim PrivMethod As String
        Dim PWPrivMethod As String
        Dim Level As Integer
        Dim description As String
    End Structure

    ''' <summary>
    ''' A second row with the same OID is rejected with False, so the first definition wins.
    ''' </summary>
    Private Function Add_SNMP_Var(ByVal StrSNMP_Var As snmp_variable)
        Try
            If snmp_var_list.Count > 0 Then
                If snmp_var_list.ContainsKey(StrSNMP_Var.OID) Then Return False
            End If
            snmp_var_list.Add(StrSNMP_Var.OID, StrSNMP_Var)
            Return True
        Catch ex As Exception
        End Try
    End Function

    Private Function Add_SNMP_User(ByVal StrSNMP_User As snmp_User)
        Try
            If snmp_User_list.Count > 0 Then
                If snmp_User_list.ContainsKey(StrSNMP_User) Then Return False
            End If
            snmp_User_list.Add(StrSNMP_User.Name, StrSNMP_User)
            Return True
        Catch ex As Exception
        End Try
    End Function

    Private Sub manager1_UserState(ByVal sender As Object, ByVal e As Dart.Common.UserStateEventArgs) Handles manager1.UserState

    End Sub
End Class
