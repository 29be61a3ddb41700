' Holds the configuration and buffers of a report diagram control: per-curve settings for MAX
' curves (color, style, factor, offset, selected channel) and per-channel value lists, headers and
' hash keys for up to MAX_ABSOLUT channels. The constructor first runs init to allocate those
' arrays and give every channel an empty list, then resetConfig to write the curve defaults, then
' stores the display mode and attaches the mouse, parent and key handlers that Dispose later
' detaches. The data source is set as a side effect of the Mode and DBConnection setters, and it
' decides which check NewDataAvailable runs: growth of a CSV file, a per-segment SQL flag or
' changed timestamps in the global ModGlobal.ht_ARRAY table. getFont caches one Font for the
' current language and rebuilds it only when the language changes or no font exists yet.
Partial Public Class DBReportPro
    Inherits CSteuerelement

#Region "Members"


    ''' <summary>
    ''' Number of curves. Every per-curve array is sized MAX - 1 and MaxLines reports this value,
    ''' but resetConfig and Dispose loop with a literal 0 To 9, so those loops match the arrays only
    ''' while MAX stays 10.
    ''' </summary>
    Private Const MAX As Integer = 10
    ''' <summary>
    ''' Number of channel slots in the per-channel arrays allocated by init. The init loop and the
    ''' range check in NewDataAvailable use the literal bound 4095, so they match this value only
    ''' while it stays 4096.
    ''' </summary>
    Private Const MAX_ABSOLUT As Integer = 4096
    Private Const ARROWSIZE As Integer = 10

    Private BORDERCOLORDARK As Color
    Private BORDERCOLORLIGHT As Color
    Private BORDERCOLORDARKDARK As Color
    Private BORDERCOLORLIGHTLIGHT As Color

    Private pr_RowCount As Integer

    Private pr_MinGWAdresse As ModGlobal.PVADR
    Private pr_MaxGWAdresse As ModGlobal.PVADR
    Private pr_gwModus As GWModus
    Private pr_GWChanged As Boolean    'true, wenn die Art der Darstellung der Grenzwerte geändert hat
    Private pr_minMaxChanged As Boolean 'true, wenn Min/Max-Modus der Skala geändert wurde
    Private pr_backColorChanged As Boolean ' true, wenn die Hintergrundfarbe geändert wurde

    ''' <summary>
    ''' Only the Segment setter clamps this to 1..16. NewDataAvailable uses pr_Segment - 1 as the
    ''' index into the SQL flag array, so indices 0 to 15 are reached through that setter.
    ''' </summary>
    Private pr_Segment As Byte
    Private pr_view As DBReportView
    Private pr_mode As DBReportMode
    Private pr_ProtokollDirectory As String
    Private pr_dbName As String
    Private pr_DBConnection As DBConnection

    Private pr_ProtokollBildNummer As Integer

    Private pr_Mode3D As Boolean
    Private pr_autoUpdate As Boolean
    Private pr_antialiasing As Boolean
    Private pr_showGrid As Boolean
    Private pr_DatenTyp As Integer
    Private pr_gridSize As Size
    Private pr_Orientation As DiagramOrientation
    Private pr_Direction As Integer
    Private pr_maxValuesVisible As Integer
    Private pr_xAxisLabelingStepping As Integer

    ''' <summary>
    ''' Set through the BackGroundColor, AxisColor, MinGWColor and MaxGWColor properties.
    ''' </summary>
    Private pr_backcolor, pr_axisColor, pr_minGWColor, pr_maxGWColor As Color

    Private pr_lwb As LineWriterBehaviour
    Private pr_canvas As Rectangle
    Private pr_menuPosition As MenuPosition

    Private pr_lineColors() As Color       ' Farben der Kurven
    Private pr_lineStyles() As DBReportLineStyle ' Stil der Kurven
    Private pr_factors() As Single         ' Multiplikatoren
    Private pr_offsets() As Single         ' Offsets
    Private pr_lineModes() As Boolean      ' Anzeigemodus der Kurven 0 = Kurve, 1 = Punkte
    Private pr_offsetFirst As Boolean      ' True: Erst Faktor dann Offset, False: Erst Offset dann Faktor
    ''' <summary>
    ''' Each entry is a channel index into the MAX_ABSOLUT-sized arrays. resetConfig sets -1 to mean
    ''' no channel, and NewDataAvailable skips any entry outside 0..4095.
    ''' </summary>
    Private pr_displayValues() As Integer  ' Anzuzeigende Werte
    Private pr_xMarking As Integer            ' Anzuzeigender Marker
    Private pr_ScaleFieldsNr() As Integer  ' Index des bool'schen Feldes für die Auswahl der Skalafelder
    Private pr_xAxisScaleFieldNr As Integer ' Zeitachse

    Private pr_settingsPanelJustClosed As Boolean   'gibt an, ob die Konfig-Box gerade beendet wurde

    Private pr_menu As DBReportProMenu
    Private pr_settings As frmDBReportSettings

    ''' <summary>
    ''' Only the CSV branch of NewDataAvailable reads these two fields. The file counts as changed
    ''' only when its length exceeds pr_lastFileSize, and that length is then stored as the new
    ''' reference.
    ''' </summary>
    Private pr_filename As String
    Private pr_lastFileSize As Long

    Private pr_backgroundBMP As Bitmap 'besteht aus allen statischen Objekten des Bildes (Achsen, Gitter, Zahlenwerte usw...)
    Private pr_tmpBMP As Bitmap

    Private pr_backBrush As SolidBrush
    Private pr_axisPen As Pen
    Private pr_axisBrush As SolidBrush
    Private pr_minGWBrush As SolidBrush
    Private pr_maxGWBrush As SolidBrush
    Private pr_linePens() As Pen
    Private pr_lineBrushes() As Brush
    Private pr_dateFormatString As String

    Private pr_minValue As Single 'darf sich nicht im endgültigen Objekt befinden
    Private pr_maxValue As Single 'darf sich nicht im endgültigen Objekt befinden
    Private pr_minGrenz As Single 'minimaler Grenzwert
    Private pr_maxGrenz As Single 'maximaler Grenzwert
    Private pr_Scala_Ueberalles As Boolean    'gibt an, ob Scala_Ueberalles aktiviert ist oder nicht (Min/Max gleich aufteilen)

    'Berechtigungen für Einstellungen und Ansicht
    Private pr_settingsAuthorization As Byte
    Private pr_viewAuthorization As Byte

    Private pr_menuLocation As Point 'letzte Einstellung der Position des Popup-Menüs tracken

