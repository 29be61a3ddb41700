Option Explicit On
Option Strict On
Imports System.IO
Imports System.Text
Imports System.Drawing.Printing
Imports System.Runtime.InteropServices

''' <summary>
''' Chart and table control for logged process values. Results are passed to the UI thread through
''' pr_GUIContext posts.
''' </summary>
Public Class DBReportPro
    Inherits CSteuerelement

    Private BORDERCOLORDARK As Color
    Private BORDERCOLORLIGHT As Color
    Private BORDERCOLORDARKDARK As Color
    Private BORDERCOLORLIGHTLIGHT As Color

    Private pr_RowCount As Integer
    ''' <summary>
    ''' Adresse, wo der MinimalWert herkommt.
    ''' </summary>
    ''' <remarks></remarks>
    Private pr_MinGWAdresse As PVADR
    ''' <summary>
    ''' Adresse, wo der MaximalWert herkommt.
    ''' </summary>
    ''' <remarks></remarks>
    Private pr_MaxGWAdresse As PVADR

    Private pr_gwModus As GWModus
    ''' <summary>
    ''' Gibt an, ob sich mindestens einer der GrenzWerte geändert hat
    ''' </summary>
    ''' <remarks></remarks>
    Private pr_GWChanged As Boolean
    Private pr_minMaxChanged As Boolean
    ''' <summary>
    ''' Gibt an, ob die Hintergrundfarbe verändert wurde
    ''' </summary> 
    ''' <remarks></remarks>
    Private pr_backColorChanged As Boolean

    Private pr_Segment As Byte
    Private pr_view As DBReportView

    Private pr_reportMode As DBReportMode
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
    ''' <summary>
    ''' Divisor for column widths in the crosshair and background code, so it must be positive.
    ''' </summary>
    Private pr_maxValuesVisible As Integer
    ''' <summary>
    ''' Step of the x-axis tick loops; it must be positive.
    ''' </summary>
    Private pr_xAxisLabelingStepping As Integer
    Private pr_backcolor As Color
    Private pr_axisColor As Color
    Private pr_minGWColor As Color
    Private pr_maxGWColor As Color
    Private pr_lwb As LineWriterBehaviour
    Private pr_canvas As Rectangle
    Private pr_menuPosition As MenuPosition
    Private pr_lineColors() As Color
    Private pr_lineStyles() As DBReportLineStyle
    Private pr_factors() As Single
    Private pr_offsets() As Single
    Private pr_lineModes() As Boolean '=true: Binär, =false: Analog.
    Private pr_offsetFirst As Boolean
    Private pr_displayValues() As Integer
    Private pr_xMarking As Integer
    Private pr_ScaleFieldsNr() As Integer
    Private pr_xAxisScaleFieldNr As Integer

    Private pr_settingsPanelJustClosed As Boolean 'verhindert, dass nach Schließen des Settingspanels das Diagramm gezoomt wird

    Private pr_menu As DBReportProMenu
    Private pr_settings As frmDBReportSettings
    ''' <summary>
    ''' Dateiname des Strings min Pfad
    ''' </summary>
    ''' <remarks></remarks>
    Private pr_filename As String
    ''' <summary>
    ''' Refresh compares the current file length with this value to decide whether the same file has
    ''' grown.
    ''' </summary>
    Private pr_lastFileSize As Long
    ''' <summary>
    ''' Hält die zuletzt bekannte Änderungszeit der Protokoll-Datei, um ein Neuladen forcieren zu können, wenn das Protokoll geändert wurde.
    ''' </summary>
    ''' <remarks></remarks>
    Private pr_lastWriteTime As Date

    ''' <summary>
    ''' Bitmap, auf dem Hintergrund, Gitter, Skalen vorgezeichnet werden.
    ''' </summary>
    ''' <remarks></remarks>
    Private pr_backgroundBMP As Bitmap
    ''' <summary>
    ''' Bitmap, auf dem die eigentlichen Kurven gezeichnet werden.
    ''' </summary>
    ''' <remarks></remarks>
    Private pr_tmpBMP As Bitmap
    Private pr_backBrush As SolidBrush ' Brush Mit der der Hintergrund des beschriebenen Bereichs gefüllt wird
    Private pr_axisPen As Pen
    Private pr_axisBrush As SolidBrush 'Pinsel für das Beschriften der beiden Achsen
    Private pr_minGWBrush As SolidBrush
    Private pr_maxGWBrush As SolidBrush
    Private pr_linePens() As Pen
    Private pr_lineBrushes() As Brush
    Private pr_dateFormatString As String
    Private pr_minValue As Single
    Private pr_maxValue As Single

    ''' <summary>
    ''' Both limits must be non-zero and differ from each other for limit lines to be drawn.
    ''' </summary>
    Private pr_minGrenz As Single
    Private pr_maxGrenz As Single


    Private pr_Scala_Ueberalles As Boolean

    ''' <summary>
    ''' Berechtigungsstufe, um das Konfigurationsmenü sehen zu dürfen
    ''' </summary>
    ''' <remarks></remarks>
    Private pr_settingsAuthorization As Byte

    ''' <summary>
    ''' Berechtigungsstufe, um das Konfigurationsmenü zu benutzen
    ''' </summary>
    ''' <remarks></remarks>
    Private pr_viewAuthorization As Byte

    Private pr_menuLocation As Point

    Private _errorParsingValues As Boolean

    Private pr_currentFont As Font
    ''' <summary>
    ''' Name der Schriftart
    ''' </summary>
    ''' <remarks></remarks>
    Private pr_Schriftarten() As String
    ''' <summary>
    ''' Schriftgröße
    ''' </summary>
    ''' <remarks></remarks>
    Private pr_Schriftgrößen() As Integer
    ''' <summary>
    ''' Textparameter  
    ''' </summary>
    ''' <remarks>=1 Fett
    ''' =2 Kursiv
    ''' =3 Durchgestrichen
    ''' =4 Unterschrichen</remarks>
    Private pr_TextParameter() As Integer


    ''' <summary>
    ''' Enthält die Werte, die nach PVAdresse da sind
    ''' </summary>
    ''' <remarks></remarks>
    Private pr_values() As ThreadSafeList(Of Single)
    ''' <summary>
    ''' Enthält die Werte, die nach PVAdresse da sind
    ''' </summary>
    ''' <remarks></remarks>
    Private pr_stringValues() As ThreadSafeList(Of String)


    Private pr_maxValues() As Single
    Private pr_minValues() As Single


    Private pr_headers() As String

    ''' <summary>
    ''' Enthält Flags, die da sind, wenn ein Datenfeld nummerisch ist
    ''' </summary>
    ''' <remarks></remarks>
    Private pr_isNumericType() As Boolean

    Private pr_pvHashKeys() As String
    Private pr_lastHashKeys() As String
    Private pr_lastXMarking As String

    ''' <summary>
    ''' Die Zeit, als die dazugehörige PV abgearbeitet wurde
    ''' </summary>
    ''' <remarks></remarks>
    Private pr_arrayUpdateTimes As Hashtable

    ''' <summary>
    ''' Die letzte Byteposition, bis zu der gelesen wurde
    ''' </summary>
    ''' <remarks></remarks>
    Private pr_lastByteRead As Long

    ''' <summary>
    ''' Trenner zwischen 2 verschiedenen Spalten (Kommt aus der CSV-Datei mit den Einträgen COLXXXX)
    ''' </summary>
    ''' <remarks></remarks>
    Private pr_CSVSeparator As String

    ''' <summary>
    ''' Gibt an, ob geladene Werte schon bearbeitet wurden
    ''' </summary>
    ''' <remarks></remarks>
    Private pr_loading As Boolean

    Private pr_scaleFieldsUpdated As Boolean

    ''' <summary>
    ''' Zeigt an, ob die Werte geladen sind
    ''' </summary>
    ''' <remarks></remarks>
    Private pr_dataLoaded As Boolean

    Private pr_progress As Double
    Private pr_cancelLoading As Boolean

    ''' <summary>
    ''' Zeigt an, dass der Min-Max Wert bei Auto-Update nicht 'mitwachsen' soll, sondern einmal berechnet wurde.
    ''' </summary>
    ''' <remarks></remarks>
    Private pr_ForceMinMax As Boolean

    '---------------------------------------------------- Table stuff --------------------------------------------------
    ''' <summary>
    ''' Die Spaltenköpfe der Tabelle
    ''' </summary>
    ''' <remarks></remarks>
    Private pr_TableHeaders() As String

    ''' <summary>
    ''' Zur Übertragung an die GUI-Thread
    ''' </summary>
    ''' <remarks></remarks>
    Private pr_tableColumnWidths As Generic.List(Of Integer)

    ''' <summary>
    ''' Flag ob die Größe der Spalten-Köpfe fest sind oder übergross angezeigt werden.
    ''' </summary>
    ''' <remarks></remarks>
    Private pr_lockHeaderSizes As Boolean
    ''' <summary>
    ''' Zur Übertragung der Items in die GUI-Thread
    ''' </summary>
    ''' <remarks></remarks>
    Private pr_stringTableItems As Generic.List(Of String)

    Private pr_maxTableRows As Integer
    ''' <summary>
    ''' Anzahl der Items, die in listView angezeigt werden sollen
    ''' </summary>
    ''' <remarks></remarks>
    Private pr_tableVirtualListSize As Integer
    Private pr_emptyCursor As Cursor


    '---------------------------------------------------- Zoom stuff ---------------------------------------------------
    ''' <summary>
    ''' Flag, wenn vor dem Zoom gebackupped wurde
    ''' </summary>
    ''' <remarks></remarks>
    Private pr_preZoomBackup As Boolean
    Private pr_zoomCount As Integer
    Private pr_minValueBackup As Single
    Private pr_maxValueBackup As Single
    Private pr_zoomLeftBorder As Single
    Private pr_zoomRightBorder As Single

    Private pr_oldZoomRect As Rectangle
    Private pr_lastMinPoint As Single 'in x-blickrichtung links
    Private pr_lastMaxPoint As Single 'in x-blickrichtung rechts

    Private pr_crossHairVisible As Boolean

    Private pr_LegendVisible As Boolean

    ''' <summary>
    ''' =True, falls das Diagramm keinen Datenlieferanten hat
    ''' </summary>
    ''' <remarks>Kommt vor, wenn das Steuerelement nicht geladen wurde, wenn der Heartbeat das Load anstößt.</remarks>
    Private pr_invalidDirectory As Boolean

    ''' <summary>
    ''' Flag zeigt an, ob das Steuerelement aktiviert ist. Ist es inaktiv, pausiert ggf. die Messwertübertragung.
    ''' </summary>
    ''' <remarks></remarks>
    Private pr_active As Boolean

    Private pr_dataSource As DataSource
    ''' <summary>
    ''' Ist die erste Zeile, die in items abgefüllt wurde. Ist "LastDataRow"-1 die Letze Zeile.
    ''' </summary>
    ''' <remarks></remarks>
    Private pr_lastDataRow As Integer

    Private pr_recordIndex As Integer
    Private _forceRefresh As Boolean

    Private pr_lastLanguage As Integer

    ''' <summary>
    ''' Gibt an, ob das control schon disposed (oder im Prozess) ist.
    ''' </summary>
    ''' <remarks></remarks>
    Private _disposed As Boolean

#Region " Methoden zum Messen der Ladezeit "
    Private _loadTimeSpan As TimeSpan
    Private _loadStart As Date
    Private _loadCount As Integer
#End Region

    Private _init As Boolean

    Private m_SkalaFeldListe As ArrayList

    ''' <summary>
    ''' Zeigt an, dass vor oder zurück ein Byte verschoben wurde, um Fehler höherer Ordnung beheben zu können.
    ''' </summary>
    ''' <remarks></remarks>
    Private pr_readOffset As Integer

    Private pr_getPreviousValues As Boolean
    Private pr_getNextValues As Boolean
    Private pr_crossHair As Point
    Private pr_crossHairTextOffset As Point
    Private pr_crosshairIndex As Integer
    Private pr_table As DBReportTable

    Private pr_tableContextMenu As ContextMenu

    Private pr_tooltip As ToolTip

    'Messung der zeit
    Dim pr_beginLoading As Date

#Region " Zoom-Konstanten und Zoom-Enumeration "
    Private _mouseDownPoint As Point
    Private _zoomMode As ZoomMode
    Private _keepZoom As Boolean
#End Region

#Region " Filter: Datum & Datumsfilter "
    Private _currentDate As Date
    Private _dateRangeSelected As Boolean
    Private _dateTimeField As String
    Private _filterStartDate As Date
    Private _filterEndDate As Date
    Private _filterDialog As frmDBReport_Filter
#End Region

    Private _headerImage As Image

    Private pr_selectedTableItems As Generic.List(Of Integer)

#Region " Printing-Member "
    Private pr_printBMP As Bitmap
    Private pr_printing As Boolean
    Private pr_lastItemNr As Integer
    Private pr_currentPageNr As Integer
    Private pr_printItemCount As Integer
    Private pr_totalPageCount As Integer
    Private pr_itemCount As Integer
    Private pr_printMin() As Double
    Private pr_printMax() As Double
    Private pr_printMean() As Double
    Private pr_printSum() As Double
