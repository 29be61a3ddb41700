' A floating toolbar form of picture-box buttons for a DBReportPro report. Each click is routed by
' button name to a method on the report, and key presses are forwarded to the report. Layout
' happens lazily while painting: the first background paint after a size change calls
' SetAlignment. SetAlignment either switches to vertical orientation, or sizes the form, moves it
' to the report's menu rectangle and rescales every button by form height over 96. The m_sizing
' and m_sizeChanged flags are shared between the paint path and the layout code, so layout runs
' once per change and never re-enters itself.
Option Strict On
Option Explicit On

Imports System.Drawing.Drawing2D
Imports System.Runtime.InteropServices

Public Class DBReportProMenu

    ' Zoom
    Shared _zoomFactor As Single = 1

    Private _dbReport As DBReportPro
    Private _settingsChanged As Boolean

    Private _orientation As DiagramOrientation
    Private _stretchFactor As Single
    ''' <summary>
    ''' Primary screen bounds, captured once in the constructor.
    ''' </summary>
    Private _totalScreenWidth, _totalScreenHeight As Integer

    ''' <summary>
    ''' Optional overlay that OnPaintBackground draws at the top-left corner whenever it is not
    ''' Nothing.
    ''' </summary>
    Private _bmpOff As Bitmap
    ''' <summary>
    ''' Location of each button the first time SetAlignment scales it. Later scaling always starts
    ''' from this cached point, so repeated layouts do not compound the stretch factor.
    ''' </summary>
    Private _designLocations As New System.Collections.Generic.Dictionary(Of PictureBox, Point)

    ' Zoom
    Private m_originalSize, m_zoomedSize As System.Drawing.Size
    Private m_gestureEndPoint, m_referencePoint As System.Drawing.Point
    Private m_initZoomDist, m_xDiff, m_yDiff As Int32
    Private m_lastZoomRefresh As System.DateTime
    Private m_zoomTimespan As System.TimeSpan

    ' Ressize Form
    Private m_sizing As Boolean
    ''' <summary>
    ''' True means the next background paint must rerun SetAlignment. It starts True so the first
    ''' paint lays the form out.
    ''' </summary>
    Private m_sizeChanged As Boolean

#Region "DisposeOnCloseFix"
    <DllImport("user32.dll", CharSet:=CharSet.Ansi, SetLastError:=True, ExactSpelling:=True)> Private Shared Function ReleaseCapture() As Long
    End Function
    <DllImport("user32.dll", CharSet:=CharSet.Auto, SetLastError:=True)> Private Shared Function SendMessage(ByVal hWnd As IntPtr, ByVal msg As Integer, ByVal wParam As IntPtr, ByVal lParam As IntPtr) As IntPtr
    End Function
#End Region

    ''' <summary>
    ''' InitializeComponent must run first, because SetIcons and SetPosition touch the
    ''' designer-created buttons. The report reference must be stored before any paint, since layout
    ''' reads its menu rectangle.
    ''' </summary>
    Public Sub New(ByVal dbRep As DBReportPro)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        _dbReport = dbRep
        Me.BackColor = dbRep.HeadBackColor

        _totalScreenWidth = Screen.PrimaryScreen.Bounds.Width
        _totalScreenHeight = Screen.PrimaryScreen.Bounds.Height
        _stretchFactor = 1
        _orientation = DiagramOrientation.horizontal
        _settingsChanged = False
        ' Forces a layout on the first OnPaintBackground.
        m_sizeChanged = True
        SetIcons()

        Me.Size = New Drawing.Size(0, 0)

        SetPosition()

    End Sub

    Public ReadOnly Property SettingsChanged() As Boolean
        Get
            Return True
        End Get
    End Property

    Private Sub DBReportProMenu_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' Keys pressed while this menu has focus are wrapped and passed on, so the report reacts
        ' as if it had the focus.
        _dbReport.KeyDownForwarder(New KeyEventArgsExt(e))
    End Sub

    Private Sub DBReportProMenu_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp
        _dbReport.KeyUpForwarder(New KeyEventArgsExt(e))
    End Sub

    Private Sub DBReportProMenu_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Tooltips stay up for 10 seconds (10000 ms) and appear after 100 ms.
        toolTips.AutoPopDelay = 10000
        toolTips.InitialDelay = 100
        toolTips.SetToolTip(Me.btnCrossHair, "Fadenkreuz")
        toolTips.SetToolTip(Me.btnGrid, SprachRessourcen.Tooltip_Raster_anzeigen)
        toolTips.SetToolTip(Me.btnZoom, SprachRessourcen.Zoom)
        toolTips.SetToolTip(Me.btnPrint, SprachRessourcen.Tooltip_Drucken)
        toolTips.SetToolTip(Me.btnFiles, SprachRessourcen.Tooltip_Export)
        toolTips.SetToolTip(Me.btnAutoRefresh, SprachRessourcen.Tooltip_Autorefresh)
        toolTips.SetToolTip(Me.btnScrollBack, SprachRessourcen.Tooltip_Zeit_zurück)
        toolTips.SetToolTip(Me.btnScrollForward, SprachRessourcen.Tooltip_Zeit_vor)
        toolTips.SetToolTip(Me.btnTable, SprachRessourcen.Tooltip_Tabellenanzeige)
        toolTips.SetToolTip(Me.btnFilter, SprachRessourcen.Tooltip_Filter)
        toolTips.SetToolTip(Me.btnSettings, SprachRessourcen.Tooltip_Einstellungen)
    End Sub

    ' SYSTEM STUFF
    '-----------------------------------------------------------------------------------
    Protected Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)

        ' Layout is done here rather than in the constructor, so it uses the report's menu
        ' position as it is at paint time.
        checkStretchFactor()

        Dim g As Graphics = e.Graphics


        ' The base class fills BackColor and the background image; _bmpOff is drawn on top,
        ' and only when it is set.
        MyBase.OnPaintBackground(e)
        If Not (_bmpOff Is Nothing) Then g.DrawImage(_bmpOff, 0, 0)
    End Sub

    ''' <summary>
    ''' Every toolbar PictureBox shares this handler. The sender's Name selects the report action,
    ''' so renaming a button in the designer keeps dispatch working because the comparison uses the
    ''' control's current Name. Clicks are ignored when no report is attached.
    ''' </summary>
    Private Sub btnClicked(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCrossHair.Click, btnZoom.Click, btnTable.Click, btnSettings.Click, btnScrollForward.Click, btnScrollBack.Click, btnPrint.Click, btnGrid.Click, btnFiles.Click, btnAutoRefresh.Click, btnFilter.Click
        If Not (_dbReport Is Nothing) Then
            Select Case CType(sender, System.Windows.Forms.PictureBox).Name
                Case Me.btnZoom.Name : _dbReport.ShowZoom()
                Case Me.btnPrint.Name : _dbReport.DoReportPrint()
                Case Me.btnCrossHair.Name : _dbReport.AlignCrossHair()
                Case Me.btnGrid.Name : _dbReport.ShowGrid()
                Case Me.btnFiles.Name : _dbReport.ShowFilesDBReportFilesMenu()
                Case Me.btnAutoRefresh.Name : _dbReport.AutoRefreshReport()
                Case Me.btnScrollBack.Name : _dbReport.ScrollBack()
                Case Me.btnScrollForward.Name : _dbReport.ScrollForward()
                Case Me.btnTable.Name : _dbReport.ShowTable()
                Case Me.btnFilter.Name : _dbReport.ShowFiltersetting()
                Case Me.btnSettings.Name : _dbReport.ShowSettings()
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Enter and leave both go through SetButtonIcon, which picks the image from the button's name.
    ''' </summary>
    Private Sub btn_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCrossHair.MouseEnter, btnGrid.MouseEnter, btnTable.MouseEnter, btnZoom.MouseEnter, btnSettings.MouseEnter, btnScrollForward.MouseEnter, btnScrollBack.MouseEnter, btnPrint.MouseEnter, btnFilter.MouseEnter, btnAutoRefresh.MouseEnter, btnFiles.MouseEnter
        SetButtonIcon(CType(sender, PictureBox), True)
    End Sub

    Private Sub btn_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCrossHair.MouseLeave, btnGrid.MouseLeave, btnTable.MouseLeave, btnZoom.MouseLeave, btnSettings.MouseLeave, btnScrollForward.MouseLeave, btnScrollBack.MouseLeave, btnPrint.MouseLeave, btnFilter.MouseLeave, btnAutoRefresh.MouseLeave, btnFiles.MouseLeave
        SetButtonIcon(CType(sender, PictureBox), False)
    End Sub

    Private Sub SetPosition()
        Me.Top = 0
        Me.Left = 0
        ' Same 222x75 size that SetAlignment uses for the normal horizontal layout, placed at the
        ' screen origin until the first layout moves it.
        Me.Size = New Drawing.Size(222, 75)
    End Sub

    ''' <summary>
    ''' Assigns the base image to all eleven buttons and invalidates each one so the new image is
    ''' repainted.
    ''' </summary>
    Public Sub SetIcons()

        Me.btnTable.BackgroundImage = DBReportIcons.ImageTable0
        Me.btnScrollForward.BackgroundImage = DBReportIcons.ImageScrollForward0
        Me.btnScrollBack.BackgroundImage = DBReportIcons.ImageScrollBack0
        Me.btnAutoRefresh.BackgroundImage = DBReportIcons.ImageAutoRefresh0
        Me.btnFiles.BackgroundImage = DBReportIcons.ImageFiles0
        Me.btnZoom.BackgroundImage = DBReportIcons.ImageZoom0
        Me.btnGrid.BackgroundImage = DBReportIcons.ImageGrid0
        Me.btnCrossHair.BackgroundImage = DBReportIcons.ImageCrossHair0
        Me.btnPrint.BackgroundImage = DBReportIcons.ImagePrint0
        Me.btnFilter.BackgroundImage = DBReportIcons.ImageFilter0
        Me.btnSettings.BackgroundImage = DBReportIcons.ImageSettings0
        Me.btnTable.Invalidate()
        Me.btnScrollForward.Invalidate()
        Me.btnScrollBack.Invalidate()
        Me.btnAutoRefresh.Invalidate()
        Me.btnFiles.Invalidate()
        Me.btnZoom.Invalidate()
        Me.btnGrid.Invalidate()
        Me.btnCrossHair.Invalidate()
        Me.btnPrint.Invalidate()
        Me.btnFilter.Invalidate()
        Me.btnSettings.Invalidate()
    End Sub

    ''' <summary>
    ''' Buttons whose name matches none of the cases keep their current image but are still
    ''' invalidated.
    ''' </summary>
    Private Sub SetButtonIcon(ByVal btn As PictureBox, ByVal mouseOver As Boolean)
        ' load new icon
        Dim tmpImage As Image = Nothing
        Select Case btn.Name
            Case Me.btnCrossHair.Name : tmpImage = DBReportIcons.ImageCrossHair0
            Case Me.btnGrid.Name : tmpImage = DBReportIcons.ImageGrid0
            Case Me.btnTable.Name : tmpImage = DBReportIcons.ImageTable0
            Case Me.btnZoom.Name : tmpImage = DBReportIcons.ImageZoom0
            Case Me.btnSettings.Name : tmpImage = DBReportIcons.ImageSettings0
            Case Me.btnScrollForward.Name : tmpImage = DBReportIcons.ImageScrollForward0
            Case Me.btnScrollBack.Name : tmpImage = DBReportIcons.ImageScrollBack0
            Case Me.btnPrint.Name : tmpImage = DBReportIcons.ImagePrint0
            Case Me.btnFilter.Name : tmpImage = DBReportIcons.ImageFilter0
            Case Me.btnAutoRefresh.Name : tmpImage = DBReportIcons.ImageAutoRefresh0
            Case Me.btnFiles.Name : tmpImage = DBReportIcons.ImageFiles0
        End Select
        If Not (tmpImage Is Nothing) Then btn.BackgroundImage = tmpImage
        btn.Invalidate()
    End Sub

    ''' <summary>
    ''' Runs on every background paint. While vertical, it only marks the size as changed and
    ''' returns, so this path no longer calls SetAlignment once vertical. While horizontal, it lays
    ''' out only when a change is pending and no layout is already in progress.
    ''' </summary>
    Private Sub checkStretchFactor()
        If Not (_orientation = DiagramOrientation.horizontal) Then
            m_sizeChanged = True
            Exit Sub
        End If
        If Not (m_sizing) Then
            If (m_sizeChanged) Then
                ' m_sizeChanged is cleared only after SetAlignment returns. The nested paint
                ' triggered by its Refresh is blocked by m_sizing instead.
                SetAlignment()
                m_sizeChanged = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' m_sizing is set for the whole method because the Refresh at the end repaints synchronously
    ''' and would otherwise re-enter through checkStretchFactor.
    ''' </summary>
    Private Sub SetAlignment()
        m_sizing = True
        Dim rct As Rectangle = _dbReport.GetMenuPos()
        ' A menu rectangle within 20 pixels below ___MainTop switches to vertical orientation with
        ' no scaling.
        If rct.Top < (___MainTop + 20) Then
            _orientation = DiagramOrientation.vertical
            _stretchFactor = 1

        Else
            ' anz is the count of 20-pixel slots (16 plus 4) that fit left of the menu. CInt
            ' rounds, for example Left = 100 gives anz = 5, and 5*16 + 5*4 = 100. Then 100 + 25 <=
            ' 100 is false, so the 222x75 branch is taken.
            Dim anz As Integer = CInt(rct.Left / (16 + 4))
            Dim spaces As Integer = 25
            If (rct.Left + spaces) <= ((anz * 16) + (anz * 4)) Then
                Me.Size = New Drawing.Size(222, 123)
                Me.btnScrollBack.Top = 25
                Me.btnScrollBack.Left = 25
                Me.btnScrollForward.Top = 49
                Me.btnScrollForward.Left = 49
            Else
                Me.Size = New Drawing.Size(222, 75)
                Me.btnScrollBack.Top = 49
                Me.btnScrollBack.Left = 25
                Me.btnScrollForward.Top = 49
                Me.btnScrollForward.Left = 49
            End If
            _orientation = DiagramOrientation.horizontal
            ' Height over 96 gives the stretch factor: 75/96 = 0.78125 or 123/96 = 1.28125. With
            ' either height the factor differs from 1, so the scaling block below runs.
            _stretchFactor = CType((Me.Size.Height / 96), Single)

            Me.Top = rct.Top
            Me.Left = rct.Left

            If (_stretchFactor <> 1) Then
                Me.btnScrollBack.SizeMode = PictureBoxSizeMode.CenterImage
                Me.btnScrollForward.SizeMode = PictureBoxSizeMode.CenterImage
                ' The background bitmap is created only once, at the size current at that moment.
                If Me.BackgroundImage Is Nothing Then
                    Me.BackgroundImage = New Bitmap(Me.Size.Width, Me.Size.Height)
                End If
                For i As Integer = 0 To Me.Controls.Count - 1
                    If TypeOf (Me.Controls.Item(i)) Is PictureBox Then
                        Dim btn As PictureBox = CType(Me.Controls(i), PictureBox)
                        ' For example, 24 * 0.78125 = 18.75, which CType rounds to 19 pixels
                        ' square.
                        btn.Height = CType((24 * _stretchFactor), Integer)
                        btn.Width = CType((24 * _stretchFactor), Integer)
                        If Not _designLocations.ContainsKey(btn) Then _designLocations.Add(btn, btn.Location)
                        Dim basePos As Point = _designLocations(btn)
                        ' The two scroll buttons were just moved above, so their fresh location is
                        ' scaled instead of the cached one. A cached (25,49) with 0.78125 becomes
                        ' (20,38).
                        If btn Is Me.btnScrollBack OrElse btn Is Me.btnScrollForward Then basePos = btn.Location
                        btn.Location = New Point(CType(((basePos.X) * _stretchFactor), Integer), CType(((basePos.Y) * _stretchFactor), Integer))
                    End If
                Next
            End If
        End If
        Me.Refresh()
        m_sizing = False
    End Sub

    ' Drag & Drop 
    '-----------------------------------------------------------------------------------
    Private Sub DragMe()
        ReleaseCapture()
        ' Releasing mouse capture first lets the window handle this system message itself.
        SendMessage(Me.Handle, &H112&, New IntPtr(&HF012&), Nothing)
    End Sub

    Private Sub DBReportProMenu_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseDown
    End Sub

    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        ' Every message is passed to the base form unchanged.
        MyBase.WndProc(m)
    End Sub
End Class
