' Serves one numbered channel for a host that first sets HostCallBack, then calls DRANETRA_INIT,
' then calls DRANETRA_Auftrag for each job, and finally DRANETRA_Beenden. Each job copies fields
' from the host's Short array into gAuftrag and MyArray and, on request, loads station IP
' addresses from a file into the per-station table SKS before calling GoForGold. SKS is indexed by
' station number and holds each station's TcpClient, receive buffer, accumulated text and status.
' The private helpers write text to a station's stream, drain or read it, and cut R…Z frames out
' of the received text. Run-length coders for Byte and Int16 arrays are also exposed.
Option Strict Off
Option Explicit On

Imports Schnittstellen
Imports System.Net.Sockets
Imports System.Text



Partial Public Class DRANETRA_Type
    Implements iDRANETRA_Type

    Private m_DRANETRA_Status As iDRANETRA_Status
    ''' <summary>
    ''' Work array of 301 entries, indices 0 to 300, that is passed with every DRANETRA_Fehler call
    ''' and filled from iVKKDat by DRANETRA_Auftrag.
    ''' </summary>
    Dim MyArray(300) As Short
    Private m_AuftragNR As Short
    Public Structure Auftrag_Structure
        Public GR As Short
        Public PV As Short
        Public Offset As Short
        Public Anzahl As Short
        Public VarTyp As Short
        Public AuffrischModus As Short
        Public Intervall As Short
        Public ArrayOffset As Short
        Public Datenbereich As Short
        Public Station As Short
        Public VarZeit As Short
        Public ServerName As String
        Public TopicName As String
        Public GlobalName As String
        Public Auftragstyp As Short
    End Structure


    Private Const Version As String = "V1.26 LanneTec TCPIP INTERN"
    Private Const iVersion As Integer = 126

    Private m_KanalNR As Short
    ''' <summary>
    ''' One entry per station number 0 to 255; gAuftrag.Station and the station numbers in the
    ''' address file index it directly.
    ''' </summary>
    Private SKS(255) As SocketStructure
    ''' <summary>
    ''' Set once in DRANETRA_INIT from iVKKInit(4) plus one, and never below 3.
    ''' </summary>
    Private Fehlertoleranz As Short

    Dim DebugMode As Boolean

    Private z1 As Integer

    Private Ergebnis As String

    Private Zeit0, Zeit1, Zeit2, Zeit3, Zeit4 As Long


    Public Structure SocketStructure
        Public NR As Integer
        Public SK As TcpClient
        Public Data() As Byte
        Public DataLength As Integer
        Public sData As String
        Public Status As Short
        Public FehlerZähler As Short
        Public ADRESS As String
    End Structure


    Private gsServerName, gsTopicName, gsGlobalName As String


    ''' <summary>
    ''' Holds the current job; DRANETRA_Auftrag overwrites it on every call that is not rejected as
    ''' re-entrant.
    ''' </summary>
    Private gAuftrag As Auftrag_Structure


    '----------------------------------------------------------------------------------
    ' Teil der iDRANETRA_Type-interface
    '----------------------------------------------------------------------------------
    Public Property HostCallBack() As iDRANETRA_Status Implements iDRANETRA_Type.HostCallBack
        Get
            HostCallBack = m_DRANETRA_Status
        End Get
        Set(ByVal Value As iDRANETRA_Status)
            m_DRANETRA_Status = Value
        End Set
    End Property
    Public ReadOnly Property DRANETRA_Version() As String Implements iDRANETRA_Type.DRANETRA_Version
        Get
            DRANETRA_Version = Version
        End Get
    End Property

    ''' <summary>
    ''' HostCallBack must be set before this call, because the call logs through m_DRANETRA_Status.
    ''' </summary>
    Public Sub DRANETRA_INIT(ByVal KanalNR As Short, ByRef iVKKInit As Short()) Implements iDRANETRA_Type.DRANETRA_INIT

        m_KanalNR = KanalNR

        ' Slot 0 of the host's init array is incremented on every init call, so the host sees the
        ' change through ByRef.
        iVKKInit(0) += 1

        ' For example, iVKKInit(4)=0 gives 1, which is raised to 3, while iVKKInit(4)=5 gives 6.
        Fehlertoleranz = iVKKInit(4) + 1
        If (Fehlertoleranz < 3) Then
            Fehlertoleranz = 3
        End If

        For i As Integer = 0 To 255
            ' An empty address marks a station whose IP has not been loaded yet, which lets
            ' DRANETRA_Auftrag read the address file.
            SKS(i).ADRESS = ""
        Next


        m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, ("Fehlertoleranz= " + Fehlertoleranz.ToString), 0, MyArray)

    End Sub

    Public Sub DRANETRA_Auftrag(ByVal AuftragNR As Short, ByRef iVKKDat As Short(), ByVal sServerName As String, ByVal sTopicName As String, ByVal sGlobalName As String) Implements iDRANETRA_Type.DRANETRA_Auftrag

        ' Static, so the flag is shared by all calls on this instance; a call that arrives while
        ' another is still inside returns at once without touching gAuftrag.
        Static bReEntrance As Boolean

        Dim i As Short

        If bReEntrance Then
            Return
        Else

        End If

        bReEntrance = True

        m_AuftragNR = AuftragNR

        ' Fixed slots of the host array map to job fields: 1 is the job type, 13 to 15 are GR, PV
        ' and VarTyp, and 22 to 28 run from Station to ArrayOffset.
        gAuftrag.Auftragstyp = iVKKDat(1)
        gAuftrag.GR = iVKKDat(13)
        gAuftrag.PV = iVKKDat(14)
        gAuftrag.VarTyp = iVKKDat(15)

        gAuftrag.Station = iVKKDat(22)
        gAuftrag.Datenbereich = iVKKDat(23)
        gAuftrag.Offset = iVKKDat(24)
        gAuftrag.Anzahl = iVKKDat(25)
        gAuftrag.AuffrischModus = iVKKDat(26)
        gAuftrag.Intervall = iVKKDat(27)
        gAuftrag.ArrayOffset = iVKKDat(28)

        gAuftrag.ServerName = Trim(sServerName)
        gAuftrag.TopicName = sTopicName
        gAuftrag.GlobalName = sGlobalName.Trim()

        Dim sSKFile, sPath As String

        ' The address file is read only when the server name is the marker "!#IP_Adr_File" and the
        ' job's station has no address yet, so a station whose address is already set does not
        ' trigger another read.
        If (gAuftrag.ServerName <> "") And (SKS(gAuftrag.Station).ADRESS = "") AndAlso (gAuftrag.ServerName = "!#IP_Adr_File") Then
            sSKFile = ""
            sPath = ""

            ' The file is looked for in the directory of the module of the executing assembly,
            ' with a separator appended if missing.
            sSKFile = System.Reflection.Assembly.GetExecutingAssembly.GetModules()(0).FullyQualifiedName
            sPath = IO.Path.GetDirectoryName(sSKFile)

            If (Not sPath.EndsWith(IO.Path.DirectorySeparatorChar)) Then
                sPath += IO.Path.DirectorySeparatorChar
            End If

            sSKFile = sPath + "#IP_Adr.DAT"
            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "look for " + sSKFile, 0, MyArray)

            If (IO.File.Exists(sSKFile)) Then

                Dim finfo As IO.FileInfo = New IO.FileInfo(sSKFile)

                If (finfo.Length > 0) Then
                    m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "examine " + sSKFile, 0, MyArray)
                    Dim reader As IO.StreamReader = New IO.StreamReader(sSKFile)
                    ' Starts non-null so the loop is entered. When ReadLine returns Nothing at end
                    ' of file, Split yields a single element, so the Length check skips that pass
                    ' before the loop ends.
                    Dim sLine As String = "1"
                    Try
                    While (sLine IsNot Nothing)
                        sLine = reader.ReadLine
                        Dim el() As String = Split(sLine, ",")

                        If (el.Length > 1) Then
                            Dim iStationNR As Integer
                            Dim sIPAdress As String = el(1)
                            If Integer.TryParse(el(0), iStationNR) AndAlso (iStationNR <= 255) Then
                            If (iStationNR > 0) Then
                                SKS(iStationNR).ADRESS = sIPAdress.Trim()
                            End If
                            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "Station " + iStationNR.ToString + " = " + el(1), 0, MyArray)
                            End If

                        End If
                    End While
                    Finally
                    reader.Close()
                    End Try
                End If
            Else
                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "not found :" + sSKFile, 0, MyArray)
            End If

        End If

        ' Job type 2 copies only the first 30 entries into MyArray, type 3 copies the whole host
        ' array, and any other type leaves MyArray as it was.
        Select Case (gAuftrag.Auftragstyp)
            Case (2)
                For i = 0 To 29
                    MyArray(i) = iVKKDat(i)
                Next

            Case (3)
                For i = 0 To UBound(iVKKDat, 1)
                    MyArray(i) = iVKKDat(i)
                Next
        End Select

        ' Bit 0 of slot 29 switches debug mode: 1 or 3 turn it on, while 0 or 2 turn it off.
        If ((iVKKDat(29) And 1) <> 0) Then
            DebugMode = True
        Else
            DebugMode = False
        End If


        ' TickCount in milliseconds marks the start of this job before GoForGold runs.
        Zeit0 = System.Environment.TickCount

        GoForGold()

        bReEntrance = False

    End Sub

    Public Sub DRANETRA_Beenden(ByRef iVKKInit As Short()) Implements iDRANETRA_Type.DRANETRA_Beenden

        Try
            ' Only stations 1 to 255 with a non-zero Status are closed. An exception from any
            ' Close is caught outside the loop, so the stations after it stay open.
            For i As Short = 1 To 255
                If (SKS(i).Status <> 0) Then
                    SKS(i).SK.Close()
                End If
            Next
        Catch
        End Try
    End Sub

    Private Sub SendPuffer(ByVal StationNR As Integer, ByVal Message As String)

        Dim sendBytes() As Byte
        Dim i, Laenge As Short

        Try

            ' Each character becomes one byte through Asc, so the text is sent in the system's
            ' ANSI code page. Send errors go to the caller.
            Laenge = Len(Message)
            ' An empty message gives an array of length zero, so nothing is written.
            ReDim sendBytes(Laenge - 1)
            For i = 1 To Laenge
                sendBytes(i - 1) = CByte(Asc(Mid(Message, i, 1)))
            Next

            Dim myNetwork As NetworkStream = SKS(StationNR).SK.GetStream()
            myNetwork.Write(sendBytes, 0, Laenge)
            myNetwork.Flush()


        Catch er As Exception
            Dim er1 As String = er.ToString
            er1 = er1
            ' Rethrows the original exception with its stack, so the caller sees the socket error.
            Throw
        End Try
    End Sub
  
    Private Sub LoeschePuffer(ByVal StationNR As Integer)
        ' Zeroes the station's receive buffer in place; the buffer must already be allocated.
        Array.Clear(SKS(StationNR).Data, 0, SKS(StationNR).Data.Length)
    End Sub
    Private Sub LeereStream(ByVal StationNR As Integer)
        Dim myNetwork As NetworkStream
        Dim data() As Byte

        Dim gelesen As Integer
        Try
            myNetwork = SKS(StationNR).SK.GetStream()
            ' Discards whatever is pending with one Read of up to 10241 bytes. Errors are
            ' swallowed, so draining a closed or missing connection has no effect.
            If (myNetwork.DataAvailable) Then
                ReDim data(10240)
                gelesen = myNetwork.Read(data, gelesen, data.Length)
                gelesen += 1

            End If

        Catch ex As Exception
        End Try
    End Sub

    Private Sub LesePuffer(ByVal StationNR As Integer)

        Dim myNetwork As NetworkStream
        Dim data() As Byte
        Dim gelesen As Integer
        Dim sString As String
        Try

            myNetwork = SKS(StationNR).SK.GetStream()
            If myNetwork.DataAvailable Then
                ReDim data(10240)
                gelesen = myNetwork.Read(SKS(gAuftrag.Station).Data, 0, data.Length)

                sString = ""
                'convert the ascii bytes into a string.

                sString = GetStringFromBytearray(SKS(gAuftrag.Station).Data, 0, gelesen)

                ' Received text accumulates per station across reads, so a frame split over
                ' several packets is completed before CheckForEvent can cut it out.
                SKS(StationNR).sData += sString
                CheckForEvent(SKS(StationNR).sData)

            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub

    Private Function GetStringFromBytearray(ByVal b() As Byte, ByVal Offset As Integer, ByVal Length As Integer) As String
        Dim S As String = ""
        Dim i As Integer
        Dim Z As Byte
        ' The loop runs from Offset to Length-1, so Length acts as an end index; this equals a
        ' count only when Offset is 0, as in LesePuffer.
        For i = Offset To Length - 1
            Z = b(i)
            ' Printable bytes 32 to 127 are kept, byte 167 becomes "§", and all other bytes are
            ' dropped.
            Select Case Z
                Case 32 To 127
                    S = S + CStr(Chr(b(i)))
                Case 167
                    S = S + "§"
            End Select
        Next
        GetStringFromBytearray = S
    End Function

    Private Sub CheckForEvent(ByRef sdata As String)

        Dim p1, p2 As Integer
        p1 = InStr(1, sdata, "R")
        ' The search for "Z" starts after the first "R", so only a Z that follows the R closes the
        ' frame.
        p2 = InStr(p1 + 1, sdata, "Z")

        If (p1 > 0) And (p2 > 0) Then
            Dim s As String
            s = ""
            s = Mid(sdata, p1, p2 - p1)


            s = ""
            If (p1 > 1) Then
                s = Left(sdata, p1 - 1)
            End If

            If (p2 = sdata.Length) Then
            Else
                ' The first R through the first following Z is removed. For "abRxyZcd", p1=3 and
                ' p2=6, leaving "ab" plus "cd", which gives "abcd". Text without such a pair is
                ' left unchanged.
                s = s + Right(sdata, sdata.Length - p2)
            End If


            sdata = s



        End If
    End Sub


    ''' <summary>
    ''' Output is pairs of (repeat count minus one, value). For example, {5,5,5,7} encodes to
    ''' {2,5,0,7}. The counter stops at 255, so a run of 300 equal bytes splits into two pairs. An
    ''' empty array throws when Bytes(0) is read.
    ''' </summary>
    Public Function RLEEncode(ByRef Bytes() As Byte) As Byte()
        Dim CurrentByte As Byte = Bytes(0), CounterByte As Byte = 0
        Dim q As New Queue(Of Byte)
        For I As Integer = 1 To Bytes.Length - 1 Step 1
            If Bytes(I) = CurrentByte And CounterByte < &HFF Then
                CounterByte += 1
            Else
                q.Enqueue(CounterByte)
                q.Enqueue(CurrentByte)
                CurrentByte = Bytes(I)
                CounterByte = 0
            End If
        Next
        q.Enqueue(CounterByte)
        q.Enqueue(CurrentByte)
        RLEEncode = q.ToArray()
    End Function

    Public Function RLEDecode(ByRef Bytes() As Byte) As Byte()
        Dim q As New Queue(Of Byte)
        For I As Integer = 0 To Bytes.Length - 1 Step 2
            ' The inner loop runs count+1 times, which undoes the minus-one in the stored count:
            ' {2,5,0,7} gives three 5s and then one 7.
            For J As Integer = 0 To Bytes(I)
                q.Enqueue(Bytes(I + 1))
            Next
        Next
        RLEDecode = q.ToArray()
    End Function

    Public Function RLEEncode_INT16(ByRef Bytes() As Int16) As Int16()
        Dim CurrentByte As Int16 = Bytes(0), CounterByte As Int16 = 0
        Dim q As New Queue(Of Int16)
        ' The run counter is capped at 32767, the largest positive Int16, so a count never goes
        ' negative.
        Dim MaxWert As Int32 = &H7FFF

        For I As Integer = 1 To Bytes.Length - 1 Step 1
            If Bytes(I) = CurrentByte And CounterByte < MaxWert Then
                CounterByte += 1
            Else
                q.Enqueue(CounterByte)
                q.Enqueue(CurrentByte)
                CurrentByte = Bytes(I)
                CounterByte = 0
            End If
        Next
        q.Enqueue(CounterByte)
        q.Enqueue(CurrentByte)
        RLEEncode_INT16 = q.ToArray()
    End Function

    Public Function RLEDecode_INT16(ByRef Bytes() As Int16) As Int16()
        Dim q As New Queue(Of Int16)
        For I As Integer = 0 To Bytes.Length - 1 Step 2
            ' As in RLEDecode, each pair emits its value count+1 times; the input must have even
            ' length or Bytes(I+1) is out of range.
            For J As Integer = 0 To Bytes(I)
                q.Enqueue(Bytes(I + 1))
            Next
        Next
        RLEDecode_INT16 = q.ToArray()
    End Function

    Public Sub Sleep(ByVal ms As Integer)
        System.Threading.Thread.Sleep(ms)
    End Sub
    Public Sub Doevents()
        ' Processes pending Windows Forms messages on the calling thread, so other handlers can
        ' run before this call returns.
        System.Windows.Forms.Application.DoEvents()
    End Sub
End Class