#End Region
#Region "Normieren bestimmen"
    Dim p_Lastelement As String
    Dim p_Firstelement As String
    Dim p_orientation As Integer
    Dim p_Lastelement_O As String
    Dim p_Lastelement_COPY As String
#End Region

#Region " GDI-Funktionen "
    ''' <summary>
    ''' HandleRef arguments keep the owning object reachable until the native call returns.
    ''' </summary>
    <DllImport("gdi32.dll", EntryPoint:="LineTo", ExactSpelling:=True, CharSet:=CharSet.Auto, SetLastError:=True)>
    Private Shared Function LineTo(ByVal hdc As HandleRef, ByVal x As Integer, ByVal y As Integer) As Boolean
    End Function

    <DllImport("gdi32.dll", EntryPoint:="MoveToEx", ExactSpelling:=True, CharSet:=CharSet.Auto, SetLastError:=True)>
    Private Shared Function MoveToEx(ByVal hdc As HandleRef, ByVal x As Integer, ByVal y As Integer, ByRef pt As Point) As Boolean
    End Function

    <DllImport("gdi32.dll", EntryPoint:="SelectObject", ExactSpelling:=True, CharSet:=CharSet.Auto, SetLastError:=True)>
    Private Shared Function SelectObject(ByVal hDC As HandleRef, ByVal hObject As HandleRef) As IntPtr
    End Function

    <DllImport("gdi32.dll", EntryPoint:="SetROP2", ExactSpelling:=True, CharSet:=CharSet.Auto, SetLastError:=True)>
    Private Shared Function SetROP2(ByVal hDC As HandleRef, ByVal nDrawMode As Integer) As Integer
    End Function

    <DllImport("user32.dll", EntryPoint:="GetDCEx", ExactSpelling:=True, CharSet:=CharSet.Auto)>
    Private Shared Function IntGetDCEx(ByVal hWnd As HandleRef, ByVal hrgnClip As HandleRef, ByVal flags As Integer) As IntPtr
    End Function

    <DllImport("user32.dll", EntryPoint:="ReleaseDC", ExactSpelling:=True, CharSet:=CharSet.Auto)>
    Private Shared Function IntReleaseDC(ByVal hWnd As HandleRef, ByVal hDC As HandleRef) As Integer
    End Function

    <DllImport("gdi32.dll", EntryPoint:="DeleteObject", ExactSpelling:=True, CharSet:=CharSet.Auto, SetLastError:=True)>
    Private Shared Function IntDeleteObject(ByVal hObject As HandleRef) As Boolean
    End Function
#End Region


#Region " Property: GWModus "
    Public Property GWModus() As GWModus
        Get
            Return pr_gwModus
        End Get
        Set(ByVal value As GWModus)

        End Set
    End Property
#End Region

#Region " Property: MinGWAdresse "
    Public Property MinGWAdresse() As PVADR
        Get
            Return pr_MinGWAdresse
        End Get
        Set(ByVal value As PVADR)

        End Set
    End Property
#End Region

#Region " Property: MaxGWAdresse "
    Public Property MaxGWAdresse() As PVADR
        Get
            Return pr_MaxGWAdresse
        End Get
        Set(ByVal value As PVADR)

        End Set
    End Property
#End Region

#Region " Property: MaxLines "
    Public ReadOnly Property MaxLines() As Integer
        Get

        End Get
    End Property
#End Region

#Region " Property: Headers "
    Public ReadOnly Property Headers() As String()
        Get

        End Get
    End Property
#End Region

#Region " Property: MenuPosition "
    Public Property MenuPosition() As MenuPosition
        Get
            Return pr_menuPosition
        End Get
        Set(ByVal value As MenuPosition)

        End Set
    End Property
#End Region

#Region " Property: Segment "
    Public Property Segment() As Byte
        Get
            Return pr_Segment
        End Get
        Set(ByVal value As Byte)

        End Set
    End Property
#End Region

#Region " Property: View "
    ''' <summary>
    ''' Gibt die Ansicht an.
    ''' </summary>
    ''' <remarks></remarks>
    Public Property View() As DBReportView
        Get
            Return pr_view
        End Get
        Set(ByVal value As DBReportView)

        End Set
    End Property
#End Region

#Region " Property: LineWriterBehaviour "
    Public Property LineWriterBehaviour() As LineWriterBehaviour
        Get
            Return pr_lwb
        End Get
        Set(ByVal value As LineWriterBehaviour)

        End Set
    End Property
#End Region

#Region " Property: Mode "
    Public Property Mode() As DBReportMode
        Get

        End Get
        Set(ByVal value As DBReportMode)

        End Set
    End Property
#End Region

#Region " Property: DBName "
    Public Property DBName() As String
        Get

        End Get
        Set(ByVal value As String)

        End Set
    End Property
#End Region

#Region " Property: Orientation "
    Public Property Orientation() As DiagramOrientation
        Get
            Return pr_Orientation
        End Get
        Set(ByVal value As DiagramOrientation)

        End Set
    End Property
#End Region

#Region " Property: MaxValuesVisible "
    Public Property MaxValuesVisible() As Integer
        Get

        End Get
        Set(ByVal value As Integer)

        End Set
    End Property
#End Region

#Region " Property: MaxTableRows "
    Public Property MaxTableRows() As Integer
        Get

        End Get
        Set(ByVal value As Integer)

        End Set
    End Property
#End Region

#Region " Property: Mode3D "
    Public Property Mode3D() As Boolean
        Get


        End Get
        Set(ByVal value As Boolean)


        End Set
    End Property
#End Region

#Region " Property: AutoUpdate "
    Public Property AutoUpdate() As Boolean
        Get
        End Get
        Set(ByVal value As Boolean)
        End Set
    End Property
#End Region

#Region " Property: ProtokollBildNummer "
    Public Property ProtokollBildNummer() As Integer
        Get

        End Get
        Set(ByVal value As Integer)

        End Set
    End Property
#End Region

#Region " Property: AntiAliasing "

    Public Property AntiAliasing() As Boolean
        Get
        End Get
        Set(ByVal value As Boolean)
        End Set
    End Property
#End Region

#Region " Property: ShowGrid "
    Public Property ShowGrid() As Boolean
        Get
        End Get
        Set(ByVal value As Boolean)
        End Set
    End Property
#End Region

#Region " Property: Direction "
    Public Property Direction() As Integer
        Get
            Return pr_Direction
        End Get
        Set(ByVal value As Integer)

        End Set
    End Property
#End Region

#Region " Property: GridSize "
    Public Property GridSize() As Size
        Get
            Return pr_gridSize
        End Get
        Set(ByVal value As Size)

        End Set
    End Property
#End Region

#Region " Property: BackGroundColor "
    Public Property BackGroundColor() As Color
        Get
            Return pr_backcolor
        End Get
        Set(ByVal value As Color)
            ' ARGB values are compared, so a named colour and an equal ARGB colour count as the
            ' same and trigger no rebuild. The flag makes init read the background colour from the
            ' profile again.
            If pr_backcolor.ToArgb <> value.ToArgb Then
                pr_backgroundBMP = Nothing
                pr_backColorChanged = True
            End If
        End Set
    End Property
#End Region

#Region " Property: AxisColor "
    Public Property AxisColor() As Color
        Get
            Return pr_axisColor
        End Get
        Set(ByVal value As Color)
            If pr_axisColor <> value Then
                pr_axisColor = value
                ' Dropping the bitmap forces the axes and grid to be redrawn in the new colour.
                pr_backgroundBMP = Nothing
            End If
        End Set
    End Property
#End Region

#Region " Property: MinGWColor "

    Public Property MinGWColor() As Color
        Get
            Return pr_minGWColor
        End Get
        Set(ByVal value As Color)
            pr_minGWColor = value
            If pr_minGWBrush IsNot Nothing Then
                ' The existing brush is recoloured in place, so no new brush is needed.
                pr_minGWBrush.Color = pr_minGWColor
            End If
        End Set
    End Property
#End Region

#Region " Property: MaxGWColor "
    Public Property MaxGWColor() As Color
        Get
            Return pr_maxGWColor
        End Get
        Set(ByVal value As Color)
            If pr_maxGWColor <> value Then
                pr_maxGWColor = value
                If pr_maxGWBrush IsNot Nothing Then
                    pr_maxGWBrush.Color = pr_maxGWColor
                End If
                ' Changes only when the colour actually differs, and then flags the limits as
                ' changed.
                pr_GWChanged = True
            End If
        End Set
    End Property
#End Region

#Region " LineColors "
    Default Public Property LineColors(ByVal index As Integer) As Color
        Get
            Return pr_lineColors(index)
        End Get
        Set(ByVal value As Color)

        End Set
    End Property
#End Region

#Region " Factors "
    Public Property Factors(ByVal index As Integer) As Single
        Get
            Return pr_factors(index)
        End Get
        Set(ByVal value As Single)

        End Set
    End Property
#End Region

#Region " Offsets "
    Public Property Offsets(ByVal index As Integer) As Single
        Get
            Return pr_offsets(index)
        End Get
        Set(ByVal value As Single)

        End Set
    End Property
#End Region

#Region " LineStyles "
    Public Property LineStyles(ByVal index As Integer) As DBReportLineStyle
        Get
            Return pr_lineStyles(index)
        End Get
        Set(ByVal value As DBReportLineStyle)
            ' resetConfig creates one-element arrays, so any index other than 0 throws
            ' IndexOutOfRangeException until a configuration is loaded.
            pr_lineStyles(index) = value
        End Set
    End Property
#End Region

#Region " LineModes "
    ''' <summary>
    ''' Modus, in dem die Kurve gezeichnet werden soll. Index entspricht einer Nummer von 0 bis 9 und ist in der Ini als "Col-Nummer" angegeben.
    ''' </summary>
    ''' <param name="index"></param>
    ''' <value>=True, wenn eine Linie binär dargestellt werden soll. Sonst wird die Kurve Analog (Standard) dargestellt.</value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property LineModes(ByVal index As Object) As Boolean
        Get
            ' The index goes through CInt. A numeric string converts, a fractional value uses
            ' banker's rounding, and anything else throws InvalidCastException.
            Return pr_lineModes(CInt(index))
        End Get
        Set(ByVal value As Boolean)
            pr_lineModes(CInt(index)) = value
        End Set
    End Property
#End Region

#Region " DisplayValues "
    Public Property DisplayValues(ByVal index As Integer) As Integer
        Get
            Return pr_displayValues(index)
        End Get
        Set(ByVal value As Integer)

        End Set
    End Property
#End Region

#Region " OffsetFirst "
    Public Property OffsetFirst() As Boolean
        Get

        End Get
        Set(ByVal value As Boolean)

        End Set
    End Property
#End Region

#Region " Property: XMarking "
    Public Property XMarking As Integer
        Get
            Return pr_xMarking
        End Get
        Set(ByVal value As Integer)
            pr_xMarking = value
        End Set
    End Property
#End Region

#Region " GetScaleField "
    Public Property ScaleFieldNr(ByVal i As Integer) As Integer
        Get
            Return pr_ScaleFieldsNr(i)
        End Get
        Set(ByVal value As Integer)
            ' The flag is set before the write, so it stays set even if the index is out of range.
            pr_scaleFieldsUpdated = True
            pr_ScaleFieldsNr(i) = value
        End Set
    End Property
#End Region

#Region " XAxisScaleField "
    Public Property XAxisScaleFieldNr() As Integer
        Get
            Return pr_xAxisScaleFieldNr
        End Get
        Set(ByVal value As Integer)
            pr_scaleFieldsUpdated = True
            pr_xAxisScaleFieldNr = value
        End Set
    End Property
#End Region

#Region " Property: DateFormatString "
    Public Property DateFormatString() As String
        Get
            Return pr_dateFormatString
        End Get
        Set(ByVal value As String)
            pr_dateFormatString = value
        End Set
    End Property
#End Region

#Region " Property: SettingsAuthorization "
    Public Property SettingsAuthorization() As Byte
        Get
            Return pr_settingsAuthorization
        End Get
        Set(ByVal value As Byte)
            pr_settingsAuthorization = value
        End Set
    End Property
#End Region

#Region " Property: ViewAuthorization "
    Public Property ViewAuthorization() As Byte
        Get
            Return pr_viewAuthorization
        End Get
        Set(ByVal value As Byte)
            pr_viewAuthorization = value
        End Set
    End Property
#End Region

#Region " Property: MenuLocation "
    ''' <summary>
    ''' Position, an der das Kontextmenü aufgerufen wurden
    ''' </summary>
    ''' <remarks></remarks>
    Public Property MenuLocation() As Point
        Get
            Return pr_menuLocation
        End Get
        Set(ByVal value As Point)
            pr_menuLocation = value
        End Set
    End Property
#End Region

#Region " Property: IsLoading "
    Public ReadOnly Property IsLoading() As Boolean
        Get

        End Get
    End Property
#End Region

