Imports System.IO

Partial Public Module ModGlobal

    ''' <summary>
    ''' Start des Laufzeitsystems in der Reihenfolge, die die Routinen voraussetzen: Pfade und
    ''' VisAMVOK.ini, Projektwahl, Projekt, Texte, VDF, Kanäle, Skripte, Server, Hintergrund-Threads,
    ''' dann das Hauptfenster mit dem Haupttakt. Ist BeendenFlag gesetzt und das Fenster zu, folgt
    ''' MainEnde.
    ''' </summary>
    Public Sub Main2()
        AddHandler AppDomain.CurrentDomain.UnhandledException, AddressOf MyUnhandledExceptionEventHandler
        m_appPath = AppDomain.CurrentDomain.BaseDirectory
        If Not m_appPath.EndsWith(Path.DirectorySeparatorChar) Then m_appPath &= Path.DirectorySeparatorChar
        visampfad = m_appPath
        glb_ProjekteOrdner = m_appPath
        LeseVisAMVOKIni_Global()
        ' Texte des Laufzeitsystems (locale*.ini im Programmordner); LoadLocale füllt sLocale nur
        ' auf, angelegt wird es hier.
        ReDim sLocale(MaxSLocale)
        LoadLocale(0)

        ' Projekt: die Befehlszeile des Editors (\path=), sonst CALROZO_Command.txt, sonst
        ' StartProjekt der VisAMVOK.ini, sonst die Auswahl der Projekte im Programmordner. Ohne
        ' \Offline läuft das Laufzeitsystem online (MN2).
        Dim prj As String = ProjektAusBefehlszeile()
        If prj = "" Then prj = GetCommandline().Trim
        If prj = "" Then prj = CommandLine.Trim
        If prj <> "" Then
            If Not prj.EndsWith(".prj", StringComparison.OrdinalIgnoreCase) Then prj &= ".prj"
            m_ProjectFile = Path.Combine(m_appPath, prj)
            m_Project = Path.GetFileNameWithoutExtension(m_ProjectFile)
            m_ProjectFolder = Path.Combine(Path.GetDirectoryName(m_ProjectFile), m_Project) & Path.DirectorySeparatorChar
        Else
            Dim auswahl As New frmLadePrj
            If auswahl.ShowDialog() <> DialogResult.OK OrElse m_ProjectFile = "" Then Exit Sub
        End If
        ' Benutzerdateien liegen beim Projekt, bis ein Skript einen anderen Ordner setzt (SetFolder)
        Projekt.PasswortverwaltungOrdner = m_ProjectFolder
        If Not LoadProject(m_ProjectFile) Then
            MsgBox("Project " & m_ProjectFile & " could not be loaded", MsgBoxStyle.Critical)
            Exit Sub
        End If
        CopyINI()
        LeseVisAMVOKIni_Projekt(Path.Combine(m_ProjectFolder, "VisAMVOK.ini"))

        ' Texte der aktuellen Sprache
        LoadLocale(Projekt.AktuelleSprache + 1)
        If File.Exists(m_ProjectFolder & "Feldtexte.txt") Then
            LoadFieldtext(m_ProjectFolder & "Feldtexte.txt")
        ElseIf File.Exists(m_ProjectFolder & "TEXTA.txt") Then
            LoadFieldtextOld(m_ProjectFolder & "TEXTA.txt")
        End If
        LoadInfotext(m_ProjectFolder & "Infotexte.txt")
        LoadGroupNames(m_ProjectFolder & "VDF_Gruppennamen.txt")
        LeseBildnamen()
        If Projekt.Melde <> 0 Then LeseMeldetexte()

        ' VDF und Kanäle: je Kanal Infos, Auftragslisten und Schreibaufträge, dann die Variablen
        KanäleAnlegen()
        LoadVDF_Setup()
        If Projekt.Remanent Then VDF_Laden_Remanent() Else VDF_Laden()

        ' je projektiertem Kanal ein Kanal-Thread; er lädt seinen Treiber, sobald er starten darf
        For i As Integer = 0 To Dranetra.Length - 1
            If Projekt.Kanal(i, 0) > 0 Then
                Dranetra(i) = New Cvkm(i)
                Kanal_Info(i).Startverzögerung = True
            End If
        Next

        LoadScripte()

        ' Server und Dienste, die das Projekt einschaltet
        If Projekt.TCPIP_Server Then Server_On_Off(Server_Features.VISAM_TCP_IP, True)
        If Projekt.ISO_TCP_Server Then Server_On_Off(Server_Features.ISO_TCP, True)
        If Projekt.MODBUS_TCP_Server Then Server_On_Off(Server_Features.MODBUS_TCP, True)
        If Projekt.SNMP_Server Then Server_On_Off(Server_Features.SNMP, True)
        If Projekt.SNMPTrap_Server Then Server_On_Off(Server_Features.SNMP_Trap_Receiver, True)
        If Projekt.HTML <> 0 Then Server_On_Off(Server_Features.WebRemote, True)
        If Projekt.FB <> 0 Then Server_On_Off(Server_Features.FB, True)
        If Projekt.GSM_Empfang Then Server_On_Off(Server_Features.GSM_Receive, True)

        ' Hintergrund-Threads: Meldesystem, Protokoll, Systemtimer, Watchdog
        If Meldesystem_Is_Threaded Then
            Meldesystem_Thread = New Threading.Thread(AddressOf Thread_Meldesystem) With {.IsBackground = True}
            Meldesystem_Thread.Start()
        End If
        If Protokoll_Is_Threaded Then
            Protokoll_Thread = New Threading.Thread(AddressOf Thread_Protokoll) With {.IsBackground = True}
            Protokoll_Thread.Start()
        End If
        Dim systemTimer As New Threading.Thread(AddressOf Thread_SystemTimer) With {.IsBackground = True}
        systemTimer.Start()
        WatchDog_Thread = New Threading.Thread(AddressOf WatchDog_Ueberwachung) With {.IsBackground = True}
        WatchDog_Thread.Start()

        ' Hauptfenster: es baut beim Laden das Startbild; der Haupttakt läuft, bis BeendenFlag
        ' gesetzt ist.
        fr = New frmRuntime
        glbMenüBildWechsel = Projekt.Startbild
        MainTimer.Interval = Math.Max(10, Projekt.Systemtakt)
        AddHandler MainTimer.Tick, AddressOf MainTimerTick
        MainTimer.Enabled = True
        ' VB_Engine_Threaded=1: die Skripte laufen in ihrem eigenen Thread, sobald das Fenster steht
        If ScriptEngine_Threaded AndAlso Projekt.Scripte > 0 Then AddHandler fr.Load, Sub() SkripteStarten()
        Application.Run(fr)
        MainEnde()
    End Sub

    ''' <summary>
    ''' Die Projektdatei aus der Befehlszeile, wie der Editor (Projekt → Test) sie baut:
    ''' \path="<Projektordner>" "<Projektname>", \Offline auch ohne Leerzeichen dahinter; ohne
    ''' \path= "". Die Projektdatei liegt neben dem Projektordner. Ohne \Offline ist MN2 (online)
    ''' gesetzt. Eine Shell unter Linux und Monos Process.Start nehmen den "\" weg, wo er nicht
    ''' in Anführungszeichen steht: path= und Offline gelten auch ohne ihn.
    ''' </summary>
    Private Function ProjektAusBefehlszeile() As String
        Dim ordner As String = "", name As String = ""
        MN2 = True
        For Each arg As String In Environment.GetCommandLineArgs().Skip(1)
            If arg.EndsWith("Offline", StringComparison.OrdinalIgnoreCase) Then
                MN2 = False
                arg = arg.Substring(0, arg.Length - 7).TrimEnd("\"c)
            End If
            If arg.TrimStart("\"c).StartsWith("path=", StringComparison.OrdinalIgnoreCase) Then
                ordner = arg.Substring(arg.IndexOf("="c) + 1).Trim(""""c).TrimEnd("\"c, "/"c)
            ElseIf ordner <> "" AndAlso name = "" Then
                name = arg.Trim(""""c, " "c)
            End If
        Next
        If ordner = "" Then Return ""
        If name = "" Then name = Path.GetFileName(ordner)
        Dim datei As String = Path.Combine(Path.GetDirectoryName(ordner), name & ".prj")
        If Not Directory.Exists(Path.GetDirectoryName(datei)) Then Return datei
        ' die Datei, wie sie im Ordner heißt: der Editor schreibt ".Prj"
        Return If(Directory.GetFiles(Path.GetDirectoryName(datei)).FirstOrDefault(Function(f) String.Compare(f, datei, True) = 0), datei)
    End Function

    ''' <summary>
    ''' Legt je Kanal 0 bis MaxKanäle die Kanal-Infos, die Auftragslisten, die Warteschlange der
    ''' Schreibaufträge und den Platz für den Treiber (RemoteKanal) an.
    ''' </summary>
    Public Sub KanäleAnlegen()
        ReDim Kanal_Info(MaxKanäle)
        ReDim kAuftraege(MaxKanäle)
        ReDim kAuftraegeAll(MaxKanäle)
        ReDim Schreibauftrag(MaxKanäle)
        ReDim RemoteKanal(MaxKanäle)
        For i As Integer = 0 To MaxKanäle
            kAuftraege(i) = New ArrayList
            kAuftraegeAll(i) = New ArrayList
            Schreibauftrag(i) = New Queue(Of Schreibauftrag_Type)
        Next
    End Sub

End Module
