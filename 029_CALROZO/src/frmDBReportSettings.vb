''' <summary>
''' Edits the settings of one DBReportPro in place: every grid edit, color pick, toggle and combo
''' choice is written straight into _DBRep, with no separate apply step. The grid holds one row per
''' data group, with columns for name, line color, factor, offset, line style and invert.
''' ReloadSettings must run before the grid shows anything, since it fills the name list and adds
''' DataGroupCount rows before GetSettings indexes them. GetSettings is also the refresh path after
''' a form-level color changes. The form background is drawn as a radial gradient from white into
''' BackColor.
''' </summary>
Public Class frmDBReportSettings

   Private _DBRep As DBReportPro

#Region "Init Form & Load Settings"

   Public Sub New(ByVal DBRep As DBReportPro, ByVal authorized As Boolean)
      InitializeComponent()
      Me._DBRep = DBRep
      Me.SetComboBoxValues()
   End Sub

   Private Sub SetComboBoxValues()

      cmbXMarking.Items.Clear()
      ' Items are the integers 0 to 24 in order, so an item's index equals its value;
      ' XMarkingChanged relies on this when it stores SelectedIndex.
      For i = 0 To 24
         cmbXMarking.Items.Add(i)
      Next

      'SetComboBox
      Dim array As Array = System.Enum.GetNames(GetType(DBReportLineStyle))
      With Me.clmStyle
         ' The style column offers enum names as strings; GetSettings writes ToString values and
         ' CellValueChanged parses them back.
         .DataSource = array
      End With
   End Sub

   Private Sub GetSettings()
      ' Assumes the grid already has DataGroupCount rows, as ReloadSettings provides. Each cell
      ' assignment raises CellValueChanged, which stores the value back into _DBRep.
      For i = 0 To Me._DBRep.DataGroupCount - 1
         Dim crtRow As DataGridViewRow = dgvSettings.Rows(i)
         crtRow.Cells(0).Value = _DBRep.DataGroupNames(i)
         crtRow.Cells(1).Value = _DBRep.LineColors(i)
         crtRow.Cells(2).Value = _DBRep.Faktor(i)
         crtRow.Cells(3).Value = _DBRep.Offset(i)
         crtRow.Cells(4).Value = _DBRep.LineStyles(i).ToString
         crtRow.Cells(5).Value = _DBRep.Invert(i)
      Next

      Me.cmbXMarking.SelectedItem = Me._DBRep.XMarking
      Me.btnMaxValuesVisible.Text = IIf(Me._DBRep.MaxValuesVisible, "Ja", "Nein")
      Me.lblBackColor.BackColor = Me._DBRep.BackColor
      Me.lblAxisColor.BackColor = Me._DBRep.XColor
   End Sub

   Public Sub ReloadSettings()
      Me.clmValue.Items.Clear()

      For Each itm In Me._DBRep.DataGroupNames
         Me.clmValue.Items.Add(itm)
      Next

      dgvSettings.Rows.Clear()
      ' Rows must exist before GetSettings indexes them by group number.
      dgvSettings.Rows.Add(_DBRep.DataGroupCount)
      Me.GetSettings()
   End Sub


#End Region

#Region "Setting Eventhandlers"

   Private Sub SelectColor(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblBackColor.Click, lblAxisColor.Click
      Dim clrDialog As New ColorDialog

      If clrDialog.ShowDialog = Windows.Forms.DialogResult.OK Then
         If sender Is lblAxisColor Then
            Me._DBRep.XColor = clrDialog.Color

         ElseIf sender Is lblBackColor Then
            Me._DBRep.BackColor = clrDialog.Color

         End If

         ' Re-reads all settings so the clicked label shows the newly picked color.
         Me.GetSettings()
      End If
   End Sub

   Private Sub XMarkingChanged(ByVal sender As Object, ByVal e As System.EventArgs)
      Me._DBRep.XMarking = cmbXMarking.SelectedIndex
   End Sub


   Private Sub MaxValuesVisibleChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMaxValuesVisible.Click
      ' Toggle first, then relabel with Ja or Nein so the text matches the new state.
      Me._DBRep.MaxValuesVisible = Not Me._DBRep.MaxValuesVisible
      Me.btnMaxValuesVisible.Text = IIf(Me._DBRep.MaxValuesVisible, "Ja", "Nein")
   End Sub

   Private Sub dgvSettings_CurrentCellDirtyStateChanged(ByVal sender As Object, ByVal e As EventArgs) Handles dgvSettings.CurrentCellDirtyStateChanged
      'The first line will check if the current cell in dgvSettings is a Checkbox cell...
      'If so, the second line will commit the data.
      If dgvSettings.IsCurrentCellDirty() AndAlso Me.dgvSettings.CurrentCell.GetType Is GetType(DataGridViewCheckBoxCell) Then
         Me.dgvSettings.CommitEdit(DataGridViewDataErrorContexts.Commit)
      End If
   End Sub


   Private Sub dgvSettings_CellValueChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvSettings.CellValueChanged
      If dgvSettings.Rows.Count <= 0 OrElse e.ColumnIndex < 0 OrElse e.RowIndex < 0 Then Exit Sub
      Dim Actrow = dgvSettings.Rows(e.RowIndex)

      ' The style is re-parsed on every cell change, whatever column changed. The check skips rows
      ' whose style cell is still empty, as while GetSettings fills columns 0 to 3 before column
      ' 4.
      If Actrow.Cells(4).Value IsNot Nothing Then
         Me._DBRep.LineStyles(e.RowIndex) = System.Enum.Parse(GetType(DBReportLineStyle), Actrow.Cells(4).Value)
      End If

      Select Case e.ColumnIndex
         Case 0
            Me._DBRep.DataGroup(e.RowIndex) = Actrow.Cells(0).Value
         Case 1
            Me._DBRep.LineColors(e.RowIndex) = Actrow.Cells(1).Value

         Case 2
            Me._DBRep.Faktor(e.RowIndex) = Actrow.Cells(2).Value
         Case 3
            Me._DBRep.Offset(e.RowIndex) = Actrow.Cells(3).Value
         Case 5
            Me._DBRep.Invert(e.RowIndex) = Actrow.Cells(5).Value

         ' Column 4 lands here, after its style was already stored above.
         Case Else
            Debug.Print("Droping damned message")
      End Select

   End Sub


   Private Sub dgvSettings_CellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvSettings.CellClick
      If e.ColumnIndex = 1 AndAlso e.RowIndex > -1 Then
         Dim clrDialog As New ColorDialog
         With CType(dgvSettings.Rows(e.RowIndex).Cells(1), DataGridViewTextBoxCell)
            ' Tag holds the row's current color, copied there by dgvSettings_CellPainting, so the
            ' dialog opens on it.
            clrDialog.Color = .Tag
            If clrDialog.ShowDialog = Windows.Forms.DialogResult.OK Then
               .Style.BackColor = clrDialog.Color
               .Tag = clrDialog.Color
               Me._DBRep.LineColors(e.RowIndex) = clrDialog.Color
            End If
         End With

      End If

   End Sub

   Private Sub dgvSettings_ColumnDisplayIndexChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewColumnEventArgs) Handles dgvSettings.ColumnDisplayIndexChanged
      ' Every column reorder flips LegendAtBottom; the new column order itself is not read.
      Me._DBRep.LegendAtBottom = Not Me._DBRep.LegendAtBottom
   End Sub

   Private Sub dgvSettings_CellPainting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellPaintingEventArgs) Handles dgvSettings.CellPainting
      If e.ColumnIndex = 1 AndAlso e.RowIndex > -1 AndAlso e.Value IsNot Nothing Then
         ' Keeps the cell Tag in step with the color value each time the cell paints.
         Dim clr As Color = CType(e.Value, Color)
         CType(dgvSettings.Rows(e.RowIndex).Cells(1), DataGridViewTextBoxCell).Tag = clr
      End If
   End Sub


#End Region

   Private Sub frmDBReportSettings_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) _
      Handles Me.FormClosing

   End Sub

#Region "KeyHandling"

   Private Sub frmDBReportSettings_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) _
      Handles Me.KeyUp
      If e.KeyCode = Keys.Escape Then
         Me.Close()
      End If
   End Sub

#End Region

   Private Sub frmDBReportSettings_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

      Me.btnMaxValuesVisible.Text = IIf(Me._DBRep.MaxValuesVisible, "Ja", "Nein")

      ' Picked by value among items 0 to 24; a value that matches no item leaves nothing selected.
      Me.cmbXMarking.SelectedItem = Me._DBRep.XMarking
   End Sub

#Region "Color with Texture"

   Private Sub SettingsPanel_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs)

      drawTexture(e.Graphics, Me.ClientRectangle)

   End Sub

   Private Sub drawTexture(ByVal grfx As Graphics, ByVal rc As Rectangle)

      grfx.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
      Dim Vos As Double = Me.Width / 2
      Dim nos As Double = Me.Height / 2
      ' The gradient circle is centred on the form with the larger half-size as radius: a 400 by
      ' 300 form gives centre (200, 150) and radius 200, so the bounding square is (0, -50, 400,
      ' 400) and spans the full width.
      Dim rad As Double = Math.Max(Vos, nos)

      Dim pc As Drawing2D.PathGradientBrush
      Dim pth As New Drawing2D.GraphicsPath
      pth.AddEllipse(CSng(Vos - rad), CSng(nos - rad), CSng(2 * rad), CSng(2 * rad))

      pc = New Drawing2D.PathGradientBrush(pth)

      ' White at the centre fades to the form's BackColor at the circle's edge; both surround
      ' points use that same color.
      pc.CenterColor = Color.White
      Dim cols(1) As Color
      cols(0) = Me.BackColor
      cols(1) = Me.BackColor
      pc.SurroundColors = cols

      grfx.FillRectangle(pc, rc)

      pc.Dispose()
      pth.Dispose()
   End Sub

   Private Function GetTexturedBMP() As Bitmap
      ' Bitmap needs positive sizes, so a zero client area, for example on a minimized form,
      ' becomes 1 pixel. The caller owns the returned bitmap and must dispose it.
      Dim bmp As New Bitmap(Math.Max(1, Me.ClientSize.Width), Math.Max(1, Me.ClientSize.Height))
      Dim grfx As Graphics = Graphics.FromImage(bmp)
      drawTexture(grfx, New Rectangle(0, 0, bmp.Width, bmp.Height))
      grfx.Dispose()
      Return bmp
   End Function

#End Region

End Class