#Region " Property: Schriftarten "
    Public Property Schriftarten() As String()
        Get
            Return pr_Schriftarten
        End Get
        Set(ByVal value As String())
            pr_Schriftarten = value
        End Set
    End Property
#End Region

#Region " Property: Schriftgroessen "
    Public Property Schriftgrößen() As Integer()
        Get
            Return pr_Schriftgrößen
        End Get
        Set(ByVal value As Integer())
            pr_Schriftgrößen = value
        End Set
    End Property
#End Region

#Region " Property: Textparameter "
    Public Property Textparameter() As Integer()
        Get
            Return pr_TextParameter
        End Get
        Set(ByVal value As Integer())
            pr_TextParameter = value
        End Set
    End Property
#End Region

#Region " Property: DBConnection "
    ''' <summary>
    ''' Natürlich MUSS der Verbindungsstring geparst werden, bevor von einem Diagramm zu Datenbank zu sprechen ist.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property DBConnection() As DBConnection
        Get
            Return pr_DBConnection
        End Get
        Set(ByVal value As DBConnection)
            pr_DBConnection = value
        End Set
    End Property
#End Region

#Region " Property: ForceRefresh "
    ''' <summary>
    ''' Legt fest, ob ein Steuerelement immer ein Refresh durchführt oder ob es einen Zeitstempel zur Optimierung dafür benutzt.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property ForceRefresh() As Boolean
        Get
            Return _forceRefresh
        End Get
        Set(ByVal value As Boolean)
            _forceRefresh = value
        End Set
    End Property
#End Region

#Region " Property: ZoomMode "
    Public ReadOnly Property ZoomMode() As ZoomMode
        Get
            Return _zoomMode
        End Get
    End Property
#End Region

#Region " Property: LegendVisible "
    Public Property LegendVisible() As Boolean
        Get

        End Get
        Set(ByVal value As Boolean)

        End Set
    End Property
#End Region

#Region " Property: CrosshairVisible "
    Public ReadOnly Property CrossHairVisible() As Boolean
        Get

        End Get
    End Property
#End Region

#Region " Property: GridVisible "
    Public ReadOnly Property GridVisible() As Boolean
        Get

        End Get
    End Property
#End Region

#Region " DataSource "

    Public ReadOnly Property DataSource() As DataSource
        Get

        End Get
    End Property
#End Region

#Region " Datentyp "

    Public Property DatenTypAnzeige() As Integer
        Get
            Return pr_DatenTyp
        End Get
        Set(ByVal value As Integer)
            pr_DatenTyp = value

        End Set
    End Property


    ''' <summary>
    ''' Aktualisert die Skala manuell
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub ForceUpdateSkala()
        FuncUpdateSkala()
    End Sub

#End Region


#Region " Construtor / Destructor "

    'strMode ist gewünschter Bildausschnitt für Viewmodus z.B. TAGU (Tag ganzer Wert, Stundenplot für einen Tag)
    'strMode ist im Konfigurationsmodus 32-Viewmodus-Werte in einenString verpackt, weil umgekehrt Eigenschaft strMode zu übertragen.
    Public Sub New(ByVal mode As Byte)
        ' getFont reads pr_Mode, so it must stay after the base constructor call.
        MyBase.New(mode)

        getFont()

    End Sub

    ''' <summary>
    ''' Liest die im Profil gespeicherten Schriftparameter und stellt Font zusammen.
    ''' </summary>
    ''' <remarks>Missing Parameter: Name Schriftart und Größe</remarks>
    Private Sub getFont()
        Dim Schriftbreite As Integer = 0
        Dim Schriftbreite1 As Integer = 0
        Dim FontStyleElement As FontStyle
        Dim FontItalic As FontStyle
        Dim FontStrikeout As FontStyle
        Dim FontUnderline As FontStyle
        Dim AddFontStyle As FontStyle
        Dim MaskFontStyle As FontStyle
        Dim i As Integer
        '---------------------------------------Schriftartparameter (eindeutig gekennzeichnet wie Freigabewerte bei Links)

        ReDim pr_Schriftarten(9)
        ' ReDim zeroes the arrays, so the += below cannot pile up across repeated calls.
        ReDim pr_Schriftgrößen(9)
        ReDim pr_TextParameter(9)

        For i = 0 To 9
            ' Entry i starts at PR_MODE_POS_Schriftarten + 1 + i *
            ' (PR_MODE_POS_Schriftarten_Sprache - PR_MODE_POS_Schriftarten); all ten entries use
            ' this stride.
            Schriftbreite = CInt(ProfilString.Val(pr_Mode, PR_MODE_POS_Schriftarten + 1 + i * (PR_MODE_POS_Schriftarten_Sprache - PR_MODE_POS_Schriftarten), 1))
            Schriftbreite1 = CInt(ProfilString.Val(pr_Mode, PR_MODE_POS_Schriftarten + 1 + PR_MODE_POS_Schriftarten_Breite + i * (PR_MODE_POS_Schriftarten_Sprache - PR_MODE_POS_Schriftarten), PR_MODE_POS_Schriftarten_Breite + 2))

            pr_Schriftgrößen(i) = 8 'minimale Schriftgrösse
            '--Initialisierung Schriftparameter für Text im Anzeigefeld
            pr_Schriftarten(i) = ""
            ' Size is 8 plus the width value. With a non-zero flag and a value above 7, the value
            ' is scaled by 1.5 with banker's rounding. Examples: 10 gives 8+15 = 23, 9 gives 8+14
            ' = 22, 5 gives 13.
            If Schriftbreite <> 0 Then
                If Schriftbreite1 > 7 Then
                    pr_Schriftgrößen(i) += CInt(Schriftbreite1 * 1.5)
                Else
                    pr_Schriftgrößen(i) += Schriftbreite1
                End If
            Else
                pr_Schriftgrößen(i) += Schriftbreite1
            End If

            FontStyleElement = FontStyle.Regular : FontItalic = FontStyle.Regular : FontUnderline = FontStyle.Regular : FontStrikeout = FontStyle.Regular
            AddFontStyle = FontStyle.Regular : MaskFontStyle = FontStyle.Regular


            '0:Courier New | 1: Times New Roman | 2: TT Summerset
            Select Case CInt(ProfilString.Val(pr_Mode, PR_MODE_POS_Schriftarten + 1 + PR_MODE_POS_Schriftarten_Schriftart + i * (PR_MODE_POS_Schriftarten_Sprache - PR_MODE_POS_Schriftarten), PR_MODE_POS_Schriftarten_Schriftart))
                Case 0
                    pr_Schriftarten(i) = "Courier New"
                Case 1
                    pr_Schriftarten(i) = "Times New Roman"
                Case 2
                    pr_Schriftarten(i) = "TT Summerset"
            End Select

            ' The parameter is a single character. A non-digit makes CInt throw
            ' InvalidCastException.
            AddFontStyle = CType(CInt(Mid$(pr_Mode, PR_MODE_POS_Schriftarten + 1 + PR_MODE_POS_Schriftarten_Parameter + i * (PR_MODE_POS_Schriftarten_Sprache - PR_MODE_POS_Schriftarten), 1)), FontStyle)
            MaskFontStyle = FontStyle.Bold Or FontStyle.Italic Or FontStyle.Underline Or FontStyle.Strikeout

            FontStyleElement = CType((CInt(AddFontStyle)) And (CInt(MaskFontStyle)), FontStyle)

            FontItalic = CType(FontStyleElement And FontStyle.Italic, FontStyle)
            If CInt(FontItalic) <> 0 Then
                pr_TextParameter(i) += CInt(FontStyle.Italic)
            End If

            FontUnderline = CType(FontStyleElement And FontStyle.Underline, FontStyle)
            If CInt(FontUnderline) <> 0 Then
                pr_TextParameter(i) += CInt(FontStyle.Underline)
            End If

            FontStrikeout = CType(FontStyleElement And FontStyle.Strikeout, FontStyle)
            If CInt(FontStrikeout) <> 0 Then
                pr_TextParameter(i) += CInt(FontStyle.Strikeout)
            End If

            ' An element with the bold bit set adds FontStyle.Bold (1) to the parameter. Example:
            ' digit 3 adds 1, while digit 2 adds nothing for bold.
            FontStyleElement = CType(FontStyleElement And FontStyle.Bold, FontStyle)
            If FontStyleElement <> FontStyle.Regular Then
                pr_TextParameter(i) += CInt(FontStyle.Bold)
            End If

            ' Bitaddierer Formatcodierung Font
            '------(Schriftparameter eindeutig gekennzeichnet wie Freigabewerte bei Links) 
            'Fett und Kursiv	                                                    
            'Fett	                                                            
            'Kursiv 	                                                            
            'Normal (Fett und Kursiv aufgehoben)                                 
        Next i
    End Sub


    ''' <summary>
    ''' Bereitet Daten zur Anzeige auf
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub init()
        ' The background colour is taken from the tenth font entry, with a one-digit alpha and
        ' three-digit RGB fields. Color.FromArgb throws ArgumentException for any component above
        ' 255. The flag is cleared only after a successful read.
        If pr_backColorChanged Then
            pr_backcolor = Color.FromArgb(CInt(ProfilString.Val(pr_Mode, PR_MODE_POS_Schriftarten + 1 _
               + PR_MODE_POS_Schriftarten_HG_AlphaWert + 9 * (PR_MODE_POS_Schriftarten_Sprache - PR_MODE_POS_Schriftarten), 1)), _
               CInt(ProfilString.Val(pr_Mode, PR_MODE_POS_Schriftarten + 1 + PR_MODE_POS_Schriftarten_HG_Rot + 9 _
                * (PR_MODE_POS_Schriftarten_Sprache - PR_MODE_POS_Schriftarten), 3)), _
               CInt(ProfilString.Val(pr_Mode, PR_MODE_POS_Schriftarten + 1 + PR_MODE_POS_Schriftarten_HG_Gruen + 9 _
                * (PR_MODE_POS_Schriftarten_Sprache - PR_MODE_POS_Schriftarten), 3)), _
               CInt(ProfilString.Val(pr_Mode, PR_MODE_POS_Schriftarten + 1 + PR_MODE_POS_Schriftarten_HG_Blau + 9 _
                * (PR_MODE_POS_Schriftarten_Sprache - PR_MODE_POS_Schriftarten), 3)))
            pr_backColorChanged = False
        End If
    End Sub

    Private Sub resetConfig()
        ' One-element defaults keep index 0 valid for the indexers. The paint objects are cleared
        ' so they are rebuilt from the new colours.
        pr_lineColors = New Color() {Color.Azure}
        pr_lineStyles = New DBReportLineStyle() {DBReportLineStyle.Line}
        pr_factors = New Single() {1}
        pr_offsets = New Single() {0}
        pr_lineModes = New Boolean() {False}
        pr_displayValues = New Integer() {0}

        pr_backColorChanged = True

        pr_backBrush = Nothing
        pr_axisPen = Nothing
        pr_linePens = Nothing
        pr_lineBrushes = Nothing

        pr_backgroundBMP = Nothing

        init()
    End Sub

#Region "IDisposable Support"
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' A second Dispose, or a call without disposing, goes to the Else branch and only passes
        ' on to the base. _disposed is set after the base call even when cleanup throws.
        If Not _disposed AndAlso disposing Then
            pr_isDisposing = True
            Try
                Debug.WriteLine("Release des Diagramms! Es hat sich also mal nicht gelohnt mit dem sleep Command." & vbCrLf & String.Format("Bezeichung: {0}, ID: {1}", RepositoryName, RepositoryID))
                ' Loading is cancelled before the menus and the connection are released, so a
                ' running load does not use a disposed connection.
                EndAutoUpdateCancelLoading()

                ' Erases a visible crosshair.
                ToggleCrossHairs(True)

                pr_showGrid = False

                CloseMenu()
                CloseSettingsDialog()

                ' The connection is disposed and its reference cleared, so later checks see
                ' Nothing.
                If pr_DBConnection IsNot Nothing Then
                    pr_DBConnection.Dispose()
                    pr_DBConnection = Nothing
                End If

            Finally
                MyBase.Dispose(disposing)
                _disposed = True
            End Try
        Else
            MyBase.Dispose(disposing)
        End If
    End Sub

#End Region

#End Region


#Region " IO & Loading "


#Region " Table "

    Public Function NewDataAvailable() As Boolean
        Return False
    End Function

    Private Sub Table_ColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs)
    End Sub

#End Region

#End Region

#Region " Invalidate / Paint "

    Private Sub DBReportPro_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)

        setLogChannel()
        Debug.WriteLine("MouseMove " & View.ToString() & ": " & Cursor.ToString())

        ' While moving, the cursor is updated only with the left button held.
        If e.Button = Windows.Forms.MouseButtons.Left Then
            UpdateCursor()
        End If
    End Sub

    Private Sub DBReportPro_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs)
        setLogChannel()
        UpdateCursor()
        Debug.WriteLine("MouseEnter " & View.ToString() & ": " & Cursor.ToString())
    End Sub

    Private Sub DBReportPro_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs)
        setLogChannel()
        Me.Cursor = Cursors.Default
        Debug.WriteLine("MouseLeave " & View.ToString() & ": " & Cursor.ToString())
    End Sub

    Private Sub DBReportPro_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs)
        Debug.WriteLine("LostFocus " & View.ToString() & ": " & Cursor.ToString())
    End Sub

    Private Sub DBReportPro_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs)
        Debug.WriteLine("GotFocus " & View.ToString() & ": " & Cursor.ToString())
    End Sub

