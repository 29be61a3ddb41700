' Runs as a per-channel driver process that links a host program, reached through five named
' shared memory blocks, to a REST server reached over HTTP or HTTPS. Main reads the project path
' and channel number from the command line, loads the variable table VDF from VDF.bin and its
' global names file, and starts Bearbeiten, which polls the status and job blocks with a 5 ms
' pause per pass. Each new job goes to DRANETRA_Auftrag, which answers it at once in the job write
' block and, for ordinary names, queues an Auftrag for HTTPClientHandler. HTTPClientHandler turns
' queued jobs into REST requests and hands read results to Create_CB_Array, whose entries
' Bearbeiten later packs into the callback block and announces in the status block. The two sides
' share AuftragsQ and Aufträge_CallBack under locks, and the run ends when the host sets the
' Ending word or its life counter stops changing.
Imports System.Threading
Imports DRANETRA_114.JSON
Imports Newtonsoft.Json

Module Mod_DRANETRA


    Public Const MaxGR = 256
    Public Const MaxPV = 256

    Public glb_Info As String = ""
    ''' <summary>
    ''' Project directory from the command line; VDF.bin and VDF_Globalnamen.txt are read from it.
    ''' </summary>
    Public strProjektPfad As String = ""
    Public strProjektName As String = ""
    Public strProjektDotNetPfad As String = ""
    Public strKanalNR As String = ""
    ''' <summary>
    ''' Channel number from the /NR= argument plus one; it ends every shared memory name and is
    ''' compared with each variable's Kopplung byte in LoadVDF, so "/NR=3" gives 4 for both.
    ''' </summary>
    Public IntKanalNR As Integer = 0
    Public MaxKanäle As Integer = 255
    Public GlobalName_hashtable As New Hashtable
    ''' <summary>
    ''' Queue of VDF_VAR callback entries, locked on itself: Create_CB_Array appends, and Bearbeiten
    ''' removes the entries it has packed into the callback block, oldest first.
    ''' </summary>
    Public Aufträge_CallBack As New ArrayList
    ''' <summary>
    ''' Mirrored from the DebugMode word of the status block on every pass of Bearbeiten.
    ''' </summary>
    Public DebugMode As Integer = 0
    ''' <summary>
    ''' A nonzero value is copied once into the Fehlercode status word by Bearbeiten and then reset
    ''' to 0, so each code is reported one time.
    ''' </summary>
    Public glbFehlercode As Integer = 0
    Public Debug_infos As String = ""
    ''' <summary>
    ''' Error log; most handlers put their exception text in front, so the newest entry usually
    ''' comes first.
    ''' </summary>
    Public resString As String = ""
    ''' <summary>
    ''' Trace of received jobs and callback events, newest first, since each new line is put in
    ''' front.
    ''' </summary>
    Public DRANETRA_DEBUG As String = ""
    Public BeendenFlag As Boolean = False ' gesetzt wenn CALROZO beendet --> DRANETRA beendet sich danach selbst
    Public OfflineMode As Boolean

    ''' <summary>
    ''' Text written into words 768 to 1023 of the status block when the host signals a start in
    ''' word 1.
    ''' </summary>
    Private strDriverName As String = "EBMPapst EC-Control"

    ''' <summary>
    ''' Holds the text the host leaves in status words 512 to 767, read at each start signal.
    ''' </summary>
    Public StringInfo As String = "INIT"
    ''' <summary>
    ''' Set from the global names file or by a write job to debugwindow or debug_window; read jobs
    ''' to those names return it as 0 or 1.
    ''' </summary>
    Public ShowDebugWindow As Boolean = False

    ''' <summary>
    ''' Variable table indexed VDF(GR, PV); VB array bounds are upper bounds, so both indexes run 0
    ''' to 256, while LoadVDF fills PV 0 to 255 for each group found in VDF.bin.
    ''' </summary>
    Public VDF(255 + 1, 256) As PV_Struct

    Private AnzahlTexte As Integer

    ''' <summary>
    ''' Five shared memory blocks per channel, opened in StartSM; each b-flag below holds
    ''' OpenMemory's result, and StopSM closes only the blocks whose flag is True.
    ''' </summary>
    Private MemoryMap_DRANETRA_Job_Read As MemoryMap
    Private MemoryMap_DRANETRA_Job_Write As MemoryMap
    Private MemoryMap_DRANETRA_CB As MemoryMap
    Private MemoryMap_DRANETRA_Status As MemoryMap
    Private MemoryMap_DRANETRA_Init As MemoryMap


    Private bMemoryMap_DRANETRA_Job_Read As Boolean
    Private bMemoryMap_DRANETRA_Job_Write As Boolean
    Private bMemoryMap_DRANETRA_CB As Boolean
    Private bMemoryMap_DRANETRA_Status As Boolean
    Private bMemoryMap_DRANETRA_Init As Boolean


    ''' <summary>
    ''' True from the start of Bearbeiten until a job has completed the HTTP setup, so server
    ''' address and credentials are taken from that job and not from later ones.
    ''' </summary>
    Private DriverInit As Boolean = False
    ''' <summary>
    ''' Messages waiting to be shown to the host; Bearbeiten sends one per pass.
    ''' </summary>
    Private Debugmeldungen As New Queue(Of String)

    Private BearbeitungsThread As Thread
    Private HTTPThread As Thread
    ''' <summary>
    ''' 20 words copied from the start of the Init block each time the host sets the start word.
    ''' </summary>
    Public VKKInit(20 - 1) As Int16


    ''' <summary>
    ''' Word indexes into the status block of 1024 Int16 words: Starting is word 1 and Fehlercode
    ''' word 9. Words 512 to 767 carry text from the host and words 768 to 1023 text from this
    ''' driver.
    ''' </summary>
    Private Enum SM_DRANETRA_Status
        Starting = 1
        Working
        CallBack
        Ending
        StringInfo
        Lebenscounter_DRANETRA
        Lebenscounter_CALROZO
        DebugMode
        Fehlercode
    End Enum

    ''' <summary>
    ''' LZ_DRANETRA counts seconds and is published in the status block, LZ_CALROZO is the last host
    ''' counter seen, and LZ_HTTP counts passes of the HTTP job loop.
    ''' </summary>
    Public LZ_DRANETRA, LZ_CALROZO, LZ_MQTT, LZ_HTTP As Integer

    Private eventCounter As Int16 = 0

    ''' <summary>
    ''' Last value seen in word 3 of the job read block; a different value there marks a new job. It
    ''' starts at 0, so a block whose word 3 is 0 is not taken as a job at start.
    ''' </summary>
    Public m_Masterauftragszähler As Integer

    Private T1_CALROZO, T2_CALROZO As Integer

    ''' <summary>
    ''' Topic text from job read words 1280 to 1535 of the latest job; the parameter of the same
    ''' name hides this field inside DRANETRA_Auftrag.
    ''' </summary>
    Private sTopicName As String

    Private gsGlobalName As String

