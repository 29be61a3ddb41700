''' <summary>
''' A settings form built around a TreeView with five top-level group nodes (Buchungen,
''' Privatkonten, Gewerbekonten, Kassen, Buchungskreise), plus selection arrays sized from the row
''' counts of DGH_Local tables. Loading the form runs Fill_TreeNode_with_Data, which prepares
''' images, opens the data source, sizes the arrays, caches the group nodes and then calls
''' CheckTheBox. Checking a node pushes its state between parents and children while the AfterCheck
''' handler is detached. A right click builds a flat context menu from the "Tests" subtree. A double
''' click on a level-3 node passes its mapped name on, and closing the form saves settings.
''' </summary>
Public Class frmBenutzerverwaltung

    Shared puf As New ArrayList
    Dim tmp() As String
    Dim BuchungstypAnzahl As Integer
    Dim KontoanzahlGewerbe As Integer
    Dim KontoanzahlPrivat As Integer
    Dim Kassenanzahl As Integer
    Dim Buchungskreisanzahl As Integer
    Dim bstr As String
    Dim bstr2 As String
    Dim RestrictionIndex As Integer
    Dim PrivilegIndex As Integer
    Dim addRestrictionIsFinished As Boolean
    Dim addPrivilegeIsFinished As Boolean
    Dim RestrictionArray(,) As String
    Dim RestrictionIsSelectedMatrix(,) As Boolean
    Dim BuchungstypSelected() As Boolean
    Dim PrivatkontoSelected() As Boolean
    Dim GewerbekontoSelected() As Boolean
    Dim KasseSelected() As Boolean
    Dim BuchungskreisSelected() As Boolean
    Dim FehlerSelected() As Boolean
    Dim PrivilegSelected() As Boolean
    Dim Knode As TreeNode
    Dim ImageListTreeView As ImageList
    Dim iCount As Byte
    Dim GH_Buchungen As TreeNode
    Dim GH_PrivatKonten As TreeNode
    Dim GH_GewerbeKonten As TreeNode
    Dim GH_Kassen As TreeNode
    Dim GH_Buchungskreise As TreeNode

    Public Sub New()

        ' Dieser Aufruf ist für den Windows-Formular-Designer erforderlich.
        Me.InitializeComponent()

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
        My.Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Order matters here: OpenHausverwaltung must run before the row counts are read, and the
    ''' group nodes must be cached before CheckTheBox, because AfterCheck reads those cached fields.
    ''' </summary>
    Public Sub Fill_TreeNode_with_Data()


        Call XPTest1()

        ImageListTreeView = New ImageList()
        ImageListTreeView.Images.Add(My.Resources.AnalyticShown)
        ImageListTreeView.Images.Add(My.Resources.ZoomOff)

        Me.TreeView1.ImageList = ImageListTreeView

        formloaded_with_CALROZO = False

        DGH_Local.OpenHausverwaltung()


        Call UpdateButtonTooltips()

        'Array an Stringwert anpassen
        KontoanzahlGewerbe = DGH_Local.CALROZO_Kontos_online.Rows.Count
        KontoanzahlPrivat = DGH_Local.CALROZO_Konto_Privat_online.Rows.Count
        Kassenanzahl = DGH_Local.CALROZOKasse_online.Rows.Count
        Buchungskreisanzahl = DGH_Local.CALROZOBank_online.Rows.Count

        'SETZEN VON ARRAY GROESSE PER VARIABLE INT
        ReDim Preserve BuchungstypSelected(BuchungstypAnzahl)
        ReDim Preserve PrivatkontoSelected(KontoanzahlPrivat)
        ReDim Preserve GewerbekontoSelected(KontoanzahlGewerbe)
        ReDim Preserve KasseSelected(Kassenanzahl)
        ReDim Preserve BuchungskreisSelected(Buchungskreisanzahl)
        ' The bound is the counter plus one, so a counter of 3 gives indices 0..4.
        ReDim Preserve FehlerSelected(Zeit_Zuletzt_geloesed_anzahl + 1)

        ReDim Preserve RestrictionArray(BuchungstypAnzahl, 100)
        ' With Preserve, only the last dimension of a two-dimensional array may change, so a
        ' repeated call with a different BuchungstypAnzahl raises an exception.
        ReDim Preserve RestrictionIsSelectedMatrix(BuchungstypAnzahl, 100)

        ' Nodes(key) looks up a node by its Name and returns Nothing if no top-level node has that
        ' key.
        GH_Buchungen = TreeView1.Nodes("Buchungen")
        GH_PrivatKonten = TreeView1.Nodes("Privatkonten")
        GH_GewerbeKonten = TreeView1.Nodes("Gewerbekonten")
        GH_Kassen = TreeView1.Nodes("Kassen")
        GH_Buchungskreise = TreeView1.Nodes("Buchungskreise")
        Call CheckTheBox()

    End Sub

    Private Sub TreeView1_AfterCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreeView1.AfterCheck

        Dim Anzahl_Fehler As Integer

        ' Without detaching, setting Checked below would raise AfterCheck again for every node it
        ' touches. The handler stays detached until RestoreEvents runs at the end.
        RemoveHandler TreeView1.AfterCheck, AddressOf Me.TreeView1_AfterCheck

        bstr = e.Node.Name

        ' Only the five group names match, and each copies the clicked node's own state onto its
        ' cached field.
        Select Case bstr
            Case "Buchungen"
                GH_Buchungen.Checked = CBool(e.Node.Checked)

            Case "Privatkonten"
                GH_PrivatKonten.Checked = CBool(e.Node.Checked)

            Case "Gewerbekonten"
                GH_GewerbeKonten.Checked = CBool(e.Node.Checked)

            Case "Kassen"
                GH_Kassen.Checked = CBool(e.Node.Checked)

            Case "Buchungskreise"
                GH_Buchungskreise.Checked = CBool(e.Node.Checked)

        End Select

        ' For a child node, every sibling, including the clicked one, takes the parent's state.
        ' For example, checking a child under an unchecked parent sets that child straight back to
        ' unchecked.
        If Not (e.Node.Parent Is Nothing) Then

            ' If the parent is checked, mark this node as checked [same State as Parent]

            Dim par As TreeNode = e.Node.Parent
            Dim ch As TreeNode
            For Each ch In par.Nodes
                ch.Checked = par.Checked
            Next
        Else
            ' A root node leaves its children to EvalChildNodeCheck.
            EvalChildNodeCheck(e.Node)
        End If 'End If node is Parent

        RestoreEvents()

    End Sub

    ''' <summary>
    ''' Walks the subtree depth-first and adds every node as a flat menu item named after its Name.
    ''' Tests &gt; A &gt; A1 plus B yields A, A1, B.
    ''' </summary>
    Private Sub AddNodesToContextMenu(ByVal parentNode As TreeNode)

        Try
            For Each tn As TreeNode In parentNode.Nodes

                Dim q As New ToolStripMenuItem

                q.Text = tn.Name
                q.Name = tn.Name

                ContextMenuStrip1.Items.Add(q)
                If tn.Nodes.Count > 0 Then
                    AddNodesToContextMenu(tn)
                End If
            Next
        Catch e As Exception
            ' Any exception ends the walk, and the items added so far stay in the menu.
            If e.Message.ToString = "Object reference not set to an instance of an object." Then
            End If
        End Try

    End Sub

    Private Sub TreeView1_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TreeView1.MouseClick
        'holen der koordinaten für das klicken in der treeview
        Dim ClickPoint As Point = e.Location

        ' Auswahl http://msdn.microsoft.com/de-de/library/system.windows.forms.treeview.getnodeat%28v=VS.90%29.aspx
        Dim SelectedNode As TreeNode = TreeView1.GetNodeAt(ClickPoint)

        If e.Button = Windows.Forms.MouseButtons.Left Then

            If Not SelectedNode Is Nothing Then 'prüfen ob überhaupt ein Node angeklickt wurde

                TreeView1.SelectedNode = SelectedNode

                ' Removes the image whose key equals the selected node's ImageKey from the tree's
                ' shared ImageList. An absent key removes nothing.
                CType(SelectedNode.TreeView.ImageList, ImageList).[Images].RemoveByKey(TreeView1.SelectedNode.[ImageKey])
            End If
        End If 'ende der prüfung ob überhaupt Left angeklickt wurde

    End Sub

    Private Sub TreeView1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TreeView1.KeyUp
        If e.KeyCode = Keys.Delete Then
        End If
    End Sub

    Private Sub TreeView1_DoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TreeView1.MouseDoubleClick
        Dim KontoMapName As String


        Dim selectedNode As TreeNode = TreeView1.SelectedNode

        If selectedNode Is Nothing Then
            Exit Sub
        End If

        KontoMapName = selectedNode.Name

        ' Levels count from 0 at the roots, so only nodes four levels deep react.
        If selectedNode.Level = 3 Then
            NameTeilGuthabenToolstripmenuitemGlick(DGHT.KontoMapSpaltennamenzuGeändertenNamen.GetNewName(KontoMapName))
        End If

    End Sub

    ''' <summary>
    ''' Adds a child named after the clicked menu item under the current selection, so a node must
    ''' be selected first.
    ''' </summary>
    Private Sub TMnuAddItemClick(ByVal sender As Object, ByVal e As System.EventArgs)


        Dim tvn As New TreeNode

        Dim tvn2 As New TreeNode

        tvn2.Text = CType(sender, ToolStripMenuItem).ToString
        tvn2.Name = CType(sender, ToolStripMenuItem).ToString

        TreeView1.SelectedNode.Nodes.Add(tvn2)

    End Sub

    Public Sub ReplaceText_in_Node(ByVal Nodetext As String, ByVal NewText As String)

        If Nodetext <> NewText Then

            ' Find matches on Name, not Text, and searches every level.
            Dim filterNodes = Me.TreeView1.Nodes.Find(Nodetext, True)

            If filterNodes.Length > 0 Then
                ' SingleOrDefault throws if two nodes share that Name.
                filterNodes.SingleOrDefault.Text = NewText
            End If
        End If
    End Sub

    Private Sub frmBenutzerverwaltung_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Validating
        Dim hhg As Integer = 0
    End Sub

    Private Sub frmBenutzerverwaltung_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Validated
        Dim hhg As Integer = 0
    End Sub

    Private Sub TreeView1_NodeMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeNodeMouseClickEventArgs) Handles TreeView1.NodeMouseClick

        ' Each right click appends entries to tmnu; only "Gludernweck" is wired to
        ' TMnuAddItemClick.
        If e.Button = Windows.Forms.MouseButtons.Right Then
            Dim heh As New ScriptEngine

            tmnu.Add("TestEntry")
            tmnu.Add("Gludernweck", New System.EventHandler(AddressOf TMnuAddItemClick))
            tmnu.Add("TestEntry3")
            tmnu.Add("Kaka")
            ContextMenuStrip1.Items.Clear()
            ' The menu is rebuilt from scratch each time and is only shown when a "Tests" root
            ' node exists.
            If TreeView1.Nodes.Item("Tests") IsNot Nothing Then
                AddNodesToContextMenu(TreeView1.Nodes.Item("Tests"))
                ContextMenuStrip1.Show(TreeView1, e.Location)
            End If
        End If
    End Sub

    Private Sub frmBenutzerverwaltung_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        ' Runs on every close, including closes that are later cancelled elsewhere.
        SaveSettings()
    End Sub

    Private Sub frmBenutzerverwaltung_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load


        Call Fill_TreeNode_with_Data()
    End Sub
End Class