#End Region

#Region "Properties"

    Public Property GWModus() As GWModus
        Get
            Return pr_gwModus
        End Get
        Set(ByVal Value As GWModus)
            pr_gwModus = Value
        End Set
    End Property

    Public Property MinGWAdresse() As ModGlobal.PVADR
        Get
            Return pr_MinGWAdresse
        End Get
        Set(ByVal Value As ModGlobal.PVADR)
            pr_MinGWAdresse = Value
        End Set
    End Property

    Public Property MaxGWAdresse() As ModGlobal.PVADR
        Get
            Return pr_MaxGWAdresse
        End Get
        Set(ByVal Value As ModGlobal.PVADR)
            pr_MaxGWAdresse = Value
        End Set
    End Property

    ''' <summary>
    ''' Reports the curve count MAX. That is the valid index range 0..MAX-1 for LineColors,
    ''' LineStyles, Factors, Offsets, LineModes, DisplayValues and ScaleFieldNr.
    ''' </summary>
    Public ReadOnly Property MaxLines() As Integer
        Get
            Return MAX
        End Get
    End Property

    ''' <summary>
    ''' Returns the internal array itself and not a copy, so writing to an element of the result
    ''' changes the header stored in this control.
    ''' </summary>
    Public ReadOnly Property Headers() As String()
        Get
            Return pr_headers
        End Get
    End Property

    Public Property MenuPosition() As MenuPosition
        Get
            Return pr_menuPosition
        End Get
        Set(ByVal Value As MenuPosition)
            If Value <> pr_menuPosition Then
                pr_menuPosition = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Out-of-range input is clamped, not rejected. For example, 0 becomes 1 and 20 becomes 16.
    ''' </summary>
    Public Property Segment() As Byte
        Get
            Return pr_Segment
        End Get
        Set(ByVal Value As Byte)
            If Value < 1 Then Value = 1
            If Value > 16 Then Value = 16
            If Value <> pr_Segment Then
                pr_Segment = Value
            End If
        End Set
    End Property

    Public Property View() As DBReportView
        Get
            Return pr_view
        End Get
        Set(ByVal Value As DBReportView)
            If pr_view <> Value Then
                pr_view = Value
            End If
        End Set
    End Property

    Public Property LineWriterBehaviour() As LineWriterBehaviour
        Get
            Return pr_lwb
        End Get
        Set(ByVal Value As LineWriterBehaviour)
            If Value <> pr_lwb Then
                pr_lwb = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' The VDF branch runs on every assignment of VDF, including one that leaves the mode
    ''' unchanged. It switches the data source to VDF and sets pr_active. Assigning any other mode
    ''' leaves pr_dataSource as it was.
    ''' </summary>
    Public Property Mode() As DBReportMode
        Get
            Return pr_mode
        End Get
        Set(ByVal Value As DBReportMode)
            If Value <> pr_mode Then
                pr_mode = Value
            End If
            If Value = DBReportMode.VDF Then
                pr_dataSource = CALROZO.DataSource.VDF
                pr_active = True
            End If
        End Set
    End Property

    Public Property DBName() As String
        Get
            Return pr_dbName
        End Get
        Set(ByVal Value As String)
            ' VB string comparison treats Nothing and an empty string as equal, so assigning ""
            ' while the field is Nothing leaves it Nothing.
            If Value <> pr_dbName Then
                pr_dbName = Value
            End If
        End Set
    End Property

    Public Property Orientation() As DiagramOrientation
        Get
            Return pr_Orientation
        End Get
        Set(ByVal Value As DiagramOrientation)
            If Value <> pr_Orientation Then
                pr_Orientation = Value
            End If
        End Set
    End Property

    Public Property MaxValuesVisible() As Integer
        Get
            Return pr_maxValuesVisible
        End Get
        Set(ByVal Value As Integer)
            If Value <> pr_maxValuesVisible Then
                pr_maxValuesVisible = Value
            End If
        End Set
    End Property

    ' 27.01.09
    Private pr_maxTableRows As Integer
    Public Property MaxTableRows() As Integer
        Get
            Return pr_maxTableRows
        End Get
        Set(ByVal Value As Integer)
            If Value <> pr_maxTableRows Then
                pr_maxTableRows = Value
            End If
        End Set
    End Property

    'Diese Property aktiviert bzw. deaktiviert die 3D_Kurven
    Public Property Mode3D() As Boolean
        Get
            Return pr_Mode3D
        End Get
        Set(ByVal Value As Boolean)
            If Value <> pr_Mode3D Then
                pr_Mode3D = Value
            End If
        End Set
    End Property
    Public Property AutoUpdate() As Boolean
        Get
            Return pr_autoUpdate
        End Get
        Set(ByVal Value As Boolean)
            If value <> pr_autoUpdate Then
                pr_autoUpdate = Value
            End If
        End Set
    End Property
    Public Property ProtokollBildNummer() As Integer
        Get
            Return pr_ProtokollBildNummer
        End Get
        Set(ByVal Value As Integer)
            pr_ProtokollBildNummer = Value
        End Set
    End Property

    Public Property AntiAliasing() As Boolean
        Get
            Return pr_antialiasing
        End Get
        Set(ByVal Value As Boolean)
            If Value <> pr_antialiasing Then
                pr_antialiasing = Value
            End If
        End Set
    End Property

    Public Property ShowGrid() As Boolean
        Get
            Return pr_showGrid
        End Get
        Set(ByVal Value As Boolean)
            If value <> pr_showGrid Then
                pr_showGrid = Value
            End If
        End Set
    End Property

    Public Property Direction() As Integer
        Get
            Return pr_Direction
        End Get
        Set(ByVal Value As Integer)
            pr_Direction = value
        End Set
    End Property

    Public Property GridSize() As Size
        Get
            Return pr_gridSize
        End Get
        Set(ByVal Value As Size)
            If Value <> pr_gridSize Then
                pr_gridSize = value
            End If
        End Set
    End Property

    Public Property BackGroundColor() As Color
        Get
            Return pr_backcolor
        End Get
        Set(ByVal Value As Color)
            ' Color equality also compares the name, so Color.Red and Color.FromArgb(255, 0, 0)
            ' count as different here, and the assignment happens.
            If Value <> pr_backcolor Then
                pr_backcolor = Value
            End If
        End Set
    End Property

    Public Property AxisColor() As Color
        Get
            Return pr_axisColor
        End Get
        Set(ByVal Value As Color)
            If Value <> pr_axisColor Then
                pr_axisColor = Value
            End If
        End Set
    End Property

    Public Property MinGWColor() As Color
        Get
            Return pr_minGWColor
        End Get
        Set(ByVal Value As Color)
            If Value <> pr_minGWColor Then
                pr_minGWColor = Value
            End If
        End Set
    End Property

    Public Property MaxGWColor() As Color
        Get
            Return pr_maxGWColor
        End Get
        Set(ByVal Value As Color)
            If Value <> pr_maxGWColor Then
                pr_maxGWColor = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' As the default property, this can be read as instance(i). An index outside 0..MAX-1 throws
    ''' IndexOutOfRangeException from the array access.
    ''' </summary>
    Default Public Property LineColors(ByVal index As Integer) As Color
        Get
            Return pr_lineColors(index)
        End Get
        Set(ByVal Value As Color)
            If pr_lineColors(index) <> Value Then
                pr_lineColors(index) = Value
            End If
        End Set
    End Property

    Public Property LineStyles(ByVal index As Integer) As DBReportLineStyle
        Get
            Return pr_lineStyles(index)
        End Get
        Set(ByVal Value As DBReportLineStyle)
            If Value <> pr_lineStyles(index) Then
                pr_lineStyles(index) = Value
            End If
        End Set
    End Property

    Public Property Factors(ByVal index As Integer) As Single
        Get
            Return pr_factors(index)
        End Get
        Set(ByVal Value As Single)
            If Value <> pr_factors(index) Then
                pr_factors(index) = value
            End If
        End Set
    End Property

    Public Property Offsets(ByVal index As Integer) As Single
        Get
            Return pr_offsets(index)
        End Get
        Set(ByVal Value As Single)
            If Value <> pr_offsets(index) Then
                pr_offsets(index) = value
            End If
        End Set
    End Property

    Public Property LineModes(ByVal index) As Boolean
        Get
            Return pr_lineModes(index)
        End Get
        Set(ByVal Value As Boolean)
            If Value <> pr_lineModes(index) Then
                pr_lineModes(index) = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' The value is a channel index. -1 means the curve shows nothing, and NewDataAvailable watches
    ''' only entries in 0..4095.
    ''' </summary>
    Public Property DisplayValues(ByVal index As Integer) As Integer
        Get
            Return pr_displayValues(index)
        End Get
        Set(ByVal Value As Integer)
            If Value <> pr_displayValues(index) Then
                pr_displayValues(index) = Value
            End If
        End Set
    End Property

    Public Property OffsetFirst() As Boolean
        Get
            Return pr_offsetFirst
        End Get
        Set(ByVal Value As Boolean)
            If Value <> pr_offsetFirst Then
                pr_offsetFirst = Value
            End If
        End Set
    End Property

    Public Property XMarking() As Integer
        Get
            Return pr_xMarking
        End Get
        Set(ByVal Value As Integer)
            If Value <> pr_xMarking Then
                pr_xMarking = value
            End If
        End Set
    End Property

    Public Property ScaleFieldNr(ByVal i As Integer) As Integer
        Get
            Return pr_ScaleFieldsNr(i)
        End Get
        Set(ByVal Value As Integer)
            If Value <> pr_ScaleFieldsNr(i) Then
                pr_ScaleFieldsNr(i) = value
            End If
        End Set
    End Property

    Public Property XAxisScaleFieldNr() As Integer
        Get
            Return pr_xAxisScaleFieldNr
        End Get
        Set(ByVal Value As Integer)
            If Value <> pr_xAxisScaleFieldNr Then
                pr_xAxisScaleFieldNr = Value
            End If
        End Set
    End Property

    Public Property DateFormatString() As String
        Get
            Return pr_dateFormatString
        End Get
        Set(ByVal Value As String)
            ' As with DBName, Nothing and "" compare equal here, so switching between the two does
            ' not assign.
            If Value <> pr_dateFormatString Then
                pr_dateFormatString = Value
            End If
        End Set
    End Property

    Public Property SettingsAuthorization() As Byte
        Get
            Return pr_settingsAuthorization
        End Get
        Set(ByVal Value As Byte)
            If Value <> pr_settingsAuthorization Then
                pr_settingsAuthorization = Value
            End If
        End Set
    End Property

    Public Property ViewAuthorization() As Byte
        Get
            Return pr_viewAuthorization
        End Get
        Set(ByVal Value As Byte)
            If Value <> pr_viewAuthorization Then
                pr_viewAuthorization = Value
            End If
        End Set
    End Property

    Public Property MenuLocation() As Point
        Get
            Return pr_menuLocation
        End Get
        Set(ByVal Value As Point)
            If Value <> pr_menuLocation Then
                pr_menuLocation = Value
            End If
        End Set
    End Property

    Public ReadOnly Property IsLoading() As Boolean
        Get
            Return pr_loading
        End Get
    End Property

    ''' <summary>
    ''' When FieldFontEx has three or fewer entries, getFont reads the font name, size and style
    ''' flags from indices 0..2 of this array and of Schriftgrößen and Textparameter. Each array
    ''' therefore needs at least three entries in that case.
    ''' </summary>
    Public Property Schriftarten() As String()
        Get
            Return pr_Schriftarten
        End Get
        Set(ByVal Value As String())
            pr_Schriftarten = Value
        End Set
    End Property

    Public Property Schriftgrößen() As Integer()
        Get
            Return pr_Schriftgrößen
        End Get
        Set(ByVal Value As Integer())
            pr_Schriftgrößen = Value
        End Set
    End Property

    Public Property Textparameter() As Integer()
        Get
            Return pr_TextParameter
        End Get
        Set(ByVal Value As Integer())
            pr_TextParameter = Value
        End Set
    End Property

    Public Property DBConnection() As DBConnection
        Get
            Return pr_DBConnection
        End Get
        Set(ByVal Value As DBConnection)
            ' Any assignment switches the data source to SQL, including an assignment of Nothing.
            ' This overrides a VDF source set earlier through Mode.
            pr_DBConnection = Value
            pr_dataSource = CALROZO.DataSource.SQL
        End Set
    End Property

    ''' <summary>
    ''' One-shot flag. The next call to NewDataAvailable returns True without checking any source
    ''' and clears the flag.
    ''' </summary>
    Public Property ForceRefresh() As Boolean
        Get
            Return _forceRefresh
        End Get
        Set(ByVal Value As Boolean)
            _forceRefresh = Value
        End Set
    End Property

    Public ReadOnly Property ZoomMode() As ZoomMode
        Get
            Return _zoomMode
        End Get
    End Property

    ''' <summary>
    ''' Invalidate is called on every assignment so the legend is redrawn, even if the value is
    ''' unchanged.
    ''' </summary>
    Public Property LegendVisible() As Boolean
        Get
            Return pr_LegendVisible
        End Get
        Set(ByVal Value As Boolean)
            pr_LegendVisible = Value
            Invalidate()
        End Set
    End Property

    Public ReadOnly Property CrossHairVisible() As Boolean
        Get
            Return pr_crossHairVisible
        End Get
    End Property

    ''' <summary>
    ''' Reads the same field as ShowGrid.
    ''' </summary>
    Public ReadOnly Property GridVisible() As Boolean
        Get
            Return pr_showGrid
        End Get
    End Property

    Public ReadOnly Property DataSource() As DataSource
        Get
            Return pr_dataSource
        End Get
    End Property

    Private _errorParsingValues As Boolean
    Private pr_currentFont As Font

    Private pr_Schriftarten() As String
    Private pr_Schriftgrößen() As Integer
    Private pr_TextParameter() As Integer

    ''' <summary>
    ''' init creates one list per channel for all MAX_ABSOLUT slots, so no element is Nothing after
    ''' construction.
    ''' </summary>
    Private pr_values() As ThreadSafeList(Of Single)
    Private pr_stringValues() As ThreadSafeList(Of String)
    Private pr_maxValues() As Single
    Private pr_minValues() As Single
    Private pr_headers() As String
    Private pr_isNumericType() As Boolean

    ''' <summary>
    ''' Per-channel keys into ModGlobal.ht_ARRAY. NewDataAvailable looks up the key of each
    ''' displayed channel here and skips Nothing or empty keys.
    ''' </summary>
    Private pr_pvHashKeys() As String
    Private pr_lastHashKeys() As String

    Private pr_lastXMarking As String
    Private pr_arrayUpdateTimes As Hashtable 'Speichert die Timestamps der letzten Arrayaktualisierung
    Private pr_lastByteRead As Long
    '!!!'Vorsicht redim Preserve nur möglich, wenn die Komponenten nicht auf geometrische Körper basieren
    '(Arrays!)... nicht überschreiben!
    Private pr_CSVSeparator As String

    Private pr_loading As Boolean
    Private pr_scaleFieldsUpdated As Boolean

    Private pr_dataLoaded As Boolean
    Private pr_progress As Double
    Private pr_cancelLoading As Boolean

    Private pr_ForceMinMax As Boolean
    Private pr_TableHeaders() As String
    Private pr_tableColumnWidths As List(Of Integer)
    Private pr_lockHeaderSizes As Boolean    'wenn true, dann bleibt eine Tabellenspaltenbreite vom Benutzer festgelegt
    'verbietet das Ändern der Tabellenaufteilung durch den Benutzer (eben auch keine Zeilenvergrößerung)
    Private pr_stringTableItems As List(Of String)

    'für Zoompreview
    Private pr_preZoomBackup As Boolean
    Private pr_zoomCount As Integer
    Private pr_minValueBackup As Single
    Private pr_maxValueBackup As Single

    'für Zoom
    Private pr_zoomLeftBorder As Single
    Private pr_zoomRightBorder As Single
    Private pr_oldZoomRect As Rectangle
    Private pr_lastMinPoint As Single
    Private pr_lastMaxPoint As Single

    '_____________________________________________________________________________
    Private pr_crossHairVisible As Boolean
    Private pr_LegendVisible As Boolean
    Private pr_invalidDirectory As Boolean
    Private pr_active As Boolean

    ''' <summary>
    ''' Chosen through the Mode and DBConnection setters. It selects which check NewDataAvailable
    ''' performs.
    ''' </summary>
    Private pr_dataSource As DataSource
    Private pr_lastDataRow As Integer  'letztes Row-Objekt in einer DataTable (zum effizienten Filtern s.u.)
    Private pr_recordIndex As Integer 'für SQL

    Private _forceRefresh As Boolean

    ''' <summary>
    ''' Cache key for getFont. The font is rebuilt when the current project language differs from
    ''' this value.
    ''' </summary>
    Private pr_lastLanguage As Integer

    ''' <summary>
    ''' Set as the first step of Dispose, before any resource is released.
    ''' </summary>
    Private _disposed As Boolean

#End Region 'properties

#Region "Konstruktor, Methoden"

    Private pr_crossHair As Point
    Private pr_crossHairTextOffset As Point
    ' Der Indexwert wird unverändert beibehalten, auch wenn der eine oder andere Kanal versteckt wird
    Private pr_crosshairIndex As Integer

    ''' <summary>
    ''' Rebuilds pr_currentFont only when the project language differs from pr_lastLanguage or no
    ''' font exists yet. Otherwise the cached font is kept. Any exception is shown in a message box,
    ''' and the previous font stays in place.
    ''' </summary>
    Private Sub getFont()
        Dim style As FontStyle
        Try
            If ModGlobal.Projekt.AktuelleSprache <> pr_lastLanguage OrElse pr_currentFont Is Nothing Then
                pr_lastLanguage = ModGlobal.Projekt.AktuelleSprache
                Dim fontName As String = String.Empty
                Dim fontSize As Integer = 0
                Dim fontParameter As Integer = 0
                ' Per-language font entries from FieldFontEx are used only when there are more
                ' than three of them. Otherwise the three-entry fallback arrays are used.
                If FieldFontEx IsNot Nothing AndAlso FieldFontEx.Length > 3 Then
                    ' A language beyond the table falls back to its last entry. For example,
                    ' language 7 with 5 entries uses entry 4.
                    If pr_lastLanguage >= FieldFontEx.Length Then pr_lastLanguage = FieldFontEx.Length - 1
                    Dim fontNr As Integer = FieldFontEx(pr_lastLanguage).FontNR
                    fontName = ModGlobal.glbFieldFontList(fontNr).ToString()
                    fontSize = FieldFontEx(pr_lastLanguage).Fontsize
                    fontParameter = FieldFontEx(pr_lastLanguage).FontParameter
                Else
                    ' The fallback arrays cover languages 0..2, so higher languages use entry 2.
                    If pr_lastLanguage > 2 Then pr_lastLanguage = 2
                    fontName = Schriftarten(pr_lastLanguage)
                    fontSize = Schriftgrößen(pr_lastLanguage)
                    fontParameter = Textparameter(pr_lastLanguage)
                End If
                ' The parameter is a bit mask: 1 bold, 2 italic, 4 strikeout, 8 underline. For
                ' example, 5 gives Bold Or Strikeout. style starts as Regular (0), so plain
                ' assignment on the first bit is enough.
                If (fontParameter And 1) <> 0 Then style = FontStyle.Bold
                If (fontParameter And 2) <> 0 Then style = style Or FontStyle.Italic
                If (fontParameter And 4) <> 0 Then style = style Or FontStyle.Strikeout
                If (fontParameter And 8) <> 0 Then style = style Or FontStyle.Underline
                ' The new font is built before the old one is disposed, so a failing constructor
                ' leaves the cached font usable. pr_lastLanguage has already been updated at that
                ' point, so a retry happens only when the language changes again or no font
                ' exists.
                Dim newFont As New Font(fontName, CSng(fontSize), style)
                If pr_currentFont IsNot Nothing Then pr_currentFont.Dispose()
                pr_currentFont = newFont
                fontName = Nothing
            End If
        Catch ex As Exception
            MsgBox("getFont():" & vbCrLf & ex.ToString(), MsgBoxStyle.Exclamation)
        End Try
    End Sub

    ''' <summary>
    ''' mode ist die Darstellung aus dem Bildfeld (0 = Tabelle, 1 = Balken, 2 = Linie).
    ''' </summary>
    Public Sub New(ByVal mode As Byte)
        ' init must run before resetConfig, because resetConfig writes into the per-curve arrays
        ' and the channel lists must exist before any data arrives.
        MyBase.New()
        init()
        ' Die Felder je Kurve (MAX), die resetConfig vorbelegt.
        ReDim pr_lineColors(MAX - 1), pr_lineStyles(MAX - 1), pr_factors(MAX - 1), pr_offsets(MAX - 1), pr_lineModes(MAX - 1), pr_displayValues(MAX - 1), pr_ScaleFieldsNr(MAX - 1)
        ' Fills colors, channel selections, factors, offsets and styles for all ten curves.
        ' pr_lineModes and pr_ScaleFieldsNr keep their array defaults (False and 0).
        resetConfig()
        ' Assigns the field directly, so the VDF switch in the Mode setter does not run during
        ' construction.
        pr_mode = CType(mode, DBReportMode)
        ' Dispose removes these same handlers again.
        AddHandler MouseDown, AddressOf DBReportPro_MouseDown
        AddHandler MouseMove, AddressOf DBReportPro_MouseMove
        AddHandler MouseUp, AddressOf DBReportPro_MouseUp
        AddHandler ParentChanged, AddressOf DBReportPro_ParentChanged
        AddHandler KeyDown, AddressOf DBReportPro_KeyDown
    End Sub

    ''' <summary>
    ''' Allocates every per-channel array with MAX_ABSOLUT slots and every per-curve array with MAX
    ''' slots.
    ''' </summary>
    Private Sub init()
        ReDim pr_values(MAX_ABSOLUT - 1)
        ReDim pr_stringValues(MAX_ABSOLUT - 1)
        ReDim pr_maxValues(MAX_ABSOLUT - 1)
        ReDim pr_minValues(MAX_ABSOLUT - 1)
        ReDim pr_headers(MAX_ABSOLUT - 1)
        ReDim pr_isNumericType(MAX_ABSOLUT - 1)
        ReDim pr_pvHashKeys(MAX_ABSOLUT - 1)
        ' Je Kurve (MAX)
        ReDim pr_lineColors(MAX - 1)
        ReDim pr_lineStyles(MAX - 1)
        ReDim pr_factors(MAX - 1)
        ReDim pr_offsets(MAX - 1)
        ReDim pr_lineModes(MAX - 1)
        ReDim pr_displayValues(MAX - 1)
        ReDim pr_ScaleFieldsNr(MAX - 1)
        ' The CSV separator is read once here, so later changes to the global setting do not
        ' affect an existing control.
        pr_CSVSeparator = [Global].Protokollierung.Trennzeichen
        ' Each slot gets an empty list, so code reading pr_values(i) or pr_stringValues(i) for any
        ' i in 0..4095 never meets Nothing.
        For i As Integer = 0 To 4095
            pr_values(i) = New ThreadSafeList(Of Single)()
            pr_stringValues(i) = New ThreadSafeList(Of String)()
        Next
    End Sub

    ''' <summary>
    ''' Sets the default curve configuration. Every curve shows no channel (-1) with factor 1 and
    ''' offset 0, which applies no scaling, and is drawn as a line in its own color. The colors, in
    ''' order, are black, red, green, blue, yellow, magenta, cyan, dark gray, dark red and a darker
    ''' green.
    ''' </summary>
    Private Sub resetConfig()
        Dim colors() As Color = Nothing
        Try
            Dim i As Integer
            colors = New Color() { _
                Color.FromArgb(0, 0, 0), _
                Color.FromArgb(255, 0, 0), _
                Color.FromArgb(0, 255, 0), _
                Color.FromArgb(0, 0, 255), _
                Color.FromArgb(255, 255, 0), _
                Color.FromArgb(255, 0, 255), _
                Color.FromArgb(0, 255, 255), _
                Color.FromArgb(64, 64, 64), _
                Color.FromArgb(128, 0, 0), _
                Color.FromArgb(0, 192, 0)}
            ' The literal bound must match both the ten-entry colors array and the MAX-sized
            ' arrays. If either is shorter, an IndexOutOfRangeException is thrown and the empty
            ' Catch ends the reset silently.
            For i = 0 To 9
                pr_lineColors(i) = colors(i)
                pr_displayValues(i) = -1
                pr_factors(i) = 1.0F
                pr_offsets(i) = 0.0F
                pr_lineStyles(i) = DBReportLineStyle.Line
            Next
            ' -1 means no marker is selected.
            pr_xMarking = -1
        Catch ex As Exception
        Finally
            colors = Nothing
        End Try
    End Sub

#End Region

#Region "Events"

    ''' <summary>
    ''' Turns a column-header click into a synthetic left-button mouse-up at (0, 0) with zero
    ''' clicks, so the same handler that processes mouse-ups on the control also runs for the table.
    ''' </summary>
    Private Sub Table_ColumnClick(ByVal sender As Object, ByVal e As ColumnClickEventArgs)
        Dim args As New MouseEventArgs(MouseButtons.Left, 0, 0, 0, 0)
        DBReportPro_MouseUp(sender, args)
        args = Nothing
    End Sub

#End Region

#Region "used in Click Events"

    Private _mouseDownPoint As Point 'zum Zoomen
    Private _zoomMode As ZoomMode
    Private _keepZoom As Boolean

    'experimental

    Private pr_table As DBReportTable

#End Region

#Region "load progress values"
    Private _loadTimeSpan As TimeSpan
    Private _loadStart As DateTime
    Private _loadCount As Integer
#End Region

#Region "new"
    Private _init As Boolean

    Public Property DatenTypAnzeige() As Integer
        Get
            Return pr_DatenTyp
        End Get
        Set(ByVal Value As Integer)
            pr_DatenTyp = Value
        End Set
    End Property

#End Region

#Region "functions"

    Public Sub ForceUpdateSkala()
        pr_ForceMinMax = True
    End Sub

    Private m_SkalaFeldListe As ArrayList

    Private pr_readOffset As Integer
    Private pr_getPreviousValues As Boolean
    Private pr_getNextValues As Boolean
    Private _currentDate As DateTime
    Private _dateRangeSelected As Boolean
    Private _dateTimeField As String
    Private _filterStartDate As DateTime
    Private _filterEndDate As DateTime
    Private _filterDialog As frmDBReport_Filter

    Private p_Lastelement As String
    Private p_Firstelement As String
    Private p_orientation As Integer
    Private p_Lastelement_O As String
    Private p_Lastelement_COPY As String
    Private pr_beginLoading As DateTime

    ''' <summary>
    ''' Every release step is inside a Try with an empty Catch. An exception in one step skips all
    ''' the steps after it, but MyBase.Dispose still runs because it is outside the Try. Child forms
    ''' are closed before they are disposed, and drawing resources are disposed and set to Nothing
    ''' so that a second call skips them.
    ''' </summary>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            _disposed = True
            ModRegion.DeleteRegion(Me, RGN)
            If pr_menu IsNot Nothing Then
                pr_menu.Close()
                pr_menu.Dispose()
                pr_menu = Nothing
            End If
            If pr_settings IsNot Nothing Then
                pr_settings.Close()
                pr_settings.Dispose()
                pr_settings = Nothing
            End If
            If _filterDialog IsNot Nothing Then
                _filterDialog.Close()
                _filterDialog.Dispose()
                _filterDialog = Nothing
            End If
            If pr_tmpBMP IsNot Nothing Then
                pr_tmpBMP.Dispose()
                pr_tmpBMP = Nothing
            End If
            If pr_backgroundBMP IsNot Nothing Then
                pr_backgroundBMP.Dispose()
                pr_backgroundBMP = Nothing
            End If
            If pr_backBrush IsNot Nothing Then
                pr_backBrush.Dispose()
                pr_backBrush = Nothing
            End If
            If pr_axisBrush IsNot Nothing Then
                pr_axisBrush.Dispose()
                pr_axisBrush = Nothing
            End If
            If pr_axisPen IsNot Nothing Then
                pr_axisPen.Dispose()
                pr_axisPen = Nothing
            End If
            If pr_minGWBrush IsNot Nothing Then
                pr_minGWBrush.Dispose()
                pr_minGWBrush = Nothing
            End If
            If pr_maxGWBrush IsNot Nothing Then
                pr_maxGWBrush.Dispose()
                pr_maxGWBrush = Nothing
            End If
            ' Indexes the pen and brush arrays with a literal 0 To 9, matching the ten curves.
            For i As Integer = 0 To 9
                If pr_linePens(i) IsNot Nothing Then
                    pr_linePens(i).Dispose()
                    pr_linePens(i) = Nothing
                End If
                If pr_lineBrushes(i) IsNot Nothing Then
                    pr_lineBrushes(i).Dispose()
                    pr_lineBrushes(i) = Nothing
                End If
            Next
            If pr_currentFont IsNot Nothing Then
                pr_currentFont.Dispose()
                pr_currentFont = Nothing
            End If
            If pr_arrayUpdateTimes IsNot Nothing Then
                pr_arrayUpdateTimes.Clear()
                pr_arrayUpdateTimes = Nothing
            End If
            ' Detaches the handlers attached in the constructor, plus KeyUp.
            RemoveHandler MouseDown, AddressOf DBReportPro_MouseDown
            RemoveHandler MouseMove, AddressOf DBReportPro_MouseMove
            RemoveHandler MouseUp, AddressOf DBReportPro_MouseUp
            RemoveHandler ParentChanged, AddressOf DBReportPro_ParentChanged
            RemoveHandler KeyDown, AddressOf DBReportPro_KeyDown
            RemoveHandler KeyUp, AddressOf DBReportPro_KeyUp
            ' Ends an active zoom before the table is removed.
            If _zoomMode <> CALROZO.ZoomMode.NoZoom Then ExitZoom(True)
            If pr_table IsNot Nothing Then DeleteTable()
        Catch ex As Exception
        End Try
        MyBase.Dispose(disposing)
    End Sub

    ''' <summary>
    ''' Polls whether fresh data exists for the current data source. Some branches also consume the
    ''' signal, so a second call right afterwards returns False until something changes again. A
    ''' pending ForceRefresh wins over every source check.
    ''' </summary>
    Public Function NewDataAvailable() As Boolean
        Dim newData As Boolean = False
        Dim info As IO.FileInfo
        Dim valueIndex As Integer
        Dim lastUpdate As DateTime
        Dim hashKey As String
        Dim content As ModGlobal.ht_ARRAY_Content_Structure
        Dim arrayTimestamp As DateTime
        Dim index As Integer

        If _forceRefresh Then
            newData = True
            _forceRefresh = False
        Else
            Select Case pr_dataSource
                ' Only growth counts. For example, 1000 bytes followed by 1200 returns True and
                ' stores 1200; a following call at 1200 returns False. If the file shrinks to 800,
                ' the stored 1200 stays, and True comes back only after the file exceeds 1200
                ' bytes.
                Case CALROZO.DataSource.CSV
                    If pr_filename IsNot Nothing AndAlso IO.File.Exists(pr_filename) Then
                        info = New IO.FileInfo(pr_filename)
                        If info IsNot Nothing Then
                            If info.Length > pr_lastFileSize Then
                                pr_lastFileSize = info.Length
                                newData = True
                            End If
                        End If
                        info = Nothing
                    End If
                Case CALROZO.DataSource.SQL
                    ' The flag for this segment is cleared as soon as it is read. If several
                    ' controls share one segment, only the first to poll sees it.
                    If [Global].Protokollierung.SQLFlag(pr_Segment - 1) Then
                        newData = True
                        [Global].Protokollierung.SQLFlag(pr_Segment - 1) = False
                    End If
                Case CALROZO.DataSource.VDF
                    hashKey = Nothing
                    Try
                        ' An empty or missing global table means no new data.
                        If ModGlobal.ht_ARRAY IsNot Nothing AndAlso ModGlobal.ht_ARRAY.Count > 0 Then
                            If pr_arrayUpdateTimes Is Nothing Then pr_arrayUpdateTimes = New Hashtable()
                            ' Walks the displayed curves in order and compares each channel's
                            ' ht_ARRAY timestamp with the one recorded at the last check. A key
                            ' seen for the first time also counts as new.
                            For index = 0 To pr_displayValues.Length - 1
                                valueIndex = pr_displayValues(index)
                                If valueIndex >= 0 AndAlso valueIndex <= 4095 Then
                                    hashKey = pr_pvHashKeys(valueIndex)
                                    If hashKey IsNot Nothing AndAlso hashKey <> String.Empty Then
                                        If ModGlobal.ht_ARRAY.ContainsKey(hashKey) Then
                                            content = CType(ModGlobal.ht_ARRAY(hashKey), ModGlobal.ht_ARRAY_Content_Structure)
                                            arrayTimestamp = content.Timestamp
                                            If Not pr_arrayUpdateTimes.ContainsKey(hashKey) Then
                                                pr_arrayUpdateTimes.Add(hashKey, arrayTimestamp)
                                                newData = True
                                            Else
                                                lastUpdate = CDate(pr_arrayUpdateTimes(hashKey))
                                                If DateTime.Compare(lastUpdate, arrayTimestamp) <> 0 Then
                                                    pr_arrayUpdateTimes(hashKey) = arrayTimestamp
                                                    newData = True
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                                ' Stops at the first change. For example, if curves 0 and 3 both
                                ' changed, only curve 0's timestamp is recorded now, and curve 3
                                ' makes the next call return True as well.
                                If newData Then
                                    Exit For
                                End If
                            Next
                        End If
                    Catch ex As Threading.ThreadAbortException
                    Catch ex As Exception
                        ' After a logged exception, the method returns whatever newData held at
                        ' that point, which is False unless a change was already found.
                        ModLOGGING.DB_Logging(GetErrorSourceString() & " NewDataAvailable()", ex.Message)
                    Finally
                        hashKey = Nothing
                        content = Nothing
                    End Try
            End Select
        End If
        Return newData
    End Function

#End Region

End Class
