''' <summary>
''' A settings window that shows and edits the display options of a DBReportPro report: per-line
''' value column, colour, factor, offset, style and mode, plus background colour, grid colour,
''' visible value count and X-axis marking. The constructor fills the lists with SetComboBoxValues,
''' copies the report's current values into the controls with GetSettings, and only then attaches
''' the edit handlers, and only when the caller is authorized and the report is in Diagram view.
''' Each handler writes its change straight into the report and redraws it. Per-line controls inside
''' pnlValues are matched by name prefix, and the last character of the name is parsed as the line
''' index, checked against MaxLines. Closing saves the report's INI settings and drops the
''' reference. The header bars are painted once into a cached bitmap; clicking above the factor and
''' offset columns swaps those columns, flips OffsetFirst and discards the cache.
''' </summary>
Public Class frmDBReportSettings
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Report being edited. Every handler checks it for Nothing first, because the Closing handler
    ''' clears it.
    ''' </summary>
    Private _DBRep As DBReportPro
    ''' <summary>
    ''' The background is built on the first paint, and again after a column swap, from the control
    ''' positions at that moment and then reused. It is released in Dispose.
    ''' </summary>
    Private _bmpOff As Bitmap 'Kopiervorlage
    ''' <summary>
    ''' Authorization passed to the constructor, kept so ReloadSettings and the header click can
    ''' apply the same rule later.
    ''' </summary>
    Private _authorized As Boolean

    Public Sub New(ByVal DBRep As DBReportPro, ByVal authorized As Boolean)
        MyBase.New()
        InitializeComponent()
        SetIcon(Me)
        ' Paired with the reset in the Closing handler: the flag is set here and cleared there, so
        ' both must stay in place together.
        Me.TopMost = True
        If fr IsNot Nothing AndAlso fr.Statusleiste IsNot Nothing Then
            fr.Statusleiste.SuppressTopMost = True
        End If

        _DBRep = DBRep
        _authorized = authorized
        ' The lists must be filled before GetSettings runs, because GetSettings selects entries by
        ' their position in these lists.
        SetComboBoxValues(authorized)
        GetSettings()

        If _DBRep IsNot Nothing Then
            If _DBRep.Feldname IsNot Nothing Then
                ' The window caption is replaced only when the trimmed field name is not empty;
                ' otherwise the designer caption stays.
                Dim Title As String = _DBRep.Feldname.Trim
                If Title <> String.Empty Then Me.Text = Title
            End If
        End If

        ' Handlers are attached only after GetSettings has set the starting values, so those
        ' initial selections are not written back into the report.
        If authorized AndAlso _DBRep.View = DBReportView.Diagram Then
            ' Routing is by control type: every Panel in pnlValues opens the colour dialog, and
            ' every Button opens the numeric dialog, whose handler then tells factor from offset
            ' by name.
            For Each Ctl As Control In pnlValues.Controls
                Select Case True
                    Case TypeOf Ctl Is ComboBox
                        Dim cmb As ComboBox = DirectCast(Ctl, ComboBox)
                        AddHandler cmb.SelectedIndexChanged, AddressOf ComboBoxChanged
                        cmb = Nothing
                    Case TypeOf Ctl Is Panel
                        Dim lbl As Panel = DirectCast(Ctl, Panel)
                        AddHandler lbl.Click, AddressOf SelectColor
                        lbl = Nothing
                    Case TypeOf Ctl Is Button
                        Dim btn As Button = DirectCast(Ctl, Button)
                        AddHandler btn.Click, AddressOf NumericValueChanged
                        btn = Nothing
                    Case TypeOf Ctl Is CheckBox
                        Dim chk As CheckBox = DirectCast(Ctl, CheckBox)
                        AddHandler chk.CheckStateChanged, AddressOf CheckBoxChanged
                        chk = Nothing
                End Select
            Next

            ' These four controls sit outside pnlValues, so the loop above does not reach them and
            ' they are wired one by one.
            AddHandler lblBackColor.Click, AddressOf SelectColor
            AddHandler lblAxisColor.Click, AddressOf SelectColor
            AddHandler btnMaxValuesVisible.Click, AddressOf MaxValuesVisibleChanged
            AddHandler cmbXMarking.SelectedIndexChanged, AddressOf ComboBoxChanged
        Else
            ' Read-only mode: every value stays visible but cannot be changed.
            For Each Ctl As Control In pnlValues.Controls
                Ctl.Enabled = False
            Next
            lblBackColor.Enabled = False
            lblAxisColor.Enabled = False
            btnMaxValuesVisible.Enabled = False
            cmbXMarking.Enabled = False
        End If

    End Sub

    Private Sub frmDBReportSettings_CE_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        If fr IsNot Nothing AndAlso fr.Statusleiste IsNot Nothing Then
            fr.Statusleiste.SuppressTopMost = False
        End If
        ' Changes made through the handlers reach the report straight away; this call persists
        ' them before the reference is dropped.
        If _DBRep IsNot Nothing Then _DBRep.SaveINI()
        _DBRep = Nothing
    End Sub

    ''' <summary>
    ''' The colour picked in frmCustomColorDialog goes into the clicked panel and then into the
    ''' report. Background and grid colour are matched by control name; any other panel is treated
    ''' as a line colour.
    ''' </summary>
    Private Sub SelectColor(ByVal sender As Object, ByVal e As System.EventArgs)
        If _DBRep IsNot Nothing Then
            If TypeOf sender Is Panel Then
                Dim lbl As Panel = DirectCast(sender, Panel)
                Dim dlg As frmCustomColorDialog = New frmCustomColorDialog(lbl.BackColor)
                dlg.ShowDialog()
                ' The dialog's SelectedColor is applied whatever ShowDialog returned.
                lbl.BackColor = dlg.SelectedColor
                Select Case True
                    Case lbl.Name = lblBackColor.Name
                        _DBRep.BackGroundColor = dlg.SelectedColor
                        ' UpdateBrush takes -1 for the background and -2 for the grid, and a line
                        ' index for a line colour.
                        _DBRep.UpdateBrush(-1)
                        ' The report is marked transparent whenever the new background alpha is
                        ' not 255, for example alpha 128 gives True and 255 gives False.
                        _DBRep.Transparent = (_DBRep.BackGroundColor.A <> 255)
                        _DBRep.Invalidate()
                    Case lbl.Name = lblAxisColor.Name
                        _DBRep.AxisColor = dlg.SelectedColor
                        _DBRep.UpdateBrush(-2)
                        _DBRep.Invalidate()
                    Case Else
                        Dim Index As Integer
                        ' Only the last character of the name is read, so lblColor3 gives index 3,
                        ' and only indexes 0 to 9 can be addressed this way.
                        If IntegerTryParse(lbl.Name.Substring(lbl.Name.Length - 1, 1), Index) Then
                            If Index >= 0 AndAlso Index < _DBRep.MaxLines Then
                                _DBRep.LineColors(Index) = dlg.SelectedColor
                                _DBRep.UpdateBrush(Index)
                            End If
                        End If
                        _DBRep.Invalidate()
                End Select
                dlg.Dispose()
                dlg = Nothing
                lbl = Nothing
            End If
        End If
    End Sub

    ''' <summary>
    ''' Handles the value-column and style lists of every line and the X-axis list, telling them
    ''' apart by name.
    ''' </summary>
    Private Sub ComboBoxChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        If _DBRep IsNot Nothing Then
            If TypeOf sender Is ComboBox Then
                Dim cmb As ComboBox = DirectCast(sender, ComboBox)
                Select Case True
                    Case cmb.Name.StartsWith("cmbValue", StringComparison.InvariantCultureIgnoreCase)
                        Dim Index As Integer
                        If IntegerTryParse(cmb.Name.Substring(cmb.Name.Length - 1, 1), Index) Then
                            If Index >= 0 AndAlso Index < _DBRep.MaxLines Then
                                If cmb.SelectedIndex >= 0 Then
                                    ' Item 0 is the blank entry added by SetComboBoxValues, so the
                                    ' stored value is the position among the non-empty headers:
                                    ' selecting the third item (index 2) stores 1. No selection
                                    ' stores -1.
                                    _DBRep.DisplayValues(Index) = cmb.SelectedIndex - 1
                                Else
                                    _DBRep.DisplayValues(Index) = -1
                                End If
                                _DBRep.Invalidate()
                            End If
                        End If

                    Case cmb.Name.StartsWith("cmbStyle", StringComparison.InvariantCultureIgnoreCase)
                        Dim Index As Integer
                        If IntegerTryParse(cmb.Name.Substring(cmb.Name.Length - 1, 1), Index) Then
                            If Index >= 0 AndAlso Index < _DBRep.MaxLines Then
                                ' The list position is compared with DBReportLineStyle values, so
                                ' the item order Line, Fill, Box, Dot in SetComboBoxValues must
                                ' match those values; any other position, including -1, becomes
                                ' Line.
                                Select Case cmb.SelectedIndex
                                    Case DBReportLineStyle.FilledArea
                                        _DBRep.LineStyles(Index) = DBReportLineStyle.FilledArea
                                    Case DBReportLineStyle.Box
                                        _DBRep.LineStyles(Index) = DBReportLineStyle.Box
                                    Case DBReportLineStyle.Dot
                                        _DBRep.LineStyles(Index) = DBReportLineStyle.Dot
                                    Case Else
                                        _DBRep.LineStyles(Index) = DBReportLineStyle.Line
                                End Select
                                _DBRep.Invalidate()
                            End If
                        End If
                    Case cmb.Name = "cmbXMarking"
                        Dim Index As Integer = cmb.SelectedIndex
                        If Index >= 0 Then
                            ' Uses the same minus-one rule as the value lists, so the blank entry
                            ' stores -1. UpdateXAxis is then called in place of Invalidate.
                            _DBRep.XMarking = Index - 1
                        Else
                            _DBRep.XMarking = -1
                        End If
                        _DBRep.UpdateXAxis()
                End Select
                cmb = Nothing
            End If
        End If
    End Sub

    ''' <summary>
    ''' Copies a chkMode box's checked state into LineModes for the line whose index is the last
    ''' character of its name.
    ''' </summary>
    Private Sub CheckBoxChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        If _DBRep IsNot Nothing Then
            If TypeOf sender Is CheckBox Then
                Dim chk As CheckBox = DirectCast(sender, CheckBox)
                Select Case True
                    Case chk.Name.StartsWith("chkMode", StringComparison.InvariantCultureIgnoreCase)
                        Dim Index As Integer
                        If IntegerTryParse(chk.Name.Substring(chk.Name.Length - 1, 1), Index) Then
                            If Index >= 0 AndAlso Index < _DBRep.MaxLines Then
                                If chk.Checked Then
                                    _DBRep.LineModes(Index) = True
                                Else
                                    _DBRep.LineModes(Index) = False
                                End If
                                _DBRep.Invalidate()
                            End If
                        End If
                End Select
                chk = Nothing
            End If
        End If
    End Sub

    ''' <summary>
    ''' Factor and offset buttons share this handler. The button's current text seeds the numeric
    ''' dialog, and on OK the result is stored under Factors or Offsets, chosen by the button's name
    ''' prefix.
    ''' </summary>
    Private Sub NumericValueChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        If _DBRep IsNot Nothing Then
            If TypeOf sender Is Button Then
                Dim btn As Button = DirectCast(sender, Button)
                Dim Index As Integer
                If IntegerTryParse(btn.Name.Substring(btn.Name.Length - 1, 1), Index) Then
                    If Index >= 0 AndAlso Index < _DBRep.MaxLines Then
                        ' The button text has to convert to Decimal here; GetSettings fills it
                        ' from the stored Double, and edits only write back text that has already
                        ' parsed.
                        stfrmNumerisch.value = Convert.ToDouble(Convert.ToDecimal(btn.Text))
                        stfrmNumerisch.sValue = btn.Text
                        ' Fields of stfrmNumerisch are set before the dialog is created, which
                        ' suggests frmNumerisch reads them as it opens; the result comes back
                        ' through sValue below.
                        stfrmNumerisch.MinWert = -10000.0#
                        stfrmNumerisch.MaxWert = 10000.0#
                        stfrmNumerisch.sMaxWert = stfrmNumerisch.MaxWert.ToString()
                        stfrmNumerisch.sMinWert = stfrmNumerisch.MinWert.ToString()
                        stfrmNumerisch.Komma = 3
                        Dim dlg As frmNumerisch = New frmNumerisch()

                        ' Nothing changes on Cancel. On OK, the button text and the report are
                        ' updated only when the returned text parses as a Double.
                        If dlg.ShowDialog() = Windows.Forms.DialogResult.OK Then
                            Dim stvalue As String = stfrmNumerisch.sValue
                            Select Case True
                                Case btn.Name.StartsWith("btnFactor", StringComparison.InvariantCultureIgnoreCase)
                                    Dim dvalue As Double
                                    If DoubleTryParse(stvalue, dvalue) Then
                                        btn.Text = stvalue
                                        _DBRep.Factors(Index) = dvalue
                                        _DBRep.Invalidate()
                                    End If
                                Case btn.Name.StartsWith("btnOffset", StringComparison.InvariantCultureIgnoreCase)
                                    Dim dvalue As Double
                                    If DoubleTryParse(stvalue, dvalue) Then
                                        btn.Text = stvalue
                                        _DBRep.Offsets(Index) = dvalue
                                        _DBRep.Invalidate()
                                    End If
                            End Select
                            stvalue = Nothing
                        End If
                        dlg.Dispose()
                        dlg = Nothing
                    End If
                End If
                btn = Nothing
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same dialog flow for the number of visible values: the limits are 0 to Integer.MaxValue,
    ''' Komma is 0, and the result must parse as an Integer before SetMaxValuesVisible receives it.
    ''' </summary>
    Private Sub MaxValuesVisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        If TypeOf sender Is Button Then
            Dim btn As Button = DirectCast(sender, Button)
            stfrmNumerisch.value = Convert.ToDouble(Convert.ToDecimal(btn.Text))
            stfrmNumerisch.sValue = btn.Text
            stfrmNumerisch.MinWert = 0.0#
            stfrmNumerisch.MaxWert = Integer.MaxValue
            stfrmNumerisch.sMaxWert = stfrmNumerisch.MaxWert.ToString()
            stfrmNumerisch.sMinWert = stfrmNumerisch.MinWert.ToString()
            stfrmNumerisch.Komma = 0
            Dim dlg As frmNumerisch = New frmNumerisch()
            Dim ret As Windows.Forms.DialogResult = dlg.ShowDialog()
            If ret = Windows.Forms.DialogResult.OK Then
                Dim stvalue As String = stfrmNumerisch.sValue
                Dim ivalue As Integer
                If IntegerTryParse(stvalue, ivalue) Then
                    btn.Text = stvalue
                    _DBRep.SetMaxValuesVisible(ivalue)
                End If
                stvalue = Nothing
            End If
            dlg.Dispose()
            dlg = Nothing
            btn = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Builds the item lists for every combo box. Style lists get the four fixed names. Value lists
    ''' and the X-axis list get a leading blank entry followed by the report's non-empty headers,
    ''' and the handlers and GetSettings shift positions by one to account for that blank.
    ''' </summary>
    Private Sub SetComboBoxValues(ByVal authorized As Boolean)
        Dim lst As List(Of String) = New List(Of String)
        lst.Add("Line")
        lst.Add("Fill")
        lst.Add("Box")
        lst.Add("Dot")

        Dim lst2 As List(Of String) = New List(Of String)
        lst2.Add(String.Empty)
        If _DBRep IsNot Nothing Then
            Dim Values() As String = _DBRep.Headers
            If Values IsNot Nothing AndAlso Values.Length > 0 Then
                For i As Integer = 0 To Values.Length - 1
                    ' Null and empty headers are skipped, so list positions count only the
                    ' non-empty headers and can differ from positions in Headers.
                    If Values(i) IsNot Nothing AndAlso Values(i) <> String.Empty Then lst2.Add(Values(i))
                Next
            End If
            Values = Nothing
        End If

        For Each Ctl As Control In pnlValues.Controls
            If Ctl IsNot Nothing AndAlso TypeOf Ctl Is ComboBox Then
                Dim cmb As ComboBox = DirectCast(Ctl, ComboBox)
                cmb.DropDownStyle = ComboBoxStyle.DropDownList
                cmb.Enabled = authorized
                ' Items are cleared first, so calling this again from ReloadSettings does not add
                ' duplicate entries.
                cmb.Items.Clear()
                Select Case True
                    Case Ctl.Name.StartsWith("cmbValue", StringComparison.InvariantCultureIgnoreCase)
                        For i As Integer = 0 To lst2.Count - 1
                            cmb.Items.Add(lst2(i))
                        Next
                    Case Ctl.Name.StartsWith("cmbStyle", StringComparison.InvariantCultureIgnoreCase)
                        For i As Integer = 0 To lst.Count - 1
                            cmb.Items.Add(lst(i))
                        Next
                End Select
                cmb = Nothing
            End If
        Next

        cmbXMarking.DropDownStyle = ComboBoxStyle.DropDownList
        cmbXMarking.Enabled = authorized
        cmbXMarking.Items.Clear()
        For i As Integer = 0 To lst2.Count - 1
            cmbXMarking.Items.Add(lst2(i))
        Next

        lst = Nothing
        lst2 = Nothing
    End Sub

    ''' <summary>
    ''' Copies the report's values into the controls: global settings first, then each pnlValues
    ''' control whose last name character is a valid line index.
    ''' </summary>
    Private Sub GetSettings()
        If _DBRep IsNot Nothing Then
            lblBackColor.BackColor = _DBRep.BackGroundColor
            lblAxisColor.BackColor = _DBRep.AxisColor
            btnMaxValuesVisible.Text = _DBRep.MaxValuesVisible.ToString()
            ' The button order on screen must match OffsetFirst. A mismatch swaps the columns
            ' without invalidating the header, because nothing is drawn here.
            If _DBRep.OffsetFirst <> (btnOffset0.Left < btnFactor0.Left) Then SwitchFactorOffset(False)

            Dim iX As Integer = _DBRep.XMarking
            If cmbXMarking.Items IsNot Nothing AndAlso cmbXMarking.Items.Count > 0 Then
                ' Stored values from -1 to Count-2 map to list positions by adding one. With a
                ' blank entry plus four headers, XMarking 2 selects position 3; anything out of
                ' range selects the blank.
                If iX >= 0 AndAlso iX <= cmbXMarking.Items.Count - 2 Then
                    cmbXMarking.SelectedIndex = iX + 1
                Else
                    cmbXMarking.SelectedIndex = 0
                End If
            End If

            For Each Ctl As Control In pnlValues.Controls
                Dim Index As Integer
                ' Controls whose name does not end in a digit fail the parse and are skipped,
                ' which covers any unnumbered control in the panel.
                If IntegerTryParse(Ctl.Name.Substring(Ctl.Name.Length - 1, 1), Index) Then
                    If Index >= 0 AndAlso Index < _DBRep.MaxLines Then
                        Select Case True
                            Case Ctl.Name.StartsWith("cmbStyle", StringComparison.InvariantCultureIgnoreCase)
                                If TypeOf Ctl Is ComboBox Then
                                    Dim cmb As ComboBox = DirectCast(Ctl, ComboBox)
                                    Select Case _DBRep.LineStyles(Index)
                                        Case DBReportLineStyle.FilledArea
                                            cmb.SelectedIndex = DBReportLineStyle.FilledArea
                                        Case DBReportLineStyle.Box
                                            cmb.SelectedIndex = DBReportLineStyle.Box
                                        Case DBReportLineStyle.Dot
                                            cmb.SelectedIndex = DBReportLineStyle.Dot
                                        Case Else
                                            cmb.SelectedIndex = DBReportLineStyle.Line
                                    End Select
                                    cmb = Nothing
                                End If
                            Case Ctl.Name.StartsWith("cmbValue", StringComparison.InvariantCultureIgnoreCase)
                                If TypeOf Ctl Is ComboBox Then
                                    Dim cmb As ComboBox = DirectCast(Ctl, ComboBox)
                                    Dim DispIndex As Integer = _DBRep.DisplayValues(Index)
                                    ' An out-of-range stored column leaves the list with no
                                    ' selection, since SetComboBoxValues has just cleared it.
                                    If DispIndex >= 0 AndAlso DispIndex <= cmb.Items.Count - 2 Then
                                        cmb.SelectedIndex = DispIndex + 1
                                    End If
                                    cmb = Nothing
                                End If
                            Case Ctl.Name.StartsWith("btnFactor", StringComparison.InvariantCultureIgnoreCase)
                                If TypeOf Ctl Is Button Then
                                    Dim btn As Button = DirectCast(Ctl, Button)
                                    btn.Text = _DBRep.Factors(Index).ToString()
                                    btn = Nothing
                                End If
                            Case Ctl.Name.StartsWith("btnOffset", StringComparison.InvariantCultureIgnoreCase)
                                If TypeOf Ctl Is Button Then
                                    Dim btn As Button = DirectCast(Ctl, Button)
                                    btn.Text = _DBRep.Offsets(Index).ToString()
                                    btn = Nothing
                                End If
                            Case Ctl.Name.StartsWith("lblColor", StringComparison.InvariantCultureIgnoreCase)
                                If TypeOf Ctl Is Panel Then
                                    Dim lbl As Panel = DirectCast(Ctl, Panel)
                                    lbl.BackColor = _DBRep.LineColors(Index)
                                    lbl = Nothing
                                End If
                            Case Ctl.Name.StartsWith("chkMode", StringComparison.InvariantCultureIgnoreCase)
                                If TypeOf Ctl Is CheckBox Then
                                    Dim chk As CheckBox = DirectCast(Ctl, CheckBox)
                                    chk.Checked = _DBRep.LineModes(Index)
                                    chk = Nothing
                                End If
                        End Select
                    End If
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Refills the lists and reloads the values from the report using the authorization given at
    ''' construction. Any exception is swallowed, so a failed reload leaves the controls as they
    ''' were.
    ''' </summary>
    Public Sub ReloadSettings()
        Try
            lblBackColor.Focus()
            SetComboBoxValues(_authorized)
            GetSettings()
        Catch
        End Try
    End Sub

    Private Sub frmDBReportSettings_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp
        Select Case e.KeyCode
            Case Keys.Escape
                Me.Close()
                e.Handled = True
            Case Else
                e.Handled = False
        End Select
    End Sub

    Private Sub frmDBReportSettings_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        'Fenster zentrieren
        Me.Location = New Point(glb_DesktopX + CInt((glb_DesktopW - Me.Width) / 2), glb_DesktopY + CInt((glb_DesktopH - Me.Height) / 2))
    End Sub

    ''' <summary>
    ''' A click on the form surface from the top down to pnlValues.Top, and horizontally across both
    ''' first-row factor and offset buttons, swaps the two columns. It works only when authorized
    ''' and a report is present.
    ''' </summary>
    Private Sub frmDBReportSettings_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseUp
        Dim X1 As Integer = Math.Min(btnFactor0.Left, btnOffset0.Left)
        Dim X2 As Integer = Math.Max(btnFactor0.Right, btnOffset0.Right)
        Dim Y1 As Integer = 0
        Dim Y2 As Integer = pnlValues.Top
        If _DBRep IsNot Nothing AndAlso _authorized AndAlso e.X >= X1 AndAlso e.X <= X2 AndAlso e.Y >= Y1 AndAlso e.Y <= Y2 Then
            SwitchFactorOffset(True)
            ' Flipped together with the layout so GetSettings' order check stays consistent on a
            ' later reload.
            _DBRep.OffsetFirst = Not _DBRep.OffsetFirst
        End If
    End Sub

    ''' <summary>
    ''' Swaps the Left positions of the factor and offset buttons for all ten lines.
    ''' </summary>
    Private Sub SwitchFactorOffset(ByVal invalidateHeader As Boolean)
        Dim X As Integer
        X = btnOffset0.Left : btnOffset0.Left = btnFactor0.Left : btnFactor0.Left = X
        X = btnOffset1.Left : btnOffset1.Left = btnFactor1.Left : btnFactor1.Left = X
        X = btnOffset2.Left : btnOffset2.Left = btnFactor2.Left : btnFactor2.Left = X
        X = btnOffset3.Left : btnOffset3.Left = btnFactor3.Left : btnFactor3.Left = X
        X = btnOffset4.Left : btnOffset4.Left = btnFactor4.Left : btnFactor4.Left = X
        X = btnOffset5.Left : btnOffset5.Left = btnFactor5.Left : btnFactor5.Left = X
        X = btnOffset6.Left : btnOffset6.Left = btnFactor6.Left : btnFactor6.Left = X
        X = btnOffset7.Left : btnOffset7.Left = btnFactor7.Left : btnFactor7.Left = X
        X = btnOffset8.Left : btnOffset8.Left = btnFactor8.Left : btnFactor8.Left = X
        X = btnOffset9.Left : btnOffset9.Left = btnFactor9.Left : btnFactor9.Left = X
        ' The cached header holds the "Fact." and "Off." captions at the old positions, so it is
        ' discarded and only the 25-pixel header strip over both columns is repainted. That area
        ' matches both buttons when they sit side by side.
        If invalidateHeader Then
            If _bmpOff IsNot Nothing Then _bmpOff.Dispose()
            _bmpOff = Nothing
            Dim rct As Rectangle = New Rectangle(Math.Min(btnOffset0.Left, btnFactor0.Left), 0, btnOffset0.Width + btnFactor0.Width, 25)
            Me.Invalidate(rct)
            rct = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Replaces the default background with a cached bitmap the size of the client area. On the
    ''' first call it draws both 25-pixel header bars, the column separators and the captions, and
    ''' later calls only copy the bitmap.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)
        Dim g As Graphics = Nothing
        Dim fnt As Font = Nothing
        Dim br As SolidBrush = Nothing
        Dim bk As SolidBrush = Nothing
        Dim penBlack As Pen = Nothing
        Dim penGray4 As Pen = Nothing
        Dim penWhite As Pen = Nothing
        Dim penGray As Pen = Nothing
        Dim pnt() As Point = Nothing
        Dim clBackground As Color = Color.AliceBlue
        Dim txt As String
        Dim ptSz As SizeF

        Try
            If _bmpOff Is Nothing Then
                _bmpOff = New Bitmap(Me.ClientSize.Width, Me.ClientSize.Height)
                Dim barHeight As Integer = 25
                fnt = New Font(FontFamily.GenericSansSerif, 10.0F, FontStyle.Regular)
                br = New SolidBrush(Color.Black)
                penBlack = New Pen(Color.Black, 1)
                penGray4 = New Pen(SystemColors.ControlDark, 1)
                penWhite = New Pen(SystemColors.ControlLight, 1)
                penGray = New Pen(SystemColors.Control, 1)

                g = Graphics.FromImage(_bmpOff)
                bk = New SolidBrush(SystemColors.Control)
                g.FillRectangle(bk, 0, 0, _bmpOff.Width, _bmpOff.Height)

                Dim x, y, w As Integer

                x = 0
                y = 0
                w = Me.ClientSize.Width
                DrawEffect(g, FieldEffect.Metallic_4, x, y, Me.Width, barHeight, clBackground, clBackground)
                g.DrawRectangle(penGray4, x, y, w - 1, barHeight - 1)
                g.DrawLine(penWhite, x + 1, y + 1, w - 2, y + 1)
                g.DrawLine(penWhite, x + 1, y + 1, 1, y + barHeight - 2)
                ' Separators go at the right edge of each first-row control, so moving a column in
                ' the designer moves its separator too.
                Dim vals() As Integer = New Integer() _
                                            {cmbValue0.Right, _
                                            lblColor0.Right, _
                                            btnFactor0.Right, _
                                            btnOffset0.Right, _
                                            cmbStyle0.Right _
                                            }
                For i As Integer = 0 To vals.Length - 1
                    x = vals(i)
                    g.DrawLine(penGray, x, y + 2, x + 1, y + 2)
                    g.DrawLine(penGray4, x, y + 3, x, y + barHeight - 3)
                    g.DrawLine(penWhite, x + 1, y + 3, x + 1, y + barHeight - 3)
                    g.DrawLine(penGray, x, y + barHeight - 2, x + 1, y + barHeight - 2)
                Next
                x = 0
                ' The second bar sits one bar height above lblBackColor and holds the captions for
                ' the global settings.
                y = lblBackColor.Top - barHeight
                DrawEffect(g, FieldEffect.Metallic_4, x, y, Me.Width, barHeight, clBackground, Color.CadetBlue)
                g.DrawRectangle(penGray4, x, y, w - 1, barHeight - 1)
                g.DrawLine(penWhite, x + 1, y + 1, w - 2, y + 1)
                g.DrawLine(penWhite, x + 1, y + 1, 1, y + barHeight - 2)
                vals = New Integer() _
                        {lblBackColor.Right, _
                        lblAxisColor.Right, _
                        btnMaxValuesVisible.Right _
                        }
                For i As Integer = 0 To vals.Length - 1
                    x = vals(i)
                    g.DrawLine(penGray, x, y + 2, x + 1, y + 2)
                    g.DrawLine(penGray4, x, y + 3, x, y + barHeight - 3)
                    g.DrawLine(penWhite, x + 1, y + 3, x + 1, y + barHeight - 3)
                    g.DrawLine(penGray, x, y + barHeight - 2, x + 1, y + barHeight - 2)
                Next

                txt = "Value"
                ptSz = g.MeasureString(txt, fnt)
                x = 0 : y = 0 : w = cmbValue0.Width + 4
                ' Captions are centred over their column: with a width of 104 and text 40 wide,
                ' the text starts 52 - 20 = 32 pixels after the column's left edge.
                g.DrawString(txt, fnt, br, CInt(x + w / 2 - ptSz.Width / 2), CInt(y + barHeight / 2 - ptSz.Height / 2))
                txt = "Color"
                ptSz = g.MeasureString(txt, fnt)
                x = lblColor0.Left : w = lblColor0.Width + 4
                g.DrawString(txt, fnt, br, CInt(x + w / 2 - ptSz.Width / 2), CInt(y + barHeight / 2 - ptSz.Height / 2))
                txt = "Fact."
                ptSz = g.MeasureString(txt, fnt)
                x = btnFactor0.Left : w = btnFactor0.Width + 4
                g.DrawString(txt, fnt, br, CInt(x + w / 2 - ptSz.Width / 2), CInt(y + barHeight / 2 - ptSz.Height / 2))
                txt = "Off."
                ptSz = g.MeasureString(txt, fnt)
                x = btnOffset0.Left : w = btnOffset0.Width + 4
                g.DrawString(txt, fnt, br, CInt(x + w / 2 - ptSz.Width / 2), CInt(y + barHeight / 2 - ptSz.Height / 2))
                txt = "Style"
                ptSz = g.MeasureString(txt, fnt)
                x = cmbStyle0.Left : w = cmbStyle0.Width + 4
                g.DrawString(txt, fnt, br, CInt(x + w / 2 - ptSz.Width / 2), CInt(y + barHeight / 2 - ptSz.Height / 2))
                txt = "Mode"
                x = chkMode0.Left : w = chkMode0.Width + 4
                ' The Mode column gets a square-wave glyph instead of text. The column width is
                ' cut into eighths, and the points alternate between one third and two thirds of
                ' the bar height; for a height of 25 these are y = 8 and y = 17.
                Dim s As Integer = CInt(w / 8)
                Dim x3 As Integer = CInt(barHeight / 3)
                Dim y3 As Integer = barHeight - x3
                pnt = New Point() _
                    {New Point(x + s, y3), _
                     New Point(x + s * 2, y3), _
                     New Point(x + s * 2, x3), _
                     New Point(x + s * 3, x3), _
                     New Point(x + s * 3, y3), _
                     New Point(x + s * 4, y3), _
                     New Point(x + s * 4, x3), _
                     New Point(x + s * 5, x3), _
                     New Point(x + s * 5, y3), _
                     New Point(x + s * 6, y3) _
                     }
                g.DrawLines(penBlack, pnt)


                txt = "Backcolor"
                ptSz = g.MeasureString(txt, fnt)
                x = lblBackColor.Left - 2 : y = lblBackColor.Top - barHeight : w = lblBackColor.Width + 4
                g.DrawString(txt, fnt, br, CInt(x + w / 2 - ptSz.Width / 2), CInt(y + barHeight / 2 - ptSz.Height / 2))
                txt = "Gridcolor"
                ptSz = g.MeasureString(txt, fnt)
                x = lblAxisColor.Left - 2 : y = lblAxisColor.Top - barHeight : w = lblAxisColor.Width + 4
                g.DrawString(txt, fnt, br, CInt(x + w / 2 - ptSz.Width / 2), CInt(y + barHeight / 2 - ptSz.Height / 2))
                txt = "Values"
                ptSz = g.MeasureString(txt, fnt)
                x = btnMaxValuesVisible.Left - 2 : y = btnMaxValuesVisible.Top - barHeight : w = btnMaxValuesVisible.Width + 4
                g.DrawString(txt, fnt, br, CInt(x + w / 2 - ptSz.Width / 2), CInt(y + barHeight / 2 - ptSz.Height / 2))
                txt = "X-Axis"
                ptSz = g.MeasureString(txt, fnt)
                x = cmbXMarking.Left - 2 : y = cmbXMarking.Top - barHeight : w = cmbXMarking.Width + 4
                g.DrawString(txt, fnt, br, CInt(x + w / 2 - ptSz.Width / 2), CInt(y + barHeight / 2 - ptSz.Height / 2))

                ' Both branches draw the same bitmap at the origin; only its creation is
                ' conditional.
                e.Graphics.DrawImage(_bmpOff, 0, 0)
            Else
                e.Graphics.DrawImage(_bmpOff, 0, 0)
            End If
            ' Return still runs the Finally block. Any exception while drawing is swallowed, and
            ' the pens, brushes, font and Graphics are disposed there while _bmpOff is kept for
            ' later paints.
            Return
        Catch
        Finally
            clBackground = Nothing
            ptSz = Nothing
            txt = Nothing
            pnt = Nothing
            If g IsNot Nothing Then g.Dispose()
            g = Nothing
            If fnt IsNot Nothing Then fnt.Dispose()
            fnt = Nothing
            If br IsNot Nothing Then br.Dispose()
            br = Nothing
            If bk IsNot Nothing Then bk.Dispose()
            bk = Nothing
            If penBlack IsNot Nothing Then penBlack.Dispose()
            penBlack = Nothing
            If penGray4 IsNot Nothing Then penGray4.Dispose()
            penGray4 = Nothing
            If penWhite IsNot Nothing Then penWhite.Dispose()
            penWhite = Nothing
            If penGray IsNot Nothing Then penGray.Dispose()
            penGray = Nothing
        End Try
    End Sub

End Class
