' Switches the program's optional servers and feature flags on and off, reports their state,
' starts the WebRemote servers from a project XML file, and loads and saves the VDF value table in
' a binary file. Server_On_Off is the single entry point for toggling: network servers are held in
' module fields and always stopped before a new instance is made, while plain features only set
' flags on Projekt. GetServerRunning reads those same fields and flags back. VDF_Speichern writes
' 256 by 256 two-byte slots row by row, and VDF_Laden and VDF_Laden_Remanent read them back at the
' same offsets. Bearbeite_ScriptTimer counts script timers down and sets or clears one bit of a
' VDF value when a timer expires.
Imports System.Net.Sockets
Imports Schnittstellen.DB
Imports System.Text
Imports System.Security.Cryptography
Imports CALROZO.VariableReferenz
Imports CALROZO.VariableUpdater

Partial Public Module ModGlobal

    '/********************************************************************************************************************************
    '/* SERVER POOL
    '/********************************************************************************************************************************
    Public Const ScriptAnzahlMax As Integer = &HFF

    '/********************************************************************************************************************************
    '/* Common_Vars 
    '/********************************************************************************************************************************


    Public Sub Server_On_Off(serverNR As Server_Features, AnAus As Boolean)
        ' Static, so both values survive between calls: switching Alarms off stores the protocol
        ' settings here, and switching it on copies them back into Projekt. If Alarms is switched
        ' on before it was ever switched off, both settings are restored as 0, the default of a
        ' static Integer.
        Static savedMeldeProtoDatei As Integer
        Static savedMeldeProtoDrucken As Integer
        Dim ex As Exception

        ' For each network server the existing instance is stopped and released first, and a new
        ' one is created only when AnAus is True, so calling with True on a running server
        ' restarts it rather than starting a second one.
        Select Case serverNR
            Case Server_Features.LANNETEC_TCP_IP  '/* VISU TCP  1  
                If Not TCPIPServer Is Nothing Then

                    TCPIPServer.StopServer()
                    TCPIPServer = Nothing

                End If
                If AnAus Then
                    ' Lannetec_TCPIP_ServerPort must be set before this feature is switched on.
                    TCPIPServer = New Lannetec_TCPIP_Server(Lannetec_TCPIP_ServerPort)
                End If

            Case Server_Features.ISO_TCP  '/* ISO TCP 2   
                If Not ISO_TCPIP_Server Is Nothing Then
                    ISO_TCPIP_Server.StopServer()
                    ISO_TCPIP_Server = Nothing

                End If
                If AnAus Then
                    ISO_TCPIP_Server = New c_ISO_TCP_Server()
                End If

            Case Server_Features.MODBUS_TCP  '/* MODBUS TCP  3   
                If Not MODBUS_TCPIP_Server Is Nothing Then
                    MODBUS_TCPIP_Server.StopServer()
                    MODBUS_TCPIP_Server = Nothing
                End If
                If AnAus Then
                    MODBUS_TCPIP_Server = New c_MODBUS_TCP_Server
                End If

            Case Server_Features.SNMP
                ' SNMP start and stop run inside Try so a failing constructor or StopServer only
                ' shows a message box instead of aborting the caller; after a failed construction
                ' the field stays Nothing.
                Try
                    If Not SNMP_Server Is Nothing Then
                        SNMP_Server.StopServer()
                        SNMP_Server = Nothing
                    End If
                    If AnAus Then
                        SNMP_Server = New c_SNMP_Server
                    End If
                Catch ex
                    MsgBox("SNMP ??? " & vbNewLine & ex.ToString)
                End Try

            Case Server_Features.SNMP_Trap_Receiver
                Try
                    If Not SNMP_Trap_Server Is Nothing Then
                        SNMP_Trap_Server.StopServer()
                        SNMP_Trap_Server = Nothing
                    End If
                    If AnAus Then
                        ' The trap receiver listens on the port held in
                        ' Projekt.SNMPTrap_Server_Port, so that setting must be valid before the
                        ' feature is switched on.
                        SNMP_Trap_Server = New c_SNMP_Trap_Receiver(Projekt.SNMPTrap_Server_Port)
                    End If
                Catch ex
                    MsgBox("SNMP TRAP RECEIVER ??? " & vbNewLine & ex.ToString)
                End Try

            Case Server_Features.WebRemote  '/* WebRemote no. 4  
                ' Projekt.HTML is set first because the restart below depends on it: both
                ' WebSocket and HTTP servers are stopped unconditionally, and Starte_HTML_Server
                ' is called only when the flag is non-zero.
                If AnAus Then
                    Projekt.HTML = 1
                Else
                    Projekt.HTML = 0
                End If
                If Not wsServer Is Nothing Then
                    Try
                        ' Errors while stopping are swallowed so the second server is still
                        ' stopped and the restart still happens.
                        wsServer.StopServer()
                        wsServer = Nothing
                    Catch
                    End Try
                End If
                If Not httpServer Is Nothing Then
                    Try
                        httpServer.StopServer()
                        httpServer = Nothing
                    Catch
                    End Try
                End If
                If Projekt.HTML <> 0 Then
                    Starte_HTML_Server()
                End If

            Case Server_Features.Alarms  '/* Alarms no. 5         
                If AnAus Then
                    Projekt.Melde = 1
                Else
                    Projekt.Melde = 0
                End If
                ' Off saves the current protocol-file and protocol-print settings before anything
                ' else can change them; On restores the copy saved at the last Off.
                If Not AnAus Then
                    savedMeldeProtoDatei = Projekt.MeldeProtoDatei
                    savedMeldeProtoDrucken = Projekt.MeldeProtoDrucken
                Else
                    Projekt.MeldeProtoDatei = savedMeldeProtoDatei
                    Projekt.MeldeProtoDrucken = savedMeldeProtoDrucken
                End If

            Case Server_Features.Protocoll  '/,* Protocoll 6  
                If AnAus Then
                    Projekt.Proto = 1
                Else
                    Projekt.Proto = 0
                End If
            Case Server_Features.Recept  '/,* recipe 7  
                If AnAus Then
                    Projekt.Rezept = 1
                Else
                    Projekt.Rezept = 0
                End If
            Case Server_Features.FB  '/* FlowBoare 8  
                If AnAus Then
                    Projekt.FB = 1
                Else
                    Projekt.FB = 0
                End If
                If Projekt.FB <> 0 Then
                    ' Each call that switches FB on with FB_Threaded set starts one more thread
                    ' running ModFB.FB_Handler; the thread object is not kept, so switching FB off
                    ' only clears Projekt.FB.
                    If FB_Threaded Then
                        Dim FBhandler As Threading.Thread
                        FBhandler = New Threading.Thread(New Threading.ThreadStart(AddressOf ModFB.FB_Handler))
                        FBhandler.Priority = Threading.ThreadPriority.Normal
                        FBhandler.Start()
                    End If
                Else
                End If
            ' No action is taken for speech recognition.
            Case Server_Features.Speech_recognition

            Case Server_Features.GSM_Receive  '/* GSM_Receive 9  
                ' The flag is set before GSM_INIT and cleared before GSM_Unload, so code reading
                ' Projekt.GSM_Empfang sees the new state while the GSM handling starts or stops.
                If AnAus Then
                    Projekt.GSM_Empfang = True
                    CALROZO.SELRETO.LORBEVEXHandling.GSM_INIT()
                Else
                    Projekt.GSM_Empfang = False
                    CALROZO.SELRETO.LORBEVEXHandling.GSM_Unload()
                End If

            Case Server_Features.UserAdministration 'PasswortVerwaltung 10  
                If AnAus Then
                    Projekt.PasswortVerwaltung = 1
                Else
                    Projekt.PasswortVerwaltung = 0
                End If
            Case Server_Features.InvalidOnlineValues  '/* Show Invalid/Ivalidif Imput not numeric 11  
                ' Turns on marking of fields whose input is not numeric; GetServerRunning reports
                ' this flag under code 11.
                If AnAus Then
                    glb_Show_Value_is_Valid_in_Field = True
                Else
                    glb_Show_Value_is_Valid_in_Field = False
                End If

            Case Server_Features.System_log  '/* SystemLog 12  
                If AnAus Then
                    Projekt.Sys_LOG = 1
                Else
                    Projekt.Sys_LOG = 0
                End If
            Case Server_Features.User_log  '/* User System_LOG 13  
                If AnAus Then
                    Projekt.Bedien_LOG = 1
                Else
                    Projekt.Bedien_LOG = 0
                End If
        End Select
    End Sub
    '//
    '/*******************************************************************************************************
    '//  GetServerRunning
    '//*******************************************************************************************************
    '//
    Public Function GetServerRunning(ServerNR As Integer) As Integer
        ' Uses its own integer codes, not Server_Features: 1 to 3 are the TCP servers, 4 is the
        ' WebSocket server, 15 SNMP and 14 GSM reception; the other codes return the Projekt flag
        ' directly. A stopped server, an unknown code or an exception all give 0.
        Dim ex As Exception
        Try
            Select Case ServerNR
                Case 1          '/* LORBEVEX =  1          
                    If Not TCPIPServer Is Nothing Then
                        Return 1
                    End If
                Case 2          '/* LORBEVEX = 2          
                    If Not ISO_TCPIP_Server Is Nothing Then
                        Return 1
                    End If
                Case 3          '/* LORBEVEX = 3          
                    If Not MODBUS_TCPIP_Server Is Nothing Then
                        Return 1
                    End If
                ' SNMP is reported under code 15, so callers must not pass Server_Features.SNMP
                ' here.
                Case 15
                    Try
                        If Not SNMP_Server Is Nothing Then
                            Return 1
                        End If
                    Catch ex

                    End Try
                Case 4         '/* LORBEVEX = 4  WebRemote         
                    ' Only the WebSocket server is checked; a running HTTP server alone still
                    ' reports 0.
                    If Not wsServer Is Nothing Then
                        Return 1
                    End If
                Case 6          '/*  Melde = 6         
                    Return Projekt.Melde
                Case 5          '/*  Proto = 5        
                    Return Projekt.Proto
                Case 7          '/* LORBEVEX = 7          
                    Return Projekt.Rezept
                Case 8          '/* LORBEVEX = 8          
                    Return Projekt.FB
                ' Code 9 has no statement and falls through to the final Return 0.
                Case 9          '/* LORBEVEX = 9          
                'Connection Pool Selbstverwaltung
                Case 14          '/* LORBEVEX = 14          
                    If Projekt.GSM_Empfang Then
                        Return 1
                    End If
                Case 10         '/* LORBEVEX = 10          
                    Return Projekt.PasswortVerwaltung
                Case 11         '/* LORBEVEX = 11          
                    ' CInt(True) is -1 in Visual Basic, so an enabled flag reports -1, not 1.
                    Return CInt(glb_Show_Value_is_Valid_in_Field)
                Case 12         '/* LORBEVEX = 12          
                        '/* User SYSTEM_LO1          
                    Return Projekt.Sys_LOG
                Case 13         '/* LORBEVEX = 13          
                    Return Projekt.Bedien_LOG
            End Select
        Catch ex
        End Try
        ' Reached for a stopped server, an unknown code, code 9 or any caught exception.
        Return 0
    End Function
    Private Sub Starte_HTML_Server()
        ' All settings start at defaults: no address, ports 0, input not allowed, HTTP and HTTPS
        ' enabled. Each XML element only overrides its default when present, non-empty and valid.
        Dim sHTMLWebRemoteXMLFilename As String = Nothing
        Dim cXMLDocument As Xml.XmlDocument = Nothing
        Dim cXMLRoot As Xml.XmlNode = Nothing
        Dim cXMLNode As Xml.XmlNode = Nothing
        Dim sWebSocketServerAddress As String = Nothing
        Dim URLRoot As String = Nothing
        Dim iWebSocketPort As Integer = 0
        Dim iHTTPPort As Integer = 0
        Dim bInputErlaubt As Boolean = False
        Dim bHTTPEnabled As Boolean = True
        Dim bHTTPSEnabled As Boolean = True
        Dim sr As IO.StreamReader = Nothing
        Dim iMasterSesionID As Integer = -1
        Dim sMasterSessionIDFilename As String
        Dim sMasterSessionID As String = Nothing

        '<WebRemote_Settings>
        '    <WSServer>127.0.0.1</WSServer>
        '    <WSPort>1234</WSPort>
        '    <HTTPPort>1235</HTTPPort>
        '    <HTTPEnabled>1</HTTPEnabled>
        '	<AllowInput>1</AllowInput>
        '</WebRemote_Settings>

        Try
            ' Without WebRemote.xml in the project folder no server is started and wsServer stays
            ' Nothing, so the master session ID step is skipped as well.
            sHTMLWebRemoteXMLFilename = IO.Path.Combine(m_ProjectFolder, "WebRemote.xml")
            If IO.File.Exists(sHTMLWebRemoteXMLFilename) Then
                Dim xrsSettings As New Xml.XmlReaderSettings() ' Set the validation settings.
                xrsSettings.ValidationType = Xml.ValidationType.None ' Create the XmlReader object.
                Dim xrRead As Xml.XmlReader = Xml.XmlReader.Create(sHTMLWebRemoteXMLFilename, xrsSettings)
                cXMLDocument = New Xml.XmlDocument()
                cXMLDocument.Load(xrRead)

                ' The indexer returns the first child element with that name or Nothing, so a file
                ' with a different root element starts nothing.
                cXMLRoot = cXMLDocument("WebRemote_Settings")
                If Not (cXMLRoot Is Nothing) Then
                    cXMLNode = cXMLRoot("WSServer")
                    If Not (cXMLNode Is Nothing) Then
                        If Not (cXMLNode.InnerText Is Nothing) AndAlso cXMLNode.InnerText <> String.Empty Then
                            sWebSocketServerAddress = cXMLNode.InnerText.Trim()
                        End If
                    End If

                    cXMLNode = cXMLRoot("WSPort")
                    If Not (cXMLNode Is Nothing) Then
                        If Not (cXMLNode.InnerText Is Nothing) AndAlso cXMLNode.InnerText <> String.Empty Then
                            Dim iPortNumber As Integer = 0
                            ' A port is taken only if it parses and is above 0; text such as "abc"
                            ' or "0" leaves the port at 0, which later blocks that server.
                            If IntegerTryParse(cXMLNode.InnerText, iPortNumber) Then
                                If iPortNumber > 0 Then
                                    iWebSocketPort = iPortNumber
                                End If
                            End If
                        End If
                    End If

                    cXMLNode = cXMLRoot("HTTPPort")
                    If Not (cXMLNode Is Nothing) Then
                        If Not (cXMLNode.InnerText Is Nothing) AndAlso cXMLNode.InnerText <> String.Empty Then
                            Dim iPortNumber As Integer = 0
                            If IntegerTryParse(cXMLNode.InnerText, iPortNumber) Then
                                If iPortNumber > 0 Then
                                    iHTTPPort = iPortNumber
                                End If
                            End If
                        End If
                    End If

                    cXMLNode = cXMLRoot("HTTPEnabled")
                    If Not (cXMLNode Is Nothing) Then
                        If Not (cXMLNode.InnerText Is Nothing) AndAlso cXMLNode.InnerText <> String.Empty Then
                            Dim iEna As Integer = 0
                            If IntegerTryParse(cXMLNode.InnerText, iEna) Then
                                ' Any parsed non-zero number enables HTTP, "0" disables it, and
                                ' unparsable text keeps the default True.
                                bHTTPEnabled = (iEna <> 0)
                            End If
                        End If
                    End If

                    cXMLNode = cXMLRoot("HTTPSEnabled")
                    If Not (cXMLNode Is Nothing) Then
                        If Not (cXMLNode.InnerText Is Nothing) AndAlso cXMLNode.InnerText <> String.Empty Then
                            Dim iEna As Integer = 0
                            If IntegerTryParse(cXMLNode.InnerText, iEna) Then
                                bHTTPSEnabled = (iEna <> 0)
                            End If
                        End If
                    End If

                    cXMLNode = cXMLRoot("AllowInput")
                    If Not (cXMLNode Is Nothing) Then
                        If Not (cXMLNode.InnerText Is Nothing) AndAlso cXMLNode.InnerText <> String.Empty Then
                            Dim iEna As Integer = 0
                            If IntegerTryParse(cXMLNode.InnerText, iEna) Then
                                ' Input is allowed only for a parsed value above 0; "0", negative
                                ' values and unparsable text leave it not allowed.
                                If iEna > 0 Then
                                    bInputErlaubt = (iEna <> 0)
                                End If
                            End If
                        End If
                    End If

                    If Not (sWebSocketServerAddress Is Nothing) AndAlso sWebSocketServerAddress <> String.Empty AndAlso iWebSocketPort > 0 Then
                        URLRoot = ("http://") + sWebSocketServerAddress + ":" + iWebSocketPort.ToString
                        wsServer = New WebSocketServer(iWebSocketPort, URLRoot, "ws://" + sWebSocketServerAddress + ":" + iWebSocketPort.ToString + "/chat", bHTTPSEnabled)
                        wsServer.AllowInput = bInputErlaubt
                        ' If Start throws, wsServer is cleared so GetServerRunning reports 0 for
                        ' code 4 and no master session ID is applied.
                        Try
                            wsServer.Start()
                        Catch
                            wsServer = Nothing
                        End Try
                    End If

                    ' The HTTP server is started only on its own port: WSPort 1234 with HTTPPort
                    ' 1235 starts both servers, while HTTPPort 1234 starts no HTTP server.
                    ' HTTPSEnabled is passed to both servers.
                    If (bHTTPEnabled AndAlso iHTTPPort > 0 AndAlso (iHTTPPort <> iWebSocketPort)) Then
                        httpServer = New HTTP_Server.HTTPServer(iHTTPPort, bHTTPSEnabled)
                        httpServer.StartServer()
                    End If
                End If
            End If

            ' The first line of the webcfg file, trimmed, becomes the master session ID; a missing
            ' file, an empty file or a blank line leaves the server's own value unchanged.
            If Not (wsServer Is Nothing) Then
                sMasterSessionIDFilename = IO.Path.Combine(m_ProjectFolder, "webcfg")
                If IO.File.Exists(sMasterSessionIDFilename) Then
                    sr = New IO.StreamReader(sMasterSessionIDFilename, Encoding.UTF8)
                    If Not (sr Is Nothing) Then
                        sMasterSessionID = sr.ReadLine()
                        If Not (sMasterSessionID Is Nothing) Then
                            sMasterSessionID = sMasterSessionID.Trim()
                            If sMasterSessionID <> String.Empty Then
                                wsServer.MasterSessionID = sMasterSessionID
                            End If
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            ' Any error is caught and only kept in a local string, so a failed start leaves
            ' whichever servers were already created running.
            Dim exstr As String = ex.ToString()
        Finally
            sMasterSessionID = Nothing
            URLRoot = Nothing
            sHTMLWebRemoteXMLFilename = Nothing
            cXMLDocument = Nothing
            cXMLRoot = Nothing
            cXMLNode = Nothing
            ' The reader is closed here so the webcfg file is released even when an exception
            ' occurred after it was opened.
            If (sr IsNot Nothing) Then
                sr.Close()
                sr = Nothing
            End If
        End Try
    End Sub

    Public Sub MyUnhandledExceptionEventHandler(sender As Object, args As UnhandledExceptionEventArgs)
    End Sub

    '/*****************************************************************************************************/
    '//
    '/*********************************************************************************************
    '/* VDF_Laden_Remanent
    '/*********************************************************************************************
    '/* pre          :
    '/* comment      :
    '/*********************************************************************************************
    Public Sub VDF_Laden_Remanent()
        Dim Filename As String
        ' The file name is appended without a separator, so m_ProjectFolder must already end with
        ' a path separator.
        Filename = m_ProjectFolder & "Vdf_Sav.BIN"
        Try
            If IO.File.Exists(Filename) Then
                Dim fs As System.IO.FileStream = Nothing
                Try


                    Dim content_structure As ht_ARRAY_Content_Structure


                    Dim Anzahl As Integer
                    Dim DBW As Integer, Byte2 As Byte
                    Dim cc As Byte() = New Byte(2) {}
                    fs = New System.IO.FileStream(Filename, System.IO.FileMode.Open, System.IO.FileAccess.Read)

                    ' The whole file is read into memory; the slot for entry (i, j) is at i * 512
                    ' + j * 2, because each of the 256 rows holds 256 two-byte values.
                    Anzahl = fs.Length

                    Dim Inhalt(Anzahl) As Byte
                    fs.Read(Inhalt, 0, Anzahl)


                    ' Every remanent entry gets the file's last write time as its change date, not
                    ' the time of loading.
                    Dim Lastchange As Date = System.IO.File.GetLastWriteTime(Filename)
                    For i As Short = 0 To ScriptAnzahlMax
                        For j As Short = 0 To ScriptAnzahlMax
                            ' Only entries coupled as remanent are taken from the file; all others
                            ' keep their current values. For i = 3, j = 10 the value is read from
                            ' bytes 1556 and 1557.
                            If VDF(i, j).Kopplung = ModVar.Kopplung.remanent Then
                                ' A file too short for an offset makes ToInt16 throw, which ends
                                ' the loop through the Catch below; entries handled before that
                                ' keep their loaded values.
                                DBW = BitConverter.ToInt16(Inhalt, i * 512 + j * 2)
                                VDF(i, j).Vorgabe = DBW
                                VDF(i, j).Wert = DBW
                                VDF(i, j).LastChangeDate = Lastchange
                            End If
                        Next
                    Next

                Catch ex As Exception

                Finally
                    If fs IsNot Nothing Then fs.Close()
                    fs = Nothing
                End Try
            End If

            'ARRAY
            Try
                ' This second pass runs even when Vdf_Sav.BIN is missing, and restores array
                ' variables of type 8 from one file per variable.
                For i As Short = 0 To ScriptAnzahlMax
                    For j As Short = 0 To ScriptAnzahlMax
                        If VDF(i, j).Kopplung = ModVar.Kopplung.remanent Then
                            If VDF(i, j).VariablenTyp = 8 Then

                                Dim key As String
                                ' The key is the two indices padded to three digits each: i = 3, j
                                ' = 10 gives "003010" and the file Vdf_Sav_003010.BIN.
                                key = Format(i, "000") & Format(j, "000")
                                If (ht_ARRAY.ContainsKey(key)) Then
                                    Dim content_structure As ht_ARRAY_Content_Structure = New ht_ARRAY_Content_Structure
                                    ' Array variables without an entry in ht_ARRAY are skipped,
                                    ' because there is nothing to fill.
                                    content_structure = CType(ht_ARRAY.Item(key), ht_ARRAY_Content_Structure)

                                    Dim ArrayFilename As String = m_ProjectFolder & "Vdf_Sav_" & key & ".BIN"
                                    If IO.File.Exists(ArrayFilename) Then
                                        Dim fs As System.IO.FileStream = Nothing
                                        Try
                                            Dim Anzahl As Integer
                                            Dim Byte1 As Byte, Byte2 As Byte
                                            Dim Lastchange As Date = System.IO.File.GetLastWriteTime(ArrayFilename)
                                            VDF(i, j).LastChangeDate = Lastchange
                                            fs = New System.IO.FileStream(ArrayFilename, System.IO.FileMode.Open, System.IO.FileAccess.Read)

                                            Anzahl = fs.Length

                                            Dim Inhalt(Anzahl - 1) As Byte
                                            fs.Read(Inhalt, 0, Anzahl)
                                            Dim AnzahlKanäle As Integer = 0
                                            ' Each pair of bytes becomes one array element through
                                            ' B2I; a 10-byte file fills elements 0 to 4, and the
                                            ' array must be at least that long or the Catch ends
                                            ' the fill.
                                            For k As Integer = 0 To (((Anzahl / 2) - 1))

                                                Byte1 = Inhalt(k * 2)
                                                Byte2 = Inhalt(k * 2 + 1)

                                                content_structure.INT_ARRAY(k) = B2I(Byte1, Byte2)

                                            Next
                                            content_structure.Timestamp = Lastchange
                                            ' The filled structure and its timestamp are stored
                                            ' back under the same key so ht_ARRAY holds the loaded
                                            ' values.
                                            ht_ARRAY.Item(key) = content_structure

                                        Catch ex As Exception

                                        Finally
                                            If fs IsNot Nothing Then fs.Close()
                                            fs = Nothing
                                        End Try
                                    End If
                                End If


                            End If
                        End If
                    Next
                Next
            Catch ex As Exception

            End Try

        Catch ex As Exception
            ' Only errors not caught by the inner handlers reach this message.
            MsgBox("error loading Remanent")

        End Try
    End Sub

    '/*****************************************************************************************************/
    '//
    '/*********************************************************************************************
    '/* VDF_Laden
    '/*********************************************************************************************
    '/* pre          :
    '/* comment      :
    '/*********************************************************************************************
    '/*     "/* load all Vdf variables from vdf_sav.BIN
    Public Sub VDF_Laden()
        Dim Filename As String
        ' Same file and layout as VDF_Speichern writes; m_ProjectFolder must end with a path
        ' separator.
        Filename = m_ProjectFolder & "Vdf_Sav.BIN"
        Dim fs As System.IO.FileStream = Nothing
        Try
            If IO.File.Exists(Filename) Then
                Try


                    Dim Anzahl As Integer
                    Dim DBW As Short, Byte2 As Byte

                    Dim cc As Byte() = New Byte(2) {}
                    fs = New System.IO.FileStream(Filename, System.IO.FileMode.Open, System.IO.FileAccess.Read)

                    Anzahl = fs.Length

                    Dim Inhalt(Anzahl) As Byte
                    fs.Read(Inhalt, 0, Anzahl)

                    ' Unlike VDF_Laden_Remanent, every one of the 65536 entries is loaded
                    ' regardless of its coupling, and no change date is set.
                    For i As Short = 0 To ScriptAnzahlMax
                        For j As Short = 0 To ScriptAnzahlMax
                            ' Vorgabe is read from offset i * 512 + j * 2 and Wert is copied from
                            ' it, so both hold the saved value afterwards.
                            VDF(i, j).Vorgabe = BitConverter.ToInt16(Inhalt, i * 512 + j * 2)
                            VDF(i, j).Wert = VDF(i, j).Vorgabe
                        Next
                    Next

                Catch ex As Exception

                Finally
                    If fs IsNot Nothing Then fs.Close()
                    fs = Nothing
                End Try
            End If

        Catch ex As Exception
            ' The file name is passed to the error handler so the report names the file involved.
            Dim customErrHandler As New CFehlerVariablen
            customErrHandler.VariableHinzufügen("FilenameB", Filename)
            CFehlerBehandlung.FehlerBehandeln(ex, "modGlobal:VDF_Laden", customErrHandler, True, False)

        End Try

    End Sub

    '/*****************************************************************************************************/
    '//
    '/*********************************************************************************************
    '/* VDF_Speichern
    '/*********************************************************************************************
    '/* pre          :
    '/* comment      :
    '/*********************************************************************************************
    '/*     "/* save all vdf values to file vdf_sav.BIN
    Public Sub VDF_Speichern()
        Dim Filename As String
        Filename = m_ProjectFolder & "Vdf_Sav.BIN"
        Dim fs As System.IO.FileStream = Nothing

        Try

            Dim DBW As Short
            Dim cc As Byte() = New Byte(2) {}

            ' FileMode.Create replaces any existing file, so a failure part-way leaves a shortened
            ' file that the loaders cannot fully read.
            fs = New System.IO.FileStream(Filename, System.IO.FileMode.Create, System.IO.FileAccess.Write)

            For i As Short = 0 To ScriptAnzahlMax
                For j As Short = 0 To ScriptAnzahlMax
                    ' Only the first two bytes of each value are written, in row-major order (i
                    ' outer, j inner), so entry (i, j) lands at i * 512 + j * 2. This is the
                    ' offset both loaders read with BitConverter.ToInt16.
                    cc = BitConverter.GetBytes(VDF(i, j).Wert)
                    fs.Write(cc, 0, 2)
                Next
            Next

        Catch ex As Exception
            Dim customErrHandler As New CFehlerVariablen
            customErrHandler.VariableHinzufügen("FilenameB", Filename)
            CFehlerBehandlung.FehlerBehandeln(ex, "modGlobal:VDF_Sichern", customErrHandler, True, False)

        Finally
            If fs IsNot Nothing Then
                fs.Close()
            End If
            fs = Nothing

        End Try

    End Sub
    '/*********************************************************************************************
    '/* Bearbeite_ScriptTimer
    '/*********************************************************************************************
    '/* pre          :   in_to_Bool.counter for timer   dim   ScriptTimer, SystemTimer, PV_Struct 
    '/* comment      :
    '/*********************************************************************************************
    Private Sub Bearbeite_ScriptTimer()
        ' Runs through all script timers; a Counter above 0 means the timer is active and 0 means
        ' stopped. Real-time timers fire by timestamp, tick timers by counting whole seconds. When
        ' a timer fires, one bit of its VDF value is set, or cleared if the timer is inverted, and
        ' written back through SchreibePV16.
        Dim idx As Integer
        Dim Dat As DateTime
        Dim Wert As Int16, _Wert As Int16
        Try
            ' The seconds marker is taken once per pass, so every tick timer counts down once a second.
            Dim Sekunde As Integer = Date.Now.Second, NeueSekunde As Boolean = (pTimerseconds <> Sekunde)
            ' pTimerseconds keeps the second seen on the previous pass, so NeueSekunde is True
            ' only on the first pass after the clock's second changes.
            pTimerseconds = Sekunde

            For idx = 0 To ScriptTimer.Length - 1
                ' Timers with Counter 0 or below are skipped entirely.
                If ScriptTimer(idx).Counter > 0 Then
                    '/* Timer laeuft       
                    If ScriptTimer(idx).isRealTimer Then
                        '/* Realtime Clock ist nicht vom Scanntime des Es abhängig
                        Dat = GetNow()
                        '/****************************************************************************************
                        '/* falls die fire Time schon abgelaufen ist einstippeln 
                        If DateTime.Now > ScriptTimer(idx).Fire_TimeStamp Then
                            ' Once the fire time has passed, the bit given by PV.Offset is set, or
                            ' cleared for inverted timers, and Counter is reset to 0 so the timer
                            ' fires only once.
                            Wert = VDF(ScriptTimer(idx).PV.GR, ScriptTimer(idx).PV.PV).Wert
                            If ScriptTimer(idx).Inverted Then
                                Wert = ClearBit16(Wert, ScriptTimer(idx).PV.Offset)
                            Else
                                Wert = SetBit16(Wert, ScriptTimer(idx).PV.Offset)
                            End If
                            SchreibePV16(Wert, ScriptTimer(idx).PV, -1)
                            ScriptTimer(idx).Counter = 0
                        End If

                        '/* falls die Create Time schon abgelaufen ist löchen    oder eben nie anspringen Zeitstempel (create + 1 minute)  
                        If ScriptTimer(idx).Create_TimeStamp > Dat.AddMinutes(1) Then
                            ' A create timestamp more than a minute ahead of the current time
                            ' stops the timer with its bit set, whether or not it is inverted.
                            _Wert = VDF(ScriptTimer(idx).PV.GR, ScriptTimer(idx).PV.PV).Wert
                            _Wert = SetBit16(_Wert, ScriptTimer(idx).PV.Offset)
                            SchreibePV16(_Wert, ScriptTimer(idx).PV, -1)
                            ScriptTimer(idx).Counter = 0
                        End If

                    Else
                        '/*****************************************************************************************
                        '/* Tick - Timer werden mit jedem Thread der Im modThread.vb laeuft aktualisiert
                        '/*****************************************************************************************
                        If NeueSekunde Then
                            ' Counts down once per new second and fires at 1 or less: a Counter of
                            ' 3 goes to 2, then to 1 and fires, so it fires on the second new
                            ' second; a Counter of 1 fires on the first.
                            ScriptTimer(idx).Counter -= 1
                            If ScriptTimer(idx).Counter <= 1 Then
                                If idx > 1 Then
                                End If
                                Wert = VDF(ScriptTimer(idx).PV.GR, ScriptTimer(idx).PV.PV).Wert
                                If ScriptTimer(idx).Inverted Then
                                    Wert = ClearBit16(Wert, ScriptTimer(idx).PV.Offset)
                                Else
                                    Wert = SetBit16(Wert, ScriptTimer(idx).PV.Offset)
                                End If
                                SchreibePV16(Wert, ScriptTimer(idx).PV, -1)
                                ' Resetting to 0 marks the timer as stopped so it is skipped on
                                ' later passes.
                                ScriptTimer(idx).Counter = 0
                            End If
                        End If
                    End If
                End If
            Next

        Catch ex As Exception
            ' Any error stops the rest of this pass and is written to the system log with code 98.
            SysLog(98, "ERR SCRIPT_TIMER:" & ex.ToString, 0, 0, "", "", "", "")
        End Try

    End Sub

End Module
