''' <summary>
''' Drives one channel of a Logix5000 controller over EtherNet/IP for a host that works through the
''' Schnittstellen interfaces. The host sets HostCallBack and calls DRANETRA_INIT to bind the
''' channel number and hook the AB_Logix5000_EIP status and error events. It then submits jobs
''' through DRANETRA_Auftrag as Short arrays, and DRANETRA_Beenden disconnects. Each job is decoded
''' into gAuftrag, its data-area code is turned into a tag name, and a read or write is performed.
''' Results go back through DRANETRA_AuftragFertig or DRANETRA_Fehler, each call passing the shared
''' MyArray buffer, which also receives read data from index 30 on.
''' </summary>
Public Class ErrorMessageEventArgs
    Inherits EventArgs
    ''' <summary>
    ''' ErrorMessageHandler adds this to 11000 to form the code passed to the host.
    ''' </summary>
    Public errorCode As Integer
    Public message As String

End Class
Public Class DRANETRA_Type
    Implements Schnittstellen.iDRANETRA_Type

    Const Version As String = "V1.1 AllenBradley Logix5000 Ethernet/IP"
    ''' <summary>
    ''' Must be set before DRANETRA_Auftrag runs or any Logix event fires, because those paths call
    ''' it directly.
    ''' </summary>
    Private m_DRANETRA_Status As Schnittstellen.iDRANETRA_Status
    Private m_KanalNR As Short

    Private DebugMode As Boolean
    Private IsRunning As Boolean
    Private BinNochDran As Boolean
    ''' <summary>
    ''' Working copy of the job array, indices 0 to 300, sent back with every callback; reads
    ''' overwrite it from index 30 onward.
    ''' </summary>
    Private MyArray(300) As Short
    Private m_AuftragNR As Integer
    ''' <summary>
    ''' Declared WithEvents, but its events are wired by AddHandler in DRANETRA_INIT.
    ''' </summary>
    Private WithEvents Logix As New AB_Logix5000_EIP

    Private TCList As New Hashtable

    Private gAuftrag As Auftrag_Structure

    ' Access to Host (CallBack) to send Messages
    Public Property HostCallBack() As Schnittstellen.iDRANETRA_Status Implements Schnittstellen.iDRANETRA_Type.HostCallBack
        Get
            Return m_DRANETRA_Status
        End Get
        Set(ByVal Value As Schnittstellen.iDRANETRA_Status)
            m_DRANETRA_Status = Value
        End Set
    End Property

    ReadOnly Property DRANETRA_Version() As String Implements Schnittstellen.iDRANETRA_Type.DRANETRA_Version
        Get
            DRANETRA_Version = Version
        End Get
    End Property


    ' Close all Objects when not needed
    Sub DRANETRA_Beenden(ByRef iVKKInit() As Short) Implements Schnittstellen.iDRANETRA_Type.DRANETRA_Beenden
        Logix.Disconnect()
        TCList.Clear()
    End Sub

    Sub DRANETRA_INIT(ByVal KanalNR As Short, ByRef iVKKInit() As Short) Implements Schnittstellen.iDRANETRA_Type.DRANETRA_INIT
        Dim sErrorMessage As String

        Try

            sErrorMessage = ""

            m_KanalNR = KanalNR

            ' Bit 0 of element 19 turns on debug tracing from the start; DRANETRA_Auftrag later
            ' replaces this per job.
            If (iVKKInit(19) And 1) <> 0 Then
                DebugMode = True
            End If

            ' Element 9 returns the init result: 0 on success, 10001 if anything in this block
            ' throws.
            iVKKInit(9) = 0
            ' Handlers are added and never removed, so a second INIT call would report each event
            ' twice.
            AddHandler Logix.StatusMessage, AddressOf StatusMessageHandler
            AddHandler Logix.ErrorMessage, AddressOf ErrorMessageHandler

        Catch ex As Exception
            Dim sMsg As String = ""
            sMsg = ex.ToString
            sMsg = sMsg
            iVKKInit(9) = 10001
        End Try

    End Sub

    Sub DRANETRA_Auftrag(ByVal AuftragNR As Short, ByRef iVKKDat() As Short, ByVal sServerName As String, ByVal sTopicName As String, ByVal sGlobalName As String) Implements Schnittstellen.iDRANETRA_Type.DRANETRA_Auftrag

        Dim i As Integer
        Dim ixpos As Integer
        Dim sItemName As String
        Dim WriteBuffer() As Byte

        m_AuftragNR = AuftragNR

        ' Job layout: element 1 is the job type (2 read, 3 write), 13 and 14 are GR and PV, 15 the
        ' variable type, 22 the station, 23 the data-area code, 24 the offset and 25 the count.
        gAuftrag.Station = iVKKDat(22)
        gAuftrag.GR = iVKKDat(13)
        gAuftrag.PV = iVKKDat(14)

        gAuftrag.VarTyp = iVKKDat(15)

        gAuftrag.Station = iVKKDat(22)

        gAuftrag.Datenbereich = iVKKDat(23)
        gAuftrag.Offset = iVKKDat(24)
        gAuftrag.Anzahl = iVKKDat(25)

        gAuftrag.ServerName = Trim(sServerName)
        gAuftrag.TopicName = sTopicName
        gAuftrag.GlobalName = sGlobalName

        gAuftrag.Auftragstyp = iVKKDat(1)

        ' The whole job array is copied, so iVKKDat may have at most 301 elements; a longer one
        ' throws outside any Try.
        For i = 0 To UBound(iVKKDat)
            MyArray(i) = iVKKDat(i)
        Next i

        ' Element 29 sets debug mode per job, replacing the bit set by DRANETRA_INIT.
        If iVKKDat(29) <> 0 Then
            DebugMode = True
        Else
            DebugMode = False
        End If

        ixpos = gAuftrag.Datenbereich
        sItemName = ""

        ' Codes 0 to 8 pick a fixed file name and 99 uses the caller's global tag name. Higher
        ' ranges build a file number from the code: 1024 to 2047 give B files, 2048 to 3072 N,
        ' 3073 to 4096 F, and six 1024-wide bands give the timer and counter PRE, ACC and STA
        ' members.
        Select Case gAuftrag.Datenbereich
            Case 0
                sItemName = "O0"
            Case 1
                sItemName = "I1"
            Case 2
                sItemName = "S2"
            Case 3
                sItemName = "B3"
            Case 4
                sItemName = "T4"
            Case 5
                sItemName = "C5"
            Case 6
                sItemName = "R6"
            Case 7
                sItemName = "N7"
            Case 8
                sItemName = "F8"
            Case 99
                sItemName = gAuftrag.GlobalName.Trim
            Case 1024 To 2047
                ixpos = gAuftrag.Datenbereich - 2 ^ 10
                sItemName = "B" & ixpos.ToString
            Case 2048 To 3072
                ' Example: code 2055 gives N7.
                ixpos = gAuftrag.Datenbereich - 2 ^ 11
                sItemName = "N" & ixpos.ToString
            Case 3073 To 4096
                ' Example: code 3080 minus 2048 minus 1024 gives F8.
                ixpos = gAuftrag.Datenbereich - 2 ^ 11 - 1024
                sItemName = "F" & ixpos.ToString
            Case 4097 To 5120
                ixpos = gAuftrag.Datenbereich - 2 ^ 12
                sItemName = "T" & ixpos.ToString & ".PRE"
            Case 5121 To 6144
                ' Example: code 5125 gives T5.ACC.
                ixpos = gAuftrag.Datenbereich - 2 ^ 12 - 1024
                sItemName = "T" & ixpos.ToString & ".ACC"
            Case 6145 To 7168
                ixpos = gAuftrag.Datenbereich - 2 ^ 12 - 2048
                sItemName = "T" & ixpos.ToString & ".STA"
            Case 7169 To 8192
                ixpos = gAuftrag.Datenbereich - 2 ^ 12 - 3072
                sItemName = "C" & ixpos.ToString & ".PRE"
            Case 8193 To 9216
                ' Example: code 8195 minus 4096 minus 1024 minus 3072 gives C3.ACC.
                ixpos = gAuftrag.Datenbereich - 2 ^ 12 - 1024 - 3072
                sItemName = "C" & ixpos.ToString & ".ACC"
            Case 9217 To 10240
                ixpos = gAuftrag.Datenbereich - 2 ^ 12 - 2048 - 3072
                sItemName = "C" & ixpos.ToString & ".STA"

            ' Unknown codes return without calling DRANETRA_AuftragFertig. DRANETRA_Fehler is only
            ' called when debug mode is on.
            Case Else
                If DebugMode Then m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "Unknow Type " & gAuftrag.Datenbereich.ToString, 10020, MyArray)
                BinNochDran = False
                Exit Sub
        End Select


        If DebugMode Then
            ' Debug traces use code -1; write traces also show the first two data words.
            If gAuftrag.Auftragstyp = 2 Then m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "Read (" & gAuftrag.GR.ToString & "/" & gAuftrag.PV.ToString _
            & ") -> " & sItemName & " " & gAuftrag.Anzahl.ToString & " " & CStr(gAuftrag.Offset), -1, MyArray)
            If gAuftrag.Auftragstyp = 3 Then m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "Write (" & gAuftrag.GR.ToString & "/" & gAuftrag.PV.ToString _
            & ") -> " & sItemName & " " & gAuftrag.Anzahl.ToString & " " & CStr(gAuftrag.Offset) & ": " & CStr(MyArray(30)) & " " & CStr(MyArray(31)), -1, MyArray)
        End If

        ' 44818 is the standard EtherNet/IP port; if Connected returns False, the job ends without
        ' either callback.
        If Logix.Connected(gAuftrag.ServerName, 44818) Then
            If gAuftrag.Auftragstyp = 2 Then
                Dim rtn As Short()
                Try
                    ' Returned words are copied into MyArray from index 30, and elements 25, 13
                    ' and 14 are set to the job values so the host can match the reply.
                    rtn = Logix.Read(sItemName, gAuftrag.Anzahl, gAuftrag.Offset)
                    If Not rtn Is Nothing Then
                        MyArray(25) = gAuftrag.Anzahl
                        MyArray(13) = gAuftrag.GR
                        MyArray(14) = gAuftrag.PV
                        rtn.CopyTo(MyArray, 30)
                        m_DRANETRA_Status.DRANETRA_AuftragFertig(m_KanalNR, m_AuftragNR, MyArray)
                    Else
                        ' An empty result gives 10081; an exception gives 10080 with the exception
                        ' text.
                        m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "PV " & gAuftrag.GR.ToString & "/" & gAuftrag.PV.ToString & " Error reading", 10081, MyArray)
                    End If
                Catch ex As Exception
                    m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "PV " & gAuftrag.GR.ToString & "/" & gAuftrag.PV.ToString & " Error reading:" & ex.ToString, 10080, MyArray)
                    Exit Sub
                End Try
            End If

            If gAuftrag.Auftragstyp = 3 Then
                Dim rtn As Integer = -1
                Dim Nummer As Integer = 0
                Try
                    If gAuftrag.VarTyp = 8 Then
                        ' For variable type 8, the offset comes from element 28 instead of 24.
                        gAuftrag.Offset = iVKKDat(28)
                    End If
                    ' Nummer records how far the write got and appears in the 10180 message if an
                    ' exception follows.
                    Nummer = 1
                    Dim cTag As New AB_Logix5000_EIP.Tag_Struct
                    Nummer = 2
                    ' Only known tags or dotted member names are written; otherwise rtn stays -1
                    ' and the host gets 10181.
                    If Logix.TagDictionary.ContainsKey(sItemName) Or sItemName.IndexOf(".") > -1 Then
                        Nummer = 3
                        Dim bSize As Byte = 0

                        If sItemName.IndexOf(".") = -1 Then
                            Nummer = 4
                            cTag = Logix.TagDictionary.Item(sItemName)
                            bSize = Logix.GetDataTypeSize(cTag.Type)
                        Else
                            Nummer = 5
                            ' For a name like T4.PRE, the part before the dot selects the tag and
                            ' the part after it looks up the member's data type in MemberDict.
                            cTag = Logix.TagDictionary.Item(sItemName.Substring(0, sItemName.IndexOf(".")))
                            bSize = Logix.GetDataTypeSize(cTag.MemberDict.Item(sItemName.Substring(sItemName.IndexOf(".") + 1)))
                        End If


                        Nummer = 6
                        ' When fewer words are sent than one element holds, the element is read
                        ' first so the untouched word keeps its value. Example with a 4-byte
                        ' element and Anzahl 1: offset 4 reads from 4 and keeps word 1 in
                        ' MyArray(31). Offset 5 reads from 4, moves the new value to MyArray(31),
                        ' puts the read low word in MyArray(30) and writes at offset 4.
                        If gAuftrag.Anzahl * 2 < bSize Then
                            Nummer = 7
                            Dim rwr() As Short
                            If gAuftrag.Offset Mod (bSize / 2) = 0 Then
                                rwr = Logix.Read(sItemName, gAuftrag.Anzahl * 2, gAuftrag.Offset)
                            Else
                                rwr = Logix.Read(sItemName, gAuftrag.Anzahl * 2, gAuftrag.Offset - 1)
                            End If

                            Nummer = 8
                            If gAuftrag.Offset Mod (bSize / 2) = 0 Then
                                MyArray(31) = rwr(1)
                            Else
                                MyArray(31) = MyArray(30)
                                MyArray(30) = rwr(0)
                                gAuftrag.Offset = gAuftrag.Offset - 1
                            End If
                            Nummer = 9
                        End If


                        ' Data words come from MyArray(30) to (33), in the platform byte order
                        ' used by BitConverter.
                        Dim Byte0() As Byte = BitConverter.GetBytes(MyArray(30))
                        Dim Byte1() As Byte = BitConverter.GetBytes(MyArray(31))
                        Dim Byte2() As Byte = BitConverter.GetBytes(MyArray(32))
                        Dim Byte3() As Byte = BitConverter.GetBytes(MyArray(33))

                        Dim makelen As Integer = 8


                            ' The buffer is always 16 bytes whatever Anzahl is; only the first 8
                            ' are filled from those four words and the rest stay zero.
                            ReDim WriteBuffer(2 * makelen - 1)
                            Byte0.CopyTo(WriteBuffer, 0)
                            Byte1.CopyTo(WriteBuffer, 2)
                            Byte2.CopyTo(WriteBuffer, 4)
                            Byte3.CopyTo(WriteBuffer, 6)


                        Nummer = 10
                        rtn = Logix.Write(sItemName, gAuftrag.Offset, WriteBuffer)
                    End If

                    ' Zero from Logix.Write means success; any other value is turned into text by
                    ' GetStatusMessage and reported as 10181.
                    If rtn = 0 Then
                        MyArray(25) = gAuftrag.Anzahl
                        MyArray(13) = gAuftrag.GR
                        MyArray(14) = gAuftrag.PV
                        m_DRANETRA_Status.DRANETRA_AuftragFertig(m_KanalNR, m_AuftragNR, MyArray)
                    Else
                        m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "Error writing: " & Logix.GetStatusMessage(rtn), 10181, MyArray)
                        Exit Sub
                    End If
                Catch ex As Exception
                    m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "Error writing [" & CStr(Nummer) & "]:" & ex.ToString, 10180, MyArray)
                End Try
            End If

        End If

    End Sub

    Private Sub ErrorMessageHandler(ByVal sender As Object, ByVal Arg As ErrorMessageEventArgs)
        ' Library errors reach the host as 11000 plus the library code, whether or not debug mode
        ' is on.
        m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, Arg.message, 11000 + Arg.errorCode, MyArray)
    End Sub


    Private Sub StatusMessageHandler(ByVal sender As Object, ByVal Arg As ErrorMessageEventArgs)
        ' Status messages are forwarded only in debug mode, using -1 like the job traces.
        If DebugMode Then
            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, Arg.message, -1, MyArray)
        End If
    End Sub

    ''' <summary>
    ''' Decoded job, refilled from the job array by each DRANETRA_Auftrag call; the write path may
    ''' change Offset before Logix.Write.
    ''' </summary>
    Public Structure Auftrag_Structure
        Public GR As Short
        Public PV As Short
        Public Offset As Short
        Public Anzahl As Short
        Public VarTyp As Short
        Public AuffrischModus As Short
        Public Datenbereich As Short
        Public Station As Short
        Public VarZeit As Short
        Public ServerName As String
        Public TopicName As String
        Public GlobalName As String
        Public Auftragstyp As Short
    End Structure

    Public Structure TC
        Public Timestamp As Long
        Public Offset As Integer
        Public Anzahl As Integer
        Public Typ As String
        Public Stat() As Short
        Public ACC() As Short
        Public PRE() As Short
    End Structure

End Class
