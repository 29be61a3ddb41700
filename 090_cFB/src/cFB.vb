' Watches process bits for a table of messages loaded from an XLSX or CSV list. When a bit rises,
' it sends one email or SMS per call through CALROZO and later polls that message's delivery
' state. FB_Init copies the host's parameter slots, reads the debug level and loads the table
' through CSV_Liste_Update. Each FB_Execute reads its inputs, updates iMsgStatus for each table
' row from its PV bit, polls pending replies, then sends at most one armed message once PauseTime
' has passed. Versenden and MSend_Response_Read share iMsgID, keyed by message number, to pair
' sends with later state queries.
Imports System.Math
Imports FB_Interfaces.Lannetec
Imports System.IO


''' CAT='''control'''
Public Class cFB
    Implements IFB


    ''' <summary>
    ''' The Visam data framework
    ''' </summary>
    ''' <remarks></remarks>
    Private m_VDF As IVDF
    ''' <summary>
    ''' The Visam debug procedures
    ''' </summary>
    ''' <remarks></remarks>
    Private m_DEBUG As IDEBUG
    ''' <summary>
    ''' The Visam Object Kernel
    ''' </summary>
    ''' <remarks></remarks>
    Private m_CALROZO As IVOK
    ''' <summary>
    ''' The Visam Visual Basic Functions
    ''' </summary>
    ''' <remarks></remarks>
    Private m_VISAMVB As IVISAMVB


#Region "007 - Add your local variables here"
    Private m_Timeout As Integer = 1000
    Private m_Modus As Integer = 0

    ''' <summary>
    ''' The return value
    ''' </summary>
    ''' <remarks></remarks>
    Private m_Error As Integer
    ''' <summary>
    ''' The return Error text
    ''' </summary>
    ''' <remarks></remarks>
    Private m_Fehlerstring As String
    Private m_BinNochDran As Boolean
    Private Helper As Boolean

    ''' <summary>
    ''' The Language ID
    ''' </summary>
    ''' <remarks></remarks>
    Private m_LanguageID As Integer

    ''' <summary>
    ''' The Condition on which this IntelliFB can be executed on
    ''' </summary>
    ''' <remarks></remarks>
    Private m_Condition As Integer


    ''' <summary>
    ''' The running time of the IntelliFB
    ''' </summary>
    ''' <remarks></remarks>
    Private m_FB_RunningTime As Long

    ''' <summary>
    ''' The No. Of the IntelliFB
    ''' </summary>
    ''' <remarks></remarks>
    Private m_FB_NR As Integer


    ''' <summary>
    ''' Holds 256 input slots; FB_Init copies by index, so the host must pass no more than 256
    ''' entries, and FB_Execute reads slots 1 to 5.
    ''' </summary>
    Private m_IN(255) As IFB.PV_Struct

    ''' <summary>
    ''' Output slots 1 to 7 are written by FB_Execute, Versenden and MSend_Response_Read, each only
    ''' when its Anzahl exceeds 15 for INT or 31 for REAL.
    ''' </summary>
    Private m_Out(255) As IFB.PV_Struct

    Private m_Name As String = "CALLARO FB CALLARO_Msg List"
    ''' <summary>
    ''' Five inputs and seven outputs, matching the description indexes 0 to 4 and 0 to 6 further
    ''' down.
    ''' </summary>
    Private m_IN_Parameter_Length As Integer = 5
    Private m_Out_Parameter_Length As Integer = 7


    ''' <summary>
    ''' Both paths are built in CSV_Liste_Update from CALROZO folder 1, and the XLSX path is tried
    ''' first.
    ''' </summary>
    Private Filename As String
    Private FileXLSX As String

    ''' <summary>
    ''' Row 0 holds the column names checked on load, row 1 the head values and labels, and rows 2
    ''' onward one message each.
    ''' </summary>
    Private sInhaltAry(,) As String
    ''' <summary>
    ''' Per-row state, cleared to 0 on reload, on the reset input and on a shift change; a row must
    ''' return to 0 before its bit can arm a new send.
    ''' </summary>
    Private iMsgStatus() As Integer
    ''' <summary>
    ''' Indexed by message number, not by row, so MSend_Response_Read can look up the ID of the last
    ''' send of a given message.
    ''' </summary>
    Private iMsgID() As Integer
    ''' <summary>
    ''' Per row: column 0 message number (0 disables the row), 1 PV group, 2 PV number, 3 array
    ''' index (0 means a plain bit PV), 4 bit offset; rows 0 and 1 stay zero.
    ''' </summary>
    Private iPV_Adr(,) As Int16
    ''' <summary>
    ''' -1 after a load passes the file checks, positive for a failure code; while positive,
    ''' FB_Execute skips scanning and sending and reports the code on m_Out(1).
    ''' </summary>
    Private FormatFehler As Integer = 0
    ''' <summary>
    ''' Upper bounds from GetUpperBound, not counts: a table of 3 rows and 20 columns gives 2 and
    ''' 19.
    ''' </summary>
    Private iAnzZeilen As Integer
    Private iAnzSpalten As Integer
    Private sAbsender As String
    ''' <summary>
    ''' EServer comes from head cell (1,14), must contain @ and is the sender for email; MailPar2
    ''' comes from cell (2,14) and is the sender for SMS.
    ''' </summary>
    Private EServer As String
    Private MailPar2 As String
    ''' <summary>
    ''' Default recipients per shift from head cells (1,15) to (1,18); empty S2 to S4 fall back to
    ''' S1.
    ''' </summary>
    Private KopfEmpf_S1 As String
    Private KopfEmpf_S2 As String
    Private KopfEmpf_S3 As String
    Private KopfEmpf_S4 As String
    ''' <summary>
    ''' Log folder from head cell (1,10); when empty, SchreibeTextLog falls back to the CALROZO
    ''' folders.
    ''' </summary>
    Private KopfLogPfad As String
    Private KoAttam1 As String
    Private KoAttam2 As String
    Private MailEmpf As String
    Private LogText As String
    Private m_Flank_high As Boolean
    ''' <summary>
    ''' No send and no reply poll happens before this time; each send moves it MaSeTime milliseconds
    ''' ahead.
    ''' </summary>
    Private PauseTime As Date
    Private MsgTimeOut As Date
    ''' <summary>
    ''' From input 4: above 0 it logs every message event and tracks every reply, above 1 it also
    ''' prints most lines to DEBUG, and 99 logs without sending.
    ''' </summary>
    Private DebMode As Integer = 0
    Private Tempfolder As String
    ''' <summary>
    ''' Shift seen on the previous call; a change clears all row states, so messages whose bits are
    ''' still set go out again to the new shift's recipients.
    ''' </summary>
    Private VorSchicht As Integer
    ''' <summary>
    ''' ID returned by the last MSGSend, kept for logging and for the value written to output 3.
    ''' </summary>
    Private MSG_ID As Integer
    Private strMessageboxtext As String = ""

