' Shows a live status window: a tree with four DRANETRA parent nodes, each listing the MDI child
' panels bound to it, plus header icons and labels for date, time and memory. Load and each
' one-second Timer1 tick call MakeStatus and then SetPositions(1). MakeStatus builds the tree and
' the _usedVKMs flag list on its first run and adds or renames child nodes. SetPositions colours
' the child nodes of hidden panels green or red. Both match a panel to its parent node by
' comparing the panel's DRANETRA text with the node text, then index by the number after the
' prefix.
Imports atFirebirdDatabaseProxy
Imports System.Management

Public Class frmOnlineStatus

#Region "Init"

    Dim _imageList As ImageList
    ''' <summary>
    ''' Byte totals are read once, when the tree is first built; the free figures are queried again
    ''' on every refresh.
    ''' </summary>
    Dim _totalRAM As Double
    Dim _totalMemory As Double
    ''' <summary>
    ''' Flags per tree position, built by MakeStatus. Entries 1 to 4 are read for the four DRANETRA
    ''' nodes, entry n for node n - 1. Entry 4 is set to 1 on each MakeStatus call, and entry 0 is
    ''' not read in this form.
    ''' </summary>
    Dim _usedVKMs As List(Of Integer)
    ''' <summary>
    ''' False by default, so the first showScript call collapses the tree. AfterCollapse and
    ''' AfterExpand keep it matching the last collapse or expand of any node.
    ''' </summary>
    Dim _treeViewCollapsed As Boolean
    Dim _vkkColors() As Color
    Dim _guteAuftraege() As Long
    Dim _schlechteAuftraege() As Long
    Dim _originalLabelHeight As Integer
    Dim _FB_ErrorText As String

    Dim m_originalSize As Size
    Dim m_zoomedSize As Size
    Dim m_gestureEndPoint As Point
    Dim m_referencePoint As Point
    Dim m_initZoomDist As Integer
    Dim m_xDiff As Integer
    Dim m_yDiff As Integer
    Dim m_lastZoomRefresh As DateTime
    Dim m_zoomTimespan As TimeSpan
    Dim m_factor As Single
    Dim m_sizing As Boolean
    Dim m_moving As Boolean

#End Region


#Region "Events"

    Private Sub frmOnlineStatus_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing

        SaveWindowSize()

    End Sub


    Private Sub frmOnlineStatus_KeyUp(ByVal sender As Object, _
        ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp


        ' KeyValue 27 is Escape. The Closing handler is called directly to save the window size.
        ' Close then raises Closing again, so SaveWindowSize runs twice on this path.
        Select Case e.KeyValue

            Case 27 ' ESC

                Me.frmOnlineStatus_Closing(sender, New System.ComponentModel.CancelEventArgs())
                Me.Close()

        End Select

        ' The log call is wrapped so a logging failure cannot stop key handling. It logs every
        ' released key, not only Escape.
        Try
            ApplicationLog.EventLogCALROZOService("Entwickler: frmOnlineStatus.frmOnlineStatus_KeyUp KeyValue: " & e.KeyValue)
        Catch
        End Try

    End Sub

    Private Sub frmOnlineStatus_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' KeyPreview lets the form see key presses before the focused control, which the Escape
        ' handling in KeyUp depends on.
        Me.KeyPreview = True

        _Schnittstellen.ChangeColor(Me)

        ' Once started, one tick per second drives MakeStatus followed by SetPositions.
        Me.Timer1.Start()
        Me.Timer1.Interval = 1000


        Me.lblSymbols.ForeColor = Root.MyForeColor
        Me.lblPicture.ForeColor = Root.MyForeColor
        Me.lblScript.ForeColor = Root.MyForeColor
        Me.lblHD.ForeColor = Root.MyForeColor
        Me.lblRAM.ForeColor = Root.MyForeColor
        Me.lblDateTime.ForeColor = Root.MyForeColor
        Me.lblFB.ForeColor = Root.MyForeColor
        Me.lblTCP.ForeColor = Root.MyForeColor


        ' Bit test on the ApplProt flags: Set_PPC_Color is shown with the current window state
        ' only when the CP_OnlineStatus bit is set.
        If ((Globals.ApplProt And clsGlobales.CP_OnlineStatus) > 0) Then

            Try
                ApplicationLog.EventLogCALROZOService("Entwickler: Call Globals.Set_PPC_Color.Show(WindowState)")
            Catch
            End Try
            Globals.Set_PPC_Color.Show(WindowState)

        End If

        Me.trvVKK.BackColor = Root.MyBackColor
        Me.trvVKK.Refresh()

        ' MakeStatus must run before SetPositions, because it creates the four parent nodes and
        ' the _usedVKMs list that SetPositions indexes.
        Me.MakeStatus()
        SetPositions(1)

        RestoreWindowSize()

    End Sub

    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick

        Me.MakeStatus()
        SetPositions(1)

    End Sub

    Private Sub frmOnlineStatus_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed


    End Sub

    ''' <summary>
    ''' DrawDefault = True hands node painting back to the system even when an owner-draw mode is
    ''' set.
    ''' </summary>
    Private Sub trvVKK_DrawNode(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawTreeNodeEventArgs) Handles trvVKK.DrawNode

        e.DrawDefault = True

    End Sub

    Private Sub trvVKK_NodeMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeNodeMouseClickEventArgs) Handles trvVKK.NodeMouseClick

    End Sub

    ''' <summary>
    ''' Raised for any node, so collapsing a single DRANETRA node also makes the next script click
    ''' expand everything.
    ''' </summary>
    Private Sub trvVKK_AfterCollapse(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles trvVKK.AfterCollapse

        _treeViewCollapsed = True

    End Sub


    Private Sub trvVKK_AfterExpand(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles trvVKK.AfterExpand

        _treeViewCollapsed = False
    End Sub

    Private Sub picScript_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles picScript.MouseClick

        showScript()

    End Sub

    ''' <summary>
    ''' Toggles the tree: when marked collapsed it expands all nodes and then each parent whose flag
    ''' is 1; otherwise it collapses all and changes the script label text.
    ''' </summary>
    Private Sub showScript()

        Dim i_DRANETRA As Integer

        If _treeViewCollapsed Then

            ' expandieren der TreeView
            Me.trvVKK.ExpandAll()

            ' Angemeldeten Vorgänge oeffnen
            For i_DRANETRA = 1 To 4
                ' This relies on MakeStatus having already built the five-entry list. Entry i_DRANETRA
                ' belongs to tree node i_DRANETRA - 1.
                If _usedVKMs(i_DRANETRA) = 1 Then
                    ' Angemeldete Vorgaenge anzeigen
                    Me.trvVKK.Nodes(i_DRANETRA - 1).Expand()
                End If
            Next

        Else

            ' collapsen der TreeView
            Me.trvVKK.CollapseAll()

            Me.lblScript.Text = ChrW(10034)

        End If

    End Sub

    Private Sub lblScript_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lblScript.MouseClick

        showScript()

    End Sub


    Private Sub lblScriptImg_Click(ByVal sender As Object, ByVal e As System.EventArgs)

    End Sub

#End Region

#Region "Methods"

    Public Sub MakeStatus()


        'uebernommen aus UC_Onlinestatus

        Dim currMdi As Globals.UC_MDIChildPanel
        Dim Is_DRANETRA, i_DRANETRA As Integer


        ' The tree is empty only on the first call, so this block runs once. It creates parents
        ' "DRANETRA 1" to "DRANETRA 4", each with a "Multiprozess" child, a four-entry flag list
        ' set to 1, default header icons and the memory totals.
        If Me.trvVKK.Nodes.Count = 0 Then

            For i_DRANETRA = 1 To 4
                Me.trvVKK.Nodes.Add("DRANETRA " & CStr(i_DRANETRA))
            Next

            For i_DRANETRA = 1 To 4
                Me.trvVKK.Nodes(i_DRANETRA - 1).Nodes.Add("Multiprozess")
            Next

            _usedVKMs = New List(Of Integer)
            For i_DRANETRA = 0 To 3
                _usedVKMs.Add(1)
            Next

            ' Kopfdaten
            Me.picDateTime.Image = Globals.GraphicsPool.OSImage(clsGlobales.OSI_LOADCELLSTATUSOK)
            Me.picSymbols.Image = Globals.GraphicsPool.OSImage(clsGlobales.OSI_INFORMATION)
            Me.picPicture.Image = Globals.GraphicsPool.OSImage(clsGlobales.OSI_INFORMATION)

            Me.picRAM.Image = Globals.GraphicsPool.OSImage(clsGlobales.OSI_INFORMATION)
            Me.picHD.Image = Globals.GraphicsPool.OSImage(clsGlobales.OSI_INFORMATION)

            Me.picScript.Image = Globals.GraphicsPool.OSImage(clsGlobales.OSI_INFORMATION)

            Me.picFB.Image = Globals.GraphicsPool.OSImage(clsGlobales.OSI_INFORMATION)
            Me.picTCP.Image = Globals.GraphicsPool.OSImage(clsGlobales.OSI_INFORMATION)
            Me.picSNMP.Image = Globals.GraphicsPool.OSImage(clsGlobales.OSI_INFORMATION)
            Me.picSNMPTrap.Image = Globals.GraphicsPool.OSImage(clsGlobales.OSI_INFORMATION)

            Me.picDBConnection.Image = Globals.GraphicsPool.OSImage(clsGlobales.OSI_INFORMATION)


            _totalMemory = Me.GetTotalMemory
            _totalRAM = Me.GetTotalRAM

        End If

        ' für die farbe der Mehrprozess-Zeile:
        If _usedVKMs.Count < 5 Then
            ' After the first build the list holds four entries; this adds the fifth once, so that
            ' index 4, used for the last DRANETRA node, exists.
            _usedVKMs.Add(0)
        End If
        _usedVKMs(4) = 1


        ' Walks every MDI child panel. A panel with a DRANETRA is matched to a parent node by
        ' exact text, and its window title is written to a child node keyed by NodeKey.
        For Each currMdi In MdiChildrens
            ' Is_DRANETRA is an Integer: False stores 0 and True stores -1, and it is tested below
            ' as a condition.
            Is_DRANETRA = False
            With currMdi


                '--- Test des Auswerteterminals ---
                'falls wirklich eines vorhanden ist zu dem Vorgang anzeigen
                If Not .DRANETRA Is Nothing Then

                    Dim auftragsinfo As String
                    For i_DRANETRA = 1 To 4
                        ' A job is matched by text, so DRANETRA.ToString must give exactly the node
                        ' text, e.g. "DRANETRA 2".
                        If .DRANETRA.ToString = Me.trvVKK.Nodes(i_DRANETRA - 1).Text Then
                            Is_DRANETRA = True
                            auftragsinfo = .DRANETRA.Auftrag_Nr_i

                            If _usedVKMs(i_DRANETRA) = 0 Then
                                _usedVKMs(i_DRANETRA) = 1
                                Me.trvVKK.Nodes(i_DRANETRA - 1).Expand()
                            End If

                        End If
                    Next

                    ' auftragsinfo 
                    If Is_DRANETRA Then
                        ' da der DRANETRA in den Nodes steht
                        ' die DRANETRA-Nummer in die Nodes eintragen
                        ' damit man später den richtigen indizieren kann


                        Dim nodeC As TreeNode = Me.trvVKK.Nodes(CInt(.DRANETRA.ToString.Substring("DRANETRA ".Length)) - 1)
                        ' nodeC comes from the number after the nine-character "DRANETRA " prefix,
                        ' so "DRANETRA 3" gives "3" and index 2, the same node the text match
                        ' found.
                        If Not nodeC Is Nothing Then

                            ' An existing child with this NodeKey only has its text refreshed, so
                            ' repeated ticks do not add duplicates.
                            If nodeC.Nodes.ContainsKey(CStr(.NodeKey)) Then

                                nodeC.Nodes(CStr(.NodeKey)).Text = .WindowsBezeichnung

                            ElseIf nodeC.Nodes.Count Then

                                ' The branch above converts Count to Boolean, so any nonzero count
                                ' gets here. Each parent already holds its "Multiprozess" child,
                                ' so a new child is added whenever the key is missing.
                                Dim node As New TreeNode
                                node.Name = .NodeKey
                                node.Text = .WindowsBezeichnung
                                nodeC.Nodes.Add(node)

                            End If

                        End If


                    End If

                End If
            End With

        Next

        ' The date label below uses the stored "Format Datum" and "Format Uhrzeit" options,
        ' falling back to strFormatDatum and strFormatUhrzeit. The two parts are joined by a comma
        ' and followed by " Uhr".
        Dim statusText As String

        ' Datum, Uhrzeit
        Me.lblDateTime.Text = Format(Now(), GetSetting(strAppName, "Options", "Format Datum", strFormatDatum) + ", " + GetSetting(strAppName, "Options", "Format Uhrzeit", strFormatUhrzeit)) + " Uhr"

        ' Detail Laufzeiten
        statusText = "Freier physikalischer Speicher: " & GetMemoryString(GetAvailableMemory()) + ControlChars.NewLine
        ' Free figures are queried on each call, while totals come from the fields filled at first
        ' build; each is formatted in whole megabytes.
        statusText += "Physikalischer Speicher gesamt: " & GetMemoryString(_totalMemory) + ControlChars.NewLine
        statusText += "Freier virtueller Speicher: " & GetMemoryString(GetAvailableRAM()) + ControlChars.NewLine
        statusText += "Virtueller Speicher gesamt: " & GetMemoryString(_totalRAM) + ControlChars.NewLine
        ' After the first refresh the RAM icon changes from the information image to OSI_DOC.
        Me.picRAM.Image = Globals.GraphicsPool.OSImage(clsGlobales.OSI_DOC)




    End Sub

    ''' <summary>
    ''' Reads FreeVirtualMemory from the first Win32_OperatingSystem instance. WMI reports it in
    ''' kilobytes, so 2,097,152 KB becomes 2,147,483,648 bytes. If no instance is returned, the
    ''' result stays 0.
    ''' </summary>
    Private Function GetAvailableRAM() As Double

        ' The searcher and result collection are disposed on every call, which matters because
        ' this runs each second.
        Using mySearcher As New System.Management.ManagementObjectSearcher("root\CIMV2", "select FreeVirtualMemory from Win32_OperatingSystem")
        Dim queryObj As System.Management.ManagementObject
        Dim result As Double

        Using queryResults As System.Management.ManagementObjectCollection = mySearcher.Get
        For Each queryObj In queryResults
            ' Angabe in KB
            result = Convert.ToDouble(queryObj.Item("FreeVirtualMemory")) * 1024
            Exit For
        Next queryObj
        End Using

        Return result
        End Using

    End Function

    ''' <summary>
    ''' Same kilobyte scaling as GetAvailableRAM, but without Using blocks. It is called only when
    ''' the tree is first built.
    ''' </summary>
    Private Function GetTotalRAM() As Double

        Dim mySearcher As New System.Management.ManagementObjectSearcher("root\CIMV2", "select TotalVirtualMemorySize from Win32_OperatingSystem")
        Dim queryObj As System.Management.ManagementObject
        Dim result As Double

        For Each queryObj In mySearcher.Get
            ' Angabe in KB
            result = Convert.ToDouble(queryObj.Item("TotalVirtualMemorySize")) * 1024
            Exit For
        Next queryObj

        Return result

    End Function

    ''' <summary>
    ''' AvailableBytes is already in bytes, so no scaling is applied; the first instance wins and
    ''' the result is 0 if none is returned.
    ''' </summary>
    Private Function GetAvailableMemory() As Double

        Using mySearcher As New System.Management.ManagementObjectSearcher("root\CIMV2", "select AvailableBytes from Win32_PerfRawData_PerfOS_Memory")
        Dim queryObj As System.Management.ManagementObject
        Dim result As Double

        Using queryResults As System.Management.ManagementObjectCollection = mySearcher.Get
        For Each queryObj In queryResults
            result = Convert.ToDouble(queryObj.Item("AvailableBytes"))
            Exit For
        Next queryObj
        End Using

        Return result
        End Using

    End Function

    ''' <summary>
    ''' TotalPhysicalMemory from Win32_ComputerSystem is in bytes and is read once into
    ''' _totalMemory.
    ''' </summary>
    Private Function GetTotalMemory() As Double

        Dim mySearcher As New System.Management.ManagementObjectSearcher("root\CIMV2", "SELECT TotalPhysicalMemory FROM Win32_ComputerSystem")
        Dim queryObj As System.Management.ManagementObject
        Dim result As Double

        For Each queryObj In mySearcher.Get
            result = Convert.ToDouble(queryObj.Item("TotalPhysicalMemory"))
            Exit For
        Next queryObj

        Return result

    End Function

    ''' <summary>
    ''' Divides by 1,048,576 bytes per MB and drops the fraction. For example, 3,221,225,472 bytes
    ''' gives 3072, shown as "3,072 MB" with the current culture's group separator. Below 1 MB the
    ''' value is 0, which the "#" pattern renders with no digits.
    ''' </summary>
    Private Function GetMemoryString(ByVal bytes As Double) As String

        Dim result As String = Math.Truncate(bytes / 1048576).ToString("#,###,###") + " MB"

        Return result

    End Function

    ''' <summary>
    ''' Runs on load, on each tick and after a resize, and handles only MDI panels that are not
    ''' visible. A matching child node is coloured green when OnlineMiniImage equals
    ''' OSI_LOADCELLSTATUSOK and red otherwise; if the node is missing, it is added.
    ''' </summary>
    Private Sub SetPositions(ByVal factor As Single)

        Dim currMdi As UC_MDIChildPanel
        Dim Is_DRANETRA, i_DRANETRA As Integer

        For Each currMdi In MdiChildrens
            Is_DRANETRA = False
            With currMdi

                If Not .Visible Then

                    '--- Test des Auswerteterminals ---
                    If Not .DRANETRA Is Nothing Then

                        ' da der DRANETRA in den Nodes steht
                        ' die DRANETRA-Nummer in die Nodes eintragen
                        ' damit man später den richtigen indizieren kann

                        Dim auftragsinfo As String
                        For i_DRANETRA = 1 To 4
                            If .DRANETRA.ToString = Me.trvVKK.Nodes(i_DRANETRA - 1).Text Then
                                Is_DRANETRA = True
                                auftragsinfo = .DRANETRA.Auftrag_Nr_i

                                If _usedVKMs(i_DRANETRA) = 0 Then
                                    _usedVKMs(i_DRANETRA) = 1
                                    Me.trvVKK.Nodes(i_DRANETRA - 1).Expand()
                                End If


                            End If
                        Next

                        If Is_DRANETRA Then

                            Dim nodeC As TreeNode = Me.trvVKK.Nodes(CInt(.DRANETRA.ToString.Substring("DRANETRA ".Length)) - 1)
                            ' Transaktion einmal laden reicht!
                            If Not nodeC Is Nothing Then

                                ' Colour is set only on an existing node. A node added in the else
                                ' branch keeps its default colour until the next call.
                                If nodeC.Nodes.ContainsKey(CStr(.NodeKey)) Then

                                    Dim node As TreeNode = nodeC.Nodes(CStr(.NodeKey))

                                    If .OnlineMiniImage = clsGlobales.OSI_LOADCELLSTATUSOK Then
                                        node.ForeColor = Color.Green
                                    Else
                                        node.ForeColor = Color.Red
                                    End If


                                Else

                                    Dim node As New TreeNode
                                    node.Name = .NodeKey
                                    node.Text = .WindowsBezeichnung

                                    nodeC.Nodes.Add(node)

                                End If

                            End If

                        End If
                    End If
                End If
            End With


        Next
    End Sub

