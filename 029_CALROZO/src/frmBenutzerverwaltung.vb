' Builds and drives a settings tree on a form. Fill_TreeNode_with_Data rebuilds the tree from
' project options, global flags and a database count, and adds a user-management branch that holds
' three fixed role nodes followed by one node per user. Selecting or clicking a node runs
' TreeView1_AfterSelect. It picks an action by node text, and by top-level branch where a text
' repeats, and writes Tag strings onto the node's children for the parameter area. Module fields
' carry state between steps: the four password-policy values parsed in Fill_TreeNode_with_Data are
' read on selection and in ActEvents, and Benutzer sets the index range of the context-menu
' actions. On close the form either hides and switches to the parameter form or, when parameter
' data is unsaved, asks first and may cancel.
#Region "Imports"

Imports System.Management
Imports System.Resources
Imports Microsoft.Win32

#End Region

Public Class frmBenutzerverwaltung

#Region "Declarations"

    Dim Berechtigungen() As String

    ''' <summary>
    ''' Password-policy values from the "tBenutzerVerwaltung" option, in field order.
    ''' Fill_TreeNode_with_Data resets them to 0, 4, 0 and 0 before parsing, and they end up in the
    ''' Tag strings of the user-management nodes.
    ''' </summary>
    Dim tBenutzerVerwaltungUserLoginTime As Integer
    Dim tBenutzerVerwaltungMinCodeLen As Integer
    Dim tBenutzerVerwaltungCodeExpiration As Integer
    Dim tBenutzerVerwaltungCodeComplexity As Integer

    ''' <summary>
    ''' These are compared after the Get_ helpers run: a positive system cycle and each non-empty
    ''' folder path add one tree entry.
    ''' </summary>
    Dim tProjektSystemtakt As Integer
    Dim tProjektRezeptOrdner As String
    Dim tProjektProtok6 As String
    Dim tProjektSys_LOG As Integer
    Dim tProjektBedien_LOG As Integer
    Dim tVisualNotificationsEnabled As Boolean
    Dim tPrintingEnabled As Boolean


    Dim Benutzer(,) As String
    Dim BenutzerRechte(,) As Boolean
    Dim BenutzerDarfCodeÄndern() As Boolean
    Dim BenutzerAccountAktiv() As Boolean
    Dim WebRemoteLoginAllowed() As Boolean
    Dim TaskManagerEnabled() As Boolean
    Dim TaskbarVisible() As Boolean
    Dim StartButtonVisible() As Boolean
    Dim DesktopIconsVisible() As Boolean

    ''' <summary>
    ''' Role node handed to ActEvents after the user list is built; it is the first placeholder
    ''' node, named Administrator.
    ''' </summary>
    Dim glbTV As TreeNode

    Dim MyImageList As ImageList

    Dim oMeldesystem As Byte

    Dim scriptDebugNode As TreeNode
    Dim dranetraDebugNode As TreeNode
    Dim DDDebugNode As TreeNode
    Dim LORBEVEXDebugNode As TreeNode
    Dim TCPDebugNode As TreeNode

    ''' <summary>
    ''' Declared WithEvents so that tmr_Tick receives its ticks.
    ''' </summary>
    Private WithEvents tmr As System.Windows.Forms.Timer