#Region "Maus-Interaktionen"

    ''' <summary>
    ''' Zeichnet das Fadenkreuz im Bereich des Steuerelements.
    ''' </summary>
    ''' <remarks>Kommt als sub, da das Fadenkreuz auch durch ein Key-Event gezeichnet ist.</remarks>
    Private Sub drawCrossHair()
        If Not pr_crossHairVisible Then
            Return
        End If

        ' gtext draws on this control, so the rectangles drawn with gtext use client
        ' coordinates.
        Dim gtext As Graphics = Me.CreateGraphics()
        Dim targetPoint As New RectangleF(New Point(0, 0), pr_canvas.Size)
        'Anpassung an neues Frameformat und neue Rahmenpositionierung 19.1.10
        'Pen für Fadenkreuz ermitteln 11.Feld Hoch-Tief, Unterkante = Schnitt mit Nullpunkt des Diagramms
        Dim crosshairPen As New Pen(pr_backcolor, 1)
        Dim cHairColorDarkRop As Integer = GetColorRop(pr_backcolor, DBReportPro_GET_POSSIBLE_DARK_SIZE, DBReportPro_GET_POSSIBLE_LIGHT_SIZE)
        Dim cHairColorLightRop As Integer = GetColorRop(pr_backcolor, DBReportPro_GET_LIGHT_SIZE, DBReportPro_GET_LIGHT_SIZE)

        ' A crosshair point outside the canvas, in either direction, draws nothing.
        If pr_crossHair.X < 0 OrElse pr_crossHair.Y < 0 OrElse pr_crossHair.X > pr_canvas.Width OrElse pr_crossHair.Y > pr_canvas.Height Then
            gtext.Dispose()
            crosshairPen.Dispose()
            Return
        End If

        Dim bmtext As Bitmap


        Dim s() As String
        Dim sizes(0) As SizeF

        s = New String() {"0", "1", "2", "3", "4"}
        targetPoint = New RectangleF(pr_crossHair.X, pr_crossHair.Y, pr_canvas.Width - pr_crossHair.X, pr_canvas.Height - pr_crossHair.Y)


        bmtext = New Bitmap(CInt(Math.Ceiling(targetPoint.Width)), CInt(Math.Ceiling(targetPoint.Height)))
        Dim gBmText As Graphics = Graphics.FromImage(bmtext)

        drawReversibleLine(pr_crossHair, New Point(pr_crossHair.X, pr_canvas.Height))
        drawReversibleLine(pr_crossHair, New Point(pr_canvas.Width, pr_crossHair.Y))


        gBmText.Clear(pr_backcolor)

        'FarbSetting CrosshairPen in Abhängigkeit der Background Color

        If GetColorRop(Me.pr_backcolor, _ColorSettingBG_DROP, DBReportPro_GET_LIGHT_SIZE) <> _ColorSettingBG_DROP Then
            '-----------------------------------------------------------------Erstelles Fadenkreuzbild NEU
            gtext.DrawRectangle(crosshairPen, pr_crosshairIndex * (pr_canvas.Width \ pr_maxValuesVisible) _
                              + pr_canvas.X, 0, 1, pr_canvas.Height \ 2)
            gtext.DrawRectangle(crosshairPen, pr_crosshairIndex * (pr_canvas.Width \ pr_maxValuesVisible) _
                               + pr_canvas.X, pr_canvas.Height \ 2 + 20, 1, pr_canvas.Height \ 2 + pr_canvas.Y)
        Else
            gtext.DrawRectangle(crosshairPen, pr_crosshairIndex * (pr_canvas.Width \ pr_maxValuesVisible) _
                              + pr_canvas.X, 0, 1, pr_canvas.Height \ 2)

            gtext.DrawRectangle(crosshairPen, pr_crosshairIndex * (pr_canvas.Width \ pr_maxValuesVisible) _
                               + pr_canvas.X, pr_canvas.Height \ 2 + 20, 1, pr_canvas.Height \ 2 + pr_canvas.Height \ 4)
        End If


        ' Height example: canvas height 400 gives 1 + 3.3*100 = 331.
        gtext.DrawRectangle(crosshairPen, pr_crossHair.X, pr_canvas.Height \ 2 + 20, pr_canvas.Width - pr_crossHair.X, CInt(1 + 3.3 * (pr_canvas.Height \ 4))) 'neu 1 Linie horizontal gewünscht


        bmtext.Dispose()
        gtext.Dispose()
        gBmText.Dispose()
        crosshairPen.Dispose()

    End Sub

    ''' <summary>
    ''' Gibt die ROP zurück, die bei der Darstellung des Fadenkreuzes benötigt wird um ihn abhängig vom Hintergrundmenü Sichtbar zu gestalten.
    ''' </summary>
    ''' <param name="color"></param>
    ''' <param name="darkROP"></param>
    ''' <param name="lightROP"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetColorRop(ByVal color As Color, ByVal darkROP As Integer, ByVal lightROP As Integer) As Integer

        ' Alpha is dropped before measuring, so transparency does not change the choice.
        ' Brightness is (max+min)/2 of the RGB channels, and exactly 0.5 still counts as dark.
        ' Example: grey 128,128,128 is about 0.502, which counts as light.
        If Drawing.Color.FromArgb(color.R, color.G, color.B).GetBrightness() > 0.5F Then
            Return lightROP
        Else
            Return darkROP
        End If
    End Function

    Private Sub drawReversibleLine(ByVal pt1 As Point, ByVal pt2 As Point)
        ' Every handle taken here is given back in reverse order: the old raster mode, the old
        ' pen, then the created pen is deleted and the DC released. Skipping any of these leaks a
        ' GDI handle on each crosshair move.
        Dim hdc As IntPtr = IntGetDCEx(New HandleRef(Me, Me.Handle), New HandleRef(Nothing, IntPtr.Zero), 3)
        Dim hPen As IntPtr = CreatePen(2, 1, ColorTranslator.ToWin32(ControlPaint.Dark(pr_backcolor)))
        Dim hOld As IntPtr = SelectObject(New HandleRef(Me, hdc), New HandleRef(Me, hPen))
        Dim ptop As New Point()
        ' The previous raster mode is kept and restored below, so later drawing on the same DC is
        ' not affected. Drawing the same segment twice restores the pixels, which is how the
        ' crosshair is erased.
        Dim mode As Integer = SetROP2(New HandleRef(Me, hdc), 7)
        ' Both ends are shifted up by pr_crossHairTextOffset.Y, so a line and its erasing redraw
        ' must use the same offset.
        MoveToEx(New HandleRef(Me, hdc), pt1.X, pt1.Y - pr_crossHairTextOffset.Y, ptop)
        LineTo(New HandleRef(Me, hdc), pt2.X, pt2.Y - pr_crossHairTextOffset.Y)
        SetROP2(New HandleRef(Me, hdc), mode)
        SelectObject(New HandleRef(Me, hdc), New HandleRef(Me, hOld))
        IntDeleteObject(New HandleRef(Me, hPen))
        IntReleaseDC(New HandleRef(Me, Me.Handle), New HandleRef(Me, hdc))
    End Sub

    ''' <summary>
    ''' Saltiert die Anzeige des Fadenkreuzes
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub ToggleCrossHairs(ByVal draw As Boolean)
        ' drawCrossHair returns at once while the crosshair is hidden, so the redraw only takes
        ' effect when it is visible. The visible flag is flipped on every call.
        If pr_crossHairVisible OrElse draw Then
            drawCrossHair()
        End If

        pr_crossHairVisible = Not pr_crossHairVisible

        Me.Invalidate()
    End Sub

    ''' <summary>
    ''' Stellt den Cursor ein
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub UpdateCursor()
        ' The cursor changes only over the canvas. pr_emptyCursor stays Nothing until the list has
        ' seen the mouse.
        If pr_canvas.Contains(PointToClient(MousePosition)) Then
            Select Case _zoomMode
                Case CALROZO.ZoomMode.None
                    Me.Cursor = Cursors.Cross
                    Return

                Case CALROZO.ZoomMode.CrossHair
                    Me.Cursor = pr_emptyCursor
                    Return

                Case CALROZO.ZoomMode.Zoom
                    If _dateRangeSelected Then
                        Me.Cursor = pr_emptyCursor
                    Else
                        Me.Cursor = Cursors.Default
                    End If
                    Return
            End Select
        End If

        Me.Cursor = Cursors.Default
    End Sub

#End Region

#End Region

#Region " Menu "

    Private Sub DBReportPro_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        setLogChannel()
    End Sub

    ''' <summary>
    ''' Schließt ggf. geöffnete Einstellung oder Menu-Dialoge
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub DBReportPro_ParentChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        setLogChannel()
        CloseSettingsDialog()
        CloseMenu()
    End Sub

    Public Sub CloseMenu()
        ' Every handler added to the menu must be removed here before Dispose, or the menu keeps
        ' calling into this control. Adding a menu event means adding a RemoveHandler here as
        ' well.
        If pr_menu IsNot Nothing AndAlso Not pr_menu.IsDisposed Then
            pr_menu.Hide()

            RemoveHandler pr_menu.ToggleZoom, AddressOf ToggleZoom
            RemoveHandler pr_menu.ToggleSettings, AddressOf ToggleSettings
            RemoveHandler pr_menu.ShowTable, AddressOf ShowTable
            RemoveHandler pr_menu.ToggleGrid, AddressOf ToggleGrid
            RemoveHandler pr_menu.DecreaseXAxis, AddressOf DecreaseXAxis
            RemoveHandler pr_menu.IncreaseXAxis, AddressOf IncreaseXAxis
            RemoveHandler pr_menu.DecreaseYAxis, AddressOf DecreaseYAxis
            RemoveHandler pr_menu.IncreaseYAxis, AddressOf IncreaseYAxis
            RemoveHandler pr_menu.ToggleAutoRefresh, AddressOf ToggleAutoRefreshToolStripMenuItem_Click
            RemoveHandler pr_menu.Refresh, AddressOf Refresh_Manuell
            RemoveHandler pr_menu.ToggleLegend, AddressOf ToggleLegend

            pr_menu.Dispose()
            pr_menu = Nothing
            ' Focus goes back to the chart so that keys reach it once the menu is gone.
            Me.Focus()
        End If
    End Sub

    Private Sub CloseSettingsDialog()
        Debug.WriteLine(String.Format("DBReportPro (CloseSettingsDialog): {0}", pr_settings))

        ' The IsDisposed check makes repeated calls harmless.
        If pr_settings IsNot Nothing AndAlso Not pr_settings.IsDisposed Then
            pr_settings.Hide()
            pr_settings.Dispose()
            pr_settings = Nothing
        End If
    End Sub

#End Region

#Region "Laden viaDialog"
    Public Sub LoadTable(ByVal tableName As String)
    End Sub
#End Region

#Region "Laden ohne Dialog"

    Public Sub LoadFile(ByVal filename As String, ByVal d As Date, Optional ByVal sTrenner As String = ";", Optional ByVal Encoder As Integer = 0)
        ' Any running load is cancelled before the table is cleared.
        EndAutoUpdateCancelLoading()

        If _filterDialog IsNot Nothing AndAlso Not _filterDialog.IsDisposed Then
            _filterDialog.Hide()
        End If

        ClearTable()

        ShowSettingsPanel(BerechtigungVorhanden(pr_settingsAuthorization))
        ShowFilterDialog()


        ' For file formats a non-zero offset is logged together with the size it implies, and then
        ' reset to 0.
        If (pr_DBConnection.DatabaseType = DBMS.VDF OrElse pr_DBConnection.DatabaseType = DBMS.MySql) AndAlso pr_readOffset <> 0 Then
            myTrace(TraceLevel.Info, " LoadFile: discover difference in filesize: " & CType(pr_lastFileSize + pr_readOffset, String))
        End If
        pr_readOffset = 0
        myTrace(TraceLevel.Info, " LoadFile: set Offset Null.")

        Debug.WriteLine("DBReportPro (LoadFile): " & filename)
    End Sub

#End Region

#Region " Mouse handling "
    Private Sub DBReportPro_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
    End Sub
#End Region

