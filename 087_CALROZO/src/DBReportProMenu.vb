' Runs a small menu form for a DBReportPro report. Its picture-box buttons switch the report
' between diagram and table, cycle the zoom, toggle the grid and auto refresh, scroll through the
' records, and open the file list, settings panel and filter dialog; each button's icon is then
' chosen from the report's state. On Load the form computes a stretch factor and lays out its
' buttons for the report's orientation. It then places itself relative to the report on screen and
' loads the icons. Painting draws a double outline and separator lines next to the scroll buttons.
' When the report's MenuPosition is Positionable the form can be dragged, and each new location is
' written back to the report.
Imports System.Drawing.Drawing2D

Partial Public Class DBReportProMenu

    ''' <summary>
    ''' The report that every handler acts on; it is set once in the constructor and may be Nothing,
    ''' in which case most handlers do nothing.
    ''' </summary>
    Private _dbReport As DBReportPro
    ''' <summary>
    ''' Set by the view, auto-refresh and grid buttons, by dragging and by any key other than
    ''' Escape; nothing here resets it, so it stays True for the rest of the menu's lifetime.
    ''' </summary>
    Private _settingsChanged As Boolean
    ''' <summary>
    ''' This menu's own position in the zoom cycle. It is taken from _dbReport.ZoomMode, which is
    ''' what the zoom icon shows, before each step.
    ''' </summary>
    Private _zoomMode As ZoomMode
    ''' <summary>
    ''' Orientation copied at construction; only Paint reads this copy, while SetAlignment,
    ''' SetButtonIcon and checkStretchFactor read the report's Orientation directly.
    ''' </summary>
    Private _orientation As DiagramOrientation
    ''' <summary>
    ''' Scale applied to button and form sizes; it starts at LinienschreiberMenuFactor and
    ''' checkStretchFactor may lower it or set it to 1 so the menu fits the screen.
    ''' </summary>
    Private _stretchfactor As Single
    ''' <summary>
    ''' Mouse-down point in client coordinates; Point.Empty means no drag is in progress.
    ''' </summary>
    Dim _pt As Point

    Public ReadOnly Property SettingsChanged() As Boolean
        Get
            Return _settingsChanged
        End Get
    End Property

#Region "Constructors"

    ''' <summary>
    ''' Handlers are wired here instead of by Handles clauses, so that one dispatcher, btnClicked,
    ''' serves every picture box and the drag handlers are attached only when needed.
    ''' </summary>
    Public Sub New(ByVal dbRep As DBReportPro)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'add any initialization after the InitializeComponent() call
        _dbReport = dbRep
        If _dbReport IsNot Nothing Then _orientation = _dbReport.Orientation
        _stretchfactor = LinienschreiberMenuFactor

        ' CSV disables the filter button and VDF disables both the files and filter buttons; any
        ' other source leaves both enabled.
        Select Case _dbReport.DataSource
            Case DataSource.CSV
                btnFilter.Enabled = False
            Case DataSource.VDF
                btnFiles.Enabled = False
                btnFilter.Enabled = False
        End Select

        ' Only direct children of the form are enumerated, so a picture box placed inside a
        ' container control would not get the click handler.
        For Each p As Control In Me.Controls
            If TypeOf (p) Is PictureBox Then
                AddHandler p.Click, AddressOf btnClicked
            End If
        Next

        AddHandler Me.Paint, AddressOf DBReportProMenu_Paint

        ' Drag handling is attached only for Positionable; every other MenuPosition is recomputed
        ' by SetPosition and cannot be moved by the mouse.
        If _dbReport IsNot Nothing AndAlso _dbReport.MenuPosition = MenuPosition.Positionable Then
            AddHandler Me.MouseDown, AddressOf DBReportProMenu_MouseDown
            AddHandler Me.MouseMove, AddressOf DBReportProMenu_MouseMove
            AddHandler Me.MouseUp, AddressOf DBReportProMenu_MouseUp
        End If
    End Sub

#End Region

    Private Sub DBReportProMenu_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        ' Key presses made while the menu has focus are forwarded to the report, so the report's
        ' keyboard handling still works while the menu is open.
        If _dbReport IsNot Nothing Then
            _dbReport.ProcessKeyDown(e.Modifiers, e.KeyCode)
        End If
    End Sub

    Private Sub DBReportProMenu_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyUp
        ' Escape closes the menu through the report and is always marked handled. Any other key
        ' goes to ProcessKeyUp, whose result sets Handled, and it marks the settings as changed
        ' even if the report ignored the key.
        Select Case e.KeyCode
            Case Keys.Escape
                If _dbReport IsNot Nothing Then
                    _dbReport.CloseMenu()
                End If
                e.Handled = True
            Case Else
                If _dbReport IsNot Nothing Then
                    e.Handled = _dbReport.ProcessKeyUp(e.Modifiers, e.KeyCode)
                End If
                _settingsChanged = True
        End Select
    End Sub

    Private Sub DBReportProMenu_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Order matters: SetAlignment resizes the form and buttons first, so SetPosition centres
        ' the menu using its final Width and Height, and SetIcons then fills the resized boxes.
        SetAlignment()
        SetPosition()
        SetIcons()
        SetIcon(Me)
    End Sub

    ''' <summary>
    ''' Draws a dark outer rectangle, a white rectangle one pixel inside it, and two separator marks
    ''' at the ends of the scroll area between btnScrollBack and btnScrollForward. Each mark is a
    ''' grey line with a white line one pixel beside it. Any exception is swallowed, and the pens
    ''' are disposed in Finally whether drawing succeeded or not.
    ''' </summary>
    Private Sub DBReportProMenu_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs)
        Dim dark As Pen = Nothing
        Dim light As Pen = Nothing
        Dim rbyte As New Rectangle
        Dim rbyte2 As New Rectangle
        Dim FormGrenze1 As Pen = Nothing
        Dim FormGrenze2 As Pen = Nothing
        Try
            ' DrawRectangle covers width+1 by height+1 pixels, so subtracting 1 keeps the outline
            ' on the last visible column and row; rbyte2 is inset by one pixel on every side.
            rbyte = New Rectangle(0, 0, Me.Width - 1, Me.Height - 1)
            rbyte2 = New Rectangle(1, 1, Me.Width - 3, Me.Height - 3)
            dark = New Pen(Color.FromArgb(12, 49, 54), 1)
            light = New Pen(Color.FromArgb(255, 255, 255), 1)

            Dim g As Graphics = e.Graphics

            FormGrenze1 = New Pen(Color.FromArgb(166, 166, 166))
            FormGrenze2 = New Pen(Color.White)

            Dim Hoehe As Integer
            Dim SbStartY As Integer
            Dim SbEndY As Integer

            Dim SbStartX As Integer
            Dim SbEndX As Integer

            ' Horizontal: SbStartY and SbEndY hold x positions 5*factor pixels past the back
            ' button's right edge and before the forward button's left edge, and SbStartX and
            ' SbEndX hold the y span. With factor 1 and Height 48, Hoehe is 34 and the lines run
            ' from y 24-17=7 to 24+17=41.
            Select Case _orientation
                Case DiagramOrientation.Horizontal_LeftToRight, DiagramOrientation.Horizontal_RightToLeft

                    'Horizontal

                    Dim menuRight As Integer = 430

                    'Scrollbalken
                    Hoehe = 34 * _stretchfactor

                    SbStartY = btnScrollBack.Right + 5 * _stretchfactor 'Vom Menü, daher relativ zu Me
                    SbEndY = btnScrollForward.Left - 5 * _stretchfactor 'Vom Menü, daher relativ zu Me
                    SbStartX = Me.Height / 2 - Hoehe / 2
                    SbEndX = Me.Height / 2 + Hoehe / 2


                    'horizontal(y)


                    g.DrawLine(FormGrenze1, SbStartY, SbStartX, SbStartY, SbEndX)
                    g.DrawLine(FormGrenze2, SbStartY + 1, SbStartX, SbStartY + 1, SbEndX)


                    'horizontal(y)
                    g.DrawLine(FormGrenze1, SbEndY, SbStartX, SbEndY, SbEndX)
                    g.DrawLine(FormGrenze2, SbEndY + 1, SbStartX, SbEndY + 1, SbEndX)

                ' Vertical: the roles swap. SbStartY and SbEndY give an x span of Hoehe centred on
                ' the form width, for example 7 to 41 at width 48, and the lines sit 5*factor
                ' pixels below the back button and above the forward button.
                Case DiagramOrientation.Vertical_TopDown, DiagramOrientation.Vertical_BottomUp

                    'Vertikal

                    Dim menuBottom As Integer = 425

                    'Scrollbalken
                    Hoehe = 34 * _stretchfactor

                    SbStartY = Me.Width / 2 - Hoehe / 2
                    SbEndY = Me.Width / 2 + Hoehe / 2
                    SbStartX = btnScrollBack.Bottom + 5 * _stretchfactor 'Vom Menü, daher relativ zu Me
                    SbEndX = btnScrollForward.Top - 5 * _stretchfactor 'Vom Menü, daher relativ zu Me


                    'horizontal(y)
                    g.DrawLine(FormGrenze1, SbStartY, SbStartX, SbEndY, SbStartX)
                    g.DrawLine(FormGrenze2, SbStartY, SbStartX + 1, SbEndY, SbStartX + 1)


                    'horizontal(y)
                    g.DrawLine(FormGrenze1, SbStartY, SbEndX, SbEndY, SbEndX)
                    g.DrawLine(FormGrenze2, SbStartY, SbEndX + 1, SbEndY, SbEndX + 1)

            End Select


            g.DrawRectangle(dark, rbyte)
            g.DrawRectangle(light, rbyte2)
            g = Nothing

        Catch

        Finally
            If dark IsNot Nothing Then
                dark.Dispose()
                dark = Nothing
            End If
            If light IsNot Nothing Then
                light.Dispose()
                light = Nothing
            End If
            If FormGrenze1 IsNot Nothing Then
                FormGrenze1.Dispose()
                FormGrenze1 = Nothing
            End If
            If FormGrenze2 IsNot Nothing Then
                FormGrenze2.Dispose()
                FormGrenze2 = Nothing
            End If
            rbyte = Nothing
            rbyte2 = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Dispatches on the clicked box's Name, compared with each designer button's Name; clicks do
    ''' nothing while there is no report.
    ''' </summary>
    Private Sub btnClicked(ByVal sender As Object, ByVal e As System.EventArgs)
        If _dbReport IsNot Nothing Then
            If TypeOf (sender) Is PictureBox Then
                Dim p As PictureBox = CType(sender, PictureBox)
                Select Case p.Name
                    Case btnTable.Name  'Wechsel zwischen Diagramm und Tabelle
                        Dim auth As Boolean = True
                        ' Authorization is checked only when the report has a ViewAuthorization
                        ' above zero and Projekt.PasswortVerwaltung equals 1. When it is denied,
                        ' the view, the icon and SettingsChanged stay as they were.
                        If _dbReport.ViewAuthorization > 0 AndAlso Projekt.PasswortVerwaltung = 1 Then auth = (_dbReport.BerechtigungVorhanden(_dbReport.ViewAuthorization))
                        If auth Then
                            _settingsChanged = True
                            If _dbReport.View = DBReportView.Diagram Then
                                _dbReport.SetView(DBReportView.Table)
                            Else
                                _dbReport.SetView(DBReportView.Diagram)
                            End If
                            ' The icon is refreshed after SetView, so it is chosen from the view
                            ' just set.
                            SetButtonIcon(p)
                        End If
                    Case btnFiles.Name
                        _dbReport.ShowFileList()
                    Case btnSettings.Name
                        Dim auth As Boolean = True
                        ' Unlike the table button, the settings panel is always opened; the
                        ' authorization result is handed to ShowSettingsPanel instead of blocking
                        ' the call.
                        If _dbReport.SettingsAuthorization > 0 AndAlso Projekt.PasswortVerwaltung = 1 Then auth = (_dbReport.BerechtigungVorhanden(_dbReport.SettingsAuthorization))
                        _dbReport.ShowSettingsPanel(auth)
                    Case btnAutoRefresh.Name 'Wechsel zwischen autoupdate an und aus 
                        _dbReport.ToggleAutoRefresh()
                        SetButtonIcon(p)
                        _settingsChanged = True
                    Case btnScrollBack.Name 'Position innerhalb der Records zurück schieben
                        ' Clicks made while IsLoading is True are dropped, not queued, so the
                        ' record position only moves once the current load has finished.
                        If Not _dbReport.IsLoading Then
                            _dbReport.GetPreviousValues()
                            SetButtonIcon(p)
                        End If
                    Case btnScrollForward.Name 'Position innerhalb der Records weiter schieben
                        If Not _dbReport.IsLoading Then
                            _dbReport.GetNextValues()
                            SetButtonIcon(p)
                        End If
                    ' The current mode is read from the report before each step, so the cycle
                    ' continues from whatever the report holds; for example ZoomX advances to
                    ' ZoomY. Any value outside the four known modes restarts at NoZoom.
                    Case btnZoom.Name  'Zoom Zyklus durchlaufen No_Zoom > Zoom_XY > Zoom_X > Zoom_Y > No_Zoom
                        _zoomMode = _dbReport.ZoomMode
                        Select Case _zoomMode
                            Case ZoomMode.NoZoom
                                _zoomMode = ZoomMode.ZoomXY
                                _dbReport.SetZoom(ZoomMode.ZoomXY)
                            Case ZoomMode.ZoomXY
                                _zoomMode = ZoomMode.ZoomX
                                _dbReport.SetZoom(ZoomMode.ZoomX)
                            Case ZoomMode.ZoomX
                                _zoomMode = ZoomMode.ZoomY
                                _dbReport.SetZoom(ZoomMode.ZoomY)
                            Case ZoomMode.ZoomY
                                _zoomMode = ZoomMode.NoZoom
                                _dbReport.SetZoom(ZoomMode.NoZoom)
                            Case Else
                                _zoomMode = ZoomMode.NoZoom
                                _dbReport.SetZoom(ZoomMode.NoZoom)
                        End Select
                        SetButtonIcon(p)
                    Case btnGrid.Name
                        _settingsChanged = True
                        _dbReport.ToggleGrid()
                        SetButtonIcon(p)
                    Case btnFilter.Name
                        ' Only SQL sources open the dialog; the constructor disables this button
                        ' for CSV and VDF, and any other non-SQL source clicks without effect.
                        If _dbReport.DataSource = DataSource.SQL Then _dbReport.ShowFilterDialog()
                End Select
                p = Nothing
            End If
        End If
    End Sub

    Private Sub SetPosition()
        ' Places the form in screen coordinates around the report. When fr is not Nothing, the
        ' report's Location is converted with fr.PointToScreen; otherwise it is used unchanged.
        If _dbReport IsNot Nothing Then
            Dim dbRepBorder As Integer = 0
            ' With Mode3D, the edge-anchored positions are moved 2 pixels inward; the centred axes
            ' are not adjusted.
            If _dbReport.Mode3D Then dbRepBorder = 2
            Dim fp As Point
            If fr IsNot Nothing Then
                fp = fr.PointToScreen(_dbReport.Location)
            Else
                fp = _dbReport.Location
            End If

            Select Case _dbReport.MenuPosition
                Case MenuPosition.Middle
                    ' Example for Middle: report at (100,200) sized 600x400 and a 430x48 menu give
                    ' Left = 100+300-215 = 185 and Top = 200+200-24 = 376.
                    Me.Left = fp.X + (_dbReport.Width / 2 - Me.Width / 2)
                    Me.Top = fp.Y + (_dbReport.Height / 2 - Me.Height / 2)
                Case MenuPosition.Left
                    Me.Left = fp.X + dbRepBorder
                    Me.Top = fp.Y + (_dbReport.Height / 2 - Me.Height / 2)
                Case MenuPosition.Right
                    Me.Left = fp.X + (_dbReport.Width - Me.Width) - dbRepBorder
                    Me.Top = fp.Y + (_dbReport.Height / 2 - Me.Height / 2)
                Case MenuPosition.Top
                    Me.Left = fp.X + (_dbReport.Width / 2 - Me.Width / 2)
                    Me.Top = fp.Y + dbRepBorder
                Case MenuPosition.Bottom
                    Me.Left = fp.X + (_dbReport.Width / 2 - Me.Width / 2)
                    Me.Top = fp.Y + (_dbReport.Height) - Me.Height - dbRepBorder
                Case MenuPosition.Positionable
                    ' A stored location is clamped to the primary screen: negative values become
                    ' 0, and a menu that would overflow is pulled back so its right or bottom edge
                    ' meets the screen edge. For example, L = 1900 with width 430 on a 1920-wide
                    ' screen becomes 1490. With no stored location the menu is centred as for
                    ' Middle.
                    If _dbReport.MenuLocation <> Point.Empty Then
                        Dim L As Integer = _dbReport.MenuLocation.X
                        Dim T As Integer = _dbReport.MenuLocation.Y
                        If L < 0 Then
                            L = 0
                        Else
                            If L + Me.Width > Screen.PrimaryScreen.Bounds.Width Then L = Screen.PrimaryScreen.Bounds.Width - Me.Width
                        End If
                        If T < 0 Then
                            T = 0
                        Else
                            If T + Me.Height > Screen.PrimaryScreen.Bounds.Height Then T = Screen.PrimaryScreen.Bounds.Height - Me.Height
                        End If
                        Me.Left = L
                        Me.Top = T
                    Else
                        Me.Left = fp.X + (_dbReport.Width / 2 - Me.Width / 2)
                        Me.Top = fp.Y + (_dbReport.Height / 2 - Me.Height / 2)
                    End If
            End Select
            fp = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Reloads every direct picture box's image from the report's current state; it is public so
    ''' callers can refresh the icons after changing the report elsewhere.
    ''' </summary>
    Public Sub SetIcons()
        For Each c As Control In Me.Controls
            If c IsNot Nothing Then
                If TypeOf (c) Is PictureBox Then
                    Dim p As PictureBox = DirectCast(c, PictureBox)
                    SetButtonIcon(p)
                    p = Nothing
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Picks an image from the button's Name and the report's state. Any exception is swallowed,
    ''' which leaves the previous image in place.
    ''' </summary>
    Private Sub SetButtonIcon(ByVal btn As PictureBox)
        Try
            If btn IsNot Nothing Then
                If _dbReport IsNot Nothing Then
                    Dim btnName As String = btn.Name
                    Select Case btnName
                        Case btnSettings.Name
                            btn.Image = GetImageFromResource("zz_settings.png")
                        Case btnFiles.Name
                            ' The files button is hidden when the report's Mode is VDF; this is
                            ' separate from the constructor, which only disables it for a VDF
                            ' DataSource.
                            If _dbReport.Mode = DBReportMode.VDF Then
                                btn.Visible = False
                            Else
                                btn.Image = GetImageFromResource("zz_files.png")
                            End If
                        Case btnZoom.Name
                            ' A ZoomMode outside these four cases leaves the image unchanged.
                            Select Case _dbReport.ZoomMode
                                Case ZoomMode.NoZoom
                                    btn.Image = GetImageFromResource("zz_zoom_none.png")
                                Case ZoomMode.ZoomX
                                    btn.Image = GetImageFromResource("zz_zoom_x.png")
                                Case ZoomMode.ZoomY
                                    btn.Image = GetImageFromResource("zz_zoom_y.png")
                                Case ZoomMode.ZoomXY
                                    btn.Image = GetImageFromResource("zz_zoom_xy.png")
                            End Select
                        Case btnScrollBack.Name
                            Select Case _dbReport.Orientation
                                Case DiagramOrientation.Horizontal_LeftToRight, DiagramOrientation.Horizontal_RightToLeft
                                    btn.Image = GetImageFromResource("zz_arrow_left.png")
                                Case DiagramOrientation.Vertical_TopDown, DiagramOrientation.Vertical_BottomUp
                                    btn.Image = GetImageFromResource("zz_arrow_up.png")
                            End Select
                        Case btnScrollForward.Name
                            Select Case _dbReport.Orientation
                                Case DiagramOrientation.Horizontal_LeftToRight, DiagramOrientation.Horizontal_RightToLeft
                                    btn.Image = GetImageFromResource("zz_arrow_right.png")
                                Case DiagramOrientation.Vertical_TopDown, DiagramOrientation.Vertical_BottomUp
                                    btn.Image = GetImageFromResource("zz_arrow_down.png")
                            End Select
                        Case btnTable.Name
                            ' The table button shows the other view's icon: in table view it shows
                            ' the diagram image, otherwise the table image.
                            If _dbReport.View = DBReportView.Table Then
                                btn.Image = GetImageFromResource("zz_diagram.png")
                            Else
                                btn.Image = GetImageFromResource("zz_table.png")
                            End If
                        Case btnAutoRefresh.Name
                            If _dbReport.AutoUpdate Then
                                btn.Image = GetImageFromResource("zz_autorefresh_active.png")
                            Else
                                btn.Image = GetImageFromResource("zz_autorefresh_inactive.png")
                            End If
                        Case btnGrid.Name
                            If _dbReport.ShowGrid Then
                                btn.Image = GetImageFromResource("zz_grid_active.png")
                            Else
                                btn.Image = GetImageFromResource("zz_grid_inactive.png")
                            End If
                        Case btnFilter.Name
                            If _dbReport.DataSource = DataSource.SQL Then
                                btn.Image = GetImageFromResource("zz_datefilter_enabled.png")
                            Else
                                btn.Image = GetImageFromResource("zz_datefilter_disabled.png")
                            End If
                    End Select
                End If
            End If
        Catch

        End Try
    End Sub

    ''' <summary>
    ''' Fits _stretchfactor to the space on the primary screen along the menu's long axis. The
    ''' factor is either left as it is, lowered to the ratio of available space to base size, or set
    ''' to 1 when even the base size does not fit. Any exception also resets it to 1.
    ''' </summary>
    Private Sub checkStretchFactor()
        Try
            If _dbReport IsNot Nothing Then
                Dim dbRepBorder As Integer = 0
                If _dbReport.Mode3D Then dbRepBorder = 2
                Dim fp As Point
                If fr IsNot Nothing Then
                    fp = fr.PointToScreen(_dbReport.Location)
                Else
                    fp = _dbReport.Location
                End If

                ' Horizontal available width: Left runs from the report's left edge to the
                ' screen's right edge, Right from the screen's left edge to the report's right
                ' edge, and the centred positions use twice the distance from the report's centre
                ' to the nearer screen edge.
                Select Case _dbReport.Orientation
                    Case DiagramOrientation.Horizontal_LeftToRight, DiagramOrientation.Horizontal_RightToLeft
                        Dim ScreenWidth As Integer = Screen.PrimaryScreen.Bounds.Width
                        Dim MenuWidth As Integer = Me.Width * _stretchfactor

                        Dim availWidth As Integer
                        Select Case _dbReport.MenuPosition
                            Case MenuPosition.Left
                                availWidth = ScreenWidth - fp.X
                            Case MenuPosition.Right
                                availWidth = fp.X + _dbReport.Width
                            Case MenuPosition.Middle, MenuPosition.Top, MenuPosition.Bottom
                                Dim center As Integer = fp.X + _dbReport.Width / 2
                                If center <= ScreenWidth / 2 Then
                                    availWidth = center * 2
                                Else
                                    availWidth = (ScreenWidth - center) * 2
                                End If
                            Case Else
                                availWidth = ScreenWidth
                        End Select

                        ' Example: screen 1920 and a report at x 1500, 400 wide, give centre 1700
                        ' and available width (1920-1700)*2 = 440. With Width 430 and factor 1.5
                        ' the scaled width is 645; since 430 < 440 < 645, the factor becomes
                        ' 440/430, about 1.02.
                        If availWidth < MenuWidth AndAlso availWidth > Me.Width Then
                            _stretchfactor = availWidth / Me.Width
                        ElseIf availWidth < Me.Width Then
                            _stretchfactor = 1
                        End If

                    Case DiagramOrientation.Vertical_TopDown, DiagramOrientation.Vertical_BottomUp
                        ' The vertical check uses the fixed base height 425 instead of Me.Height.
                        ' Top measures from the report's top edge to the screen bottom, Bottom
                        ' from the screen top to the report's bottom edge, and the centred
                        ' positions use twice the distance to the nearer edge.
                        Dim menuStretchBottom As Integer = 425

                        Dim ScreenHeight As Integer = Screen.PrimaryScreen.Bounds.Height
                        Dim MenuHeight As Integer = menuStretchBottom * _stretchfactor

                        Dim availHeight As Integer
                        Select Case _dbReport.MenuPosition
                            Case MenuPosition.Top
                                availHeight = ScreenHeight - fp.Y
                            Case MenuPosition.Bottom
                                availHeight = fp.Y + _dbReport.Height
                            Case MenuPosition.Middle, MenuPosition.Left, MenuPosition.Right
                                Dim center As Integer = fp.Y + _dbReport.Height / 2
                                If center <= ScreenHeight / 2 Then
                                    availHeight = center * 2
                                Else
                                    availHeight = (ScreenHeight - center) * 2
                                End If
                            Case Else
                                availHeight = ScreenHeight
                        End Select

                        If availHeight < MenuHeight AndAlso availHeight > menuStretchBottom Then
                            _stretchfactor = availHeight / menuStretchBottom
                        ElseIf availHeight < menuStretchBottom Then
                            _stretchfactor = 1
                        End If
                End Select
            End If
        Catch
            ' On any failure the menu falls back to its unscaled layout.
            _stretchfactor = 1
        End Try
    End Sub

    ''' <summary>
    ''' Must run before SetPosition, because it sets the form's final size. A factor above 1
    ''' switches every picture box to StretchImage, so the enlarged boxes scale their images.
    ''' </summary>
    Private Sub SetAlignment()
        If _dbReport IsNot Nothing Then
            checkStretchFactor()

            If _stretchfactor > 1 Then
                For Each c As Control In Me.Controls
                    If TypeOf (c) Is PictureBox Then
                        Dim p As PictureBox = DirectCast(c, PictureBox)
                        p.SizeMode = PictureBoxSizeMode.StretchImage
                        p = Nothing
                    End If
                Next
            End If

            Select Case _dbReport.Orientation
                ' Horizontal: a factor above 1 multiplies the form width and every control's
                ' bounds, and sets the height to 48 times the factor. Otherwise the designer
                ' layout is kept and only the height is forced to 48.
                Case DiagramOrientation.Horizontal_LeftToRight, DiagramOrientation.Horizontal_RightToLeft
                    If _stretchfactor > 1 Then
                        Me.Width = Me.Width * _stretchfactor
                        Me.Height = 48 * _stretchfactor
                        For Each c As Control In Me.Controls
                            With c
                                .Left = .Left * _stretchfactor
                                .Top = .Top * _stretchfactor
                                .Width = .Width * _stretchfactor
                                .Height = .Height * _stretchfactor
                            End With
                        Next
                    Else
                        Me.Height = 48
                    End If

                ' Vertical: the form is always sized from a 48x418 base times the factor, even
                ' below 1, and every button is placed explicitly instead of scaling the designer
                ' bounds.
                Case DiagramOrientation.Vertical_TopDown, DiagramOrientation.Vertical_BottomUp
                    Dim menuWidth As Integer = 48
                    Dim menuHeight As Integer = 418

                    Me.Width = menuWidth * _stretchfactor
                    Me.Height = menuHeight * _stretchfactor

                    ' The scroll buttons sit 2 unscaled pixels from the top and bottom edges and
                    ' are centred horizontally; at factor 1, Left = 24-22 = 2.
                    With btnScrollBack
                        .Width = 44 * _stretchfactor
                        .Height = 33 * _stretchfactor
                        .Left = Me.Width / 2 - .Width / 2
                        .Top = 2
                    End With

                    With btnScrollForward
                        .Width = 44 * _stretchfactor
                        .Height = 33 * _stretchfactor
                        .Left = Me.Width / 2 - .Width / 2
                        .Top = Me.Height - .Height - 2
                    End With

                    ' The remaining buttons are stacked at 48-pixel steps from 45 to 333, times
                    ' the factor. At factor 1 each 38-pixel box has Left = 24-19 = 5.
                    With btnTable
                        .Width = 38 * _stretchfactor
                        .Height = 38 * _stretchfactor
                        .Left = Me.Width / 2 - .Width / 2
                        .Top = 45 * _stretchfactor
                    End With

                    With btnFiles
                        .Width = 38 * _stretchfactor
                        .Height = 38 * _stretchfactor
                        .Left = Me.Width / 2 - .Width / 2
                        .Top = 93 * _stretchfactor
                    End With

                    With btnSettings
                        .Width = 38 * _stretchfactor
                        .Height = 38 * _stretchfactor
                        .Left = Me.Width / 2 - .Width / 2
                        .Top = 141 * _stretchfactor
                    End With

                    With btnGrid
                        .Width = 38 * _stretchfactor
                        .Height = 38 * _stretchfactor
                        .Left = Me.Width / 2 - .Width / 2
                        .Top = 189 * _stretchfactor
                    End With

                    With btnZoom
                        .Width = 38 * _stretchfactor
                        .Height = 38 * _stretchfactor
                        .Left = Me.Width / 2 - .Width / 2
                        .Top = 237 * _stretchfactor
                    End With

                    With btnFilter
                        .Width = 38 * _stretchfactor
                        .Height = 38 * _stretchfactor
                        .Left = Me.Width / 2 - .Width / 2
                        .Top = 285 * _stretchfactor
                    End With

                    With btnAutoRefresh
                        .Width = 38 * _stretchfactor
                        .Height = 38 * _stretchfactor
                        .Left = Me.Width / 2 - .Width / 2
                        .Top = 333 * _stretchfactor
                    End With
            End Select
        End If
    End Sub

    ' Greifpunkt zum Verschieben des Menüs (DBReportProMenu_MouseMove)
    Private Sub DBReportProMenu_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        ' Only the left button records a grab point; other buttons leave any earlier value as it
        ' was.
        If e.Button = MouseButtons.Left Then _pt = e.Location
    End Sub

    ''' <summary>
    ''' Moves the form by the offset between the cursor and the grab point, both in client
    ''' coordinates. Because the form follows the cursor, the cursor stays near the grab point; for
    ''' example a grab at (10,10) and a move to (15,12) shift the form 5 right and 2 down. There is
    ''' no clamping here; the stored MenuLocation is clamped only when SetPosition next runs.
    ''' </summary>
    Private Sub DBReportProMenu_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        If e.Button = MouseButtons.Left Then
            If _dbReport IsNot Nothing Then
                If _pt <> Point.Empty Then
                    Dim xdif As Integer = e.X - _pt.X
                    Dim ydif As Integer = e.Y - _pt.Y

                    Dim L As Integer = Me.Left + xdif
                    Dim T As Integer = Me.Top + ydif

                    Me.Left = L
                    Me.Top = T

                    _dbReport.MenuLocation = New Point(L, T)
                    _settingsChanged = True
                End If
            End If
        End If
    End Sub

    Private Sub DBReportProMenu_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        ' Clearing the grab point ends the drag, so further moves do nothing until the next
        ' left-button press.
        _pt = Point.Empty
    End Sub

End Class
