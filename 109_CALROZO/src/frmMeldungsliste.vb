''' <summary>
''' Shows a list of messages in the three-column ListView lvMeldungen and keeps its layout fixed.
''' The form is created hidden. Whenever the list resizes, its width is shared among the columns,
''' and the form's width is forced back to a constant. Pressing Escape closes the form. In
''' multi-select mode, a right-click deselects one item.
''' </summary>
Public Class frmMeldungsliste

    ' Liste mit allen existierenden Instanzen
    ' dieser Klasse:
    Private Shared instances As New ArrayList
    Private m_Initialized As Boolean
    Private m_Locked As Boolean
    Private m_Count As Integer
    Private m_SortAscending As Boolean
    Private m_ArchiveName As String
    Private m_SortColumn As Integer
    Private m_Shrink As Boolean
    Private m_LastPosition As Point

    ' Standard-Konstruktor:
    Public Sub New()
        MyBase.New()

        ' 1) Control-Defaults und explizite
        '     Initialisierungen gemäß Designer:
        InitializeComponent()

        ' 2) Eigencode:
        '   Position setzen (verbergen, und erst 
        '   beim Auf-Front-Bringen anzeigen):
        Me.Visible = False

    End Sub

    Private Sub lvMeldungen_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lvMeldungen.Resize
        ' Columns 1 and 2 each get a tenth of the client width, rounded down by integer division.
        ' Column 0 gets the rest, so the three always sum exactly to the client width. For
        ' example, 605 pixels gives 60, 60 and 485.
        lvMeldungen.Columns(1).Width = lvMeldungen.ClientSize.Width \ 10
        lvMeldungen.Columns(2).Width = lvMeldungen.ClientSize.Width \ 10
        lvMeldungen.Columns(0).Width = lvMeldungen.ClientSize.Width - 2 * (lvMeldungen.ClientSize.Width \ 10)


    End Sub

    Private Sub lvMeldungen_ColumnWidthChanged(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ColumnWidthChangedEventArgs) Handles lvMeldungen.ColumnWidthChanged
        ' When the user drags column 1 or 2, column 0 absorbs the difference so the total stays
        ' equal to the client width. For example, at 605 pixels with columns 1 and 2 at 100 and
        ' 60, column 0 becomes 445.
        lvMeldungen.Columns(0).Width = lvMeldungen.ClientSize.Width - (lvMeldungen.Columns(1).Width + lvMeldungen.Columns(2).Width)
    End Sub

    Private Sub lvMeldungen_MouseClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lvMeldungen.MouseClick
        ' Only in multi-select mode, and only for right-clicks, does this remove one item from the
        ' selection. Left and middle clicks leave it untouched.
        If Me.lvMeldungen.MultiSelect Then
            If e.Button <> Windows.Forms.MouseButtons.Right Then Exit Sub
            Dim S As Point = e.Location
            Dim P As Integer = Me.lvMeldungen.SelectedIndices.Count
            If P > 0 Then
                ' Takes the last entry of SelectedIndices and unselects that item. For example,
                ' with indices 2, 5 and 7 selected, item 7 is deselected. With nothing selected,
                ' nothing happens.
                Dim nr As Integer = Me.lvMeldungen.SelectedIndices.Item(P - 1)
                Dim elem As ListViewItem = Me.lvMeldungen.Items(nr)
                elem.Selected = False

            End If


        End If

    End Sub


    Private Sub AddEntry(ByVal descr As String)

    End Sub

    Private Sub AddEntryWithInfo(ByVal descr As String, ByVal displayInfo As String)

    End Sub

    Private Sub UpdateEntry(ByVal statusInfo As String, ByVal existingInfo As String)

    End Sub

    Private Function FindEntryIndex(ByVal NR As Integer) As Integer

    End Function

    Private Function FindInsertIndex(ByVal NR As Integer) As Integer

    End Function

    Private Sub RefreshList(Optional ByVal ReloadArchive As Boolean = False, Optional ByVal ArchiveName As String = "")
        Dim BiB_Flag As Boolean



    End Sub

    Protected Overloads Overrides Sub OnLoad(ByVal e As EventArgs)
        ' Basisklassen-Eventhandler ausführen:
        MyBase.OnLoad(e)

    End Sub

    Private Sub InsertSorted()

    End Sub

    Private Sub lvMeldungen_ColumnClick(ByVal sender As Object, ByVal e As ColumnClickEventArgs)

    End Sub

    Private Sub SetTopPosition()

    End Sub

    Private Sub frmMeldungsliste_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs)
        Select Case e.KeyCode
            Case Keys.Escape
                Me.Close()

            Case Keys.Up

        End Select

    End Sub

    Private Sub frmMeldungsliste_Closed(ByVal sender As System.Object, ByVal e As System.EventArgs)
    End Sub

    Private Sub frmMeldungsliste_Closing(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs)
        ' Exit routine
        Visible = False

    End Sub

    Private Sub FixWidth(ByVal sender As Object, ByVal e As EventArgs) Handles Me.GotFocus, Me.Activated, Me.MouseClick, Me.DragEnter, Me.ContextMenuChanged, Me.ClientSizeChanged
        ' The width is reset to 630 on focus, activation, click, drag-enter, context-menu change
        ' and any client-size change. As a result, a user resize snaps the width back while the
        ' height is left alone.
        Me.Width = 630
    End Sub


    Private Sub lvMeldungen_MouseEnter(ByVal sender As Object, ByVal e As EventArgs) Handles lvMeldungen.MouseEnter
        ' A Static local keeps its value between calls of this handler and is initialised only
        ' once.
        Static locked As Boolean = False

    End Sub

    Private Sub lvMeldungen_MouseLeave(ByVal sender As Object, ByVal e As EventArgs)
        Static locked As Boolean = False

    End Sub

    Private Sub lvMeldungen_MouseHover(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)

    End Sub

    Private Sub HandleUpdate(ByVal sender As Object, ByVal e As EventArgs)


    End Sub

    Private Sub frmMeldungsliste_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs)

    End Sub

    Private Sub HandleChange(ByVal sender As Object, ByVal e As EventArgs)

    End Sub

End Class
