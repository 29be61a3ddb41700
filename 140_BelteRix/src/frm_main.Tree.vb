' Handles the form's disposal and its tree list. A left mouse press builds a drag string from the
' node under the cursor, plus the selected nodes when Ctrl is held, and starts a copy drag with
' it. The two buttons write the whole tree to a chosen XML file or replace the tree with one read
' back, setting two form flags on import. A cell-style handler shades every row whose second
' column reads GROUP, ROOM or DEVICE.
Imports System.IO
Imports DevExpress.XtraTreeList
Imports DevExpress.XtraTreeList.Nodes

Partial Public Class frm_main
    Inherits System.Windows.Forms.Form

    'Wird vom Windows Form-Designer benötigt.

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' Sitting in Finally, the base disposal runs even if disposing the components throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub


#Region "tree stuff"


    Private Sub TreeList1_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles TreeList1.MouseDown
        Try
            If e.Button = MouseButtons.Left AndAlso sender IsNot Nothing Then
                Dim dragDropString As String = ""
                Dim treeList As TreeList = DirectCast(sender, TreeList)
                Dim hittedNode As TreeListNode = treeList.CalcHitInfo(e.Location).Node
                dragDropString = getDragDropStringForNode(hittedNode)
                If (Control.ModifierKeys And Keys.Control) = Keys.Control Then
                    Dim selectedNodes As TreeListSelection = treeList.Selection
                    If CType(selectedNodes, TreeListMultiSelection).Count > 0 Then
                        ' The hit node and the selected nodes are simply appended, so a hit node
                        ' that is also selected appears twice.
                        For Each node As TreeListNode In selectedNodes.ToArray()
                            Try

                                ' A node whose string fails is skipped, and the rest of the
                                ' selection is still added.
                                dragDropString = dragDropString + getDragDropStringForNode(node)
                            Catch ex As Exception

                            End Try
                        Next
                    End If
                End If
                ' Cuts from the last carriage return onward, e.g. "a" & vbCr & "b" & vbCr becomes
                ' "a" & vbCr & "b". With no carriage return, Remove(-1) throws, the outer Catch
                ' swallows it and no drag starts.
                dragDropString = dragDropString.Remove(dragDropString.LastIndexOf(vbCr))
                If dragDropString.Length > 0 Then
                    TreeList1.DoDragDrop(dragDropString, DragDropEffects.Copy)
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub


    Private Sub B_exportScan_Click(sender As Object, e As EventArgs) Handles B_exportScan.Click
        Using oSaveFileDialog As New SaveFileDialog()
            oSaveFileDialog.FileName = "LITECOM_scan_export.xml"
            oSaveFileDialog.Title = "Save export"
            oSaveFileDialog.InitialDirectory = "C:\\"
            oSaveFileDialog.Filter = "Extensible Markup Language File | *.xml"

            If oSaveFileDialog.ShowDialog() = DialogResult.OK Then
                ' FileMode.Create overwrites a file that already exists under the chosen name.
                Using s As New FileStream(oSaveFileDialog.FileName, FileMode.Create)
                    TreeList1.ExportToXml(s)

                End Using
            End If
        End Using
    End Sub

    Private Sub B_importScan_Click(sender As Object, e As EventArgs) Handles B_importScan.Click
        ' The tree is cleared only once a file has been chosen in the dialog.
        Using oOpenFileDialog As New OpenFileDialog()

            oOpenFileDialog.Title = "import scan"

            oOpenFileDialog.InitialDirectory = "C:\\"
            oOpenFileDialog.Filter = "Extensible Markup Language File | *.xml"

            If oOpenFileDialog.ShowDialog() = DialogResult.OK Then
                TreeList1.Nodes.Clear()
                ' The flag is set before the file is read, so it stays set even if the import
                ' throws.
                beendenFlagHTTP = True
                Using s As New FileStream(oOpenFileDialog.FileName, FileMode.Open, FileAccess.Read)
                    TreeList1.ImportFromXml(s)

                End Using
                ' This is set only when a file was chosen.
                scanIsImported = True
            End If
        End Using

    End Sub


    Private Sub TreeList1_NodeCellStyle(sender As Object, e As GetCustomNodeCellStyleEventArgs) Handles TreeList1.NodeCellStyle
        Dim combineCellMerging As Boolean = True
        ' Matching against True runs the first Case whose comparison holds; e.Node(1) is the cell
        ' value in column index 1, and rows matching none keep their default colour.
        Select Case combineCellMerging
            Case e.Node(1) = "GROUP"
                e.Appearance.BackColor = System.Drawing.Color.LightGray
            Case e.Node(1) = "ROOM"
                e.Appearance.BackColor = System.Drawing.Color.LightGray
            Case e.Node(1) = "DEVICE"
                e.Appearance.BackColor = System.Drawing.Color.LightGray

        End Select
    End Sub
#End Region

End Class
