' A Windows Forms form that holds the runtime state of one screen: input-field, layer, container,
' chart, label and hot-key lists, two timers, a worker thread, status-bar data and a link to a
' parent frmRuntime for picture-in-picture use. The two permission checks hand their number to
' BenutzerVerwaltung, and the variant without a dialog first refuses whenever PasswortNotwendig is
' set. The other properties and helper functions return constant values such as 0, True or
' Nothing, whatever their arguments. Only _sharedItems is shared across instances; every other
' field belongs to a single form.
Partial Public Class frmRuntime
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Shared, so every frmRuntime instance, including picture-in-picture forms, reads and
    ''' writes this one list. ArrayList is not synchronized, so touching it from more than one
    ''' thread needs a lock.
    ''' </summary>
    Private Shared _sharedItems As New ArrayList

    ''' <summary>
    ''' A Dictionary holds each number only once. Add with a number already present throws,
    ''' while assigning through the indexer replaces the earlier control.
    ''' </summary>
    Public ControlsByNumber As Dictionary(Of Integer, Global.CControl)
    Public EinmalHintergrundFüllen As Boolean
    ''' <summary>
    ''' These Boolean flags start as False until assigned, so a form that has not been loaded reads
    ''' as neither initialized nor closing.
    ''' </summary>
    Private _isInitialized As Boolean
    Private _isClosing As Boolean
    Public m_statusLeisteOffset As Integer
    Public m_statusleiste As cStatusleiste
    Private _gestureConfig As GestureConfiguration
    ''' <summary>
    ''' Point is a structure, so these fields hold copies. Until they are assigned they read (0,0),
    ''' which looks the same as a real press at the top-left corner of the client area.
    ''' </summary>
    Private _mouseDownLocation As Point
    Private _dragStartLocation As Point
    Private _pressedFieldNumber As Integer
    Private _activeLayer As Integer
    Private _frameCounter As Integer
    Private _screenWidth As Integer
    Private _screenHeight As Integer
    ''' <summary>
    ''' A Bitmap wraps a GDI+ image whose memory is freed by Dispose. Overwriting the reference
    ''' without disposing leaves the old image alive until finalization runs.
    ''' </summary>
    Private _backgroundBitmap As Bitmap
    ''' <summary>
    ''' The array stays Nothing until it is allocated, so reading its Length or an element before
    ''' that throws NullReferenceException.
    ''' </summary>
    Private _imageBuffer() As Byte
    Private _isTouchEnabled As Boolean
    Private _lastClickLocation As Point
    ''' <summary>
    ''' Size is a structure whose default is (0,0), so an unset form size has zero width and height
    ''' rather than Nothing.
    ''' </summary>
    Public m_FormSize As System.Drawing.Size
    Public m_bBildImBild As Boolean
    Private _isInSubPicture As Boolean
    Public m_ParentForm As frmRuntime
    ''' <summary>
    ''' A non-generic SortedList keeps its entries ordered by key, so enumeration visits input
    ''' fields in ascending key order whatever the insertion order. Keys must be unique and not
    ''' Nothing.
    ''' </summary>
    Private _inputFieldList As SortedList
    ''' <summary>
    ''' A non-generic ArrayList stores Object, so Integer layer values are boxed when added and must
    ''' be converted back when read.
    ''' </summary>
    Private _layerList As ArrayList
    Public m_iBildIndex As Integer
    Private _currentPictureIndex As Integer
    Private _currentInputField As Integer
    Public m_Taster As CTaster
    Private _isMenuOpen As Boolean
    Private _isRefreshing As Boolean
    ''' <summary>
    ''' Both lists are Nothing until a New List is assigned, so calling Add or For Each on them
    ''' before then throws NullReferenceException.
    ''' </summary>
    Private _activeControls As List(Of CSteuerelement)
    Private _visibleControls As List(Of CSteuerelement)
    Private _isShuttingDown As Boolean
    ''' <summary>
    ''' Disposing an IContainer disposes every component that was added to it, such as a ToolTip
    ''' created with this container.
    ''' </summary>
    Private _components As System.ComponentModel.IContainer
    Private _tooltipIndex As Integer
    Private _tooltip As System.Windows.Forms.ToolTip
    Private _labelCache As ArrayList
    Private _chartControls As ArrayList
    Private _hotKeyItems As ArrayList
    Private _currentInputFieldType As EingabeFeldType
    Private _previousInputFieldType As EingabeFeldType
    ''' <summary>
    ''' The Graphics inside a PaintEventArgs is valid only while the Paint handler runs. Keeping the
    ''' args object does not keep that surface usable after the handler returns.
    ''' </summary>
    Private _lastPaintArgs As System.Windows.Forms.PaintEventArgs
    Public m_Hintergrundbild As Bitmap
    Private _lastFileName As String
    ''' <summary>
    ''' A Graphics object holds a native drawing handle that Dispose releases. One created for a
    ''' control stays tied to that control's window.
    ''' </summary>
    Private _drawingSurface As Graphics
    ''' <summary>
    ''' A Windows Forms timer raises Tick on the UI thread, so the handler can touch controls
    ''' directly. Ticks never overlap; while the thread is busy they are delayed rather than run
    ''' in parallel.
    ''' </summary>
    Friend WithEvents KeyStateTimer As System.Windows.Forms.Timer
    ''' <summary>
    ''' With WithEvents, any method declared with Handles on this field is attached to the timer
    ''' assigned here. Assigning a new timer moves those handlers to the new instance.
    ''' </summary>
    Private WithEvents ActivityTimer As Timer
    ''' <summary>
    ''' A Queue hands items out first in, first out, so queued input is processed in arrival
    ''' order.
    ''' </summary>
    Private _inputQueue As Queue
    Public Container_Collection As ArrayList
    Private _containerCount As Integer
    Private _isLoaded As Boolean
    ''' <summary>
    ''' The controls of this form belong to the UI thread. Code running on this thread must go
    ''' through Invoke or BeginInvoke before touching them.
    ''' </summary>
    Private _workerThread As System.Threading.Thread
    Private _statusText As String
    Public DBREPORT_Verriegelung As Boolean
    Private _isLocked As Boolean
    Private _isBlinking As Boolean
    Private _analogBar As CAnalogbalken
    Private _colorSwitchForm As CFormFarbschalter
    Private _lastInputField As Integer
    Private _lastKeyCode As Integer
    Private _touchCount As Integer
    Public OldEingabeFeld As Integer
    Private _inputSource As NativeInterop.NativeMethods.LastInputInfo
    Private _retryCount As Integer
    ''' <summary>
    ''' Until it is assigned, a Date field holds Date.MinValue, so an elapsed time measured
    ''' against it comes out as a very large span.
    ''' </summary>
    Private _lastActivityTime As Date
    Private _errorCount As Integer
    Private _lastMessage As String
    Private _lastErrorText As String
    Private _errorListForm As frmDBErrorList

    ''' <summary>
    ''' Returns 0 in every case, so layout code that adds this offset moves nothing.
    ''' </summary>
    Public ReadOnly Property StatusLeisteOffset() As Integer
        Get
            Return 0
        End Get
    End Property

    ''' <summary>
    ''' Maps any field number to 0. A round trip through EingabeFeldNR2Index and EingabeFeldIndex2NR
    ''' therefore always ends at 0.
    ''' </summary>
    Public Function EingabeFeldNR2Index(ByVal FeldNR As Integer) As Integer
        Return 0
    End Function

    Public Function EingabeFeldIndex2NR(ByVal InX As Integer) As Integer
        Return 0
    End Function

    ''' <summary>
    ''' The setter stores nothing, so reading the property right after assigning 5 still gives 0.
    ''' </summary>
    Public Property AktuellesEingabeFeld_FeldNummer() As Integer
        Get
            Return 0
        End Get
        Set(ByVal value As Integer)

        End Set
    End Property

    Public Property AktuellesEingabeFeld() As Integer
        Get
            Return 0
        End Get
        Set(ByVal value As Integer)

        End Set
    End Property

    ''' <summary>
    ''' Returns Nothing, so a caller that runs For Each over the result without a check throws
    ''' NullReferenceException.
    ''' </summary>
    Public ReadOnly Property PressedFields() As List(Of CSteuerelement)
        Get
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' Neither function has an As clause, so they are typed Object. With no Return statement their
    ''' result is Nothing.
    ''' </summary>
    Public Function AddPressedField(ByVal se As CSteuerelement)

    End Function
    Public Function RemovePressedField(ByVal se As CSteuerelement)

    End Function

    ''' <summary>
    ''' The default of -1 is fixed into each caller when that caller is built. A call without
    ''' arguments therefore passes -1.
    ''' </summary>
    Public Sub showTooltip(Optional ByVal nr As Integer = -1)

    End Sub

    Private Sub UpdateStatusDisplay()

    End Sub

    Public Sub initStatusBar(ByVal meldungStehtAn As Boolean, ByVal grau As Boolean, ByVal blinken As Boolean)

    End Sub

    Public Sub EnableAllTouch()


    End Sub
    Public Sub DisableAllTouch()


    End Sub

    ''' <summary>
    ''' Because the Control is passed ByRef, the callee can replace the caller's variable itself,
    ''' not just change the control it refers to.
    ''' </summary>
    Private Sub ReleaseControl(ByRef ctl As Control)

    End Sub

    Private Sub CaptureControl(ByRef ctl As Control)

    End Sub
    Public ReadOnly Property BildIndex() As Integer
        Get
            Return 0
        End Get
    End Property
    Public Property ParentForm() As frmRuntime
        Get
            Return Nothing
        End Get
        Set(ByVal value As frmRuntime)

        End Set
    End Property
    Public ReadOnly Property Statusleiste() As cStatusleiste
        Get
            Return Nothing
        End Get
    End Property

    Public ReadOnly Property SkalaFeldListe() As ArrayList
        Get
            Return Nothing
        End Get
    End Property

    Public ReadOnly Property Eingabefeldliste() As SortedList
        Get
            Return Nothing
        End Get
    End Property
    Public ReadOnly Property labelliste() As ArrayList
        Get
            Return Nothing
        End Get
    End Property
    Public ReadOnly Property HotKeyListe() As ArrayList
        Get
            Return Nothing
        End Get
    End Property
    ''' <summary>
    ''' Both properties return True in every case.
    ''' </summary>
    Public ReadOnly Property Bildformat() As Boolean
        Get
            Return True
        End Get
    End Property
    Public ReadOnly Property BildImBild() As Boolean
        Get
            Return True
        End Get
    End Property

    Public Sub New()

    End Sub

    Public Sub New(ByVal x As Integer, ByVal y As Integer, ByVal w As Integer, ByVal h As Integer)

    End Sub

    Public Sub New(ByVal _BildImBild As Boolean)

    End Sub

    ''' <summary>
    ''' The disposing argument is True when this is reached through Dispose() and False when it
    ''' comes from the finalizer. In the finalizer case, other managed objects must not be touched.
    ''' </summary>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)

    End Sub

    Private Sub InitializeComponent()

    End Sub

    ''' <summary>
    ''' None of these handlers has a Handles clause, so they run only for events wired to them with
    ''' AddHandler.
    ''' </summary>
    Private Sub OnFormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs)

    End Sub

    Private Sub OnFormKeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)

    End Sub

    Private Sub OnFormKeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)

    End Sub

    Private Sub OnFormLoad(ByVal sender As Object, ByVal e As System.EventArgs)

    End Sub

    Public Sub AddEventHandler()

    End Sub

    Public Sub GetProtokollbilder()

    End Sub

    Public Function ProFormatHinzufügen(ByVal ctl As Global.CControl) As Control
        Return Nothing
    End Function

    Public Function ContainerListeClear() As Object
        Return Nothing
    End Function

    Public Function ContainerHinzufügen(ByVal ctl As Global.CControl) As Object
        Return Nothing
    End Function

    Public Function Container_InfoText(ByVal NR As Integer) As String
        Return Nothing
    End Function

    ''' <summary>
    ''' Protokollfeld defaults to False, so a call that passes only ctl is treated as a non-protocol
    ''' field.
    ''' </summary>
    Public Function ChartHinzufügen(ByVal ctl As Global.CControl, Optional ByVal Protokollfeld As Boolean = False) As Control
        Return Nothing
    End Function

    Public Function LinienDiagrammeHinzufügen(ByVal ctls As ArrayList, Optional ByVal Protokollfeld As Boolean = False) As Control
        Return Nothing
    End Function

    Private Sub ShowControlList(ByVal controls As ArrayList, Optional ByVal force As Boolean = False)

    End Sub

    Public Function SchalterHinzufügen(ByVal ctl As Global.CControl, Optional ByVal Protokollfeld As Boolean = False) As Control
        Return Nothing
    End Function

    Private Function CreateControl(ByVal ctl As Global.CControl, Optional ByVal Protokollfeld As Boolean = False) As Control
        Return Nothing
    End Function

    Public Function BitSchalterHinzufügen(ByVal ctl As Global.CControl, Optional ByVal Protokollfeld As Boolean = False) As Control
        Return Nothing
    End Function

    Public Function DBReportProHinzufügen(ByVal ctl As Global.CControl, Optional ByVal Protokollfeld As Boolean = False) As DBReportPro
        Return Nothing
    End Function

    Public Function SkalaHinzufügen(ByVal ctl As Global.CControl, Optional ByVal Protokollfeld As Boolean = False) As Skala
        Return Nothing
    End Function

    Private Function CreateFieldControl(ByVal ctl As Global.CControl) As Control
        Return Nothing
    End Function

    Private Function CreateTextControl(ByVal ctl As Global.CControl) As Control
        Return Nothing
    End Function

    Public Function SystemfeldHinzufügen(ByVal ctl As Global.CControl, Optional ByVal Protokollfeld As Boolean = False) As Control
        Return Nothing
    End Function

    Public Function MediafeldHinzufügen(ByVal ctl As Global.CControl, Optional ByVal Protokollfeld As Boolean = False) As Control
        Return Nothing
    End Function

    Public Function TasterHinzufügen(ByVal ctl As Global.CControl, Optional ByVal Protokollfeld As Boolean = False) As Control
        Return Nothing
    End Function

    Public Function TimeLineHinzufügen(ByVal ctl As Global.CControl, Optional ByVal Protokollfeld As Boolean = False) As Control
        Return Nothing
    End Function

    Public Sub TimeLine_Click(ByVal sender As Object, ByVal e As System.EventArgs)

    End Sub

    Public Sub MSEntwarnung(ByVal Grau As Boolean)

    End Sub

    Public Sub onlineFehler(ByVal Anaus As Boolean)

    End Sub

    Private Function CreateNumericControl(ByVal ctl As Global.CControl, Optional ByVal Protokollfeld As Boolean = False) As Control
        Return Nothing
    End Function

    Public Function DezimalfeldHinzufügen(ByVal ctl As Global.CControl, Optional ByVal Protokollfeld As Boolean = False) As Control
        Return Nothing
    End Function

    Public Sub Aktualisieren()

    End Sub

    ''' <summary>
    ''' VStatus is ByRef, so any value the method assigns to it is written back into the caller's
    ''' variable.
    ''' </summary>
    Public Sub ChangePicture(ByVal Filename As String, ByRef VStatus As Integer)

    End Sub

    Private Sub ApplyPictureIndex(ByVal index As Integer)

    End Sub

    Private Sub ApplyLayerIndex(ByVal layer As Integer)

    End Sub

    Public Sub OnBenutzerClick()

    End Sub

    Private Sub OnFieldClick(ByVal sender As Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub ProcessCall(ByVal aufruf As CAufruf)

    End Sub

    Private Sub ProcessReturn(ByVal aufruf As CAufruf)

    End Sub

    Private Sub ResetCallState()

    End Sub

    Private Sub ClearCallStack()

    End Sub

    Private Sub HandleCallRequest(ByVal aufruf As CAufruf)

    End Sub

    Private Sub HandleCallResponse(ByVal aufruf As CAufruf)

    End Sub

    Public Sub TasterClick(ByVal sender As Object, ByVal e As System.EventArgs)

    End Sub

    Public Sub OnASCII_Click(ByVal sender As Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub OnActivityTick(ByVal sender As Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub OnKeyStateTick(ByVal sender As Object, ByVal e As System.EventArgs)

    End Sub

    ''' <summary>
    ''' Reports True for every picture number, including negative ones.
    ''' </summary>
    Public Function BildVorhanden(ByVal Bildnr As Integer) As Boolean
        Return True
    End Function

    Public Sub MenüSchalter_Click(ByVal sender As CMenüSchalter, ByVal e As CMenüKlickEventArgs)

    End Sub

    Public Sub ClearMem()

    End Sub

    ''' <summary>
    ''' Calling_Picture_ALT takes the same parameters with the same defaults, so a call can be
    ''' moved between the two without changing its arguments. Optional defaults are fixed into
    ''' each caller when that caller is built, so changing a default here does not reach callers
    ''' that are already built.
    ''' </summary>
    Public Sub Calling_Picture(ByVal PictureNumber As Integer, Optional ByVal BildInBild As Boolean = False, Optional ByVal X As Integer = -1, Optional ByVal Y As Integer = -1, Optional ByVal Offset_GR As Integer = 0, Optional ByVal Offset_pv As Integer = 0, Optional ByVal Offset_Array As Integer = 0, Optional ByVal Offset_Remote1 As String = "-999", Optional ByVal Offset_Remote2 As String = "-999", Optional ByVal Offset_Remote3 As String = "-999")

    End Sub

    ''' <summary>
    ''' The remote offsets default to the text "-999", not to Nothing or an empty string. Code that
    ''' needs to recognize an omitted remote offset has to compare against that text.
    ''' </summary>
    Public Sub Calling_Picture_ALT(ByVal PictureNumber As Integer, Optional ByVal BildInBild As Boolean = False, Optional ByVal X As Integer = -1, Optional ByVal Y As Integer = -1, Optional ByVal Offset_GR As Integer = 0, Optional ByVal Offset_pv As Integer = 0, Optional ByVal Offset_Array As Integer = 0, Optional ByVal Offset_Remote1 As String = "-999", Optional ByVal Offset_Remote2 As String = "-999", Optional ByVal Offset_Remote3 As String = "-999")

    End Sub

    Public Sub Menüfeld_Click(ByVal sender As CMenü, ByVal e As CMenüKlickEventArgs)

    End Sub

    Public Sub Analog_Click(ByVal sender As Object, ByVal e As System.EventArgs)

    End Sub

    Private Function BuildStatusText() As String
        Return Nothing
    End Function

    ''' <summary>
    ''' Passes the permission number unchanged to BenutzerVerwaltung.BerechtigungVorhanden and
    ''' returns its answer as it is.
    ''' </summary>
    Public Function BerechtigungVorhanden(ByVal Berechtigung As Integer) As Boolean
        Return BenutzerVerwaltung.BerechtigungVorhanden(Berechtigung)
    End Function

    Public Function BerechtigungVorhandenOhneDialog(ByVal Berechtigung As Integer) As Boolean
        ' AndAlso short-circuits. When PasswortNotwendig is True, the result is False and
        ' BerechtigungVorhanden is never called, so nothing it would show runs. When
        ' PasswortNotwendig is False, the result is whatever BerechtigungVorhanden returns for the
        ' same number.
        Return Not BenutzerVerwaltung.PasswortNotwendig AndAlso BenutzerVerwaltung.BerechtigungVorhanden(Berechtigung)
    End Function

    Public Sub Schalter_Click(ByVal sender As Object, ByVal e As System.EventArgs)

    End Sub

    Public Sub Tastentransfer_Click(ByVal sender As Object, ByVal e As System.EventArgs)

    End Sub

    Public Sub BitSchalter_Click(ByVal sender As Object, ByVal e As System.EventArgs)

    End Sub

    Public Sub Mediafeld_Click(ByVal sender As CMediaFeld, ByVal x As Integer, ByVal y As Integer)

    End Sub

    Public Sub AdjustLabelLayerRefreshScript(ByVal Layerwert As Integer)

    End Sub

    Public Sub AdjustLabelLayerRefresh(ByVal Layerwert As Integer)

    End Sub

    ''' <summary>
    ''' With ByRef, an assignment to LayerFeld inside this function would change the caller's
    ''' variable. When the argument is a property or an expression, a temporary copy is passed
    ''' instead, and the caller's value stays unchanged.
    ''' </summary>
    Public Function IsInLayer(ByRef LayerFeld As Byte) As Boolean
        ' Returns True for any byte and never assigns LayerFeld, so the caller's variable keeps
        ' its value.
        Return True
    End Function

    Public Sub AjustLayer(ByVal Layerwert As Integer, ByVal HintergrundbildNeuLaden As Boolean)

    End Sub

    Public Sub ZOrder()

    End Sub

    Public Sub Dezimal_Click(ByVal sender As Object, ByVal e As System.EventArgs)

    End Sub

    Public Sub AppEnde_Click(ByVal sender As Object, ByVal e As System.EventArgs)

    End Sub

    Public Function AppEndeHinzufügen(ByVal ctl As Global.CControl, Optional ByVal Protokollfeld As Boolean = False) As Control
        Return Nothing
    End Function

    ''' <summary>
    ''' MemoryStream is a class, so ByVal hands over the same stream object. Any read moves its
    ''' Position for the caller as well.
    ''' </summary>
    Private Function ReadFlag(ByVal stream As System.IO.MemoryStream, ByVal position As Integer) As Boolean
        Return True
    End Function

    ''' <summary>
    ''' The fonts array is passed ByVal, but arrays are reference types, so changes to its elements
    ''' are visible to the caller. extData is ByRef, so the caller's variable can be replaced as a
    ''' whole.
    ''' </summary>
    Private Function ReadControl(ByVal stream As System.IO.MemoryStream, ByVal fonts() As ModGlobal.StructFieldFontEx, ByRef extData As ModGlobal.ExtData, Optional ByVal Protokollfeld As Boolean = False) As Global.CControl
        Return Nothing
    End Function

    Private Function ReadControlCount(ByVal stream As System.IO.MemoryStream) As Integer
        Return 0
    End Function

    ''' <summary>
    ''' Returns 0 for any stream and position.
    ''' </summary>
    Private Function ReadOffset(ByVal stream As System.IO.MemoryStream, ByVal position As Integer) As Integer
        Return 0
    End Function

End Class
