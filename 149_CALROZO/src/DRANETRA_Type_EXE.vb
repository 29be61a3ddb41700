Imports System.Runtime.InteropServices
Imports Schnittstellen

Partial Public Class DRANETRA_Type_EXE
    Implements Schnittstellen.iDRANETRA_Type, System.IDisposable

    ''' <summary>
    ''' Word indices (Int16) of the status map, as the EXE drivers read and write them. Changing a
    ''' number changes what that shared word means.
    ''' </summary>
    Private Enum SM_DRANETRA_Status As Integer
        Starting = 1
        Working = 2
        CallBack = 3
        Ending = 4
        StringInfo = 5
        Lebenscounter_EXE = 6
        Lebenscounter_CALROZO = 7
        DebugMode = 8
        Fehlercode = 9

    End Enum

    ''' <summary>
    ''' What the host is waiting for: Init until the driver has taken the start request.
    ''' </summary>
    Private Enum DRANETRA_Status
        DRANETRA_Status_Idle
        DRANETRA_Status_Init
    End Enum
    Private MemoryMap_DRANETRA_Job_Read As ModSharedMemory.MemoryMap
    Private MemoryMap_DRANETRA_Job_Write As ModSharedMemory.MemoryMap

    Private MemoryMap_DRANETRA_CB As ModSharedMemory.MemoryMap
    Private MemoryMap_DRANETRA_Status As ModSharedMemory.MemoryMap
    Private MemoryMap_DRANETRA_Init As ModSharedMemory.MemoryMap

    Private bMemoryMap_DRANETRA_Job_Read As Boolean
    Private bMemoryMap_DRANETRA_Job_Write As Boolean

    Private bMemoryMap_DRANETRA_CB As Boolean
    Private bMemoryMap_DRANETRA_Status As Boolean
    Private bMemoryMap_DRANETRA_Init As Boolean

    Private DRANETRA_BeendenFlag As Boolean
    Private BearbeitungsThread As System.Threading.Thread

    Private m_iKanalNr As Integer
    Private m_iDRANETRA_Kennung As Integer
    Private m_Fehlertoleranz As Integer

    Private m_DRANETRA_Status As DRANETRA_Status
    Private m_HostCallBack As iDRANETRA_Status

    ''' <summary>
    ''' DRANETRA_INIT waits until this counter is 0 before it sends new init data.
    ''' </summary>
    Private m_iRemAuftrZähler As Integer 'Zähler für Remanenten-Aufträge

    Private bAuftragFertig As Boolean
    Private m_letzterAuftrag(,) As Short
    Private m_strDriverName As String
    Private m_iTicks As Integer
    Private m_iLetzter As Integer
    Private m_InitVKK() As Short
    Private m_iVKKDat(,) As Short
    Private Kanal_TYP_NR As Integer
    Private DRANETRA_Exe As System.Diagnostics.Process
    Private m_DebugKanal As Boolean
    Private m_Lebenscounter_EXE As Integer
    Private m_Lebenscounter_CALROZO As Integer
