' Monitors one Windows process, chosen by name or PID, and publishes its memory, handle count, CPU
' share, PID, lookup state, elapsed time and average memory to process variables. FB_Init copies
' the host's parameter descriptors, reads the first name and PID, and starts a background thread.
' Once per wall-clock second, that thread calls GetProcessInfo, which queries WMI and fills the
' shared glbProcessInfo structure and the memory ring buffer. On each host cycle, FB_Execute
' rereads the two inputs into glbProcessInfo.Name and glbPID and writes the latest snapshot
' through VDF. FB_Close stops the polling thread.
Imports FB_Interfaces
Imports FB_Interfaces.Lannetec
Imports System.Management

Public Class cFB

    Implements FB_Interfaces.Lannetec.IFB


    Dim m_VDF As FB_Interfaces.Lannetec.IVDF
    Dim m_DEBUG As FB_Interfaces.Lannetec.IDEBUG
    Dim m_CALROZO As FB_Interfaces.Lannetec.IVOK

    Dim m_VISAMVB As FB_Interfaces.Lannetec.IVISAMVB
    Dim m_Timeout As Integer = 1000
    Dim m_Modus As Integer = 0
    Dim m_Error As Integer
    Dim m_Fehlerstring As String
    Dim m_BinNochDran As Boolean
    Dim Helper As Boolean
    Dim m_LanguageID As Integer
    Dim m_Condition As Integer
    Dim m_FB_RunningTime As Int64
    Dim m_FB_NR As Integer
    Dim BeendenFlag As Boolean = False
    ''' <summary>
    ''' Copies of the host's parameter descriptors, filled by FB_Init; slots beyond the host arrays
    ''' keep default values, so their Anzahl is 0 and they are skipped. Input slot 1 holds the
    ''' process name and slot 2 the PID; FB_Execute writes output slots 1 to 8.
    ''' </summary>
    Dim m_IN(255) As PV_Struct
    Dim m_Out(255) As PV_Struct
    Dim m_Name As String = "CALLARO FB_EXE_WORKLOAD"
    ''' <summary>
    ''' Counts reported to the host; they match the two input and eight output descriptions further
    ''' down.
    ''' </summary>
    Dim m_IN_Parameter_Length As Integer = 2
    Dim m_Out_Parameter_Length As Integer = 8

    Dim ThreadReading As System.Threading.Thread
    Dim strMessageboxtext As String = ""
    Dim p_ErrorString As String = ""
    Public Property FB_ErrorText As String Implements IFB.FB_ErrorText
        Get
            Return p_ErrorString
        End Get
        Set(value As String)
            p_ErrorString = value
        End Set
    End Property
    ''' <summary>
    ''' Ring buffer of recent positive memory readings in MB, filled by GetProcessInfo and averaged
    ''' by FB_Execute for output 8. Average(AverageMax) declares indexes 0 to 100, and AverageCount
    ''' is the index written last.
    ''' </summary>
    Dim AverageMax As Integer = 100
    Dim AverageCount As Integer = 0
    Dim Average(AverageMax) As Single
    ''' <summary>
    ''' Latest snapshot plus the selected name. The polling thread writes the measurement fields,
    ''' while FB_Execute writes Name and reads the rest, with no locking between them.
    ''' </summary>
    Dim glbProcessInfo As ProcessInfo
    ''' <summary>
    ''' PID taken from input 2; when it is above zero, GetProcessInfo uses it in preference to the
    ''' name.
    ''' </summary>
    Dim glbPID As Integer
    Dim Initflag As Boolean
    Dim LastActivty As Date
    ''' <summary>
    ''' Entries line up by position with the CategorieType values; IN_Parameter_Description(-1)
    ''' returns entry 0.
    ''' </summary>
    Dim Categories() As String = {"none", "logic", "data_management", "math_functions", "converter", "impulse_signal_gen", "management_ratios", "timer", "control", "handling_input_ass"}

    Private Enum CategorieType
        none = 0
        logic = 1
        data_management = 2
        math_functions = 3
        converter = 4
        impulse_signal_gen = 5
        management_ratios = 6
        timer = 7
        controlling = 8
        handling_input_ass = 9
    End Enum

    Private Enum Conditions
        FB_No_condition = 0 'FÜR FB ohne Bedingung, der nicht im SQl als FB registriert werden muss
        FB_Zyklisch = 1
        FB_VDF_BEDINGUNG = 2
        FB_Sekuendlich = 3
        FB_Sekuendlich_10 = 4
        FB_Minütlich = 5
        FB_Minütlich_5 = 6
        FB_Minütlich_10 = 7
        FB_Minütlich_15 = 8
        FB_Stündlich = 9
        FB_Tageswechsel = 10
        FB_TagesAbschluss = 11
        FB_Wochenwechsel = 12
        FB_Monatswechsel = 13
        FB_Jahreswechsel = 14
        FB_Bildwechsel = 30
        FB_Startabgeschlossen = 31
        FB_Beenden = 32
        FB_FehlerCALROZO = 33
        FB_Feldeingabe = 34
        FB_LayerÄnderung = 35
        FB_LAST = 36
    End Enum

    Public Property FB_Paused As Integer Implements IFB.FB_Paused
        Get

        End Get
        Set(value As Integer)

        End Set
    End Property

    Public ReadOnly Property FB_Threaded As Integer Implements IFB.FB_Threaded
        Get
            Return 0
        End Get
    End Property

    ''' <summary>
    ''' Runs on ThreadReading until FB_Close sets BeendenFlag. It checks the clock every 10 ms and
    ''' calls GetProcessInfo when the seconds value changes, so at most one WMI query starts per
    ''' second; a query that takes longer only delays the next check, and calls do not queue up.
    ''' </summary>
    Public Sub ReadSekuendlich()
        Dim s As Integer
        Dim d As DateTime = DateTime.Now
        s = d.Second
        While BeendenFlag = False
            If s <> DateTime.Now.Second Then 'sekündlich ausführen
                s = DateTime.Now.Second
                GetProcessInfo()
            Else

                System.Threading.Thread.Sleep(10)
            End If
        End While
    End Sub

    Public Sub FB_Init(ByRef IN_P As PV_Struct(), ByRef Out_P As PV_Struct(), ByVal Bedingung As Integer) Implements IFB.FB_Init
        'Diese Sub wird am Start vom Visamframework einmal aufgerufen

        Dim _i As Integer
        ' m_IN and m_Out are fixed at indexes 0 to 255, so host arrays with more entries raise
        ' IndexOutOfRangeException here.
        For _i = 0 To IN_P.Length - 1
            m_IN(_i) = IN_P(_i)
        Next

        Dim _j As Integer
        For _j = 0 To Out_P.Length - 1
            m_Out(_j) = Out_P(_j)

        Next


        Dim i As Integer = 2
        i = 1
        ' A non-empty constant takes precedence; otherwise the name is read from VDF when the slot
        ' has a nonzero Anzahl.
        If Not m_IN(i).Konstante Is Nothing AndAlso m_IN(i).Konstante.Length > 0 Then
            glbProcessInfo.Name = m_IN(i).Konstante.Trim
        ElseIf m_IN(i).Anzahl > 0 Then
            ' Anzahl is treated as a width in bits, so Anzahl / 8 gives the character count: 64
            ' bits reads 8 characters, and 12 bits gives 1.5, which CInt rounds to 2.
            glbProcessInfo.Name = VDF.ReadASCII(m_IN(i).GR, m_IN(i).PV, CInt(m_IN(i).Anzahl / 8)).Trim
        End If
        ' With neither a constant nor a variable, the name falls back to "_Total". A numeric name
        ' is later taken as a PID by GetProcessInfo.
        If glbProcessInfo.Name Is Nothing Then glbProcessInfo.Name = "_Total"
        i = 2
        If Not m_IN(i).Konstante Is Nothing AndAlso m_IN(i).Konstante.Length > 0 Then
            ' Non-numeric constant text makes CInt throw; FB_Init has no handler, so the exception
            ' reaches the caller and the thread below is never started.
            glbPID = CInt(m_IN(i).Konstante.Trim)
        ElseIf m_IN(i).Anzahl > 0 Then
            ' Here the PID is always read as INT; FB_Execute chooses INT or DINT by width on each
            ' cycle.
            glbPID = VDF.ReadInt(m_IN(i).GR, m_IN(i).PV)
        End If


        ' The thread starts only after Name and glbPID are set, so the first poll already has a
        ' target.
        ThreadReading = New System.Threading.Thread(AddressOf ReadSekuendlich)
        ThreadReading.Start()


    End Sub

    ''' <summary>
    ''' Sets BeendenFlag so the loop ends, allows 300 ms for a pending poll to finish, then aborts
    ''' the thread. Every exception is swallowed, including the one from a Nothing ThreadReading
    ''' when FB_Init failed before starting it.
    ''' </summary>
    Public Sub FB_Close() Implements IFB.FB_Close
        'dieses Funktion wird am ende des Callaro aufrufens aufgerufen

        Try
            BeendenFlag = True
            System.Threading.Thread.Sleep(300)
            ThreadReading.Abort()
        Catch ex As Threading.ThreadAbortException
        Catch ex As Exception
        End Try
    End Sub

    Public Function FB_Reset() As Integer Implements IFB.FB_Reset
        'FB_Reset wird zyklisch aufgerufen


    End Function


    ''' <summary>
    ''' FB_Execute never queries WMI itself; it publishes what the last poll left in glbProcessInfo,
    ''' so outputs can lag by about a second. Each output is written only when its slot's Anzahl is
    ''' nonzero, and errors are logged through DEBUG and kept in FB_ErrorText rather than thrown.
    ''' </summary>
    Public Function FB_Execute() As Integer Implements IFB.FB_Execute

        Try

            If FB_Paused = -1 Then GoTo ext
            Dim ii As Int32
            Dim sp As Int32

            ii = 1
            ' Inputs are reread each cycle, so a changed name or PID variable takes effect at the
            ' next poll. With no constant and Anzahl 0, the previous Name is kept.
            If m_IN(ii).Konstante Is Nothing OrElse m_IN(ii).Konstante.Length = 0 Then
                If m_IN(ii).Anzahl > 0 Then glbProcessInfo.Name = VDF.ReadASCII(m_IN(ii).GR, m_IN(ii).PV, CInt(m_IN(ii).Anzahl / 8)).Trim
            ElseIf Not m_IN(ii).Konstante Is Nothing AndAlso m_IN(ii).Konstante.Length > 0 Then
                glbProcessInfo.Name = m_IN(ii).Konstante
            End If

            ii = 2
            If m_IN(ii).Konstante Is Nothing OrElse m_IN(ii).Konstante.Length = 0 Then
                If m_IN(ii).Anzahl > 0 Then
                    ' Widths up to 16 read an INT; wider ones read a DINT.
                    If m_IN(ii).Anzahl <= 16 Then
                        glbPID = VDF.ReadInt(m_IN(ii).GR, m_IN(ii).PV)
                    Else
                        glbPID = VDF.ReadDint(m_IN(ii).GR, m_IN(ii).PV)
                    End If
                End If
            ElseIf Not m_IN(ii).Konstante Is Nothing AndAlso m_IN(ii).Konstante.Length > 0 Then
                ' If the constant text does not parse as an integer, the exception is caught below
                ' and every output for this cycle is skipped.
                glbPID = CInt(m_IN(ii).Konstante)
            End If

            sp = 1
            ' Output 1 is the private working set in MB, as REAL.
            If m_Out(sp).Anzahl > 0 Then VDF.WriteReal(m_Out(sp).GR, m_Out(sp).PV, glbProcessInfo.MMemory, 0)
            sp = 2
            If m_Out(sp).Anzahl > 0 Then
                VDF.WriteDint(m_Out(sp).GR, m_Out(sp).PV, glbProcessInfo.HandleCount, 0)
                Select Case m_Out(sp).Anzahl
                    Case 16
                        ' For a 16-bit target, the count is clamped to the Int16 range, since
                        ' Convert.ToInt16 would otherwise throw OverflowException. The clamped
                        ' value is stored back into glbProcessInfo and stays there until the next
                        ' poll overwrites it.
                        If glbProcessInfo.HandleCount > 32767 Then glbProcessInfo.HandleCount = 32767
                        If glbProcessInfo.HandleCount < -32768 Then glbProcessInfo.HandleCount = -32768
                        VDF.WriteInt(m_Out(sp).GR, m_Out(sp).PV, Convert.ToInt16(glbProcessInfo.HandleCount), 0)
                    Case 32
                        VDF.WriteDint(m_Out(sp).GR, m_Out(sp).PV, glbProcessInfo.HandleCount, 0)
                End Select
            End If
            sp = 3
            ' Output 3 is the CPU percentage from the formatted WMI counter.
            If m_Out(sp).Anzahl > 0 Then VDF.WriteInt(m_Out(sp).GR, m_Out(sp).PV, glbProcessInfo.Percent, 0)
            sp = 4
            If m_Out(sp).Anzahl > 0 Then
                ' Output 4 is the PID, written as INT for width 16 or DINT for width 32; other
                ' widths write nothing.
                Select Case m_Out(sp).Anzahl
                    Case 16
                        VDF.WriteInt(m_Out(sp).GR, m_Out(sp).PV, glbProcessInfo.Pid, 0)
                    Case 32
                        VDF.WriteDint(m_Out(sp).GR, m_Out(sp).PV, glbProcessInfo.Pid, 0)
                End Select

            End If
            sp = 5
            ' Output 5 is the private working set in bytes.
            If m_Out(sp).Anzahl > 0 Then VDF.WriteDouble(m_Out(sp).GR, m_Out(sp).PV, CDbl(glbProcessInfo.dMemory), 0)
            sp = 6
            If m_Out(sp).Anzahl > 0 Then
                ' Output 6 encodes the lookup state. It is 0 while Pid still has its default (no
                ' poll has filled it yet) or when the matched entry reports ID 0, 2 when the last
                ' poll found no match (Pid -1), and 1 otherwise.
                Select Case glbProcessInfo.Pid
                    Case 0
                        VDF.WriteInt(m_Out(sp).GR, m_Out(sp).PV, 0, 0)
                    Case -1
                        VDF.WriteInt(m_Out(sp).GR, m_Out(sp).PV, 2, 0)
                    Case Else
                        VDF.WriteInt(m_Out(sp).GR, m_Out(sp).PV, 1, 0)
                End Select

            End If
            sp = 7
            If m_Out(sp).Anzahl > 0 Then
                ' ElapsedTime is copied into a local, so clamping for narrow targets leaves the
                ' snapshot unchanged; with a width of 16, a value of 40000 becomes 32767.
                Dim RunningTime As Int64 = glbProcessInfo.RunningTime

                Select Case m_Out(sp).Anzahl
                    Case 16
                        If RunningTime > 32767 Then RunningTime = 32767
                        If RunningTime < -32768 Then RunningTime = -32768
                        VDF.WriteDint(m_Out(sp).GR, m_Out(sp).PV, Convert.ToInt16(RunningTime), 0)
                    Case 32
                        ' For a 32-bit target, the value is clamped to the Int32 range before
                        ' Convert.ToInt32 so that the conversion cannot overflow.
                        If RunningTime > 2147483647 Then RunningTime = 2147483647
                        If RunningTime < -2147483648 Then RunningTime = -2147483648
                        VDF.WriteDint(m_Out(sp).GR, m_Out(sp).PV, Convert.ToInt32(RunningTime), 0)
                    Case 64
                        ' A 64-bit target receives the full value; widths other than 16, 32 and 64
                        ' write nothing.
                        VDF.WriteQuad(m_Out(sp).GR, m_Out(sp).PV, RunningTime, 0)
                End Select
            End If
            sp = 8
            If m_Out(sp).Anzahl > 0 Then

                Dim Value As Single
                Dim AverageSumme As Double = 0
                Dim AverageAnzahl As Integer = 0
                ' Only positive slots are counted, so unfilled slots (still 0) do not pull the
                ' mean down: slots holding 10, 12 and 14 with the rest at 0 give 36 / 3 = 12.
                For ix As Integer = 0 To AverageMax - 1
                    If Average(ix) > 0 Then
                        AverageSumme += Average(ix)
                        AverageAnzahl += 1
                    End If
                Next
                ' With no positive sample, Value keeps its default of 0, and 0 is written.
                If AverageAnzahl > 0 Then Value = CSng(AverageSumme / AverageAnzahl)

                VDF.WriteReal(m_Out(sp).GR, m_Out(sp).PV, Value, 0)


            End If


        Catch ex As Exception
            DEBUG.DPrint("Fehler FB_EXECUTE:" & ex.ToString)
            p_ErrorString = ex.ToString
        End Try

' Jump target for the paused case. FB_Execute assigns no result, so it returns 0 on every path.
ext:

    End Function

    ''' <summary>
    ''' Queries the formatted per-process counters through WMI and copies the first matching entry
    ''' into glbProcessInfo. A usable PID takes precedence over the name. When nothing matches, or
    ''' neither is usable, the snapshot is reset with Pid -1. A WMI or conversion error is only
    ''' logged, and the previous snapshot stays in place.
    ''' </summary>
    Public Sub GetProcessInfo()
        Try
            Using searcher As New ManagementObjectSearcher(
                "root\CIMV2", "SELECT * FROM Win32_PerfFormattedData_PerfProc_Process")
                Dim Pid As Integer = 0

                ' Example of PID selection: name "1234" with glbPID 0 searches for 1234, and with
                ' glbPID 56 it searches for 56. A non-numeric name with glbPID 0 falls through to
                ' the name search.
                If IsNumeric(glbProcessInfo.Name) Then Pid = Convert.ToInt32(glbProcessInfo.Name)
                If glbPID > 0 Then Pid = glbPID
                If Pid > 0 Then
                    For Each queryObj As ManagementObject In searcher.Get()
                        ' Matches by ID only. The first hit leaves the Sub, which also skips the
                        ' reset after the Using block.
                        If Convert.ToInt32(queryObj("IDProcess").ToString) = Pid Then
                            glbProcessInfo.Pid = Convert.ToInt32(queryObj("IDProcess")) '72 
                            glbProcessInfo.HandleCount = Convert.ToInt32(queryObj("HandleCount")) '999 
                            glbProcessInfo.Percent = Convert.ToInt16(queryObj("PercentProcessorTime")) '0 
                            glbProcessInfo.RunningTime = Convert.ToInt64(queryObj("ElapsedTime")) '4805543 
                            Dim dbMemory As Double = Convert.ToDouble(queryObj("WorkingSetPrivate")) '204800 
                            glbProcessInfo.dMemory = dbMemory
                            ' Two divisions by 1024 convert bytes to MB: 2097152 bytes gives 2.0.
                            dbMemory = dbMemory / 1024
                            dbMemory = dbMemory / 1024
                            glbProcessInfo.MMemory = Convert.ToSingle(dbMemory)
                            If glbProcessInfo.MMemory > 0 Then

                                ' Only positive readings enter the ring. AverageCount is advanced
                                ' before the write and wraps to 0 once it passes 100, so in a
                                ' fresh buffer the first sample lands in slot 1.
                                AverageCount += 1
                                If AverageCount > Average.Length - 1 Then AverageCount = 0
                                Average(AverageCount) = glbProcessInfo.MMemory


                            End If
                            Exit Sub
                        End If
                    Next
                ElseIf Not glbProcessInfo.Name Is Nothing AndAlso glbProcessInfo.Name.Length > 0 Then
                    For Each queryObj As ManagementObject In searcher.Get()
                        ' Names are compared without regard to case, and the whole string must
                        ' match; when several instances match, the first one returned by WMI is
                        ' used.
                        If queryObj("Name").ToString.ToLower = glbProcessInfo.Name.ToLower Then
                            glbProcessInfo.Pid = Convert.ToInt32(queryObj("IDProcess")) '72 
                            glbProcessInfo.HandleCount = Convert.ToInt32(queryObj("HandleCount")) '999 
                            glbProcessInfo.Percent = Convert.ToInt16(queryObj("PercentProcessorTime")) '0 
                            glbProcessInfo.RunningTime = Convert.ToInt64(queryObj("ElapsedTime")) '4805543 
                            Dim dbMemory As Double = Convert.ToDouble(queryObj("WorkingSetPrivate")) '204800 
                            glbProcessInfo.dMemory = dbMemory
                            dbMemory = dbMemory / 1024
                            dbMemory = dbMemory / 1024
                            glbProcessInfo.MMemory = Convert.ToSingle(dbMemory)
                            If glbProcessInfo.MMemory > 0 Then


                                AverageCount += 1
                                If AverageCount > Average.Length - 1 Then AverageCount = 0
                                Average(AverageCount) = glbProcessInfo.MMemory


                            End If
                            Exit Sub
                        End If
                    Next
                End If
            End Using


            ' Reached only when no entry matched or no target was set; FB_Execute turns Pid -1
            ' into 2 on output 6.
            glbProcessInfo.dMemory = 0
            glbProcessInfo.MMemory = 0
            glbProcessInfo.Percent = 0
            glbProcessInfo.Pid = -1
            glbProcessInfo.HandleCount = 0
            glbProcessInfo.RunningTime = 0


        Catch ex As ManagementException
            DEBUG.DPrint("Fehler getProcessInfo:" & CType(ex, Exception).ToString)
        Catch ex As Exception
            DEBUG.DPrint("Fehler getProcessInfo:" & ex.ToString)
        Finally
        End Try

    End Sub

    Public Function FB_Execute(ByRef IN_P() As PV_Struct, ByRef Out_P() As PV_Struct, ByRef Fehlerstring As String) As Integer Implements IFB.FB_Execute

    End Function

    Public ReadOnly Property FB_Vendor As String Implements IFB.FB_Vendor
        Get
            Return "A.Sample"
        End Get
    End Property
    Public ReadOnly Property FB_Copyright As String Implements IFB.FB_Copyright
        Get
            Return "(c) 2020 LANNETEC GmbH, www.lannetec.example"
        End Get
    End Property
    Public ReadOnly Property FB_Version As String Implements IFB.FB_Version
        Get
            Return "1.0.0.6"
        End Get
    End Property

    Public ReadOnly Property FB_DateCreated As String Implements IFB.FB_DateCreated
        Get
            Return "2020.09.21"
        End Get
    End Property

    Public ReadOnly Property FB_IsLicensed As Integer Implements IFB.FB_IsLicensed
        Get
            Return 1 'true

        End Get
    End Property

    ''' <summary>
    ''' Sums the character codes, takes the square root and rounds it with CInt: "AB" gives 65 + 66
    ''' = 131, the square root is about 11.45, and the result is "11". An empty string returns an
    ''' empty result.
    ''' </summary>
    Public Function FB_CRC(ByVal t As String) As String Implements IFB.FB_CRC
        'Wird für die Versions und Sicherheitsabfrage verwendet
        If t.Length = 0 Then Return ""
        Dim i As Integer
        Dim crc As Integer
        For i = 0 To t.Length - 1
            crc = crc + Asc(t.Substring(i, 1))
        Next
        crc = CInt(Math.Sqrt(CDbl(crc)))
        Return crc.ToString()
    End Function


    Public ReadOnly Property FB_RunningTime As Long Implements IFB.FB_RunningTime
        Get
            Return m_FB_RunningTime
        End Get
    End Property
    ''' <summary>
    ''' Index 0 is the name and index 1 the PID, which FB_Init and FB_Execute read from m_IN slots 1
    ''' and 2.
    ''' </summary>
    Public ReadOnly Property IN_Parameter_Type(Index As Integer) As String Implements IFB.IN_Parameter_Type
        Get
            Select Case Index
                Case 0
                    Return "STRING"
                Case 1
                    Return "INT"
                Case Else
                    Return "BIT"
            End Select
        End Get
    End Property
    Public ReadOnly Property IN_Parameter_Optional(Index As Integer) As Integer Implements IFB.IN_Parameter_Optional
        Get


        End Get
    End Property

    ''' <summary>
    ''' Index -1 returns the block's category from Categories, here "none".
    ''' </summary>
    Public ReadOnly Property IN_Parameter_Description(ByVal Index As Integer) As String Implements IFB.IN_Parameter_Description
        Get
            Select Case Index
                Case -1
                    Return Categories(0)
                Case 0

                    Return "EXE NAME"

                Case 1
                    Return "EXE PID"
                Case Else
                    Return ""
            End Select
        End Get
    End Property

    Public ReadOnly Property IN_Parameter_Length As Integer Implements IFB.IN_Parameter_Length
        Get
            Return m_IN_Parameter_Length
        End Get
    End Property

    ''' <summary>
    ''' Index N describes the value FB_Execute writes to m_Out slot N + 1; index 0, for example, is
    ''' MMemory in slot 1.
    ''' </summary>
    Public ReadOnly Property Out_Parameter_Type(Index As Integer) As String Implements IFB.Out_Parameter_Type
        Get
            Select Case Index
                Case 0
                    Return "REAL"

                Case 1
                    Return "DINT"
                Case 2
                    Return "INT"
                Case 3
                    Return "INT"
                Case 4
                    Return "DOUBLE"
                Case 5
                    Return "INT"
                Case 6
                    Return "DINT"
                Case 7
                    Return "REAL"
                Case Else
                    Return "BIT"
            End Select
        End Get
    End Property
    Public ReadOnly Property Out_Parameter_Description(Index As Integer) As String Implements IFB.Out_Parameter_Description
        Get

            Select Case Index
                Case 0

                    Return "Memory MB"

                Case 1

                    Return "Handle Count"

                Case 2

                    Return "CPU Use %"

                Case 3

                    Return "PID"

                Case 4

                    Return "Memory Bytes"

                Case 5

                    Return "Running Bits"

                Case 6

                    Return "Running Time"

                Case 7

                    Return "Average Memory MB"


                Case Else
                    Return ""
            End Select
        End Get
    End Property
    Public ReadOnly Property OUT_Parameter_Optional(Index As Integer) As Integer Implements IFB.OUT_Parameter_Optional
        Get


        End Get
    End Property

    Public ReadOnly Property Out_Parameter_Length As Integer Implements IFB.Out_Parameter_Length
        Get
            Return m_Out_Parameter_Length
        End Get
    End Property

    Public Property FB_Condition As Integer Implements IFB.FB_Condition
        Get
            Return m_Condition
        End Get
        Set(Value As Integer)
            m_Condition = Value
        End Set
    End Property

    Public ReadOnly Property FB_ConditionMust As Integer Implements IFB.FB_ConditionMust
        Get
            Return 3 'nicht notwendig
        End Get
    End Property

    Public Property FB_LanguageID As Integer Implements IFB.FB_LanguageID
        Get
            Return m_LanguageID
        End Get

        Set(Value As Integer)
            m_LanguageID = Value
        End Set
    End Property

    Public ReadOnly Property FB_Description As String Implements IFB.FB_Description
        Get
            Return "Get EXE WORKLOAD Info"
        End Get
    End Property

    Public Property FB_Name As String Implements IFB.FB_Name
        Get
            Return m_Name
        End Get


        Set(Value As String)
            m_Name = Value
        End Set
    End Property

    Public Property FB_NR As Integer Implements IFB.FB_NR
        Get
            Return m_FB_NR
        End Get
        Set(Value As Integer)
            m_FB_NR = Value
        End Set
    End Property

    Public Property FB_Timeout As Integer Implements IFB.FB_Timeout
        Get
            Return m_Timeout
        End Get
        Set(Value As Integer)
            m_Timeout = Value
        End Set
    End Property
    Public ReadOnly Property FB_Available_in_CE As Boolean Implements IFB.FB_Available_in_CE
        Get
            Return False
        End Get
    End Property
    Public ReadOnly Property FB_Available_in_Win32 As Boolean Implements IFB.FB_Available_in_Win32
        Get
            Return True
        End Get
    End Property
    'NEU mit V.22
    Public ReadOnly Property FB_64BitNeeded As Boolean Implements IFB.FB_64BitNeeded
        Get
            Return False
        End Get
    End Property

    Public ReadOnly Property FB_GUI As Boolean Implements IFB.FB_GUI
        Get
            Return False
        End Get
    End Property

    Dim m_MainForm As Object
    Public Property FB_MainForm(Form As Object) As Object Implements IFB.FB_MainForm
        Get
            Return m_MainForm
        End Get
        Set(Value As Object)
            m_MainForm = Value
        End Set
    End Property

    ''' <summary>
    ''' FB_Init and FB_Execute read and write through this, so it must be assigned before FB_Init
    ''' whenever an input comes from a process variable.
    ''' </summary>
    Public Property VDF As IVDF Implements IFB.VDF
        Get
            Return m_VDF
        End Get
        Set(Value As IVDF)
            m_VDF = Value
        End Set
    End Property
    Public Property CALROZO As IVOK Implements IFB.CALROZO
        Get
            Return m_CALROZO
        End Get
        Set(Value As IVOK)
            m_CALROZO = Value
        End Set
    End Property
    ''' <summary>
    ''' Used by the catch blocks in FB_Execute and GetProcessInfo to log errors.
    ''' </summary>
    Public Property DEBUG As IDEBUG Implements IFB.DEBUG
        Get
            Return m_DEBUG
        End Get
        Set(Value As IDEBUG)
            m_DEBUG = Value
        End Set
    End Property
    Public Property VISAMVB As IVISAMVB Implements IFB.VISAMVB
        Get
            Return m_VISAMVB
        End Get
        Set(Value As IVISAMVB)
            m_VISAMVB = Value
        End Set
    End Property
    ''' <summary>
    ''' A value type, so the code updates the fields of glbProcessInfo directly on the class field.
    ''' MMemory is the private working set in MB and dMemory the same figure in bytes.
    ''' </summary>
    Structure ProcessInfo
        Dim Name As String
        Dim Pid As Integer
        Dim MMemory As Single
        Dim dMemory As Double
        Dim HandleCount As Integer
        Dim Percent As Integer
        Dim RunningTime As Int64
    End Structure

End Class
