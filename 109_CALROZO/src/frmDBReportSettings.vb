' A settings dialog edits a report's settings in a grid, whose value column offers choices from a
' fixed list. Each time the grid paints, the choice list is rebuilt: choices already used by the
' report's settings are taken out unless a grid row still holds them. The Delete key removes the
' first selected grid row.
Imports System.Drawing.Drawing2D

Public Class frmDBReportSettings

    ''' <summary>
    ''' Held by this instance only, so a closed form is not kept referenced by the class.
    ''' </summary>
    Private ToSaveSettings As New ArrayList
    Private ReportPro As DBReportPro

    ''' <summary>
    ''' ReportPro has to be set before the grid first paints, because painting reads its DBSettings.
    ''' </summary>
    Public Sub New(ByVal DBRep As DBReportPro, ByVal authorized As Boolean)
        InitializeComponent()
        Me.ReportPro = DBRep
    End Sub

    '##########################################################################################
    Private Sub GetValuesList()
        ' Gathers the SettingItem of every report setting, in order.
        Dim UsedItems As New ArrayList
        For i As Integer = 0 To Me.ReportPro.DBSettings.Count - 1
            UsedItems.Add(Me.ReportPro.DBSettings(i).SettingItem)
        Next
        'Tstweise füllen
        Me.clmValue.Items.Clear()
        With Me.clmValue.Items
            .AddRange(New String() {"NoAvailable", "YValue", "MaxValue", "MinValue", "AvgValue", "MathValue", _
                                    "MaxLimit", "MinLimit", "AVGLimit", "MathLimit", _
                                    "Laufzeit", "Abweichung", "Verzug", "Mittellaufzeit", _
                                    "MaxVerzug", "MinVerzug"})
            For i As Integer = 0 To UsedItems.Count - 1
                ' "NoAvailable" stays in the list even when used, so several rows may hold it;
                ' every other used item is offered only once, unless a grid row still holds it.
                If Not UsedItems(i) = "NoAvailable" AndAlso Not IsValueInGrid(UsedItems(i)) Then
                    ' For example, if a setting uses "MaxValue" and no grid row holds it,
                    ' "MaxValue" is no longer offered.
                    .Remove(UsedItems(i))
                End If
            Next
            ' "OK" is added after the removals, so the loop never takes it out.
            .Add("OK")
            Me.clmValue.Sorted = True
        End With
    End Sub


    Private Function IsValueInGrid(ByVal item As Object) As Boolean
        For Each row As DataGridViewRow In Me.dgvSettings.Rows
            ' Object.Equals also matches when both are Nothing, and the new-row placeholder is
            ' checked too.
            If Object.Equals(row.Cells(Me.clmValue.Index).Value, item) Then Return True
        Next
        Return False
    End Function

    Private Sub frmDBReportSettings_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        ToSaveSettings.Add(Me)
    End Sub

    Private Sub dgvSettings_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles dgvSettings.KeyDown
        If e.KeyCode = Keys.Delete Then
            'selektionlöschen
            If Not Me.dgvSettings.SelectedRows.Count = 0 AndAlso Not Me.dgvSettings.SelectedRows(0).IsNewRow Then
                ' The new-row placeholder is skipped because the grid cannot remove it.
                Me.dgvSettings.Rows.Remove(Me.dgvSettings.SelectedRows(0))
            End If
        End If
    End Sub

    Private Sub dgvSettings_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles dgvSettings.Paint
        ' Rebuilding on every paint keeps the choices in step with the grid's edits.
        Me.GetValuesList()
    End Sub

    'Bild aus des DGV
    Private Sub SettingsToBitmap(ByVal g As Graphics, ByVal rect As Rectangle)

    End Sub

    Private Function GetBitmap() As Bitmap
        ' The bitmap takes the whole form's size, not the grid's.
        Dim myImage As New Bitmap(Me.Width, Me.Height)
        Using Graphics.FromImage(myImage)
        End Using
        Return myImage
    End Function

End Class