#End Region

#Region "Labels"

    ''' <summary>
    ''' Clicking the label resets the Firebird icon to the information image.
    ''' </summary>
    Private Sub lblFB_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblFB.Click
        picFB.Image = GraphicsPool.OSImage(clsGlobales.OSI_INFORMATION)

    End Sub


    Private Sub lblTCP_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblTCP.Click

    End Sub

#End Region

    ''' <summary>
    ''' Reapplies the node update once the user finishes resizing, rather than on each intermediate
    ''' size.
    ''' </summary>
    Private Sub frmOnlineStatus_ResizeEnd(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.ResizeEnd


        SetPositions(1)
    End Sub

    Private Sub lblTCP_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lblTCP.MouseClick

    End Sub


    ''' <summary>
    ''' The label and the picture both reset the database connection icon to the information image.
    ''' </summary>
    Private Sub lblDBConnection_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lblDBConnection.MouseClick
        picDBConnection.Image = GraphicsPool.OSImage(clsGlobales.OSI_INFORMATION)

    End Sub

    Private Sub picDBConnection_MouseClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles picDBConnection.MouseClick
        picDBConnection.Image = GraphicsPool.OSImage(clsGlobales.OSI_INFORMATION)

    End Sub

    Private Sub picPicture_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles picPicture.MouseClick

    End Sub
End Class