#End Region

    ''' <summary>
    ''' Clear drops all earlier nodes, so each call rebuilds the whole tree, and
    ''' SuspendLayout/ResumeLayout batch the layout work. Level-1 entries are added in a fixed order
    ''' that hard-coded indexes rely on: "Allgemeines" is Nodes(0) and, with user management active,
    ''' "Benutzerverwaltung" is Nodes(1).
    ''' </summary>
    Public Sub Fill_TreeNode_with_Data()
        Dim I As Integer, J As Integer, K As Integer
        Dim Tempnode As TreeNode
        Dim Tempstring As String
        Dim Usermanagement_enabled As Boolean

        TreeView1.SuspendLayout()
        TreeView1.Nodes.Clear()

        '#### Allgemeines #########################################################
        TreeView1.Nodes.Add(OEM_NAME)
        TreeView1.Nodes(0).Nodes.Add("Allgemeines")

        '#### Benutzerverwaltung ########################################################
        If Not Project.Options Is Nothing Then
            ' A missing option key is added with "0" so that later lookups by key find a value;
            ' the same guard precedes every option read below.
            If Not Project.Options.ContainsKey("Benutzerverwaltung") Then Project.Options.Add("Benutzerverwaltung", "0")
            If G_BenutzerverwaltungAktiv Then
                Usermanagement_enabled = True
            Else
                Usermanagement_enabled = False
            End If
            If Usermanagement_enabled = True Then
                TreeView1.Nodes(0).Nodes.Add("Benutzerverwaltung")

                TreeView1.Nodes(0).Nodes.Item(1).Nodes.Add("Benutzerliste")

                ' Three unnamed role nodes are created before Fill_Groups_and_Rights runs and get
                ' their names only afterwards; user nodes follow them from index 3.
                For I = 0 To 2
                    TreeView1.Nodes(0).Nodes.Item(1).Nodes(0).Nodes.Add("")
                Next

                Fill_Groups_and_Rights()     'Gruppen und Rechte einlesen

                For J = 0 To 2
                    Tempnode = TreeView1.Nodes(0).Nodes.Item(1).Nodes(0).Nodes.Item(J)
                    Select Case J
                        Case 0
                            Tempnode.Text = "Administrator"
                        Case 1
                            Tempnode.Text = "Anwendertechniker"
                        Case 2
                            Tempnode.Text = "Einsteller"
                    End Select
                Next
            End If
        End If


        'Benutzerliste einlesen:
        tBenutzerVerwaltungUserLoginTime = 0
        tBenutzerVerwaltungMinCodeLen = 4
        tBenutzerVerwaltungCodeExpiration = 0
        tBenutzerVerwaltungCodeComplexity = 0
        ' Default text that matches the four defaults above, used as-is when the option key is
        ' missing.
        Tempstring = "0;4;0;0"
        If Project.Options.ContainsKey("tBenutzerVerwaltung") Then
            Tempstring = CheckForUserVariables(Project, Project.Options("tBenutzerVerwaltung"), "tBenutzerVerwaltung")
        Else
            Dim answer As Integer = MsgBox2(" Parameter 'tBenutzerverwaltung' fehlt in TEXTE!", MsgBoxStyle.Exclamation + MsgBoxStyle.RetryCancel, "Konsistenzfehler!")
        End If
        ' Fields are separated by ';'. Each level keeps its default when its separator is absent
        ' or TryParse fails.
        If Integer.TryParse(FirstField(Tempstring), tBenutzerVerwaltungUserLoginTime) = False Then tBenutzerVerwaltungUserLoginTime = 0
        ' Example: "30;8" yields login time 30 and minimum length 8, and because no ';' follows
        ' "8", expiration and complexity keep 0. "x;6" gives login time 0, since TryParse fails,
        ' and length 6.
        Dim posi As Integer = Tempstring.IndexOf(";")
        If posi >= 0 Then
            Tempstring = Tempstring.Substring(posi + 1)
            If Integer.TryParse(FirstField(Tempstring), tBenutzerVerwaltungMinCodeLen) = False Then tBenutzerVerwaltungMinCodeLen = 4
            posi = Tempstring.IndexOf(";")
            If posi >= 0 Then
                Tempstring = Tempstring.Substring(posi + 1)
                If Integer.TryParse(FirstField(Tempstring), tBenutzerVerwaltungCodeExpiration) = False Then tBenutzerVerwaltungCodeExpiration = 0
                posi = Tempstring.IndexOf(";")
                If posi >= 0 Then
                    Tempstring = Tempstring.Substring(posi + 1)
                    If Integer.TryParse(FirstField(Tempstring), tBenutzerVerwaltungCodeComplexity) = False Then tBenutzerVerwaltungCodeComplexity = 0
                End If
            End If
        End If

        If Usermanagement_enabled = True Then
            'Benutzerdaten einlesen:
            Get_Userdata()
            ' Names longer than 10 characters are cut for display only, e.g. "Maschinenbediener"
            ' becomes "Maschinenb..."; Benutzer keeps the full name, while the event log gets the
            ' shortened one.
            For I = 0 To Benutzer.GetUpperBound(1)
                Dim User As String = Benutzer(0, I)
                If User.Length > 10 Then
                    User = User.Substring(0, 10) + "..."
                End If
                TreeView1.Nodes(0).Nodes.Item(1).Nodes(0).Nodes.Add(User)

                ' Index I + 3 skips the three role nodes, so the tag from AddItemtags(I) lands on
                ' the node of user I.
                TreeView1.Nodes(0).Nodes.Item(1).Nodes(0).Nodes.Item(I + 3).Tag = AddItemtags(I)

                ' When glb_LES_raus is non-zero, every user added to the list writes one event-log
                ' entry.
                If glb_LES_raus <> 0 Then
                    Call LogEvent(1, C_BENUTZERMANAGMENT, "Benutzer hinzugefügt: " + User, "Add new User: " + User)
                End If
            Next
            ' Runs the password-policy tagging on the Administrator role node once the users are
            ' in place.
            glbTV = TreeView1.Nodes(0).Nodes.Item(1).Nodes(0).Nodes.Item(0)
            ActEvents(glbTV)   'Ereignisse aktivieren
        End If

        '###########################################################################
        TreeView1.Nodes(0).Nodes.Add("Windows Fenster")

        '#### Bedienoberfläche allgemein ################################################
        If Not Project.Options Is Nothing Then
            If Not Project.Options.ContainsKey("Bedienoberflaeche") Then Project.Options.Add("Bedienoberflaeche", "0")
        End If
        If G_TouchEnabled = True Then
            TreeView1.Nodes(0).Nodes.Add("Bedienoberfläche")
            ' Child entries go to the entry just added, which is the last one of the top-level
            ' list.
            TreeView1.Nodes(0).LastNode.Nodes.Add("allgemein")
            TreeView1.Nodes(0).LastNode.Nodes.Add("Bildschirmtastatur")
        End If

        '#### Protokollverwaltung #############################################
        If MPLogin.G_V03_185 = True Then
            TreeView1.Nodes(0).Nodes.Add("Protokollverwaltung")

            TreeView1.Nodes(0).LastNode.Nodes.Add("Alarmlogbuch")     'von links nach rechts 12,13,...

            TreeView1.Nodes(0).LastNode.Nodes.Add("Eventlogbuch")     'von links nach rechts 12,13,...

            TreeView1.Nodes(0).LastNode.Nodes.Add("Verriegelungslogbuch")    'von links nach rechts 12,13,...

            TreeView1.Nodes(0).LastNode.Nodes.Add("Parameterlogbuch")     'von links nach rechts 12,13,...

            TreeView1.Nodes(0).LastNode.Nodes.Add("Messwertaufzeichnung")    'von links nach rechts 12,13,...

            TreeView1.Nodes(0).LastNode.Nodes.Add("Bedienerlogbuch")
            TreeView1.Nodes(0).LastNode.Nodes.Add("User Integrity Logbook")
        End If
        '###########################################################################
        TreeView1.Nodes(0).Nodes.Add("Schnittstellen")

        '#### RemoteSupport  #################
        If Not Project.Options Is Nothing Then
            If Not Project.Options.ContainsKey("RemoteSupport") Then Project.Options.Add("RemoteSupport", "0")
        End If
        ' The text is converted to a number first, so any non-zero number such as "2" shows
        ' "Remote Support", and "0" hides it.
        If CBool(CInt(Project.Options("RemoteSupport"))) Then
            TreeView1.Nodes(0).Nodes.Add("Remote Support")
        End If
        '#### Track and Trace ###################################################
        If Not Project.Options Is Nothing Then
            If Not Project.Options.ContainsKey("TrackAndTrace") Then Project.Options.Add("TrackAndTrace", "0")
        End If
        ' Only the values "1" to "4" add the branch. Of these, "1" and "4" also add "Aggregation",
        ' so "2" gives only allgemein, SQL server and Aufzeichnung.
        If Project.Options("TrackAndTrace") = "1" Or Project.Options("TrackAndTrace") = "2" Or _
           Project.Options("TrackAndTrace") = "3" Or Project.Options("TrackAndTrace") = "4" Then
            TreeView1.Nodes(0).Nodes.Add("Track and Trace")
            TreeView1.Nodes(0).LastNode.Nodes.Add("allgemein")

            TreeView1.Nodes(0).LastNode.Nodes.Add("SQL server")
            TreeView1.Nodes(0).LastNode.Nodes.Add("Aufzeichnung")
            If Project.Options("TrackAndTrace") = "1" Or Project.Options("TrackAndTrace") = "4" Then   'Variante mit Aggregation
                TreeView1.Nodes(0).LastNode.Nodes.Add("Aggregation")
            End If
        End If

        '#### Systemtakt ############################
        Get_Systemtakt()
        ' If the first source yields no positive cycle, the project database is asked. The entry
        ' appears when either source gives a value above zero.
        If tProjektSystemtakt > 0 Then
            TreeView1.Nodes(0).Nodes.Add("Systemtakt")
        Else  'Im Simulationsmodus Sytemtakt aus der Projektdatenbank holen
            Get_Systemtakt_DB()
            If tProjektSystemtakt > 0 Then
                TreeView1.Nodes(0).Nodes.Add("Systemtakt")
            End If
        End If

        '#### Projektpfade ############################
        Get_Rezeptordner_Path()
        Get_Protok6_Path()

        ' Each folder entry appears only when its path, read just above, is non-empty.
        If tProjektRezeptOrdner <> "" Then
            TreeView1.Nodes(0).Nodes.Add("Recipe Folder")
        End If
        If tProjektProtok6 <> "" Then
            TreeView1.Nodes(0).Nodes.Add("Protok6 Folder")
        End If

        '#### CALROZO-Debugger ############################
        If Not Project.Options Is Nothing Then
            If Not Project.Options.ContainsKey("CALROZO_Debugger") Then Project.Options.Add("CALROZO_Debugger", "0")
        End If

        If Project.Options("CALROZO_Debugger") = "1" Then
            TreeView1.Nodes(0).Nodes.Add("CALROZO-Debugger")
        End If

        '#### Druckserver ############################
        If Not Project.Options Is Nothing Then
            If Not Project.Options.ContainsKey("OpenPrintingPort") Then Project.Options.Add("OpenPrintingPort", "0")
        End If

        ' The option text is converted to a number, and only exactly 1 adds the print-server
        ' entry.
        If CInt(Project.Options("OpenPrintingPort")) = 1 Then
            TreeView1.Nodes(0).Nodes.Add("Druckserver")
        End If
        '#### Modem ############################
        Dim Tempmodem1_bez As String
        Dim Tempmodem2_bez As String

        Get_Modem1_bez(Tempmodem1_bez)   'Modembezeichnung holen
        Get_Modem2_bez(Tempmodem2_bez)   'Modembezeichnung holen
        ' A blank modem name adds no entry; VB also compares Nothing equal to "".
        If Tempmodem1_bez <> "" Then
            TreeView1.Nodes(0).Nodes.Add("Modem/Fax")
        End If
        If Tempmodem2_bez <> "" Then
            TreeView1.Nodes(0).Nodes.Add("Modem/Fax2")
        End If

        'Anzahl der aktiven PGs ermitteln
        Dim AnzPGs As Integer

        ' AnzPGs keeps 0 unless the scalar query reports 1. In that case no per-PG Wago or HMI
        ' entries are added below.
        With ProjectDb
            .SQL = "SELECT Count(*) FROM " + DBNameOptionen + "WHERE SEITEN_NR < 6 AND HARDWARE_NR >= 0 AND HARDWARE_NR < 5"
            If .SQLExecuteScalar = 1 Then
                AnzPGs = CInt(.SQLResult)
            End If
        End With

        '#### WAGO #################################################
        If Not Project.Options Is Nothing Then
            If Not Project.Options.ContainsKey("Wago_EasyConfig_paket") Then Project.Options.Add("Wago_EasyConfig_paket", "0")
        End If
        If Project.Options("Wago_EasyConfig_paket") = "1" Then

            'Für jeden PG ermitteln, ob Wago vorhanden:
            For I = 0 To AnzPGs - 1
                Dim Eintrag As String = "Wago... (PG" + ( I+1 ).ToString + ")"
                TreeView1.Nodes(0).Nodes.Add(Eintrag)
            Next
        End If

        '#### Multigrip #################################################
        If Multi_Grip_Struct.UsedbyCALROZO() = True Then
            Dim Eintrag As String = "Multi Grip"
            TreeView1.Nodes(0).Nodes.Add(Eintrag)
        End If

        '#### HMI-Steuerung ################################################
        If Not Project.Options Is Nothing Then
            If Not Project.Options.ContainsKey("HMI_Steuerung") Then Project.Options.Add("HMI_Steuerung", "0")
        End If

        If CInt(Project.Options("HMI_Steuerung")) = 1 Then

            For I = 0 To AnzPGs - 1
                Dim Eintrag As String = "HMI-Steuerung (PG" + ( I+1 ).ToString + ")"
                TreeView1.Nodes(0).Nodes.Add(Eintrag)
            Next
        End If

        '### Nummernmäßige Voralarmgruppen #################################
        If Not Project.Options Is Nothing Then
            If Not Project.Options.ContainsKey("Num_Voralarmgruppen") Then Project.Options.Add("Num_Voralarmgruppen", "0")
        End If
        ' The option value sets the child count, e.g. "3" gives Voralarmgruppe 1 to 3 under
        ' "Voralarmgruppen".
        If CInt(Project.Options("Num_Voralarmgruppen")) > 0 Then
            TreeView1.Nodes(0).Nodes.Add("Voralarmgruppen")
            For I = 0 To CInt(Project.Options("Num_Voralarmgruppen")) - 1
                Dim Eintrag As String = "Voralarmgruppe " + (I + 1).ToString
                TreeView1.Nodes(0).LastNode.Nodes.Add(Eintrag)
            Next
        End If

        '### Nummernmäßige Verriegelungsgruppen #################################
        If Not Project.Options Is Nothing Then
            If Not Project.Options.ContainsKey("Num_Verriegelungsgruppen") Then Project.Options.Add("Num_Verriegelungsgruppen", "0")
        End If

        trcWriteTraceEntry("MAIN_BENUTZERVERWALTUNG.FillTreeNodeWithData_END")

        TreeView1.ResumeLayout()

        ' ExpandAll runs after layout resumes so every branch shows open. Menu items are then
        ' updated, and DoEvents lets pending window messages run before returning.
        TreeView1.ExpandAll()

        Call Enable_or_Disable_Menu_Items()

        Application.DoEvents()

    End Sub


    ''' <summary>
    ''' Returns the text before the first ';', or the whole string when there is none. "12;4" gives
    ''' "12" and "12" gives "12", while ";4" gives "", which fails TryParse, so the caller's default
    ''' applies.
    ''' </summary>
    Private Function FirstField(ByVal s As String) As String
        Dim p As Integer = s.IndexOf(";")
        If p >= 0 Then Return s.Substring(0, p)
        Return s
    End Function

    ''' <summary>
    ''' Dispatch is by node text. Texts that repeat under different branches, such as "allgemein",
    ''' are told apart by MITN, the level-1 ancestor. The node is read from e.Node, so a forwarded
    ''' click works on the clicked node.
    ''' </summary>
    Private Sub TreeView1_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreeView1.AfterSelect

        '###############################################################
        '####################### PARAMETERBEREICH ######################
        '###############################################################
        Dim I As Integer, J As Integer, K As Integer
        Dim MITN As TreeNode
        Dim treeNode As TreeNode = e.Node
        Dim OpenRecForm As Boolean = True
        Dim OpenUserForm As Boolean = False

        Dim AuthorationOK As Boolean
        Dim LoggedIn As Boolean

        MITN = treeNode
        ' The root node carries no action; for all deeper nodes MITN climbs to the level-1 branch.
        If treeNode.Level = 0 Then Exit Sub  ' an Hauptast OEM_NAME

        ' Example: selecting "allgemein" at level 2 under "Track and Trace" leaves MITN on "Track
        ' and Trace", which tells it apart from the "allgemein" under "Bedienoberfläche".
        While MITN.Level > 1     'Rausfinden, in welchem Subpunkt man sich befindet.
            MITN = MITN.Parent
        End While

        Select Case treeNode.Text
            Case "Multi Grip"

            Case "Benutzerverwaltung"
                '####################### per Login freigeschaltet #######################
                AuthorationOK = G_UserProfile(BenutzerChangeUserData)
                LoggedIn = G_UserLoggedIN
                '########################################################################
                If treeNode.Nodes.Count > 7 Then
                    treeNode.Nodes(4).Tag = "lbl_UserLoginTime;1;" + tBenutzerVerwaltungUserLoginTime.ToString
                    treeNode.Nodes(5).Tag = "lbl_MinCodeLen;1;" + tBenutzerVerwaltungMinCodeLen.ToString
                    treeNode.Nodes(6).Tag = "lbl_CodeExpiration;1;" + tBenutzerVerwaltungCodeExpiration.ToString
                    treeNode.Nodes(7).Tag = "chk_CodeComplexity;4;" + tBenutzerVerwaltungCodeComplexity.ToString
                End If

                '#### Geänderte Reiter hier aktualisieren, weil changed-Ereignis in treeview nicht ausgelöst wird.

                'Gleichzeitig immer Browsen und Rechte neu laden:   
                If G_UserProfile(BenutzerChangeUserData) = True Then
                    treeNode.Tag = "treeneu"

                    'Parameterbereich neu anlegen:
                    Call Set_New_ParameterArea(Design.LabelWidth, Design.ControlWidth, Design.ControlHeight, Design.ControlIncrement, Design.ParamMaxHeight)

                    Change_Parameter(treeNode, treeNode.Tag)
                End If

            Case "Alarmlogbuch", "Eventlogbuch", "Verriegelungslogbuch", "Parameterlogbuch", "Messwertaufzeichnung", "Bedienerlogbuch", "User Integrity Logbook"

                'Kein Parameter vorhanden.

            Case "allgemein"

                Select Case MITN.Text

                    Case "Bedienoberfläche"

                    Case "Track and Trace"

                        ' Children are tagged by position: "SWParam_TrackTrace_0",
                        ' "SWParam_TrackTrace_1" and so on.
                        For K = 0 To treeNode.Nodes.Count - 1
                            treeNode.Nodes(K).Tag = "SWParam_TrackTrace_" + K.ToString()
                        Next

                    Case "Systemtakt"

                        For K = 0 To treeNode.Nodes(0).Nodes.Count - 1
                            treeNode.Nodes(K).Tag = "Systemtakt_" + K.ToString()
                        Next

                    Case Else

                        'Kein Parameter vorhanden.

                End Select
            Case "SQL server"

                ' All four tags are written only when there are at least four children; otherwise
                ' none are written.
                If treeNode.Nodes.Count > 3 Then
                    treeNode.Nodes(0).Tag = "SQL_Parameter_0"
                    treeNode.Nodes(1).Tag = "SQL_Parameter_1"
                    treeNode.Nodes(2).Tag = "SQL_Parameter_2"
                    treeNode.Nodes(3).Tag = "SQL_Parameter_3"
                End If


            Case "Aufzeichnung"

                ' Numbered tags by child position, e.g. the third child gets "Aufzeichnung_2".
                For K = 0 To treeNode.Nodes.Count - 1
                    treeNode.Nodes(K).Tag = "Aufzeichnung_" + K.ToString()
                Next
            Case "Aggregation"

                For K = 0 To treeNode.Nodes.Count - 1
                    treeNode.Nodes(K).Tag = "Agg_" + K.ToString()
                Next
            Case "Recipe Folder"
                Dim ProjektPfad As String
                ' The path is refreshed before use. Stripping one character from G_ProjectPath
                ' turns "D:\Anlage\" into "D:\Anlage", so G_ProjectPath must be non-empty, or
                ' Substring gets a negative length, and the node needs the children indexed below.
                Call Get_Rezeptordner_Path()
                ProjektPfad = G_ProjectPath.Substring(0, G_ProjectPath.Length - 1)  'Der letzte Backslash wird entfernt
                treeNode.Nodes(0).Tag = "lbl_Rezeptordner_" + ProjektPfad
                treeNode.Nodes(1).Tag = "lbl_Rezeptformat_" + ProjektPfad
            Case "Protok6 Folder"
                Dim ProjektPfad As String
                Call Get_Protok6_Path()
                ProjektPfad = G_ProjectPath.Substring(0, G_ProjectPath.Length - 1)  'Der letzte Backslash wird entfernt
                treeNode.Nodes(0).Tag = "lbl_Protok6_" + ProjektPfad
            Case "CALROZO-Debugger"
                treeNode.Nodes(0).Tag = "tConId_34_FUN_normal"
            Case "Autoproduction"

            Case "Response Werte"

            Case "SPS-Verbindung"

            Case "Pick_and_Place"

        End Select


        '######################### TreeView1 Einfärben (aktuelle Zeile) ####################
        TreeView1.BackColor = c_ControlBackcolor_active
        TreeView1.ForeColor = c_ControlForecolor_active
        '###################################################################################

    End Sub

    ''' <summary>
    ''' Repeats the Benutzerverwaltung case for the given node, but without the child-count guard,
    ''' so when BenutzerverwaltungPath_existing is True the node needs at least eight children. When
    ''' it is False, nothing happens.
    ''' </summary>
    Private Sub ActEvents(ByVal glbtv As TreeNode)

        If BenutzerverwaltungPath_existing = True Then

            Dim I As Integer, J As Integer, K As Integer
            Dim MITN As TreeNode
            Dim treeNode As TreeNode = glbtv
            Dim OpenRecForm As Boolean = True
            Dim OpenUserForm As Boolean = False
            Dim Usermanagement_enabled As Boolean

            Dim AuthorationOK As Boolean
            Dim LoggedIn As Boolean

            '####################### per Login freigeschaltet #######################
            AuthorationOK = G_UserProfile(BenutzerChangeUserData)
            LoggedIn = G_UserLoggedIN
            '########################################################################
            treeNode.Nodes(4).Tag = "lbl_UserLoginTime;1;" + tBenutzerVerwaltungUserLoginTime.ToString
            treeNode.Nodes(5).Tag = "lbl_MinCodeLen;1;" + tBenutzerVerwaltungMinCodeLen.ToString
            treeNode.Nodes(6).Tag = "lbl_CodeExpiration;1;" + tBenutzerVerwaltungCodeExpiration.ToString
            treeNode.Nodes(7).Tag = "chk_CodeComplexity;4;" + tBenutzerVerwaltungCodeComplexity.ToString

            '#### Geänderte Reiter hier aktualisieren, weil changed-Ereignis in treeview nicht ausgelöst wird.

            'Gleichzeitig immer Browsen und Rechte neu laden:   
            If G_UserProfile(BenutzerChangeUserData) = True Then
                treeNode.Tag = "treeneu"

                'Parameterbereich neu anlegen:
                Call Set_New_ParameterArea(Design.LabelWidth, Design.ControlWidth, Design.ControlHeight, Design.ControlIncrement, Design.ParamMaxHeight)

                Change_Parameter(treeNode, treeNode.Tag)
            End If

        End If

    End Sub


    Private Sub TreeView1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TreeView1.MouseDown

        '###############################################################
        '####################### PARAMETERBEREICH ######################
        '###############################################################
        Dim I As Integer, J As Integer, K As Integer
        Dim MITN As TreeNode
        Dim OpenRecForm As Boolean = True
        Dim OpenUserForm As Boolean = False

        Dim AuthorationOK As Boolean
        Dim LoggedIn As Boolean

    End Sub

    Private Sub TreeView1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TreeView1.KeyDown

        ' e.Handled is not set, so the tree still processes Up or Down. The Left key queued by
        ' SendKeys follows, and in a TreeView it collapses an expanded node or moves to its
        ' parent.
        Select Case e.KeyCode

            Case Keys.Up   'Cursor nach oben auf alarmlogbuch
                System.Windows.Forms.SendKeys.Send("{Left}")

            Case Keys.Down  'Cursor nach unten auf alarmlogbuch
                System.Windows.Forms.SendKeys.Send("{Left}")
        End Select

    End Sub

    Private Sub TreeView1_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TreeView1.MouseUp

        '###############################################################
        '####################### PARAMETERBEREICH ######################
        '###############################################################
        Dim I As Integer, J As Integer, K As Integer
        Dim MITN As TreeNode
        Dim OpenRecForm As Boolean = True
        Dim OpenUserForm As Boolean = False

        Dim AuthorationOK As Boolean
        Dim LoggedIn As Boolean

    End Sub

    Private Sub Form1_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        trcWriteTraceEntry("FORM_BENUTZERVERWALTUNG.Form1_Load")

        ' Minimum and maximum size are both set to the current width and the work-area height, so
        ' the user cannot resize the form; e.g. 1024 wide with a 1040-high work area fixes it at
        ' 1024 x 1040 before it is maximized.
        Me.MaximumSize = New System.Drawing.Size(Me.Bounds.Width, G_DesktopWorkArea.Height)
        Me.MinimumSize = New System.Drawing.Size(Me.Bounds.Width, G_DesktopWorkArea.Height)

        Me.WindowState = FormWindowState.Maximized

    End Sub

    Public Sub ReplaceText_in_Node(ByVal Nodetext As String, ByVal NewText As String)

        'Replace Text in Treenode
        Dim I As Integer, J As Integer
        Dim Temp As String

        ' Only level-2 nodes are searched, and every exact, case-sensitive match is replaced, e.g.
        ' both "allgemein" entries. User nodes at level 3 are not reached.
        For I = 0 To TreeView1.Nodes(0).Nodes.Count - 1
            For J = 0 To TreeView1.Nodes(0).Nodes(I).Nodes.Count - 1
                Temp = TreeView1.Nodes(0).Nodes(I).Nodes(J).Text
                If Temp.Equals(Nodetext) = True Then
                    TreeView1.Nodes(0).Nodes(I).Nodes(J).Text = NewText
                End If
            Next
        Next

    End Sub
    Private Sub frmBenutzerverwaltung_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing

        Dim sConfirmString As String

        ' Wenn ein ungespeicherter Rezeptbildschirm vorhanden ist, dann Checkboxes abfragen, sonst schließen:
        If ParameterArray_EX Is Nothing Then
            Me.Hide()
            Select_Parameter_Form()
        Else

            sConfirmString = "Es existieren ungesicherte Parameterdaten, wollen Sie diese ungesicherten Daten verwerfen?"
            'Ask to discard unsaved Parameters
            If MymsgBox.Show(Me, sConfirmString, MsgBoxStyle.YesNo + MsgBoxStyle.ApplicationModal, NO_TRANSLATION, NO_TRANSLATION, ColorTranslator.ToHtml(c_MsgBoxbackcolor_modal_quitting), ColorTranslator.ToHtml(c_MsgBoxforecolor_modal_quitting), DialogResult.No, 1000) = DialogResult.Yes Then
                Me.Hide()
                Select_Parameter_Form()
            Else
                e.Cancel = True
            End If
        End If

    End Sub

    Private Sub tmr_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tmr.Tick
        ' Each tick switches the timer off, so it fires once per enable.
        tmr.Enabled = False
    End Sub

    Private Sub TreeView1_NodeMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeNodeMouseClickEventArgs) Handles TreeView1.NodeMouseClick
        ' Forwarding lets a click on the already-selected node, which raises no AfterSelect, still
        ' dispatch. A click on a different node raises AfterSelect as well, so the dispatch can
        ' run twice for one click.
        TreeView1_AfterSelect(sender, New System.Windows.Forms.TreeViewEventArgs(e.Node, System.Windows.Forms.TreeViewAction.ByMouse))
    End Sub

    ' Benutzerverwaltung Formular verhindern zu schließen, wenn als Dialog geöffnet
    Private Sub frmBenutzerverwaltung_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing

        ' WinForms raises Closing before FormClosing with the same event arguments, so a No in the
        ' Closing handler ends this handler here.
        If e.Cancel Then Exit Sub

        ' Both branches end in Switch_to_New_Form. With parameters active and a change flag of 1,
        ' blink first receives No, and DialogResult is then set to OK before Close.
        If blnParameterAktiv = True Then
            If Design.tDlg_Param_Changed = 1 Then

                DialogResult = Windows.Forms.DialogResult.No
                Call blink(DialogResult)
            End If
            Me.DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()
            Call Switch_to_New_Form(0, glb_TempStation, 0) 'flgClosing=False, TempStation parameter-dialog, flgWithoutEscape=False
            Exit Sub
        Else

            Call Switch_to_New_Form(0, glb_TempStation, 0) 'flgClosing=False, TempStation parameter-dialog, flgWithoutEscape=False
            Exit Sub
        End If
    End Sub

    Private Sub DeactivateAllToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles DeactivateAllToolStripMenuItem.Click
        ' Unchecks every user node from index 3 up to the last user and leaves the role nodes
        ' alone. The tree must still match Benutzer, since its upper bound sets the last index.
        For i As Integer = 3 To Benutzer.GetUpperBound(1) + 3 'first 3 user are admin, test + tech
            TreeView1.Nodes(0).Nodes.Item(1).Nodes(0).Nodes.Item(i).Checked = False
        Next
    End Sub

    Private Sub ResetAllUserPasswordsToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ResetAllUserPasswordsToolStripMenuItem.Click
        ' Each user node needs at least four children, and its child 3 needs a first child.
        ' Clearing that child's text affects only the tree, not Benutzer.
        For i As Integer = 3 To Benutzer.GetUpperBound(1) + 3 'first 3 user are admin, test + tech
            TreeView1.Nodes(0).Nodes.Item(1).Nodes(0).Nodes.Item(i).Nodes.Item(3).Nodes.Item(0).Text = ""
        Next
    End Sub

    Private Sub ResetAllUserNamesToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ResetAllUserNamesToolStripMenuItem.Click
        ' The number counts users from 1, two digits: i = 3 gives "VacantUserName01" and i = 12
        ' gives "VacantUserName10".
        For i As Integer = 3 To Benutzer.GetUpperBound(1) + 3 'first 3 user are admin, test + tech
            TreeView1.Nodes(0).Nodes.Item(1).Nodes(0).Nodes.Item(i).Nodes.Item(2).Nodes.Item(0).Text = "VacantUserName" + (i - 2).ToString("00")
        Next
    End Sub
End Class
