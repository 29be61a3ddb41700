''' <summary>
''' Shows a small always-on-top window with two lists: a status list rebuilt from global program
''' state and a message list fed from the shared DRANETRAMeldungen queue. Load disables the status
''' bar, sizes the window and places it at the desktop origin globals, fills both lists and starts
''' Timer1. Each tick refills both lists and reapplies topmost placement, and the window closes
''' itself after a fixed number of ticks. Closing and Closed stop the timer, and Closed also
''' re-enables the status bar and clears glbOnlineStatusFensterDa. The checkbox links DebugKanal and
''' DebugMode to the window height, and selecting a line shows it in a message box.
''' </summary>
Public Class frmOnlineStatus

    ''' <summary>
    ''' Holds the last free-memory text written by GetAvailablePhysicalMemory, so MakeStatus can
    ''' still show it on calls where it does not query memory.
    ''' </summary>
    Dim strMem As String = ""

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    ''' <summary>
    ''' Stopping the timer here means no tick rebuilds the lists while the form is closing.
    ''' </summary>
    Private Sub frmOnlineStatus_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Timer1.Enabled = False
    End Sub

    Private Sub frmOnlineStatus_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            StaTUSleisteEnable(False)   ' das Fenster steht oben links, wo die Statusleiste liegt
            ' The starting height depends on whether messages are already waiting: 230 leaves room
            ' for the message list, and 120 hides it.
            If DRANETRAMeldungen.Count > 0 Then
                lBoxMeldungen.Visible = True
                Me.Height = 230
            Else
                lBoxMeldungen.Visible = False
                Me.Height = 120
            End If

            Call Addmeldungen()
            Call MakeStatus()
            Dim BPBreite As Integer = glb_DesktopW
            Dim BPHöhe As Integer = glb_DesktopH
            ' Only portrait desktops (height greater than width) change the width, which becomes
            ' the desktop width capped at 240. For example, a 320x480 desktop gives 240 and a
            ' 200x300 desktop gives 200. Landscape keeps the designer width.
            If BPHöhe > BPBreite Then
                'Portrait
                Me.Width = BPBreite
                If (Me.Width > 240) Then
                    Me.Width = 240
                End If
                lBoxMeldungen.Width = Me.Width
                lboxStatus.Width = Me.Width
                CheckBox1.Left = Me.Width - CheckBox1.Width
            End If

            Me.Left = glb_DesktopX
            Me.Top = glb_DesktopY
            ' Reapplies topmost placement at the window's current Left and Top, with zero passed
            ' for both size arguments.
            ModAPIWrapper.SetActiveWindowPos(ModAPIWrapper.GetHwnd(Me), ModAPIWrapper.HWND_TOPMOST, Me.Left, Me.Top, 0, 0, 67)
            ' If this changes CheckBox1's state, its handler sets the height and message-list
            ' visibility again from DebugKanal, overriding the choice made above.
            CheckBox1.Checked = DebugKanal

            ' The timer starts only after the lists are filled and the window is placed.
            Timer1.Enabled = True
            [Global].SetIcon(Me)
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Empties the shared queue into lBoxMeldungen while holding a lock on the queue object, so
    ''' other code that locks the same object cannot change it during the drain.
    ''' </summary>
    Sub Addmeldungen()
        Try
            SyncLock DRANETRAMeldungen
                If DRANETRAMeldungen Is Nothing Then
                    Exit Sub
                End If
                ' Newest messages go on top and the oldest are dropped from the bottom, keeping at
                ' most MaxDRANETRAMeldungen entries. Resize raises that limit to at least 1.
                While DRANETRAMeldungen.Count > 0
                    Dim a As String = ""
                    ' Each message is dequeued and so appears only once. For example, with A, B, C
                    ' queued and a limit of 2, the list ends as C, B.
                    a = DRANETRAMeldungen.Dequeue.ToString
                    lBoxMeldungen.Items.Insert(0, a)
                    If lBoxMeldungen.Items.Count > MaxDRANETRAMeldungen Then
                        lBoxMeldungen.Items.RemoveAt(lBoxMeldungen.Items.Count - 1)
                    End If
                End While
            End SyncLock
        Catch
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Clears lboxStatus and rebuilds it on every call. The order is: the main line, then script,
    ''' FB, picture, web and SNMP lines appended below it. Channel lines and the TCP line are
    ''' inserted at index 0, so they end up above the main line.
    ''' </summary>
    Public Sub MakeStatus()

        Try
            Dim s As String = ""
            Dim lngMem As Double
            lboxStatus.Items.Clear()
            ' This line must start with "CALROZO(". Selecting a line with that prefix runs a garbage
            ' collection instead of opening a message box.
            s = "CALROZO(" & CALROZO_Zyklus.ToString & ") " & m_MainTickTime.ToString & "ms "
            If MN2 Then
                s &= " Online"
            Else
                s &= " Offline"
            End If
            ' This Static counter keeps its value across calls, so memory is queried on the first
            ' call and then on every 30th call. Call 1 queries, calls 2 to 30 reuse strMem, and
            ' call 31 queries again.
            Static memcount As Integer = 1
            memcount -= 1
            If memcount < 1 Then
                lngMem = ModAPIWrapper.GetAvailablePhysicalMemory(strMem)
                memcount = 30
            End If
            s &= ", " & strMem & " Free "
            s &= ", " & Format(Date.Now, "HH:mm:ss")
            lboxStatus.Items.Add(s)
            s = ""

            ' The script error line is added just above the script line. It stays until
            ' m_ScriptError is cleared, for example when the user selects a non-main status line.
            If Projekt.Scripte > 0 Then
                s = Projekt.Scripte.ToString _
                    & " " & ModGlobal.ProductName
                If ScriptEngine_Threaded Then s &= " [TH]"
                s &= " Basic (" & glbScriptRuns.ToString & ") " & m_ScriptStatus


                If m_ScriptError <> "" Then
                    lboxStatus.Items.Add(m_ScriptError)
                End If
                lboxStatus.Items.Add(s)

            End If

            ' When FB_ErrorText is set it replaces the count and timing text. A working time of 0
            ' or less is shown as "< 1 ms".
            If Projekt.FB <> eFBArt.no Then
                Dim sFB As String = ""
                If FB_ErrorText.Length > 0 Then
                    sFB = FB_ErrorText

                Else
                    If GetFB_Count > 0 Then

                        sFB = GetFB_Count.ToString & " FB run "

                        If FB_Threaded Then sFB &= "[TH] "
                        Dim ticks As Integer = GetFB_WorkingTime
                        If ticks > 0 Then
                            sFB &= ticks.ToString & " ms"
                        Else
                            sFB &= "< 1 ms"
                        End If
                    Else
                        sFB = "NO FB running"
                    End If
                End If


                lboxStatus.Items.Add(sFB)
            Else


            End If

            If MN2 Then
                ' There are nine channels, indices 0 to 8. A channel is shown only if it is
                ' configured and has jobs, and its label is 1-based, for example index 0 gives
                ' "DRANETRA 1".
                For i As Int16 = 0 To 8
                    Dim kanalNr As Int16 = Projekt.Kanal(i, 0)
                    If kanalNr <> 0 And Kanal_Info(i).AnzahlAufträge > 0 Then
                        Dim ch_alias As String = ""
                        s = ""
                        ' The alias prefix is added only when the trimmed alias is not empty.
                        If Projekt.Channel_Alias_Names(i) IsNot Nothing Then
                            ch_alias = Projekt.Channel_Alias_Names(i).Trim
                            If ch_alias.Length > 0 Then
                                s = ch_alias & " "
                            End If
                        End If
                        s &= "DRANETRA " & (i + 1).ToString _
                            & " (" & Kanal_Info(i).GuteAufträge.ToString _
                            & ":" & Kanal_Info(i).SchlechteAufträge.ToString & ")"
                        If Schreibauftrag(i).Count > 0 Then
                            s &= " Schr:" & Schreibauftrag(i).Count.ToString
                        End If
                        ' The cycle time is divided by 1000 and shown with three decimals, so 1234
                        ' becomes 1.234 (the decimal mark follows the current culture).
                        s &= " Zykl=" & Format(Kanal_Info(i).VDFKomplettBearbeitenZeit2 / 1000, "0.000")
                        ' The version text is upper-cased and a fixed token in it is replaced with
                        ' the product name. If reading the version throws, only this part is left
                        ' out of the line.
                        Try
                            s &= " " & Replace(RemoteKanal(i).DRANETRA_Version.ToUpper(), "LANNETEC", ModGlobal.ProductName)
                        Catch
                        End Try
                        ' Channel lines go above the first line, so "CALROZO(" is not always at index
                        ' 0. The selection handler matches by text, not by position.
                        lboxStatus.Items.Insert(0, s)
                    End If
                Next
            End If


            Dim nrscr As Integer = [Global].GetSymbolFromCacheCount()

            ' The cache memory is shown in KB using integer division, so 5000 bytes shows as 4kb.
            s = "Curr.Pic = " & ModGlobal.Projekt.AktuellBildnr.ToString
            If nrscr > 0 Then
                s &= " , " & [Global].GetSymbolFromCacheCount().ToString & " Symb(" & (([Global].GetSymbolCacheMemory \ 1024)).ToString & "kb)"
            End If
            s &= ", " & Format(Date.Now, "dd.MM.yy")
            lboxStatus.Items.Add(s)

            If Projekt.TCPIP_Server <> 0 Then
                s = "TCP-Server: (" & TCP_Server_AufträgeLesen.ToString & "/" _
                    & TCP_Server_AufträgeSchreiben.ToString & ")"
                ' Because this line is inserted at index 0 after the channel loop, the TCP line
                ' sits at the very top.
                lboxStatus.Items.Insert(0, s)
            End If

            If Projekt.HTML <> 0 Then
                Dim sessions As Int32 = 0
                If wsServer IsNot Nothing Then
                    sessions = wsServer.GetActiveSessions()
                End If
                ' Only a count of exactly 1 uses the singular "Client".
                If sessions = 1 Then
                    lboxStatus.Items.Add("Web-Remote-Server: " _
                                         & (sessions).ToString & " Web-Remote-Client connected")
                Else
                    lboxStatus.Items.Add("Web-Remote-Server: " _
                                         & (sessions).ToString & " Web-Remote-Clients connected")

                End If
            End If

            If Projekt.SNMP_Server <> 0 Then
                ' When both SNMP counters are zero the line reads "started"; otherwise it shows
                ' the read and write counts.
                If SNMP_Server_Aufträge_Read = 0 AndAlso SNMP_Server_Aufträge_Write = 0 Then
                    lboxStatus.Items.Add("SNMP-Server started")
                Else
                    lboxStatus.Items.Add("SNMP-Server: (" & SNMP_Server_Aufträge_Read.ToString & "/" _
                                             & SNMP_Server_Aufträge_Write.ToString & ")")
                End If
            End If

        Catch ex As System.Exception
            ' Lines added before the exception stay in the list, and the exception text is not
            ' shown.
            Dim s As String = ex.ToString
        Finally

        End Try

    End Sub

    Private Sub Timer1_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        Static TopCount As Integer = 0
        Try
            Call Addmeldungen()
            Call MakeStatus()
            ' Topmost placement is reapplied only while the left mouse button is not held down.
            If System.Windows.Forms.Control.MouseButtons <> Windows.Forms.MouseButtons.Left Then
                ModAPIWrapper.SetActiveWindowPos(ModAPIWrapper.GetHwnd(Me), ModAPIWrapper.HWND_TOPMOST, Me.Left, Me.Top, 0, 0, 67)
            End If
            TopCount += 1
            ' The window closes itself on the 3601st tick. The counter is reset and the timer
            ' stopped before Close.
            If TopCount > 3600 Then
                TopCount = 0
                Timer1.Enabled = False
                Me.Close()
            End If
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' DebugKanal and DebugMode both follow the checkbox, and the message list with the taller
    ''' height is shown only while it is checked.
    ''' </summary>
    Private Sub CheckBox1_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBox1.CheckStateChanged
        DebugKanal = CheckBox1.Checked
        DebugMode = DebugKanal
        If Not DebugKanal Then
            Me.Height = 120
            lBoxMeldungen.Visible = False
        Else
            lBoxMeldungen.Visible = True
            Me.Height = 230

        End If
    End Sub

    ''' <summary>
    ''' Layout puts CheckBox1 at the right edge, aligned with the bottom of lboxStatus, with Button1
    ''' one pixel above it. The message list takes the height minus 100, so a height of 230 gives
    ''' 130.
    ''' </summary>
    Private Sub frmOnlineStatus_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        Try
            lBoxMeldungen.Width = Me.Width - 10
            lboxStatus.Width = Me.Width - 10
            lboxStatus.Height = 93
            lBoxMeldungen.Height = Me.Height - 100
            lBoxMeldungen.Top = 85
            CheckBox1.Left = Me.Width - CheckBox1.Width

            CheckBox1.Top = lboxStatus.Top + lboxStatus.Height - CheckBox1.Height
            Button1.Top = CheckBox1.Top - Button1.Height - 1
            Button1.Left = CheckBox1.Left
        Catch
        End Try
        ' This clamp sits outside the Try, so it runs even when the layout code throws.
        If MaxDRANETRAMeldungen < 1 Then
            MaxDRANETRAMeldungen = 1
        End If
    End Sub

    ''' <summary>
    ''' Undoes what Load set up: the status bar comes back and the global open flag is cleared.
    ''' </summary>
    Private Sub frmOnlineStatus_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        FehlerStehtAnVeriegelung = False
        Timer1.Enabled = False
        glbOnlineStatusFensterDa = False
        StaTUSleisteEnable(True)
    End Sub

    Private Sub lboxStatus_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lboxStatus.SelectedIndexChanged
        Try
            If lboxStatus.SelectedIndex < 0 Then
                Exit Sub
            End If

            Dim a As String = lboxStatus.SelectedItem.ToString
            If Strings.Left(a, 8) = "CALROZO(" Then
                GC.Collect()
                Exit Sub
            End If

            MsgBox(a, MsgBoxStyle.Information, "Info")
            ' Clearing the error here removes the error line on the next MakeStatus, whichever
            ' non-main line was selected.
            ModGlobal.m_ScriptError = ""

        Catch ex As Exception

        End Try

    End Sub

    Private Sub lBoxMeldungen_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lBoxMeldungen.SelectedIndexChanged
        If lBoxMeldungen.SelectedIndex < 0 Then
            Exit Sub
        End If
        Dim a As String = lBoxMeldungen.SelectedItem.ToString
        MsgBox(a, MsgBoxStyle.Information, "Info")
    End Sub

    Private Sub frmOnlineStatus_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Click
        ' Clears only the displayed messages; the queue itself is not touched.
        lBoxMeldungen.Items.Clear()

    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Try
            ' A new debug window is always created. Any window already referenced is closed first,
            ' so this path keeps at most one open.
            If frmDebug Is Nothing Then
                frmDebug = New frm_ScriptDebug

            Else
                frmDebug.Close()
                frmDebug = New frm_ScriptDebug
            End If

            frmDebug.Show()
            frmDebug.BringToFront()
        Catch ex As Exception
            Dim a As String = "1"
            a = ex.ToString
            MsgBox("error Open " & ModGlobal.ProductName & " Basic Debug Window" & vbNewLine & a.ToString)
        End Try
    End Sub

End Class