#Region "struct"
    ''' <summary>
    ''' Filled from the job words listed in DRANETRA_Auftrag.
    ''' </summary>
    Public Structure Auftrag_Structure
        Dim AuftragNR As Int16
        Dim GR As Int16
        Dim PV As Int16
        Dim Offset As Int16
        Dim Anzahl As Int16
        Dim VarTyp As Int16
        Dim AuffrischModus As Int16
        Dim Intervall As Int16
        Dim Datenbereich As Int16
        Dim Station As Int16
        Dim VarZeit As Int16
        '--------------------------
        Dim ServerName As String
        Dim TopicName As String
        Dim GlobalName As String
        ''' <summary>
        ''' 2 for a read and 3 for a write in DRANETRA_Auftrag; any other value is answered with
        ''' error 10001.
        ''' </summary>
        Dim Auftragstyp As Int16
        Dim Zeitstempel As Long
        Dim Daten() As Int16
        Dim Inhalt As String
        Dim ArrayIndex As Int16
    End Structure

    ''' <summary>
    ''' Values of the Modus byte in VDF.bin; LoadVDF tests the byte against five of them for
    ''' variables coupled to this channel.
    ''' </summary>
    Public Enum VDF_Modus As Byte
        Zyklisch = 0
        StartBildbezogenZyklisch = 1
        Ereignis = 2
        Fifo_Tabelle = 3
        Nur_Schreiben = 4
        Schreiben_1mal_lesen = 5
        DDE_Block = 6
        BildbezogenZyklisch = 7
        BildbezogenZyklisch_Index = 8  'Neu
    End Enum

    ''' <summary>
    ''' Values of the VariablenTyp byte in VDF.bin; VDF_ARRAY_OF_INTEGER takes a 16-bit element
    ''' count in LoadVDF, and types 8, 9, 12 and 13 add an offset word to each callback entry.
    ''' </summary>
    Public Enum VDF_VarTypen As Byte
        VDF_Absolut = 0
        VDF_Boolean = 1
        VDF_Byte = 2
        VDF_Integer = 3
        VDF_DINT = 4
        VDF_REAL = 5
        VDF_STRING = 6
        VDF_WORD = 7
        VDF_ARRAY_OF_INTEGER = 8
        VDF_ARRAY_OF_WORD = 9
        VDF_QUAD = 10
        VDF_DOUBLE = 11
        VDF_ARRAY_OF_BIT = 12
        VDF_ARRAY_OF_BYTE = 13
        VDF_ARRAY_OF_DINT = 14
        VDF_ARRAY_OF_REAL = 15
        VDF_ARRAY_OF_STRING = 16
        VDF_ARRAY_OF_QUAD = 17
        VDF_ARRAY_OF_DOUBLE = 18
    End Enum

    ''' <summary>
    ''' Callback entry built by Create_CB_Array; Bearbeiten reads its GR, PV, Offset, Anzahl and
    ''' Array when packing the callback block.
    ''' </summary>
    Public Structure VDF_VAR
        Dim Name As String
        Dim ID As Int32
        Dim PartName As String
        Dim GR As Int32
        Dim PV As Int32
        Dim VariablenTyp As Int32
        Dim StationsNR As Int32
        Dim Datenbereich As Int32
        Dim Offset As Int32
        Dim Anzahl As Int32
        Dim Modus As Int32
        Dim Intervall As Int32
        Dim Index As Int32
        Dim Value As String
        Dim Timestamp As DateTime
        Dim Array() As Int16
    End Structure
#End Region

    ''' <summary>
    ''' When 1024 messages are already waiting, the new one is dropped without notice.
    ''' </summary>
    Public Sub DebugMeldung(ByVal Instring As String)
        If Debugmeldungen.Count < 1024 Then
            Debugmeldungen.Enqueue(Instring)
        End If
    End Sub

    ''' <summary>
    ''' Shared memory names end in the channel number, for example "DRANETRA_JOB_R_4". The lengths are in
    ''' bytes: the status block of 2048 bytes holds 1024 Int16 words.
    ''' </summary>
    Public Sub StartSM()
        ' The job read and job write blocks hold 2048 words each, matching MyJob_Read and
        ' MyJob_Write in Bearbeiten; the callback block holds 4096 words.
        MemoryMap_DRANETRA_Job_Read.strName = "DRANETRA_JOB_R_" & IntKanalNR.ToString
        MemoryMap_DRANETRA_Job_Read.MemoryLength = 4096
        bMemoryMap_DRANETRA_Job_Read = OpenMemory(MemoryMap_DRANETRA_Job_Read)
        MemoryMap_DRANETRA_Job_Write.strName = "DRANETRA_JOB_W_" & IntKanalNR.ToString
        MemoryMap_DRANETRA_Job_Write.MemoryLength = 4096
        bMemoryMap_DRANETRA_Job_Write = OpenMemory(MemoryMap_DRANETRA_Job_Write)
        MemoryMap_DRANETRA_CB.strName = "DRANETRA_CB_" & IntKanalNR.ToString
        MemoryMap_DRANETRA_CB.MemoryLength = 8192
        bMemoryMap_DRANETRA_CB = OpenMemory(MemoryMap_DRANETRA_CB)
        MemoryMap_DRANETRA_Status.strName = "DRANETRA_STATUS_" & IntKanalNR.ToString
        MemoryMap_DRANETRA_Status.MemoryLength = 2048
        bMemoryMap_DRANETRA_Status = OpenMemory(MemoryMap_DRANETRA_Status)
        MemoryMap_DRANETRA_Init.strName = "DRANETRA_INIT_" & IntKanalNR.ToString
        MemoryMap_DRANETRA_Init.MemoryLength = 1024
        bMemoryMap_DRANETRA_Init = OpenMemory(MemoryMap_DRANETRA_Init)
        Dim iInit(MemoryMap_DRANETRA_Init.MemoryLength \ 2 - 1) As Short
    End Sub

    ''' <summary>
    ''' Zeroes the first 11 status words, which include CallBack, Ending and both life counters,
    ''' before closing the status block, then closes the other blocks. Each flag is cleared after
    ''' closing, so a second call does nothing.
    ''' </summary>
    Public Sub StopSM()
        If bMemoryMap_DRANETRA_Status = True Then
            Static MyInt16(10) As Int16
            MyInt16(0) = 0
            MyInt16(1) = 0
            MyInt16(2) = 0
            MyInt16(3) = 0
            MyInt16(4) = 0
            CopyToMemory(MemoryMap_DRANETRA_Status, MyInt16, 0, MyInt16.Length)
            CloseMemory(MemoryMap_DRANETRA_Status)
            bMemoryMap_DRANETRA_Status = False
        End If
        If bMemoryMap_DRANETRA_Job_Read = True Then
            CloseMemory(MemoryMap_DRANETRA_Job_Read)
            bMemoryMap_DRANETRA_Job_Read = False
        End If
        If bMemoryMap_DRANETRA_Job_Write = True Then
            CloseMemory(MemoryMap_DRANETRA_Job_Write)
            bMemoryMap_DRANETRA_Job_Write = False
        End If
        If bMemoryMap_DRANETRA_CB = True Then
            CloseMemory(MemoryMap_DRANETRA_CB)
            bMemoryMap_DRANETRA_CB = False
        End If
        If bMemoryMap_DRANETRA_Init = True Then
            CloseMemory(MemoryMap_DRANETRA_Init)
            bMemoryMap_DRANETRA_Init = False
        End If
    End Sub

    ''' <summary>
    ''' Strips the executable path from the command line and reads the rest as "&lt;project path&gt;
    ''' /NR=&lt;n&gt;". Example: " C:\Proj /NR=3" gives strProjektPfad "C:\Proj", strKanalNR "3" and
    ''' IntKanalNR 4.
    ''' </summary>
    Public Sub Main()
        Dim CMD As String = System.Environment.CommandLine
        Dim i As Int32 = 0

        ' Left keeps the executable name plus one more character, such as its closing quote, so
        ' both are removed; the .vshost.exe form is removed first.
        i = InStr(1, CMD.ToLower, ".vshost.exe")
        If i > 0 Then
            Dim MyString As String = Left(CMD, i + 11)
            CMD = Right(CMD, CMD.Length - MyString.Length)
        End If

        i = InStr(1, CMD.ToLower, ".exe")
        If i > 0 Then
            Dim MyString As String = Left(CMD, i + 4)
            CMD = Right(CMD, CMD.Length - MyString.Length)
        End If

        ' Without /NR= the path stays empty and the channel stays 0, so the files below are looked
        ' up relative to the current directory. CInt throws on a channel text that is not a
        ' number.
        If InStr(1, CMD, "/NR=") > 0 Then
            strProjektPfad = Left(CMD, InStr(1, CMD, "/NR=") - 1).Trim()
            strKanalNR = Right(CMD, CMD.Length - InStr(1, CMD, "/NR=") - 3)
            IntKanalNR = CInt(strKanalNR) + 1
        End If
        strProjektDotNetPfad = strProjektPfad
        Dim VDFDatei As String = IO.Path.Combine(strProjektDotNetPfad, "VDF" & ".bin")
        Dim VDFDateiGN As String = IO.Path.Combine(strProjektDotNetPfad, "VDF_Globalnamen.txt")
        LoadVDF(VDFDatei, VDFDateiGN)

        ' Bearbeiten runs on its own thread; Main returns once it has started.
        BearbeitungsThread = New Thread(AddressOf Bearbeiten)
        BearbeitungsThread.Start()
    End Sub

    ''' <summary>
    ''' Returns False when the file is missing or reading throws, and True otherwise. The text is
    ''' split at each "[" and the first line of each part, lowercased and stripped of "]", is taken
    ''' as the section name.
    ''' </summary>
    Public Function LoadINI(ByVal Filename As String) As Boolean
        Dim Text, Bereich As String
        Dim TextArray() As String
        Dim BereichsArray() As String
        Dim i As Integer

        Try
            Text = ""

            If System.IO.File.Exists(Filename) Then
                'Stream öffnen
                Using objReader As New System.IO.StreamReader(Filename)
                    Text = objReader.ReadToEnd
                End Using
                'Bereich spliten und nach Bereich sortieren
                If Text.Length > 0 Then
                    BereichsArray = (Text.Split(New String() {"["}, StringSplitOptions.RemoveEmptyEntries))
                    For i = 0 To BereichsArray.Length - 1
                        TextArray = BereichsArray(i).Split(New String() {vbCrLf}, StringSplitOptions.RemoveEmptyEntries)
                        If TextArray.Length > 0 Then
                            Bereich = TextArray(0).Replace("]", "").ToLower()
                            Select Case Bereich
                                Case ""

                            End Select
                        End If

                    Next
                End If
            Else
                Return False
            End If

            Return True
        Catch ex As Exception

        End Try
        Return False
    End Function

    ''' <summary>
    ''' Fills VDF from the binary table, then sets GlobalName from the text file. Returns True when
    ''' the binary file exists, even without a names file, and False when it is missing or an outer
    ''' exception occurs.
    ''' </summary>
    Public Function LoadVDF(ByVal FilenameB As String, ByVal Filename_GN As String) As Boolean

        'Lesen der übergebenen Datei. Anschließen Interface mit Text verbinden.
        Dim n As Integer
        Dim GR As Short
        Dim PV As Short
        Dim AnzahlGR As Short = 8

        Try
            If System.IO.File.Exists(FilenameB) Then
                WriteDebug("Read VDF: " & FilenameB)
                ' Each group takes a 3840-byte block, so a 30720-byte file gives 8 groups; the
                ' quotient is rounded to a Short.
                Dim gdt As New System.IO.FileStream(FilenameB, IO.FileMode.Open, IO.FileAccess.Read)
                Dim bytearraypgbase(2) As Byte
                Dim Lenght As Int32 = gdt.Length
                AnzahlGR = Lenght / 3840
                Dim Pv_Position As Integer
                Dim byteArray(Lenght) As Byte

                gdt.Read(byteArray, 0, Lenght)
                gdt.Close()

                For GR = 0 To AnzahlGR - 1
                    Pv_Position = GR * 6912 + 3840
                    Pv_Position = GR * 3840
                    ' Layout inside a group block, one byte per PV unless noted: type at 0,
                    ' Kopplung at 256, station at 512, offset as two bytes per PV at 1024, Anzahl
                    ' at 1536, Modus at 1792, Intervall at 2048, Vorgabe as two bytes at 2304 and
                    ' the 16-bit array count at 3328, which ends at byte 3839, the last of the
                    ' block.
                    For PV = 0 To 255
                        ' Each PV has its own Try, so a bad entry is logged as EX99.1 and the loop
                        ' goes on with the next PV.
                        Try
                            VDF(GR, PV) = New PV_Struct
                            With VDF(GR, PV)
                                .PV = PV : .GR = GR
                                .VariablenTyp = byteArray(PV + Pv_Position)
                                .Kopplung = byteArray(PV + 256 + Pv_Position)
                                .StationsNR = byteArray(PV + 512 + Pv_Position)
                                .Datenbereich = B2I(byteArray(PV + 768 + Pv_Position), byteArray((PV * 2 + 2816) + Pv_Position + 1))
                                .Offset = B2I(byteArray((PV * 2 + 1024) + Pv_Position), byteArray(PV * 2 + 1024 + Pv_Position + 1))
                                ' Integer arrays store their count minus one in two bytes, so a
                                ' stored 9 gives Anzahl 10 and a Wert of 10 elements; every other
                                ' type keeps one Wert element.
                                If .VariablenTyp = VDF_VarTypen.VDF_ARRAY_OF_INTEGER Then
                                    .Anzahl = B2I(byteArray((PV * 2 + 3328) + Pv_Position), byteArray(PV * 2 + 1 + 3328 + Pv_Position)) + 1
                                    ReDim .Wert(.Anzahl - 1)
                                Else
                                    .Anzahl = byteArray(PV + 1024 + 512 + Pv_Position)
                                    ReDim .Wert(0)
                                End If
                                .Vorgabe = B2I(byteArray((PV * 2 + 2304) + Pv_Position), byteArray((PV * 2 + 1 + 2304) + Pv_Position)) ' vorgabe 1

                                .Modus = byteArray(PV + 1792 + Pv_Position)
                                .Intervall = byteArray(PV + 2048 + Pv_Position)
                            End With

                        Catch ex As Exception
                            resString = "EX99.1: " & ex.ToString & vbCrLf & resString
                        End Try
                    Next
                Next

                ' Lines look like "GR:PV:-1:text"; only lines whose third field is -1 and whose GR
                ' is below 255 set a name, which is the text after the first "#" when there is
                ' one. Example: "3:17:-1:a#Fan1" gives VDF(3, 17).GlobalName = "Fan1".
                If System.IO.File.Exists(Filename_GN) Then
                    WriteDebug("Read Globalname: " & Filename_GN)
                    Dim objReader As System.IO.StreamReader
                    'find out if Unicode or Ansi and read according
                    If IsUniCode(Filename_GN) Then
                        objReader = New System.IO.StreamReader(Filename_GN, System.Text.Encoding.Unicode)
                    Else
                        objReader = New System.IO.StreamReader(Filename_GN, System.Text.Encoding.Default)
                    End If

                    Dim Buffer As String = " "
                    Do While Not objReader.EndOfStream
                        Buffer = objReader.ReadLine()
                        Try
                        ' Blank lines are skipped; a line without any ":" is reported in a message
                        ' box, and one with fewer than three colons is ignored. Any exception,
                        ' such as a GR or PV outside the array, is logged as EX98.1 and the next
                        ' line is read.
                        If Trim(Buffer) <> "" Then
                            n = InStr(1, Buffer, ":") 'Erster Pos/GR
                            If n > 0 Then
                                GR = Convert.ToInt16(Left(Buffer, n - 1))
                                Buffer = Right(Buffer, Buffer.Length - n)
                                n = InStr(1, Buffer, ":") 'Sec Pos/PV
                                If n > 0 Then
                                    PV = Convert.ToInt16(Left(Buffer, n - 1))
                                    Buffer = Right(Buffer, Buffer.Length - n)
                                    'Neu ab VA 1.06 Kanal-Zeile (GR: -1)
                                    n = InStr(1, Buffer, ":")
                                    If n > 0 Then
                                        Dim LGR As Int16 = Convert.ToInt16(Left(Buffer, n - 1))
                                        Buffer = Right(Buffer, Buffer.Length - n)
                                        If LGR = -1 AndAlso GR < 255 Then
                                            n = InStr(1, Buffer, "#")
                                            If n > 0 Then
                                                Buffer = Right(Buffer, Buffer.Length - n)
                                            End If
                                            ' The name is stored for every line that passes these
                                            ' checks, whatever the variable's Kopplung.
                                            VDF(GR, PV).GlobalName = Buffer
                                            ' Only variables coupled to this channel are examined;
                                            ' a debugwindow or debug_window name with a positive
                                            ' Vorgabe turns the debug window on at load.
                                            If Buffer.Length > 0 AndAlso VDF(GR, PV).Kopplung = IntKanalNR Then
                                                Select Case True
                                                    Case Buffer.ToLower = "debugwindow"
                                                        If VDF(GR, PV).Vorgabe > 0 Then ShowDebugWindow = True
                                                    Case Buffer.ToLower = "debug_window"
                                                        If VDF(GR, PV).Vorgabe > 0 Then ShowDebugWindow = True
                                                    Case VDF(GR, PV).Modus = VDF_Modus.BildbezogenZyklisch _
                                                    Or VDF(GR, PV).Modus = VDF_Modus.BildbezogenZyklisch_Index _
                                                    Or VDF(GR, PV).Modus = VDF_Modus.StartBildbezogenZyklisch _
                                                    Or VDF(GR, PV).Modus = VDF_Modus.Zyklisch _
                                                    Or VDF(GR, PV).Modus = VDF_Modus.Ereignis
                                                        Try
                                                            Select Case VDF(GR, PV).Datenbereich
                                                                Case 0

                                                                Case 1


                                                                Case 2

                                                                Case 3


                                                                Case 4

                                                                Case 5
                                                            End Select
                                                        Catch ex As Exception

                                                        End Try
                                                End Select
                                            End If

                                        End If
                                    End If
                                End If
                            Else
                                MsgBox("Unknown Format Text (" & Filename_GN & ")" & vbNewLine & Buffer)
                            End If
                        End If
                        Catch ex As Exception
                            resString = "EX98.1: " & ex.ToString & vbCrLf & resString
                        End Try
                    Loop
                    objReader.Close()
                End If
                Return True
            End If
        Catch ex As Exception
            resString = "EX98: " & ex.ToString & vbCrLf & resString
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Treats a file as UTF-16 when its second byte is 0, as for an ASCII character stored in
    ''' UTF-16 little-endian; files shorter than two bytes count as not Unicode.
    ''' </summary>
    Public Function IsUniCode(ByVal Filename As String) As Boolean
        'read first two bytes and check if unicode (0.B) else ansi
        If System.IO.File.Exists(Filename) Then
            Dim gdt As New System.IO.FileStream(Filename, IO.FileMode.Open, IO.FileAccess.Read)

            If gdt.Length >= 2 Then
                Dim bytearraypgbase(2) As Byte
                gdt.Read(bytearraypgbase, 0, 2)
                gdt.Close()
                If bytearraypgbase(1) = 0 Then Return True
            End If
            gdt.Close()

        End If
        Return False
    End Function

    ''' <summary>
    ''' Joins two bytes with Byte1 as the low byte on little-endian hardware: B2I(&amp;H34,
    ''' &amp;H12) gives &amp;H1234 = 4660, and a high byte of 128 or more gives a negative value, as
    ''' B2I(0, 255) = -256.
    ''' </summary>
    Public Function B2I(ByVal Byte1 As Byte, ByVal Byte2 As Byte) As Int16
        Return (BitConverter.ToInt16(New Byte() {Byte1, Byte2, 0}, 0))
    End Function

    ''' <summary>
    ''' XORs each UTF-16 code unit with a fixed key below 256, so only the low byte changes and
    ''' applying the function twice returns the input; DRANETRA_Auftrag uses it on the password
    ''' field of the topic text.
    ''' </summary>
    Public Function XOREncryptDecrypt(ByVal s As String) As String
        'strings will be simple XOr'd
        Dim key As Integer = &H81 'this value can be 1 - 255
        Dim builder As New System.Text.StringBuilder(s)
        Dim outStr As New System.Text.StringBuilder(s.Length)
        Dim c As Char
        For i As Integer = 0 To s.Length - 1
            c = builder(i)
            c = ChrW(AscW(c) Xor key)
            outStr.Append(c)
        Next
        Return outStr.ToString()
    End Function

    ''' <summary>
    ''' Each pass reads the status block, handles stop, debug text, start handshake, life counter,
    ''' watchdog, error code and callbacks, writes the status block back only if a word changed,
    ''' then checks the job block for a new job and sleeps 5 ms. StopSM runs once the loop ends.
    ''' </summary>
    Sub Bearbeiten()
        Dim iLeben As Integer = Now.Second
        Dim MyStatusInt16(1024 - 1) As Int16 'Status-Block
        Dim MyJob_Read(1024 * 2 - 1) As Int16     'Jobanforderungs-Block
        Dim MyJob_Write(1024 * 2 - 1) As Int16        'Jobausgabe-Block
        Dim bStatusInt16Changed As Boolean = False
        Dim Pointer As Integer = 0
        Dim MyString As String
        Dim NewMsgs As String
        Dim tempByte1, TempByte2 As Byte
        Dim tempint16 As Int16

        ' Set before StartSM so the first job always goes through the HTTP setup in
        ' DRANETRA_Auftrag.
        DriverInit = True
        StartSM()

        While BeendenFlag = False
            bStatusInt16Changed = False
            CopyFromMemory(MemoryMap_DRANETRA_Status, MyStatusInt16, 0, MyStatusInt16.Length)
            ' The loop still finishes this pass before StopSM runs.
            If MyStatusInt16(SM_DRANETRA_Status.Ending) <> 0 Then
                LZ_DRANETRA = -1
                BeendenFlag = True
            End If
            DebugMode = MyStatusInt16(SM_DRANETRA_Status.DebugMode)
            ' One message per pass: it is packed two characters per word, first character in the
            ' high byte, into words 768 to 1023, and StringInfo is set to 2. Characters past the
            ' 512th are cut off.
            If Debugmeldungen.Count > 0 Then
                Pointer = 512 + 256
                NewMsgs = Debugmeldungen.Dequeue.PadRight(256 * 2)
                For i As Integer = 0 To 256 - 1
                    tempByte1 = Asc(Mid(NewMsgs, i * 2 + 1, 1))
                    TempByte2 = Asc(Mid(NewMsgs, i * 2 + 2, 1))
                    tempint16 = Val("&H" & Right("00" & Hex(tempByte1), 2) & Right("00" & Hex(TempByte2), 2))
                    MyStatusInt16(Pointer + i) = tempint16
                Next
                MyStatusInt16(SM_DRANETRA_Status.StringInfo) = 2
                bStatusInt16Changed = True
            End If
            ' Start handshake: the host sets word 1 (Starting) to 1; the driver clears it, reads
            ' the host text, answers with its name in words 768 to 1023 and StringInfo 1, and
            ' reloads VKKInit. When a debug message was packed in the same pass, the name
            ' overwrites it and StringInfo ends as 1.
            If MyStatusInt16(1) = 1 Then
                MyStatusInt16(1) = 0
                Dim tempstr As String = ""
                Dim MyByteArray(2) As Byte
                Pointer = 256 * 2
                ' Host text is read low byte first on little-endian hardware, the reverse of the
                ' packing used for outgoing text; zero bytes become spaces, and Trim removes them
                ' at the ends.
                For i As Integer = 0 To 256 - 1
                    Dim tempBytes As Byte() = BitConverter.GetBytes(MyStatusInt16(Pointer + i))
                    Dim c1 As Char = Chr(tempBytes(0))
                    If tempBytes(0) = 0 Then c1 = " "
                    Dim c2 As Char = Chr(tempBytes(1))
                    If tempBytes(1) = 0 Then c2 = " "
                    If c1 <> Nothing Then tempstr = tempstr & CStr(c1)
                    If c2 <> Nothing Then tempstr = tempstr & CStr(c2)
                Next
                StringInfo = tempstr.Trim

                Pointer = 3 * 256
                MyString = strDriverName.PadRight(256 * 2)
                For i As Integer = 0 To 256 - 1
                    tempByte1 = Asc(Mid(MyString, i * 2 + 1, 1))
                    TempByte2 = Asc(Mid(MyString, i * 2 + 2, 1))
                    tempint16 = Val("&H" & Right("00" & Hex(tempByte1), 2) & Right("00" & Hex(TempByte2), 2))
                    MyStatusInt16(Pointer + i) = tempint16
                Next
                MyStatusInt16(SM_DRANETRA_Status.StringInfo) = 1
                bStatusInt16Changed = True
                CopyFromMemory(MemoryMap_DRANETRA_Init, VKKInit, 0, VKKInit.Length)
            End If
            ' Counts once per change of the wall-clock second and wraps from 32767 to 1; the same
            ' check after the callback step catches a second that changed in between, and iLeben
            ' keeps it to one count per change.
            If iLeben <> Now.Second Then
                iLeben = Now.Second
                LZ_DRANETRA += 1
                If LZ_DRANETRA > 32767 Then LZ_DRANETRA = 1
                MyStatusInt16(SM_DRANETRA_Status.Lebenscounter_DRANETRA) = LZ_DRANETRA
                bStatusInt16Changed = True
            End If
            ' Host watchdog. Every change of the host's life counter resets T2_CALROZO. If more than
            ' 30 second changes pass without one, the driver ends and StopSM runs.
            If LZ_CALROZO <> MyStatusInt16(SM_DRANETRA_Status.Lebenscounter_CALROZO) Then
                LZ_CALROZO = MyStatusInt16(SM_DRANETRA_Status.Lebenscounter_CALROZO)
                T1_CALROZO = Now.Second
                T2_CALROZO = 0
            ElseIf T1_CALROZO <> Now.Second Then
                T1_CALROZO = Now.Second
                T2_CALROZO += 1
                If T2_CALROZO > 30 Then
                    BeendenFlag = True
                End If

            End If
            ' Written only when nonzero, so the last code stays in the status word after
            ' glbFehlercode is reset here.
            If glbFehlercode <> 0 Then
                MyStatusInt16(SM_DRANETRA_Status.Fehlercode) = glbFehlercode
                glbFehlercode = 0
                bStatusInt16Changed = True
            End If
            SyncLock Aufträge_CallBack
                ' A new batch is written only after the host has reset the CallBack word to 0, so
                ' the previous batch is never overwritten before it is collected. Entries that do
                ' not fit into the 4096 words of the callback area wait for the next batch.
                If Aufträge_CallBack.Count > 0 AndAlso MyStatusInt16(SM_DRANETRA_Status.CallBack) = 0 Then
                    ' A fresh array for each batch, so words past the last entry are 0.
                    Dim Fifo_Answer_Int(MemoryMap_DRANETRA_CB.MemoryLength \ 2 - 1) As Int16
                    Dim Zeiger As Integer = 0    'Zeiger auf ersten freien Platz
                    Dim AnzahlEinträge As Integer = 0

                    ' Entry layout: GR, PV, Anzahl, then Offset for the array types whose offset the
                    ' host reads (8, 9, 12, 13), then Anzahl values. Word 0 holds the total length.
                    For Each t As VDF_VAR In Aufträge_CallBack
                        ' Example: a VDF_ARRAY_OF_INTEGER entry with Anzahl 2 takes 3 + 2 + 1 = 6
                        ' words (GR, PV, Anzahl, Offset, two values) at words 1 to 6, and word 0
                        ' becomes 7. The type comes from the VDF table, not from the entry.
                        Dim Länge As Integer = 3 + t.Anzahl
                        Select Case VDF(t.GR, t.PV).VariablenTyp
                            Case VDF_VarTypen.VDF_ARRAY_OF_INTEGER, VDF_VarTypen.VDF_ARRAY_OF_WORD, VDF_VarTypen.VDF_ARRAY_OF_BIT, VDF_VarTypen.VDF_ARRAY_OF_BYTE
                                Länge += 1
                        End Select
                        ' An entry fits when its last word, Zeiger + Länge, is at most the final
                        ' index 4095.
                        If Zeiger + Länge > Fifo_Answer_Int.Length - 1 Then Exit For
                        Zeiger += 1
                        Fifo_Answer_Int(Zeiger) = t.GR
                        Zeiger += 1
                        Fifo_Answer_Int(Zeiger) = t.PV
                        Zeiger += 1
                        Fifo_Answer_Int(Zeiger) = t.Anzahl
                        Select Case VDF(t.GR, t.PV).VariablenTyp
                            Case VDF_VarTypen.VDF_ARRAY_OF_INTEGER, VDF_VarTypen.VDF_ARRAY_OF_WORD, VDF_VarTypen.VDF_ARRAY_OF_BIT, VDF_VarTypen.VDF_ARRAY_OF_BYTE
                                Zeiger += 1
                                Fifo_Answer_Int(Zeiger) = t.Offset
                        End Select
                        For i As Integer = 0 To t.Anzahl - 1
                            Zeiger += 1
                            Dim W1 As Int16
                            If Not t.Array Is Nothing AndAlso i < t.Array.Length Then
                                W1 = t.Array(i)
                            End If
                            Fifo_Answer_Int(Zeiger) = W1
                        Next
                        AnzahlEinträge += 1
                    Next

                    Fifo_Answer_Int(0) = Zeiger + 1  'Länge erster Wert

                    MyStatusInt16(SM_DRANETRA_Status.CallBack) = AnzahlEinträge
                    ' Max(..., 1) removes the first entry even when it alone is too large for the
                    ' block, so an oversized entry is dropped instead of blocking the queue; the
                    ' CallBack word then stays 0.
                    Aufträge_CallBack.RemoveRange(0, Math.Max(AnzahlEinträge, 1))
                    bStatusInt16Changed = True
                    ' The callback block is written before the status block carrying the new
                    ' CallBack count is copied out below, so the count appears only after the data
                    ' is in place.
                    CopyToMemory(MemoryMap_DRANETRA_CB, Fifo_Answer_Int, 0, Fifo_Answer_Int.Length)

                End If
            End SyncLock
            If iLeben <> Now.Second Then
                iLeben = Now.Second
                LZ_DRANETRA += 1
                If LZ_DRANETRA > 32767 Then LZ_DRANETRA = 1
                MyStatusInt16(SM_DRANETRA_Status.Lebenscounter_DRANETRA) = LZ_DRANETRA
                bStatusInt16Changed = True
            End If
            If bStatusInt16Changed Then CopyToMemory(MemoryMap_DRANETRA_Status, MyStatusInt16, 0, MyStatusInt16.Length)
            CopyFromMemory(MemoryMap_DRANETRA_Job_Read, MyJob_Read, 0, MyJob_Read.Length)
            ' Job read layout used here: word 3 is the job counter, words 1024 to 1279 the server
            ' name, 1280 to 1535 the topic text and 1536 to 1791 the global name, each two
            ' characters per word read low byte first.
            If m_Masterauftragszähler <> MyJob_Read(3) Then
                m_Masterauftragszähler = MyJob_Read(3)
                Dim Topic, Servername As String
                Dim NewSend(299) As Int16
                Dim sMyString As String = ""
                Dim MyByteArray(2) As Byte
                Pointer = 2 * 512 + 0
                Dim c1, c2 As Char
                sMyString = ""
                For i As Integer = 0 To 256 - 1
                    Dim tempBytes As Byte() = BitConverter.GetBytes(MyJob_Read(Pointer + i))
                    c1 = Chr(tempBytes(0))
                    If tempBytes(0) = 0 Then c1 = " "
                    c2 = Chr(tempBytes(1))
                    If tempBytes(1) = 0 Then c2 = " "
                    If c1 <> Nothing Then sMyString = sMyString & CStr(c1)
                    If c2 <> Nothing Then sMyString = sMyString & CStr(c2)
                Next
                Servername = sMyString.Trim
                Pointer = 2 * 512 + 256 + 0
                sMyString = ""
                For i As Integer = 0 To 256 - 1
                    Dim tempBytes As Byte() = BitConverter.GetBytes(MyJob_Read(Pointer + i))
                    c1 = Chr(tempBytes(0))
                    If tempBytes(0) = 0 Then c1 = " "
                    c2 = Chr(tempBytes(1))
                    If tempBytes(1) = 0 Then c2 = " "
                    If c1 <> Nothing Then sMyString = sMyString & CStr(c1)
                    If c2 <> Nothing Then sMyString = sMyString & CStr(c2)
                Next
                sTopicName = sMyString.Trim

                Pointer = 2 * 512 + 512 + 0
                sMyString = ""

                For i As Integer = 0 To 256 - 1
                    Dim tempBytes As Byte() = BitConverter.GetBytes(MyJob_Read(Pointer + i))
                    Dim cc1 As Char = Chr(tempBytes(0))
                    If tempBytes(0) = 0 Then cc1 = " "
                    Dim cc2 As Char = Chr(tempBytes(1))
                    If tempBytes(1) = 0 Then cc2 = " "
                    If cc1 <> Nothing Then sMyString = sMyString & CStr(cc1)
                    If cc2 <> Nothing Then sMyString = sMyString & CStr(cc2)
                Next
                ' The global name is held in Topic and passed as the sGlobalName argument.
                Topic = sMyString.Trim

                ' Only the first 300 words go to DRANETRA_Auftrag. The same array, with reply words
                ' set, is written back to the job write area.
                Array.Copy(MyJob_Read, 0, NewSend, 0, 300)
                DRANETRA_Auftrag(m_Masterauftragszähler, NewSend, Servername, sTopicName, Topic)

            End If
            Threading.Thread.Sleep(5)
        End While
        StopSM()

    End Sub
    ''' <summary>
    ''' Reads the first 101 status words, sets CallBack to 0 and writes them back, which lets
    ''' Bearbeiten send the next callback batch.
    ''' </summary>
    Public Sub ClearCB()
        Dim mystatusint16(11 + 89) As Int16
        CopyFromMemory(MemoryMap_DRANETRA_Status, mystatusint16, 0, mystatusint16.Length)
        mystatusint16(SM_DRANETRA_Status.CallBack) = 0
        CopyToMemory(MemoryMap_DRANETRA_Status, mystatusint16, 0, mystatusint16.Length)
    End Sub
    ''' <summary>
    ''' Returns the entry count of the callback batch still waiting for the host, 0 when none is
    ''' pending.
    ''' </summary>
    Public Function ReadCB() As Int32
        Dim mystatusint16(10) As Int16
        CopyFromMemory(MemoryMap_DRANETRA_Status, mystatusint16, 0, mystatusint16.Length)
        Return mystatusint16(SM_DRANETRA_Status.CallBack)
    End Function
    ''' <summary>
    ''' Holds the job being handled by DRANETRA_Auftrag; every job overwrites it.
    ''' </summary>
    Private gAuftrag As Auftrag_Structure
    ''' <summary>
    ''' Decodes one job and answers it in place: word 7 gets the job number as acknowledgement or 0
    ''' on error, word 8 the error code (0, 10000 for a failed HTTP setup, 10001 for an exception or
    ''' unknown job type), and the 300 words go to the start of the job write block. Fields come
    ''' from words 1, 13 to 15 and 22 to 28; word 30 carries the value.
    ''' </summary>
    Public Sub DRANETRA_Auftrag(ByVal AuftragNR As Int16, ByRef iVKKDat() As Int16, ByVal sServerName As String, ByVal sTopicName As String, ByVal sGlobalName As String)
        Try
            'Wenn SENDEN-Auftrag von CALROZO, muß in die Msg-Q von VKK geschrieben werden.
            Dim iVKKInit As Int16 = VKKInit(14)

            gAuftrag.AuftragNR = AuftragNR
            gAuftrag.Station = iVKKDat(22)
            gAuftrag.GR = iVKKDat(13)
            gAuftrag.PV = iVKKDat(14)
            gAuftrag.VarTyp = iVKKDat(15)
            gAuftrag.Datenbereich = iVKKDat(23)
            gAuftrag.Offset = iVKKDat(24)
            gAuftrag.Anzahl = iVKKDat(25)
            gAuftrag.ServerName = Trim(sServerName)
            gAuftrag.TopicName = sTopicName
            gAuftrag.GlobalName = sGlobalName
            gAuftrag.AuffrischModus = iVKKDat(26)
            gAuftrag.Intervall = iVKKDat(27)
            gAuftrag.ArrayIndex = iVKKDat(28)
            gAuftrag.Auftragstyp = iVKKDat(1)

            DRANETRA_DEBUG = gAuftrag.GR & "/" & gAuftrag.PV & ":" & gAuftrag.GlobalName & " " & gAuftrag.Auftragstyp & " " & gAuftrag.Datenbereich & " " & iVKKDat(30) & vbCrLf & vbCrLf & DRANETRA_DEBUG

            Dim DebugNR As Integer = 0

            ' The first job configures the connection from its server and topic text; later jobs
            ' only restart the HTTP thread when it has stopped.
            If DriverInit = True Then
                Debug_infos &= vbCrLf & "Server: " & sServerName & vbCrLf &
                                "Topic: " & sTopicName

                Try
                    Try
                        'Start REST Thread
                        DebugNR = 1
                        If sServerName.Contains("https://") Then
                            sServerName = sServerName.Replace("https://", "")
                            use_HTTPS = True
                        End If
                        If sServerName.Contains("HTTPS://") Then
                            sServerName = sServerName.Replace("HTTPS://", "")
                            use_HTTPS = True
                        End If
                        If sServerName.Contains("HTTPS:") Then
                            sServerName = sServerName.Replace("HTTPS:", "")
                            use_HTTPS = True
                        End If
                        If sServerName.Contains("https:") Then
                            sServerName = sServerName.Replace("https:", "")
                            use_HTTPS = True
                        End If
                        IP = sServerName.Trim()
                        ' A port that is not a number makes the assignment to the Int32 PortREST
                        ' throw; the Catch below logs it and setup goes on with the values set so
                        ' far.
                        If IP.Contains(":") Then
                            Dim s2 As String() = IP.Split(":"c)
                            IP = s2(0)
                            PortREST = s2(1)
                        End If
                        DebugNR = 2
                        Debug_infos &= vbCrLf & IP & ":" & PortREST
                        ' The topic text is split at Chr(255): field 1 is the user and field 2 the
                        ' password, which is run through XOREncryptDecrypt; field 0 is not used
                        ' here.
                        If InStr(1, sTopicName, Chr(255)) > 0 Then
                            Dim s As String() = Split(sTopicName, Chr(255))
                            If s.Length > 1 Then
                                User = s(1)
                            End If
                            If s.Length > 2 Then
                                PW = XOREncryptDecrypt(s(2))
                                DebugNR = 5
                            End If
                        End If
                        Debug_infos &= vbCrLf & User & ":" & "***"
                    Catch ex As Exception
                        Debug_infos &= vbCrLf & "EX Parameter: " & ex.ToString
                    End Try

                    DebugNR = 6
                    ' HTTPClientHandler is an Async Sub, so after an Await that does not complete
                    ' at once it runs on thread-pool threads; HTTPThreadActive, which it clears
                    ' itself, shows whether it still runs. The wait polls that flag for up to 1.5
                    ' s before calling Abort.
                    If HTTPThreadActive = True Then ' erst mal beenden
                        beendenFlagHTTP = True
                        Dim start = DateTime.Now
                        While (HTTPThreadActive = True)
                            If (DateTime.Now - start).TotalMilliseconds > 1500 Then
                                HTTPThread.Abort()
                                Exit While
                            End If
                        End While
                    End If
                    DebugNR = 8
                    'start Thread
                    HTTPThread = New Thread(AddressOf HTTPClientHandler)
                    beendenFlagHTTP = False
                    ' Set before Start so that a job arriving before the new thread runs does not
                    ' see False and start a second handler.
                    HTTPThreadActive = True
                    HTTPThread.Start()
                    DebugNR = 9

                    ' Cleared only after the thread starts; if setup throws, DriverInit stays True
                    ' and the next job repeats the setup.
                    DriverInit = False
                Catch ex As Exception
                    resString = "EX1.1." & DebugNR & ": " & ex.ToString & vbCrLf & resString
                    iVKKDat(7) = 0
                    iVKKDat(8) = 10000
                    CopyToMemory(MemoryMap_DRANETRA_Job_Write, iVKKDat, 0, iVKKDat.Length)
                    Exit Sub
                End Try
            ElseIf HTTPThreadActive = False Then
                writeDebug(vbCrLf & "Restart HTTP Thread" & vbCrLf)
                HTTPThread = New Thread(AddressOf HTTPClientHandler)
                beendenFlagHTTP = False
                HTTPThreadActive = True
                HTTPThread.Start()
            End If

            ' Type 2 reads: four names are answered directly in word 30 (status_rest 1 while the
            ' HTTP loop runs, job_q the queue length, the debug window names the flag); any other
            ' name is queued when station and data area are not negative, and its value arrives
            ' later through the callback block. Word 25 is set to 0 for every other name.
            Select Case gAuftrag.Auftragstyp
                Case 2 'Read
                    Select Case gAuftrag.GlobalName.ToLower
                        Case "status_rest".ToLower
                            If HTTP_Activ Then
                                iVKKDat(30) = 1
                            Else
                                iVKKDat(30) = 0
                            End If
                        Case "job_q".ToLower
                            iVKKDat(30) = HTTPQ_Count
                        Case "debugwindow".ToLower
                            If ShowDebugWindow Then
                                iVKKDat(30) = 1
                            Else
                                iVKKDat(30) = 0
                            End If
                        Case "debug_window".ToLower
                            If ShowDebugWindow Then
                                iVKKDat(30) = 1
                            Else
                                iVKKDat(30) = 0
                            End If
                        Case Else
                            ' Station becomes the interface ID and Datenbereich the data point ID
                            ' in the REST path; read jobs leave Arg1 unset, which is how
                            ' HTTPClientHandler tells them from writes.
                            If gAuftrag.Station >= 0 And gAuftrag.Datenbereich >= 0 Then
                                Dim n As New Auftrag
                                n.AuftragsID = AuftragNR
                                n.Anzahl = gAuftrag.Anzahl
                                n.GR = gAuftrag.GR
                                n.PV = gAuftrag.PV
                                n.InterfaceID = gAuftrag.Station
                                n.ID = gAuftrag.Datenbereich
                                writeDebug("add Job read: (" & n.GR & "/" & n.PV & ") " & n.InterfaceID & "%3A" & n.ID)
                                SyncLock AuftragsQLock
                                    AuftragsQ.Enqueue(n)
                                    HTTPQ_Count = AuftragsQ.Count
                                End SyncLock
                            End If
                            iVKKDat(25) = 0 ' Größe in Anzahl schreiben
                    End Select

                    iVKKDat(7) = AuftragNR 'Quittung senden
                    iVKKDat(8) = 0 ' kein Fehler
                    CopyToMemory(MemoryMap_DRANETRA_Job_Write, iVKKDat, 0, iVKKDat.Length)
                    Exit Sub
                ' Type 3 writes: the debug window names set ShowDebugWindow from word 30,
                ' status_rest and job_q are acknowledged without effect, and other names are
                ' queued with the word 30 value in Arg1.
                Case 3 'Write
                    Select Case gAuftrag.GlobalName.ToLower
                        Case "status_rest".ToLower
                        Case "job_q".ToLower
                        Case "debugwindow".ToLower
                            If iVKKDat(30) > 0 Then
                                ShowDebugWindow = True
                            Else
                                ShowDebugWindow = False
                            End If
                        Case "debug_window".ToLower
                            If iVKKDat(30) > 0 Then
                                ShowDebugWindow = True
                            Else
                                ShowDebugWindow = False
                            End If
                        Case Else
                            If gAuftrag.Station >= 0 And gAuftrag.Datenbereich >= 0 Then
                                Dim n As New Auftrag
                                n.AuftragsID = AuftragNR
                                n.Arg1 = iVKKDat(30)
                                n.GR = gAuftrag.GR
                                n.PV = gAuftrag.PV
                                n.InterfaceID = gAuftrag.Station
                                n.ID = gAuftrag.Datenbereich
                                writeDebug("add Job write: (" & n.GR & "/" & n.PV & ") " & n.InterfaceID & "%3A" & n.ID)
                                SyncLock AuftragsQLock
                                    AuftragsQ.Enqueue(n)
                                    HTTPQ_Count = AuftragsQ.Count
                                End SyncLock
                            End If
                            iVKKDat(25) = 0 ' Größe in Anzahl schreiben
                    End Select

                    iVKKDat(7) = AuftragNR 'Quittung senden
                    iVKKDat(8) = 0 ' kein Fehler
                    CopyToMemory(MemoryMap_DRANETRA_Job_Write, iVKKDat, 0, iVKKDat.Length)
                    Exit Sub

            End Select

        Catch ex As Exception
            resString = "EX1: " & ex.ToString & vbCrLf & resString
            iVKKDat(7) = 0
            iVKKDat(8) = 10000 + 1
            CopyToMemory(MemoryMap_DRANETRA_Job_Write, iVKKDat, 0, iVKKDat.Length)
            Exit Sub
        End Try
        ' Reached only for job types other than 2 and 3, since both cases and both Catch blocks
        ' leave the method; the job is answered with error 10001.
        resString = "kein copy to memory: " & gAuftrag.AuftragNR & " " & gAuftrag.Auftragstyp & " " & gAuftrag.GlobalName
        iVKKDat(7) = 0
        iVKKDat(8) = 10000 + 1
        CopyToMemory(MemoryMap_DRANETRA_Job_Write, iVKKDat, 0, iVKKDat.Length)
    End Sub
    ''' <summary>
    ''' Decodes UTF-8 from start, either length bytes or, when length is 0 or less, up to the end of
    ''' the buffer.
    ''' </summary>
    Private Function getTextFromBuffer(ByVal buffer() As Byte, ByVal start As Integer, Optional ByVal length As Integer = -1) As String
        If length > 0 Then
            Return System.Text.Encoding.UTF8.GetString(buffer, start, length)
        Else
            Return System.Text.Encoding.UTF8.GetString(buffer, start, buffer.Length - start)
        End If
    End Function
    ''' <summary>
    ''' Returns bits start to start + length - 1 of value, moved down to bit 0. Example: value
    ''' &amp;HB4 (10110100), start 2, length 3 takes bits 2, 3 and 4 (1, 0, 1) and returns 5.
    ''' </summary>
    Private Function BitRangeToInt(ByVal value As Byte, ByVal start As Byte, ByVal length As Byte) As Byte
        Dim out As Byte = 0

        For i As Integer = start To (start + length - 1)
            If (value And (2 ^ i)) Then
                out += CByte(2 ^ (i - start))
            End If
        Next
        Return out
    End Function
    ''' <summary>
    ''' Accepts a server certificate only when the TLS check reported no policy errors.
    ''' </summary>
    Private Function CertValidationHTTPThread(ByVal requestMessage As System.Net.Http.HttpRequestMessage, ByVal certificate As System.Security.Cryptography.X509Certificates.X509Certificate2, ByVal chain As System.Security.Cryptography.X509Certificates.X509Chain, ByVal sslErrors As System.Net.Security.SslPolicyErrors) As Boolean
        Dim mess As String = "TLS certificate:" & vbCrLf & certificate.Issuer & vbCrLf & certificate.Subject & vbCrLf & certificate.Thumbprint & vbCrLf & "Cert Errors: " & sslErrors.ToString
        Return sslErrors = System.Net.Security.SslPolicyErrors.None
    End Function
    ''' <summary>
    ''' Appends to Debug_infos; unlike DebugMeldung it does not feed the queue Bearbeiten copies
    ''' into the status block. VB names are not case-sensitive, so the WriteDebug calls in LoadVDF
    ''' reach this method.
    ''' </summary>
    Private Sub writeDebug(ByVal text As String)
        Debug_infos &= vbCrLf & text

    End Sub
    ''' <summary>
    ''' Appends to resString, prefixed with the code when errorCode is not 0.
    ''' </summary>
    Private Sub writeStatusMessage(ByVal text As String, errorCode As Integer)

        If errorCode = 0 Then
            resString &= vbCrLf & text
        Else
            resString &= vbCrLf & errorCode & " - " & text
        End If

    End Sub
    ''' <summary>
    ''' Queues one callback entry under the lock Bearbeiten takes when packing the callback block;
    ''' the values reach the host on a later pass, once the host has cleared the CallBack word.
    ''' </summary>
    Public Sub Create_CB_Array(ByVal gr As Integer, ByVal pv As Integer, ByVal offset As Integer, ByVal Anzahl As Integer, ByVal Myint16() As Int16)
        Dim AuftragsStruct As VDF_VAR

        AuftragsStruct = New VDF_VAR
        AuftragsStruct.GR = gr
        AuftragsStruct.PV = pv
        AuftragsStruct.Offset = offset
        AuftragsStruct.Anzahl = Anzahl
        AuftragsStruct.Array = Myint16
        SyncLock Aufträge_CallBack
            Aufträge_CallBack.Add(AuftragsStruct)
        End SyncLock
        ' Myint16 needs at least one element, since its first value goes into the trace.
        DRANETRA_DEBUG = "EVENT (" & gr & "/" & pv & "/" & offset & "/" & Anzahl & ") --> " & Myint16(0) & vbCrLf & DRANETRA_DEBUG
    End Sub

    ''' <summary>
    ''' Turns Anzahl words from startindex into bytes, high byte first, with zero bytes replaced by
    ''' spaces (32); returns Nothing and logs EX2 when it throws, for example when the range runs
    ''' past the array.
    ''' </summary>
    Private Function Int16ArrayToByteArray(ByVal int16Array() As Int16, Optional ByVal startindex As Int32 = 0, Optional ByVal Anzahl As Integer = 300) As Byte()
        Try
            Dim iBuffer((Anzahl + startindex) * 2) As Byte
            For i As Int32 = startindex To (Anzahl + startindex - 1)
                Dim tempBytes As Byte() = BitConverter.GetBytes(int16Array(i))
                'check if 0 => replace by space
                If tempBytes(0) = 0 Then tempBytes(0) = 32
                If tempBytes(1) = 0 Then tempBytes(1) = 32
                iBuffer((i - startindex) * 2) = tempBytes(1)
                iBuffer((i - startindex) * 2 + 1) = tempBytes(0)
            Next
            Return iBuffer
        Catch ex As Exception
            resString = "EX2: " & ex.ToString & vbCrLf & resString
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Joins byte pairs with B2I, low byte first; for an odd byte count no pair is converted and
    ''' the zero-filled array is returned.
    ''' </summary>
    Private Function ByteArrayToInt16Array(ByVal Bytes() As Byte)
        Dim Int16Array(Bytes.Length / 2) As Int16
        If Bytes.Length Mod 2 = 0 Then
            For i As Int32 = 0 To ((Bytes.Length / 2) - 1)
                Dim tempInt As Int16 = B2I(Bytes(i * 2), Bytes(i * 2 + 1))
                Int16Array(i) = tempInt
            Next
        End If
        Return Int16Array
    End Function
    ''' <summary>
    ''' Writes value into the array from index to its end, padded with spaces or cut by LSet to two
    ''' characters per word, first character in the high byte. Example: a 6-word array with index 4
    ''' takes 4 characters, so "AB12" gives words &amp;H4142 and &amp;H3132. The array is changed in
    ''' place and also returned.
    ''' </summary>
    Private Function FillTextToInt16Array(ByVal array() As Int16, ByVal index As Int32, ByVal value As String) As Int16()
        Try
            Dim temp() As Byte = System.Text.Encoding.Default.GetBytes(LSet(value, (array.Length - index) * 2))
            For i As Int32 = 0 To array.Length - index - 1
                array(index + i) = BitConverter.ToInt16(New Byte() {temp(i * 2 + 1), temp(i * 2)}, 0)
            Next
        Catch ex As Exception
            resString = "EX12: " & ex.ToString & vbCrLf & resString
        End Try
        Return array
    End Function