#End Region
    ''' <summary>
    ''' Last error string
    ''' </summary>
    ''' <remarks></remarks>
    Private p_ErrorString As String = ""
    Property FB_ErrorText() As String Implements IFB.FB_ErrorText
        Get
            Return p_ErrorString
        End Get
        Set(ByVal value As String)
            p_ErrorString = value
        End Set
    End Property
#Region "004 - Implement the necessary properties"
    Public Property FB_Paused() As Integer Implements IFB.FB_Paused
        Get
            'Return True or False in Ask mode
        End Get
        Set(ByVal Value As Integer)
        End Set
    End Property

    Public ReadOnly Property FB_Threaded() As Integer Implements IFB.FB_Threaded
        Get
            Return 0
        End Get
    End Property


    ''' <summary>
    ''' Must run before FB_Execute: it reads the debug level before loading so CSV_Liste_Update logs
    ''' at that level, and it sets PauseTime to now so the first send is not held back.
    ''' </summary>
    Public Sub FB_Init(ByRef IN_P() As IFB.PV_Struct, ByRef Out_P() As IFB.PV_Struct, ByVal Bedingung As Integer) Implements IFB.FB_Init
        Dim Zeiger As Integer = 0

        For i As Integer = 0 To IN_P.Length - 1
            m_IN(i) = IN_P(i)
        Next

        For i As Integer = 0 To Out_P.Length - 1
            m_Out(i) = Out_P(i)
        Next
        ' Read inputs
        Zeiger = 4
        DebMode = 0
        ' A constant on the slot wins over a PV, and the Konstante string converts to Integer
        ' implicitly; the PV is read only when its Anzahl exceeds 15, and with neither DebMode
        ' stays 0.
        If Not m_IN(Zeiger).Konstante Is Nothing AndAlso m_IN(Zeiger).Konstante.Length > 0 Then
            DebMode = m_IN(Zeiger).Konstante
        ElseIf m_IN(Zeiger).Anzahl > 15 Then
            DebMode = VDF.ReadInt(m_IN(Zeiger).GR, m_IN(Zeiger).PV)
        End If
        CSV_Liste_Update()
        PauseTime = GetNow()
    End Sub
    Public Sub FB_Close() Implements FB_Interfaces.Lannetec.IFB.FB_Close
    End Sub

    ''' <summary>
    ''' Loads the message list, preferring the XLSX file over the CSV file in CALROZO folder 1, and
    ''' checks its layout. With neither file, FormatFehler is 80 and nothing is logged.
    ''' </summary>
    Private Sub CSV_Liste_Update()

        Try

            ' GetFolder(1) is joined to the file names with no separator added.
            Filename = CALROZO.GetFolder(1)
            ' Positive values set below are failure codes; -1 survives only when every check
            ' passes.
            FormatFehler = -1
            FileXLSX = Filename & "CALLARO_MSG_List.XLSX"
            Filename &= "CALLARO_MSG_List.csv"
            ReDim sInhaltAry(1, 1)
            Dim Day1 As Integer = 0
            Dim Day2 As Integer = 0
            ' The XLSX file is used whenever it exists, even if a CSV file is also present.
            If IO.File.Exists(FileXLSX) Then
                sInhaltAry = CALROZO.Read_XLSX(FileXLSX, "")
                If DebMode > 1 Then DEBUG.DPrint("Read XLSX file")
            Else
                If IO.File.Exists(Filename) Then
                    sInhaltAry = CALROZO.Read_CSV(Filename)
                    If DebMode > 1 Then DEBUG.DPrint("Read CSV file")
                Else
                    ' With no file, the routine returns without logging or parsing; the old
                    ' iPV_Adr and iMsgStatus stay, but FB_Execute ignores them while the code is
                    ' positive.
                    FormatFehler = 80
                    Exit Sub
                End If
            End If
            ' Anything other than a two-dimensional table is rejected with 99.
            If Not sInhaltAry.Rank = 2 Then
                'Fileformat falsch
                FormatFehler = 99
                Exit Sub
            End If

            iAnzZeilen = sInhaltAry.GetUpperBound(0)
            iAnzSpalten = sInhaltAry.GetUpperBound(1)
            KopfLogPfad = ""
            ' The log path is read before the size checks, guarded by the bounds, so a size error
            ' below can already be logged to it.
            If iAnzZeilen >= 1 AndAlso iAnzSpalten >= 10 AndAlso Trim(sInhaltAry(1, 10)) <> "" Then KopfLogPfad = Trim(sInhaltAry(1, 10))

            If DebMode > 1 Then
                DEBUG.DPrint("No of rows = " & iAnzZeilen.ToString)
                DEBUG.DPrint("No of columns = " & iAnzSpalten.ToString)
            End If
            ' Rows 0 to 2 and columns 0 to 19 are the minimum; when both checks fail, 97 is
            ' reported because it is assigned last.
            If iAnzZeilen < 2 Then FormatFehler = 98
            If iAnzSpalten < 19 Then FormatFehler = 97

            If FormatFehler > 0 Then
                If DebMode > 1 Then DEBUG.DPrint("List-File Error =" & FormatFehler.ToString())
                LogText = "List-File Error =" & FormatFehler.ToString
                SchreibeTextLog()
                Exit Sub
            End If

            '##################################################################################
            'Header prüfen /Header check
            If Not Trim(sInhaltAry(0, 0)) = "No" Then FormatFehler = 1
            ' Each check overwrites FormatFehler, so with several mismatches the last failing one
            ' wins: a wrong No and a wrong PV_No give 3. Cell (2,0) must be 1, the first message
            ' number.
            If Not Trim(sInhaltAry(0, 1)) = "PV_Gr" Then FormatFehler = 2
            If Not Trim(sInhaltAry(0, 2)) = "PV_No" Then FormatFehler = 3
            If Not Trim(sInhaltAry(0, 3)) = "PV_AP" Then FormatFehler = 4
            If Not Trim(sInhaltAry(0, 4)) = "PV_Offs" Then FormatFehler = 5
            If Not Trim(sInhaltAry(0, 14)) = "sender" Then FormatFehler = 15
            If Not Trim(sInhaltAry(0, 15)) = "destination_S1" Then FormatFehler = 16
            If Not Trim(sInhaltAry(2, 0)) = "1" Then FormatFehler = 20


            '##################################################################################
            'Kopf prüfen  /head checking


            If Trim(sInhaltAry(1, 14)) <> "" Then
                ' The email sender is required: a missing cell gives 115, and a value without @
                ' gives 114.
                EServer = Trim(sInhaltAry(1, 14))
                If InStr(EServer, "@", CompareMethod.Binary) = 0 Then FormatFehler = 114
            Else
                FormatFehler = 115
            End If
            ' The SMS sender is optional and keeps its previous value when the cell is empty.
            If Trim(sInhaltAry(2, 14)) <> "" Then MailPar2 = Trim(sInhaltAry(2, 14))

            ' Header and head failures return here, before any message row is parsed.
            If FormatFehler > 0 Then
                'Fehler bei Überprüfung der List-Datei / error with file check 
                LogText = "List-File Error = " & FormatFehler.ToString
                If DebMode > 1 Then DEBUG.DPrint(LogText)
                SchreibeTextLog()
                Exit Sub
            End If

            'Empfänger Schicht1
            KopfEmpf_S1 = ""
            If Trim(sInhaltAry(1, 15)) <> "" Then KopfEmpf_S1 = Trim(sInhaltAry(1, 15))
            'Empfänger Schicht2
            KopfEmpf_S2 = ""
            If Trim(sInhaltAry(1, 16)) <> "" Then KopfEmpf_S2 = Trim(sInhaltAry(1, 16))
            'Empfänger Schicht3
            KopfEmpf_S3 = ""
            If Trim(sInhaltAry(1, 17)) <> "" Then KopfEmpf_S3 = Trim(sInhaltAry(1, 17))
            'Empfänger Schicht4
            KopfEmpf_S4 = ""
            If Trim(sInhaltAry(1, 18)) <> "" Then KopfEmpf_S4 = Trim(sInhaltAry(1, 18))
            ' Without a shift-1 recipient the code becomes 115, but rows are still parsed below
            ' and the error is logged afterwards.
            If KopfEmpf_S1 = "" Then
                FormatFehler = 115
            Else
                If KopfEmpf_S2 = "" Then KopfEmpf_S2 = KopfEmpf_S1
                If KopfEmpf_S3 = "" Then KopfEmpf_S3 = KopfEmpf_S1
                If KopfEmpf_S4 = "" Then KopfEmpf_S4 = KopfEmpf_S1
            End If

            ' Reallocating clears every row state to 0, so after a reload any message whose bit is
            ' still set is armed and sent again.
            ReDim iMsgStatus(iAnzZeilen)
            ' iMsgID is indexed by the message number, which iPV_Adr holds as Int16.
            ReDim iMsgID(Int16.MaxValue)
            ReDim iPV_Adr(iAnzZeilen, 4)
            ' From row 2 on, a row is enabled only if columns 0 to 4 are all filled and every
            ' range check passes; any failed check zeroes column 0.
            For i As Integer = 2 To iAnzZeilen
                If (sInhaltAry(i, 0) <> "") And (sInhaltAry(i, 1) <> "") And (sInhaltAry(i, 2) <> "") And (sInhaltAry(i, 3) <> "") And (sInhaltAry(i, 4) <> "") Then
                    ' CInt on a non-numeric cell, or a message number outside the Int16 range,
                    ' throws into the Catch below; later rows then stay zero while FormatFehler
                    ' keeps its value.
                    iPV_Adr(i, 0) = CInt(sInhaltAry(i, 0))    'Bausteinnummer
                    If (CInt(sInhaltAry(i, 1)) >= 0) And (CInt(sInhaltAry(i, 1)) < 256) Then    'PV-Gruppe
                        iPV_Adr(i, 1) = CInt(sInhaltAry(i, 1))
                    Else
                        If DebMode > 1 Then DEBUG.DPrint("ADR-GR-Error Row :" & i.ToString)
                        iPV_Adr(i, 0) = 0
                    End If
                    If (CInt(sInhaltAry(i, 2)) >= 0) And (CInt(sInhaltAry(i, 2)) < 256) Then   'PV-Number
                        iPV_Adr(i, 2) = CInt(sInhaltAry(i, 2))
                    Else
                        If DebMode > 1 Then DEBUG.DPrint("ADR-PV-Error Row :" & i.ToString)
                        iPV_Adr(i, 0) = 0
                    End If
                    ' Array index 0 to 9999; FB_Execute treats 0 as a plain bit PV, so element 0
                    ' of an array cannot be addressed this way.
                    If (CInt(sInhaltAry(i, 3)) >= 0) And (CInt(sInhaltAry(i, 3)) < 10000) Then 'PV-ArrayIndex
                        iPV_Adr(i, 3) = CInt(sInhaltAry(i, 3))
                    Else
                        If DebMode > 1 Then DEBUG.DPrint("ADR-AZ-Error Row :" & i.ToString)
                        iPV_Adr(i, 0) = 0
                    End If
                    If (CInt(sInhaltAry(i, 4)) >= 0) And (CInt(sInhaltAry(i, 4)) < 16) Then   'PV-Bitoffset
                        iPV_Adr(i, 4) = CInt(sInhaltAry(i, 4))
                    Else
                        If DebMode > 1 Then DEBUG.DPrint("ADR-BO-Error Row :" & i.ToString)
                        iPV_Adr(i, 0) = 0
                    End If
                Else
                    If DebMode > 1 Then DEBUG.DPrint("Error Row :" & i.ToString)
                    iPV_Adr(i, 0) = 0
                End If

            Next
            ' Only the missing-recipient code 115 can reach this point, since the earlier failures
            ' return before parsing.
            If FormatFehler > 0 Then
                'Fehler bei Überprüfung der List-Datei / error with file check
                LogText = "List-File Error =" & FormatFehler.ToString
                If DebMode > 1 Then DEBUG.DPrint(LogText)
                SchreibeTextLog()
            End If

            Tempfolder = System.IO.Path.GetTempPath()


        Catch ex As Exception

            ' Exceptions are only recorded here; FormatFehler is not changed, so a partly parsed
            ' table may still be scanned.
            p_ErrorString = ex.ToString

        End Try

    End Sub


    Public Function FB_Reset() As Integer Implements IFB.FB_Reset

    End Function

    Private inx As Integer
    ''' <summary>
    ''' Bit state of the row being scanned, set back to 0 per row so a disabled row reads as clear.
    ''' </summary>
    Private status As Integer
    Private MsgText As String
    Private Betreff As String
    ''' <summary>
    ''' Shift 1 to 4 from input 1; values outside that range fall back to 1.
    ''' </summary>
    Private Schicht As Integer = 1
    Private Anhang1 As String
    Private Anhang2 As String
    Private iArWert As Integer = 0
    ''' <summary>
    ''' Message number used as the key into iMsgID; 0 means the send is not tracked.
    ''' </summary>
    Private Melde_ID As Integer = 0
    ''' <summary>
    ''' RespNr is set back to 1, the pending value, before each poll.
    ''' </summary>
    Private RespText As String = ""
    Private RespNr As Short = 1
    ''' <summary>
    ''' Minimum gap in milliseconds between sends, from input 5.
    ''' </summary>
    Private MaSeTime As Integer = 500

    Public Function FB_Execute() As Integer Implements IFB.FB_Execute
        Dim Zeiger As Object

        Try
            'Einlesen der Parameter
            If Me.FB_Paused = -1 Then Exit Function
            Zeiger = 2
            ' The reload input is read as one bit at Offset and written back to 0 after use; a
            ' good reload also clears the error output.
            If m_IN(Zeiger).Anzahl > 0 AndAlso VDF.ReadBitB(m_IN(Zeiger).GR, m_IN(Zeiger).PV, m_IN(Zeiger).Offset, 1) = 1 Then
                CSV_Liste_Update()
                If FormatFehler <= 0 AndAlso m_Out(1).Anzahl > 15 Then VDF.WriteInt(m_Out(1).GR, m_Out(1).PV, 0, 0)
                VDF.WriteBitB(m_IN(Zeiger).GR, m_IN(Zeiger).PV, m_IN(Zeiger).Offset, 1, 0, 0)
            End If
            'Prüfen ob Updete ergab das FormatFehler>0 ist
            'Check if update results in FormatFehler>0 
            If FormatFehler > 0 Then
                ' While the list is faulty, the code goes to m_Out(1) on each call and, with debug
                ' above 0, is logged on each call too.
                If m_Out(1).Anzahl > 15 Then VDF.WriteInt(m_Out(1).GR, m_Out(1).PV, FormatFehler, 0)
                'Fehler bei Überprüfung der List-Datei / error with file check
                If DebMode > 0 Then
                    LogText = "List-File Error =" & FormatFehler.ToString
                    If DebMode > 2 Then DEBUG.DPrint(LogText)
                    SchreibeTextLog()
                End If
            Else
                Zeiger = 3
                ' The reset input clears every row state, so messages whose bits are still set are
                ' sent again; the bit is then written back to 0.
                If m_IN(Zeiger).Anzahl > 0 AndAlso VDF.ReadBitB(m_IN(Zeiger).GR, m_IN(Zeiger).PV, m_IN(Zeiger).Offset, 1) = 1 Then
                    For inx = 0 To iAnzZeilen
                        iMsgStatus(inx) = 0
                    Next
                    VDF.WriteBitB(m_IN(Zeiger).GR, m_IN(Zeiger).PV, m_IN(Zeiger).Offset, 1, 0, 0)
                End If
                Zeiger = 4
                DebMode = 0
                If Not m_IN(Zeiger).Konstante Is Nothing AndAlso m_IN(Zeiger).Konstante.Length > 0 Then
                    DebMode = m_IN(Zeiger).Konstante
                ElseIf m_IN(Zeiger).Anzahl > 15 Then
                    DebMode = VDF.ReadInt(m_IN(Zeiger).GR, m_IN(Zeiger).PV)
                End If
                Zeiger = 5
                ' Rebuilt on every call, so with neither a constant nor a usable PV the gap ends
                ' at 500.
                MaSeTime = 0
                If Not m_IN(Zeiger).Konstante Is Nothing AndAlso m_IN(Zeiger).Konstante.Length > 0 Then
                    MaSeTime = m_IN(Zeiger).Konstante
                ElseIf m_IN(Zeiger).Anzahl > 15 Then
                    MaSeTime = VDF.ReadInt(m_IN(Zeiger).GR, m_IN(Zeiger).PV)
                End If
                ' Example: a configured 200 becomes 500, while 1500 stays 1500.
                If MaSeTime < 500 Then MaSeTime = 500
                Zeiger = 1
                If Not m_IN(Zeiger).Konstante Is Nothing AndAlso m_IN(Zeiger).Konstante.Length > 0 Then
                    Schicht = m_IN(Zeiger).Konstante
                ElseIf m_IN(Zeiger).Anzahl > 15 Then
                    Schicht = VDF.ReadInt(m_IN(Zeiger).GR, m_IN(Zeiger).PV)
                End If
                If Schicht < 1 Or Schicht > 4 Then Schicht = 1
                ' VorSchicht starts at 0, so the first call always takes this branch, clearing
                ' states that are still 0.
                If VorSchicht <> Schicht Then
                    For inx = 0 To iAnzZeilen
                        iMsgStatus(inx) = 0
                    Next
                    VorSchicht = Schicht
                End If

                ' Rows 0 and 1 and rows disabled during loading have column 0 at 0 and are
                ' skipped.
                For inx = 0 To iAnzZeilen
                    status = 0
                    If iPV_Adr(inx, 0) > 0 Then
                        If iPV_Adr(inx, 3) > 0 Then ' wenn AZ >0: PV ist PV_Array
                            ' A shorter array disables the row until the next reload; a length
                            ' equal to the index passes the check.
                            If VDF.Array_Length(iPV_Adr(inx, 1), iPV_Adr(inx, 2)) >= iPV_Adr(inx, 3) Then 'Arraylaenge >= AI
                                iArWert = VDF.ReadArrayItem(iPV_Adr(inx, 1), iPV_Adr(inx, 2), iPV_Adr(inx, 3)) 'Wert der Arraysposition lesen
                                ' 2 ^ offset is the bit mask: value 10 (binary 1010) with offset 3
                                ' tests 8 and gives status 1, while offset 2 tests 4 and gives 0.
                                If (iArWert And 2 ^ iPV_Adr(inx, 4)) Then status = 1 Else status = 0
                            Else
                                If DebMode > 0 Then
                                    LogText = "Msg No." & iPV_Adr(inx, 0).ToString & "array size error, row:" & inx.ToString
                                    If DebMode > 1 Then DEBUG.DPrint(LogText)
                                    SchreibeTextLog()
                                End If
                                iPV_Adr(inx, 0) = 0
                            End If
                        Else ' einfacher Bit PV
                            status = VDF.ReadBitB(iPV_Adr(inx, 1), iPV_Adr(inx, 2), iPV_Adr(inx, 4), 1)
                        End If
                        '0=Ok  1=High  2=ready to respons  3=responsed
                        If status = 1 And iMsgStatus(inx) = 0 Then
                            iMsgStatus(inx) = 1
                            ' Only a rise from idle arms a row; once at 1 it stays armed even if
                            ' the bit drops before sending, because the drop branch below needs a
                            ' state above 1.
                            If LCase(Trim(sInhaltAry(inx, 10))) = "true" Or DebMode > 0 Then
                                LogText = Trim(sInhaltAry(1, 0)) & " " & iPV_Adr(inx, 0).ToString & " - new! - "
                                If DebMode > 1 Then DEBUG.DPrint(LogText)
                                SchreibeTextLog()
                            End If
                        End If

                        ' Replies are polled only for sent rows, after the pause, and under the
                        ' same condition that decided tracking at send time: column 10 true or
                        ' debug on.
                        If iMsgStatus(inx) = 2 AndAlso GetNow() > PauseTime Then
                            If LCase(Trim(sInhaltAry(inx, 10))) = "true" Or DebMode > 0 Then
                                Melde_ID = iPV_Adr(inx, 0)
                                RespText = "" : RespNr = 1
                                MSend_Response_Read(Melde_ID, RespText, RespNr)
                                ' RespNr 1 means still pending, and MSend_Response_Read maps -1 to
                                ' 1 too, so polling repeats next call; any other value ends
                                ' polling with state 3.
                                If RespNr <> 1 Then
                                    iMsgStatus(inx) = 3
                                    LogText = RespText
                                    SchreibeTextLog()
                                    If DebMode > 1 Then DEBUG.DPrint(LogText)
                                End If
                            End If

                        End If

                        ' When the bit falls after a send, the row returns to idle so the next
                        ' rise sends again; the gone entry is logged under the same condition as
                        ' the new entry.
                        If status = 0 And iMsgStatus(inx) > 1 Then
                            If LCase(Trim(sInhaltAry(inx, 10))) = "true" Or DebMode > 0 Then
                                LogText = Trim(sInhaltAry(1, 0)) & " " & iPV_Adr(inx, 0).ToString & " - gone - " & Chr(13) & Chr(10)
                                If DebMode > 1 Then DEBUG.DPrint(LogText)
                                SchreibeTextLog()
                            End If
                            iMsgStatus(inx) = 0
                        End If
                    End If

                Next

                'sende nur eine Msg pro Aufruf
                If GetNow() < PauseTime Then Exit Function
                ' Rows are checked in order and the first armed one is sent, so lower rows go
                ' first and the rest wait for later calls.
                For inx = 0 To iAnzZeilen
                    If iPV_Adr(inx, 0) > 0 And iMsgStatus(inx) = 1 Then
                        'Betreff 
                        If sInhaltAry(inx, 12) <> "" Then
                            ' Subject prefix comes from the row's column 12, else the head's
                            ' column 12, else a fixed text; then the head name (1,0), the message
                            ' number, and the column 9 label and value.
                            Betreff = Trim(sInhaltAry(inx, 12)) & " " & Trim(sInhaltAry(1, 0)) & " " & iPV_Adr(inx, 0).ToString & " " & Trim(sInhaltAry(1, 9)) & " " & Trim(sInhaltAry(inx, 9))
                        ElseIf sInhaltAry(1, 12) <> "" Then
                            Betreff = Trim(sInhaltAry(1, 12)) & " " & Trim(sInhaltAry(1, 0)) & " " & iPV_Adr(inx, 0).ToString & " " & Trim(sInhaltAry(1, 9)) & " " & Trim(sInhaltAry(inx, 9))
                        Else
                            Betreff = "CALLARO-Msg " & Trim(sInhaltAry(1, 0)) & " " & iPV_Adr(inx, 0).ToString & " - " & Trim(sInhaltAry(1, 9)) & " " & Trim(sInhaltAry(inx, 9))
                        End If

                        'Text
                        MsgText = Trim(sInhaltAry(1, 6)) & " " & Trim(sInhaltAry(inx, 6)) & Chr(13) & Chr(10) & Trim(sInhaltAry(1, 7)) & " " & Trim(sInhaltAry(inx, 7)) & Chr(13) & Chr(10) & Trim(sInhaltAry(1, 8)) & " " & Trim(sInhaltAry(inx, 8)) & Chr(13) & Chr(10) & Trim(sInhaltAry(1, 11)) & " " & Trim(sInhaltAry(inx, 11)) & Chr(13) & Trim(sInhaltAry(1, 9)) & " " & Trim(sInhaltAry(inx, 9))
                        ' The body pairs each row 1 label with this row's value for columns 6, 7,
                        ' 8, 11 and 9; column 5 is added in brackets only when the row fills it,
                        ' and a timestamp ends the text.
                        If Trim(sInhaltAry(inx, 5)) <> "" Then
                            MsgText = MsgText & Chr(13) & Chr(10) & "(" & Trim(sInhaltAry(1, 5)) & " " & Trim(sInhaltAry(inx, 5)) & ")"
                        End If
                        MsgText = MsgText & Chr(13) & Chr(10) & "DT= " & Date.Now.ToString
                        ' The row is marked as sent before sending, so a skipped send (no
                        ' recipient or subject) or one that throws is not retried while the bit
                        ' stays high.
                        iMsgStatus(inx) = 2

                        'richtigen Schichtverantwortlichen eintragen / add the correct shift manager
                        MailEmpf = ""
                        ' Row cells 15 to 18 override the head's recipient for that shift; Case
                        ' Else serves shift 4, since Schicht was clamped to 1–4 above.
                        Select Case Schicht
                            Case 1
                                If Trim(sInhaltAry(inx, 15)) <> "" Then
                                    MailEmpf = Trim(sInhaltAry(inx, 15))
                                Else
                                    MailEmpf = KopfEmpf_S1
                                End If
                            Case 2
                                If Trim(sInhaltAry(inx, 16)) <> "" Then
                                    MailEmpf = Trim(sInhaltAry(inx, 16))
                                Else
                                    MailEmpf = KopfEmpf_S2
                                End If
                            Case 3
                                If Trim(sInhaltAry(inx, 17)) <> "" Then
                                    MailEmpf = Trim(sInhaltAry(inx, 17))
                                Else
                                    MailEmpf = KopfEmpf_S3
                                End If
                            Case Else
                                If Trim(sInhaltAry(inx, 18)) <> "" Then
                                    MailEmpf = Trim(sInhaltAry(inx, 18))
                                Else
                                    MailEmpf = KopfEmpf_S4
                                End If
                        End Select
                        ' With ID 0 the returned message ID is filed in iMsgID(0); rows with
                        ' column 10 true, or any row in debug mode, use their message number.
                        Melde_ID = 0
                        If LCase(Trim(sInhaltAry(inx, 10))) = "true" Then  'Msg Rueckmeldung?
                            Melde_ID = iPV_Adr(inx, 0)
                        Else
                            If DebMode > 0 Then Melde_ID = iPV_Adr(inx, 0)
                        End If
                        ' The message number goes to the send-msg-no. output even when no send
                        ' follows.
                        If m_Out(2).Anzahl > 15 Then VDF.WriteInt(m_Out(2).GR, m_Out(2).PV, iPV_Adr(inx, 0), 0)
                        If Not MailEmpf = "" And Not Betreff = "" Then
                            ' The pause starts before sending, so the next send or poll waits at
                            ' least MaSeTime ms.
                            PauseTime = GetNow()
                            PauseTime = PauseTime.AddMilliseconds(MaSeTime)
                            Versenden(Betreff, MsgText, Anhang1, Anhang2, Melde_ID)
                        End If
                        If DebMode > 0 Then
                            LogText = "send Msg:" & iPV_Adr(inx, 0).ToString & " (row:" & inx.ToString & ")"
                            If DebMode > 1 Then DEBUG.DPrint(LogText)
                            SchreibeTextLog()
                        End If
                        ' Returning here limits the block to one message per call.
                        Exit Function
                    End If
                Next
            End If

        Catch ex As Exception
            'Fehlerbehandlung des FB / error handling of FB
            p_ErrorString = ex.ToString
        End Try

    End Function


    ''' <summary>
    ''' Chooses the channel from the recipient: an @ means EMAIL from EServer, otherwise GSMSMS from
    ''' MailPar2. Outside debug mode 99 it calls CALROZO.MSGSend, files the returned ID under
    ''' Melde_ID and writes it to output 3; for SMS it also writes quality and credit as REAL when
    ''' those outputs exceed 31.
    ''' </summary>
    Private Sub Versenden(ByVal Betreff As String, ByVal MsgText As String, ByVal Anhang1 As String, ByVal Anhang2 As String, ByVal Melde_ID As Integer)

        Dim Credit As Object
        Dim LogText1 As String = ""
        ' Subject and body are joined with CR LF into one text, and the SMS length limit applies
        ' to this joined text.
        Dim MSG As String = Trim(Betreff) & Chr(13) & Chr(10) & Trim(MsgText)
        Dim FrameTyp As String = ""
        Dim Sequence As Single
        Dim FromSrvc As String = ""
        Dim ToSrvc As String = ""
        FrameTyp = ""
        ToSrvc = Trim(MailEmpf)
        FromSrvc = ""
        If InStr(ToSrvc, "@", CompareMethod.Binary) > 0 Then
            'Email
            FrameTyp = "EMAIL"
            FromSrvc = Trim(EServer)
        Else
            'SMS
            FrameTyp = "GSMSMS"
            FromSrvc = Trim(MailPar2)
            ' Example: a 200-character text keeps its first 140 characters.
            If Len(MSG) > 140 Then MSG = Left(MSG, 140)
        End If
        ' Debug mode 99 skips the send and the outputs but still logs, with the previous MSG_ID.
        If DebMode <> 99 Then
            MSG_ID = CALROZO.MSGSend(FrameTyp, FromSrvc, ToSrvc, MSG)
            ' iMsgID is indexed by the message number from column 0, not by the row; untracked
            ' rows all write to slot 0.
            iMsgID(Melde_ID) = MSG_ID
            If m_Out(3).Anzahl > 15 Then VDF.WriteInt(m_Out(3).GR, m_Out(3).PV, MSG_ID, 0)
            If FrameTyp = "GSMSMS" Then
                If m_Out(4).Anzahl > 31 Then
                    Sequence = CALROZO.MSG_GetQuality
                    VDF.WriteReal(m_Out(4).GR, m_Out(4).PV, Sequence, 0)
                End If
                If m_Out(5).Anzahl > 31 Then
                    Credit = CALROZO.MSG_GetCredit()
                    VDF.WriteReal(m_Out(5).GR, m_Out(5).PV, Credit, 0)
                End If
            End If

        End If
        If DebMode > 0 Then
            LogText1 = FrameTyp & " MSG= " & Melde_ID.ToString & " ID= " & MSG_ID.ToString
            LogText = LogText1
            If DebMode > 1 Then DEBUG.DPrint(LogText)
            If DebMode > 1 Then DEBUG.DPrint("ID=" & MSG_ID.ToString & "Sende Ft:" & FrameTyp.ToString & " From:" & FromSrvc.ToString & " TO:" & ToSrvc.ToString & "MSG = " & MSG.ToString & " L:" & Len(MSG).ToString)
            SchreibeTextLog()
        End If
    End Sub
    ''' <summary>
    ''' Queries CALROZO.MSGState for the ID filed under Melde_ID and returns through RespNr and
    ''' RespText: -1 and 1 give 1 with empty text, 2 gives an OK text, and any other state is
    ''' written to outputs 6 and 7 with an error text. Melde_ID 0 leaves both arguments unchanged.
    ''' </summary>
    Private Sub MSend_Response_Read(ByVal Melde_ID As Integer, ByRef RespText As String, ByRef RespNr As Integer)

        Try
            If Melde_ID > 0 Then
                ' iMsgID holds the ID of the last send for this message number; a later send of
                ' the same number replaces it.
                RespNr = CALROZO.MSGState(iMsgID(Melde_ID))
                If RespNr = -1 Then RespText = "" : RespNr = 1 : Exit Sub 'Meldeausgang mit falscher ID angesprochen
                If RespNr = 1 Then RespText = "" : Exit Sub   'noch "durchsetzen"
                If RespNr = 2 Then RespText = "Msg:" & Melde_ID.ToString & " -OK-" : Exit Sub
                If RespNr <> 1 Then
                    'Antwort komplett loggen
                    If m_Out(6).Anzahl > 15 Then VDF.WriteInt(m_Out(6).GR, m_Out(6).PV, RespNr, 0)
                    If m_Out(7).Anzahl > 15 Then VDF.WriteInt(m_Out(7).GR, m_Out(7).PV, iMsgID(Melde_ID), 0)
                    If RespNr <> 2 Then RespText = "Msg:" & Melde_ID.ToString & " Error State = " & RespNr
                End If
            End If

        Catch ex As Exception
            p_ErrorString = ex.ToString
        End Try
    End Sub

    ''' <summary>
    ''' Appends LogText, which the caller must set first, to a daily file. Folder order: the head
    ''' row's log path (created if missing), then CALROZO folder 3, then CALROZO folder 1.
    ''' </summary>
    Public Sub SchreibeTextLog()
        Dim FilePath As String = ""
        Dim Filename As String = ""
        Dim mn As String
        Dim dtag As String
        Dim LogFilePath As String
        Try
            FilePath = ""
            Filename = ""
            ' A configured log folder is created if missing; the CALROZO folders are used as they
            ' are.
            If Not KopfLogPfad = "" Then
                FilePath = KopfLogPfad
                If Not IO.Directory.Exists(FilePath) Then IO.Directory.CreateDirectory(FilePath)
            ElseIf Not CALROZO.GetFolder(3) = "" Then
                FilePath = CALROZO.GetFolder(3)
            Else
                FilePath = CALROZO.GetFolder(1)
            End If
            ' Month and day are padded to two digits, so month 3 and day 7 become 03 and 07 and
            ' the file names sort by date.
            mn = Month(Now)
            If Len(mn) = 1 Then mn = "0" & mn
            dtag = Day(Now)
            If Len(dtag) = 1 Then dtag = "0" & dtag
            Filename = Year(Now).ToString & mn & dtag & "_FB_V_Msg_Log.txt"
            LogFilePath = FilePath & "\" & Filename
            ' The path is printed on each write, whatever the debug level.
            DEBUG.DPrint(LogFilePath)
            Dim fs1 As FileStream = Nothing
            Dim ByteArray() As Byte
            Dim s As String = "" & Date.Now.ToString("dd.MM.yyyy  HH:mm:ss")
            ' The first write of a day creates the file, later ones append; FileShare.ReadWrite
            ' lets other readers open it meanwhile, and each line starts with the time as
            ' dd.MM.yyyy HH:mm:ss.
            If Not IO.File.Exists(LogFilePath) Then
                fs1 = New FileStream(LogFilePath, FileMode.CreateNew, FileAccess.Write, FileShare.ReadWrite)
                ByteArray = System.Text.Encoding.UTF8.GetBytes(s & " - " & LogText & vbCrLf)
                fs1.Write(ByteArray, 0, ByteArray.Length)
                fs1.Flush()
            Else
                fs1 = File.Open(LogFilePath, FileMode.Append, FileAccess.Write, FileShare.ReadWrite)
                ByteArray = System.Text.Encoding.UTF8.GetBytes(s & " - " & LogText & vbCrLf)
                fs1.Write(ByteArray, 0, ByteArray.Length)
                fs1.Flush()
            End If
            fs1.Close()
        Catch ex As Exception
            ' A failed write is only recorded in p_ErrorString, and the line is lost.
            p_ErrorString = ex.ToString
        End Try
    End Sub
