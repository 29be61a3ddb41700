' Talks to a controller over EtherNet/IP: it opens a TCP connection, registers an encapsulation
' session and sends CIP requests wrapped in unconnected SendRRData frames. Connected registers the
' session and then pages through the symbol class 0x6B to fill TagDictionary with each tag's
' instance ID and type. For structure tags it also fetches the member layout from template class
' 0x6C. Read and Write look tags up in that cache, so Connected must succeed first, and dotted
' names and structure tags go to the structure routines. Values travel as arrays of 16-bit words,
' with wider values split low word first, and failures are reported through the ErrorMessage event
' rather than thrown.
Imports System.Net.Sockets
Imports System.Text


''' <summary>
''' Holds one TCP connection and one session at a time in Client, Stream and sessionID. Every
''' request method writes one frame and then reads its reply from the same Stream, so calls on one
''' instance must not overlap.
''' </summary>
Public Class AB_Logix5000_EIP

    ''' <summary>
    ''' One entry of a structure template's member table. ReadStructureConfiguration fills it from 8
    ''' bytes per member plus a zero-terminated name.
    ''' </summary>
    Public Structure StructureMember
        ''' <summary>
        ''' For BOOL members (type 0xC1), ReadStructure uses this as the bit number inside the byte
        ''' at Offset.
        ''' </summary>
        Public ArrayCount As Short
        ''' <summary>
        ''' The CIP elementary type code, compared against the codes listed in GetDataTypeSize and
        ''' the Select Cases of the read and write routines.
        ''' </summary>
        Public DataType As Short
        ''' <summary>
        ''' Byte position of the member inside one structure instance's data.
        ''' </summary>
        Public Offset As Integer
        Public Name As String
    End Structure
    ''' <summary>
    ''' Cached description of one controller tag, stored in TagDictionary under its name. Being a
    ''' Structure, it is copied on every lookup, so an edited copy must be written back into the
    ''' dictionary.
    ''' </summary>
    Public Structure Tag_Struct
        ''' <summary>
        ''' Symbol instance number in class 0x6B; every request for this tag puts its low two bytes
        ''' into bytes 6-7 of the request path.
        ''' </summary>
        Public InstanceID As Integer
        ''' <summary>
        ''' Type and Type2 are the low and high bytes of the 16-bit symbol type. Bit 0x80 of Type2
        ''' marks a structure, and then Type plus the low four bits of Type2 select the template
        ''' instance.
        ''' </summary>
        Public Type As Byte
        Public Type2 As Byte
        ''' <summary>
        ''' Only set for structure tags. The array has MemberCount + 1 entries, and entry 0 is given
        ''' a name but no type or offset.
        ''' </summary>
        Public StructureConfiguration() As StructureMember
        Public StructureMemberCount As Integer
        ''' <summary>
        ''' Bytes per structure instance; ReadStructure uses it to step from one array element to
        ''' the next in the reply.
        ''' </summary>
        Public StructureDataSize As Integer
        ''' <summary>
        ''' Maps a member name to its type code. ReadStructure and WriteStructure use it to size and
        ''' encode access to a single member.
        ''' </summary>
        Public MemberDict As Dictionary(Of String, Integer)
        ''' <summary>
        ''' Number of 16-bit words one structure instance takes in ReadStructure's whole-structure
        ''' output. All BOOL members share one word, and every other member takes its size in words,
        ''' with a minimum of one.
        ''' </summary>
        Public CountInt16Values As Integer
    End Structure
    ''' <summary>
    ''' 0 means no registered session; Connected uses this to choose between registering a new
    ''' session and probing the existing one.
    ''' </summary>
    Dim sessionID As UInt32 = 0
    Dim Client As TcpClient
    Dim Stream As NetworkStream
    ''' <summary>
    ''' Filled by GetInstanceAttributeListService; the keys are tag names exactly as the controller
    ''' returns them.
    ''' </summary>
    Public TagDictionary As New Dictionary(Of String, Tag_Struct)
    ''' <summary>
    ''' StatusMessage carries progress text. ErrorMessage carries failures with an errorCode, which
    ''' is either a CIP status byte or a local code such as 404, 206 or 750.
    ''' </summary>
    Public Event StatusMessage As EventHandler(Of ErrorMessageEventArgs)
    Public Event ErrorMessage As EventHandler(Of ErrorMessageEventArgs)
    ''' <summary>
    ''' Encapsulation command codes. getEncapsulationHeader writes the value into the first two
    ''' bytes of every frame.
    ''' </summary>
    Private Enum EIP_Commands As Integer
        NOP = 0
        ListServices = &H4
        ListIdentity = &H63
        ListInterfaces = &H64
        RegisterSession = &H65
        UnregisterSession = &H66
        SendRRData = &H6F
        SendUnitData = &H70
        IndicateStatus = &H72
        Cancel = &H73
    End Enum
    ''' <summary>
    ''' Returns 0 while no session is registered.
    ''' </summary>
    Public ReadOnly Property SessionHandle As Integer
        Get
            Return sessionID
        End Get
    End Property
    ''' <summary>
    ''' Turns a status number into text. Callers pass both encapsulation status values and the CIP
    ''' general status byte from reply offset 42, so one table serves both.
    ''' </summary>
    Public Function GetStatusMessage(status As Integer) As String
        Select Case status
            Case 0
                Return "success"
            Case 1
                Return "The sender issued an invalid or unsupported encapsulation command"
            Case 2
                Return "Insufficient memory resources in the receiver to handle the command"
            Case 3
                Return "Poorly formed or incorrect data in the data portion of the encapsulation message"
            Case 4
                Return "A syntax error was detected decoding the Request Path."
            Case 5
                Return "Request Path destination unknown: probably instance number is not present"
            Case 19
                Return "Insufficient Request Data: Data too short for expected parameters."
            Case 38
                Return "The Request Path Size received was shorter or longer than expected."
            Case 100
                Return "invalid session handle"
            Case 101
                Return "invalid message length"
            Case 105
                Return "Unsupported encapsulation protocol revision"
            Case 255
                Return "Number of Elements or Byte Offset is beyond the end of the requested tag"
            ' Any value not listed above, including 6, is reported by its number.
            Case Else
                Return "Unknown Error Code: " & status
        End Select
    End Function
    ''' <summary>
    ''' Builds the fixed 24-byte encapsulation header. It holds the command (bytes 0-1), the length
    ''' of the data after the header (2-3), the session handle (4-7), the status (8-11), the sender
    ''' context (12-19) and the options (20-23). Each field is written with BitConverter in the host
    ''' byte order, which is little-endian on x86/x64 as the protocol expects.
    ''' </summary>
    Private Function getEncapsulationHeader(Command As EIP_Commands, length As UInt16, SessionHandle As UInt32, Status As UInt32, SenderContext As Byte(), options As UInt32) As Byte()
        Dim EIPMessage(23) As Byte
        ' The command widens to a 4-byte Integer, and only its low two bytes are used.
        Dim CommandBytes As Byte() = BitConverter.GetBytes(Command)
        EIPMessage(0) = CommandBytes(0)
        EIPMessage(1) = CommandBytes(1)
        Dim lengthbytes As Byte() = BitConverter.GetBytes(length)
        EIPMessage(2) = lengthbytes(0)
        EIPMessage(3) = lengthbytes(1)
        Dim SessionHandleBytes As Byte() = BitConverter.GetBytes(SessionHandle)
        EIPMessage(4) = SessionHandleBytes(0)
        EIPMessage(5) = SessionHandleBytes(1)
        EIPMessage(6) = SessionHandleBytes(2)
        EIPMessage(7) = SessionHandleBytes(3)
        Dim StatusBytes As Byte() = BitConverter.GetBytes(Status)
        EIPMessage(8) = StatusBytes(0)
        EIPMessage(9) = StatusBytes(1)
        EIPMessage(10) = StatusBytes(2)
        EIPMessage(11) = StatusBytes(3)
        ' SenderContext must have at least eight bytes. Every caller passes a fresh zeroed array,
        ' so replies echo zeros here.
        EIPMessage(12) = SenderContext(0)
        EIPMessage(13) = SenderContext(1)
        EIPMessage(14) = SenderContext(2)
        EIPMessage(15) = SenderContext(3)
        EIPMessage(16) = SenderContext(4)
        EIPMessage(17) = SenderContext(5)
        EIPMessage(18) = SenderContext(6)
        EIPMessage(19) = SenderContext(7)
        Dim OptionsBytes As Byte() = BitConverter.GetBytes(options)
        EIPMessage(20) = OptionsBytes(0)
        EIPMessage(21) = OptionsBytes(1)
        EIPMessage(22) = OptionsBytes(2)
        EIPMessage(23) = OptionsBytes(3)
        Return EIPMessage
    End Function
    ''' <summary>
    ''' Wraps a CIP request as SendRRData command-specific data. It writes a zero interface handle
    ''' (bytes 0-3), a zero timeout (4-5) and an item count of 2. Then come a null address item
    ''' (type 0, length 0) and an unconnected data item of type 0x00B2 carrying the CIP message
    ''' length and the message itself. The result is 16 bytes longer than CIPMessage, so with the
    ''' 24-byte header in front a reply's CIP data starts at byte 40, which is why every parser here
    ''' begins at Pos = 40.
    ''' </summary>
    Private Function getCommandSpecificData(CIPMessage As Byte()) As Byte()
        Dim EIPMessage(0 + 16 + CIPMessage.Length - 1) As Byte
        EIPMessage(0) = &H0
        EIPMessage(1) = &H0
        EIPMessage(2) = &H0
        EIPMessage(3) = &H0
        EIPMessage(4) = &H0
        EIPMessage(5) = &H0
        EIPMessage(6) = &H2
        EIPMessage(7) = &H0
        EIPMessage(8) = &H0
        EIPMessage(9) = &H0
        EIPMessage(10) = &H0
        EIPMessage(11) = &H0
        EIPMessage(12) = &HB2
        EIPMessage(13) = &H0
        ' Only the low two bytes of the Int32 length are kept; a 14-byte request gives 0x0E 0x00,
        ' and the whole frame is then 24 + 30 = 54 bytes.
        Dim sizebytes As Byte() = BitConverter.GetBytes(CIPMessage.Length)
        EIPMessage(14) = sizebytes(0)
        EIPMessage(15) = sizebytes(1)
        CIPMessage.CopyTo(EIPMessage, 16)
        Return EIPMessage
    End Function

    ''' <summary>
    ''' Byte size of a CIP elementary type code, or 0 for anything else, including structure types.
    ''' Callers scale word counts and offsets by this size, and ReadStructure divides by it, so a
    ''' member type outside this list ends in its caught error 206.
    ''' </summary>
    Public Function GetDataTypeSize(TagType As Byte) As Byte
        Select Case TagType
            ' The decimal codes equal 0xC1, 0xC2, 0xC3, 0xC4, 0xCA, 0xD3 and 0xC5, the hex values
            ' matched in the read and write routines.
            Case 193 'BOOL
                Return 1
            Case 194 'Byte
                Return 1
            Case 195 'Integer16
                Return 2
            Case 196 'DInt
                Return 4
            Case 202 'DWord
                Return 4
            Case 211 'Real4
                Return 4
            Case 197 'Integer64
                Return 8
            Case Else
                Return 0
        End Select
    End Function

    ''' <summary>
    ''' Connects the TCP client, sends a RegisterSession request and returns the session handle from
    ''' the reply header, or 0 on any failure. CallPos records how far the method got, and the outer
    ''' catch reports errorCode 405 + CallPos. For example, a failing Stream.Read after CallPos 5
    ''' gives 410, while a failed connect is reported as 404 by the inner catch.
    ''' </summary>
    Private Function RegisterSession(IP As String, port As Integer) As UInt32
        Dim newSessionID As UInt32 = 0
        Dim e As New ErrorMessageEventArgs


        Dim CallPos As Integer = 0
        Try
            Try
                Client = New TcpClient(IP, port)
                CallPos = 1
                Stream = Client.GetStream
                CallPos = 2
            Catch ex As Exception
                e.message = "Connecting to " & IP & ":" & port & " failed"
                e.errorCode = 404
                RaiseEvent ErrorMessage(Me, e)
                Return 0
            End Try
            Dim ev As New ErrorMessageEventArgs
            ev.message = "Socket connected to " & IP & ":" & port
            RaiseEvent StatusMessage(Me, ev)

            Dim EIPMessage(0 + 23 + 4) As Byte
            Dim SenderContext(7) As Byte
            EIPMessage = getEncapsulationHeader(EIP_Commands.RegisterSession, 4, 0, 0, SenderContext, 0)
            CallPos = 3
            ' The header comes back 24 bytes long, and ReDim Preserve grows it to the 28 bytes
            ' announced by the length 4, keeping the header and zeroing the new bytes. Byte 24 = 1
            ' makes the 16-bit protocol version at bytes 24-25 equal 1, and bytes 26-27 stay 0 as
            ' the option flags.
            ReDim Preserve EIPMessage(27)
            EIPMessage(24) = 1
            CallPos = 4
            Stream.Write(EIPMessage, 0, EIPMessage.Length)
            CallPos = 5
            ev.message = "Try fetching Session ID for " & IP & ":" & port
            RaiseEvent StatusMessage(Me, ev)
            ' The reply is taken from a single Read into this 1001-byte buffer.
            Dim ReceiveBuffer(0 + 1000) As Byte
            Dim bytesReceived As Integer = Stream.Read(ReceiveBuffer, 0, ReceiveBuffer.Length)
            CallPos = 6
            ' A full reply is the 24-byte header plus the 4-byte version and options echo, 28
            ' bytes, so more than 27 bytes must arrive before the handle is read.
            If bytesReceived > 27 Then
                CallPos = 7
                ' The session handle sits in header bytes 4-7 of the reply.
                newSessionID = BitConverter.ToUInt32(ReceiveBuffer, 4) 'RegSession gefunden
                CallPos = 8
                ev.message = "Connected to " & IP & ":" & port & " with SessionHandle: " & newSessionID
                RaiseEvent StatusMessage(Me, ev)
            Else
                CallPos = 9
                e.message = "Register Session: Number of received Bytes below Limit"
                e.errorCode = 406
                RaiseEvent ErrorMessage(Me, e)
            End If

        Catch ex As Exception
            Dim e2 As New ErrorMessageEventArgs

            e2.message = "Register Session for " & IP & ":" & port & " failed"
            e2.errorCode = 405 + CallPos
            RaiseEvent ErrorMessage(Me, e2)
        End Try

        Return newSessionID

    End Function
    ''' <summary>
    ''' Sends an UnregisterSession header with no data, reads any pending reply and closes Stream
    ''' and Client. Send errors are ignored, and the result is always True. sessionID keeps its
    ''' value, so a later Connected call takes its probe branch; that probe's write to the closed
    ''' stream fails and leads to a fresh registration.
    ''' </summary>
    Private Function UnregisterSession(SessionHandle As UInt32) As Boolean

        Try
            Dim EIPMessage() As Byte
            Dim SenderContext(7) As Byte
            EIPMessage = getEncapsulationHeader(EIP_Commands.UnregisterSession, 0, SessionHandle, 0, SenderContext, 0)
            Stream.Write(EIPMessage, 0, EIPMessage.Length)

            If Stream.DataAvailable > 0 Then
                Dim RecBuffer(500) As Byte
                Stream.Read(RecBuffer, 0, 500)
            End If

        Catch ex As Exception

        End Try

        Stream.Close()
        Client.Close()

        Return True
    End Function
    ''' <summary>
    ''' Pages through the controller's symbol table with CIP service 0x55 on class 0x6B, starting at
    ''' StartInstanceID, and records each returned name, instance ID and type in TagDictionary.
    ''' Structure types trigger a template read for that tag through ReadStructureConfiguration on
    ''' the same Stream, so those requests run in between pages. A reply status of 6 makes the
    ''' method call itself from the highest instance seen plus one. The return value is always
    ''' False; the outcome shows in TagDictionary and the events.
    ''' </summary>
    Private Function GetInstanceAttributeListService(Optional StartInstanceID As UInt16 = 0) As Boolean
        Dim CIPMessage(13) As Byte
        CIPMessage(0) = &H55 'Get_Instance_Attribute_List
        ' Path size is 3 words: 0x20 0x6B selects the class, and 0x25 0x00 is followed by the
        ' 16-bit instance in bytes 6-7, which stays 0 for the first page.
        CIPMessage(1) = &H3
        CIPMessage(2) = &H20
        CIPMessage(3) = &H6B 'Class
        CIPMessage(4) = &H25
        If StartInstanceID <> 0 Then 'InstanceID
            Dim instanceID As Byte() = BitConverter.GetBytes(StartInstanceID)
            CIPMessage(6) = instanceID(0)
            CIPMessage(7) = instanceID(1)
        End If

        ' Bytes 8-9 hold the attribute count 2, and bytes 10-11 and 12-13 name attributes 1 and 2.
        ' The parser below reads these back as a name and a 16-bit type per instance.
        CIPMessage(8) = &H2 'AttributeList... #2
        CIPMessage(10) = &H1 ' Name =1
        CIPMessage(12) = &H2 'Rückgabe2


        Dim CommandSpecificData() As Byte = getCommandSpecificData(CIPMessage)

        ' The header length field counts only the command-specific data, not the 24 header bytes.
        Dim length As UInt16 = CommandSpecificData.Length
        Dim SenderContext(7) As Byte
        Dim EIPMessage() As Byte = getEncapsulationHeader(EIP_Commands.SendRRData, length, sessionID, 0, SenderContext, 0)
        Dim buffer(0 + CommandSpecificData.Length + EIPMessage.Length - 1) As Byte
        EIPMessage.CopyTo(buffer, 0)
        CommandSpecificData.CopyTo(buffer, 24)

        Stream.Write(buffer, 0, buffer.Length)
        ' Polls DataAvailable up to 500 times with a 1 ms sleep, so the wait lasts at least about
        ' half a second and longer where timer resolution is coarse. If nothing arrives, the
        ' method ends without raising an event.
        Dim timeout As Short = 0
        While (Not Stream.DataAvailable And timeout < 500)
            timeout += 1
            Threading.Thread.Sleep(1)
        End While
        If Stream.DataAvailable Then
            ' Only one Read of at most 601 bytes is made, so a page is parsed from whatever that
            ' call returned.
            Dim responsebytes(0 + 600) As Byte
            Dim length2 As Integer = Stream.Read(responsebytes, 0, responsebytes.Length)

            Dim Pos As Short = 0 + 40 'Command-Echo of Failure


            If length2 > 23 Then
                ' Bytes 40-41 hold the reply service and a zero byte, which read together give
                ' 0xD5: the request 0x55 with the reply bit 0x80. Bytes 42-43 hold the general
                ' status and the extended status size, and these are read together as Result.
                Dim InstanceID As UInt16 = BitConverter.ToUInt16(responsebytes, 0 + Pos)
                Dim Result As UInt16 = BitConverter.ToUInt16(responsebytes, 2 + Pos)
                Dim NextInstanceID As UInt32 = 0

                'SET TAG_LIST
                If InstanceID = &HD5 Then
                    ' Each entry holds a 4-byte instance ID, a 2-byte name length, the name and a
                    ' 2-byte type, 8 + length bytes in all, starting at TagPos + 4. For "Motor" at
                    ' TagPos 40, the ID is at 44, the length at 48, the name at 50-54 and the type
                    ' at 55-56. TagPos then moves to 53, so the next ID is read at 57.
                    Dim TagPos As Integer = Pos
                    While ((TagPos + 10 < length2))
                        Try

                            Dim uniqueInstanceID As Integer = BitConverter.ToInt32(responsebytes, 4 + TagPos)
                            Dim tagnamelength As UInt16 = BitConverter.ToUInt16(responsebytes, 8 + TagPos)
                            Dim tagname As String = Encoding.Default.GetString(responsebytes, 10 + TagPos, tagnamelength)
                            Dim DataType As UInt16 = BitConverter.ToUInt16(responsebytes, 10 + tagnamelength + TagPos)
                            TagPos = 12 + tagnamelength + TagPos - 4


                            ' Keeps the largest instance ID on this page as the resume point for
                            ' the next page.
                            If uniqueInstanceID > NextInstanceID Then NextInstanceID = uniqueInstanceID

                            Dim DataTypeBytes() As Byte = BitConverter.GetBytes(DataType)

                            Dim dictTag As Tag_Struct = Nothing

                            ' A known tag is only refreshed when its instance ID changed. The
                            ' edited copy is stored back at the end of this block because
                            ' Tag_Struct is a value type.
                            If TagDictionary.TryGetValue(tagname, dictTag) Then
                                If dictTag.InstanceID <> uniqueInstanceID Then
                                    dictTag.InstanceID = uniqueInstanceID
                                    dictTag.Type = DataTypeBytes(0)
                                    dictTag.Type2 = DataTypeBytes(1)
                                    ' Bit 0x80 of the high type byte marks a structure, and its
                                    ' member table is fetched right away over the same connection.
                                    If DataTypeBytes(1) And &H80 Then
                                        'is structure
                                        Dim memberdict As New Dictionary(Of String, Integer)
                                        dictTag.StructureConfiguration = ReadStructureConfiguration(dictTag.StructureMemberCount, DataTypeBytes(0), DataTypeBytes(1), dictTag.StructureDataSize, memberdict, dictTag.CountInt16Values)
                                        dictTag.MemberDict = memberdict
                                    End If

                                    TagDictionary(tagname) = dictTag
                                End If

                            Else 'new tag
                                ' dictTag still holds the defaults from the failed TryGetValue, so
                                ' every field not set here stays zero or Nothing.
                                dictTag.InstanceID = uniqueInstanceID
                                dictTag.Type = DataTypeBytes(0)
                                dictTag.Type2 = DataTypeBytes(1)
                                If DataTypeBytes(1) And &H80 Then
                                    'is structure
                                    Dim memberdict As New Dictionary(Of String, Integer)
                                    dictTag.StructureConfiguration = ReadStructureConfiguration(dictTag.StructureMemberCount, DataTypeBytes(0), DataTypeBytes(1), dictTag.StructureDataSize, memberdict, dictTag.CountInt16Values)
                                    dictTag.MemberDict = memberdict
                                End If

                                TagDictionary.Add(tagname, dictTag)


                            End If


                        Catch ex As Exception

                        End Try
                    End While
                End If

                ' Status 6 means the reply was cut short and more instances remain; the next page
                ' starts after the highest ID seen on this one.
                If Result = 6 Then
                    GetInstanceAttributeListService(NextInstanceID + 1)
                End If

                If Result = 0 Then
                    Dim ev As New ErrorMessageEventArgs
                    ev.message = "Read all available Tags, count: " & TagDictionary.Count
                    RaiseEvent StatusMessage(Me, ev)
                Else

                    Dim ev As New ErrorMessageEventArgs
                    ev.message = "Error reading available Tags: " & GetStatusMessage(Result) & " (" & Result & ")"
                    ev.errorCode = Result
                    RaiseEvent ErrorMessage(Me, ev)
                End If
            End If

        End If

        Return False

    End Function

    ''' <summary>
    ''' Reads one structure template from class 0x6C in two requests: Get_Attribute_List for the
    ''' sizes, member count and handle, then Read_Template for the member table and names. Results
    ''' come back through the return value and the ByRef arguments. Count gets the member count,
    ''' StructureSize the bytes per instance and MemberDict one name-to-type entry per member, while
    ''' CountInt16Values is added to. On failure the method raises ErrorMessage 750 and returns
    ''' Nothing.
    ''' </summary>
    Private Function ReadStructureConfiguration(ByRef Count As Integer, T1 As Byte, T2 As Byte, ByRef StructureSize As Integer, ByRef MemberDict As Dictionary(Of String, Integer), ByRef CountInt16Values As Integer) As StructureMember()

        ' The template instance is Type plus the low four bits of Type2 times 256, that is, the
        ' low 12 bits of the symbol type. For Type 0x34 and Type2 0x8F this gives 0x34 + 0xF00 =
        ' 0xF34.
        Dim StructureHash As UInt16 = T1
        If T2 And &H1 Then
            StructureHash += &H100
        End If
        If T2 And &H2 Then
            StructureHash += &H200
        End If
        If T2 And &H4 Then
            StructureHash += &H400
        End If
        If T2 And &H8 Then
            StructureHash += &H800
        End If
        Dim StructureHash_int As Integer = StructureHash


        Dim CIPMessage(0 + 17) As Byte
        CIPMessage(0) = &H3 'Get_Attribute_List
        CIPMessage(1) = &H3
        CIPMessage(2) = &H20
        CIPMessage(3) = &H6C 'Class
        CIPMessage(4) = &H25 '

        If StructureHash_int Then 'Read StructureConfiguration
            Dim instanceID As Byte() = BitConverter.GetBytes(StructureHash_int)
            CIPMessage(6) = instanceID(0)
            CIPMessage(7) = instanceID(1)
        End If


        ' Bytes 8-9 give an attribute count of 4, and bytes 10-17 request attributes 4, 5, 2 and 1
        ' in that order, which fixes the reply offsets parsed below.
        CIPMessage(8) = &H4 'service data length
        CIPMessage(9) = 0
        CIPMessage(10) = 4 '32Bit Array Size
        CIPMessage(12) = 5 '64Bit Array Size
        CIPMessage(14) = 2 '32Bit Array Size
        CIPMessage(16) = 1 'Rückgabe2


        Dim CommandSpecificData() As Byte = getCommandSpecificData(CIPMessage)
        Dim length As UInt16 = CommandSpecificData.Length

        Dim SenderContext(7) As Byte
        Dim EIPMessage() As Byte = getEncapsulationHeader(EIP_Commands.SendRRData, length, sessionID, 0, SenderContext, 0)
        Dim buffer(0 + CommandSpecificData.Length + EIPMessage.Length - 1) As Byte
        EIPMessage.CopyTo(buffer, 0)
        CommandSpecificData.CopyTo(buffer, 24)
        Stream.Write(buffer, 0, buffer.Length)
        Dim timeout As Integer = 0
        While (Not Stream.DataAvailable And timeout < 500)
            timeout += 1
            Threading.Thread.Sleep(1)
        End While
        If Stream.DataAvailable Then
            Dim responsebytes(0 + 600) As Byte
            Dim length2 As Integer = Stream.Read(responsebytes, 0, responsebytes.Length)

            Dim Pos As Short = 0 + 40 'Command-Echo of Failure


            If length2 > 23 Then
                Dim Result1 As Byte = responsebytes(0 + Pos)
                Dim Result2 As Byte = responsebytes(2 + Pos)
                If Result2 = 0 Or Result2 = 6 Then

                    ' Each attribute comes back as ID, status and value, in request order. The
                    ' definition size is the 4 bytes at 50, the structure size the 4 bytes at 58,
                    ' the member count the 2 bytes at 66 and the handle the 2 bytes at 72.
                    Dim AttributeCount As Byte = BitConverter.ToUInt16(responsebytes, 4 + Pos)
                    Dim DefinitionSizeID As Integer = BitConverter.ToUInt16(responsebytes, 6 + Pos)
                    Dim DefinitionSizeStatus As Integer = BitConverter.ToUInt16(responsebytes, 8 + Pos)
                    Dim DefinitionSize As Integer = BitConverter.ToUInt32(responsebytes, 10 + Pos)
                    Dim StructureSizeID As Integer = BitConverter.ToUInt16(responsebytes, 14 + Pos)
                    Dim StructureSizeStatus As Integer = BitConverter.ToUInt16(responsebytes, 16 + Pos)
                    Dim StructureSizeBytes As Integer = BitConverter.ToUInt32(responsebytes, 18 + Pos)
                    Dim MemberCountID As Integer = BitConverter.ToUInt16(responsebytes, 22 + Pos)
                    Dim MemberCountStatus As Integer = BitConverter.ToUInt16(responsebytes, 24 + Pos)
                    Dim MemberCount As Integer = BitConverter.ToUInt16(responsebytes, 26 + Pos)
                    Dim HandleID As Integer = BitConverter.ToUInt16(responsebytes, 28 + Pos)
                    Dim HandleStatus As Integer = BitConverter.ToUInt16(responsebytes, 30 + Pos)
                    Dim StructureHandle As Integer = BitConverter.ToUInt16(responsebytes, 32 + Pos)

                    ' Sized MemberCount + 1. Types and offsets are filled below for entries 1 to
                    ' MemberCount - 1, and names for entries 0 to MemberCount - 1.
                    Dim StructureMembers(MemberCount) As StructureMember

                    CIPMessage = New Byte(0 + 13) {}
                    CIPMessage(0) = &H4C 'Read_Template
                    CIPMessage(1) = &H3
                    CIPMessage(2) = &H20
                    CIPMessage(3) = &H6C 'Class
                    CIPMessage(4) = &H25

                    If StructureHash_int Then 'Read StructureConfiguration
                        Dim instanceID As Byte() = BitConverter.GetBytes(StructureHash_int)
                        CIPMessage(6) = instanceID(0)
                        CIPMessage(7) = instanceID(1)
                    End If

                    CIPMessage(8) = &H0 'Byte Offset
                    CIPMessage(9) = &H0
                    CIPMessage(10) = &H0
                    CIPMessage(11) = &H0

                    ' DefinitionSize counts 32-bit words, so times 4 gives bytes, less 23; a
                    ' definition size of 20 asks for 57 bytes. Only the low two bytes of the
                    ' result go into the request.
                    Dim DataLength As Byte() = BitConverter.GetBytes(DefinitionSize * 4 - 23)
                    CIPMessage(12) = DataLength(0) 'Data Length
                    CIPMessage(13) = DataLength(1)

                    Dim CommandSpecificData2() As Byte = getCommandSpecificData(CIPMessage)
                    length = CommandSpecificData2.Length


                    Dim EIPMessage2() As Byte = getEncapsulationHeader(EIP_Commands.SendRRData, length, sessionID, 0, SenderContext, 0)
                    Dim buffer2(0 + CommandSpecificData2.Length + EIPMessage2.Length - 1) As Byte
                    EIPMessage2.CopyTo(buffer2, 0)
                    CommandSpecificData2.CopyTo(buffer2, 24)
                    Stream.Write(buffer2, 0, buffer2.Length)
                    timeout = 0
                    While (Not Stream.DataAvailable And timeout < 500)
                        timeout += 1
                        Threading.Thread.Sleep(1)
                    End While
                    If Stream.DataAvailable Then
                        responsebytes = New Byte(0 + 600) {}
                        length2 = Stream.Read(responsebytes, 0, responsebytes.Length)

                        Pos = 0 + 40 'Command-Echo of Failure


                        If length2 > 23 Then

                            Try


                                Result1 = responsebytes(0 + Pos)
                                Result2 = responsebytes(2 + Pos)

                                Dim FoundRealStructureMember As Boolean = False

                                ' The member table starts at byte 44 with 8 bytes per member: a
                                ' 2-byte array count, a 2-byte type and a 4-byte offset, so entry
                                ' i is at 44 + 8*i. Entry 0 is not decoded here, and
                                ' ReadStructure's member loop also starts at 1.
                                For i As Integer = 1 To MemberCount - 1
                                    Try

                                        Dim smember As New StructureMember
                                        smember.ArrayCount = BitConverter.ToInt16(responsebytes, 0 + Pos + 4 + i * 8)
                                        smember.DataType = BitConverter.ToInt16(responsebytes, 0 + Pos + 6 + i * 8)
                                        smember.Offset = BitConverter.ToInt32(responsebytes, 0 + Pos + 8 + i * 8)
                                        ' Only the first BOOL member adds a word, since all BOOL
                                        ' bits share one output word. Every other member adds its
                                        ' size in 16-bit words, or 1 when it is smaller or
                                        ' unknown. For members INT, DINT, BOOL, BOOL after entry
                                        ' 0, the sum is 1 + 2 + 1 = 4.
                                        If smember.DataType = &HC1 Then
                                            If Not FoundRealStructureMember Then
                                                CountInt16Values += 1
                                            End If
                                            FoundRealStructureMember = True
                                        Else
                                            If GetDataTypeSize(smember.DataType) > 2 Then
                                                CountInt16Values += GetDataTypeSize(smember.DataType) / 2
                                            Else
                                                CountInt16Values += 1
                                            End If

                                        End If

                                        StructureMembers(i) = smember
                                    Catch ex As Exception

                                    End Try
                                Next
                                ' MemberDict
                                Pos = Pos + 8 + (MemberCount - 1) * 8 + 4
                                Dim Name As String = Encoding.Default.GetString(responsebytes, 0 + Pos, FindNextZero(responsebytes, Pos) - Pos)
                                Pos = FindNextZero(responsebytes, Pos) + 1
                                For i As Integer = 0 To MemberCount - 1
                                    Try

                                        Dim nextpos As Integer = FindNextZero(responsebytes, Pos)
                                        StructureMembers(i).Name = Encoding.Default.GetString(responsebytes, 0 + Pos, nextpos - Pos)
                                        Pos = nextpos + 1
                                        ' Add throws on a repeated name, and the catch then drops
                                        ' that dictionary entry; Pos has already moved past the
                                        ' name, so parsing continues.
                                        MemberDict.Add(StructureMembers(i).Name, StructureMembers(i).DataType)
                                    Catch ex As Exception

                                    End Try
                                Next
                                Count = MemberCount
                                StructureSize = StructureSizeBytes
                                Return StructureMembers

                            Catch ex As Exception

                            End Try
                        End If


                    End If
                Else 'Fehler
                    Dim ev As New ErrorMessageEventArgs
                    ev.message = "Error reading TagStructure: " & GetStatusMessage(Result2)
                    ev.errorCode = Result2
                    RaiseEvent ErrorMessage(Me, ev)
                End If

            End If
        End If
        Dim ev2 As New ErrorMessageEventArgs
        ev2.message = "Error reading TagStructure"
        ev2.errorCode = 750
        RaiseEvent ErrorMessage(Me, ev2)
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns the index of the first zero byte at or after startindex, or -1 when the rest of the
    ''' array has none.
    ''' </summary>
    Private Function FindNextZero(ByteArray() As Byte, startindex As Integer) As Integer
        For i As Integer = startindex To ByteArray.Length - 1
            If ByteArray(i) = 0 Then Return i
        Next
        Return -1
    End Function

    ''' <summary>
    ''' Reads Anz 16-bit words from a structure tag or from one member of it. A plain name unpacks
    ''' every member of each instance into CountInt16Values words. "Tag.Member" unpacks only that
    ''' member: a BOOL, byte or 16-bit member gives one word per instance, and a 32-bit member gives
    ''' two. The member name STA packs every BOOL member's bit into one word per instance. Anz and
    ''' ArrayOffset arrive as word counts and are turned into element counts before a Read Tag
    ''' request, and arrayIDX marks progress for the error messages.
    ''' </summary>
    Private Function ReadStructure(TagName As String, Anz As UInt16, ArrayOffset As UInt16) As Int16()
        Try
            Dim TagArrayName As String = ""
            ' Only the text before the first dot and the part right after it are used.
            If TagName.IndexOf(".") > -1 Then
                Dim TagArray() As String = TagName.Split(".")
                TagName = TagArray(0)
                TagArrayName = TagArray(1)
            End If
            Dim erg() As Int16 = Nothing
            ' The result holds Anz words, using the count as passed in, before any conversion
            ' below.
            ReDim erg(0 To Anz - 1)
            Dim Tag_dict As New Tag_Struct


            If TagDictionary.TryGetValue(TagName, Tag_dict) Then
                Dim StructureHash_int As Integer = Tag_dict.InstanceID
                Dim byteSize As Byte = GetDataTypeSize(Tag_dict.Type)

                Dim StructureMembers() As StructureMember = Tag_dict.StructureConfiguration


                Dim arrayIDX As Integer = 0
                Try
                    If TagArrayName.Length > 0 Then
                        arrayIDX = 1
                        If Not TagArrayName = "STA" Then
                            arrayIDX = 2
                            Dim dataLen As Integer = 2
                            ' dataLen is overwritten first by the member's type code and then by
                            ' its size. Anz and ArrayOffset then become element counts: a DINT
                            ' member with Anz 10 and ArrayOffset 6 requests 5 elements from index
                            ' 3.
                            If Tag_dict.MemberDict.TryGetValue(TagArrayName, dataLen) Then
                                dataLen = GetDataTypeSize(dataLen)
                                arrayIDX = 3
                                Anz = Anz * 2 \ dataLen

                                arrayIDX = 4
                                ArrayOffset = ArrayOffset * 2 \ dataLen
                                arrayIDX = 5
                                ' When fewer words are given than one member value needs, the
                                ' element count becomes 0; the error is raised, and the request
                                ' below is still sent.
                                If Anz = 0 Then
                                    arrayIDX = 6
                                    Dim ev As New ErrorMessageEventArgs
                                    ev.message = "Error reading Structure (" & TagName & "): VDF-Variable count to low (min: " & (GetDataTypeSize(Tag_dict.MemberDict(TagArrayName)) / 2) & ")"
                                    ev.errorCode = 200
                                    RaiseEvent ErrorMessage(Me, ev)
                                End If
                            End If

                        End If
                    Else
                        arrayIDX = 7
                        ' In a whole-structure read, words become structure instances: Anz 10 with
                        ' 4 words per instance gives 2. A CountInt16Values of 0 makes this integer
                        ' division throw, which lands in the catch below as error 206.
                        Anz = Anz \ Tag_dict.CountInt16Values
                        arrayIDX = 8
                        If Anz = 0 Then
                            arrayIDX = 9
                            Dim ev As New ErrorMessageEventArgs
                            ev.message = "Error reading Structure (" & TagName & "): VDF-Variable count to low (min: " & Tag_dict.CountInt16Values & ")"
                            ev.errorCode = 201
                            RaiseEvent ErrorMessage(Me, ev)
                        End If
                    End If
                Catch ex As Exception
                    Dim ev As New ErrorMessageEventArgs
                    ev.message = "Error reading Structure(" & TagName & "): " & arrayIDX & " " & ex.ToString
                    ev.errorCode = 206
                    RaiseEvent ErrorMessage(Me, ev)
                End Try

                ' Read Tag request on the tag's symbol instance. The path size of 5 words covers
                ' the class, the instance and a segment 41 (0x29) with a 16-bit element index in
                ' bytes 10-11.
                Dim CIPMessage(0 + 13) As Byte
                CIPMessage(0) = &H4C 'Read_Tag
                CIPMessage(1) = &H5
                CIPMessage(2) = &H20
                CIPMessage(3) = &H6B 'Class
                CIPMessage(4) = &H25

                If StructureHash_int Then 'Read StructureConfiguration
                    Dim instanceID As Byte() = BitConverter.GetBytes(StructureHash_int)
                    CIPMessage(6) = instanceID(0)
                    CIPMessage(7) = instanceID(1)
                End If
                'Byte Offset
                Dim ArrayIndex As Byte() = BitConverter.GetBytes(ArrayOffset)
                CIPMessage(8) = 41
                CIPMessage(10) = ArrayIndex(0)
                CIPMessage(11) = ArrayIndex(1)

                ' The element count is the converted Anz, counting structure instances.
                Dim DataLength As Byte() = BitConverter.GetBytes(Anz)
                CIPMessage(12) = DataLength(0) 'Data Length
                CIPMessage(13) = DataLength(1)

                Dim CommandSpecificData() As Byte = getCommandSpecificData(CIPMessage)
                Dim length As UInt16 = CommandSpecificData.Length
                Dim SenderContext(7) As Byte
                Dim EIPMessage() As Byte = getEncapsulationHeader(EIP_Commands.SendRRData, length, sessionID, 0, SenderContext, 0)
                Dim buffer(0 + CommandSpecificData.Length + EIPMessage.Length - 1) As Byte
                EIPMessage.CopyTo(buffer, 0)
                CommandSpecificData.CopyTo(buffer, 24)
                Try

                    Stream.Write(buffer, 0, buffer.Length)
                Catch ex As Exception
                    Dim ev2 As New ErrorMessageEventArgs
                    ev2.message = "Error reading Structure(" & TagName & "): " & ex.ToString
                    ev2.errorCode = 203
                    RaiseEvent ErrorMessage(Me, ev2)

                End Try
                Dim timeout As Integer = 0
                While (Not Stream.DataAvailable And timeout < 500)
                    timeout += 1
                    Threading.Thread.Sleep(1)
                End While
                If Stream.DataAvailable Then
                    Dim responsebytes(0 + 600) As Byte
                    Dim length2 As Integer = Stream.Read(responsebytes, 0, responsebytes.Length)

                    Dim Pos As Short = 0 + 40 'Command-Echo of Failure


                    If length2 > 23 Then
                        Dim Result1 As Byte = responsebytes(0 + Pos)
                        Dim Result2 As Byte = responsebytes(2 + Pos)
                        ' Status 6 is treated like 0: whatever data arrived in this one reply is
                        ' unpacked.
                        If Result2 = 0 Or Result2 = 6 Then

                            Pos = 8 + Pos 'starting Byte das Daten

                            'hier user struct daten lesen

                            Dim MemberCount As Integer = Tag_dict.StructureMemberCount
                            For i As Integer = 0 To Anz - 1
                                ' Instance i's data starts at 48 + StructureDataSize * i, after
                                ' the 4-byte CIP reply header and the 4 bytes of structure type
                                ' information. With 12-byte instances, instance 2 starts at 72,
                                ' and a member at Offset 4 is read from 76.
                                Pos = 44 + Tag_dict.StructureDataSize * i
                                Dim structureHash As Integer = BitConverter.ToInt32(responsebytes, 0 + Pos + 4)
                                Pos += 4

                                ' Member 0 is not unpacked, and output positions are computed from
                                ' ii - 1.
                                For ii As Integer = 1 To MemberCount - 1
                                    arrayIDX = 0
                                    Try

                                        Dim size As Byte = GetDataTypeSize(CByte(Tag_dict.StructureConfiguration(ii).DataType))
                                        arrayIDX = 1
                                        Dim var_offset As Integer = Tag_dict.StructureConfiguration(ii).Offset
                                        arrayIDX = 2
                                        Dim arraycount As Integer = Tag_dict.StructureConfiguration(ii).ArrayCount
                                        arrayIDX = 3
                                        ' When a member name is given, only that member is
                                        ' unpacked. With STA, BOOL members pass and all others are
                                        ' skipped.
                                        If TagArrayName.Length > 0 Then
                                            arrayIDX = 4
                                            If Not Tag_dict.StructureConfiguration(ii).Name = TagArrayName Then
                                                arrayIDX = 5
                                                If Not TagArrayName = "STA" Then
                                                    arrayIDX = 6
                                                    Continue For
                                                ElseIf Not Tag_dict.StructureConfiguration(ii).DataType = &HC1 Then
                                                    Continue For
                                                End If
                                            End If
                                        End If

                                        Select Case Tag_dict.StructureConfiguration(ii).DataType
                                            Case &HC1
                                                arrayIDX = 7
                                                'BOOL 
                                                If responsebytes(0 + Pos + var_offset) And (2 ^ arraycount) Then
                                                    If TagArrayName.Length > 0 Then
                                                        erg(i) += 2 ^ (arraycount)
                                                    Else
                                                        erg((Tag_dict.CountInt16Values * (i + 1)) - 1) += 2 ^ (arraycount)
                                                    End If
                                                End If

                                            Case &HC2
                                                arrayIDX = 8
                                                'b
                                                If arraycount > 0 Then
                                                    For Bit_i As Integer = 0 To arraycount - 1
                                                    Next

                                                ElseIf TagArrayName.Length > 0 Then
                                                    erg(i) = responsebytes(0 + Pos + var_offset)
                                                Else
                                                    ' In whole-structure layout, member ii goes to word
                                                    ' ii - 1 of instance i's block of CountInt16Values
                                                    ' words. For example, ii = 2 in instance 1 with 4
                                                    ' words per instance lands at erg(5).
                                                    erg(ii - 1 + (i * Tag_dict.CountInt16Values)) = responsebytes((0 + Pos) + var_offset)

                                                End If
                                            Case &HC3
                                                arrayIDX = 9
                                                'Int16
                                                If arraycount > 0 Then
                                                    For Bit_i As Integer = 0 To arraycount - 1

                                                    Next

                                                ElseIf TagArrayName.Length > 0 Then
                                                    erg(i) = BitConverter.ToInt16(responsebytes, 0 + Pos + var_offset)

                                                Else
                                                    erg((ii - 1 + (i * Tag_dict.CountInt16Values))) = BitConverter.ToInt16(responsebytes, 0 + Pos + var_offset)
                                                End If

                                            Case &HC4
                                                arrayIDX = 10
                                                'int32 
                                                If arraycount > 0 Then
                                                    For Bit_i As Integer = 0 To arraycount - 1

                                                    Next
                                                Else
                                                    arrayIDX = 101
                                                    If TagArrayName.Length > 0 Then
                                                        ' 32-bit members are split into two words, low word
                                                        ' first. In member mode they go to erg(2i) and
                                                        ' erg(2i+1); otherwise they go to 2*(ii-1) and the
                                                        ' next word inside the instance block.
                                                        erg(i * 2) = BitConverter.ToInt16(responsebytes, 0 + Pos + var_offset)
                                                        arrayIDX = 1021
                                                        erg((i * 2) + 1) = BitConverter.ToInt16(responsebytes, 0 + Pos + var_offset + 2)
                                                        arrayIDX = 1031
                                                    Else
                                                        erg(2 * (ii - 1) + ((i * Tag_dict.CountInt16Values))) = BitConverter.ToInt16(responsebytes, 0 + Pos + var_offset)
                                                        arrayIDX = 1022
                                                        erg((2 * (ii - 1) + (i * Tag_dict.CountInt16Values)) + 1) = BitConverter.ToInt16(responsebytes, 0 + Pos + var_offset + 2)
                                                        arrayIDX = 1032
                                                    End If
                                                End If


                                            Case &HCA
                                                arrayIDX = 11
                                                'DWord
                                                If arraycount > 0 Then
                                                    For Bit_i As Integer = 0 To arraycount - 1

                                                    Next
                                                Else
                                                    If TagArrayName.Length > 0 Then
                                                        erg(i * 2) = BitConverter.ToInt16(responsebytes, 0 + Pos + var_offset)
                                                        arrayIDX = 1121
                                                        erg((i * 2) + 1) = BitConverter.ToInt16(responsebytes, 0 + Pos + var_offset + 2)
                                                        arrayIDX = 1131
                                                    Else
                                                        erg(2 * (ii - 1) + (i * Tag_dict.CountInt16Values)) = BitConverter.ToInt16(responsebytes, 0 + Pos + var_offset)
                                                        arrayIDX = 1122
                                                        erg((2 * (ii - 1) + (i * Tag_dict.CountInt16Values)) + 1) = BitConverter.ToInt16(responsebytes, 0 + Pos + var_offset + 2)
                                                        arrayIDX = 1132
                                                    End If
                                                End If


                                            Case &HD3
                                                arrayIDX = 12
                                                'Real
                                                If arraycount > 0 Then
                                                    For Bit_i As Integer = 0 To arraycount - 1

                                                    Next
                                                Else
                                                    If TagArrayName.Length > 0 Then
                                                        erg(i * 2) = BitConverter.ToInt16(responsebytes, 0 + Pos + var_offset)
                                                        arrayIDX = 1121
                                                        erg((i * 2) + 1) = BitConverter.ToInt16(responsebytes, 0 + Pos + var_offset + 2)
                                                        arrayIDX = 1131

                                                    Else
                                                        erg(2 * (ii - 1) + (i * Tag_dict.CountInt16Values)) = BitConverter.ToInt16(responsebytes, 0 + Pos + var_offset)
                                                        arrayIDX = 1122
                                                        erg((2 * (ii - 1) + (i * Tag_dict.CountInt16Values)) + 1) = BitConverter.ToInt16(responsebytes, 0 + Pos + var_offset + 2)
                                                        arrayIDX = 1132

                                                    End If
                                                End If


                                            Case &HC5
                                                arrayIDX = 13
                                                'Int64                       
                                                If arraycount > 0 Then
                                                    For Bit_i As Integer = 0 To arraycount - 1
                                                    Next
                                                Else
                                                    ' A 64-bit member fills four words starting at
                                                    ' 4*(ii-1) inside the instance block, lowest word
                                                    ' first.
                                                    erg(4 * (ii - 1) + (i * Tag_dict.CountInt16Values)) = BitConverter.ToInt16(responsebytes, 0 + Pos + var_offset)
                                                    erg(4 * (ii - 1) + (i * Tag_dict.CountInt16Values) + 1) = BitConverter.ToInt16(responsebytes, 0 + Pos + var_offset + 2)
                                                    erg(4 * (ii - 1) + (i * Tag_dict.CountInt16Values) + 2) = BitConverter.ToInt16(responsebytes, 0 + Pos + var_offset + 4)
                                                    erg(4 * (ii - 1) + (i * Tag_dict.CountInt16Values) + 3) = BitConverter.ToInt16(responsebytes, 0 + Pos + var_offset + 6)

                                                End If


                                        End Select
                                    Catch ex As Exception
                                        Dim ev As New ErrorMessageEventArgs
                                        ' The error lists arrayIDX, a computed position and erg's
                                        ' length, and the member loop then goes on with the next
                                        ' member.
                                        ev.message = "Error reading Structure(" & TagName & "): " & arrayIDX & " " & 2 * ii + (i * MemberCount * 2) & "/" & erg.Length & " " & ex.ToString
                                        ev.errorCode = 202
                                        RaiseEvent ErrorMessage(Me, ev)
                                    End Try
                                Next

                            Next
                            Return erg
                        Else 'Fehler
                            Dim ev As New ErrorMessageEventArgs
                            ev.message = "Error reading Structure(" & TagName & "): " & GetStatusMessage(Result2)
                            ev.errorCode = Result2
                            RaiseEvent ErrorMessage(Me, ev)
                        End If

                    End If
                End If

                Dim ev3 As New ErrorMessageEventArgs
                ev3.message = "Error reading Structure(" & TagName & "): Tag was not found"
                ev3.errorCode = 205
                RaiseEvent ErrorMessage(Me, ev3)
            End If
        Catch ex As Exception
            Dim ev As New ErrorMessageEventArgs
            ev.message = "Error reading Structure(" & TagName & "): " & ex.ToString
            ev.errorCode = 204
            RaiseEvent ErrorMessage(Me, ev)
        End Try
        Return Nothing

    End Function

    ''' <summary>
    ''' Writes one member of one structure element, given as "Tag.Member", using Write Tag (0x4D)
    ''' with a path of class, instance, element index and a symbolic member name. Returns the
    ''' reply's CIP status byte (0 on success), or -1 when no usable reply came or an error was
    ''' raised. Pos is a progress marker quoted in error 304 together with BufferEnd.
    ''' </summary>
    Private Function WriteStructure(TAG_Name As String, Value() As Byte, Offset As Short) As Integer
        Dim Pos As Integer = 0
        Dim BufferEnd As Integer = 0
        Try
            Pos = 1
            Dim TAG_MemberArray() As String
            Dim TAG_Member As String = ""
            ' Only the first two dot-separated parts are used, trimmed; a name without a dot
            ' leaves TAG_Member empty.
            If TAG_Name.IndexOf(".") > -1 Then
                Pos = 2
                TAG_MemberArray = TAG_Name.Split(".")
                TAG_Name = TAG_MemberArray(0).Trim
                TAG_Member = TAG_MemberArray(1).Trim
            End If
            Dim MemberType As Integer
            Pos = 3
            ' An unknown tag name throws KeyNotFoundException here, which is reported as error
            ' 304.
            Dim Tag_dict As Tag_Struct = TagDictionary(TAG_Name)
            Dim StructureHash_int As Integer = Tag_dict.InstanceID
            Dim MemberLength As Byte = 0
            MemberType = 0
            Dim MemberBytes() As Byte = Encoding.Default.GetBytes(TAG_Member)
            Pos = 4
            If Tag_dict.MemberDict.TryGetValue(TAG_Member, MemberType) Then
                'is good
                Pos = 5
                MemberLength = GetDataTypeSize(CByte(MemberType))
                ' Offset arrives in 16-bit words and becomes an element index for wider members: a
                ' DINT with Offset 6 gives 6 / 4 * 2 = 3. The "/" yields a Double, which is
                ' rounded back into the Short.
                If MemberLength > 2 Then Offset = Offset / MemberLength * 2
                ' Sized for 14 bytes of header and path plus the name, 4 bytes of type and count,
                ' and the value; an odd-length name gets one more byte from the ReDim below.
                Dim CIPMessage(0 + 15 + MemberBytes.Length + MemberLength + 2) As Byte
                Pos = 6
                CIPMessage(0) = &H4D 'Write Tag
                ' "Speed" (5 bytes) gives 6 + 3 = 9 words, the 18 path bytes from index 2 to 19.
                CIPMessage(1) = 6 + (MemberBytes.Length + 1) \ 2 'Path size in words, the name padded to even
                CIPMessage(2) = &H20
                CIPMessage(3) = &H6B 'Class
                CIPMessage(4) = &H25
                Pos = 7

                If StructureHash_int Then 'Read StructureConfiguration
                    Dim instanceID As Byte() = BitConverter.GetBytes(StructureHash_int)
                    CIPMessage(6) = instanceID(0)
                    CIPMessage(7) = instanceID(1)
                End If
                Pos = 8
                'Byte Offset
                Dim OffsetBytes As Byte() = BitConverter.GetBytes(Offset)
                CIPMessage(8) = 41
                CIPMessage(10) = OffsetBytes(0)
                CIPMessage(11) = OffsetBytes(1)
                Pos = 9
                ' 0x91 starts a symbolic segment: a length byte, then the member name.
                CIPMessage(12) = &H91
                CIPMessage(13) = MemberBytes.Length
                MemberBytes.CopyTo(CIPMessage, 14)
                Pos = 10
                ' An odd-length name gets a zero pad so the path stays word-aligned. BufferEnd
                ' then marks the last path byte, 19 for "Speed".
                If MemberBytes.Length Mod 2 Then
                    'uneven -> add Zero and include in offset
                    CIPMessage(14 + MemberBytes.Length) = 0
                    BufferEnd = 13 + MemberBytes.Length + 1
                    ReDim Preserve CIPMessage(CIPMessage.Length)
                Else
                    BufferEnd = 13 + MemberBytes.Length
                End If
                Pos = 11
                ' The two bytes after the path carry the member's type code, then an element count
                ' of 1, and the value bytes start at BufferEnd + 5.
                Dim AnzElementBytes As Byte() = BitConverter.GetBytes(MemberType) 'Anzahl Elements 
                CIPMessage(BufferEnd + 1) = AnzElementBytes(0) 'Anz1
                CIPMessage(BufferEnd + 2) = AnzElementBytes(1) 'Anz2
                Pos = 12
                CIPMessage(BufferEnd + 3) = &H1 'Anz3
                CIPMessage(BufferEnd + 4) = &H0 'Anz4

                BufferEnd += 5
                Pos = 13
                ' Value must supply the member's full size in little-endian order; a type outside
                ' this list writes no data bytes.
                Select Case MemberType
                    Case &HC1 'bool 
                        CIPMessage(BufferEnd) = Value(0)
                    Case &HC2 'byte
                        CIPMessage(BufferEnd) = Value(0)
                    Case &HC3 'int16
                        CIPMessage(BufferEnd) = Value(0)
                        CIPMessage(BufferEnd + 1) = Value(1)
                    Case &HC4 'int32
                        CIPMessage(BufferEnd) = Value(0)
                        CIPMessage(BufferEnd + 1) = Value(1)
                        CIPMessage(BufferEnd + 2) = Value(2)
                        CIPMessage(BufferEnd + 3) = Value(3)
                    Case &HCA
                        CIPMessage(BufferEnd) = Value(0)
                        CIPMessage(BufferEnd + 1) = Value(1)
                        CIPMessage(BufferEnd + 2) = Value(2)
                        CIPMessage(BufferEnd + 3) = Value(3)
                    Case &HD3
                        CIPMessage(BufferEnd) = Value(0)
                        CIPMessage(BufferEnd + 1) = Value(1)
                        CIPMessage(BufferEnd + 2) = Value(2)
                        CIPMessage(BufferEnd + 3) = Value(3)
                    Case &HC5
                        CIPMessage(BufferEnd) = Value(0)
                        CIPMessage(BufferEnd + 1) = Value(1)
                        CIPMessage(BufferEnd + 2) = Value(2)
                        CIPMessage(BufferEnd + 3) = Value(3)
                        CIPMessage(BufferEnd + 4) = Value(4)
                        CIPMessage(BufferEnd + 5) = Value(5)
                        CIPMessage(BufferEnd + 6) = Value(6)
                        CIPMessage(BufferEnd + 7) = Value(7)
                End Select
                Pos = 14
                Dim logText As String = ""
                For i As Integer = 0 To CIPMessage.Length - 1
                    logText &= " " & Hex(CIPMessage(i))
                Next


                Pos = 15
                'erstelle EIP-Kopf
                Dim CommandSpecificData() As Byte = getCommandSpecificData(CIPMessage)
                Dim length As UInt16 = CommandSpecificData.Length
                Dim SenderContext(7) As Byte
                Dim EIPMessage() As Byte = getEncapsulationHeader(EIP_Commands.SendRRData, length, sessionID, 0, SenderContext, 0)
                Dim buffer(0 + CommandSpecificData.Length + EIPMessage.Length - 1) As Byte
                EIPMessage.CopyTo(buffer, 0)
                CommandSpecificData.CopyTo(buffer, 24)

                Stream.Write(buffer, 0, buffer.Length)

                Dim timeout As Short = 0
                While (Not Stream.DataAvailable And timeout < 500)
                    timeout += 1
                    Threading.Thread.Sleep(1)
                End While
                If Stream.DataAvailable Then
                    Dim responsebytes(0 + 600) As Byte
                    Dim length2 As Integer = Stream.Read(responsebytes, 0, responsebytes.Length)

                    Dim Pos2 As Short = 0 + 40 'Command-Echo of Failure


                    ' The reply's general status byte is returned as is; a nonzero value raises no
                    ' event here.
                    If length2 > 23 Then
                        Dim Result1 As Byte = responsebytes(0 + Pos2)
                        Dim Result2 As Byte = responsebytes(2 + Pos2)

                        Return Result2
                    End If

                End If
            Else
                'not found
                Dim ev As New ErrorMessageEventArgs
                ev.message = "Error reading Structure(" & TAG_Name & ") SubTag (" & TAG_Member & ") unknown"
                ev.errorCode = 305
                RaiseEvent ErrorMessage(Me, ev)
            End If


        Catch ex As Exception
            Dim ev As New ErrorMessageEventArgs
            ev.message = "Error writing Structure(" & Pos & "/" & BufferEnd & "): " & ex.ToString
            ev.errorCode = 304
            RaiseEvent ErrorMessage(Me, ev)


        End Try
        Return -1

    End Function

    ''' <summary>
    ''' Reads a non-structure tag with Read Tag Fragmented (0x52) and returns its values as 16-bit
    ''' words; dotted names and structure tags go to ReadStructure instead. Anz and OffsetCounter
    ''' come in as 16-bit word counts, and the first call converts them into the request's element
    ''' count and byte offset. When the reply status is 6, the method calls itself with the
    ''' converted count, the buffer filled so far and the next element index as RecCounter, so later
    ''' calls skip that conversion.
    ''' </summary>
    Private Function ReadTagFragmentedService(TAG_NAME As String, Optional Anz As UInt16 = 0, Optional OffsetCounter As UInt32 = 0, Optional LastResult() As Int16 = Nothing, Optional RecCounter As UInt32 = 0) As Int16()
        Dim e As New ErrorMessageEventArgs()
        ' A dot at index 0 does not count as member access.
        If TAG_NAME.IndexOf(".") > 0 Then
            Return ReadStructure(TAG_NAME, Anz, OffsetCounter)
        End If

        If TagDictionary.ContainsKey(TAG_NAME) Then
            Try

                Dim Tag_dict As Tag_Struct = TagDictionary(TAG_NAME)
                Dim StructureHash_int As Integer = Tag_dict.InstanceID
                Dim byteSize As Byte = GetDataTypeSize(Tag_dict.Type)
                If Tag_dict.Type2 And &H80 Then
                    Return ReadStructure(TAG_NAME, Anz, OffsetCounter)
                End If

                Dim erg3() As Int16
                ' erg3 gets Anz + 2 words, while Anz is still the requested word count.
                ReDim erg3(0 To Anz + 1)
                ' On the first call, types wider than 2 bytes turn words into elements (10 words
                ' of DINT give 5, with a minimum of 1). The element count is extended to reach
                ' from the start of the tag. For an INT tag with Anz 10 and OffsetCounter 4, the
                ' request is 14 elements from byte offset 8, and the ten returned values land in
                ' erg3(0) to erg3(9).
                If LastResult Is Nothing Then
                    If byteSize > 2 Then
                        Anz = (Anz * 2) / byteSize
                        If Anz = 0 Then Anz = 1
                        Anz = Anz + (OffsetCounter / 2)
                    Else
                        Anz += OffsetCounter
                    End If
                    OffsetCounter *= byteSize
                Else
                    OffsetCounter = RecCounter * byteSize
                End If

                ' On a continuation, erg3 becomes the very array passed in, so new values are
                ' written into the results gathered so far.
                If LastResult IsNot Nothing Then
                    ReDim erg3(0 To LastResult.Length)
                    erg3 = LastResult
                End If

                Dim CIPMessage(0 + 13) As Byte
                CIPMessage(0) = &H52 'Read_Tag_Fragmented
                CIPMessage(1) = &H3
                CIPMessage(2) = &H20
                CIPMessage(3) = &H6B 'Class
                CIPMessage(4) = &H25

                If StructureHash_int Then 'Read StructureConfiguration
                    Dim instanceID As Byte() = BitConverter.GetBytes(StructureHash_int)
                    CIPMessage(6) = instanceID(0)
                    CIPMessage(7) = instanceID(1)
                End If

                ' Bytes 8-9 carry the element count, and bytes 10-13 the 32-bit byte offset.
                Dim AnzElementBytes As Byte() = BitConverter.GetBytes(Anz)
                'Anzahl Elements 
                CIPMessage(8) = AnzElementBytes(0)
                CIPMessage(9) = AnzElementBytes(1)

                'Byte Offset
                Dim ByteOffsetBytes As Byte() = BitConverter.GetBytes(OffsetCounter)
                CIPMessage(10) = ByteOffsetBytes(0)
                CIPMessage(11) = ByteOffsetBytes(1)
                CIPMessage(12) = ByteOffsetBytes(2)
                CIPMessage(13) = ByteOffsetBytes(3)

                Dim CommandSpecificData() As Byte = getCommandSpecificData(CIPMessage)

                Dim length As UInt16 = CommandSpecificData.Length
                Dim SenderContext(7) As Byte
                Dim EIPMessage() As Byte = getEncapsulationHeader(EIP_Commands.SendRRData, length, sessionID, 0, SenderContext, 0)
                Dim buffer(0 + CommandSpecificData.Length + EIPMessage.Length - 1) As Byte
                EIPMessage.CopyTo(buffer, 0)
                CommandSpecificData.CopyTo(buffer, 24)
                Stream.Write(buffer, 0, buffer.Length)
                Dim timeout As Short = 0

                While (Not Stream.DataAvailable And timeout < 500)
                    timeout += 1
                    Threading.Thread.Sleep(1)
                End While
                If Stream.DataAvailable Then
                    Dim i As Integer = 0
                    Dim rec As Integer = 0
                    Try


                        Dim responsebytes2(0 + 600) As Byte
                        Dim length2 As Integer = Stream.Read(responsebytes2, 0, responsebytes2.Length)

                        Dim Pos As Short = 0 + 40 'Command-Echo of Failure


                        If length2 > 23 Then
                            Dim Result1 As Byte = responsebytes2(0 + Pos)
                            Dim Result2 As Byte = responsebytes2(2 + Pos)
                            If Result2 = 0 Or Result2 = 6 Then

                                ' The reply has its status at 42, its type code at 44 and its data
                                ' from 46. Elements are stepped by the size of the reply's type,
                                ' while the loop bound uses the cached tag's size.
                                Dim dataType As Byte = responsebytes2(4 + Pos)
                                Dim DataPos As Integer = Pos + 6

                                Dim dataTypeSize As Integer = GetDataTypeSize(dataType)

                                ' timeout is reused as the output element index, starting at
                                ' RecCounter.
                                timeout = RecCounter
                                While DataPos + byteSize <= length2
                                    i = DataPos
                                    rec = timeout
                                    Select Case dataType
                                        ' Each element becomes words at a scaled index: 1-byte and
                                        ' 2-byte types give one word at the index, 4-byte types
                                        ' two words at 2*index (low word first), and 8-byte types
                                        ' four words at 4*index.
                                        Case &HC1 'BOOL
                                            Dim erg As Int16
                                            Dim bytes(1) As Byte
                                            bytes(0) = responsebytes2(DataPos)
                                            bytes(1) = 0
                                            erg = BitConverter.ToInt16(bytes, 0)
                                            erg3(timeout) = erg
                                        Case &HC2 'BYTE
                                            Dim erg As Int16
                                            Dim bytes(1) As Byte
                                            bytes(0) = responsebytes2(DataPos)
                                            bytes(1) = 0
                                            erg = BitConverter.ToInt16(bytes, 0)
                                            erg3(timeout) = erg
                                        Case &HC3 'Int16
                                            Dim erg As Int16
                                            Dim bytes(1) As Byte
                                            bytes(0) = responsebytes2(DataPos)
                                            bytes(1) = responsebytes2(DataPos + 1)
                                            erg = BitConverter.ToInt16(bytes, 0)
                                            erg3(timeout) = erg
                                        Case &HC4 'int32
                                            Dim erg2 As Int16
                                            Dim bytes(1) As Byte
                                            bytes(0) = responsebytes2(DataPos)
                                            bytes(1) = responsebytes2(DataPos + 1)
                                            erg2 = BitConverter.ToInt16(bytes, 0)
                                            erg3((timeout * 2)) = erg2

                                            Dim erg As Int16
                                            Dim bytes2(1) As Byte
                                            bytes2(0) = responsebytes2(DataPos + 2)
                                            bytes2(1) = responsebytes2(DataPos + 3)
                                            erg = BitConverter.ToInt16(bytes2, 0)
                                            erg3((timeout * 2) + 1) = erg
                                        Case &HCA 'DWord
                                            Dim erg2 As Int16
                                            Dim bytes(1) As Byte
                                            bytes(0) = responsebytes2(DataPos)
                                            bytes(1) = responsebytes2(DataPos + 1)
                                            erg2 = BitConverter.ToInt16(bytes, 0)
                                            erg3((timeout * 2)) = erg2

                                            Dim erg As Int16
                                            Dim bytes2(1) As Byte
                                            bytes2(0) = responsebytes2(DataPos + 2)
                                            bytes2(1) = responsebytes2(DataPos + 3)
                                            erg = BitConverter.ToInt16(bytes2, 0)
                                            erg3((timeout * 2) + 1) = erg
                                        Case &HD3 'Real4
                                            Dim erg2 As Int16
                                            Dim bytes(1) As Byte
                                            bytes(0) = responsebytes2(DataPos)
                                            bytes(1) = responsebytes2(DataPos + 1)
                                            erg2 = BitConverter.ToInt16(bytes, 0)
                                            erg3((timeout * 2)) = erg2

                                            Dim erg As Int16
                                            Dim bytes2(1) As Byte
                                            bytes2(0) = responsebytes2(DataPos + 2)
                                            bytes2(1) = responsebytes2(DataPos + 3)
                                            erg = BitConverter.ToInt16(bytes2, 0)
                                            erg3((timeout * 2) + 1) = erg

                                        Case &HC5 'Int64
                                            Dim erg2 As Int16
                                            Dim bytes1(1) As Byte
                                            bytes1(0) = responsebytes2(DataPos)
                                            bytes1(1) = responsebytes2(DataPos + 1)
                                            erg2 = BitConverter.ToInt16(bytes1, 0)
                                            erg3((timeout * 4)) = erg2

                                            Dim erg As Int16
                                            Dim bytes2(1) As Byte
                                            bytes2(0) = responsebytes2(DataPos + 2)
                                            bytes2(1) = responsebytes2(DataPos + 3)
                                            erg = BitConverter.ToInt16(bytes2, 0)
                                            erg3((timeout * 4) + 1) = erg

                                            Dim bytes3(1) As Byte
                                            bytes3(0) = responsebytes2(DataPos + 4)
                                            bytes3(1) = responsebytes2(DataPos + 5)
                                            erg = BitConverter.ToInt16(bytes3, 0)
                                            erg3((timeout * 4) + 2) = erg


                                            Dim bytes4(1) As Byte
                                            bytes4(0) = responsebytes2(DataPos + 6)
                                            bytes4(1) = responsebytes2(DataPos + 7)
                                            erg = BitConverter.ToInt16(bytes4, 0)
                                            erg3((timeout * 4) + 3) = erg
                                    End Select
                                    timeout += 1
                                    DataPos += dataTypeSize
                                End While

                                ' Status 6 means more fragments follow. The next call reuses erg3
                                ' and continues from the current element index.
                                If Result2 = 6 Then 'Fragmente folgen
                                    Return ReadTagFragmentedService(TAG_NAME, Anz, timeout, erg3, timeout + 1)
                                Else
                                    Return erg3
                                End If

                            Else 'Fehler
                                e.message = "Error reading Tag(" & TAG_NAME & "): " & GetStatusMessage(Result2)
                                e.errorCode = Result2
                                RaiseEvent ErrorMessage(Me, e)
                            End If

                        End If

                    Catch ex As Exception
                        ' i is the byte position, c the element index and r erg3's length at the
                        ' moment of failure.
                        e.message = "Error reading Tag(" & TAG_NAME & "): i:" & i & " c:" & rec & " r:" & erg3.Length & " " & ex.ToString
                        e.errorCode = 99
                        RaiseEvent ErrorMessage(Me, e)
                    End Try
                End If

            Catch ex As Exception
                Dim e2 As New ErrorMessageEventArgs
                e2.message = "Error reading Tag(" & TAG_NAME & "): " & ex.ToString
                e2.errorCode = 98
                RaiseEvent ErrorMessage(Me, e2)
            End Try
        End If

        Return Nothing
    End Function

    ''' <summary>
    ''' Writes one element of a non-structure tag with Write Tag (0x4D); dotted names go to
    ''' WriteStructure. Returns the CIP status byte (0 on success), or -1 when no usable reply
    ''' arrived. The tag must be in TagDictionary, otherwise the lookup throws to the caller.
    ''' </summary>
    Private Function WriteTagService(TAG_NAME As String, offset As UInt16, value() As Byte) As Integer
        If TAG_NAME.IndexOf(".") > 0 Then
            Return WriteStructure(TAG_NAME, value, offset)
        End If
        Dim Tag_dict As Tag_Struct = TagDictionary(TAG_NAME)

        Dim StructureHash_int As Integer = Tag_dict.InstanceID
        Dim byteSize As Byte = GetDataTypeSize(Tag_dict.Type)
        ' Sized for 16 bytes of header, path, type and count plus byteSize value bytes; a type
        ' size of 0 leaves no room for data.
        Dim CIPMessage(0 + 15 + byteSize) As Byte
        CIPMessage(0) = &H4D 'Write_Tag
        CIPMessage(1) = &H5
        CIPMessage(2) = &H20
        CIPMessage(3) = &H6B 'Class
        CIPMessage(4) = &H25

        If StructureHash_int Then 'Read StructureConfiguration
            Dim instanceID As Byte() = BitConverter.GetBytes(StructureHash_int)
            CIPMessage(6) = instanceID(0)
            CIPMessage(7) = instanceID(1)
        End If

        ' offset comes in 16-bit words, so halving it gives the element index for 4-byte types: 6
        ' becomes 3.
        If byteSize > 2 Then
            offset /= 2
        End If

        'Byte Offset
        Dim ByteOffsetBytes As Byte() = BitConverter.GetBytes(offset)
        CIPMessage(8) = 41
        CIPMessage(10) = ByteOffsetBytes(0)
        CIPMessage(11) = ByteOffsetBytes(1)

        ' These two bytes carry the tag's type code, and bytes 14-15 an element count of 1.
        Dim AnzElementBytes As Byte() = BitConverter.GetBytes(CShort(Tag_dict.Type)) 'Anzahl Elements 
        CIPMessage(12) = AnzElementBytes(0)
        CIPMessage(13) = AnzElementBytes(1)
        CIPMessage(14) = &H1
        CIPMessage(15) = &H0

        ' value must hold byteSize bytes in little-endian order.
        Select Case Tag_dict.Type
            Case &HC1 'bool 
                CIPMessage(16) = value(0)
            Case &HC2 'byte
                CIPMessage(16) = value(0)
            Case &HC3 'int16
                CIPMessage(16) = value(0)
                CIPMessage(17) = value(1)
            Case &HC4 'int32
                CIPMessage(16) = value(0)
                CIPMessage(17) = value(1)
                CIPMessage(18) = value(2)
                CIPMessage(19) = value(3)
            Case &HCA
                CIPMessage(16) = value(0)
                CIPMessage(17) = value(1)
                CIPMessage(18) = value(2)
                CIPMessage(19) = value(3)
            Case &HD3
                CIPMessage(16) = value(0)
                CIPMessage(17) = value(1)
                CIPMessage(18) = value(2)
                CIPMessage(19) = value(3)
            Case &HC5
                CIPMessage(16) = value(0)
                CIPMessage(17) = value(1)
                CIPMessage(18) = value(2)
                CIPMessage(19) = value(3)
                CIPMessage(20) = value(4)
                CIPMessage(21) = value(5)
                CIPMessage(22) = value(6)
                CIPMessage(23) = value(7)
        End Select

        Dim CommandSpecificData() As Byte = getCommandSpecificData(CIPMessage)
        Dim length As UInt16 = CommandSpecificData.Length
        Dim SenderContext(7) As Byte
        Dim EIPMessage() As Byte = getEncapsulationHeader(EIP_Commands.SendRRData, length, sessionID, 0, SenderContext, 0)
        Dim buffer(0 + CommandSpecificData.Length + EIPMessage.Length - 1) As Byte
        EIPMessage.CopyTo(buffer, 0)
        CommandSpecificData.CopyTo(buffer, 24)

        Stream.Write(buffer, 0, buffer.Length)
        Dim timeout As Short = 0

        While (Not Stream.DataAvailable And timeout < 500)
            timeout += 1
            Threading.Thread.Sleep(1)
        End While
        If Stream.DataAvailable Then
            Dim responsebytes(0 + 600) As Byte
            Dim length2 As Integer = Stream.Read(responsebytes, 0, responsebytes.Length)
            Dim Pos As Short = 0 + 40

            ' More than 40 bytes must arrive before the status at offset 42 is taken from the
            ' 601-byte buffer.
            If length2 > 40 Then
                Dim Result1 As Byte = responsebytes(0 + Pos)
                Dim Result2 As Byte = responsebytes(2 + Pos)
                If Not Result2 = 0 Then 'error
                    Dim e As New ErrorMessageEventArgs
                    e.message = "Error writing Tag(" & TAG_NAME & "): " & GetStatusMessage(Result2)
                    e.errorCode = Result2
                    RaiseEvent ErrorMessage(Me, e)
                End If
                Return Result2
            End If
        End If


        Return -1
    End Function

    ''' <summary>
    ''' Writes a NOP header (session 0, no data) as a liveness probe and reads no reply. Returns
    ''' False only when the write throws, for example after the stream was closed.
    ''' </summary>
    Public Function CheckConnectionStillOpen() As Boolean
        Try
            Dim SenderContext2(7) As Byte
            Dim EIPMessage2() As Byte = getEncapsulationHeader(EIP_Commands.NOP, 0, 0, 0, SenderContext2, 0)
            Stream.Write(EIPMessage2, 0, EIPMessage2.Length)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Registers a session when sessionID is 0, then loads the tag list, returning True once
    ''' registration gave a nonzero handle. With a session already set, it probes the stream
    ''' instead. If the probe fails, it closes the old connection, clears sessionID and calls itself
    ''' to register again. 44818 is the registered EtherNet/IP TCP port.
    ''' </summary>
    Public Function Connected(IP As String, Optional Port As Integer = 44818) As Boolean
        If sessionID = 0 Then
            sessionID = RegisterSession(IP, Port)
            If sessionID Then
                ' Tag enumeration runs once per registration, and its return value is not checked,
                ' so a failed listing still ends in True.
                GetInstanceAttributeListService()
                Return True
            End If

        Else
            If CheckConnectionStillOpen() Then Return True
            Dim ev As New ErrorMessageEventArgs
            ev.message = "Connection broken - try to reconnect"
            RaiseEvent ErrorMessage(Me, ev)
            ' Close failures are swallowed, and only in that case are Stream and Client set to
            ' Nothing.
            Try
                Stream.Close()
                Client.Close()
            Catch ex As Exception
                Stream = Nothing
                Client = Nothing
            End Try

            sessionID = 0
            Connected(IP, Port)
        End If

        Return False
    End Function

    ''' <summary>
    ''' Sends UnregisterSession and closes the socket; sessionID keeps its value.
    ''' </summary>
    Public Sub Disconnect()
        UnregisterSession(sessionID)
    End Sub

    ''' <summary>
    ''' Public read. Anzahl and offset count 16-bit words, and the result is an Int16 array or
    ''' Nothing. Negative arguments fail the conversion to the unsigned parameters and are reported
    ''' as "Read EX".
    ''' </summary>
    Public Function Read(TagName As String, Anzahl As Integer, offset As Integer) As Int16()
        Try
            Return ReadTagFragmentedService(TagName, Anzahl, offset)
        Catch ex As Exception
            Dim ev As New ErrorMessageEventArgs()
            ev.message = "Read EX: " & ex.ToString
            RaiseEvent ErrorMessage(Me, ev)
        End Try

        Return Nothing
    End Function
    ''' <summary>
    ''' Public write. value holds the little-endian bytes of one element, and offset counts 16-bit
    ''' words. Returns the CIP status (0 on success), or -1 when no status was obtained or an
    ''' exception occurred.
    ''' </summary>
    Public Function Write(TAG_Name As String, offset As Integer, value() As Byte) As Integer
        Dim result As Integer = -1

        Try
            result = WriteTagService(TAG_Name, offset, value)
        Catch ex As Exception
            Dim ev As New ErrorMessageEventArgs()
            ev.message = "Write EX: " & ex.ToString
            RaiseEvent ErrorMessage(Me, ev)
        End Try
        Return result

    End Function
End Class