#Region " Zoom "


    ''' <summary>
    ''' Wechselt den Zoom-Modus in den übergenen zm.
    ''' </summary>
    ''' <param name="zm">Mit Zoomen auf </param>
    ''' <remarks></remarks>
    Public Sub SetZoom(ByVal zm As ZoomMode)
        ' Den rückgesetzen alten Menümodus beibehalten 
        Dim zmOld As ZoomMode
        zmOld = _zoomMode

        ' Setting the current mode again does nothing, so the menu and cursor are only resynced on
        ' a real change.
        If zm <> zmOld Then
            ' ExitZoom must run while _zoomMode still holds the old mode, because it decides what
            ' to undo from it. Invalidation happens only when the new mode is CrossHair.
            ExitZoom(zm <> ZoomMode.CrossHair)

            ' Den neuen Modus einstellen 
            _zoomMode = zm

            ' Markierung der Controls für die Benutzbarkeit an/aus: close-Buttons usw. 
            Dim steuerElemente() As CSteuerelement = CFolieBilder.SPALTEFOLIEN.SteuerelementeBestimmen(RepositoryID).ToArray

            ' Zoom disables every other control of the same RepositoryID. Any other mode
            ' re-enables all of them, this control included.
            If _zoomMode = ZoomMode.Zoom Then
                For Each Steuerelement As CSteuerelement In steuerElemente
                    If Steuerelement Is Me Then
                    Else
                        Steuerelement.Deaktivieren()
                    End If
                Next
            Else
                For Each Steuerelement As CSteuerelement In steuerElemente
                    Steuerelement.Aktivieren()
                Next
            End If

            ' Den Menüpunkt "Zoomen"/"Zoom-Ende" angleichen
            If pr_menu IsNot Nothing Then
                pr_menu.SetZoomMode(_zoomMode)
            End If

            ' Den Cursor angleichen
            UpdateCursor()
        End If
    End Sub


    Private Sub ExitZoom(Optional ByVal suppressInvalidate As Boolean = False)
        If _zoomMode = ZoomMode.None Then
            Return
        End If

        If pr_preZoomBackup Then
            pr_preZoomBackup = False
            pr_oldZoomRect = Rectangle.Empty

            ' Values are reloaded only when the zoomed range differs from the backup. The loading
            ' flag is set before BeginLoading, which returns at once while _loadCount > 0.
            If pr_lastMinPoint <> pr_minValueBackup OrElse pr_lastMaxPoint <> pr_maxValueBackup Then 'Alten Zoom wieder runterholen
                pr_minValue = pr_minValueBackup
                pr_maxValue = pr_maxValueBackup
                pr_dataLoaded = False
                pr_loading = True

                BeginLoading()
            End If

            ' Nothing assigned to a Single gives 0, so the backups read as a zero range
            ' afterwards.
            pr_minValueBackup = Nothing
            pr_maxValueBackup = Nothing
            pr_zoomLeftBorder = Nothing
            pr_zoomRightBorder = Nothing

            pr_lastMinPoint = 0
            pr_lastMaxPoint = 0
        End If

        If _zoomMode = ZoomMode.CrossHair Then
            RemoveHandler pr_table.CrossHairMoved, AddressOf UpdateStatus

            ' Drawing the reversible crosshair once more removes it from the screen before the
            ' mode is left.
            ToggleCrossHairs(True)
        End If

        If _dateRangeSelected Then
            _dateRangeSelected = False
        End If

        If Not suppressInvalidate Then
            Invalidate()
        End If
    End Sub

#End Region


#Region " Table "

    Private Sub ClearTable()

    End Sub

    Private Sub FillTable()
    End Sub

    Private Sub InitTable()
    End Sub

#End Region


#Region " Task-Liste "

    Private Sub ListViewKeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        Debug.WriteLine("KeyUp " & View.ToString())
    End Sub

    Private Sub ListViewColumnClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs)

    End Sub

    Private Sub DeleteTable()
    End Sub

#End Region

#Region " Menu-Aktionen "

    Private Sub ListViewMouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        ' pr_emptyCursor is assigned only here, on the first move.
        If pr_emptyCursor Is Nothing Then
            pr_emptyCursor = New Cursor(New MemoryStream(My.Resources.emptyCursor))
        End If
        UpdateCursor()
    End Sub

    Public Sub ShowStatistic()

    End Sub

    ''' <summary>
    ''' Passt die Spaltenbreite im Modus der geladenenen Datei 'Table' automatisch an den Inhalt an
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub AutosizeColumn()

    End Sub

    ''' <summary>
    ''' Exportiert die Datei aus der aktuellen Bildschirmdatei
    ''' </summary>
    ''' <param name="filename">Dateiname</param>
    ''' <remarks></remarks>
    Public Sub ExportFile(Optional ByVal filename As String = "")

    End Sub

    Private Sub ContextMenuItemClicked(ByVal sender As Object, ByVal e As System.EventArgs)
    End Sub

    Private Sub ContextMenuSortItemClicked(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim mnuItem As System.Windows.Forms.MenuItem = CType(sender, System.Windows.Forms.MenuItem)
        ' Aktiviert den richtigen Eintrag im Kontextmenü
        Select Case mnuItem.Index
            Case 0
                pr_DatenTyp = 0
            Case 1
                pr_DatenTyp = 1
            Case 2
                pr_DatenTyp = 2
        End Select

        Refresh()
    End Sub

#End Region


#Region " Lade Generische Items in virtual Mode "
    Private Sub ListViewRetrieveVirtualItem(ByVal sender As Object, ByVal e As System.Windows.Forms.RetrieveVirtualItemEventArgs)
    End Sub

#End Region


#Region " Table Column changed width "
    Private Sub ListViewColumnWidthChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnWidthChangedEventArgs)
    End Sub

#End Region

    Public Sub ToggleGrid()
        Me.pr_showGrid = Not pr_showGrid
        pr_GWChanged = True
    End Sub

    Public Sub Refresh_Manuell()
        pr_GWChanged = True
    End Sub

    Public Sub ToggleAutoRefresh()
        Refresh_Manuell()
    End Sub

    ''' <summary>
    ''' Calls to Refresh inside this class reach this method, not Control.Refresh. Nothing happens
    ''' without an open connection or before pr_arrayUpdateTimes exists.
    ''' </summary>
    Public Sub Refresh()
        If Not pr_DBConnection Is Nothing AndAlso Not pr_DBConnection.Disposed AndAlso pr_DBConnection.ConnectedToDB Then
            If pr_arrayUpdateTimes Is Nothing Then
                Return
            End If

            Dim valuesBefore As Integer = GetMaxArrayLength()

            Dim filename As String = GetFilename()
            ' Same file on a file source: a reload is flagged only when the file grew past
            ' pr_lastFileSize, and a file of equal or smaller size is not reloaded here.
            ' FileInfo.Length throws FileNotFoundException if the file is gone.
            If pr_filename = filename AndAlso pr_DBConnection.DatabaseType <> DBMS.MDB AndAlso pr_DBConnection.DatabaseType <> DBMS.SQL Then
                Dim fileInfo As New FileInfo(filename)
                If fileInfo.Length > pr_lastFileSize Then
                    pr_loading = True
                End If

            ElseIf pr_DBConnection.DatabaseType <> DBMS.MDB AndAlso pr_DBConnection.DatabaseType <> DBMS.SQL Then
                pr_filename = filename
                ClearValues()
                BeginLoading()
            Else
                ' Database sources keep their values. The hash keys are rotated and the read
                ' position is recomputed before reloading.
                pr_filename = filename
                ' bisher kein Unterschied zwischen Erst-Einlesen und weiterem Einlesen - deshalb kein ClearValues()
                pr_lastHashKeys = pr_pvHashKeys
                pr_pvHashKeys = _pv_HashKeys
                pr_lastByteRead = GetLastByteRead(pr_filename, pr_maxValuesVisible, -1)
                BeginLoading()
            End If

        End If
    End Sub

    Private Sub PerformDayChange(Optional ByVal init As Boolean = False)

    End Sub

    Public Property Restart() As Boolean
        Get

        End Get
        Set(ByVal value As Boolean)

        End Set
    End Property

    Public Overrides Sub Aktualisieren()

    End Sub

    Private Sub ClearHeadersAndNumericTypes()
        pr_headers = Nothing
        pr_isNumericType = Nothing
    End Sub

    Private Sub GetHeadersAndNumericTypes(ByVal filename As String)
        If pr_DBConnection.DatabaseType <> DBMS.MDB AndAlso pr_DBConnection.DatabaseType <> DBMS.SQL Then
            Using StreamReader As New StreamReader(filename)
                Dim line As String

                ' Blank lines are skipped. Lines starting with the column separator are headers,
                ' and the first other line sets the numeric types and ends the scan. Header lines
                ' after the first data line are ignored.
                While StreamReader.Peek() <> -1
                    line = StreamReader.ReadLine()
                    If String.IsNullOrEmpty(line) Then
                        Continue While
                    End If

                    If line.Chars(0) = _
                    pr_DBConnection.ColumnSeparator Then
                        ParseHeadersFromString(line)
                    Else
                        DetectNumericTypes(line)
                        Exit While
                    End If
                End While
            End Using
        Else
            GetHeadersAndNumericTypesSQL()
        End If
    End Sub


    Private Function GetReadOffset(ByVal filename As String, ByVal maxCount As Integer, Optional ByVal startIndex As Integer = -1) As Integer
        Select Case pr_DBConnection.DatabaseType
            Case DBMS.SQL
                Return GetReadOffsetSQL(maxCount, startIndex)
            Case DBMS.MDB
                ' MDB sources never use a read offset. An unlisted database type throws
                ' NotImplementedException.
                Return 0
            Case DBMS.VDF, DBMS.MySql
                Return GetReadOffsetVDF(maxCount, startIndex)
            Case Else
                Throw New NotImplementedException("Unbekanntes Datenformat")
        End Select
    End Function

    Private Function GetRowCountSQL() As Long

        Dim sqlConnection As Data.Common.DbConnection = CType(pr_DBConnection, DBConnectionSQL).connection
        ' Zu Testzwecken wird hier an die SQL-Connection gearbeitet, lösungsidee ist ein neues Datenkompresses Ojekt, dass die Inteface Daten aus der CSV Datei ermitteln kann

        Dim cmd As Data.Common.DbCommand = sqlConnection.CreateCommand()
        Dim builder As StringBuilder = New StringBuilder


        builder.Append("SELECT COUNT(*)")
        ' Identifiers are bracket-quoted with "]" doubled, so a name containing "]" cannot end the
        ' identifier early.
        builder.Append(" FROM [" & pr_DBConnection.Tablename.Replace("]", "]]") & "]")

        '----------Beginn Filter-Übergabe Reportname
        If _filterEndDate <> Nothing AndAlso _filterStartDate <> Nothing Then
            If pr_DBConnection.IntDBScope = True Then
                Dim DateTimeEndSQL As DateTime
                Dim DateTimeBeginSQL As DateTime
                Dim DateTimeSQL As DateTime
                Dim TimeStrBeginSQL As String
                Dim TimeStrEndSQL As String

                TimeStrEndSQL = TimeOfDay.ToString
                TimeStrBeginSQL = TimeOfDay.ToString

                DateTimeSQL = _filterStartDate

                ' The round trip through text and CDate drops sub-second parts, so the .fff below
                ' always prints 000. CDate throws InvalidCastException if the current culture
                ' cannot parse the text.
                DateTimeEndSQL = CDate((_filterEndDate.ToString("yyyy- M- d H:mm:ss")))
                DateTimeBeginSQL = CDate((_filterStartDate.ToString("yyyy- M- d H:mm:ss")))

                ' Swapped so that the begin date is never later than the end date.
                If DateTimeEndSQL < DateTimeBeginSQL Then
                    DateTimeSQL = DateTimeEndSQL
                    DateTimeEndSQL = DateTimeBeginSQL
                    DateTimeBeginSQL = DateTimeSQL
                End If

                Dim filterStartSQLCulture As String = DateTimeBeginSQL.ToString("yyyy-MM-dd HH:mm:ss.fff")
                Dim filterEndSQLCulture As String = DateTimeEndSQL.ToString("yyyy-MM-dd HH:mm:ss.fff")

                ' The range is half-open: rows at the start time count, rows at the end time do
                ' not.
                builder.Append(" WHERE ([" & pr_DBConnection.DateTimeKey.Replace("]", "]]") & "] >= '" & filterStartSQLCulture & "' AND [" & pr_DBConnection.DateTimeKey.Replace("]", "]]") & "] < '" & filterEndSQLCulture & "')")
            Else
                ' This branch uses #...# date literals and _dateTimeField instead of DateTimeKey,
                ' and applies no swap.
                builder.Append(" WHERE ([" & _dateTimeField.Replace("]", "]]") & "] >= #" & _filterStartDate.ToString("yyyy-MM-dd HH:mm:ss") & "# AND [" & _dateTimeField.Replace("]", "]]") & "] < #" & _filterEndDate.ToString("yyyy-MM-dd HH:mm:ss") & "#)")
            End If

        End If
        '----------Ende Filter-Übergabe Reportname

        cmd.CommandText = builder.ToString

        Using reader As Data.Common.DbDataReader = cmd.ExecuteReader()

            Dim readed As Boolean = reader.Read()

            ' COUNT(*) always returns one row, so the first column is read without checking Read.
            Return CType(reader(0), Long)
        End Using

    End Function

    ''' <summary>
    ''' Holt die oberste Zeitmarke für SQL ohne Umweg über den Puffer
    ''' </summary>
    ''' <param name="maxCount"></param>
    ''' <param name="startIndex"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetReadOffsetSQL(ByVal maxCount As Integer, Optional ByVal startIndex As Integer = -1) As Integer

    End Function

    Private Function GetBlockSizeSQL(ByVal maxCount As Integer, ByVal startIndex As Integer) As Integer

    End Function

    Private Sub GetHeadersAndNumericTypesSQL()

    End Sub

    Private Function IsNumericDBType(ByVal dbType As System.Type) As Boolean

    End Function

    Private Function IsDateTimeDBType(ByVal dbType As System.Type) As Boolean

    End Function

    Private Function GetReadOffsetVDF(ByVal maxCount As Integer, Optional ByVal startIndex As Integer = -1) As Integer

    End Function

    Private Function GetBlockSizeVDF(ByVal maxCount As Integer) As Integer

    End Function

    Private Function GetErrorSourceString() As String

    End Function

    Private Function GetLastByteRead(ByVal filename As String, ByVal maxCount As Integer, ByVal startIndex As Integer) As Integer

    End Function

    Private Function GetFirstCRIndex(ByVal filename As String) As Integer

    End Function

    Private Function GetBlockSize(ByVal filename As String, ByVal maxCount As Integer, ByVal startIndex As Integer) As Integer

    End Function

    Private Function LoadINI(Optional ByVal tableName As String = Nothing) As Boolean

    End Function

    Public Sub SaveINI()

    End Sub

    Private Sub ReadValue(ByVal line() As String)

    End Sub


    Public Sub SetMaxValuesVisible(ByVal count As Integer)

    End Sub

    Public Function BerechtigungVorhanden(ByVal Berechtigung As Integer) As Boolean

    End Function


    Public Sub UpdateScaleFields()
    End Sub


    Public Property SkalaFeldListe As ArrayList
        Get
            Return m_SkalaFeldListe
        End Get

        Set(ByVal value As ArrayList)
            m_SkalaFeldListe = value
        End Set
    End Property
    Public Sub UpdateXAxis()
        ' Does nothing until a configuration has filled pr_lineModes. A load is started only when
        ' none is running.
        If pr_lineModes Is Nothing Then
            Return
        End If

        If Not pr_loading Then
            pr_loading = True
            BeginLoading()
        End If
    End Sub


    Private Sub ClearScaleFields()

    End Sub

    Public Function GetDateStringFormatted(ByVal d As Date) As String
        Return Nothing
    End Function

    Public Function GetDateStringFormatted2(ByVal d As Date) As String
        Dim Datumszahl As Long
        Dim Zeit_Flag As Boolean = False  'Erstmalig Zeit angezeigt

        If s_dt2Format = "" Then  'Wenn dt2Format noch nicht init
            Datumszahl = GetSystemTickCount()
            s_dt2Format = "."
        End If

        Return s_dt2Format
    End Function

    Public Function GetDateStringFormattedClassic(ByVal d As Date) As String
        Dim Datumszahl As Long
        Dim ret As String
        Dim Zeit_Flag As Boolean = False  'Erstmalig Zeit angezeigt

        Return Nothing
    End Function

#Region " Filename-Handling "

    ''' <summary>
    ''' Gibt den Dateiname aus dem Datum zurück.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetFilename(Optional ByVal init As Boolean = False) As String
        ' Throws InvalidOperationException while the control is inactive, so callers such as
        ' Refresh must only run while it is active.
        If Not pr_active Then
            Throw New InvalidOperationException("Das Steuerelement ist nicht aktiv. Daher kann keine Datei angegeben werden.")
        End If

        pr_dbName = GetFormattedDateString()


        Return Nothing
    End Function

    Private Function GetFormattedDateString() As String
        Return Nothing
    End Function

#End Region

    Private Sub UpdateStatus()
    End Sub


    Public Sub GetPreviousValues()
    End Sub


    Public Sub GetNextValues()
    End Sub

    Private Sub EndAutoUpdateCancelLoading()
        ' Stops paging first and then polls the loader. The wait ends when pr_loading becomes
        ' False or after 61 sleeps of 50 ms, about 3 s. The calling thread is blocked the whole
        ' time.
        pr_getNextValues = False
        pr_getPreviousValues = False

        pr_cancelLoading = True
        Dim pr_timeout As Integer = 0
        While pr_loading
            Threading.Thread.Sleep(50)

            pr_timeout += 1
            ' Nach drei Sekunden hackt es offenbar.
            If pr_timeout > 60 Then
                Exit While
            End If
        End While
        ' The cancel flag is cleared even when the loader did not finish within the timeout.
        pr_cancelLoading = False
        pr_timeout = 0
    End Sub

    Private Sub LoadValues()

    End Sub

    Private Function GetFilenameByDate(ByVal tsd As TimeSliceDirection) As String

    End Function

    Public Property SelectString As String
        Get

        End Get
        Set(ByVal Value As String)

        End Set
    End Property

    ''' <summary>
    ''' Legt fest, welche Ansicht das DBReportPro-Objekt haben soll.
    ''' </summary>
    ''' <param name="view"></param>
    ''' <remarks></remarks>
    Public Sub SetView(ByVal view As DBReportView)

    End Sub


