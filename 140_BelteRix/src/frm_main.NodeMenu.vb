' Turns a click on a tree node's context-menu item into a queued device command, and builds
' drag-and-drop records. OnRunServiceClick reads the node's Tag to tell a single-zone node (3)
' from a group node (4). It takes the zone and the service type from tree columns, asks the user
' for a value through an input box or a colour picker, and enqueues an Auftrag on AuftragsQ under
' AuftragsQLock. Nothing is sent from here: each queued command carries its ID, zone, device,
' argument and originating node. DragDropData does not depend on the menu handler and only joins
' its parameters into one semicolon-separated string.
Imports System.Net.Http
Imports System.Text.Json

Partial Public Class frm_main
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Handles a tree node's menu item. The sender must be a DXMenuItem whose collection owner is a
    ''' TreeListNodeMenu, or the CType casts throw InvalidCastException.
    ''' </summary>
    Private Sub OnRunServiceClick(sender As Object, e As EventArgs)
        ' A Nothing sender makes the click a no-op. Any other sender must be the menu item
        ' described above.
        If Not sender Is Nothing Then
            Dim menuItem As DevExpress.Utils.Menu.DXMenuItem = CType(sender, DevExpress.Utils.Menu.DXMenuItem)
            Dim menu As DevExpress.XtraTreeList.Menu.TreeListNodeMenu = CType(menuItem.Collection.Owner, DevExpress.XtraTreeList.Menu.TreeListNodeMenu)
            ' The node comes from the menu that owns the clicked item, so the command targets the
            ' node that menu was opened for.
            Dim node As DevExpress.XtraTreeList.Nodes.TreeListNode = menu.Node
            ' For a node without a parent, parent_node is Nothing, and both the tag 3 and tag 4
            ' branches then throw NullReferenceException when they read the zone.
            Dim parent_node = node.ParentNode
            ' A node with no Tag gets no command and no dialog.
            If Not node.Tag Is Nothing Then
                ' Tag must convert to Integer. Tag 3 nodes take the zone from the parent's column
                ' 2. Tag 4 nodes sit one level deeper, so the zone comes from the grandparent.
                Dim nodetyp = CInt(node.Tag)
                ' Any tag other than 3 or 4 matches neither case, so nothing is queued.
                Select Case nodetyp
                    Case 3
                        Dim zone = CStr(parent_node.GetValue(2))
                        ' Column 10 holds the service type. Matching is case-insensitive through
                        ' ToUpper, so "rgb" and "RGB" take the same branch.
                        Dim typ = CStr(node.GetValue(10))
                        ' deviceaddr is not reassigned anywhere in the tag 3 case, so every
                        ' command queued here carries an empty Device string, and the debug
                        ' messages show it as an empty segment after the zone.
                        Dim deviceaddr As String = ""

                        ' A type that matches no case queues nothing. A Nothing type makes ToUpper
                        ' throw NullReferenceException, so column 10 needs a value on these nodes.
                        Select Case typ.ToUpper
                            Case "SCENE"
                                Dim scene As Integer = 0
                                ' InputBox returns an empty string on Cancel. That fails TryParse,
                                ' so the failure is logged and nothing is queued.
                                If Integer.TryParse(InputBox("Enter scene Number [0-20]", "Scene", "0"), scene) Then
                                    ' The ID encodes node kind and action. The hundreds digit
                                    ' equals the node tag (3 here, 4 for groups), and the last
                                    ' digit picks the action: 1 scene, 2 intensity, 3 temperature,
                                    ' 4 colour. For example, a tag 4 node of type RGB queues ID
                                    ' 404. Arg1 is an Integer for the first three actions and a
                                    ' String for colour.
                                    Dim nAuftrag As New Auftrag With {.ID = 301, .Zone = zone, .Device = deviceaddr, .Arg1 = scene, .Node = node}
                                    ' Each enqueue in this file takes AuftragsQLock, so additions
                                    ' to AuftragsQ are serialized with any other code that locks
                                    ' the same object.
                                    SyncLock AuftragsQLock
                                        AuftragsQ.Enqueue(nAuftrag)
                                    End SyncLock
                                Else
                                    writeDebug("changing scene number for " & zone & "/" & deviceaddr & " failed - can't process scene number")
                                End If
                            Case "LIGHTING"
                                Dim light As Integer = 0
                                ' The same TryParse pattern as the scene branch applies:
                                ' non-numeric text or Cancel skips the command and writes a debug
                                ' line instead.
                                If Integer.TryParse(InputBox("Enter intensity  [0-100%]", "Intensity", "0"), light) Then
                                    ' Out-of-range intensity is clamped rather than rejected. For
                                    ' example, 150 becomes 100 and -5 becomes 0.
                                    If light < 0 Then light = 0
                                    If light > 100 Then light = 100
                                    Dim nAuftrag As New Auftrag With {.ID = 302, .Zone = zone, .Device = deviceaddr, .Arg1 = light, .Node = node}
                                    SyncLock AuftragsQLock
                                        AuftragsQ.Enqueue(nAuftrag)
                                    End SyncLock
                                Else
                                    writeDebug("changing scene number for " & zone & "/" & deviceaddr & " failed - can't process scene number")
                                End If
                            Case "TUNABLE_WHITE"
                                Dim temp As Integer = 0
                                ' The default text 2700 is the lower bound, so accepting the
                                ' dialog unchanged queues 2700 K.
                                If Integer.TryParse(InputBox("Enter temperature [2700-6500K]", "Temperature", "2700"), temp) Then
                                    ' Temperature is clamped to 2700-6500. For example, 2000
                                    ' becomes 2700 and 7000 becomes 6500.
                                    If temp < 2700 Then temp = 2700
                                    If temp > 6500 Then temp = 6500
                                    Dim nAuftrag As New Auftrag With {.ID = 303, .Zone = zone, .Device = deviceaddr, .Arg1 = temp, .Node = node}
                                    SyncLock AuftragsQLock
                                        AuftragsQ.Enqueue(nAuftrag)
                                    End SyncLock
                                Else
                                    writeDebug("changing scene number for " & zone & "/" & deviceaddr & " failed - can't process scene number")
                                End If
                            Case "RGB"

                                ' colorEdit only supplies the picker's repository properties and
                                ' is never placed on a form. The Using blocks dispose the editor
                                ' and its properties when the branch ends, whether or not a colour
                                ' was chosen.
                                Using colorEdit As New DevExpress.XtraEditors.ColorPickEdit()

                                    Using properties As DevExpress.XtraEditors.Repository.RepositoryItemColorPickEdit = colorEdit.Properties
                                        Try
                                            ' Events stay locked while the picker dialog is open.
                                            ' The Finally block releases them even if the dialog
                                            ' or the enqueue throws.
                                            properties.LockEventsCore()

                                            Using frm As New DevExpress.XtraEditors.ColorPick.Picker.FrmColorPicker(properties)
                                                frm.StartPosition = FormStartPosition.CenterScreen
                                                ' The preset colour is an opaque (alpha 255) RGB of
                                                ' 200, 255, 200.
                                                frm.SelectedColor = Color.FromArgb(255, Color.FromArgb(200, 255, 200))
                                                ' properties.OwnerEdit is the temporary editor,
                                                ' which sits on no form, so FindForm returns Nothing
                                                ' and the dialog opens without an owner. TopMost and
                                                ' CenterScreen keep it in front of the main window.
                                                frm.TopMost = True
                                                ' Only OK queues a command. Cancel or close leaves
                                                ' the queue untouched.
                                                If frm.ShowDialog(properties.OwnerEdit.FindForm()) = DialogResult.OK Then
                                                    ' The chosen colour is written to the temporary
                                                    ' editor's EditValue. The command itself is built
                                                    ' from frm.SelectedColor, not from that editor.
                                                    CType(properties.OwnerEdit, DevExpress.XtraEditors.ColorEdit).EditValue = frm.SelectedColor
                                                    ' Arg1 is "#RRGGBB" in uppercase hex with alpha
                                                    ' dropped. For example, R=200, G=255, B=200 gives
                                                    ' "#C8FFC8".
                                                    Dim nAuftrag As New Auftrag With {.ID = 304, .Zone = zone, .Device = deviceaddr, .Arg1 = "#" & frm.SelectedColor.R.ToString("X2") & frm.SelectedColor.G.ToString("X2") & frm.SelectedColor.B.ToString("X2")}
                                                    ' Node is assigned after the initializer here, which
                                                    ' has the same effect as setting it inside the With
                                                    ' block as the other branches do.
                                                    nAuftrag.Node = node
                                                    SyncLock AuftragsQLock
                                                        AuftragsQ.Enqueue(nAuftrag)
                                                    End SyncLock


                                                End If
                                            End Using
                                        Finally
                                            properties.ReleaseEventsCore(True)
                                        End Try
                                    End Using
                                End Using


                            ' These types, and SEQUENCE below, match a case with no statements, so
                            ' their menu items show no dialog and queue nothing.
                            Case "BLIND", "SLAT", "SCREEN", "WINDOW", "GENERAL_CONTACT"


                            Case "SEQUENCE"

                        End Select
                    Case 4
                        ' Reading the grandparent throws NullReferenceException if a tag 4 node's
                        ' parent has no parent of its own.
                        Dim zone = CStr(parent_node.ParentNode.GetValue(2))
                        ' The parent's column 7 holds the group name, which is sent as Device.
                        Dim gruppe = CStr(parent_node.GetValue(7))
                        Dim typ = CStr(node.GetValue(10))
                        Dim device_addr As String = ""

                        ' The branches mirror the tag 3 case. The differences are that every
                        ' command carries the group name as Device, IDs are in the 400 range, and
                        ' the scene number is clamped.
                        Select Case typ.ToUpper
                            Case "SCENE"
                                Dim scene As Integer = 0
                                If Integer.TryParse(InputBox("Enter scene Number [0-20]", "Scene", "0"), scene) Then
                                    ' Group scenes are clamped to 0-20. For example, 25 becomes
                                    ' 20.
                                    If scene < 0 Then scene = 0
                                    If scene > 20 Then scene = 20
                                    Dim nAuftrag As New Auftrag With {.ID = 401, .Zone = zone, .Device = gruppe, .Arg1 = scene, .Node = node}
                                    SyncLock AuftragsQLock
                                        AuftragsQ.Enqueue(nAuftrag)
                                    End SyncLock
                                Else
                                    writeDebug("changing scene number for " & zone & "/" & gruppe & " failed - can't process scene number")
                                End If
                            Case "LIGHTING"
                                Dim light As Integer = 0
                                ' For example, entering 80 queues ID 402 with Arg1 80 for this
                                ' group, and entering 120 queues 100.
                                If Integer.TryParse(InputBox("Enter intensity [0-100%]", "Intensity", "0"), light) Then
                                    If light < 0 Then light = 0
                                    If light > 100 Then light = 100
                                    Dim nAuftrag As New Auftrag With {.ID = 402, .Zone = zone, .Device = gruppe, .Arg1 = light, .Node = node}
                                    SyncLock AuftragsQLock
                                        AuftragsQ.Enqueue(nAuftrag)
                                    End SyncLock
                                Else
                                    writeDebug("changing scene number for " & zone & "/" & gruppe & " failed - can't process scene number")
                                End If
                            Case "TUNABLE_WHITE"
                                Dim temp As Integer = 0
                                ' The default is again 2700, the lowest accepted value, so an
                                ' unchanged OK queues ID 403 with Arg1 2700.
                                If Integer.TryParse(InputBox("Enter temperature [2700-6500K]", "Temperature", "2700"), temp) Then
                                    If temp < 2700 Then temp = 2700
                                    If temp > 6500 Then temp = 6500
                                    Dim nAuftrag As New Auftrag With {.ID = 403, .Zone = zone, .Device = gruppe, .Arg1 = temp, .Node = node}
                                    SyncLock AuftragsQLock
                                        AuftragsQ.Enqueue(nAuftrag)
                                    End SyncLock
                                Else
                                    writeDebug("changing scene number for " & zone & "/" & gruppe & " failed - can't process scene number")
                                End If
                            Case "RGB"

                                Using colorEdit As New DevExpress.XtraEditors.ColorPickEdit()

                                    Using properties As DevExpress.XtraEditors.Repository.RepositoryItemColorPickEdit = colorEdit.Properties
                                        Try
                                            properties.LockEventsCore()

                                            Using frm As New DevExpress.XtraEditors.ColorPick.Picker.FrmColorPicker(properties)
                                                frm.StartPosition = FormStartPosition.CenterScreen
                                                frm.SelectedColor = Color.FromArgb(255, Color.FromArgb(200, 255, 200))
                                                frm.TopMost = True
                                                If frm.ShowDialog(properties.OwnerEdit.FindForm()) = DialogResult.OK Then
                                                    CType(properties.OwnerEdit, DevExpress.XtraEditors.ColorEdit).EditValue = frm.SelectedColor
                                                    ' The hex format matches the single-zone colour
                                                    ' command. Only the ID (404) and Device (the group
                                                    ' name) differ, so the default colour accepted
                                                    ' unchanged gives Arg1 "#C8FFC8".
                                                    Dim nAuftrag As New Auftrag With {.ID = 404, .Zone = zone, .Device = gruppe, .Arg1 = "#" & frm.SelectedColor.R.ToString("X2") & frm.SelectedColor.G.ToString("X2") & frm.SelectedColor.B.ToString("X2")}
                                                    nAuftrag.Node = node
                                                    SyncLock AuftragsQLock
                                                        AuftragsQ.Enqueue(nAuftrag)
                                                    End SyncLock


                                                End If
                                            End Using
                                        Finally
                                            properties.ReleaseEventsCore(True)
                                        End Try
                                    End Using
                                End Using


                            Case "BLIND", "SLAT", "SCREEN", "WINDOW", "GENERAL_CONTACT"


                            Case "SEQUENCE"

                        End Select
                End Select
            End If
        End If
    End Sub
    ''' <summary>
    ''' Builds one record for a drag-and-drop. The fields are positional and separated by ';':
    ''' VDF_INSERT, a fixed tag, kanal, typ, station, datenbereich, offset, anzahl, modus,
    ''' Intervall, then globalname. No field is escaped, so a ';' inside globalname adds a field.
    ''' Enum values are concatenated as their numeric values.
    ''' </summary>
    Private Function DragDropData(ByVal globalname As String, ByVal typ As VDF.VAR_Typ, ByVal kanal As Integer, ByVal station As Integer, ByVal datenbereich As Integer, ByVal offset As Integer, ByVal anzahl As Integer, Optional ByVal modus As VDF.Modus = VDF.Modus.Ereignis, Optional ByVal Intervall As VDF.Intervall = VDF.Intervall.sek1) As String
        ' The function name serves as the result variable. It starts empty and each field is
        ' appended in order, so the record is whatever has been built when the function ends.
        DragDropData = ""
        DragDropData &= "VDF_INSERT;"
        DragDropData &= "ZUMTOBEL_LMS_REST;"
        ' The integers become text through VB string concatenation. For example, kanal 1, typ with
        ' numeric value 2, station 5, datenbereich 0, offset 10, anzahl 1 and globalname "Lamp"
        ' give VDF_INSERT, the fixed tag, then 1;2;5;0;10;1, then the modus and Intervall numbers,
        ' then Lamp and a carriage return.
        DragDropData &= kanal & ";"
        DragDropData &= typ & ";"
        DragDropData &= station & ";"
        DragDropData &= datenbereich & ";"
        DragDropData &= offset & ";"
        DragDropData &= anzahl & ";"
        ' When callers omit them, modus defaults to Ereignis and Intervall to sek1, and these
        ' defaults are written in the same numeric form.
        DragDropData &= modus & ";"
        DragDropData &= Intervall & ";"
        ' globalname is the last field. vbCr ends the record with no trailing ';'.
        DragDropData &= globalname & vbCr
    End Function

End Class
