' Windows Forms front end that takes a host, REST port and token and starts a background thread
' (HTTPClientHandler) for HTTPS calls, with a DevExpress tree list for scan nodes. Connection
' values come from the command line at load and from the text boxes when Connect is pressed. They
' are copied into form fields before the thread starts. Code running off the UI thread reaches the
' controls through helpers that re-enter themselves with Invoke. Rescans are handed over as
' Auftrag objects in a lock-guarded queue. Connect and form closing stop a running worker the same
' way: set a flag, wait briefly, then abort.
Imports DevExpress.XtraTreeList
Imports DevExpress.XtraTreeList.Columns
Imports DevExpress.XtraTreeList.Nodes
Imports System.ComponentModel
Imports System.Net.Http
Imports System.Net.Security
Imports System.Security.Cryptography.X509Certificates
Imports System.Threading

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class frm_main
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Set when the form is closing; kept apart from beendenFlagHTTP, which only asks the HTTP
    ''' worker to stop.
    ''' </summary>
    Dim beendenFlag As Boolean = False
    ''' <summary>
    ''' Stop request for the HTTP worker; set by Connect and by closing, and cleared again just
    ''' before a new worker starts.
    ''' </summary>
    Dim beendenFlagHTTP As Boolean = False
    Dim ProjectPath As String = ""
    ''' <summary>
    ''' Starts from the saved setting, then may be replaced by the IP command-line argument and by
    ''' TB_IP when Connect is pressed.
    ''' </summary>
    Dim IP As String = My.Settings.IP
    ''' <summary>
    ''' Default 443, replaced by a port given in the IP argument or by the REST port text box.
    ''' </summary>
    Dim PortREST As Integer = 443
    Dim PortMQTT As Integer = 8883
    Dim Token As String = ""
    Dim ScanDevices As Boolean = False
    Dim ScanServices As Boolean = False
    Dim WaitTime As Integer = 500 'wait for time between Http calls
    Dim scanIsImported As Boolean
    Dim HTTPThread As Thread
    ''' <summary>
    ''' Polled by the stop loops in Connect and closing; while it stays True they keep waiting until
    ''' their timeout.
    ''' </summary>
    Dim HTTPThreadActive As Boolean = False
    ''' <summary>
    ''' Jobs for the worker; every access goes through SyncLock on AuftragsQLock so UI and worker
    ''' threads do not touch it at once.
    ''' </summary>
    Dim AuftragsQ As Queue(Of Auftrag) = New Queue(Of Auftrag)
    Dim AuftragsQLock As Object = New Object()
    ''' <summary>
    ''' Channel number taken from the first command-line argument when it is numeric, otherwise 1.
    ''' </summary>
    Dim VDF_Kanal As Integer = 1

    Private components As System.ComponentModel.IContainer

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub B_Connect_Click(sender As Object, e As EventArgs) Handles B_Connect.Click

        Dim portValue As Integer
        ' The port is checked first, so an invalid entry exits before the tree is cleared or a
        ' running worker is stopped.
        If Not Integer.TryParse(TB_Port_REST.Text, portValue) Then
            System.Windows.Forms.MessageBox.Show("Invalid REST port: " & TB_Port_REST.Text)
            Exit Sub
        End If

        TreeList1.Nodes.Clear()
        ProgressBar1.Visible = True
        L_Progress.Visible = True

        'wurde der Worker Thread bereits gestartet? Wenn ja beenden
        If HTTPThreadActive = True Then
            beendenFlagHTTP = True
            ' 1,5 Sekunden warten, bis der Thread beendet ist, dann erzwingen
            Dim start As DateTime = DateTime.Now
            ' Busy-waits on the flag; if it is still True after 1500 ms the thread is aborted and
            ' the restart continues anyway.
            While HTTPThreadActive

                If (DateTime.Now - start).TotalMilliseconds > 1500 Then
                    HTTPThread.Abort()
                    Exit While
                End If
            End While

        End If

        'noch gestoppt es eben und somit Reinitialisierungen durchführen und neustarten

        IP = TB_IP.Text
        ' Inputs are copied into fields before the thread is created, so the new worker uses the
        ' values of this click.
        PortREST = portValue
        Token = TB_Token.Text
        ScanDevices = CB_scanDevices.Checked
        ScanServices = CB_scan_Services.Checked


        'Worker-Thread-Parameter ins Referenzschieben
        HTTPThread = New Thread(AddressOf HTTPClientHandler)

        ' Both flags are reset before Start so the new worker is not told to stop by the request
        ' meant for the old one.
        beendenFlagHTTP = False
        HTTPThreadActive = False

        ' Thread starten
        HTTPThread.Start()

    End Sub

    Private Sub setConnectionStatus(connected As Boolean)
        ' Safe to call from the worker: off the UI thread it re-invokes itself, and the UI branch
        ' swaps the button image and shows Rescan and export only while connected.
        If InvokeRequired Then
            Invoke(New Action(Of Boolean)(AddressOf setConnectionStatus), connected)
        Else
            If connected = True Then
                B_Connect.Image = My.Resources.Resources.Style_4_Grün_32px
                B_Rescan.Visible = True
                B_exportScan.Visible = True
            Else
                B_Connect.Image = My.Resources.Resources.Style_4_Rot_32px
                B_Rescan.Visible = False
                B_exportScan.Visible = False
            End If
        End If
    End Sub
    Private Sub writeDebug(text As String)
        If InvokeRequired Then
            Invoke(New Action(Of String)(AddressOf writeDebug), text)
        Else
            TB_Debug.AppendText(text)
        End If
    End Sub
    ''' <summary>
    ''' min and max default to -1, which leaves the bar's bounds unchanged; only positive values are
    ''' applied.
    ''' </summary>
    Private Sub PBChange(value As Integer, Optional min As Integer = -1, Optional max As Integer = -1)
        If InvokeRequired Then
            Invoke(New Action(Of Integer, Integer, Integer)(AddressOf PBChange), value, min, max)
        Else

            ProgressBar1.Value = value
            L_Progress.Text = value & "/" & max
            If min > 0 AndAlso ProgressBar1.Minimum <> min Then
                ProgressBar1.Minimum = min
            End If
            If max > 0 AndAlso ProgressBar1.Maximum <> max Then
                ProgressBar1.Maximum = max
            End If
        End If
    End Sub
    ''' <summary>
    ''' Counts one finished step; when Value reaches Maximum - 1 the bar hides and the label reports
    ''' completion, e.g. Maximum 10 finishes at value 9 and reports 10 zones.
    ''' </summary>
    Private Sub PBAdd()
        If InvokeRequired Then
            Invoke(Sub()
                       ProgressBar1.Value += 1
                       L_Progress.Text = ProgressBar1.Value & "/" & ProgressBar1.Maximum

                       If ProgressBar1.Value = (ProgressBar1.Maximum - 1) Then
                           ProgressBar1.Visible = False
                           L_Progress.Visible = False
                           L_CurrentScan.Text = "Current scan: " & vbCrLf & "       DONE - " & ProgressBar1.Maximum & " Zones found"
                       End If
                   End Sub)
        Else
            ProgressBar1.Value += 1

            If ProgressBar1.Value = (ProgressBar1.Maximum - 1) Then
                ProgressBar1.Visible = False
                L_Progress.Visible = False
                L_CurrentScan.Text = "Current scan: DONE - " & ProgressBar1.Maximum & " Zones found"
            End If
        End If
    End Sub

    ''' <summary>
    ''' Writes issuer, subject, thumbprint and policy errors to the debug box, then accepts the
    ''' certificate only when there are no SSL policy errors.
    ''' </summary>
    Private Function CertValidation(requestMessage As HttpRequestMessage, certificate As X509Certificate2, chain As X509Chain,
            sslErrors As SslPolicyErrors) As Boolean

        Dim certData As String = "TLS certificate:" & vbNewLine & certificate.Issuer & vbNewLine & certificate.Subject & vbNewLine & certificate.Thumbprint & vbNewLine & "Cert Errors: " & sslErrors.ToString
        writeDebug(certData)

        Return sslErrors = SslPolicyErrors.None

    End Function

    ''' <summary>
    ''' Same stop sequence as Connect but waiting up to 2000 ms; the form stays open until the loop
    ''' ends.
    ''' </summary>
    Private Sub Form1_Closing(sender As Object, e As CancelEventArgs) Handles MyBase.Closing
        'Windows beenden anstoßen?
        beendenFlag = True

        'wurde der Worker Thread bereits gestartet?
        If HTTPThreadActive = True Then
            beendenFlagHTTP = True
            Dim start As DateTime = DateTime.Now
            While HTTPThreadActive

                If (DateTime.Now - start).TotalMilliseconds > 2000 Then
                    HTTPThread.Abort()
                    Exit While
                End If
            End While

        End If

    End Sub

    ''' <summary>
    ''' The complete-scan box drives both the device and the service check boxes.
    ''' </summary>
    Private Sub CB_completeScan_CheckedChanged(sender As Object, e As EventArgs) Handles CB_completeScan.CheckedChanged

        CB_scanDevices.Checked = CB_completeScan.Checked
        CB_scan_Services.Checked = CB_completeScan.Checked

    End Sub

    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        'Kommandozeilenargument lesen
        Try

            Dim parameters As String() = Environment.GetCommandLineArgs().ToArray

            ' Element 0 is the program path; then 1 is the channel, 2 the project path, 3
            ' "IP=host[:port]" and 4 "TOKEN=value", each optional from the end.
            If parameters.Count > 1 Then

                'das erste kleine Argument ist immer das doofe Examplar, der Pfad zum Proggen...
                If IsNumeric(parameters(1)) Then
                    VDF_Kanal = CInt(parameters(1))
                End If

                If parameters.Count > 2 Then
                    'ist der Pfad zum Project
                    ProjectPath = parameters(2)
                End If

                If parameters.Count > 3 Then
                    IP = parameters(3).Replace("IP=", "")
                    If IP.Contains(":") Then
                        Dim ipParts As String() = IP.Split(":"c)
                        IP = ipParts(0)
                        Dim argPort As Integer
                        If Integer.TryParse(ipParts(1), argPort) Then
                            PortREST = argPort
                        Else
                            writeDebug("Invalid port in argument: " & ipParts(1) & vbNewLine)
                        End If
                        TB_Port_REST.Text = CStr(PortREST)
                    End If
                    TB_IP.Text = IP
                End If

                If parameters.Count > 4 Then
                    ' Removes the "TOKEN=" prefix and every "¡" character before the token is used
                    ' and shown.
                    Token = parameters(4).Replace("TOKEN=", "").Replace("¡", "")
                    TB_Token.Text = Token
                End If
            End If

        Catch ex As Exception
            writeDebug("Error reading command line: " & ex.Message & vbNewLine)
        End Try

        ' Hooked up here so node context menus can offer the run-service entries added in
        ' OnPopupMenuShowing.
        AddHandler TreeList1.PopupMenuShowing, AddressOf OnPopupMenuShowing

        'Even & Odd Highlighting
        TreeList1.Appearance.EvenRow.BackColor = Color.FromArgb(200, 255, 200)
        TreeList1.OptionsView.EnableAppearanceEvenRow = True
        TreeList1.Appearance.OddRow.BackColor = Color.FromArgb(255, 255, 200)
        TreeList1.OptionsView.EnableAppearanceOddRow = True

    End Sub

    ''' <summary>
    ''' Clears the tree and queues a job with ID 1 for the worker; the scan flags are refreshed so
    ''' that job sees the current check boxes.
    ''' </summary>
    Private Sub B_Rescan_Click(sender As Object, e As EventArgs) Handles B_Rescan.Click
        ScanDevices = CB_scanDevices.Checked
        ScanServices = CB_scan_Services.Checked

        TreeList1.Nodes.Clear()

        Dim nAuftrag As Auftrag = New Auftrag
        nAuftrag.ID = 1
        SyncLock AuftragsQLock
            AuftragsQ.Enqueue(nAuftrag)
        End SyncLock

    End Sub

    Private Sub OnPopupMenuShowing(sender As Object, e As PopupMenuShowingEventArgs)
        If TypeOf e.Menu Is DevExpress.XtraTreeList.Menu.TreeListNodeMenu Then

            Dim nodeMenu As DevExpress.XtraTreeList.Menu.TreeListNodeMenu = CType(e.Menu, DevExpress.XtraTreeList.Menu.TreeListNodeMenu)
            Dim node As TreeListNode = nodeMenu.Node

            If node.Tag IsNot Nothing Then
                ' Tag holds an Auftrags_Typ value; zone status nodes get "Run service for zone"
                ' and are focused, device status nodes get "Run Service for device", both handled
                ' by OnRunServiceClick.
                Select Case CInt(node.Tag)
                    Case Auftrags_Typ.Scan_Device_Statistic
                    Case Auftrags_Typ.Scan_Zone
                    Case Auftrags_Typ.Scan_Zone_ID
                    Case Auftrags_Typ.Scan_Zone_Status
                        CType(e.Menu, DevExpress.Utils.Menu.DXSubMenuItem).Items.Add(New DevExpress.Utils.Menu.DXMenuItem("Run service for zone", New EventHandler(AddressOf OnRunServiceClick)))
                        TreeList1.SetFocusedNode(node)

                    Case Auftrags_Typ.Scan_Device_Status
                        CType(e.Menu, DevExpress.Utils.Menu.DXSubMenuItem).Items.Add(New DevExpress.Utils.Menu.DXMenuItem("Run Service for device", New EventHandler(AddressOf OnRunServiceClick)))
                End Select
            End If

            ' Lets the node menu open even when no item was added for the node's tag.
            e.Allow = True
        End If
    End Sub

End Class