#Region "Filterung"

    Public Sub ShowFilterDialog()

    End Sub

    Public Sub SetFilter(ByVal dateTimeField As String, ByVal startDate As Date, ByVal endDate As Date)
    End Sub

    Public Sub GetFilter(ByRef dateTimeField As String, ByRef startDate As Date, ByRef endDate As Date)
    End Sub

    Private Sub ClearFilter()
        ' Does nothing without a selected date range. Loading is cancelled before the data is
        ' marked as unloaded.
        If Not _dateRangeSelected Then
            Return
        End If

        pr_GWChanged = True

        EndAutoUpdateCancelLoading()
        pr_dataLoaded = False


        pr_getPreviousValues = False
        pr_getNextValues = False

        _dateRangeSelected = False

        pr_cancelLoading = False
    End Sub

#End Region

    Public Sub ShowSettingsPanel(ByVal authorized As Boolean)
    End Sub

    Public Sub ShowFileList()
    End Sub


#Region "droplistzeichnung2"


    ''' <summary>
    ''' Zeichnet den Hintergrund, wenn das Overridden Flag = 1 ist. In diesem Fall wird immer Me.BackColor für den Hintergrund verwendet. Die Optionsparameter legen Farbverlaufsparameter fest, um 3D-Effekte zu erzielen.
    ''' </summary>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Protected Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)
        ' The background is painted only without shift and at 100 % zoom. Otherwise nothing is
        ' painted, not even by the base class.
        If ((MyBase.acVerschiebung = 0) AndAlso (MyBase.acZoom = 100)) Then
            Dim graphics1 As Graphics = e.Graphics
            Dim rect1 As Rectangle = New Rectangle(0, 0, MyBase.Width, MyBase.Height)
            If (MyBase.BackgroundImage Is Nothing) Then
                Using brush1 As SolidBrush = New SolidBrush(Me.BackColor)
                    graphics1.FillRectangle(brush1, rect1)
                End Using
            Else
                graphics1.DrawImage(MyBase.BackgroundImage, rect1)
            End If
        End If
    End Sub 'OnPaintBackground

#Region " Hintergrund einzeichnen"

    Private Sub InitPaintObjects()
        Dim axisColor As Color
        Dim backColor As Color
        Dim minColor As Color
        Dim maxColor As Color
        Dim lineColor As Color

        axisColor = Me.pr_axisColor
        backColor = Me.BackColor
        minColor = Me.pr_minGWColor
        maxColor = Me.pr_maxGWColor


        ' The axis pen is created only when the grid is shown and a grid cell is smaller than the
        ' canvas in both directions. Otherwise the previous pen stays.
        If pr_showGrid AndAlso ((pr_gridSize.Width < pr_canvas.Width) AndAlso (pr_gridSize.Height < pr_canvas.Height)) Then
            'Farbe der Achsen, BackgroundColor aud sichtbar
            pr_axisPen = New Pen(axisColor)
        End If

        pr_backBrush = New SolidBrush(backColor) 'Brush Mit der der Hintergrund des beschriebenen Bereichs gefüllt wird
        pr_axisBrush = New SolidBrush(axisColor) 'Pinsel für das Beschriften der beiden Achsen
        pr_minGWBrush = New SolidBrush(minColor)
        pr_maxGWBrush = New SolidBrush(maxColor)

        pr_linePens = New Pen(pr_lineColors.Length - 1) {}
        pr_lineBrushes = New Brush(pr_lineColors.Length - 1) {}

        Dim numOfCurrentLine As Integer = 0
        If pr_offsetFirst Then
            ' With OffsetFirst and a binary first line, the leading binary lines get pens only;
            ' the lines after them get pens and brushes. pr_lineModes must be at least as long as
            ' that leading binary run.
            If pr_lineModes(0) Then
                '--------binär
                Do While numOfCurrentLine < pr_lineColors.Length AndAlso pr_lineModes(numOfCurrentLine) AndAlso pr_lineColors(numOfCurrentLine) <> Nothing
                    lineColor = pr_lineColors(numOfCurrentLine)
                    pr_linePens(numOfCurrentLine) = New Pen(lineColor)
                    numOfCurrentLine += 1
                Loop
                '--------analog
                Do While numOfCurrentLine < pr_lineColors.Length AndAlso pr_lineColors(numOfCurrentLine) <> Nothing
                    lineColor = pr_lineColors(numOfCurrentLine)
                    pr_linePens(numOfCurrentLine) = New Pen(lineColor)
                    pr_lineBrushes(numOfCurrentLine) = New SolidBrush(lineColor)
                    numOfCurrentLine += 1
                Loop
            Else
                '--------analog
                Do While numOfCurrentLine < pr_lineColors.Length AndAlso pr_lineColors(numOfCurrentLine) <> Nothing
                    lineColor = pr_lineColors(numOfCurrentLine)
                    pr_linePens(numOfCurrentLine) = New Pen(lineColor)
                    pr_lineBrushes(numOfCurrentLine) = New SolidBrush(lineColor)
                    numOfCurrentLine += 1
                Loop
            End If
        Else 'Kommentar OffsetFirst analog
            '--------beginnt mit analog
            Do While numOfCurrentLine < pr_lineColors.Length AndAlso pr_lineColors(numOfCurrentLine) <> Nothing
                lineColor = pr_lineColors(numOfCurrentLine)
                pr_linePens(numOfCurrentLine) = New Pen(lineColor)
                pr_lineBrushes(numOfCurrentLine) = New SolidBrush(lineColor)
                numOfCurrentLine += 1
            Loop
        End If

        '-------die Steuerbits bleiben binär, aber die Farben schließen an die Liste ab MerkerMaximum an
        '-------die Farben der Bits sind unabhängig von den Kodierstufen ab MerkerMaximum + 1 immer gleich    

        pr_backgroundBMP = Nothing
    End Sub


    Protected Overrides Sub OnPaint(ByVal pe As PaintEventArgs)
        MyBase.OnPaint(pe)
    End Sub


    ''' <summary>
    ''' Erzeugt das Hintergrund-Bitmap
    ''' </summary>
    Private Sub CreateBackground()

        ' The old bitmap is disposed before it is replaced, and the new one has the canvas size. A
        ' canvas with zero width or height makes the Bitmap constructor throw ArgumentException.
        If pr_backgroundBMP IsNot Nothing Then
            pr_backgroundBMP.Dispose()
        End If
        pr_backgroundBMP = Nothing
        GC.Collect()
        pr_backgroundBMP = New Bitmap(CInt(Math.Ceiling(pr_canvas.Width)), CInt(Math.Ceiling(pr_canvas.Height)))
        Dim backFarbe, gridFarbe As Brush
        Dim gBack As Graphics = Graphics.FromImage(pr_backgroundBMP)
        Debug.Print("CreateImage: " + pr_backcolor.ToString())

        If pr_showGrid Then
            gridFarbe = New SolidBrush(pr_axisColor)
        Else
            gridFarbe = New SolidBrush(pr_backcolor)
        End If

        backFarbe = New SolidBrush(pr_backcolor)

        'Hintergrund färben
        gBack.FillRectangle(backFarbe, 0, 0, pr_canvas.Width, pr_canvas.Height)

        'Skala einzeichnen
        Dim i As Integer
        Dim ihoehe As Integer
        Dim ugrenze As Integer

        If pr_Orientation = 1 Then 'vertikal
            ' Grid step is a tenth of the height, drawn outwards from the middle, which itself
            ' gets no line. Example: height 400 gives step 40, lines at 240..400 and 160..0. The
            ' height must be at least 6 pixels: CInt(5/10) rounds 0.5 to 0, and a step of 0 never
            ' ends either loop.
            ihoehe = CInt(pr_canvas.Height / 10)

            i = CInt(pr_canvas.Height / 2 + ihoehe)
            ugrenze = CInt(pr_canvas.Height)
            Do While i <= ugrenze
                gBack.FillRectangle(gridFarbe, 0, i, pr_canvas.Width, 1)
                i += ihoehe
            Loop

            i = CInt(pr_canvas.Height / 2 - ihoehe)
            ugrenze = 0
            Do While i >= ugrenze
                gBack.FillRectangle(gridFarbe, 0, i, pr_canvas.Width, 1)
                i -= ihoehe
            Loop
        Else
            Dim iWidth As Integer
            Dim lgrenze As Integer
            Dim rgrenze As Integer

            ' Same rule as the vertical case: the width must be at least 6 pixels, otherwise the
            ' step is 0 and the loops never advance.
            iWidth = CInt(pr_canvas.Width / 10)

            i = CInt(pr_canvas.Width / 2 + iWidth)
            rgrenze = CInt(pr_canvas.Width)
            Do While i <= rgrenze
                gBack.FillRectangle(gridFarbe, i, 0, 1, pr_canvas.Height)
                i += iWidth
            Loop

            i = CInt(pr_canvas.Width / 2 - iWidth)
            lgrenze = 0
            Do While i >= lgrenze
                gBack.FillRectangle(gridFarbe, i, 0, 1, pr_canvas.Height)
                i -= iWidth
            Loop

        End If

        gBack.FillRectangle(gridFarbe, 0, 0, pr_canvas.Width, 1)
        gBack.FillRectangle(gridFarbe, 0, 0, 1, pr_canvas.Height)
        gBack.FillRectangle(gridFarbe, 0, pr_canvas.Height - 1, pr_canvas.Width, 1)
        gBack.FillRectangle(gridFarbe, pr_canvas.Width - 1, 0, 1, pr_canvas.Height)

        'Grenzwertausgabe
        If pr_showGrid = True Then
            ' Limit lines are drawn only while the grid is shown and both limits are non-zero and
            ' differ, so a limit of exactly 0 never gets a line.
            If (pr_minGrenz <> 0) AndAlso (pr_maxGrenz <> 0) AndAlso (pr_minGrenz <> pr_maxGrenz) Then

                Dim minYPos As Integer
                Dim maxYPos As Integer

                ' Limit lines: with canvas height H, minYPos = H*min/(min-max) and maxYPos =
                ' H*max/(max-min). The two fractions add up to 1, so maxYPos is H-minYPos apart
                ' from rounding. Example: H=400, min=-10, max=30 gives 100 and 300. Equal limits
                ' are skipped above, since they would make the divisor zero.
                minYPos = CInt(pr_canvas.Height * pr_minGrenz / (pr_minGrenz - pr_maxGrenz))
                maxYPos = CInt(pr_canvas.Height * pr_maxGrenz / (pr_maxGrenz - pr_minGrenz))

                gBack.FillRectangle(pr_minGWBrush, 0, minYPos, pr_canvas.Width, 2)
                gBack.FillRectangle(pr_maxGWBrush, 0, maxYPos, pr_canvas.Width, 2)
            End If

        End If


        'Spaltenabmessungen bestimmen 
        i = CInt(pr_canvas.Width / pr_maxValuesVisible)

        'Weite der Skaleneinteilung
        Dim lpTickJump As Single = (CSng(pr_canvas.Width) - 2) / 10

        'Startwert der Skaleneinteilung im Halbtondiagramm (Minimumwert oder graue Hintergrundlinie) ermitteln
        Dim lpTickVal As Single = CSng(pr_canvas.Left + pr_canvas.Width / 2 + 2.5 * i)
        'Anzahl der Skaleneinteilungen ermitteln
        Dim lpTickCount As Integer = CInt(CLng(pr_canvas.Width - (lpTickVal - pr_canvas.Left)) \ CLng(lpTickJump)) - 1


        ' Einzeichnen der Zeitwerte
        Dim font As Font = Me.Font

        ' Maximum concerning size of displayable text
        Dim maxTextWidth As Integer = CInt(Math.Floor(pr_canvas.Width / (lpTickCount + 2)))
        Dim maxTextBorder As Rectangle
        Dim g As Graphics = Graphics.FromImage(pr_backgroundBMP)
        Dim labels() As String = GetXLabels(pr_max_Value_count - 1)


        Dim maxWidth As Single = 0.0F
        Dim maxHeight As Single = 0.0F
        Dim lSize As SizeF
        For Each str As String In labels
            lSize = g.MeasureString(str, font)
            If lSize.Width > maxWidth Then
                maxWidth = lSize.Width
            End If
            If lSize.Height > maxHeight Then
                maxHeight = lSize.Height
            End If
        Next

        If maxTextWidth < maxWidth Then
            ' Verkleinern
            Dim increment As Single = CSng(font.Size / 20)

            ' Each step shrinks by a twentieth of the starting size and stops at half of
            ' pr_currentFont. Example: 10 pt shrinks by 0.5 down to 5 pt, at most 10 steps.
            ' pr_currentFont must be set before this runs.
            While maxTextWidth < maxWidth AndAlso font.Size > Me.pr_currentFont.Size / 2
                Dim oldFont As Font = font
                font = New Font(font.Name, font.Size - increment, font.Style, oldFont.Unit)
                ' Intermediate fonts are disposed, but never the control's own Font, which is the
                ' first value of font.
                If oldFont IsNot Me.Font Then
                    oldFont.Dispose()
                End If

                maxWidth = 0
                For Each str As String In labels
                    lSize = g.MeasureString(str, font)
                    If lSize.Width > maxWidth Then
                        maxWidth = lSize.Width
                    End If
                Next
            End While

        End If
        g.Dispose()



        maxTextBorder = New Rectangle(0, CInt(pr_canvas.Bottom + 10), maxTextWidth, CInt(pr_canvas.Bottom + 50))

        Dim gridPen As New Pen(gridFarbe)

        Dim j As Integer = 0
        Select Case Me.Orientation
            Case DiagramOrientation.Horizontal
                ' pr_xAxisLabelingStepping must be positive; with 0 and ShowLabelsInGrid set this
                ' loop never ends.
                While j < Me.pr_max_Value_count AndAlso ShowLabelsInGrid
                    gBack.DrawLine(gridPen, CInt(pr_canvas.Left) - maxWidth * 2, CInt(pr_canvas.Height * j / Me.pr_max_Value_count), _
                                      CInt(pr_canvas.Left), CInt(pr_canvas.Height * j / Me.pr_max_Value_count))

                    maxTextBorder.Offset(0, CInt(pr_canvas.Height / pr_max_Value_count))
                    j += Me.pr_xAxisLabelingStepping
                End While

            Case DiagramOrientation.Vertical
                Debug.Print("XAxisLabelingStepping: " & Me.pr_xAxisLabelingStepping & ", MaxValuesCount: " & Me.pr_max_Value_count)
                While j < Me.pr_max_Value_count AndAlso ShowLabelsInGrid
                    ' Ticks sit at W*j/count, so integer rounding happens per tick and does not
                    ' accumulate.
                    gBack.DrawLine(gridPen, CInt(pr_canvas.Width * j / Me.pr_max_Value_count), 0,
                                      CInt(pr_canvas.Width * j / Me.pr_max_Value_count), CInt(pr_canvas.Top))

                    maxTextBorder.Offset(CInt(pr_canvas.Width / pr_max_Value_count), 0)
                    j += Me.pr_xAxisLabelingStepping
                End While

        End Select

        gridPen.Dispose() : gridPen = Nothing
        backFarbe.Dispose() : backFarbe = Nothing
        gridFarbe.Dispose() : gridFarbe = Nothing
        gBack.Dispose() : gBack = Nothing


    End Sub


    ''' <summary>
    ''' Gibt den kleinsten Wert zurück, der die Y-Achse dargestellt wird.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetMinValue() As Double

    End Function

    ''' <summary>
    ''' Gibt den Wert zurück, der an der Y-Achse als Maximalwert angezeigt werden soll.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetMaxValue() As Double

    End Function


    Public Sub UpdateBrush(ByVal brushIndex As Integer)
    End Sub

    ''' <summary>
    ''' Gibt die Werte zurück, die in der X-Achse angezeigt werden, abhängig vom angegebenen Index
    ''' </summary>
    ''' <param name="Index"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetXLabels(ByVal Index As Integer) As String()

    End Function

    ''' <summary>
    ''' Berechnet die Punkte eines Linienzuges, abhängig vom gewählten Diagrammtyp.
    ''' </summary>
    ''' <param name="values">Eine Liste von Werten, die eingezeichnet werden sollen.</param>
    ''' <param name="tmp">Das Array in dem die Punktkoordinaten gespeichert werden.</param>
    ''' <param name="style">Der Liniendiagrammtyp, für den die Punkte bestimmt werden.</param>
    ''' <param name="yFaktor">Der Wert, um den die Positionen skaliert werden sollen.</param>
    ''' <remarks></remarks>
    Private Sub GetScaledPoints(ByRef values As ThreadSafeList(Of Single), ByRef tmp() As Point, ByVal style As DBReportLineStyle, ByVal yFaktor As Double, ByVal customFaktor As Single, ByVal customOffset As Single, ByVal nullwert As Double, ByRef lastValue As Single, Optional ByVal binaryMode As Boolean = False)
    End Sub

    Private Function GetCrosshairXDistance() As Double

    End Function

    ''' <summary>
    ''' Gibt die Anzahl der Werte zurück, die in das Diagramm passen.
    ''' </summary>
    ''' <returns>Die Anzahl der Werte, die in das Diagramm passen</returns>
    ''' <remarks>Abhängig von der Linienanzahl können das unterschiedlich viele Werte sein.</remarks>
    Private Function GetMaxValueCount() As Integer

    End Function

#End Region

#End Region

#Region "Datenstreamsbehandlung"

#Region "Steuerstreamverarbeitung"

    Private Sub GetNewDataFromStream()
    End Sub

#End Region

#Region " DataByMDB "

    ''' <summary>
    ''' Lädt die Messwerte von einem MDB-Rechner, EINE Methode um generische Dateiformate zu verwenden
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub LoadDataMDB(ByVal startIndex As Integer, ByVal recordCount As Integer, ByVal blockSize As Integer)

    End Sub

#End Region

#Region " Printing "
    'Neue Methode, die zwischengelagert wird, damit Scrollen und Drucken gleichzeitig laufen können, ohne Übertragungsfehler.
    Public Sub Print()

    End Sub

    Private Sub PrintDiagram(ByVal sender As Object, ByVal e As PrintPageEventArgs)

    End Sub

    Private Sub PrintTable(ByVal sender As Object, ByVal e As PrintPageEventArgs)

    End Sub


    Private Function GetPrintingHeader() As String

    End Function
#End Region

#Region " DataByVDF "

    ''' <summary>
    ''' Lädt die Messwerte aus einer VDF-Datei, aktuelle Version, orientiert sich an Timestamp
    ''' </summary>
    ''' <param name="startIndex"></param>
    ''' <param name="recordCount"></param>
    ''' <param name="blockSize"></param>
    ''' <remarks></remarks>
    Private Sub LoadDataVDF(ByVal startIndex As Integer, ByVal recordCount As Integer, ByVal blockSize As Integer)

    End Sub


    ''' <summary>
    ''' Gibt die Länge der Arrays für die Messwerte zurück. Dies ist zugleich die maximale Anzahl der Messwerte, die für einen Timestamp geladen werden.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetMaxArrayLength() As Integer

    End Function

