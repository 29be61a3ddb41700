Imports System.Runtime.InteropServices
Imports Schnittstellen

Partial Public Class DRANETRA_Type_EXE
    Implements Schnittstellen.iDRANETRA_Type, System.IDisposable

    ''' <summary>
    ''' These values are compared with the Int32 at byte offset 0 of the status map. Changing a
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

    Private m_DRANETRA_Status As iDRANETRA_Status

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
        Dim neuAUFTRAG(3) As Short
        Dim KanalStruktur() As Short
        Dim SchrittStruktur(,) As Short

        neuAUFTRAG(BI_ID_AUFTRAG_NEU) = AuftragNR
        neuAUFTRAG(BI_ID_KENNUNG) = m_iDRANETRA_Kennung
        neuAUFTRAG(BI_ID_DRIVER_NR) = CShort(m_iKanalNr)

        ReDim SchrittStruktur(m_iVKKDat.GetUpperBound(0), KanalTableInfo.Step_Anz_StepInfos + PublicModule.StepSize - 1)
        ReDim KanalStruktur(KanalTableInfo.CALROZO_Kopf_SizeInfo)

        Array.Copy(m_iVKKDat, SchrittStruktur, m_iVKKDat.Length)

        'Setzen des Kanaltypes
        iVKKDat(KanalTableInfo.AnzahlSchritte) = CShort(PublicModule.iAnzGestepptSchritte)
        ' iVKKDat is ByRef, so the caller's array also gets the step count and the channel type.
        iVKKDat(KanalTableInfo.KanalTyp) = CShort(Kanal_TYP_NR)
        ' This copies CALROZO_Kopf_SizeInfo + 1 elements. iVKKDat must be at least that long, or
        ' Array.Copy throws.
        Array.Copy(iVKKDat, KanalStruktur, KanalStruktur.Length)

        ' Rounds up to whole blocks of direkt_Array_Groesse shorts. For example, 33 elements with
        ' a block size of 16 give (33 + 15) \ 16 = 3.
        neuAUFTRAG(BI_ID_KANAL_BLOCK_COUNT) = CShort((KanalStruktur.Length + PublicModule.direkt_Array_Groesse - 1) \ PublicModule.direkt_Array_Groesse)
        neuAUFTRAG(BI_ID_STEP_BLOCK_COUNT) = CShort((PublicModule.StepSize * PublicModule.iAnzGestepptSchritte + PublicModule.direkt_Array_Groesse - 1) \ PublicModule.direkt_Array_Groesse)

        PublicModule.Kopiere_Array_in_SharedMemory(MemoryMap_DRANETRA_Job_Write, 0, KanalStruktur, 0, KanalStruktur.Length)
        ' The step data starts right after the channel header. It is taken from m_iVKKDat in
        ' row-major order, StepSize shorts per step.
        PublicModule.Kopiere_Array_in_SharedMemory(MemoryMap_DRANETRA_Job_Write, KanalStruktur.Length, m_iVKKDat, 0, PublicModule.StepSize * PublicModule.iAnzGestepptSchritte)
        ' The job header is written last and at element 0, so it replaces the first four shorts of
        ' the channel header. Its job number is the last value to change.
        PublicModule.Kopiere_Array_in_SharedMemory(MemoryMap_DRANETRA_Job_Write, 0, neuAUFTRAG, 0, neuAUFTRAG.Length)

    End Sub

    Private Sub Kopiere_Array_in_SharedMemory(ByVal MemoryMap As ModSharedMemory.MemoryMap, ByVal iStartElement As Integer, ByVal iArray() As Short, ByVal iElement As Integer, ByVal iElementAnz As Integer)

        PublicModule.Kopiere_Array_in_SharedMemory(MemoryMap, iStartElement, iArray, iElement, iElementAnz)

    End Sub



    '-------------------------------------------------------------------------------------
    Public Property HostCallBack() As iDRANETRA_Status Implements iDRANETRA_Type.HostCallBack
        '-------------------------------------------------------------------------------------
        Get
            Return m_DRANETRA_Status
        End Get
        Set(ByVal Value As iDRANETRA_Status)
            m_DRANETRA_Status = Value
        End Set
    End Property

    '-------------------------------------------------------------------------------------
    Sub Bearbeiten()
        '-------------------------------------------------------------------------------------
        BearbeitungsThread = New System.Threading.Thread(AddressOf Thread_Bearbeiten)
        ' Each call starts another polling thread.
        BearbeitungsThread.Start()
    End Sub

    '-------------------------------------------------------------------------------------
    Sub DRANETRA_Beenden(ByRef iVKKInit() As Short) Implements iDRANETRA_Type.DRANETRA_Beenden
        '-------------------------------------------------------------------------------------
        DRANETRA_BeendenFlag = True
    End Sub

    '-------------------------------------------------------------------------------------
    Sub DRANETRA_INIT(ByVal KanalNR As Short, ByRef iVKK_INIT() As Short) Implements iDRANETRA_Type.DRANETRA_INIT
        '-------------------------------------------------------------------------------------
        Dim iTick As Integer
        Dim Hilf() As Short
        Dim firstADR As IntPtr
        Dim iAnzSchritte As Integer
        Dim Fehlertext As String
        Dim bNoData As Boolean
        Dim gQuellAddress As IntPtr

        Try
            iTick = Environment.TickCount
            m_DRANETRA_Status = iDRANETRA_Status.DRANETRA_Status_End
            ' After 30 s an error is logged on every 10 ms pass. The loop ends only when the
            ' status is Idle and no remanent jobs are left.
            Do Until m_DRANETRA_Status = iDRANETRA_Status.DRANETRA_Status_Idle And m_iRemAuftrZähler = 0
                System.Threading.Thread.CurrentThread.Sleep(10)

                If Environment.TickCount - iTick > 30000 Then

                    LogError("DRANETRA_Type_EXE:DRANETRA_INIT ", 6, VBErrChannel)

                End If
            Loop

            iAnzSchritte = iVKK_INIT(KanalTableInfo.AnzahlSchritte)
            If iAnzSchritte = 0 Then
                Fehlertext = "Anzahl Schritte 0"
                LogError("DRANETRA_Type_EXE:DRANETRA_INIT" & Fehlertext, 8, VBErrChannel)
            End If

            'Shared Memory
            firstADR = MemoryMap_DRANETRA_Init.m_globalData

            ' Writes 10 + steps × Step_Anz_StepInfos shorts. For example, 5 steps with 20 infos
            ' give 110 shorts, so iVKK_INIT must hold at least that many.
            Kopiere_Array_in_SharedMemory(MemoryMap_DRANETRA_Init, 0, iVKK_INIT, 0, 10 + iAnzSchritte * KanalTableInfo.Step_Anz_StepInfos)

            ReDim Hilf(21)

            ' The first 22 shorts are 44 bytes. Byte offsets 40 and 42 are short indexes 20 and
            ' 21, so they must stay in step with the MAI_Checksumme and MAI_Fehlertoleranz index
            ' constants.
            Marshal.Copy(firstADR, Hilf, 0, 22)
            If Hilf(KanalTableInfo.CALROZO_Kopf_SizeInfo_MAI_Checksumme) <> MAI_CKS Then
                Marshal.WriteInt16(firstADR + 40, MAI_CKS)
            End If
            If Hilf(KanalTableInfo.CALROZO_Kopf_SizeInfo_MAI_Fehlertoleranz) <> m_Fehlertoleranz Then
                Marshal.WriteInt16(firstADR + 42, m_Fehlertoleranz)
            End If

            Marshal.Copy(firstADR, Hilf, 0, 22)

            Dim Fehler As Integer


            Dim NeustartFehler As Boolean
            Fehler = 0
            NeustartFehler = False
            Do
                Try

                    m_iKanalNr = KanalNR
                    DRANETRA_BeendenFlag = False
                    ' The status must be set before the driver starts so that Thread_Bearbeiten
                    ' passes it on as the command word.
                    m_DRANETRA_Status = iDRANETRA_Status.DRANETRA_Status_Init
                    bMemoryMap_DRANETRA_Init = True

                    If Neustart_DRANETRA_Exe(KanalNR) = False Then
                        Fehler = Fehler + 1
                        If Fehler > 3 Then
                            ' After the fourth failed start, End terminates the whole application
                            ' process, not only this channel.
                            LogError("DRANETRA Kanal " & KanalNR & " konnte nicht neu gestartet werden!", 0, VBErrProg)
                            End
                        End If
                    End If


                Catch ex As Exception
                    LogError(, 8, VBErrProg)
                    NeustartFehler = True
                End Try
            Loop While NeustartFehler

            iTick = Environment.TickCount
            ' Thread_Bearbeiten sets the local status back to Idle as soon as it has written a
            ' request to the status map.
            Do Until m_DRANETRA_Status = iDRANETRA_Status.DRANETRA_Status_Idle

                System.Threading.Thread.CurrentThread.Sleep(10)
                If Environment.TickCount - iTick > 20000 Then

                    LogError("DRANETRA_Type_EXE:DRANETRA_INIT ", 7, VBErrChannel)

                End If
            Loop

            ' iVKK_INIT must already have at least 22 elements here, or Marshal.Copy throws.
            Marshal.Copy(firstADR, iVKK_INIT, 0, 22)
            If iVKK_INIT(0) <> 2 Or iVKK_INIT(1) <> 0 Then

                Do While iVKK_INIT.Length < 22
                    ' The length doubles until it reaches 22, for example 8 → 16 → 32.
                    ReDim Preserve iVKK_INIT(iVKK_INIT.Length * 2 - 1)
                Loop

            End If

            'Init Array neuberechnen (falls Anzahl Schritte verändert wurde)
            iAnzSchritte = iVKK_INIT(KanalTableInfo.AnzahlSchritte)

            'Shared Memory
            ReDim Hilf(21)
            bNoData = False


            Marshal.Copy(firstADR, Hilf, 0, 22)

            ' The steps are only read back if all three sizes in the header match the host's
            ' constants. On any mismatch the array keeps only the header read above.
            If Hilf(KanalTableInfo.CALROZO_Kopf_SizeInfo) <> KanalTableInfo.CALROZO_Kopf_SizeInfo Then bNoData = True
            If Hilf(KanalTableInfo.CALROZO_Kopf_SizeInfo_KMX) <> KOPF_SizeInfo_KMX Then bNoData = True
            If Hilf(KanalTableInfo.CALROZO_Kopf_SizeInfo_SCH) <> KanalTableInfo.Step_Anz_StepInfos Then bNoData = True

            If bNoData = False Then ' wenn Sizes später neu ermittelt werden dann das Array vergößern

                ' The new length is the header plus the steps. For example, a header of 22 and 5
                ' steps × 20 infos give 122 elements, upper bound 121.
                ReDim Preserve iVKK_INIT(KanalTableInfo.CALROZO_Kopf_SizeInfo + iAnzSchritte * KanalTableInfo.Step_Anz_StepInfos - 1)

                iTick = Environment.TickCount
                ' End is passed on to the driver by the polling thread. This wait allows only 1 s
                ' before logging on every pass.
                m_DRANETRA_Status = iDRANETRA_Status.DRANETRA_Status_End
                Do Until m_DRANETRA_Status = iDRANETRA_Status.DRANETRA_Status_Idle
                    System.Threading.Thread.CurrentThread.Sleep(1)
                    If Environment.TickCount - iTick > 1000 Then

                        LogError("DRANETRA_Type_EXE:DRANETRA_INIT ", 1, VBErrChannel)

                    End If
                Loop

                gQuellAddress = firstADR
                Marshal.Copy(gQuellAddress, iVKK_INIT, 0, KanalTableInfo.CALROZO_Kopf_SizeInfo)
                ' Each element is a 2-byte Short, so the step data begins CALROZO_Kopf_SizeInfo * 2
                ' bytes after the start of the map.
                gQuellAddress = New IntPtr(firstADR.ToInt32 + KanalTableInfo.CALROZO_Kopf_SizeInfo * 2)
                Marshal.Copy(gQuellAddress, iVKK_INIT, KanalTableInfo.CALROZO_Kopf_SizeInfo, iAnzSchritte * KanalTableInfo.Step_Anz_StepInfos)
            Else
            End If

        Catch ex As Exception
            LogError(, 9, VBErrChannel)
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
                LogError(, 0, VBErrChannel)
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

            ' Arguments are "DRANETRA", the channel number and EXE_Endung, separated by spaces. The
            ' working folder is Exe_Path\DRANETRA.
            DRANETRA_Exe = PublicModule.Start_DRANETRA_EXE("DRANETRA " & CStr(KanalNR) & " " & PublicModule.EXE_Endung, PublicModule.Exe_Path & "\DRANETRA")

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
                Return MemoryMap_DRANETRA_Status.DRANETRA_Version(&H80000000, Marshal.PtrToStringAnsi(MemoryMap_DRANETRA_Status.m_globalData, 4))
            Catch ex As Exception
                Return "0.0.0.0"
            End Try
        End Get
    End Property

    '-------------------------------------------------------------------------------------
    Private Sub Thread_Bearbeiten()
        '-------------------------------------------------------------------------------------
        Dim iTick As Integer
        Dim iLastLebensZeichen_DRANETRA As Integer
        Dim iLokalStatus As Integer
        Dim PublicArray() As Short
        Dim iCB As Integer
        Dim PublicIndex As Integer
        Dim PublicAuftragID As Integer
        Dim RecipeSwitching As Boolean

        iTick = Environment.TickCount
        iLastLebensZeichen_DRANETRA = Environment.TickCount
        iLokalStatus = 0
        iCB = 0
        PublicIndex = 0
        PublicAuftragID = 0
        RecipeSwitching = False

        DRANETRA_Beenden_FIXED()

        ' Debug.Assert only takes effect in debug builds.
        Debug.Assert(MemoryMap_DRANETRA_Status.bInit = False)


        Do While Not DRANETRA_BeendenFlag

            If MemoryMap_DRANETRA_Status IsNot Nothing Then

                ' A host request is passed on by writing m_DRANETRA_Status as the command word. The
                ' local value goes back to Idle at once, and that is what the waits in DRANETRA_INIT
                ' poll for.
                If m_DRANETRA_Status <> 0 Then
                    If Not m_DRANETRA_Status = iDRANETRA_Status.DRANETRA_Status_Idle Then

                        Marshal.WriteInt32(MemoryMap_DRANETRA_Status.m_globalData, 0, CType(m_DRANETRA_Status, Integer))
                        m_DRANETRA_Status = iDRANETRA_Status.DRANETRA_Status_Idle

                    End If
                End If

                ' The code acts only when the word differs from the last value seen. Writing 0
                ' after handling makes the next read differ, so a repeated command is noticed
                ' again.
                If Marshal.ReadInt32(MemoryMap_DRANETRA_Status.m_globalData, 0) <> iLokalStatus Then

                    iLokalStatus = Marshal.ReadInt32(MemoryMap_DRANETRA_Status.m_globalData, 0)

                    Select Case iLokalStatus

                        Case CType(SM_DRANETRA_Status.Starting, Integer)

                            Marshal.WriteInt32(MemoryMap_DRANETRA_Status.m_globalData, 0, 0)

                        Case CType(SM_DRANETRA_Status.Working, Integer)

                            If m_DRANETRA_Status = iDRANETRA_Status.DRANETRA_Status_Init Then
                                PublicArray = PublicModule.Kopiere_SharedMemory(MemoryMap_DRANETRA_Init, 0, 0)
                                m_Fehlertoleranz = PublicArray(KanalTableInfo.CALROZO_Kopf_SizeInfo_MAI_Fehlertoleranz)

                            ElseIf m_DRANETRA_Status = iDRANETRA_Status.DRANETRA_Status_Processing Then

                                m_iVKKDat = PublicModule.Kopiere_SharedMemory(MemoryMap_DRANETRA_Job_Read)



                            ElseIf m_DRANETRA_Status = iDRANETRA_Status.DRANETRA_Status_End Then

                                PublicModule.Kopiere_SharedMemory(MemoryMap_DRANETRA_Init, PublicArray, 0, 0, PublicModule.StepSize * PublicModule.iAnzGestepptSchritte + 10)

                            Else
                            End If
                            Marshal.WriteInt32(MemoryMap_DRANETRA_Status.m_globalData, 0, 0)
                            m_DRANETRA_Status = iDRANETRA_Status.DRANETRA_Status_Idle

                        Case CType(SM_DRANETRA_Status.CallBack, Integer)

                            ' The command is acknowledged before the callback data is read.
                            Marshal.WriteInt32(MemoryMap_DRANETRA_Status.m_globalData, 0, 0)

                            ' Callback map layout: Int16 index at byte 0, Int16 job ID at byte 2,
                            ' payload from byte 4.
                            PublicIndex = Marshal.ReadInt16(MemoryMap_DRANETRA_CB.m_globalData, 0)
                            PublicAuftragID = Marshal.ReadInt16(MemoryMap_DRANETRA_CB.m_globalData, 2)

                            PublicArray = PublicModule.Kopiere_SharedMemory(MemoryMap_DRANETRA_CB, 4, 6)


                            ' This reads bytes 0–3 as one Int32. On little-endian x86 the index is
                            ' the low half, for example index 3 with job 1 gives 65539.
                            iCB = Marshal.ReadInt32(MemoryMap_DRANETRA_CB.m_globalData, 0)

                            m_DRANETRA_Status = iDRANETRA_Status.DRANETRA_Status_Idle

                        Case CType(SM_DRANETRA_Status.StringInfo, Integer)

                        Case CType(SM_DRANETRA_Status.Lebenscounter_EXE, Integer)

                            ' The counter value sits at byte offset 4 of the status map, after the
                            ' command word.
                            m_Lebenscounter_EXE = Marshal.ReadInt32(MemoryMap_DRANETRA_Status.m_globalData, 4)

                            Marshal.WriteInt32(MemoryMap_DRANETRA_Status.m_globalData, 0, 0)

                        Case CType(SM_DRANETRA_Status.Lebenscounter_CALROZO, Integer)
                            m_Lebenscounter_CALROZO = Marshal.ReadInt32(MemoryMap_DRANETRA_Status.m_globalData, 4)
                            Marshal.WriteInt32(MemoryMap_DRANETRA_Status.m_globalData, 0, 0)

                            ' Records the tick of the last CALROZO counter received.
                            iLastLebensZeichen_DRANETRA = Environment.TickCount
                        Case Else


                    End Select

                End If

            End If

            Threading.Thread.Sleep(1)

        Loop

        DRANETRA_Beenden_FIXED()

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
    ''' All five maps must be assigned. A Nothing map throws here and leaves the maps after it
    ''' undisposed.
    ''' </summary>
    Public Sub Dispose() Implements System.IDisposable.Dispose


        MemoryMap_DRANETRA_Job_Read.Dispose()
        MemoryMap_DRANETRA_Job_Write.Dispose()

        MemoryMap_DRANETRA_CB.Dispose()
        MemoryMap_DRANETRA_Status.Dispose()
        MemoryMap_DRANETRA_Init.Dispose()


    End Sub

End Class