#Region "REST"

    ''' <summary>
    ''' Connection settings set by DRANETRA_Auftrag during setup; PortREST stays 1024 unless the
    ''' server text carries a port.
    ''' </summary>
    Private IP As String = ""
    Private PortREST As Int32 = 1024
    Private User As String = ""
    Private PW As String = ""
    ''' <summary>
    ''' HTTPThreadActive is True while HTTPClientHandler runs, beendenFlagHTTP asks it to stop, and
    ''' HTTP_Activ is True once its job loop has started and is reported by the status_rest read.
    ''' </summary>
    Private HTTPThreadActive As Boolean = False
    Private beendenFlagHTTP As Boolean = False
    Private HTTP_Activ As Boolean = False
    ''' <summary>
    ''' Queue length as last seen under AuftragsQLock, returned by the job_q read.
    ''' </summary>
    Public HTTPQ_Count As Integer = 0
    Private use_HTTPS As Boolean = False

    ''' <summary>
    ''' Jobs from DRANETRA_Auftrag for HTTPClientHandler; each Enqueue and Dequeue takes
    ''' AuftragsQLock.
    ''' </summary>
    Private AuftragsQ As Queue(Of Auftrag) = New Queue(Of Auftrag)
    Private AuftragsQLock As New Object
    Private waitTime As Integer = 500

    ''' <summary>
    ''' Builds one HttpClient with a 1 s timeout, a JSON Accept header and Basic authentication from
    ''' User and PW, checks the server with GetAvailableDataPoints and, only when that lists at
    ''' least one point, works through AuftragsQ until beendenFlagHTTP or BeendenFlag is set. Reads
    ''' call GetFanInfo and pass the result to Create_CB_Array; writes call UpdateFanSetValue. On
    ''' exit it clears both activity flags so DRANETRA_Auftrag can start it again.
    ''' </summary>
    Private Async Sub HTTPClientHandler()
        HTTPThreadActive = True

        Try
            writeDebug("HTTP thread started")
            Using clientSocketHandler As New Net.Http.HttpClientHandler()
                clientSocketHandler.ServerCertificateCustomValidationCallback = AddressOf CertValidationHTTPThread
                Using GET_AvailableDataPoints As New System.Net.Http.HttpClient(clientSocketHandler)
                    GET_AvailableDataPoints.Timeout = New TimeSpan(0, 0, 1) 'one second
                    If use_HTTPS Then
                        GET_AvailableDataPoints.BaseAddress = New Uri("https://" & IP & ":" & PortREST & "/")
                        writeDebug("https://" & IP & ":" & PortREST & "/")
                    Else
                        GET_AvailableDataPoints.BaseAddress = New Uri("http://" & IP & ":" & PortREST & "/")
                        writeDebug("http://" & IP & ":" & PortREST & "/")
                    End If
                    GET_AvailableDataPoints.DefaultRequestHeaders.Accept.Clear()
                    GET_AvailableDataPoints.DefaultRequestHeaders.Accept.Add(New System.Net.Http.Headers.MediaTypeWithQualityHeaderValue("application/json"))
                    ' User and PW are joined as "User:PW", ASCII-encoded and Base64-encoded, as
                    ' Basic authentication requires.
                    GET_AvailableDataPoints.DefaultRequestHeaders.Authorization = New System.Net.Http.Headers.AuthenticationHeaderValue("Basic", Convert.ToBase64String(System.Text.Encoding.ASCII.GetBytes(User & ":" & PW)))
                    Dim Response As System.Net.Http.HttpResponseMessage = Await GET_AvailableDataPoints.GetAsync("datasnap/Teccontrol/GetAvailableDataPoints")
                    writeDebug("--> requ: " & GET_AvailableDataPoints.BaseAddress.ToString & "datasnap/Teccontrol/GetAvailableDataPoints")
                    If Response.IsSuccessStatusCode Then
                        Try
                            Dim resp As String = Await Response.Content.ReadAsStringAsync()
                            writeDebug("<-- resp: " & resp)
                            Dim DataPoints As GetAvailableDataPoints = JsonConvert.DeserializeObject(Of GetAvailableDataPoints)(resp)
                            If DataPoints.Result.Count > 0 Then
                                While (beendenFlagHTTP = False And BeendenFlag = False)
                                    HTTP_Activ = True
                                    Dim LastStep As Integer = 0
                                    Try
                                        ' Count is read outside the lock and checked again inside
                                        ' it, so Job is replaced only when an entry is really
                                        ' there.
                                        If AuftragsQ.Count > 0 Then
                                            Dim Job As New Auftrag
                                            SyncLock AuftragsQLock
                                                If AuftragsQ.Count > 0 Then
                                                    Job = AuftragsQ.Dequeue
                                                    HTTPQ_Count = AuftragsQ.Count
                                                End If
                                                ' After a dequeue, a backlog of more than 1000 jobs
                                                ' is dropped at once and HTTPQ_Count reset.
                                                If AuftragsQ.Count > 1000 Then
                                                    AuftragsQ.Clear()
                                                    HTTPQ_Count = 0
                                                End If
                                            End SyncLock
                                            LastStep = 1
                                            writeDebug("new Job " & Job.AuftragsID & " - " & Job.Anzahl & ": (" & Job.GR & "/" & Job.PV & ") " & Job.InterfaceID & "%3A" & Job.ID)
                                            If Job.InterfaceID >= 0 Then
                                                LastStep = 2
                                                If Job.ID >= 0 Then
                                                    LastStep = 3
                                                    If Job.Arg1 Is Nothing Then
                                                        LastStep = 4
                                                        ' %3A is the URL-encoded colon, so interface 2 and
                                                        ' data point 7 give a path ending in "2%3A7".
                                                        Dim Response1 As System.Net.Http.HttpResponseMessage = Await GET_AvailableDataPoints.GetAsync("datasnap/Teccontrol/GetFanInfo/" & Job.InterfaceID & "%3A" & Job.ID)
                                                        LastStep = 5
                                                        writeDebug("--> requ: " & GET_AvailableDataPoints.BaseAddress.ToString & "datasnap/Teccontrol/GetFanInfo/" & Job.InterfaceID & "%3A" & Job.ID)
                                                        If Response1.IsSuccessStatusCode Then
                                                            LastStep = 6
                                                            resp = Await Response1.Content.ReadAsStringAsync()
                                                            writeDebug("<-- resp: " & resp)
                                                            LastStep = 7
                                                            Dim FanInfos As GetFanInfo = JsonConvert.DeserializeObject(Of GetFanInfo)(resp)
                                                            LastStep = 8
                                                            ' Only an answer with exactly one result is used;
                                                            ' Job.Anzahl picks how many words go back: 1 current
                                                            ' speed, 2 adds max speed, 3 adds set value, 4 adds
                                                            ' a failure word (1 for "true", 2 for "na", else 0).
                                                            If FanInfos.Result.Count = 1 Then
                                                                LastStep = 8
                                                                Select Case Job.Anzahl
                                                                    Case 1 'Current speed
                                                                        Create_CB_Array(Job.GR, Job.PV, 0, 1, New Int16() {FanInfos.Result(0).CurrentSpeed})
                                                                    Case 2 'Current speed, Max speed
                                                                        Create_CB_Array(Job.GR, Job.PV, 0, 2, New Int16() {FanInfos.Result(0).CurrentSpeed, FanInfos.Result(0).MaxSpeed})
                                                                    Case 3 'Current speed, Max speed, Set speed
                                                                        Create_CB_Array(Job.GR, Job.PV, 0, 3, New Int16() {FanInfos.Result(0).CurrentSpeed, FanInfos.Result(0).MaxSpeed, FanInfos.Result(0).SetValue})
                                                                    Case 4 'Current speed, Max speed, Set speed, Failure
                                                                        Dim fail1 As Integer = 0
                                                                        If FanInfos.Result(0).HasFailure.ToLower = "true" Then fail1 = 1
                                                                        If FanInfos.Result(0).HasFailure.ToLower = "na" Then fail1 = 2
                                                                        Create_CB_Array(Job.GR, Job.PV, 0, 4, New Int16() {FanInfos.Result(0).CurrentSpeed, FanInfos.Result(0).MaxSpeed, FanInfos.Result(0).SetValue, fail1})
                                                                    Case Else
                                                                        ' Above 4 words, the words after the failure word
                                                                        ' hold the logical address as text, two characters
                                                                        ' per word, so Anzahl 8 leaves 4 words for 8
                                                                        ' characters. Anzahl 0 or less sends no callback.
                                                                        If Job.Anzahl > 4 Then
                                                                            Dim fail1 As Integer = 0
                                                                            If FanInfos.Result(0).HasFailure.ToLower = "true" Then fail1 = 1
                                                                            If FanInfos.Result(0).HasFailure.ToLower = "na" Then fail1 = 2
                                                                            Dim LogiAdr As String = FanInfos.Result(0).LogicalAddress
                                                                            Dim sendint16(Job.Anzahl - 1) As Int16
                                                                            sendint16(0) = FanInfos.Result(0).CurrentSpeed
                                                                            sendint16(1) = FanInfos.Result(0).MaxSpeed
                                                                            sendint16(2) = FanInfos.Result(0).SetValue
                                                                            sendint16(3) = fail1
                                                                            sendint16 = FillTextToInt16Array(sendint16, 4, LogiAdr)
                                                                            Create_CB_Array(Job.GR, Job.PV, 0, Job.Anzahl, sendint16)
                                                                        End If
                                                                End Select

                                                            End If
                                                        Else
                                                            ' A failed read answers jobs with more than 3 words
                                                            ' with -1 as speed and 8 in the failure word, where
                                                            ' a failed write uses 4.
                                                            If Job.Anzahl > 3 Then Create_CB_Array(Job.GR, Job.PV, 0, 4, New Int16() {-1, 0, 0, 8})
                                                            writeDebug("<-- resp: ERROR " & Response1.StatusCode)
                                                        End If
                                                    Else
                                                        LastStep = 9
                                                        ' Write jobs pass Arg1 as the last path segment; a
                                                        ' successful write sends no callback.
                                                        Dim Response1 As System.Net.Http.HttpResponseMessage = Await GET_AvailableDataPoints.GetAsync("datasnap/Teccontrol/UpdateFanSetValue/" & Job.InterfaceID & "%3A" & Job.ID & "/" & Job.Arg1)
                                                        LastStep = 10
                                                        writeDebug("--> requ: " & GET_AvailableDataPoints.BaseAddress.ToString & "datasnap/Teccontrol/UpdateFanSetValue/" & Job.InterfaceID & "%3A" & Job.ID & "/" & Job.Arg1)
                                                        LastStep = 11
                                                        If Response1.IsSuccessStatusCode Then
                                                            writeDebug("<-- resp: success")
                                                        Else
                                                            If Job.Anzahl > 3 Then Create_CB_Array(Job.GR, Job.PV, 0, 4, New Int16() {-1, 0, 0, 4})
                                                            writeDebug("<-- resp: ERROR " & Response1.StatusCode)
                                                        End If
                                                    End If
                                                End If
                                            End If
                                        End If
                                        ' The 50 ms pause runs on every pass, with or without a
                                        ' job, so at most about 20 jobs are sent per second.
                                        Threading.Thread.Sleep(50)
                                    Catch ex As Net.Http.HttpRequestException
                                        ' Connection errors and timeouts of the 1 s client limit
                                        ' end the loop and the handler; any other error is logged
                                        ' with LastStep and the loop goes on with the next job.
                                        writeDebug("error HTTPClientHandler: connection error")
                                        Exit While
                                    Catch ex As TaskCanceledException
                                        writeDebug("error HTTPClientHandler: request timeout")
                                        Exit While
                                    Catch ex As Exception
                                        writeDebug("error HTTPClientHandler 3." & LastStep & ": " & ex.ToString)
                                    End Try
                                    ' Counts passes of the job loop, wrapping from 100000 to 1.
                                    LZ_HTTP += 1
                                    If LZ_HTTP > 100000 Then LZ_HTTP = 1
                                End While
                            Else
                                writeDebug("Error getting available data points: no data points available")
                            End If
                        Catch ex As Exception
                            writeDebug("Error getting available data points: " & ex.ToString)
                        End Try
                    Else
                        writeDebug("Error getting available data points: " & Response.StatusCode & " - " & Response.ReasonPhrase)
                    End If
                End Using
            End Using
        Catch ex As Exception
            writeDebug("HTTP Thread ex: " & ex.ToString)
        End Try
        HTTP_Activ = False
        HTTPThreadActive = False
    End Sub

#End Region

End Module