#End Region


#Region " DataBySQL "

    Private Function DateTime2String(ByVal Datum_xpd As DateTime) As String

    End Function

    ''' <summary>
    ''' Lädt die Messwerte einer MySQL Datei aus der Datenbank 
    ''' </summary>
    ''' <param name="startIndex">NEU handled Timestamp für den ersten Record oder Nothing, wenn wir keinen timestamp haben</param>
    ''' <param name="recordCount">NEU handled Timestamp für den letzten Record oder Nothing, wenn wir keinen timestamp haben</param>
    ''' <param name="blockSize">Zu ladende Spalten des Messarray</param>
    ''' <remarks></remarks>
    Private Sub LoadDataSQL(ByVal startIndex As Integer, ByVal recordCount As Integer, ByVal blockSize As Integer)


    End Sub
    ''' <summary>
    ''' Liest die lokalen Werte, als das FBFormat verwendet wird 
    ''' </summary>
    ''' <param name="reader">Parameter FB von Mysql Reader in den ReadRecord Daten geschrieben werden sollen/praktisch FB.Mysql_reader</param>
    ''' <param name="blockSize">Länge des Messarry/Anzahl der zu bearbeitenden Spalten </param>
    ''' <remarks></remarks>  
    Private Sub _readRecordsSQL_neu(ByVal reader As Data.Common.DbDataReader, ByVal blockSize As Integer)

    End Sub

    ''' <summary>
    ''' Ließt die Messwerte und updated die Datumsevent-Informationen
    ''' </summary>
    ''' <param name="reader">Parameter FB von Mysql Reader in den ReadRecord Daten geschrieben werden sollen/praktisch FB.Mysql_reader</param>
    ''' <param name="blockSize">Länge des Messarry/Anzahl der zu bearbeitenden Spalten </param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function ReadRecordsSQL(ByVal reader As Data.Common.DbDataReader, ByVal blockSize As Integer) As Integer

    End Function
