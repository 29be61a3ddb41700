' Lets an administrator edit the user table, the right labels, the code rules and some project
' settings in a tree view, and writes them back only after a password check when the form closes.
' Form1_Load copies the stored values into private arrays and t-prefixed fields, and
' Fill_TreeNode_with_Data then draws the tree from those copies. Each node carries a string Tag.
' TreeView1_AfterSelect and ActEvents read that Tag to decide which value a click edits or
' toggles, and ReplaceText_in_Node refreshes the node captions. A 100 ms timer keeps the debug
' nodes' icons in step with global debug state. The closing handler is the only place where the
' edited copies reach BenutzerVerwaltung and Projekt.
Partial Class frmBenutzerverwaltung

    ''' <summary>
    ''' Right labels for indexes 0..32. The tree shows only 1..32, but all 33 are written back on
    ''' save.
    ''' </summary>
    Private Berechtigungen(32) As String

    ''' <summary>
    ''' Working copies of the code rules and project settings. Edits change only these fields, and
    ''' the closing handler copies them back only when the password check succeeds, so a cancelled
    ''' close discards them.
    ''' </summary>
    Private tBenutzerVerwaltungUserLoginTime As Integer
    Private tBenutzerVerwaltungMinCodeLen As Integer
    Private tBenutzerVerwaltungCodeExpiration As Integer
    Private tBenutzerVerwaltungCodeComplexity As Integer
    Private tProjektSystemtakt As Integer
    Private tProjektRezeptOrdner As String = ""
    Private tProjektProtok6 As String = ""
    ''' <summary>
    ''' Treated as on when nonzero. The SYSLOG toggle stores 0 for off and Projekt.Sys_LOG_Backup
    ''' for on.
    ''' </summary>
    Private tProjektSys_LOG As Integer
    Private tProjektBedien_LOG As Integer
    Private tVisualNotificationsEnabled As Boolean
    Private tPrintingEnabled As Boolean

    ''' <summary>
    ''' Column 0 holds the name and column 1 the code. Row 0 is the admin entry (the ANAME/ACODE
    ''' nodes) and rows 1..32 are the users under the "User" node.
    ''' </summary>
    Private Benutzer(32, 1) As String
    ''' <summary>
    ''' Indexed (user, right), with right 1..32. Fill_TreeNode_with_Data loads rows 1..32 only.
    ''' </summary>
    Private BenutzerRechte(32, 32) As Boolean
    Private BenutzerDarfCodeÄndern(32) As Boolean
    Private BenutzerAccountAktiv(32) As Boolean
    Private WebRemoteLoginAllowed(32) As Boolean
    ''' <summary>
    ''' These four flag arrays are read in Fill_TreeNode_with_Data and written back on closing, but
    ''' no node in this form edits them, so they pass through unchanged.
    ''' </summary>
    Private TaskManagerEnabled(32) As Boolean
    Private TaskbarVisible(32) As Boolean
    Private StartButtonVisible(32) As Boolean
    Private DesktopIconsVisible(32) As Boolean

    ''' <summary>
    ''' Holds the node from the most recent AfterSelect, whatever the action, because the handler
    ''' assigns it at its end. The Space key toggles this node through ActEvents.
    ''' </summary>
    Private glbTV As System.Windows.Forms.TreeNode
    Private MyImageList As ImageList

    ''' <summary>
    ''' Keeps Projekt.Melde while the form is open. Form1_Load sets Projekt.Melde to 0 and the
    ''' closing handler restores it.
    ''' </summary>
    Private oMeldesystem As Byte

    ''' <summary>
    ''' Kept as fields so tmr_Tick can update the on/off icons of these nodes without searching the
    ''' tree.
    ''' </summary>
    Private scriptDebugNode As TreeNode
    Private dranetraDebugNode As TreeNode
    Private DDDebugNode As TreeNode
    Private LORBEVEXDebugNode As TreeNode
    Private TCPDebugNode As TreeNode

    Private WithEvents tmr As System.Windows.Forms.Timer

    Public Sub New()
        MyBase.New()

        'Dieser Aufruf ist für den Windows Form-Designer erforderlich.
        InitializeComponent()

        ' FehlerStehtAnVeriegelung stays True for the form's lifetime and is reset to False at the
        ' end of the closing handler.
        glbEingabeDialogeSchliessen = False
        FehlerStehtAnVeriegelung = True

        ' The font grows with the global factor. For example, a factor of 2 gives a 10 pt
        ' sans-serif font.
        TreeView1.Font = New System.Drawing.Font(FontFamily.GenericSansSerif, 8 + glbDateiAuswahlFaktor, FontStyle.Regular)

        TopMost = True
        WindowState = FormWindowState.Maximized

    End Sub

    ''' <summary>
    ''' Loads the stored user data into the private arrays and builds the whole tree. Call it after
    ''' Form1_Load has filled the t-prefixed fields and assigned the image list, because the node
    ''' captions and icon indexes depend on both. Each call also creates a new timer.
    ''' </summary>
    Public Sub Fill_TreeNode_with_Data()

        For e As Integer = 0 To 32
            ' A blank name becomes a numbered placeholder, for example "7 - Benutzer" for index 7.
            ' The placeholder is what gets saved if it is left unchanged.
            If Trim(BenutzerVerwaltung(e).Benutzername) = "" Then
                Benutzer(e, 0) = e.ToString & " - Benutzer"
            Else
                Benutzer(e, 0) = BenutzerVerwaltung(e).Benutzername
            End If

            If Trim(BenutzerVerwaltung(e).Passwort) = "" Then
                Benutzer(e, 1) = ""
            Else
                Benutzer(e, 1) = BenutzerVerwaltung(e).Passwort
            End If

            ' Only users 1..32 have their rights loaded, so row 0 of BenutzerRechte keeps its
            ' default False values.
            If e > 0 Then
                For f As Integer = 1 To 32
                    BenutzerRechte(e, f) = BenutzerVerwaltung(e)(f)
                Next
            End If
            BenutzerAccountAktiv(e) = BenutzerVerwaltung(e).BenutzerAccountAktiv
            BenutzerDarfCodeÄndern(e) = BenutzerVerwaltung(e).BenutzerDarfCodeÄndern

            WebRemoteLoginAllowed(e) = BenutzerVerwaltung(e).WebRemoteLoginAllowed

            TaskManagerEnabled(e) = BenutzerVerwaltung(e).TaskManagerEnabled
            TaskbarVisible(e) = BenutzerVerwaltung(e).TaskbarVisible
            StartButtonVisible(e) = BenutzerVerwaltung(e).StartButtonVisible
            DesktopIconsVisible(e) = BenutzerVerwaltung(e).DesktopIconsVisible
        Next

        For e As Integer = 0 To 32
            ' A blank right label becomes a numbered placeholder such as "5 - Berechtigung".
            If Trim(BenutzerVerwaltung.RechteBezeichnungen(e)) = "" Then
                Berechtigungen(e) = e.ToString & " - Berechtigung"
            Else
                Berechtigungen(e) = BenutzerVerwaltung.RechteBezeichnungen(e)
            End If
        Next

        Dim t1 As Long = Environment.TickCount

        ' Clearing first lets the method rebuild from scratch. BeginUpdate/EndUpdate keep the
        ' control from repainting for every added node.
        TreeView1.Nodes.Clear()

        TreeView1.BeginUpdate()  ' disable window redrawing
        Dim ChildNode As TreeNode
        Dim RechteNode As TreeNode
        Dim BaseNode As TreeNode
        Dim SubNode As TreeNode
        Dim ZweigNode As TreeNode
        Dim PrintNode As TreeNode
        Dim sNodeText As String

        ' Global right labels. Each child carries the Tag "HMI-#n", which the AfterSelect handler
        ' parses back to index n so the label can be renamed.
        RechteNode = New TreeNode("HMI-R")
        For f As Integer = 1 To 32
            ChildNode = New TreeNode(Berechtigungen(f))
            ChildNode.ImageIndex = 2
            ChildNode.SelectedImageIndex = ChildNode.ImageIndex
            ChildNode.Tag = "HMI-#" & f.ToString
            RechteNode.Nodes.Add(ChildNode)
        Next
        RechteNode.ImageIndex = 8
        RechteNode.SelectedImageIndex = RechteNode.ImageIndex
        RechteNode.Tag = "TOGGLE"
        TreeView1.Nodes.Add(RechteNode)

        ' Top-level settings nodes. Their captions show the staged values, and only the first five
        ' characters of each Tag are matched in the AfterSelect handler ("TIME-", "MINCO",
        ' "CODEX", "CODCM").
        BaseNode = New TreeNode("T=" & tBenutzerVerwaltungUserLoginTime.ToString & "s")
        BaseNode.ImageIndex = 1
        BaseNode.SelectedImageIndex = 1
        BaseNode.Tag = "TIME-"
        TreeView1.Nodes.Add(BaseNode)

        BaseNode = New TreeNode("Min. Code Len=" & tBenutzerVerwaltungMinCodeLen.ToString)
        BaseNode.ImageIndex = 4
        BaseNode.SelectedImageIndex = BaseNode.ImageIndex
        BaseNode.Tag = "MINCO"
        TreeView1.Nodes.Add(BaseNode)

        BaseNode = New TreeNode("Code expiration=" & tBenutzerVerwaltungCodeExpiration.ToString & " day(s)")
        BaseNode.ImageIndex = 0
        BaseNode.SelectedImageIndex = BaseNode.ImageIndex
        BaseNode.Tag = "CODEX"
        TreeView1.Nodes.Add(BaseNode)

        BaseNode = New TreeNode("Code complexity=" & tBenutzerVerwaltungCodeComplexity.ToString)
        BaseNode.ImageIndex = 4
        BaseNode.SelectedImageIndex = BaseNode.ImageIndex
        BaseNode.Tag = "CODCM"
        TreeView1.Nodes.Add(BaseNode)

        ' The "TOGGLE" Tag makes a click expand or collapse the node instead of editing it.
        BaseNode = New TreeNode("System Manager (Admin)")
        BaseNode.Tag = "TOGGLE"

        ChildNode = New TreeNode("Name=" & Benutzer(0, 0))
        ChildNode.ImageIndex = 2
        ChildNode.SelectedImageIndex = 2
        ChildNode.Tag = "ANAME"
        BaseNode.Nodes.Add(ChildNode)

        ' The admin code is never shown, only a fixed mask.
        ChildNode = New TreeNode("CODE=****")
        ChildNode.ImageIndex = 4
        ChildNode.SelectedImageIndex = 4
        ChildNode.Tag = "ACODE"
        BaseNode.Nodes.Add(ChildNode)

        ' The Tag "ASETUP" is matched as "ASETU" by the five-character dispatch, and clicking it
        ' expands this whole subtree.
        ChildNode = New TreeNode("SETUP")
        ChildNode.ImageIndex = 5
        ChildNode.SelectedImageIndex = 5
        ChildNode.Tag = "ASETUP"
        BaseNode.Nodes.Add(ChildNode)

        SubNode = New TreeNode("Sys.-Timer: " & tProjektSystemtakt.ToString & " ms")
        SubNode.ImageIndex = 0
        SubNode.SelectedImageIndex = SubNode.ImageIndex
        SubNode.Tag = "SYSTIMER"
        ChildNode.Nodes.Add(SubNode)

        SubNode = New TreeNode("Audio-Visual Notifications")
        ' Image 7 (check mark) means on and image 6 (cross) means off, as loaded in Form1_Load.
        ' The same convention holds for every switch node in this form.
        If tVisualNotificationsEnabled Then
            SubNode.ImageIndex = 7
        Else
            SubNode.ImageIndex = 6
        End If
        SubNode.SelectedImageIndex = SubNode.ImageIndex
        SubNode.Tag = "NOTIFICATION"
        ChildNode.Nodes.Add(SubNode)

        SubNode = New TreeNode("Sys.-Log")
        If tProjektSys_LOG <> 0 Then
            SubNode.ImageIndex = 7
        Else
            SubNode.ImageIndex = 6
        End If
        SubNode.SelectedImageIndex = SubNode.ImageIndex
        SubNode.Tag = "SYSLOG"
        ChildNode.Nodes.Add(SubNode)

        SubNode = New TreeNode("User-Log")
        If tProjektBedien_LOG <> 0 Then
            SubNode.ImageIndex = 7
        Else
            SubNode.ImageIndex = 6
        End If
        SubNode.SelectedImageIndex = SubNode.ImageIndex
        SubNode.Tag = "USERLOG"
        ChildNode.Nodes.Add(SubNode)

        ' The script and DRANETRA nodes both start from glbOnlineStatusFensterDa. Afterwards
        ' tmr_Tick drives the script node from frmDebug instead.
        scriptDebugNode = New TreeNode("Debug Script - TCP/IP")
        If glbOnlineStatusFensterDa Then
            scriptDebugNode.ImageIndex = 7
        Else
            scriptDebugNode.ImageIndex = 6
        End If
        scriptDebugNode.SelectedImageIndex = scriptDebugNode.ImageIndex
        scriptDebugNode.Tag = "DEBUGSCRIPT"
        ChildNode.Nodes.Add(scriptDebugNode)

        dranetraDebugNode = New TreeNode("Debug DRANETRA")
        If glbOnlineStatusFensterDa Then
            dranetraDebugNode.ImageIndex = 7
        Else
            dranetraDebugNode.ImageIndex = 6
        End If
        dranetraDebugNode.SelectedImageIndex = dranetraDebugNode.ImageIndex
        dranetraDebugNode.Tag = "DEBUGVKM"
        ChildNode.Nodes.Add(dranetraDebugNode)

        DDDebugNode = New TreeNode("Debug Database")
        If DebugSQL Then
            DDDebugNode.ImageIndex = 7
        Else
            DDDebugNode.ImageIndex = 6
        End If
        DDDebugNode.SelectedImageIndex = DDDebugNode.ImageIndex
        DDDebugNode.Tag = "DEBUGDD"
        ChildNode.Nodes.Add(DDDebugNode)

        ' The folder text may be Nothing, so it is trimmed only when present and otherwise the
        ' node gets an empty caption.
        sNodeText = String.Empty
        If Not tProjektRezeptOrdner Is Nothing Then sNodeText = tProjektRezeptOrdner.Trim
        ZweigNode = New TreeNode(sNodeText)
        ZweigNode.ImageIndex = 10
        ZweigNode.SelectedImageIndex = ZweigNode.ImageIndex
        ZweigNode.Tag = "REZEPTUR"
        ChildNode.Nodes.Add(ZweigNode)

        sNodeText = String.Empty
        If Not tProjektProtok6 Is Nothing Then sNodeText = tProjektProtok6.Trim
        ZweigNode = New TreeNode(sNodeText)
        ZweigNode.ImageIndex = 9
        ZweigNode.SelectedImageIndex = ZweigNode.ImageIndex
        ZweigNode.Tag = "PROTOKOLLIERUNG"
        ChildNode.Nodes.Add(ZweigNode)

        sNodeText = Nothing : SubNode = Nothing
        PrintNode = Nothing : ZweigNode = Nothing

        BaseNode.ImageIndex = 3
        BaseNode.SelectedImageIndex = 3
        TreeView1.Nodes.Add(BaseNode)

        ' Users are listed only when LDAP is off. Each user node starts empty and receives its
        ' children the first time it is clicked (the "BTOGG" case).
        If LDAP = False Then
            RechteNode = New TreeNode("User")
            RechteNode.Tag = "TOGGLE"
            RechteNode.ImageIndex = 3
            RechteNode.SelectedImageIndex = 3

            For f As Integer = 1 To 32
                ' Zero-pads the index to three digits, for example f = 7 gives "007" and f = 25
                ' gives "025". All per-user Tags rely on this fixed width.
                Dim Nummer$ = Microsoft.VisualBasic.Right("000" & f.ToString, 3)
                BaseNode = New TreeNode(Benutzer(f, 0))
                BaseNode.ImageIndex = 3
                BaseNode.SelectedImageIndex = 3
                BaseNode.Tag = "BTOGGLE-" & Nummer$
                RechteNode.Nodes.Add(BaseNode)
            Next
            TreeView1.Nodes.Add(RechteNode)
        End If

        TreeView1.EndUpdate()  ' enable window redrawing

        ' Refreshes the debug icons every 100 ms through tmr_Tick. The closing handler stops it.
        tmr = New System.Windows.Forms.Timer
        tmr.Interval = 100
        tmr.Enabled = True

        Dim t2 As Long = Environment.TickCount

    End Sub

    ''' <summary>
    ''' Routes a clicked node to its editor or toggle by the node's Tag. The first Select matches
    ''' the Tag's first five characters and the second matches full Tags without regard to case.
    ''' </summary>
    Private Sub TreeView1_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreeView1.AfterSelect

        ' Only mouse selections act. Programmatic SelectedNode changes in this handler report
        ' TreeViewAction.Unknown, so they do not re-enter the editors.
        If e.Action = TreeViewAction.ByMouse Then

            Dim aCode As String

            aCode = Convert.ToString(e.Node.Tag)
            If aCode = "" Then Exit Sub

            ' Five-character keys map longer Tags: "TOGGLE" to "TOGGL", "BTOGGLE-007" to "BTOGG",
            ' "ACCOUNTACTIV-007" to "ACCOU", and so on.
            Select Case Microsoft.VisualBasic.Left(aCode, 5)
                Case "HMI-#"
                    ' For the Tag "HMI-#12" this drops the five-character prefix and Val gives
                    ' index 12.
                    Dim Index As Integer = Val(Microsoft.VisualBasic.Right(aCode, Len(aCode) - 5))
                    Dim txt As String = Berechtigungen(Index)
                    Dim d As New frmAlpha
                    d.Zeichenfolge = txt
                    If d.ShowDialog = DialogResult.OK Then
                        If d.Zeichenfolge <> "" Then txt = d.Zeichenfolge
                        If txt <> "" Then
                            Berechtigungen(Index) = txt
                            ReplaceText_in_Node(aCode, txt)

                            ' A label is shown once under HMI-R and once per expanded user. Those
                            ' copies carry Tags such as "RIGHT003-12", so every user's copy of
                            ' right 12 is renamed too. Unbuilt user subtrees simply have no
                            ' matching node.
                            For f As Integer = 1 To 32
                                Dim Nummer$ = Microsoft.VisualBasic.Right("000" & f.ToString, 3)
                                Dim CODE$ = "RIGHT" & Nummer$ & "-" & Microsoft.VisualBasic.Right(aCode, Len(aCode) - 5)
                                ReplaceText_in_Node(CODE$, Berechtigungen(Index))
                            Next
                        End If
                    End If
                Case "TIME-"

                    ' frmNumerisch takes its start value and limits from the shared stfrmNumerisch
                    ' and returns the result there too. The instance d is only shown and disposed,
                    ' and sValue is read afterwards.
                    Dim txt As String = tBenutzerVerwaltungUserLoginTime.ToString
                    Dim d As New frmNumerisch
                    stfrmNumerisch.value = tBenutzerVerwaltungUserLoginTime
                    stfrmNumerisch.sValue = tBenutzerVerwaltungUserLoginTime.ToString
                    stfrmNumerisch.Komma = 0
                    stfrmNumerisch.MinWert = 0
                    stfrmNumerisch.sMinWert = "0"
                    stfrmNumerisch.MaxWert = 9999
                    stfrmNumerisch.sMaxWert = "9999"

                    Dim r As DialogResult = d.ShowDialog
                    d.Dispose()
                    ' On cancel the handler returns at once, so glbTV is not updated for this
                    ' click.
                    If r <> DialogResult.OK Then Return

                    If stfrmNumerisch.sValue <> "" Then txt = stfrmNumerisch.sValue
                    If txt <> "" Then
                        ' Val takes the leading number of the text, for example "30s" gives 30.
                        tBenutzerVerwaltungUserLoginTime = Val(txt)
                        ReplaceText_in_Node(aCode, "T=" & tBenutzerVerwaltungUserLoginTime.ToString & "s")
                    End If

                Case "MINCO"
                    ' A stored value below 1 is raised to 1 before the dialog opens, so the start
                    ' value lies inside the 1..12 range handed to the dialog.
                    If tBenutzerVerwaltungMinCodeLen < 1 Then tBenutzerVerwaltungMinCodeLen = 1
                    Dim txt As String = tBenutzerVerwaltungMinCodeLen.ToString
                    Dim d As New frmNumerisch
                    stfrmNumerisch.value = tBenutzerVerwaltungMinCodeLen
                    stfrmNumerisch.sValue = tBenutzerVerwaltungMinCodeLen.ToString
                    stfrmNumerisch.Komma = 0
                    stfrmNumerisch.MinWert = 1
                    stfrmNumerisch.sMinWert = "1"
                    stfrmNumerisch.MaxWert = 12
                    stfrmNumerisch.sMaxWert = "12"

                    Dim r As DialogResult = d.ShowDialog
                    d.Dispose()
                    If r <> DialogResult.OK Then Return

                    If stfrmNumerisch.sValue <> "" Then txt = stfrmNumerisch.sValue
                    If txt <> "" Then
                        tBenutzerVerwaltungMinCodeLen = Val(txt)
                        ReplaceText_in_Node(aCode, "Min. Code Len=" & tBenutzerVerwaltungMinCodeLen.ToString)
                    End If

                Case "CODEX"
                    ' Negative values are raised to 0, matching the 0..365 day range given to the
                    ' dialog.
                    If tBenutzerVerwaltungCodeExpiration < 0 Then tBenutzerVerwaltungCodeExpiration = 0
                    Dim txt As String = tBenutzerVerwaltungCodeExpiration.ToString
                    Dim d As New frmNumerisch
                    stfrmNumerisch.value = tBenutzerVerwaltungCodeExpiration
                    stfrmNumerisch.sValue = tBenutzerVerwaltungCodeExpiration.ToString
                    stfrmNumerisch.Komma = 0
                    stfrmNumerisch.MinWert = 0
                    stfrmNumerisch.sMinWert = "0"
                    stfrmNumerisch.MaxWert = 365
                    stfrmNumerisch.sMaxWert = "365"

                    Dim r As DialogResult = d.ShowDialog
                    d.Dispose()
                    If r <> DialogResult.OK Then Return

                    If stfrmNumerisch.sValue <> "" Then txt = stfrmNumerisch.sValue
                    If txt <> "" Then
                        tBenutzerVerwaltungCodeExpiration = Val(txt)
                        ReplaceText_in_Node(aCode, "Code expiration=" & tBenutzerVerwaltungCodeExpiration.ToString & " day(s)")
                    End If

                Case "CODCM"
                    ' Negative values are raised to 0, matching the 0..4 range given to the
                    ' dialog.
                    If tBenutzerVerwaltungCodeComplexity < 0 Then tBenutzerVerwaltungCodeComplexity = 0
                    Dim txt As String = tBenutzerVerwaltungCodeComplexity.ToString
                    Dim d As New frmNumerisch
                    stfrmNumerisch.value = tBenutzerVerwaltungCodeComplexity
                    stfrmNumerisch.sValue = tBenutzerVerwaltungCodeComplexity.ToString
                    stfrmNumerisch.Komma = 0
                    stfrmNumerisch.MinWert = 0
                    stfrmNumerisch.sMinWert = "0"
                    stfrmNumerisch.MaxWert = 4
                    stfrmNumerisch.sMaxWert = "4"

                    Dim r As DialogResult = d.ShowDialog
                    d.Dispose()
                    If r <> DialogResult.OK Then Return

                    If stfrmNumerisch.sValue <> "" Then txt = stfrmNumerisch.sValue
                    If txt <> "" Then
                        tBenutzerVerwaltungCodeComplexity = Val(txt)
                        ReplaceText_in_Node(aCode, "Code complexity=" & tBenutzerVerwaltungCodeComplexity.ToString)
                    End If

                ' The admin name is edited without the duplicate check used for the other users.
                ' An empty entry keeps the old name.
                Case "ANAME"
                    Dim txt As String = Benutzer(0, 0)
                    Dim d As New frmAlpha
                    d.Zeichenfolge = txt
                    If d.ShowDialog = DialogResult.OK Then
                        If d.Zeichenfolge <> "" Then txt = d.Zeichenfolge
                        If txt <> "" Then
                            Benutzer(0, 0) = txt
                            ReplaceText_in_Node(aCode, "Name=" & Benutzer(0, 0))
                        End If
                    End If
                    ' Selecting the parent lets a later click on the same node raise AfterSelect
                    ' again. This runs whether or not the dialog was confirmed.
                    TreeView1.SelectedNode = e.Node.Parent
                Case "ACODE"
                    Dim txt As String = Benutzer(0, 1)
                    ' The admin code is stored in Benutzer(0, 1) and written back on save. The
                    ' node still shows only a mask.
                    Dim d As New frmAlpha(txt, 12, True)
                    d.Zeichenfolge = txt
                    If d.ShowDialog = DialogResult.OK Then
                        If d.Zeichenfolge <> "" Then txt = d.Zeichenfolge
                        If txt <> "" Then
                            Benutzer(0, 1) = txt
                            ReplaceText_in_Node(aCode, "Code=****")
                        End If
                    End If
                    TreeView1.SelectedNode = e.Node.Parent

                Case "ASETU"

                    TreeView1.SelectedNode = e.Node.Parent
                    e.Node.ExpandAll()

                Case "TOGGL" : e.Node.Toggle()

                ' For the Tag "NAME-007", Mid from position 6 for three characters gives "007", so
                ' the index is 7.
                Case "NAME-"
                    Dim aktIndex As Integer = Val(Mid(aCode, 6, 3))

                    Dim txt As String = Benutzer(aktIndex, 0)
                    Dim d As New frmAlpha
                    d.Zeichenfolge = txt
                    If d.ShowDialog = DialogResult.OK Then
                        If d.Zeichenfolge <> "" Then txt = d.Zeichenfolge
                        If txt <> "" Then
                            ' The new name is rejected, without any message, when it equals
                            ' another entry's name (index 0 included) after trimming and ignoring
                            ' case. The entry's own index is skipped, so re-entering the same name
                            ' is allowed.
                            Dim ExistiertYa As Boolean = False
                            For f As Integer = 0 To 32
                                If f <> aktIndex Then
                                    If txt.Trim.ToLower = Benutzer(f, 0).Trim.ToLower Then
                                        ExistiertYa = True
                                        Exit For
                                    End If
                                End If
                            Next
                            If ExistiertYa = False Then
                                Benutzer(aktIndex, 0) = txt
                                ReplaceText_in_Node(aCode, "Name=" & Benutzer(aktIndex, 0))
                            End If
                        End If
                        ' glbTV still holds the node from the previous AfterSelect, because it is
                        ' reassigned only at the end of this handler, so this selects that node's
                        ' parent.
                        glbTV.Parent.TreeView.SelectedNode = glbTV.Parent
                    End If
                Case "CODE-"

                    Dim aktIndex As Integer = Val(Mid(aCode, 6, 3))

                    Dim txt As String = Benutzer(aktIndex, 1)
                    Dim d As New frmAlpha(txt, 12, True)
                    d.Zeichenfolge = txt
                    If d.ShowDialog = DialogResult.OK Then
                        If d.Zeichenfolge <> "" Then txt = d.Zeichenfolge
                        If txt <> "" Then
                            Benutzer(aktIndex, 1) = txt
                            ReplaceText_in_Node(aCode, "Code=****")
                        End If
                        glbTV.Parent.TreeView.SelectedNode = glbTV.Parent
                    End If
                ' Builds a user's children only on the first click, while the node is empty, and
                ' later clicks just expand it. For "BTOGGLE-007", InStr finds "-" at 8 and Right
                ' returns "007", so benIndex is 7.
                Case "BTOGG"
                    If e.Node.Nodes.Count = 0 Then
                        Dim Buchstabe As String = Microsoft.VisualBasic.Right("000" & Microsoft.VisualBasic.Right(aCode, Len(aCode) - InStr(aCode, "-")), 3)
                        Dim benIndex As Integer = Val(Buchstabe)

                        Dim ChildNode As TreeNode

                        ChildNode = New TreeNode("Name=" & Benutzer(Val(Buchstabe), 0))
                        ChildNode.ImageIndex = 2
                        ChildNode.SelectedImageIndex = ChildNode.ImageIndex
                        ChildNode.Tag = "NAME-" & Buchstabe
                        e.Node.Nodes.Add(ChildNode)

                        ChildNode = New TreeNode("Code=****")
                        ChildNode.ImageIndex = 4
                        ChildNode.SelectedImageIndex = ChildNode.ImageIndex
                        ChildNode.Tag = "CODE-" & Buchstabe
                        e.Node.Nodes.Add(ChildNode)

                        ' The three switch Tags end in "-" plus the padded index. ActEvents reads
                        ' the index from a fixed position behind each prefix.
                        ChildNode = New TreeNode("User-Account active")
                        If BenutzerAccountAktiv(benIndex) Then
                            ChildNode.ImageIndex = 7
                        Else
                            ChildNode.ImageIndex = 6
                        End If
                        ChildNode.SelectedImageIndex = ChildNode.ImageIndex
                        ChildNode.Tag = "ACCOUNTACTIV" & "-" & Buchstabe
                        e.Node.Nodes.Add(ChildNode)

                        ChildNode = New TreeNode("Allow Code change")
                        If BenutzerDarfCodeÄndern(benIndex) Then
                            ChildNode.ImageIndex = 7
                        Else
                            ChildNode.ImageIndex = 6
                        End If
                        ChildNode.SelectedImageIndex = ChildNode.ImageIndex
                        ChildNode.Tag = "CODECHANGING" & "-" & Buchstabe
                        e.Node.Nodes.Add(ChildNode)

                        ChildNode = New TreeNode("Allow Web-Remote Login")
                        If WebRemoteLoginAllowed(benIndex) Then
                            ChildNode.ImageIndex = 7
                        Else
                            ChildNode.ImageIndex = 6
                        End If
                        ChildNode.SelectedImageIndex = ChildNode.ImageIndex
                        ChildNode.Tag = "WEBREMOTE" & "-" & Buchstabe
                        e.Node.Nodes.Add(ChildNode)

                        ' The 32 rights are split into four groups of eight, and only the first
                        ' group is expanded.
                        Dim ZweigNode As TreeNode
                        ZweigNode = New TreeNode("HMI-R 1-8")
                        Dim RechteNode As TreeNode
                        For I As Integer = 1 To 8
                            RechteNode = New TreeNode(Berechtigungen(I))
                            If BenutzerRechte(benIndex, I) = False Then
                                RechteNode.ImageIndex = 6
                            Else
                                RechteNode.ImageIndex = 7
                            End If
                            RechteNode.SelectedImageIndex = RechteNode.ImageIndex
                            ' A Tag such as "RIGHT007-12": ActEvents reads the user from
                            ' characters 6..8 and the right from the text after the "-".
                            RechteNode.Tag = "RIGHT" & Buchstabe & "-" & I.ToString
                            ZweigNode.Nodes.Add(RechteNode)
                        Next
                        ZweigNode.Tag = "TOGGLE"
                        ZweigNode.ImageIndex = 8
                        ZweigNode.SelectedImageIndex = ZweigNode.ImageIndex
                        ZweigNode.ExpandAll()
                        e.Node.Nodes.Add(ZweigNode)

                        ZweigNode = New TreeNode("HMI-R 9-16")
                        For I As Integer = 9 To 16
                            RechteNode = New TreeNode(Berechtigungen(I))
                            If BenutzerRechte(benIndex, I) = False Then
                                RechteNode.ImageIndex = 6
                            Else
                                RechteNode.ImageIndex = 7
                            End If
                            RechteNode.SelectedImageIndex = RechteNode.ImageIndex
                            RechteNode.Tag = "RIGHT" & Buchstabe & "-" & I.ToString
                            ZweigNode.Nodes.Add(RechteNode)
                        Next
                        ZweigNode.Tag = "TOGGLE"
                        ZweigNode.ImageIndex = 8
                        ZweigNode.SelectedImageIndex = ZweigNode.ImageIndex
                        e.Node.Nodes.Add(ZweigNode)

                        ZweigNode = New TreeNode("HMI-R 17-24")
                        For I As Integer = 17 To 24
                            RechteNode = New TreeNode(Berechtigungen(I))
                            If BenutzerRechte(benIndex, I) = False Then
                                RechteNode.ImageIndex = 6
                            Else
                                RechteNode.ImageIndex = 7
                            End If
                            RechteNode.SelectedImageIndex = RechteNode.ImageIndex
                            RechteNode.Tag = "RIGHT" & Buchstabe & "-" & I.ToString
                            ZweigNode.Nodes.Add(RechteNode)
                        Next
                        ZweigNode.Tag = "TOGGLE"
                        ZweigNode.ImageIndex = 8
                        ZweigNode.SelectedImageIndex = ZweigNode.ImageIndex
                        e.Node.Nodes.Add(ZweigNode)

                        ZweigNode = New TreeNode("HMI-R 25-32")
                        For I As Integer = 25 To 32
                            RechteNode = New TreeNode(Berechtigungen(I))
                            If BenutzerRechte(benIndex, I) = False Then
                                RechteNode.ImageIndex = 6
                            Else
                                RechteNode.ImageIndex = 7
                            End If
                            RechteNode.SelectedImageIndex = RechteNode.ImageIndex
                            RechteNode.Tag = "RIGHT" & Buchstabe & "-" & I.ToString
                            ZweigNode.Nodes.Add(RechteNode)
                        Next
                        ZweigNode.Tag = "TOGGLE"
                        ZweigNode.ImageIndex = 8
                        ZweigNode.SelectedImageIndex = ZweigNode.ImageIndex
                        e.Node.Nodes.Add(ZweigNode)

                        e.Node.Expand()
                    End If
                    e.Node.Expand()
                ' Switch nodes toggle through ActEvents and then select their parent, so the next
                ' click on the same switch selects it again and toggles once more. The early exit
                ' skips the full-Tag checks.
                Case "RIGHT", "CODEC", "ACCOU", "WEBRE"
                    glbTV = e.Node
                    ActEvents(glbTV)
                    glbTV.Parent.TreeView.SelectedNode = glbTV.Parent
                    Exit Sub
            End Select

            ' Full-Tag settings. Tags already handled above, such as "HMI-#5", also reach this
            ' block but match none of its cases.
            Select Case True

                ' The system tick is stored only when IntegerTryParse accepts the text. Errors
                ' from the dialog are swallowed, and Finally disposes it on every path.
                Case String.Compare(aCode, "SYSTIMER", True) = 0
                    glbTV = e.Node

                    Dim d1 As frmNumerisch = Nothing
                    Try
                        d1 = New frmNumerisch()

                        stfrmNumerisch.value = tProjektSystemtakt
                        stfrmNumerisch.sValue = tProjektSystemtakt.ToString
                        stfrmNumerisch.Komma = 0
                        stfrmNumerisch.MinWert = 1
                        stfrmNumerisch.sMinWert = "1"

                        stfrmNumerisch.MaxWert = 999
                        stfrmNumerisch.sMaxWert = "999"

                        If d1.ShowDialog = DialogResult.OK Then
                            If stfrmNumerisch.sValue <> "" Then
                                Dim WriteBackValue As Integer

                                If (IntegerTryParse(stfrmNumerisch.sValue, WriteBackValue)) Then
                                    tProjektSystemtakt = WriteBackValue
                                    glbTV.Text = "Sys.-Timer: " & WriteBackValue.ToString & " ms"
                                End If
                            End If
                        End If
                    Catch
                    Finally
                        If Not d1 Is Nothing Then
                            d1.Dispose()
                            d1 = Nothing
                        End If
                    End Try

                    TreeView1.SelectedNode = glbTV.Parent
                Case String.Compare(aCode, "REZEPTUR", True) = 0
                    glbTV = e.Node

                    Dim d1 As frmAlpha = Nothing
                    Try
                        ' Unlike the name editors there is no empty-text guard here, so a
                        ' confirmed empty entry clears the recipe folder.
                        d1 = New frmAlpha(tProjektRezeptOrdner, 128)

                        If d1.ShowDialog = DialogResult.OK Then
                            tProjektRezeptOrdner = d1.Zeichenfolge
                            glbTV.Text = tProjektRezeptOrdner
                        End If
                    Catch
                    Finally
                        If Not d1 Is Nothing Then
                            d1.Dispose()
                            d1 = Nothing
                        End If
                    End Try

                    TreeView1.SelectedNode = glbTV.Parent

                Case String.Compare(aCode, "PROTOKOLLIERUNG", True) = 0
                    glbTV = e.Node

                    Dim d1 As frmAlpha = Nothing
                    Try
                        d1 = New frmAlpha(tProjektProtok6, 128)

                        If d1.ShowDialog = DialogResult.OK Then
                            tProjektProtok6 = d1.Zeichenfolge
                            glbTV.Text = tProjektProtok6
                        End If
                    Catch
                    Finally
                        If Not d1 Is Nothing Then
                            d1.Dispose()
                            d1 = Nothing
                        End If
                    End Try

                    TreeView1.SelectedNode = glbTV.Parent

                ' Turning the log off stores 0. Turning it back on stores Projekt.Sys_LOG_Backup,
                ' which Form1_Load raises from 0 to 1, so re-enabling never writes 0.
                Case String.Compare(aCode, "SYSLOG", True) = 0
                    glbTV = e.Node
                    If tProjektSys_LOG <> 0 Then
                        tProjektSys_LOG = 0
                        glbTV.ImageIndex = 6
                    Else
                        tProjektSys_LOG = Projekt.Sys_LOG_Backup
                        glbTV.ImageIndex = 7
                    End If
                    glbTV.SelectedImageIndex = glbTV.ImageIndex
                    TreeView1.SelectedNode = glbTV.Parent

                Case String.Compare(aCode, "USERLOG", True) = 0
                    glbTV = e.Node
                    If tProjektBedien_LOG <> 0 Then
                        tProjektBedien_LOG = 0
                        glbTV.ImageIndex = 6
                    Else
                        ' The user log has no backup value and is simply set to 1 when switched
                        ' on.
                        tProjektBedien_LOG = 1
                        glbTV.ImageIndex = 7
                    End If
                    glbTV.SelectedImageIndex = glbTV.ImageIndex
                    TreeView1.SelectedNode = glbTV.Parent

                ' Reuses the existing debug window when it exists. The check-mark icon set here is
                ' then kept in step by tmr_Tick.
                Case String.Compare(aCode, "DEBUGSCRIPT", True) = 0
                    glbTV = e.Node

                    Try
                        If Not frmDebug Is Nothing Then
                            ' If showing the kept window fails (for example, it has already been
                            ' disposed), a new window replaces it.
                            Try
                                frmDebug.Show()
                                frmDebug.BringToFront()
                            Catch
                                frmDebug = New frm_ScriptDebug()
                                frmDebug.Show()
                                frmDebug.BringToFront()
                            End Try
                        Else
                            frmDebug = New frm_ScriptDebug()
                            frmDebug.Show()
                            frmDebug.BringToFront()
                        End If
                        If glbTV.ImageIndex <> 7 Then
                            glbTV.ImageIndex = 7
                            glbTV.SelectedImageIndex = 7
                        End If

                    Catch
                    End Try

                    TreeView1.SelectedNode = glbTV.Parent

                ' When the status window is not flagged as open, the flag is set first and pending
                ' error flags of the status bar and of channels 0..9 are cleared before the window
                ' opens next to the desktop origin.
                Case String.Compare(aCode, "DEBUGVKM", True) = 0
                    glbTV = e.Node

                    Try
                        If glbOnlineStatusFensterDa Then
                            If glbTV.ImageIndex <> 7 Then
                                glbTV.ImageIndex = 7
                                glbTV.SelectedImageIndex = 7
                            End If
                        Else
                            glbOnlineStatusFensterDa = True
                            Dim w As New frmOnlineStatus
                            If Not fr Is Nothing Then fr.Statusleiste.FehlerStehtAn = False
                            For i As Integer = 0 To 9
                                Kanal_Info(i).FehlerStehtAn = False
                            Next
                            w.Show()
                            w.BringToFront()
                            w.Location = New Point(glb_DesktopX, glb_DesktopY + 2)

                            ' The cross icon set here is replaced by a check mark on the next
                            ' tmr_Tick, because glbOnlineStatusFensterDa is now True.
                            If glbTV.ImageIndex <> 6 Then
                                glbTV.ImageIndex = 6
                                glbTV.SelectedImageIndex = 6
                            End If
                        End If
                    Catch
                    End Try

                    TreeView1.SelectedNode = glbTV.Parent

                Case String.Compare(aCode, "DEBUGNMG", True) = 0
                    glbTV = e.Node

                    Try
                        If Not frmDebug Is Nothing Then
                            Try
                                frmDebug.Show()
                                frmDebug.BringToFront()
                            Catch
                                frmDebug = New frm_ScriptDebug()
                                frmDebug.Show()
                                frmDebug.BringToFront()
                            End Try
                        Else
                            frmDebug = New frm_ScriptDebug()
                            frmDebug.Show()
                            frmDebug.BringToFront()
                        End If
                        If glbTV.ImageIndex <> 7 Then
                            glbTV.ImageIndex = 7
                            glbTV.SelectedImageIndex = 7
                        End If

                    Catch
                    End Try

                    TreeView1.SelectedNode = glbTV.Parent

                Case String.Compare(aCode, "DEBUGTCP", True) = 0
                    glbTV = e.Node

                    Try

                        If Not frmDebug Is Nothing Then
                            Try
                                frmDebug.Show()
                                frmDebug.BringToFront()
                            Catch
                                frmDebug = New frm_ScriptDebug()
                                frmDebug.Show()
                                frmDebug.BringToFront()
                            End Try
                        Else
                            frmDebug = New frm_ScriptDebug()
                            frmDebug.Show()
                            frmDebug.BringToFront()
                        End If
                        If glbTV.ImageIndex <> 7 Then
                            glbTV.ImageIndex = 7
                            glbTV.SelectedImageIndex = 7
                        End If

                    Catch
                    End Try

                    TreeView1.SelectedNode = glbTV.Parent

                ' Toggles the staged notification flag only. The global VisualNotificationsEnabled
                ' changes only on a confirmed save.
                Case String.Compare(aCode, "NOTIFICATION", True) = 0
                    glbTV = e.Node
                    tVisualNotificationsEnabled = Not tVisualNotificationsEnabled
                    If tVisualNotificationsEnabled = True Then
                        glbTV.ImageIndex = 7
                    Else
                        glbTV.ImageIndex = 6
                    End If
                    glbTV.SelectedImageIndex = glbTV.ImageIndex
                    TreeView1.SelectedNode = glbTV.Parent

            End Select
        End If

        ' Runs for every selection, keyboard ones included, so a later Space key acts on whichever
        ' node is currently selected.
        glbTV = e.Node

    End Sub

    ''' <summary>
    ''' Flips the per-user value named by a switch node's Tag and sets its icon to match. The prefix
    ''' is compared at lengths 5, 13 and 10, so each Tag matches only the block whose prefix length
    ''' it has.
    ''' </summary>
    Private Sub ActEvents(ByVal glbtv As TreeNode)
        Try
            If Convert.ToString(glbtv.Tag) = "" Then
                Exit Sub
            Else
                Dim CODE As String = Convert.ToString(glbtv.Tag)
                CODE = CODE.ToUpper

                Select Case Microsoft.VisualBasic.Left(CODE, 5)
                    Case "RIGHT"
                        ' For "RIGHT007-12", Mid(6, 3) gives 7, and InStr finds "-" at 9 of 11
                        ' characters, so Right returns "12" and the right is 12.
                        Dim aktBen As Integer = Val(Mid(CODE, 6, 3))
                        Dim aktRecht As Integer = Val(Microsoft.VisualBasic.Right(CODE, Len(CODE) - InStr(CODE, "-")))
                        If BenutzerRechte(aktBen, aktRecht) = False Then
                            glbtv.ImageIndex = 7
                            BenutzerRechte(aktBen, aktRecht) = True
                        Else
                            glbtv.ImageIndex = 6
                            BenutzerRechte(aktBen, aktRecht) = False
                        End If
                        glbtv.SelectedImageIndex = glbtv.ImageIndex
                        Exit Sub
                End Select

                Select Case Microsoft.VisualBasic.Left(CODE, 13)
                    ' "CODECHANGING-" and "ACCOUNTACTIV-" are both 13 characters long, so the
                    ' padded user index starts at position 14.
                    Case "CODECHANGING" & "-"
                        Dim aktBen As Integer = Val(Mid(CODE, 14, 3))
                        BenutzerDarfCodeÄndern(aktBen) = Not BenutzerDarfCodeÄndern(aktBen)
                        If Not BenutzerDarfCodeÄndern(aktBen) Then
                            glbtv.ImageIndex = 6
                        Else
                            glbtv.ImageIndex = 7
                        End If
                        glbtv.SelectedImageIndex = glbtv.ImageIndex
                        Exit Sub
                    Case "ACCOUNTACTIV" & "-"
                        Dim aktBen As Integer = Val(Mid(CODE, 14, 3))
                        BenutzerAccountAktiv(aktBen) = Not BenutzerAccountAktiv(aktBen)
                        If Not BenutzerAccountAktiv(aktBen) Then
                            glbtv.ImageIndex = 6
                        Else
                            glbtv.ImageIndex = 7
                        End If
                        glbtv.SelectedImageIndex = glbtv.ImageIndex
                        Exit Sub
                End Select

                Select Case Microsoft.VisualBasic.Left(CODE, 10)
                    ' "WEBREMOTE-" is 10 characters long, so the padded index starts at position
                    ' 11.
                    Case "WEBREMOTE" & "-"

                        Dim aktBen As Integer = Val(Mid(CODE, 11, 3))
                        WebRemoteLoginAllowed(aktBen) = Not WebRemoteLoginAllowed(aktBen)
                        If Not WebRemoteLoginAllowed(aktBen) Then
                            glbtv.ImageIndex = 6
                        Else
                            glbtv.ImageIndex = 7
                        End If
                        glbtv.SelectedImageIndex = glbtv.ImageIndex
                        Exit Sub
                End Select
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub TreeView1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TreeView1.MouseDown
        ' A right-click returns without any effect.
        If e.Button = Windows.Forms.MouseButtons.Right Then Exit Sub
    End Sub

    Private Sub TreeView1_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles TreeView1.KeyDown
        ' Toggles the last selected node from the keyboard. ActEvents ignores nodes whose Tag is
        ' empty or is not a switch Tag.
        If e.KeyCode = Keys.Space Then ActEvents(glbTV)
    End Sub

    Private Sub TreeView1_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TreeView1.MouseUp
    End Sub

    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Notifications are muted while the form is open. The previous value is kept in
        ' oMeldesystem and restored on closing.
        If MouseUnsichtbar Then ShowCursor(0)

        oMeldesystem = Projekt.Melde
        Projekt.Melde = 0
        ' The insertion order fixes the icon indexes used throughout: 0 and 1 clock, 2 info, 3
        ' user, 4 key, 5 tool, 6 cross (off), 7 check (on), 8 paragraph, 9 logging, 10 recipe.
        MyImageList = New ImageList
        MyImageList.Images.Add(GetImageFromResource("SYSTEM_UHR.bmp"))
        MyImageList.Images.Add(GetImageFromResource("SYSTEM_UHR.bmp"))
        MyImageList.Images.Add(GetImageFromResource("SYSTEM_INFO.bmp"))
        MyImageList.Images.Add(GetImageFromResource("SYSTEM_BENUTZER.bmp"))
        MyImageList.Images.Add(GetImageFromResource("SYSTEM_KEY.PNG"))
        MyImageList.Images.Add(GetImageFromResource("SYSTEM_Werkzeug.PNG"))
        MyImageList.Images.Add(GetImageFromResource("SYSTEM_KREUZ.bmp"))
        MyImageList.Images.Add(GetImageFromResource("SYSTEM_HAKEN.bmp"))
        MyImageList.Images.Add(GetImageFromResource("SYSTEM_PARAGRAPH.bmp"))
        MyImageList.Images.Add(GetImageFromResource("SYSTEM_PROTOKOLLIERUNG.PNG"))
        MyImageList.Images.Add(GetImageFromResource("SYSTEM_REZEPTUR.PNG"))

        TreeView1.ImageList = MyImageList

        ' Staging copies, so edits stay local until the password-confirmed save.
        tBenutzerVerwaltungUserLoginTime = BenutzerVerwaltung.UserLoginTime
        tBenutzerVerwaltungMinCodeLen = BenutzerVerwaltung.MinCodeLen
        tBenutzerVerwaltungCodeExpiration = BenutzerVerwaltung.CodeExpiration
        tBenutzerVerwaltungCodeComplexity = BenutzerVerwaltung.CodeComplexity

        tProjektSystemtakt = Projekt.Systemtakt
        tProjektRezeptOrdner = Projekt.RezeptOrdner
        tProjektProtok6 = Projekt.Protok6
        tProjektSys_LOG = Projekt.Sys_LOG

        tProjektBedien_LOG = Projekt.Bedien_LOG

        ' A backup of 0 becomes 1, so the SYSLOG toggle always has a nonzero value for "on".
        If Projekt.Sys_LOG_Backup = 0 Then Projekt.Sys_LOG_Backup = 1
        tVisualNotificationsEnabled = VisualNotificationsEnabled

        Fill_TreeNode_with_Data()

        ' Keeps the form no wider than the primary screen.
        If Me.Width > Screen.PrimaryScreen.Bounds.Width Then Me.Width = Screen.PrimaryScreen.Bounds.Width

        SetIcon(Me)

    End Sub

    ''' <summary>
    ''' Sets NewText on every node whose Tag equals Nodetext exactly, down to four levels deep,
    ''' which is deep enough to reach the right nodes under User, then user, then group. The search
    ''' does not stop at the first match.
    ''' </summary>
    Public Sub ReplaceText_in_Node(ByVal Nodetext As String, ByVal NewText As String)
        For Each BaseNode As TreeNode In TreeView1.Nodes
            If Convert.ToString(BaseNode.Tag) = Nodetext Then BaseNode.Text = NewText
            If BaseNode.Nodes.Count > 0 Then
                For Each A1Channel As TreeNode In BaseNode.Nodes
                    If Convert.ToString(A1Channel.Tag) = Nodetext Then A1Channel.Text = NewText
                    If A1Channel.Nodes.Count > 0 Then
                        For Each A1Channel_Parameter As TreeNode In A1Channel.Nodes
                            If Convert.ToString(A1Channel_Parameter.Tag) = Nodetext Then A1Channel_Parameter.Text = NewText
                            If A1Channel_Parameter.Nodes.Count > 0 Then
                                For Each A1Channel_Parameter_Unterwert As TreeNode In A1Channel_Parameter.Nodes
                                    If Convert.ToString(A1Channel_Parameter_Unterwert.Tag) = Nodetext Then A1Channel_Parameter_Unterwert.Text = NewText
                                Next
                            End If
                        Next
                    End If
                Next
            End If
        Next
    End Sub

    ''' <summary>
    ''' Asks for the system password and, only if it passes, writes all staged values back and
    ''' saves. In every case it then restores Projekt.Melde, stops the timer and clears
    ''' FehlerStehtAnVeriegelung. e.Cancel is never set, so the form always closes.
    ''' </summary>
    Private Sub frmBenutzerverwaltung_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        Try
            ' The icons and nodes are cleared before the password prompt, so the tree is empty
            ' while it is shown.
            MyImageList.Images.Clear()
            TreeView1.Nodes.Clear()

            Dim DResult As DialogResult
            Dim d As frmAlphaCode
            Dim pwd As String = ""

            ' The prompt is shown with the admin name from this session, which may have been
            ' edited.
            d = New frmAlphaCode(Benutzer(0, 0), pwd)
            DResult = d.ShowDialog
            pwd = d.Passwort : d = Nothing

            If DResult = DialogResult.OK Then
                If pwd.Length > 0 Then
                    ' The password is checked before any staged value is written, so the check
                    ' runs against the state BenutzerVerwaltung holds at this moment. A failure
                    ' logs event 27 and shows the notice dialog in mode 1.
                    If BenutzerVerwaltung.SystemPasswortPrüfen(pwd) = False Then
                        SysLog(27, " ", 0, 0, BenutzerVerwaltung(0).Benutzername, "", "", "")
                        Dim f As New frmBenutzerverwaltungHinWeis
                        f.SetModus(1)
                        f.ShowDialog()
                        f.Dispose()
                        f = Nothing
                    Else
                        ' Copies every staged entry 0..32 back, including rights, flags, names and
                        ' codes. Row 0's rights are written from BenutzerRechte as well.
                        For i As Integer = 0 To 32
                            For y As Integer = 1 To 32
                                BenutzerVerwaltung(i)(y) = BenutzerRechte(i, y)
                            Next
                            BenutzerVerwaltung(i).BenutzerAccountAktiv = BenutzerAccountAktiv(i)
                            BenutzerVerwaltung(i).BenutzerDarfCodeÄndern = BenutzerDarfCodeÄndern(i)

                            BenutzerVerwaltung(i).WebRemoteLoginAllowed = WebRemoteLoginAllowed(i)

                            BenutzerVerwaltung(i).TaskManagerEnabled = TaskManagerEnabled(i)
                            BenutzerVerwaltung(i).TaskbarVisible = TaskbarVisible(i)
                            BenutzerVerwaltung(i).StartButtonVisible = StartButtonVisible(i)
                            BenutzerVerwaltung(i).DesktopIconsVisible = DesktopIconsVisible(i)

                            BenutzerVerwaltung(i).Benutzername = Benutzer(i, 0)
                            BenutzerVerwaltung(i).Passwort = Benutzer(i, 1)
                        Next

                        For i As Integer = 0 To 32
                            BenutzerVerwaltung.RechteBezeichnungen(i) = Berechtigungen(i)
                        Next

                        BenutzerVerwaltung.UserLoginTime = tBenutzerVerwaltungUserLoginTime
                        BenutzerVerwaltung.MinCodeLen = tBenutzerVerwaltungMinCodeLen
                        BenutzerVerwaltung.CodeExpiration = tBenutzerVerwaltungCodeExpiration : BenutzerVerwaltung.CodeComplexity = tBenutzerVerwaltungCodeComplexity

                        Projekt.Systemtakt = tProjektSystemtakt
                        Projekt.RezeptOrdner = tProjektRezeptOrdner
                        Projekt.Protok6 = tProjektProtok6
                        Projekt.Sys_LOG = tProjektSys_LOG
                        Projekt.Bedien_LOG = tProjektBedien_LOG
                        VisualNotificationsEnabled = tVisualNotificationsEnabled

                        ' Saving comes only after all staged values have been copied. Event 29 is
                        ' then logged with the admin name.
                        BenutzerVerwaltung.Speichern()

                        SysLog(29, " ", 0, 0, BenutzerVerwaltung(0).Benutzername, "", "", "")
                    End If
                Else
                    ' A confirmed but empty password is handled like a wrong one. Cancelling the
                    ' prompt saves nothing and logs nothing.
                    SysLog(27, " ", 0, 0, BenutzerVerwaltung(0).Benutzername, "", "", "")
                    Dim f As New frmBenutzerverwaltungHinWeis
                    f.SetModus(1)
                    f.ShowDialog()
                    f.Dispose()
                    f = Nothing
                End If
            End If
        Catch ex As Exception
            ' Any error during the check or the save is shown to the user, and the restore steps
            ' below still run.
            MessageBox.Show(ex.Message)
        End Try

        ' These restores run on every path, success, failure, cancel or error, because they sit
        ' outside the Try block.
        Projekt.Melde = oMeldesystem
        If Not tmr Is Nothing Then
            tmr.Enabled = False
        End If

        FehlerStehtAnVeriegelung = False

    End Sub

    ''' <summary>
    ''' Syncs each debug node's icon with its global state (check mark when on, cross when off), and
    ''' writes the icon only when it differs so the tree is not redrawn on every tick.
    ''' </summary>
    Private Sub tmr_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tmr.Tick
        If Not scriptDebugNode Is Nothing Then
            Try
                ' The script node is on only while a frmDebug instance exists and is visible.
                If frmDebug Is Nothing Then
                    If scriptDebugNode.ImageIndex <> 6 Then
                        scriptDebugNode.ImageIndex = 6
                        scriptDebugNode.SelectedImageIndex = 6
                    End If
                Else
                    If frmDebug.Visible Then
                        If scriptDebugNode.ImageIndex <> 7 Then
                            scriptDebugNode.ImageIndex = 7
                            scriptDebugNode.SelectedImageIndex = 7
                        End If
                    Else
                        If scriptDebugNode.ImageIndex <> 6 Then
                            scriptDebugNode.ImageIndex = 6
                            scriptDebugNode.SelectedImageIndex = 6
                        End If
                    End If
                End If
            Catch
                ' If reading frmDebug fails (for example, it has already been disposed), the node
                ' shows as off.
                If scriptDebugNode.ImageIndex <> 6 Then
                    scriptDebugNode.ImageIndex = 6
                    scriptDebugNode.SelectedImageIndex = 6
                End If
            End Try
        End If

        If Not dranetraDebugNode Is Nothing Then
            ' The DRANETRA node follows glbOnlineStatusFensterDa, which the DEBUGVKM case sets
            ' when it opens the status window.
            If glbOnlineStatusFensterDa Then
                If dranetraDebugNode.ImageIndex <> 7 Then
                    dranetraDebugNode.ImageIndex = 7
                    dranetraDebugNode.SelectedImageIndex = 7
                End If
            Else
                If dranetraDebugNode.ImageIndex <> 6 Then
                    dranetraDebugNode.ImageIndex = 6
                    dranetraDebugNode.SelectedImageIndex = 6
                End If
            End If
        End If

        If Not DDDebugNode Is Nothing Then
            If DebugSQL Then
                If DDDebugNode.ImageIndex <> 7 Then
                    DDDebugNode.ImageIndex = 7
                    DDDebugNode.SelectedImageIndex = 7
                End If
            Else
                If DDDebugNode.ImageIndex <> 6 Then
                    DDDebugNode.ImageIndex = 6
                    DDDebugNode.SelectedImageIndex = 6
                End If
            End If
        End If

        If Not LORBEVEXDebugNode Is Nothing Then
            If DebugModem Then
                If LORBEVEXDebugNode.ImageIndex <> 7 Then
                    LORBEVEXDebugNode.ImageIndex = 7
                    LORBEVEXDebugNode.SelectedImageIndex = 7
                End If
            Else
                If LORBEVEXDebugNode.ImageIndex <> 6 Then
                    LORBEVEXDebugNode.ImageIndex = 6
                    LORBEVEXDebugNode.SelectedImageIndex = 6
                End If
            End If
        End If

        If Not TCPDebugNode Is Nothing Then
            If DebugTCP Then
                If TCPDebugNode.ImageIndex <> 7 Then
                    TCPDebugNode.ImageIndex = 7
                    TCPDebugNode.SelectedImageIndex = 7
                End If
            Else
                If TCPDebugNode.ImageIndex <> 6 Then
                    TCPDebugNode.ImageIndex = 6
                    TCPDebugNode.SelectedImageIndex = 6
                End If
            End If
        End If
    End Sub
End Class
