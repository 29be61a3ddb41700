' Sends e-mail alerts for bits in the host's process data, as a function block that the host
' drives through the IFB interface. FB_Init copies the pin descriptors, reads the debug level and
' loads the message list (XLSX preferred, else CSV) into sInhaltAry, checking it and building a
' per-row address table in iPV_Adr. Each FB_Execute call polls every enabled row and moves its
' state in iMsgStatus through new, sent, answered and cleared. Per call it starts the external
' mail program for at most one pending row, and PauseTime spaces these sends apart. The host must
' assign VDF, CALROZO and DEBUG before FB_Init, because loading the list and reading the pins go
' through them.
Imports System.IO
Imports FB_Interfaces.Lannetec

Public Class cFB
    Implements IFB

    ''' <summary>
    ''' Values run 0 to 14 implicitly; FB_Bildwechsel restarts the numbering at 30, so the members
    ''' after it are 31 to 36, matching the id table above FB_Condition.
    ''' </summary>
    Private Enum Conditions
        FB_No_condition          ' Läuft nie (Nur für inteen Gebrauch)
        FB_Zyklisch           ' Wird zyklisch ausgeführt
        FB_VDF_BEDINGUNG      ' Wird bei Datenänderung ausgeführt  
        FB_Sekuendlich        ' Wird Sekündlich ausgeführt
        FB_Sekuendlich_10     ' Wird alle 10 Sekunden ausgeführt
        FB_Minütlich          ' Wird Minutlich ausgeführt
        FB_Minütlich_5        ' Wird alle 5 Minuten ausgeführt
        FB_Minütlich_10       ' Wird alle 10 Minuten ausgeführt
        FB_Minütlich_15       ' Wird alle 15 Minuten ausgeführt
        FB_Stündlich          ' Wird Stündlich ausgeführt
        FB_Tageswechsel       ' Wird mit jedemTagesanfang einmal ausgeführt 
        FB_TagesAbschluss     ' Wird mit jedemTagesende einmal ausgeführt 
        FB_Wochenwechsel      ' Wird mit jedem Wochenanfang einmal ausgeführt
        FB_Monatswechsel      ' Wird mit jedem Monatsanfang einmal ausgeführt
        FB_Jahreswechsel      ' Wird mit jedem Jahreswechsel einmal ausgeführt   
        FB_Bildwechsel = 30   ' Wird einmal ausgeführt nachdem ein Bild angezeigt wird
        FB_Startabgeschlossen ' Wird einmal ausgeführt wenn der Scada-Start komplett beendet ist 
        FB_Beenden            ' Wird ausgeführt wenn die Visam-Runtime beendet wird, z.B.(Logout User)
        FB_FehlerCALROZO          ' Wird ausgeführt von CALROZO bei Start oder Neuladen der Konfiguration 1 = Error
        FB_Feldeingabe        ' Wird ausgeführt nach Veränderung eines KEditFeldes oder Kcombo
        FB_LayerÄnderung      ' Wird ausgeführt wenn der User einen Layer an- oder ausschaltet
        FB_LAST
    End Enum
    ''' <summary>
    ''' The member order matches the Categories array below, so a member's numeric value is the
    ''' index of its text there.
    ''' </summary>
    Private Enum CategorieType
        none
        logic
        data_management
        math_functions
        converter
        impulse_signal_gen
        management_ratios
        timer
        control
        handling_input_ass
    End Enum

    'Allgemeine Deklarationen           ------------------------------------------------------------------------
    Private m_VDF As IVDF
    ''' <summary>
    ''' Host interfaces behind the VDF, DEBUG, CALROZO and VISAMVB properties; the host sets them
    ''' after construction.
    ''' </summary>
    Private m_DEBUG As IDEBUG
    Private m_CALROZO As IVOK
    Private m_VISAMVB As IVISAMVB
    ''' <summary>
    ''' Returned and stored by FB_Timeout; nothing in this class reads it otherwise.
    ''' </summary>
    Private m_Timeout As Integer = 1000
    Private m_Modus As Integer = 0
    Private m_Error As Integer
    Private m_Fehlerstring As String
    Private m_BinNochDran As Boolean        ' Die Ausgabe darf nur einmal ausgeführt werden
    Private Helper As Boolean               ' 30.03.2010 Diese Klasse darf nur einmal ausgeführt werden
    Private m_LanguageID As Integer         ' Die Sprache ID ( Siehe oben )
    Private m_Condition As Integer          ' Die Condition Id  ( Siehe oben )
    Private m_FB_RunningTime As Long        ' Enthält die Ausführungsdauer der FB-Funktion in Millisekunden
    Private m_FB_NR As Integer              ' Enthält die Bausteinnummer
    ''' <summary>
    ''' 256 slots each; FB_Init copies the host arrays in, so a host array longer than 256 entries
    ''' would throw. FB_Execute reads inputs 1 to 5 (shift, reload list, reset, debug level, pause
    ''' ms) and writes outputs 1 (error code) and 2 (last sent message number).
    ''' </summary>
    Private m_IN(255) As IFB.PV_Struct
    Private m_Out(255) As IFB.PV_Struct
    Private m_Name As String = "CALLARO FB Mail_Msg List"
    ''' <summary>
    ''' Pin counts reported to the host through IN_Parameter_Length and Out_Parameter_Length.
    ''' </summary>
    Private m_IN_Parameter_Length As Integer = 5
    Private m_Out_Parameter_Length As Integer = 2

    ''' <summary>
    ''' Full paths of the CSV and XLSX list files, both built from host folder 1 in
    ''' CSV_Liste_Update.
    ''' </summary>
    Private Filename As String
    Private FileXLSX As String
    ''' <summary>
    ''' Whole list file as text, indexed (row, column): row 0 holds the column headers, row 1 holds
    ''' header defaults (label in column 0, log folder in 10, server parameters in 14, fallback
    ''' recipients per shift in 15 to 18), and rows 2 onward hold one message each.
    ''' </summary>
    Private sInhaltAry(,) As String
    ''' <summary>
    ''' Per-row state, indexed like sInhaltAry rows: 0 idle, 1 new and waiting to be sent, 2 mail
    ''' started and waiting for a response, 3 response logged.
    ''' </summary>
    Private iMsgStatus() As Integer
    ''' <summary>
    ''' Per-row address: (row,0) message number, where 0 disables the row; (row,1) group; (row,2)
    ''' PV; (row,3) array index, where 0 means a plain bit; (row,4) bit number 0 to 15.
    ''' </summary>
    Private iPV_Adr(,) As Int16
    ''' <summary>
    ''' List and send error code; only values above 0 count as errors, so the -1 set at load start
    ''' is treated as OK. Codes: 80 no list file, 99 bad shape or exception, 98 too few rows, 97 too
    ''' few columns, 1 to 5, 15, 16 and 20 header checks, 114 or 115 server or recipient problems,
    ''' 999 mail program missing.
    ''' </summary>
    Private FormatFehler As Integer = 0
    ''' <summary>
    ''' Upper bounds from GetUpperBound, not counts: a file with 5 rows gives iAnzZeilen = 4.
    ''' </summary>
    Private iAnzZeilen As Integer
    Private iAnzSpalten As Integer
    Private sAbsender As String

    ''' <summary>
    ''' Cell (1,14) is placed first on the mail command line; cell (2,14) is appended after the
    ''' message text.
    ''' </summary>
    Private EServer As String
    Private MailPar2 As String
    ''' <summary>
    ''' Fallback recipients per shift from row 1, columns 15 to 18; S2 to S4 fall back to S1 when
    ''' empty.
    ''' </summary>
    Private KopfEmpf_S1 As String
    Private KopfEmpf_S2 As String
    Private KopfEmpf_S3 As String
    Private KopfEmpf_S4 As String
    ''' <summary>
    ''' Optional log folder from cell (1,10); when empty, SchreibeTextLog uses host folder 3, or
    ''' else folder 1.
    ''' </summary>
    Private KopfLogPfad As String
    Private KoAttam1 As String
    Private KoAttam2 As String
    Private MailEmpf As String
    Private LogText As String
    Private m_Flank_high As Boolean
    ''' <summary>
    ''' Earliest time the next mail may be started; it also gates response reading. Each send sets
    ''' it to now plus MaSeTime.
    ''' </summary>
    Private PauseTime As Date
    ''' <summary>
    ''' Deadline after which a missing response file is reported as a timeout; Versenden sets it to
    ''' PauseTime plus 5000 ms.
    ''' </summary>
    Private MsgTimeOut As Date
    ''' <summary>
    ''' 0 is quiet; above 0 events go to the log file and all rows get response tracking; above 1
    ''' they are also printed via DEBUG; 99 builds the mail command without starting it.
    ''' </summary>
    Private DebMode As Integer = 0
    Private Tempfolder As String
    ''' <summary>
    ''' Shift seen on the previous call; it starts at 0 and Schicht is clamped to 1 to 4, so the
    ''' first FB_Execute always clears all row states.
    ''' </summary>
    Private VorSchicht As Integer
    Private strMessageboxtext As String = ""

    ''' <summary>
    ''' Backed by p_ErrorString, which every Catch block in this class overwrites with the exception
    ''' text.
    ''' </summary>
    Public Property FB_ErrorText() As String Implements IFB.FB_ErrorText
        Get
            Return p_ErrorString
        End Get
        Set(ByVal Value As String)
            p_ErrorString = Value
        End Set
    End Property

    Private p_ErrorString As String = ""
    Private inx As Integer
    Private status As Integer
    Private MsgText As String
    Private Betreff As String
    ''' <summary>
    ''' Keeps its last value when input 1 has neither a constant nor an integer-sized link;
    ''' FB_Execute forces values outside 1 to 4 back to 1.
    ''' </summary>
    Private Schicht As Integer = 1
    Private Anhang1 As String
    Private Anhang2 As String
    Private iArWert As Integer = 0
    Private Melde_ID As Integer = 0
    Private RespText As String = ""
    ''' <summary>
    ''' Pause between mails in ms; FB_Execute raises anything below 500 to 500.
    ''' </summary>
    Private MaSeTime As Integer = 500
    ''' <summary>
    ''' TickCount phase (0 to 999) at a whole-second change, measured once by InitMilliSeconds on
    ''' CE.
    ''' </summary>
    Private MilliSeconds_offset As Integer
    '*** Kategorein ***
    Private Categories() As String = {"none", "logic", "data_management", "math_functions", "converter", _
                "impulse_signal_gen", "management_ratios", "timer", "control", _
                "handling_input_ass"}


    ''' <summary>
    ''' The setter discards the value and the getter returns the Integer default 0.
    ''' </summary>
    Public Property FB_Paused() As Integer Implements IFB.FB_Paused
        Get

        End Get
        Set(ByVal Value As Integer)

        End Set
    End Property

    ''' <summary>
    ''' False is converted to the Integer 0, which tells the host not to run this block on its own
    ''' thread.
    ''' </summary>
    Public ReadOnly Property FB_Threaded() As Integer Implements IFB.FB_Threaded
        Get
            ' Return False !! ALWAYS !! except you really know what you are doing ! IMPORTANT !!
            Return False
        End Get
    End Property

    'Initialisierung des FB's Diese Sub darf nur einmal ausgeführt werden ( Parameter werden als Referenz übergeben )----------------------------
    Sub FB_Init(ByRef IN_P() As IFB.PV_Struct, ByRef Out_P() As IFB.PV_Struct, ByVal Bedingung As Integer) Implements IFB.FB_Init
        ' Copies the host's pin descriptors into m_IN and m_Out, reads the debug level first so
        ' that the diagnostics printed while loading already honour it, then loads the list and
        ' allows an immediate first send.
        Dim i As Integer
        Dim iIndex As Integer
        ' Parameter nach Global kopieren   ----------------------------------------------------------------------------------------------------------
        For iIndex = 0 To IN_P.Length - 1
            ' Only as many entries as the host passes are copied; the rest of m_IN keeps default
            ' structures.
            m_IN(iIndex) = IN_P(iIndex)
        Next

        ' Output descriptors are copied the same way; FB_Execute later writes through m_Out(1) and
        ' m_Out(2).
        For iIndex = 0 To Out_P.Length - 1
            m_Out(iIndex) = Out_P(iIndex)
        Next

        'Ihr Globaler Code kommt hierhin   --------------------------------------------------------------------------------------------------------
        i = 4   ' Debugmode

        ' A non-empty constant text on the pin wins; otherwise a linked variable is read as an
        ' integer, but only when its Anzahl exceeds 15. A constant that is not numeric makes CInt
        ' throw here, outside any Try.
        DebMode = 0
        If Not m_IN(i).Konstante Is Nothing Then
            If m_IN(i).Konstante.Length > 0 Then
                DebMode = CInt(m_IN(i).Konstante)
            End If

        ElseIf m_IN(i).Anzahl > 15 Then
            DebMode = VDF.ReadInt(m_IN(i).GR, m_IN(i).PV)
        End If


        ' Loads the list and sets FormatFehler, which FB_Execute checks before doing anything
        ' else.
        Call CSV_Liste_Update()

        ' Starting the pause at now lets the first pending message go out on the first FB_Execute
        ' call.
        PauseTime = GetNow()



    End Sub
    ''' <summary>
    ''' Nothing to release: the list is held in memory, and each log write opens and closes its own
    ''' file.
    ''' </summary>
    Sub FB_Close() Implements IFB.FB_Close
        '   Hier kommt Dein Code zum Schließen des FB's hin, z.B. Free, Dispose Dateien schließen ...
    End Sub
    ''' <summary>
    ''' Reads the list file, checks its shape, header cells and server and recipient settings, and
    ''' fills iMsgStatus and iPV_Adr. Every failure sets FormatFehler above 0, which makes
    ''' FB_Execute stop before polling. Exceptions, such as a non-numeric address cell, are caught
    ''' and become code 99.
    ''' </summary>
    Private Sub CSV_Liste_Update()

        Dim iSpalte As Integer
        Dim iZeile As Integer

        Try

            ' CSV-Datei/XLSX-Datei            ----------------------------------------------------------------------------------------
            Filename = CALROZO.GetFolder(1)
            ' Marker for a load in progress; being negative, it is not treated as an error by the
            ' later "> 0" checks.
            FormatFehler = -1
            FileXLSX = Filename + "CALLARO_Email_List.XLSX"
            Filename = Filename + "CALLARO_Email_List.csv"

            ' Placeholder so sInhaltAry is a two-dimensional array even before a reader result
            ' replaces it.
            ReDim sInhaltAry(1, 1)
            iSpalte = 0
            iZeile = 0
            ' When both files exist the XLSX file is used and the CSV file is ignored.
            If IO.File.Exists(FileXLSX) Then
                sInhaltAry = CALROZO.Read_XLSX(FileXLSX, "")
                DEBUG.DPrint("XLSX")
            ElseIf IO.File.Exists(Filename) Then
                ' The CSV file must use semicolons as field separators.
                sInhaltAry = CALROZO.Read_CSV(Filename, ";", 0)
                DEBUG.DPrint("CSV")
            Else
                ' No list file at all: error 80, and the address table from any earlier load is
                ' kept.
                FormatFehler = 80
                Exit Sub
            End If
            ' Guards the two-dimensional indexing below against a reader that returns some other
            ' shape.
            If sInhaltAry.Rank <> 2 Then
                FormatFehler = 99
                Exit Sub
            End If
            iAnzZeilen = sInhaltAry.GetUpperBound(0)
            iAnzSpalten = sInhaltAry.GetUpperBound(1)
            KopfLogPfad = ""
            ' Read before the size checks so that the error log written just below already goes to
            ' the configured folder; the guard avoids indexing past a small array.
            If iAnzZeilen >= 1 AndAlso iAnzSpalten >= 10 AndAlso Trim(sInhaltAry(1, 10)) <> "" Then KopfLogPfad = Trim(sInhaltAry(1, 10))
            If DebMode > 1 Then
                DEBUG.DPrint("No of rows = " + iAnzZeilen.ToString)
                DEBUG.DPrint("No of columns = " + iAnzSpalten.ToString)
            End If

            ' Needs rows 0 to 2 at least: headers, defaults and one message. Columns need an upper
            ' bound of 19 (20 columns). When both checks fail, 97 is kept because it is assigned
            ' last.
            If iAnzZeilen < 2 Then
                FormatFehler = 98
            End If
            If iAnzSpalten < 19 Then
                FormatFehler = 97
            End If
            If FormatFehler > 0 Then
                If DebMode > 1 Then
                    DEBUG.DPrint("List-File Error =" + FormatFehler.ToString)
                End If
                LogText = "List-File Error =" + FormatFehler.ToString
                Call SchreibeTextLog()
                Exit Sub
            End If
            ' Each mismatch overwrites the code, so the last failing check wins: if the headers of
            ' columns 0 and 15 are both wrong, the code is 16.
            If Trim(sInhaltAry(0, 0)) <> "No" Then FormatFehler = 1
            If Trim(sInhaltAry(0, 1)) <> "PV_Gr" Then FormatFehler = 2
            If Trim(sInhaltAry(0, 2)) <> "PV_No" Then FormatFehler = 3
            If Trim(sInhaltAry(0, 3)) <> "PV_AP" Then FormatFehler = 4
            If Trim(sInhaltAry(0, 4)) <> "PV_Offs" Then FormatFehler = 5

            If Trim(sInhaltAry(0, 14)) <> "Param" Then FormatFehler = 15
            If Trim(sInhaltAry(0, 15)) <> "Email_Adr_S1" Then FormatFehler = 16


            ' The first message row must carry message number 1 in column 0.
            If Trim(sInhaltAry(2, 0)) <> "1" Then FormatFehler = 20


            ' The server parameters are mandatory (else 115) and may not contain "-log", because
            ' Versenden adds its own -log option; the same rule applies to the second parameter
            ' cell.
            If Trim(sInhaltAry(1, 14)) <> "" Then
                EServer = Trim(sInhaltAry(1, 14))
                If InStr(EServer, "-log") <> 0 Then
                    FormatFehler = 114
                End If
            Else
                FormatFehler = 115
            End If
            If Trim(sInhaltAry(2, 14)) <> "" Then
                MailPar2 = Trim(sInhaltAry(2, 14))
                If InStr(MailPar2, "-log") <> 0 Then
                    FormatFehler = 114
                End If
            End If


            ' Stops before the recipients and the address table are built, so FB_Execute stays
            ' blocked until a reload succeeds.
            If FormatFehler > 0 Then
                LogText = "List-File Error = " + FormatFehler.ToString
                If DebMode > 1 Then DEBUG.DPrint(LogText)
                Call SchreibeTextLog()
                Exit Sub
            End If
            ' Empty recipient cells leave the fields empty here, so that the fallback to S1 below
            ' can apply.
            KopfEmpf_S1 = ""
            If Trim(sInhaltAry(1, 15)) <> "" Then KopfEmpf_S1 = Trim(sInhaltAry(1, 15))
            KopfEmpf_S2 = ""
            If Trim(sInhaltAry(1, 16)) <> "" Then KopfEmpf_S2 = Trim(sInhaltAry(1, 16))
            KopfEmpf_S3 = ""
            If Trim(sInhaltAry(1, 17)) <> "" Then KopfEmpf_S3 = Trim(sInhaltAry(1, 17))
            KopfEmpf_S4 = ""
            If Trim(sInhaltAry(1, 18)) <> "" Then KopfEmpf_S4 = Trim(sInhaltAry(1, 18))

            ' A missing S1 sets 115 but does not exit; the table is still built, and FB_Execute
            ' refuses to run because of the code.
            If KopfEmpf_S1 = "" Then
                FormatFehler = 115
            Else
                If KopfEmpf_S2 = "" Then KopfEmpf_S2 = KopfEmpf_S1
                If KopfEmpf_S3 = "" Then KopfEmpf_S3 = KopfEmpf_S1
                If KopfEmpf_S4 = "" Then KopfEmpf_S4 = KopfEmpf_S1
            End If


            ' ReDim without Preserve clears every row state to 0 and every address to 0, so rows 0
            ' and 1, which the loop below skips, stay disabled.
            ReDim iMsgStatus(iAnzZeilen)
            ReDim iPV_Adr(iAnzZeilen, 4)


            ' Message rows start at 2; an array index equals the sInhaltAry row, so columns of the
            ' same row can be read later with the same index.
            For iZeile = 2 To iAnzZeilen
                ' A row is used only if all five address cells are filled; otherwise its message
                ' number stays 0 and polling skips it.
                If sInhaltAry(iZeile, 0) <> "" And sInhaltAry(iZeile, 1) <> "" And sInhaltAry(iZeile, 2) <> "" And sInhaltAry(iZeile, 3) <> "" And sInhaltAry(iZeile, 4) <> "" Then

                    ' CInt throws on non-numeric text; the outer Catch then sets 99 and the
                    ' remaining rows stay unset.
                    iPV_Adr(iZeile, 0) = CInt(sInhaltAry(iZeile, 0))


                    ' Each range check that fails zeroes the message number, which disables the
                    ' row, but the later fields are still checked and stored.
                    If CInt(sInhaltAry(iZeile, 1)) >= 0 And CInt(sInhaltAry(iZeile, 1)) < 256 Then
                        iPV_Adr(iZeile, 1) = CInt(sInhaltAry(iZeile, 1))
                    Else
                        If DebMode > 1 Then
                            DEBUG.DPrint("ADR-GR-Error Row :" + iZeile.ToString)
                        End If
                        iPV_Adr(iZeile, 0) = 0
                    End If
                    If CInt(sInhaltAry(iZeile, 2)) >= 0 And CInt(sInhaltAry(iZeile, 2)) < 256 Then
                        iPV_Adr(iZeile, 2) = CInt(sInhaltAry(iZeile, 2))
                    Else
                        If DebMode > 1 Then
                            DEBUG.DPrint("ADR-PV-Error Row :" + iZeile.ToString)
                        End If
                        iPV_Adr(iZeile, 0) = 0
                    End If
                    ' Array index range 0 to 9999; 0 selects plain bit addressing in FB_Execute.
                    If CInt(sInhaltAry(iZeile, 3)) >= 0 And CInt(sInhaltAry(iZeile, 3)) < 10000 Then
                        iPV_Adr(iZeile, 3) = CInt(sInhaltAry(iZeile, 3))
                    Else
                        If DebMode > 1 Then
                            DEBUG.DPrint("ADR-AZ-Error Row :" + iZeile.ToString)
                        End If
                        iPV_Adr(iZeile, 0) = 0
                    End If

                    ' Bit number 0 to 15, used as the bit offset for plain bits or as the bit to
                    ' test inside an array item.
                    If CInt(sInhaltAry(iZeile, 4)) >= 0 And CInt(sInhaltAry(iZeile, 4)) < 16 Then
                        iPV_Adr(iZeile, 4) = CInt(sInhaltAry(iZeile, 4))
                    Else
                        If DebMode > 1 Then
                            DEBUG.DPrint("ADR-BO-Error Row :" + iZeile.ToString)
                        End If
                        iPV_Adr(iZeile, 0) = 0
                    End If

                Else
                    If DebMode > 1 Then
                        DEBUG.DPrint("Error Row :" + iZeile.ToString)
                    End If
                    iPV_Adr(iZeile, 0) = 0
                End If


            Next
            ' Reports any error found in the recipient check; the address table is complete by
            ' this point.
            If FormatFehler > 0 Then
                LogText = "List-File Error =" + FormatFehler.ToString
                If DebMode > 1 Then DEBUG.DPrint(LogText)
                Call SchreibeTextLog()
            End If

            ' Folder for the per-message response files named by Versenden and read by
            ' MSend_Response_Read; set only when the load reaches this line.
            Tempfolder = System.IO.Path.GetTempPath()

        Catch ex As Exception
            ' Any exception aborts the load with code 99 and keeps the exception text for
            ' FB_ErrorText.
            p_ErrorString = ex.ToString
            FormatFehler = 99
        End Try


    End Sub
    ''' <summary>
    ''' Does nothing and returns the default 0; row states are reset through input 3 or a shift
    ''' change instead.
    ''' </summary>
    Function FB_Reset() As Integer Implements IFB.FB_Reset

    End Function

    'Execute des FB's, die ( Parameter werden als Referenz übergeben )----------------------------
    Function FB_Execute() As Integer Implements IFB.FB_Execute
        ' Per call: handle reload and error state, read reset, debug, pause and shift, update
        ' every row's state from its bit, then start at most one mail. Every path returns 0;
        ' exceptions only set p_ErrorString.
        Dim i As Object

        Try

            ' Hier kommt Ihr Code rein -------------------------------------------------------------
            ' Wenn FB-Paused = True, dann den Baustein im Pause-Modus bennen
            If FB_Paused = -1 Then Exit Function


            ' Pin 2: Neue eMail-Liste               -------------------------------------------------------------------------------------

            i = 2
            ' Reload handshake: when the bit is 1, the list is reloaded and 0 is written back, so
            ' each request triggers one reload.
            If m_IN(i).Anzahl > 0 Then
                If VDF.ReadBitB(m_IN(i).GR, m_IN(i).PV, m_IN(i).Offset, 1) = 1 Then
                    Call CSV_Liste_Update()
                    VDF.WriteBitB(m_IN(i).GR, m_IN(i).PV, m_IN(i).Offset, 1, 0, 0)
                End If
            End If

            ' While a list or send error is set, the code goes to output 1 and the call ends here,
            ' so no row is polled or mailed; with DebMode above 0 the error is logged again on
            ' every call.
            If FormatFehler > 0 Then
                If m_Out(1).Anzahl > 15 Then
                    Call VDF.WriteInt(m_Out(1).GR, m_Out(1).PV, FormatFehler, 0)
                End If
                If DebMode > 0 Then
                    LogText = "List-File Error =" + FormatFehler.ToString
                    If DebMode > 2 Then DEBUG.DPrint(LogText)
                    Call SchreibeTextLog()
                End If
                Exit Function
            End If

            ' Pin 3: Reset               -------------------------------------------------------------------------------------

            i = 3
            ' Reset clears every row state; bits that are still set become new again on this call
            ' and are mailed again.
            If m_IN(i).Anzahl > 0 Then
                If VDF.ReadBitB(m_IN(i).GR, m_IN(i).PV, m_IN(i).Offset, 1) = 1 Then
                    For inx = 0 To iAnzZeilen
                        iMsgStatus(inx) = 0
                    Next
                    VDF.WriteBitB(m_IN(i).GR, m_IN(i).PV, m_IN(i).Offset, 1, 0, 0)
                End If
            End If

            'Debug Mode                         ---------------------------------------------------------------------------------------------------
            i = 4   ' Debugmode

            ' Read on every call, so the debug level can change at runtime without a reload.
            DebMode = 0
            If Not m_IN(i).Konstante Is Nothing Then
                If m_IN(i).Konstante.Length > 0 Then
                    DebMode = CInt(m_IN(i).Konstante)
                End If

            ElseIf m_IN(i).Anzahl > 15 Then
                DebMode = VDF.ReadInt(m_IN(i).GR, m_IN(i).PV)
            End If

            'Pausenzeit                         ---------------------------------------------------------------------------------------------------

            i = 5

            ' Starting from 0, an unset pin ends up at the minimum: no source gives 500, and a
            ' constant of "200" also becomes 500.
            MaSeTime = 0
            If Not m_IN(i).Konstante Is Nothing Then
                If m_IN(i).Konstante.Length > 0 Then
                    MaSeTime = CInt(m_IN(i).Konstante)
                End If

            ElseIf m_IN(i).Anzahl > 15 Then
                MaSeTime = VDF.ReadInt(m_IN(i).GR, m_IN(i).PV)
            End If
            If MaSeTime < 500 Then MaSeTime = 500
            '**********************************************************************************************************
            ' Schicht Modus                         ---------------------------------------------------------------------------------------------------
            i = 1

            ' Selects which recipient column (15 to 18) and which fallback recipient are used when
            ' sending.
            If Not m_IN(i).Konstante Is Nothing Then
                If m_IN(i).Konstante.Length > 0 Then
                    Schicht = CInt(m_IN(i).Konstante)
                End If

            ElseIf m_IN(i).Anzahl > 15 Then
                Schicht = VDF.ReadInt(m_IN(i).GR, m_IN(i).PV)
            End If
            If Schicht < 1 Or Schicht > 4 Then Schicht = 1

            ' A shift change clears every state, so messages that are still active are mailed
            ' again to the new shift's recipients.
            If VorSchicht <> Schicht Then
                For inx = 0 To iAnzZeilen
                    iMsgStatus(inx) = 0
                Next
                VorSchicht = Schicht
            End If

            ' State update for all rows; rows whose message number is 0, including rows 0 and 1,
            ' are skipped.
            For inx = 0 To iAnzZeilen
                status = 0
                If iPV_Adr(inx, 0) > 0 Then
                    If iPV_Adr(inx, 3) > 0 Then
                        ' If the array is shorter than the configured index, the row is disabled
                        ' until the next reload and the error is logged once.
                        If VDF.Array_Length(iPV_Adr(inx, 1), iPV_Adr(inx, 2)) >= iPV_Adr(inx, 3) Then
                            iArWert = VDF.ReadArrayItem(iPV_Adr(inx, 1), iPV_Adr(inx, 2), iPV_Adr(inx, 3))
                            ' Tests one bit of the array item: with bit 3 the mask is 8, so an
                            ' item value of 12 (binary 1100) gives 12 And 8 = 8, which is
                            ' non-zero, so status becomes 1.
                            If (iArWert And CLng(2 ^ iPV_Adr(inx, 4))) Then
                                status = 1
                            Else
                                status = 0
                            End If
                        Else
                            If DebMode > 0 Then
                                LogText = "Msg No." + iPV_Adr(inx, 0).ToString + "array size error, row:" + inx.ToString
                                If DebMode > 1 Then DEBUG.DPrint(LogText)
                                Call SchreibeTextLog()
                            End If
                            iPV_Adr(inx, 0) = 0

                        End If
                    Else
                        ' Without an array index the bit is read directly, using column 4 as the
                        ' bit offset within group and PV.
                        status = VDF.ReadBitB(iPV_Adr(inx, 1), iPV_Adr(inx, 2), iPV_Adr(inx, 4), 1)
                    End If
                    ' Rising edge: a set bit on an idle row becomes pending (state 1); it is
                    ' logged when column 10 of the row is "true" or debug is on.
                    If status = 1 And iMsgStatus(inx) = 0 Then
                        iMsgStatus(inx) = 1
                        If LCase(Trim(sInhaltAry(inx, 10))) = "true" Or DebMode > 0 Then
                            LogText = Trim(sInhaltAry(1, 0)) + " " + iPV_Adr(inx, 0).ToString + " - new! - "
                            If DebMode > 1 Then DEBUG.DPrint(LogText)
                            Call SchreibeTextLog()
                        End If
                    End If

                    ' Sent rows wait for the response file only after the pause has elapsed, and
                    ' only where a response file was requested (column 10 "true" or debug on),
                    ' matching the Melde_ID rule in the send loop.
                    If iMsgStatus(inx) = 2 Then
                        If GetNow() > PauseTime Then
                            If LCase(Trim(sInhaltAry(inx, 10))) = "true" Or DebMode > 0 Then
                                Melde_ID = iPV_Adr(inx, 0)
                                RespText = ""
                                Call MSend_Response_Read(Melde_ID, RespText)
                                ' A non-empty text means the file was read or the timeout passed;
                                ' the row moves to state 3 and is not checked again.
                                If RespText <> "" Then
                                    iMsgStatus(inx) = 3
                                    LogText = RespText
                                    Call SchreibeTextLog()
                                    If DebMode > 1 Then DEBUG.DPrint(LogText)
                                End If
                            End If
                        End If
                    End If

                    ' Falling edge resets only rows already sent (state 2 or 3); a pending row
                    ' (state 1) whose bit has dropped stays pending and is still mailed.
                    If status = 0 And iMsgStatus(inx) > 1 Then
                        If LCase(Trim(sInhaltAry(inx, 10))) = "true" Or DebMode > 0 Then
                            LogText = Trim(sInhaltAry(1, 0)) + " " + iPV_Adr(inx, 0).ToString + " - gone - " + vbNewLine
                            If DebMode > 1 Then DEBUG.DPrint(LogText)
                            Call SchreibeTextLog()
                        End If
                        iMsgStatus(inx) = 0
                    End If

                End If

            Next

            ' The pause gates sending only; the state updates above run on every call.
            If GetNow() < PauseTime Then Exit Function

            ' Scans from the top, so lower rows win when several are pending; the Exit Function at
            ' the end limits each call to one mail.
            For inx = 0 To iAnzZeilen
                If iPV_Adr(inx, 0) > 0 And iMsgStatus(inx) = 1 Then
                    ' Betreffzeile zussammenbauen
                    If sInhaltAry(inx, 12) <> "" Then
                        ' Subject prefix is the row's column 12, else the header's column 12, else
                        ' a fixed default; then the label from (1,0), the message number and
                        ' column 9 label and value, e.g. prefix "Alarm", label "Plant", number 7
                        ' gives "Alarm Plant 7 ...".
                        Betreff = Trim(sInhaltAry(inx, 12)) + " " + Trim(sInhaltAry(1, 0)) + " " + iPV_Adr(inx, 0).ToString + " " + Trim(sInhaltAry(1, 9)) + " " + Trim(sInhaltAry(inx, 9))
                    Else
                        If sInhaltAry(1, 12) <> "" Then
                            Betreff = Trim(sInhaltAry(1, 12)) + " " + Trim(sInhaltAry(1, 0)) + " " + iPV_Adr(inx, 0).ToString + " " + Trim(sInhaltAry(1, 9)) + " " + Trim(sInhaltAry(inx, 9))
                        Else
                            Betreff = "CALLARO-Msg " + Trim(sInhaltAry(1, 0)) + " " + iPV_Adr(inx, 0).ToString + " - " + Trim(sInhaltAry(1, 9)) + " " + Trim(sInhaltAry(inx, 9))
                        End If
                    End If
                    ' Meldungstext zussammenbauen
                    MsgText = Trim(sInhaltAry(1, 6)) + " " + Trim(sInhaltAry(inx, 6)) + vbNewLine + Trim(sInhaltAry(1, 7)) + " " + _
                    Trim(sInhaltAry(inx, 7)) + vbNewLine + Trim(sInhaltAry(1, 8)) + " " + Trim(sInhaltAry(inx, 8)) + vbNewLine + _
                    Trim(sInhaltAry(1, 11)) + " " + Trim(sInhaltAry(inx, 11)) + vbCr + Trim(sInhaltAry(1, 9)) + " " + Trim(sInhaltAry(inx, 9))
                    ' Column 5 is optional and is appended in parentheses only when filled.
                    If Trim(sInhaltAry(inx, 5)) <> "" Then
                        MsgText = MsgText + vbNewLine + "(" + Trim(sInhaltAry(1, 5)) + " " + Trim(sInhaltAry(inx, 5)) + ")"
                    End If
                    ' The timestamp uses DateTime.Now, not GetNow, so it carries no CE millisecond
                    ' correction.
                    MsgText = MsgText + vbNewLine + "DT= " + DateTime.Now.ToString

                    ' Marked as sent before the recipient check, so a row without a recipient is
                    ' not retried.
                    iMsgStatus(inx) = 2

                    ' EMPFÄNGER auf KOPF oder Zeile bestimmen
                    MailEmpf = ""
                    ' A recipient in the row's own column for the shift wins over the header
                    ' fallback; shift 4 uses column 18.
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
                    ' A message number above 0 makes Versenden ask the mail program for a response
                    ' log; 0 means no response file is expected.
                    Melde_ID = 0

                    If LCase(Trim(sInhaltAry(inx, 10))) = "true" Then
                        Melde_ID = iPV_Adr(inx, 0)
                    Else
                        If DebMode > 0 Then
                            Melde_ID = iPV_Adr(inx, 0)
                        End If
                    End If
                    ' Output 2 shows the message number even when no mail is started below.
                    If m_Out(2).Anzahl > 15 Then
                        Call VDF.WriteInt(m_Out(2).GR, m_Out(2).PV, iPV_Adr(inx, 0), 0)
                    End If
                    ' The pause is restarted only when a mail is actually started, so the next
                    ' pending row is delayed by MaSeTime.
                    If MailEmpf <> "" And Betreff <> "" Then
                        PauseTime = GetNow()
                        PauseTime = PauseTime.AddMilliseconds(MaSeTime)
                        Call Versenden(Betreff, MsgText, Anhang1, Anhang2, Melde_ID)
                    End If

                    If DebMode > 0 Then
                        LogText = "send Msg:" + iPV_Adr(inx, 0).ToString + " (row:" + inx.ToString + ")"
                        If DebMode > 1 Then DEBUG.DPrint(LogText)
                        Call SchreibeTextLog()
                    End If
                    Exit Function
                End If
            Next
            ' All other exits also return the Integer default 0.
            FB_Execute = 0


        Catch ex As Exception
            ' Exceptions leave FormatFehler unchanged, so polling resumes on the next call.
            p_ErrorString = ex.ToString
        End Try

    End Function
    ''' <summary>
    ''' Builds the mail command line in a fixed order: server parameters, -t recipient, -sub
    ''' subject, -M text, second parameter cell, and, when Melde_ID is above 0, -log with the
    ''' response file path. The program is started hidden without waiting. The two attachment
    ''' arguments are not put on the command line.
    ''' </summary>
    Private Sub Versenden(ByVal Betreff As String, ByVal MsgText As String, ByVal Anhang1 As String, ByVal Anhang2 As String, ByVal Melde_ID As Integer)
        Dim strLine As String
        Dim prog As String
        Dim mprog As String
        Dim mpar As String


        prog = ""
        strLine = ""
        mprog = ""
        mpar = ""
        prog = CALROZO.GetFolder(1)
        mprog = prog + "mailsend.exe"
        If IO.File.Exists(mprog) Then
            mpar = " " + EServer
            mpar = mpar + " -t " + MailEmpf
            ' Double quotes in subject and text are turned into single quotes so each quoted
            ' argument stays one argument on the command line.
            mpar = mpar + " -sub " + """" + Replace(Betreff, """", "'") + """" + ""
            mpar = mpar + " -M " + """" + Replace(MsgText, """", "'") + """" + ""
            If MailPar2 <> "" Then
                mpar = mpar + " " + MailPar2
            End If
            If Melde_ID > 0 Then
                ' The file name must match the one MSend_Response_Read builds from Tempfolder and
                ' the same message number.
                mpar = mpar + " -log " + """" + Tempfolder + "CALLARO_M_MSG" + Melde_ID.ToString + ".vmm" + """"
            End If

            If DebMode > 0 Then
                LogText = mprog + vbNewLine + mpar
                If DebMode > 1 Then DEBUG.DPrint(LogText)
                Call SchreibeTextLog()
            End If
            ' In debug mode 99 the timeout stays at now, so the response check reports a timeout
            ' as soon as the pause has passed. Otherwise, with MaSeTime 500, the timeout falls 5.5
            ' s after the send.
            MsgTimeOut = GetNow()
            If DebMode <> 99 Then
                MsgTimeOut = PauseTime.AddMilliseconds(5000)
                ' Shell returns at once, without waiting for the mail program; its result is only
                ' seen later through the response file.
                Call Shell(mprog + mpar, vbHide, False, -1)
            End If
        Else
            ' A missing mail program blocks FB_Execute through the error check until a reload
            ' resets FormatFehler.
            FormatFehler = 999
            If DebMode > 0 Then
                LogText = "File missing: " + mprog
                If DebMode > 1 Then DEBUG.DPrint(LogText)
                Call SchreibeTextLog()
            End If
        End If

    End Sub
    ''' <summary>
    ''' Appends each non-empty line of the response file to RespText, adds a "Msg:&lt;number&gt; - "
    ''' prefix, then closes and deletes the file. While the file is missing and MsgTimeOut is still
    ''' ahead, RespText stays empty, so the caller keeps the row in state 2 and retries; after the
    ''' deadline a timeout text is returned instead.
    ''' </summary>
    Private Sub MSend_Response_Read(ByVal Melde_ID As Integer, ByRef RespText As String)

        Dim reader As System.IO.StreamReader = Nothing
        Dim strLine As String = Nothing
        Dim Pfad As String

        Try
            If Melde_ID > 0 Then
                Pfad = Tempfolder + "CALLARO_M_MSG" + Melde_ID.ToString + ".vmm"
                If IO.File.Exists(Pfad) Then
                    reader = New IO.StreamReader(Pfad)
                    Do Until reader.EndOfStream
                        strLine = reader.ReadLine
                        If Not strLine Is Nothing Then
                            If strLine <> String.Empty Then
                                RespText = RespText + strLine + vbNewLine
                            End If
                        End If
                    Loop
                    ' Only a file with text gets the prefix; an empty file yields an empty
                    ' RespText, so the row stays in state 2 after the file is deleted.
                    If RespText <> "" Then
                        RespText = "Msg:" + Melde_ID.ToString + " - " + RespText
                    End If
                    If Not (reader Is Nothing) Then
                        reader.Close()
                        reader = Nothing
                    End If

                    ' Deleting the file keeps a later send with the same message number from
                    ' reading an old response.
                    Call IO.File.Delete(Pfad)
                Else
                    If GetNow() < MsgTimeOut Then Exit Sub
                    RespText = "Msg:" + Melde_ID.ToString + " ...TimeOut, no response"
                End If
            End If
            Exit Sub

        Catch ex As Exception
            p_ErrorString = ex.ToString()
        End Try


    End Sub

    ''' <summary>
    ''' Appends one line, the timestamp and LogText, to a daily log file in the folder chosen below.
    ''' The folder and the file name are joined by plain concatenation, so the folder string needs a
    ''' trailing separator. Exceptions only set p_ErrorString.
    ''' </summary>
    Public Sub SchreibeTextLog()

        Dim fileStream As System.IO.FileStream
        Dim Pfad As String
        Dim Pfad_File As String
        Dim mMonat As String
        Dim mStunde As String
        Dim mfile As String
        Dim m_date_time As String

        Dim aufzeichnungErw() As Byte

        Try
            Pfad = ""
            mfile = ""

            If KopfLogPfad <> "" Then

                Pfad = KopfLogPfad
                ' A configured log folder is created when missing; the host folders are used as
                ' they are.
                If Not IO.Directory.Exists(Pfad) Then Call IO.Directory.CreateDirectory(Pfad)
            Else
                If CALROZO.GetFolder(3) <> "" Then
                    Pfad = CALROZO.GetFolder(3)
                Else
                    Pfad = CALROZO.GetFolder(1)
                End If

            End If
            ' Month and day are zero-padded to two digits, so year Y, month 3, day 7 gives the
            ' file name Y0307_FB_Msg_Log.txt; mStunde holds the day, not an hour.
            mMonat = CStr(Month(Now()))
            If Len(mMonat) = 1 Then
                mMonat = "0" + mMonat
            End If
            mStunde = CStr(Day(Now()))
            If Len(mStunde) = 1 Then
                mStunde = "0" + mStunde
            End If

            mfile = Year(Now()).ToString + mMonat + mStunde + "_FB_Msg_Log.txt"


            Pfad_File = Pfad + mfile

            fileStream = Nothing
            m_date_time = DateTime.Now.ToString("dd.MM.yyyy  HH:mm:ss")

            ' A new file is created with CreateNew and an existing one is opened for Append;
            ' FileShare.ReadWrite lets other readers open the log while it is being written.
            If Not IO.File.Exists(Pfad_File) Then

                fileStream = New IO.FileStream(Pfad_File, FileMode.CreateNew, FileAccess.Write, FileShare.ReadWrite)

                aufzeichnungErw = System.Text.Encoding.UTF8.GetBytes(m_date_time + " - " + LogText + vbNewLine)

                fileStream.Write(aufzeichnungErw, 0, aufzeichnungErw.Length)
                fileStream.Flush()
                fileStream.Close()
            Else


                fileStream = IO.File.Open(Pfad_File, FileMode.Append, FileAccess.Write, FileShare.ReadWrite)
                aufzeichnungErw = System.Text.Encoding.UTF8.GetBytes(m_date_time + " - " + LogText + vbNewLine)
                fileStream.Write(aufzeichnungErw, 0, aufzeichnungErw.Length)
                fileStream.Flush()
                fileStream.Close()


            End If
        Catch ex As Exception
            p_ErrorString = ex.ToString()
        End Try
    End Sub

    Private Sub InitMilliSeconds()
        ' The Static flag makes the measurement happen once per process; on systems other than CE
        ' it returns without measuring.
        Static MillisecondsInitialized As Boolean
        If MillisecondsInitialized Then Exit Sub ' one time only
        MillisecondsInitialized = True
        If Environment.OSVersion.Platform <> PlatformID.WinCE Then Exit Sub ' only on CE
        Dim now_seconds As Integer = 0
        Dim now_seconds_new As Integer = 0
        now_seconds = Now.Second
        now_seconds_new = now_seconds
        ' Busy-waits until the seconds value of Now changes, so the tick phase below is taken at a
        ' second boundary; this can block for up to one second.
        While now_seconds_new = now_seconds
            now_seconds_new = Now.Second
        End While
        ' TickCount can be negative after it wraps, so a negative remainder is shifted into 0 to
        ' 999.
        MilliSeconds_offset = Environment.TickCount Mod 1000 ' MilliSeconds counter at the second change
        If MilliSeconds_offset < 0 Then MilliSeconds_offset += 1000
    End Sub
    ''' <summary>
    ''' Estimates the milliseconds since the last whole second from the tick phase: with offset 300
    ''' and a current phase of 100, the result is 1000 + 100 - 300 = 800. The result is clamped to 0
    ''' to 999.
    ''' </summary>
    Private Function Milliseconds() As Integer
        Dim milli_sec As Integer = Environment.TickCount Mod 1000
        If milli_sec < 0 Then milli_sec += 1000
        If milli_sec >= MilliSeconds_offset Then
            Milliseconds = milli_sec - MilliSeconds_offset
        Else
            Milliseconds = 1000 + milli_sec - MilliSeconds_offset
        End If
        If Milliseconds < 0 Then Milliseconds = 0
        If Milliseconds > 999 Then Milliseconds = 999
    End Function
    Public Function GetNow() As Date

        ' Outside CE the plain system time is returned; only CE goes through the tick-based
        ' millisecond estimate below.
        If Environment.OSVersion.Platform <> PlatformID.WinCE Then
            Return Date.Now ' on NON CE-Systems
        End If
        InitMilliSeconds() ' do it once

        Dim zeit As Date ' 16.08.2018

        zeit = Date.Now() ' 16.08.2018
        zeit = zeit.AddMilliseconds(Milliseconds) ' 16.08.2018
        Return zeit ' 16.08.2018

    End Function

    ''' <summary>
    ''' Host-internal overload; it does nothing and returns 0.
    ''' </summary>
    Function FB_Execute(ByRef IN_P() As IFB.PV_Struct, ByRef Out_P() As IFB.PV_Struct, ByRef Fehlerstring As String) As Integer Implements IFB.FB_Execute
        ' Diese Funktion ist SCADA intern !!! Nicht verwenden !!
    End Function

    ' Standard Properties von VB.NET für jeden FB NICHT ändern ! ---------------------------------------------------------------------------------------------------------
    Public ReadOnly Property FB_Vendor() As String Implements IFB.FB_Vendor
        Get
            Return "Max Beispiel"
        End Get
    End Property

    ' Enthält den Copyright-Vermerk
    Public ReadOnly Property FB_Copyright() As String Implements IFB.FB_Copyright
        Get
            Return "(c) 2019 Beispiel GmbH, www.beispiel.example"
        End Get
    End Property


    ' Enthält die Dllversion und sollte mit >=4 Digits angelegt sein 3.0.0.0
    ' Stellen 1-3 sind SCADA-Programmversion und Stelle 4 die Bausteinversion
    ' FB V 4.2.0.1 würde nur mit SCADA-Version 4.2.0 laufen
    Public ReadOnly Property FB_Version() As String Implements IFB.FB_Version
        Get
            ' Four-part version as described above.
            Return "1.0.1.3"
        End Get
    End Property

    ' Enthält das Erstelldatum
    Public ReadOnly Property FB_DateCreated() As String Implements IFB.FB_DateCreated
        Get
            Return "2019.02.22"
        End Get
    End Property

    ' Wenn der FB nur für Auftragsbezogen verfügbar ist dann " FB_IsLicensed " auf = 1 setzen
    Public ReadOnly Property FB_IsLicensed() As Integer Implements IFB.FB_IsLicensed
        Get
            Return 1
        End Get
    End Property


    'Statische  Funktionen  ( Die Namen dürfen nicht geändert werden 
    Public Function FB_CRC(ByVal t As String) As String Implements IFB.FB_CRC
        ' Sums the character codes, then assigns the square root to an Integer, which rounds: "AB"
        ' gives 65 + 66 = 131, whose root 11.45 becomes 11, so "11" is returned. Empty input
        ' returns an empty string.
        If t.Length = 0 Then Return ""
        Dim result As Integer
        For i As Integer = 0 To t.Length - 1
            result += Asc(t.Substring(i, 1))
        Next
        result = Math.Sqrt(result)
        Return result.ToString
    End Function

    ' Standard Properties von VB.NET für jeden FB NICHT ändern ! ---- Ende -------------------------------------------------------------------------------------------

    ' Enthält die Laufzeit des FB's
    Public ReadOnly Property FB_RunningTime() As Long Implements IFB.FB_RunningTime
        Get
            ' Returns the field as stored; nothing in this class sets it.
            Return m_FB_RunningTime
        End Get
    End Property

    'Name der In-Parameter 
    Public ReadOnly Property IN_Parameter_Type(ByVal Index As Integer) As String Implements IFB.IN_Parameter_Type
        Get
            ' Pin types by zero-based host index: 0 INT, 1 and 2 BIT, 3 and 4 INT, and BIT for any
            ' other index.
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

    'Ist der In-Parameter Optional 
    Public ReadOnly Property IN_Parameter_Optional(ByVal Index As Integer) As Integer Implements IFB.IN_Parameter_Optional
        Get
            ' Every input is reported as not optional, whatever the index.
            Select Case Index
                Case 0, 1, 2, 3, 4
                    Return 0
                Case Else
                    Return 0
            End Select
        End Get
    End Property

    'Name der In-Parameter 
    Public ReadOnly Property IN_Parameter_Description(ByVal Index As Integer) As String Implements IFB.IN_Parameter_Description
        Get
            ' Index -1 returns the category text Categories(2), "data_management". Indices 0 to 4
            ' list the pins in the same order in which FB_Execute reads m_IN(1) to m_IN(5).
            Select Case Index
                Case -1
                    Return Categories(2)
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
                Case Else
                    Return ""
            End Select
        End Get
    End Property

    'Anzahl der In-Parameter 
    Public ReadOnly Property IN_Parameter_Length() As Integer Implements IFB.IN_Parameter_Length
        Get
            Return m_IN_Parameter_Length
        End Get
    End Property

    ' Enthält den Parametertyp 
    Public ReadOnly Property Out_Parameter_Type(ByVal Index As Integer) As String Implements IFB.Out_Parameter_Type
        Get
            ' Both outputs are INT; any other index reports BIT.
            Select Case Index
                Case 0, 1
                    Return "INT"
                Case Else
                    Return "BIT"
            End Select
        End Get
    End Property


    ' Enthält die Out_Parameter Beschreibung
    Public ReadOnly Property Out_Parameter_Description(ByVal Index As Integer) As String Implements IFB.Out_Parameter_Description
        Get
            ' Outputs in the same order in which FB_Execute writes m_Out(1) and m_Out(2).
            Select Case Index
                Case 0
                    Return "Error"
                Case 1
                    Return "send msg no."
                Case Else
                    Return ""
            End Select
        End Get
    End Property
    ' Enthält die Out_Parameter Beschreibung
    Public ReadOnly Property OUT_Parameter_Optional(ByVal Index As Integer) As Integer Implements IFB.OUT_Parameter_Optional
        Get
            ' Every output is reported as not optional.
            Select Case Index
                Case 0
                    Return 0
                Case 1
                    Return 0
                Case Else
                    Return 0
            End Select
        End Get
    End Property

    ' Enthält die Out_Parameter Anzahl
    Public ReadOnly Property Out_Parameter_Length() As Integer Implements IFB.Out_Parameter_Length
        Get
            Return m_Out_Parameter_Length
        End Get
    End Property

    ' Enthält die Condition-Id 
    ' 0 - FB_No_condition       ' Läuft nie (Nur für inteen Gebrauch)
    ' 1 - Wird zyklisch ausgeführt
    ' 2 - FB_VDF_BEDINGUNG      ' Wird bei Datenänderung ausgeführt 
    ' 3 - FB_Sekuendlich        ' Wird Sekündlich ausgeführt
    ' 4 - FB_Sekuendlich_10     ' Wird alle 10 Sekunden ausgeführt
    ' 5- FB_Minütlich          ' Wird Minutlich ausgeführt
    ' 6 - FB_Minütlich_5       ' Wird alle 5 Minuten ausgeführt
    ' 7 - FB_Minütlich_10       ' Wird alle 10 Minuten ausgeführt
    ' 8 - FB_Minütlich_15       ' Wird alle 15 Minuten ausgeführt
    ' 9 - FB_Stündlich          ' Wird Stündlich ausgeführt
    ' 10 - FB_Tageswechsel       ' Wird mit jedem Tagesanfang einmal ausgeführt
    ' 11 - FB_TagesAbschluss     ' Wird mit jedem Tagesende einmal ausgeführt 
    ' 12 - FB_Wochenwechsel      ' Wird mit jedem Wochenanfang einmal ausgeführt
    ' 13 - FB_Monatswechsel      ' Wird mit jedem Monatsanfang einmal ausgeführt
    ' 14 - FB_Jahreswechsel      ' Wird mit jedem Jahreswechsel einmal ausgeführt   
    ' 30 - FB_Bildwechsel = 30   ' Wird einmal ausgeführt nachdem ein Bild angezeigt wird
    ' 31 - FB_Startabgeschlossen ' Wird einmal ausgeführt wenn der Scada-Start komplett beendet ist 
    ' 32 - FB_Beenden            ' Wird ausgeführt wenn die Visam-Runtime beendet wird, z.B.(Logout User)
    ' 33 - FB_FehlerCALROZO          ' Wird ausgeführt von CALROZO bei Start oder Neuladen der Konfiguration 1 = Error
    ' 34 - FB_Feldeingabe        ' Wird ausgeführt nach Veränderung eines KEditFeldes oder Kcombo
    ' 35: - FB_LayerÄnderung     ' Wird ausgeführt wenn der User einen Layer an- oder ausschaltet
    ' 36 - FB_LAST

    Public Property FB_Condition() As Integer Implements IFB.FB_Condition
        Get
            ' Stored only for the host; FB_Execute does not look at it.
            Return m_Condition
        End Get
        Set(ByVal Value As Integer)
            m_Condition = Value
        End Set
    End Property


    Public ReadOnly Property FB_ConditionMust() As Integer Implements IFB.FB_ConditionMust
        Get
            ' Fixed -1, returned whatever the condition set through FB_Condition.
            Return -1
        End Get
    End Property

    ' Enthält die Sprache des FB's  
    ' 0 = Deutsch und ansonsten immer Englisch
    Public Property FB_LanguageID() As Integer Implements IFB.FB_LanguageID
        Get
            Return m_LanguageID
        End Get
        Set(ByVal Value As Integer)
            m_LanguageID = Value
        End Set
    End Property
    ' Enthält die Beschreibung des FB's
    Public ReadOnly Property FB_Description() As String Implements IFB.FB_Description
        Get
            ' 0 selects the German text; any other id gets an English text.
            Select Case m_LanguageID
                Case 0 ' Deutsch
                    Return "Bit-Meldung per eMail senden"
                Case 1 ' Englisch
                    Return "send bit message by email"
                Case Else
                    Return "end bit message by email"
            End Select
        End Get
    End Property

    ' Enthält den Namen des FB's
    Public Property FB_Name() As String Implements IFB.FB_Name
        Get
            Return m_Name
        End Get
        Set(ByVal Value As String)
            m_Name = Value
        End Set
    End Property


    ' Enthält die Bausteinnummer  
    Public Property FB_NR() As Integer Implements IFB.FB_NR
        Get
            Return m_FB_NR
        End Get
        Set(ByVal Value As Integer)
            m_FB_NR = Value
        End Set
    End Property


    ' Enthält die Timeoutzeit dür die dieser FB ausgeführt wird
    Public Property FB_Timeout() As Integer Implements IFB.FB_Timeout
        Get
            Return m_Timeout
        End Get
        Set(ByVal Value As Integer)
            m_Timeout = Value
        End Set
    End Property

    ' Enthält einen Bool'schen Wert, ob der FB unter CE ausgeführt werden kann
    Public ReadOnly Property FB_Available_in_CE() As Boolean Implements IFB.FB_Available_in_CE
        Get
            Return False
        End Get
    End Property

    'Enthält einen Bool'schen Wert, ob der FB unter Win32 ausgeführt werden kann 
    Public ReadOnly Property FB_Available_in_Win32() As Boolean Implements IFB.FB_Available_in_Win32
        Get
            Return True
        End Get
    End Property

    ' Enthält einen Bool'schen Wert, ob der FB in 64Bit entwickelt wurde 
    Public ReadOnly Property FB_64BitNeeded() As Boolean Implements IFB.FB_64BitNeeded
        Get
            Return False
        End Get
    End Property

    ' Enthält einen Bool'schen Wert, ob der FB GUI's hat
    Public ReadOnly Property FB_GUI() As Boolean Implements IFB.FB_GUI
        Get
            Return False
        End Get
    End Property

    'Enthält einen Bool'schen Wert, ob das GUI-Window  The Mainform or a Window ist  
    ' Zuweisung immer mit vorhandener Form ! Nur zum Lesen !
    Private m_MainForm As Object
    ''' <summary>
    ''' The Form argument is ignored; the getter and the setter only use m_MainForm.
    ''' </summary>
    Public Property FB_MainForm(ByVal Form As Object) As Object Implements IFB.FB_MainForm
        Get
            Return m_MainForm
        End Get
        Set(ByVal Value As Object)
            m_MainForm = Value
        End Set
    End Property


    ' Enthält die Zugriffsadresse zur VISAMDatenVerwaltung ( Siehe Help VDF ) 
    Public Property VDF() As IVDF Implements IFB.VDF
        Get
            ' Every pin read and write in FB_Init and FB_Execute goes through this interface.
            Return m_VDF
        End Get
        Set(ByVal Value As IVDF)
            m_VDF = Value
        End Set
    End Property

    ' Enthält die Zugriffsadresse zur VISAMOberfläche CALROZO ( Siehe Help VISAMOberfläche CALROZO ) 
    Public Property CALROZO() As IVOK Implements IFB.CALROZO
        Get
            ' Supplies the host folders (1 for the list and the mail program, 3 for logs) and the
            ' CSV and XLSX readers used when loading the list.
            Return m_CALROZO
        End Get
        Set(ByVal Value As IVOK)
            m_CALROZO = Value
        End Set
    End Property

    ' Enthält die Zugriffsadresse zur VISAMOberfläche Debug ( Siehe Help Debug Oberfläche ) 
    Public Property DEBUG() As IDEBUG Implements IFB.DEBUG
        Get
            ' Target of all DPrint diagnostics, which are issued only when DebMode is above 1.
            Return m_DEBUG
        End Get
        Set(ByVal Value As IDEBUG)
            m_DEBUG = Value
        End Set
    End Property

    ' Enthält die Zugriffsadresse zur VISAMVB Oberfläche 
    Public Property VISAMVB() As IVISAMVB Implements IFB.VISAMVB
        Get
            Return m_VISAMVB
        End Get
        Set(ByVal Value As IVISAMVB)
            m_VISAMVB = Value
        End Set
    End Property


End Class