#End Region


#End Region

#Region "Clear/Reset/Cancel"
    Private Sub ParseHeadersFromString(ByVal line As String)

    End Sub

    Public Sub DeleteOldValues()
    End Sub

    Private Sub ParseDataFromString(ByVal line As String, Optional ByVal LinesNR As Integer = -2)
    End Sub

    Private Sub ParseDataFromString(ByVal lines As Generic.List(Of String), Optional ByVal LinesNR As Integer = -2)
    End Sub

    Private Sub DetectNumericTypes(ByVal line As String)
    End Sub

    Public Sub CancelLoading()
    End Sub

    Public Sub ClearValues()
    End Sub
#End Region

#Region " Invalidate "

    Public Sub ResetMinMax()
    End Sub

    Public Sub Reset()

    End Sub

    ''' <summary>
    ''' Löst einen Invalidate (try) aus
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub OnInvalidate()
        ' Without a GUI context nothing is posted and no repaint happens. The post lets Invalidate
        ' run on the UI thread.
        If pr_GUIContext IsNot Nothing Then
            Dim en As New Thread.Events.DBReportProInvalidateEventArgs(Me.RepositoryID)
            pr_GUIContext.Post(AddressOf DoInvalidate, en)
        End If
    End Sub

    ''' <summary>
    ''' Callback funktion um sicherzustellen, dass Invalidate im richtigen Thread ausgeführt wird.
    ''' </summary>
    ''' <param name="e"></param>
    ''' <param name="sender"></param>
    ''' <remarks></remarks>
    Private Sub DoInvalidate(ByVal sender As Object, ByVal e As EventArgs)
        Dim ep As Thread.Events.DBReportProInvalidateEventArgs = CType(e, Thread.Events.DBReportProInvalidateEventArgs)
        ' The control is looked up by RepositoryID anywhere below the parent and is used only when
        ' exactly one control matches. A control without a parent throws NullReferenceException
        ' here.
        Dim ctrl As Control() = Me.Parent.Controls.Find(ep.RepositoryID, True)
        If ctrl.Length <> 1 Then
            Exit Sub
        End If

        If Not ctrl(0).IsDisposed Then
            ctrl(0).CreateGraphics().Dispose()
            ctrl(0).Invalidate()
        End If

    End Sub

#Region " OnLoading finished "

    ''' <summary>
    ''' Löst das Event "loading finished" im GUI-Thread aus.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub OnLoadingFinished()
        If pr_GUIContext IsNot Nothing Then
            Dim en As New Thread.Events.DBReportProLoadFinishedEventArgs(Me.RepositoryID)
            pr_GUIContext.Post(AddressOf LoadingFinished, en)
        End If
    End Sub

    ''' <summary>
    ''' Callback funktion um sicherzustellen, dass "Loading finished" im richtigen Thread ausgeführt wird.
    ''' </summary>
    ''' <param name="e"></param>
    ''' <param name="sender"></param>
    ''' <remarks></remarks>
    Private Sub LoadingFinished(ByVal sender As Object, ByVal e As EventArgs)
        Dim ep As Thread.Events.DBReportProLoadFinishedEventArgs = CType(e, Thread.Events.DBReportProLoadFinishedEventArgs)
        Dim ctrl As Control() = Me.Parent.Controls.Find(ep.RepositoryID, True)
        If ctrl.Length <> 1 Then
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Löst das Event "loading finished" im GUI-Thread aus und Invalidiert, um Redraw zu erzwingen.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub OnLoadingFinishedInvalidate()
        If pr_GUIContext IsNot Nothing Then
            Dim en As New Thread.Events.DBReportProLoadFinishedInvalidateEventArgs(Me.RepositoryID)
            pr_GUIContext.Post(AddressOf LoadingFinishedInvalidate, en)
        End If
    End Sub

    ''' <summary>
    ''' Callback funktion um sicherzustellen, dass "Loading finished" im richtigen Thread ausgeführt wird.
    ''' </summary>
    ''' <param name="e"></param>
    ''' <param name="sender"></param>
    ''' <remarks></remarks>
    Private Sub LoadingFinishedInvalidate(ByVal sender As Object, ByVal e As EventArgs)
        Dim ep As Thread.Events.DBReportProLoadFinishedInvalidateEventArgs = CType(e, Thread.Events.DBReportProLoadFinishedInvalidateEventArgs)
        Dim ctrl As Control() = Me.Parent.Controls.Find(ep.RepositoryID, True)
        If ctrl.Length <> 1 Then
            Exit Sub
        End If

    End Sub
    Private Sub BeginLoading()
        ' A second start is ignored while a load is counted, so callers set pr_loading themselves
        ' first.
        If _loadCount > 0 Then
            Return
        End If


    End Sub

#End Region

#Region "Table Thread updates"
    ''' <summary>
    ''' Löst das Event "loading finished" im GUI-Thread aus.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub OnTableBeginUpdate()

    End Sub

    ''' <summary>
    ''' Callback funktion um sicherzustellen, dass BeginUpdate im richtigen Thread ausgeführt wird.
    ''' </summary>
    ''' <param name="e"></param>
    ''' <param name="sender"></param>
    ''' <remarks></remarks>
    Private Sub TableBeginUpdate(ByVal sender As Object, ByVal e As EventArgs)

    End Sub

    ''' <summary>
    ''' Löst das Event "loading finished" im GUI-Thread aus.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub OnTableEndUpdate()
    End Sub

    ''' <summary>
    ''' Callback funktion um sicherzustellen, dass BeginUpdate im richtigen Thread ausgeführt wird.
    ''' </summary>
    ''' <param name="e"></param>
    ''' <param name="sender"></param>
    ''' <remarks></remarks>
    Private Sub TableEndUpdate(ByVal sender As Object, ByVal e As EventArgs)
        Dim ep As Thread.Events.DBReportProTableEndUpdateEventArgs = CType(e, Thread.Events.DBReportProTableEndUpdateEventArgs)
        Dim ctrl As Control() = Me.Parent.Controls.Find(ep.RepositoryID, True)
    End Sub

    ''' <summary>
    ''' Löst das Event "loading finished" im GUI-Thread aus.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub OnClearTable()
    End Sub

    ''' <summary>
    ''' Callback funktion um sicherzustellen, dass BeginUpdate im richtigen Thread ausgeführt wird.
    ''' </summary>
    ''' <param name="e"></param>
    ''' <param name="sender"></param>
    ''' <remarks></remarks>
    Private Sub ClearTable(ByVal sender As Object, ByVal e As EventArgs)

    End Sub

    Private Sub OnClearTableItems()
    End Sub

    Private Sub ClearTableItems(ByVal sender As Object, ByVal e As EventArgs)
    End Sub

    Private Sub OnSetTableHeaders()
    End Sub

    Private Sub SetTableHeaders(ByVal sender As Object, ByVal e As EventArgs)

    End Sub

    Private Sub OnSetTableVirtualListSize()
    End Sub

    Private Sub SetTableVirtualListSize(ByVal sender As Object, ByVal e As EventArgs)

    End Sub

    Private Sub OnTableEnsureLastItemVisible()
    End Sub

    Private Sub TableEnsureLastItemVisible(ByVal sender As Object, ByVal e As EventArgs)

    End Sub

#End Region

#End Region

#Region " Soft/Startbuttons "

    Public Sub EXTERN_KeyPress(ByVal KeyCode As String, Optional ByVal Modifiers As String = "")
        Dim ke As KeyEventArgs = Keyfunktions.getKeyEventArgs(KeyCode, Modifiers)

        ' Only a key-down is forwarded; no key-up follows.
        ProcessKeyDown(ke.Modifiers, ke.KeyCode)
    End Sub

    Public Function ProcessKeyUp(ByVal modifiers As Keys, ByVal keycode As Keys) As Boolean

        Return False
    End Function

    Public Sub ProcessKeyDown(ByVal modifiers As Keys, ByVal keycode As Keys)

    End Sub


    Private Sub DBReportPro_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
    End Sub

    Private Sub DBReportPro_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
    End Sub


#End Region


#Region " Interfaces "

#Region "Einstellungen setzen"

    Public Sub SetOffset(ByVal index As Integer, ByVal offset As Single)
    End Sub


    Public Function GetOffset(ByVal index As Integer) As Single

        Return Nothing
    End Function

    Public Sub SetFactor(ByVal index As Integer, ByVal factor As Single)

    End Sub

    Public Function GetFactor(ByVal index As Integer) As Single

        Return Nothing
    End Function

    Public Sub SetGridWidth(ByVal w As Integer)

    End Sub

    Public Function GetGridWidth() As Integer

        Return Nothing
    End Function

    Public Sub SetGridHeight(ByVal h As Integer)

    End Sub

    Public Function GetGridHeight() As Integer

        Return Nothing
    End Function

    Public Sub SetGridSize(ByVal w As Integer, ByVal h As Integer)

    End Sub

    Public Sub SetXAxisLabelingStepping(ByVal stepping As Integer)

    End Sub

    Public Function GetXAxisLabelingStepping() As Integer

        Return Nothing
    End Function

    Public Sub SetScaleFieldNr(ByVal index As Integer, ByVal fieldNr As Integer)

    End Sub

    Public Function GetScaleFieldNr(ByVal index As Integer) As Integer

        Return Nothing
    End Function

    Public Sub SetXAxisScaleFieldNr(ByVal fieldNr As Integer)

    End Sub

    Public Function GetXAxisScaleFieldNr() As Integer

        Return Nothing
    End Function


    Public Sub SetBackColor(ByVal alpha As Byte, ByVal red As Byte, ByVal green As Byte, ByVal blue As Byte)

    End Sub

    Public Function GetBackColor() As Integer

        Return Nothing
    End Function

    Public Sub SetGridColor(ByVal alpha As Byte, ByVal red As Byte, ByVal green As Byte, ByVal blue As Byte)

    End Sub

    Public Function GetGridColor() As Integer

        Return Nothing
    End Function

#End Region

#Region "Einstellungen auslesen"


    Public Sub SetLineColor(ByVal index As Integer, ByVal alpha As Byte, ByVal red As Byte, ByVal green As Byte, ByVal blue As Byte)

    End Sub

    Public Function GetLineColor(ByVal index As Integer) As Integer

        Return Nothing
    End Function

    Public Sub SetLineMode(ByVal index As Integer, ByVal binary As Boolean)

    End Sub

    Public Function GetLineMode(ByVal index As Integer) As Integer

        Return Nothing
    End Function

    Public Sub SetLineStyle(ByVal index As Integer, ByVal filled As Boolean)

    End Sub

    Public Function GetLineStyle(ByVal index As Integer) As Integer

        Return Nothing
    End Function

    Public Sub SetValueCount(ByVal valueCount As Integer)

    End Sub

    Public Function GetValueCount() As Integer
        Return Nothing
    End Function
#End Region


#Region " Kurven Port anzeigen"
    Public Sub SetLine(ByVal index As Integer, ByVal columnNo As Integer)

    End Sub

    Public Function GetLine(ByVal index As Integer) As Integer

    End Function

    ''' <summary>
    ''' Gibt eine Darstellung eines Wertes an der Stelle der _crosshairIndex-Spalte zurück.
    ''' </summary>
    ''' <param name="lineNo"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetLineValueAtCursorInt(ByVal lineNo As Integer) As Integer

    End Function

    ''' <summary>
    ''' Gibt eine Darstellung eines Wertes an der Stelle der _crosshairIndex-Spalte zurück.
    ''' </summary>
    ''' <param name="lineNo"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetLineValueAtCursorReal(ByVal lineNo As Integer) As Single

        Return Nothing
    End Function


    Public Sub SetLine(ByVal index As Integer, ByVal column As String)

    End Sub


    Public Function GetLineString(ByVal index As Integer) As String

        Return Nothing
    End Function

    Public Sub SetLine(ByVal index As Integer, ByVal gr As Byte, ByVal pv As Byte)

    End Sub


    Public Function GetLinePV(ByVal index As Integer) As String

        Return Nothing
    End Function


#End Region

#Region " X-Axis- Steuerung über Schnittstelle"

    Public Sub SetXAxis(ByVal columnNo As Integer)

    End Sub

    Public Function GetXAxis() As Integer

        Return Nothing
    End Function

    Public Sub SetXAxis(ByVal column As String)

    End Sub

    Public Function GetXAxisString() As String

        Return Nothing
    End Function

    Public Sub SetXAxis(ByVal gr As Byte, ByVal pv As Byte)

    End Sub

    Public Function GetXAxisPV() As String

        Return Nothing
    End Function
#End Region

#Region " neuer LoadFile "


    Public Sub LoadFile(ByVal filename As String, ByVal startRecord As Integer, ByVal endRecord As Integer, Optional ByVal sTrenner As String = ";", Optional ByVal Encoder As Integer = 0)

    End Sub

#End Region

#Region " readyToPrint "
    Public Function readyToPrint() As Boolean

        Return Nothing
    End Function
#End Region

#End Region

End Class