#Region " Interface "
    '-------------------------------------------------------------------------------------
    Sub DRANETRA_Auftrag(ByVal AuftragNR As Short, ByRef iVKKDat() As Short, ByVal sServerName As String, ByVal sTopicName As String, ByVal sGloVarName As String) Implements Schnittstellen.iDRANETRA_Type.DRANETRA_Auftrag
        '-------------------------------------------------------------------------------------
        '-------------------------------------------------------------------------------------
        Dim neuAUFTRAG(0) As Short
        Dim KanalStruktur(2047) As Short

        neuAUFTRAG(0) = AuftragNR

        Array.Copy(iVKKDat, KanalStruktur, Math.Min(iVKKDat.Length, 300))
        ' Server name, topic and global name follow from words 1024, 1280 and 1536, 256 words each,
        ' two characters per word, low byte first.
        Kopiere_Text(KanalStruktur, 1024, sServerName)
        Kopiere_Text(KanalStruktur, 1280, sTopicName)
        Kopiere_Text(KanalStruktur, 1536, sGloVarName)

        PublicModule.Kopiere_Array_in_SharedMemory(MemoryMap_DRANETRA_Job_Read, 4, KanalStruktur, 4, KanalStruktur.Length - 4)
        PublicModule.Kopiere_Array_in_SharedMemory(MemoryMap_DRANETRA_Job_Read, 0, KanalStruktur, 0, 3)
        ' The job number is written last, into word 3: the driver takes a job when that word changes.
        PublicModule.Kopiere_Array_in_SharedMemory(MemoryMap_DRANETRA_Job_Read, 3, neuAUFTRAG, 0, neuAUFTRAG.Length)

    End Sub

    Private Sub Kopiere_Array_in_SharedMemory(ByVal MemoryMap As ModSharedMemory.MemoryMap, ByVal iStartElement As Integer, ByVal iArray() As Short, ByVal iElement As Integer, ByVal iElementAnz As Integer)

        PublicModule.Kopiere_Array_in_SharedMemory(MemoryMap, iStartElement, iArray, iElement, iElementAnz)

    End Sub

    Private Shared Sub Kopiere_Text(ByVal iArray() As Short, ByVal iStartElement As Integer, ByVal sText As String)
        Dim b(511) As Byte
        For i As Integer = 0 To Math.Min(Len(sText), 512) - 1
            b(i) = CByte(Asc(sText(i)) And &HFF)
        Next
        Buffer.BlockCopy(b, 0, iArray, iStartElement * 2, 512)
    End Sub

    Private Function Oeffne_SharedMemory(ByRef MemoryMap As ModSharedMemory.MemoryMap, ByVal strName As String, ByVal iLaenge As Integer) As Boolean
        'Namen wie im Treiber: /NR=<Kanal> öffnet DRANETRA_..._<Kanal + 1>
        MemoryMap.strName = strName & (m_iKanalNr + 1).ToString
        MemoryMap.MemoryLength = iLaenge
        If Not ModSharedMemory.OpenMemory(MemoryMap) Then Return False
        Dim Leer(iLaenge \ 2 - 1) As Short
        Kopiere_Array_in_SharedMemory(MemoryMap, 0, Leer, 0, Leer.Length)
        Return True
    End Function



    '-------------------------------------------------------------------------------------
    Public Property HostCallBack() As iDRANETRA_Status Implements iDRANETRA_Type.HostCallBack
        '-------------------------------------------------------------------------------------
        Get
            Return m_HostCallBack
        End Get
        Set(ByVal Value As iDRANETRA_Status)
            m_HostCallBack = Value
        End Set
    End Property

    '-------------------------------------------------------------------------------------
    Sub Bearbeiten()
        '-------------------------------------------------------------------------------------
        BearbeitungsThread = New System.Threading.Thread(AddressOf Thread_Bearbeiten)
        BearbeitungsThread.IsBackground = True
        ' Each call starts another polling thread.
        BearbeitungsThread.Start()
    End Sub

    '-------------------------------------------------------------------------------------
    Sub DRANETRA_Beenden(ByRef iVKKInit() As Short) Implements iDRANETRA_Type.DRANETRA_Beenden
        '-------------------------------------------------------------------------------------
        DRANETRA_BeendenFlag = True
        ' Thread_Bearbeiten tells the driver to end. A restart opens the maps anew and clears them, so wait until it has gone.
        If DRANETRA_Exe IsNot Nothing Then DRANETRA_Exe.WaitForExit(40 * 1000)
    End Sub

    '-------------------------------------------------------------------------------------
    Sub DRANETRA_INIT(ByVal KanalNR As Short, ByRef iVKK_INIT() As Short) Implements iDRANETRA_Type.DRANETRA_INIT
        '-------------------------------------------------------------------------------------
        Dim iTick As Integer

        Try
            m_iKanalNr = KanalNR
            m_InitVKK = iVKK_INIT

            'Shared Memory
            bMemoryMap_DRANETRA_Job_Read = Oeffne_SharedMemory(MemoryMap_DRANETRA_Job_Read, "DRANETRA_JOB_R_", 4096)
            bMemoryMap_DRANETRA_Job_Write = Oeffne_SharedMemory(MemoryMap_DRANETRA_Job_Write, "DRANETRA_JOB_W_", 4096)
            bMemoryMap_DRANETRA_CB = Oeffne_SharedMemory(MemoryMap_DRANETRA_CB, "DRANETRA_CB_", 8192)
            bMemoryMap_DRANETRA_Status = Oeffne_SharedMemory(MemoryMap_DRANETRA_Status, "DRANETRA_STATUS_", 2048)
            bMemoryMap_DRANETRA_Init = Oeffne_SharedMemory(MemoryMap_DRANETRA_Init, "DRANETRA_INIT_", 1024)

            Kopiere_Array_in_SharedMemory(MemoryMap_DRANETRA_Init, 0, iVKK_INIT, 0, iVKK_INIT.Length)

            Dim Fehler As Integer


            Dim NeustartFehler As Boolean
            Fehler = 0
            NeustartFehler = False
            Do
                Try

                    m_iKanalNr = KanalNR
                    DRANETRA_BeendenFlag = False
                    ' The start request must be in the status map before the driver starts: it
                    ' reads the init data when it sees it and then clears the word.
                    m_DRANETRA_Status = DRANETRA_Status.DRANETRA_Status_Init
                    Marshal.WriteInt16(MemoryMap_DRANETRA_Status.objMapViewPointer, SM_DRANETRA_Status.Starting * 2, 1)

                    If Neustart_DRANETRA_Exe(KanalNR) = False Then
                        Fehler = Fehler + 1
                        If Fehler > 3 Then
                            ' After the fourth failed start, End terminates the whole application
                            ' process, not only this channel.
                            DebugMeldung("DRANETRA Kanal " & KanalNR & " konnte nicht neu gestartet werden!", 0)
                            End
                        End If
                    End If


                Catch ex As Exception
                    DebugMeldung("DRANETRA_Type_EXE:DRANETRA_INIT " & ex.Message, 0)
                    NeustartFehler = True
                End Try
            Loop While NeustartFehler

            If BearbeitungsThread Is Nothing Then Bearbeiten()

            iTick = Environment.TickCount
            ' Thread_Bearbeiten sets the local status back to Idle as soon as the driver has taken
            ' the start request.
            Do Until m_DRANETRA_Status = DRANETRA_Status.DRANETRA_Status_Idle

                System.Threading.Thread.CurrentThread.Sleep(10)
                If Environment.TickCount - iTick > 20000 Then

                    DebugMeldung("DRANETRA_Type_EXE:DRANETRA_INIT Timeout", 0)
                    iVKK_INIT(9) = 7
                    Exit Do

                End If
            Loop

        Catch ex As Exception
            DebugMeldung("DRANETRA_Type_EXE:DRANETRA_INIT " & ex.Message, 0)
            iVKK_INIT(9) = 9
        End Try

    End Sub
    ''' <summary>
    ''' DRANETRA_InUse becomes True once the previous process has exited or cannot be queried, for
    ''' example when DRANETRA_Exe is Nothing. The wait also ends after 40 s.
    ''' </summary>
    Private Function Neustart_DRANETRA_Exe(ByVal KanalNR As Integer) As Boolean
        Dim iTick As Integer
        Const cMaxTime As Integer = 40 * 1000
        Dim DRANETRA_InUse As Boolean

        Neustart_DRANETRA_Exe = False
        iTick = Environment.TickCount
        Do Until DRANETRA_InUse = True Or Environment.TickCount - iTick > cMaxTime
            Try

                Try
                    If DRANETRA_Exe.HasExited = True Then
                        DRANETRA_InUse = True
                    End If
                Catch ex As Exception
                    DRANETRA_InUse = True
                End Try


            Catch ex As Exception
                DebugMeldung("DRANETRA_Type_EXE:Neustart " & ex.Message, 0)
                System.Threading.Thread.CurrentThread.Sleep(400)
            End Try
        Loop

        Try
            'Start the dranetra.exe with Work directory the same as vokl_log.txt

            Try
                'Close DRANETRA Exe before restarting
                If DRANETRA_Exe IsNot Nothing Then
                    ' Close releases the Process object's resources; it does not stop the process.
                    DRANETRA_Exe.Close()
                End If
            Catch ex As Exception
                'Nachfolgender Code wirft Exceptions, wenn Exe nicht mehr läuft
            End Try

            ' The driver takes "<project path> /NR=<channel>", as its Main parses it.
            DRANETRA_Exe = PublicModule.Start_DRANETRA_EXE(Kanal_Info(KanalNR).DLLName, m_ProjectFolder & " /NR=" & CStr(KanalNR))

            If DRANETRA_Exe Is Nothing Then
                Return False
            End If

            ' Any exception from here on makes the function return False.
            DRANETRA_Exe.PriorityClass = PublicModule.CALROZO_Priority

            Neustart_DRANETRA_Exe = True
        Catch ex As Exception
        End Try

    End Function

    '-------------------------------------------------------------------------------------
    ReadOnly Property DRANETRA_Version() As String Implements iDRANETRA_Type.DRANETRA_Version
        '-------------------------------------------------------------------------------------
        Get
            Try
                ' The driver writes its name into words 768..1023, high byte first.
                Dim Name() As Short = PublicModule.Kopiere_SharedMemory(MemoryMap_DRANETRA_Status, 768, 256)
                Return String.Concat(Name.Select(Function(w) ChrW((w >> 8) And &HFF) & ChrW(w And &HFF))).Trim(" "c, ChrW(0))
            Catch ex As Exception
                Return "0.0.0.0"
            End Try
        End Get
    End Property

    '-------------------------------------------------------------------------------------
    Private Sub Thread_Bearbeiten()
        '-------------------------------------------------------------------------------------
        Dim iTick As Integer
        Dim PublicArray() As Short
        Dim iCB As Integer
        Dim Status As IntPtr

        iTick = Environment.TickCount
        Status = MemoryMap_DRANETRA_Status.objMapViewPointer

        Do While Not DRANETRA_BeendenFlag

            Try
            If bMemoryMap_DRANETRA_Status Then

                ' The driver clears the Starting word once it has read the init data.
                If m_DRANETRA_Status = DRANETRA_Status.DRANETRA_Status_Init AndAlso Marshal.ReadInt16(Status, SM_DRANETRA_Status.Starting * 2) = 0 Then
                    m_DRANETRA_Status = DRANETRA_Status.DRANETRA_Status_Idle
                End If

                ' Life counters: the driver ends itself when CALROZO's counter stops changing.
                If Environment.TickCount - iTick > 500 Then
                    iTick = Environment.TickCount
                    m_Lebenscounter_CALROZO = m_Lebenscounter_CALROZO Mod 32767 + 1
                    Marshal.WriteInt16(Status, SM_DRANETRA_Status.Lebenscounter_CALROZO * 2, CShort(m_Lebenscounter_CALROZO))
                    m_Lebenscounter_EXE = Marshal.ReadInt16(Status, SM_DRANETRA_Status.Lebenscounter_EXE * 2)
                End If

                ' Callback map layout: word 0 the length, then GR, PV, count (an offset for array
                ' types) and the values, as DRANETRA_Ereignis reads them. The CallBack word holds
                ' the number of entries; clearing it lets the driver send the next batch.
                iCB = Marshal.ReadInt16(Status, SM_DRANETRA_Status.CallBack * 2)
                If iCB <> 0 Then
                    PublicArray = PublicModule.Kopiere_SharedMemory(MemoryMap_DRANETRA_CB, 0, 4096)
                    Marshal.WriteInt16(Status, SM_DRANETRA_Status.CallBack * 2, 0)
                    m_HostCallBack.DRANETRA_Ereignis(CShort(m_iKanalNr), PublicArray)
                End If

                ' The driver answers a job in the job write map: word 7 the job number, word 8 an
                ' error code. Both are cleared once the answer is taken.
                PublicArray = PublicModule.Kopiere_SharedMemory(MemoryMap_DRANETRA_Job_Write, 0, 301)
                If PublicArray(7) <> 0 Or PublicArray(8) <> 0 Then
                    PublicModule.Kopiere_Array_in_SharedMemory(MemoryMap_DRANETRA_Job_Write, 7, New Short() {0, 0}, 0, 2)
                    If PublicArray(8) <> 0 Then
                        m_HostCallBack.DRANETRA_Fehler(CShort(m_iKanalNr), "DRANETRA_Type_EXE", PublicArray(8), PublicArray)
                    Else
                        m_HostCallBack.DRANETRA_AuftragFertig(CShort(m_iKanalNr), PublicArray(7), PublicArray)
                    End If
                End If

            End If
            Catch ex As Exception
                DebugMeldung("DRANETRA_Type_EXE:Thread_Bearbeiten " & ex.Message, 0)
            End Try

            Threading.Thread.Sleep(1)

        Loop

        DRANETRA_Beenden_FIXED()

    End Sub

    ''' <summary>
    ''' Tells the driver through the Ending word to end itself.
    ''' </summary>
    Private Sub DRANETRA_Beenden_FIXED()
        Marshal.WriteInt16(MemoryMap_DRANETRA_Status.objMapViewPointer, SM_DRANETRA_Status.Ending * 2, 1)
        BearbeitungsThread = Nothing
    End Sub

#End Region

#Region " Konstruktor / Destruktor "

    '-------------------------------------------------------------------------------------
    Sub New()
        '-------------------------------------------------------------------------------------
        MyBase.New()

    End Sub

#End Region


    ''' <summary>
    ''' Closes the five maps.
    ''' </summary>
    Public Sub Dispose() Implements System.IDisposable.Dispose


        ModSharedMemory.CloseMemory(MemoryMap_DRANETRA_Job_Read)
        ModSharedMemory.CloseMemory(MemoryMap_DRANETRA_Job_Write)

        ModSharedMemory.CloseMemory(MemoryMap_DRANETRA_CB)
        ModSharedMemory.CloseMemory(MemoryMap_DRANETRA_Status)
        ModSharedMemory.CloseMemory(MemoryMap_DRANETRA_Init)


    End Sub

End Class