#End Region

#Region "100 - The new Execute method with error as string"
    ''' <summary>
    ''' Runs once per instance, guarded by the Static flag, and only on Windows CE: it busy-waits
    ''' until Now.Second changes, then stores TickCount modulo 1000 at that boundary as
    ''' MilliSeconds_offset.
    ''' </summary>
    Private Sub InitMilliSeconds()
        Static m_bInit As Boolean
        If m_bInit Then Exit Sub
        m_bInit = True
        If Environment.OSVersion.Platform = PlatformID.WinCE Then
            Dim iSec1 As Integer = 0
            Dim iSec2 As Integer = 0
            iSec1 = Now.Second
            iSec2 = iSec1
            Do Until iSec2 <> iSec1
                iSec2 = Now.Second
            Loop
            MilliSeconds_offset = Environment.TickCount() Mod 1000
            ' TickCount turns negative after about 24.9 days of uptime, so 1000 is added to the
            ' remainder.
            If MilliSeconds_offset < 0 Then MilliSeconds_offset = MilliSeconds_offset + 1000
        End If
    End Sub
    ''' <summary>
    ''' Returns the milliseconds since the stored second boundary, wrapped into 0 to 999: with an
    ''' offset of 300, a tick remainder of 100 gives 1000 + 100 - 300 = 800.
    ''' </summary>
    Private Function Milliseconds() As Integer
        Dim iMS As Integer = 0
        Dim iTC As Integer = 0
        iTC = Environment.TickCount() Mod 1000
        If iTC < 0 Then iTC = iTC + 1000
        If iTC >= MilliSeconds_offset Then
            iMS = iTC - MilliSeconds_offset
        Else
            iMS = 1000 + iTC - MilliSeconds_offset
        End If
        If iMS < 0 Then iMS = 0
        If iMS > 999 Then iMS = 999
        Return iMS
    End Function
    Private MilliSeconds_offset As Integer
    ''' <summary>
    ''' On Windows CE it sets up the offset if needed and adds Milliseconds() to Date.Now; elsewhere
    ''' it returns Date.Now unchanged. PauseTime is set and compared through this function.
    ''' </summary>
    Public Function GetNow() As Date
        If Environment.OSVersion.Platform = PlatformID.WinCE Then
            InitMilliSeconds()
            Dim d As Date = Date.Now
            d = d.AddMilliseconds(Milliseconds())
            Return d
        Else
            Return Date.Now
        End If
    End Function
    Public Function FB_Execute(ByRef IN_P() As IFB.PV_Struct, ByRef Out_P() As IFB.PV_Struct, ByRef Fehlerstring As String) As Integer Implements IFB.FB_Execute
    End Function
    Public ReadOnly Property FB_Vendor() As String Implements IFB.FB_Vendor
        Get
            Return "John Example"
        End Get
    End Property
    Public ReadOnly Property FB_Copyright() As String Implements IFB.FB_Copyright
        Get
            Return "(c) 2017 Example Automation GmbH, www.vendor.example"
        End Get
    End Property
    Public ReadOnly Property FB_Version() As String Implements IFB.FB_Version
        Get
            Return "1.0.0.3"
        End Get
    End Property
    Public ReadOnly Property FB_DateCreated() As String Implements IFB.FB_DateCreated
        Get
            Return "2017.02.15"
        End Get
    End Property

    Public ReadOnly Property FB_IsLicensed As Integer Implements IFB.FB_IsLicensed
        Get
            'When no licensing is used, always return 1
            Return 1
        End Get
    End Property

    ''' <summary>
    ''' Adds the Asc code of each character, takes the square root and stores it in an Integer,
    ''' which rounds: 65 + 66 = 131 gives about 11.45, so the result is 11. Empty input returns an
    ''' empty string.
    ''' </summary>
    Public Function FB_CRC(ByVal t As String) As String Implements IFB.FB_CRC
        Dim res As Integer
        If t.Length = 0 Then Return ""
        For i As Integer = 0 To t.Length - 1
            res += Asc(t.Substring(i, 1))
        Next
        res = Math.Sqrt(res)
        Return res.ToString
    End Function

    Public ReadOnly Property FB_RunningTime() As Long Implements IFB.FB_RunningTime
        Get
            Return m_FB_RunningTime
        End Get
    End Property

    ''' <summary>
    ''' Values equal positions in Categories, so the enum indexes that array.
    ''' </summary>
    Private Enum CategorieType
        none = 0
        logic = 1
        data_management = 2
        math_functions = 3
        converter = 4
        impulse_signal_gen = 5
        management_ratios = 6
        timer = 7
        control = 8
        handling_input_ass = 9
    End Enum

    Private Enum Conditions
        FB_No_condition = 0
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

    Private Categories() As String = {"none", "logic", "data_management", "math_functions", "converter", "impulse_signal_gen", "management_ratios", "timer", "control", "handling_input_ass"}

    ''' <summary>
    ''' Types follow the description indexes: 0 Shift is INT, 1 and 2 the reload and reset bits, 3
    ''' and 4 the debug level and send gap as INT; any other index reports BIT.
    ''' </summary>
    Public ReadOnly Property IN_Parameter_Type(ByVal Index As Integer) As String Implements IFB.In_Parameter_Type
        Get
            Select Case Index
                Case 0
                    Return "INT"
                Case 1, 2
                    Return "BIT"
                Case 3, 4
                    Return "INT"
                Case Else
                    Return "BIT"
            End Select
        End Get
    End Property
    Public ReadOnly Property IN_Parameter_Optional(Index As Integer) As Integer Implements IFB.IN_Parameter_Optional
        Get
            Select Case Index
                Case 0, 1, 2, 3, 4
                    Return 0
            End Select
            Return 0
        End Get
    End Property
    ''' <summary>
    ''' Descriptions 0 to 4 name, in order, what FB_Execute reads from m_IN(1) to m_IN(5); index -1
    ''' returns the category.
    ''' </summary>
    Public ReadOnly Property IN_Parameter_Description(ByVal Index As Integer) As String Implements IFB.In_Parameter_Description
        Get
            Select Case Index
                Case -1
                    Return Categories(CategorieType.data_management)
                Case 0
                    Return "Shift"
                Case 1
                    Return "Update list"
                Case 2
                    Return "Reset"
                Case 3
                    Return "Debug mode"
                Case 4
                    Return "ms time"
            End Select
            Return ""
        End Get
    End Property
    Public ReadOnly Property IN_Parameter_Length As Integer Implements IFB.In_Parameter_Length
        Get
            Return m_IN_Parameter_Length
        End Get
    End Property
    ''' <summary>
    ''' Output types by index: 0 to 2 INT, 3 and 4 REAL, 5 and 6 INT, anything else BIT.
    ''' </summary>
    Public ReadOnly Property Out_Parameter_Type(ByVal Index As Integer) As String Implements IFB.Out_Parameter_Type
        Get
            Select Case Index
                Case 0, 1 : Return "INT"
                Case 2 : Return "INT"
                Case 3, 4 : Return "REAL"
                Case 5, 6 : Return "INT"
            End Select
            Return "BIT"
        End Get
    End Property
    ''' <summary>
    ''' Descriptions 0 to 6 name, in order, what is written to m_Out(1) to m_Out(7): list error,
    ''' message number, message ID, GSM quality, GSM credit, reply state and its message ID.
    ''' </summary>
    Public ReadOnly Property Out_Parameter_Description(ByVal Index As Integer) As String Implements IFB.Out_Parameter_Description
        Get
            Select Case Index
                Case 0
                    Return "Error"
                Case 1
                    Return "send msg no."
                Case 2
                    Return "msg ID"
                Case 3
                    Return "GSM quality"
                Case 4
                    Return "GSM credit"
                Case 5
                    Return "send error"
                Case 6
                    Return "send error ID"
                Case Else
            End Select
            Return ""
        End Get
    End Property
    Public ReadOnly Property OUT_Parameter_Optional(Index As Integer) As Integer Implements IFB.OUT_Parameter_Optional
        Get
            Select Case Index
                Case 0, 1, 2, 3, 4, 5, 6
                    Return 0
            End Select
            Return 0
        End Get
    End Property
    Public ReadOnly Property Out_Parameter_Length As Integer Implements IFB.Out_Parameter_Length
        Get
            Return m_Out_Parameter_Length
        End Get
    End Property
    Public Property FB_Condition As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Condition
        Get
            Return m_Condition
        End Get
        Set(ByVal Value As Integer)
            m_Condition = Value
        End Set
    End Property
    Public ReadOnly Property FB_ConditionMust As Integer Implements FB_Interfaces.Lannetec.IFB.FB_ConditionMust
        Get
            Return -1
        End Get
    End Property
    Public Property FB_LanguageID() As Integer Implements IFB.FB_LanguageID
        Get
            Return m_LanguageID
        End Get
        Set(ByVal Value As Integer)
            m_LanguageID = Value
        End Set
    End Property
    ''' <summary>
    ''' Language 0 gives German text, 1 English, and any other ID a third text.
    ''' </summary>
    Public ReadOnly Property FB_Description As String Implements IFB.FB_Description
        Get
            Select Case m_LanguageID
                Case 0
                    Return "Bit-Meldung per CALLARO-Msg senden"
                Case 1
                    Return "send bit message by CALLARO-Msg"
                Case Else
                    Return "end bit message by CALLARO-Msg"
            End Select
        End Get
    End Property
    Public Property FB_Name() As String Implements IFB.FB_Name
        Get
            Return m_Name
        End Get
        Set(ByVal Value As String)
            m_Name = Value
        End Set
    End Property

    Public Property FB_NR() As Integer Implements IFB.FB_NR
        Get
            Return m_FB_NR
        End Get
        Set(ByVal Value As Integer)
            m_FB_NR = Value
        End Set
    End Property

    Public Property FB_Timeout() As Integer Implements IFB.FB_Timeout
        Get
            Return m_Timeout
        End Get
        Set(ByVal Value As Integer)
            m_Timeout = Value
        End Set
    End Property

    Public ReadOnly Property FB_Available_in_CE() As Boolean Implements FB_Interfaces.Lannetec.IFB.FB_Available_in_CE
        Get
            Return False
        End Get
    End Property
    Public ReadOnly Property FB_Available_in_Win32() As Boolean Implements FB_Interfaces.Lannetec.IFB.FB_Available_in_Win32
        Get
            Return True
        End Get
    End Property
    Public ReadOnly Property FB_64BitNeeded() As Boolean Implements FB_Interfaces.Lannetec.IFB.FB_64BitNeeded
        Get
            Return False
        End Get
    End Property

    Public ReadOnly Property FB_GUI() As Boolean Implements FB_Interfaces.Lannetec.IFB.FB_GUI
        Get
            Return False
        End Get
    End Property
    Private m_MainForm As Object
    Public Property FB_MainForm(Form As Object) As Object Implements IFB.FB_MainForm
        Get
            Return m_MainForm
        End Get
        Set(Value As Object)
            m_MainForm = Value
        End Set
    End Property

#End Region

#Region "002 - Explain which objects can be used in the IntelliFB"

    ''' <summary>
    ''' The host must set VDF, CALROZO and DEBUG before FB_Init, because loading, logging and every
    ''' cycle call through them.
    ''' </summary>
    Public Property VDF() As IVDF Implements IFB.VDF
        Get
            Return m_VDF
        End Get
        Set(ByVal Value As IVDF)
            m_VDF = Value
        End Set
    End Property

    Public Property CALROZO() As IVOK Implements IFB.CALROZO
        Get
            Return m_CALROZO
        End Get
        Set(ByVal Value As IVOK)
            m_CALROZO = Value
        End Set
    End Property

    Public Property DEBUG() As IDEBUG Implements IFB.DEBUG
        Get
            Return m_DEBUG
        End Get
        Set(ByVal Value As IDEBUG)
            m_DEBUG = Value
        End Set
    End Property


    Public Property VISAMVB() As IVISAMVB Implements IFB.VISAMVB
        Get
            Return m_VISAMVB
        End Get
        Set(ByVal Value As IVISAMVB)
            m_VISAMVB = Value
        End Set
    End Property

#End Region

#Region "003 - Declare the events which must be handled"
#End Region

#Region "006 - Add your local procedures here"
#End Region

End Class
