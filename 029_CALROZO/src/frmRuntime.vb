' Holds the state of one runtime picture window on a Windows Forms form: control lookup tables,
' field lists, integer field indices, off-screen and background bitmaps, two WinForms timers,
' fields for a report thread and the parts of an error message with its time stamp. Permission
' checks are handed on to BenutzerVerwaltung, with one variant that refuses outright whenever that
' module reports a password as necessary. Several queries answer with fixed values:
' StatusLeisteOffset is always 0, and Bildformat, BildImBild, BildVorhanden and IsInLayer always
' report True. Teardown runs through the Dispose override, which releases the timers, both bitmaps
' and the component container before the base form disposes itself.
Imports System
Imports System.ComponentModel
Imports System.Threading
Imports System.Collections
Imports System.Collections.Generic
Imports System.Collections.SortedList
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports System.Drawing.Text
Imports System.Windows.Forms
Imports System.IO
Imports System.Runtime.Serialization.Formatters.Binary
Imports Microsoft.VisualBasic.CollectionBase

Imports Microsoft.VisualBasic
Imports Microsoft.VisualBasic.DateAndTime
Imports Microsoft.ReportingServices
Imports Microsoft.Reporting.WinForms
Imports ModTextReport


Imports Skin

Imports System.Data.OleDb
Imports FirebirdSql.Data.FirebirdClient

Imports System.Runtime.InteropServices


Partial Public Class frmRuntime
    Inherits System.Windows.Forms.Form

#Region " Konstante "

    ''' <summary>
    ''' Always 0, whatever m_statusLeisteOffset holds, so any position computed by adding this
    ''' offset comes out unchanged.
    ''' </summary>
    Public ReadOnly Property StatusLeisteOffset() As Integer
        Get
            Return 0
        End Get
    End Property

#End Region

#Region " Properties "

#Region " AktuellesEingabeFeld "

#Region " Indexumrechnung Eingabe Feldnummer "

    ' rechnet eine Feldnummer in einen Array Index des EingabeFeldliste um
    Public Function EingabeFeldNR2Index(ByVal FeldNR As Integer) As Integer

    End Function   ' Eingabe_Feldnr2Index

    Public Function EingabeFeldIndex2NR(ByVal InX As Integer) As Integer

    End Function ' Eingabe_FeldIndex2Nr

#End Region

    Public Property AktuellesEingabeFeld_FeldNummer() As Integer
        Get

        End Get
        Set(ByVal Wert As Integer)

        End Set
    End Property ' AktuellesEingabefeld

    Public Property AktuellesEingabeFeld() As Integer
        Get

        End Get
        Set(ByVal Value As Integer)
        End Set
    End Property ' AktuellesEingabefeld

#End Region

#Region "PressedFields"
    Public ReadOnly Property PressedFields() As List(Of CSteuerelement)
        Get

        End Get
    End Property

    Public Function AddPressedField(ByVal se As CSteuerelement)

    End Function
    ''' <summary>
    ''' Declared without an As clause, so the return type is Object, and the value handed back is
    ''' always Nothing.
    ''' </summary>
    Public Function RemovePressedField(ByVal se As CSteuerelement)
        Return Nothing
    End Function
#End Region

#End Region

#Region " Tooltipanzeige "

    Public Sub showTooltip(Optional ByVal nr As Integer = -1)

    End Sub ' showTooltip

#End Region

#Region " AddToolTips "
    Private Sub AddToolTips()

    End Sub
#End Region

#Region " Feldinitialisierung "

    ' hier passieren alle Initialisierungen die Bildunabhängig vorgenommen werden.
    Public Sub initStatusBar(ByVal meldungStehtAn As Boolean, ByVal grau As Boolean, ByVal blinken As Boolean)

    End Sub 'initStatusBar

#End Region

#Region "Touch"

    Public Sub EnableAllTouch()

    End Sub

    Public Sub DisableAllTouch()

    End Sub

    Private Sub EnableControlTouch(ByRef AktuellesControl As System.Windows.Forms.Control)

    End Sub
    Private Sub DisableControlTouch(ByRef AktuellesControl As System.Windows.Forms.Control)

    End Sub
#End Region


#Region " Bildindex "

    ' gibt an, die wievillte Bildinstanz dieses Bildes dieses Formular ist.
    ' Ist es das erste Bild (00) ist es das erste Formular mit diesem Bild und BildIndex=0
    Public ReadOnly Property BildIndex() As Integer
        Get

        End Get
    End Property ' BildIndex

#End Region

#Region " Parent Form "

    Public Property ParentForm() As frmRuntime
        Get

        End Get
        Set(ByVal value As frmRuntime)

        End Set
    End Property

#End Region

#Region "Statusleiste"
    Public ReadOnly Property Statusleiste() As cStatusleiste
        Get

        End Get
    End Property

#End Region

#Region "skalafeldliste"
    Public ReadOnly Property SkalaFeldListe() As ArrayList
        Get

        End Get
    End Property 'SkalaFeldliste
#End Region

#Region "Eingabefeldliste"

    'eine Liste mit allen eingabefelder immer auf aktuelles Bild
    Public ReadOnly Property Eingabefeldliste() As SortedList
        Get

        End Get
    End Property

#End Region

#Region "Labelliste"

    Public ReadOnly Property labelliste() As ArrayList
        Get

        End Get
    End Property

#End Region

#Region "HotKeyListe"

    Public ReadOnly Property HotKeyListe() As ArrayList
        Get

        End Get
    End Property

#End Region

#Region "Properties für Bildformat BildImBild"

    ''' <summary>
    ''' Answers True in every case and never reads m_bBildFormat, so callers testing it always take
    ''' their True branch.
    ''' </summary>
    Public ReadOnly Property Bildformat() As Boolean
        Get
            Return True
        End Get
    End Property

    ''' <summary>
    ''' Likewise always True, independent of m_bBildImBild and of the constructor argument
    ''' _BildImBild.
    ''' </summary>
    Public ReadOnly Property BildImBild() As Boolean
        Get
            Return True
        End Get
    End Property

#End Region

#Region " Widget als zweiter Parameter entfernen"

    Private m_bReadOnly As Boolean


#End Region

#Region " KeyStateTimer "

    ''' <summary>
    ''' WithEvents lets methods bind to its Tick event with a Handles clause, and Friend opens it to
    ''' the rest of the assembly; Dispose releases it when the form is torn down.
    ''' </summary>
    Friend WithEvents KeyStateTimer As System.Windows.Forms.Timer
#End Region
#Region "ActivityTimer"

#Region "ActivityTimer"
    ''' <summary>
    ''' Private and WithEvents, so only this form can hook its events; it is also released in
    ''' Dispose.
    ''' </summary>
    Private WithEvents ActivityTimer As System.Windows.Forms.Timer
#End Region

#End Region

#Region " Variablen "
    ''' <summary>
    ''' Maps an integer key to its CControl; a Dictionary rejects a second Add with the same key and
    ''' throws on reading a key that is absent, so lookups should use TryGetValue or ContainsKey.
    ''' </summary>
    Public htCtl As Dictionary(Of Integer, [Global].CControl)
    Public EinmalHintergrundFüllen As Boolean
    Private NoResizeFlag As Boolean
    Private hasTransparentControls As Boolean
    Public m_statusLeisteOffset As Integer
    Public m_statusleiste As cStatusleiste
    Private m_gestureConfiguration As GestureConfiguration
    Private m_gestureStartPoint As System.Drawing.Point
    Private m_gestureEndPoint As System.Drawing.Point
    Private m_lastGestureID As Integer
    Private m_panThreshold As Integer
    Private m_AltesFeld As Integer
    Private m_AktuellesFeldMinimum As Integer
    Private m_AktuellesFeldMaximum As Integer
    ''' <summary>
    ''' Owned by the form: Dispose frees it, so no other object may keep a reference to it for use
    ''' after the form closes.
    ''' </summary>
    Private m_bmpOff As Bitmap
    Private m_pixelBuf As Byte()
    Private m_bBildFormat As Boolean
    Private m_bBildFormatPoint As System.Drawing.Point
    Public m_FormSize As System.Drawing.Size
    Public m_bBildImBild As Boolean
    Public m_ParentForm As frmRuntime
    ''' <summary>
    ''' A non-generic SortedList keeps its entries ordered by key, needs unique, non-null keys that
    ''' can all be compared with one another, and throws when a duplicate key is added.
    ''' </summary>
    Private m_EingabeFeldliste As SortedList
    Private m_SkalaFeldListe As ArrayList
    Public m_iBildIndex As Integer
    Private m_AlteBildNR_Vor_Minimze As Integer
    Private m_iAktuellesFeld As Integer
    Public m_Taster As CTaster
    Private FormFarbschalter_im_Bild As Boolean
    Private Bezeichnung_im_Bild As Boolean
    Private m_pressedFields As List(Of CSteuerelement)
    Private m_labelFieldsWithStatus As List(Of CSteuerelement)
    Private PaintBackgroundFlag As Boolean
    ''' <summary>
    ''' Container for designer components; disposing it in Dispose also disposes every component
    ''' registered with it.
    ''' </summary>
    Private components As System.ComponentModel.IContainer

    Private m_AktuellesEingabeFeld_FeldNummer As Integer
    Private ToolTipControl As System.Windows.Forms.ToolTip

    ''' <summary>
    ''' ArrayList stores items as Object, so each read needs a cast to the element type the caller
    ''' expects.
    ''' </summary>
    Private m_LabelListe As ArrayList
    Private m_HotKeyListe As ArrayList
    Private m_VDFListenEinträge As ArrayList

    Private m_FeldEingabe As EingabeFeldType
    Private m_FeldAlt As EingabeFeldType

    ''' <summary>
    ''' The Graphics inside a PaintEventArgs is valid only while that Paint handler runs, so a
    ''' stored copy must not be drawn on after the handler returns.
    ''' </summary>
    Private m_PaintEventArgs As PaintEventArgs

    ''' <summary>
    ''' Public, yet disposed by this form's Dispose, so a bitmap assigned here passes into the
    ''' form's ownership and must not be disposed by whoever assigned it.
    ''' </summary>
    Public m_Hintergrundbild As Bitmap
    Private m_strLetzterHGBildPfad As String


#Region " Zeichenstift "

    ''' <summary>
    ''' A Graphics object holds a native device context; whoever creates one for this field must
    ''' dispose it and must not use it after its bitmap or control is gone.
    ''' </summary>
    Private m_Graphics As Graphics

#End Region

    ' virtuelles Device Cache.
    Private m_cache As Queue

#Region " Containerfeld "
    Public Container_Collection As ArrayList
    Private Container_NR As Integer
#End Region

#Region " DBREPORT "
    Private BinAmAktualisieren As Boolean
    ''' <summary>
    ''' Code that runs on this thread must not touch controls directly; Windows Forms requires such
    ''' access to be marshalled to the UI thread through Invoke or BeginInvoke.
    ''' </summary>
    Private DBREPORT_Thread As System.Threading.Thread
    Private DBREPORT_Thread_Aufruf As String
    Public DBREPORT_Verriegelung As Boolean
#End Region

    Private BilderstellenFlag As Boolean

#Region " Test "

    Private bEnthältBildFormat As Boolean

#End Region

#Region " Grafische Objekte "

    Private m_analog As CAnalogbalken
    Private m_ffs As CFormFarbschalter

#End Region

#Region " Neue Timer Variablen "
    ''' <summary>
    ''' Dim at class level declares Private fields, so these three counters are visible only inside
    ''' frmRuntime.
    ''' </summary>
    Dim m_iFlag As Integer
    Dim m_iProzent As Integer
    Dim m_iTicks As Integer
#End Region

#Region " Alter EingabeFeldIndex "
    Public OldEingabeFeld As Integer

#End Region

#Region " InputDetection "
    ''' <summary>
    ''' Declared with Dim, so this structure and the seconds counter below are Private to the form.
    ''' </summary>
    Dim m_lii As ModAPIWrapper.LASTINPUTINFO
    Dim m_ActivitySeconds As Integer

#End Region

#Region " Rückmeldegebundene Fehlermeldung"
    ''' <summary>
    ''' Together these five fields hold one error: time stamp, number, source text, message text and
    ''' the frmDBErrorList form that lists such errors.
    ''' </summary>
    Private _timestamp As DateTime
    Private _errorNr As Integer
    Private _errorSource As String
    Private _errorMsg As String
    Private _dbErrorList As frmDBErrorList
#End Region

#End Region

#Region " Konstruktoren "

    Public Sub New()
    End Sub

    Public Sub New(ByVal x As Integer, ByVal y As Integer, ByVal w As Integer, ByVal h As Integer)
    End Sub

    Public Sub New(ByVal _BildImBild As Boolean)
    End Sub

    ''' <summary>
    ''' The disposing flag separates an explicit Dispose call (True) from finalization (False);
    ''' managed objects such as timers and bitmaps are released only on the True path, because
    ''' during finalization they may already have been collected.
    ''' </summary>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            ' Each field is tested for Nothing first, so a form whose timers, bitmaps or component
            ' container were never created can still be disposed without a NullReferenceException.
            If KeyStateTimer IsNot Nothing Then KeyStateTimer.Dispose()
            If ActivityTimer IsNot Nothing Then ActivityTimer.Dispose()
            If m_bmpOff IsNot Nothing Then m_bmpOff.Dispose()
            If m_Hintergrundbild IsNot Nothing Then m_Hintergrundbild.Dispose()
            If components IsNot Nothing Then components.Dispose()
        End If
        ' Runs outside the If, so the base form releases its window handle on both the Dispose
        ' path and the finalizer path.
        MyBase.Dispose(disposing)
    End Sub

    Private Sub InitializeComponent()
    End Sub

#End Region

#Region " Formularereignisse "

    Private Sub frmRuntime_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs)
    End Sub

    Private Sub frmRuntime_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
    End Sub

    Private Sub frmRuntime_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
    End Sub

    Private Sub frmRuntime_Load(ByVal sender As Object, ByVal e As System.EventArgs)
    End Sub

    Public Sub AddEventHandler()
    End Sub

    Public Sub GetProtokollbilder()
    End Sub

#End Region

#Region " Felder hinzufügen "

    ''' <summary>
    ''' Every function in this region returns Nothing for any input, so a caller must test the
    ''' result for Nothing before using it as a control, list or text.
    ''' </summary>
    Public Function ProFormatHinzufügen(ByVal ctl As [Global].CControl) As System.Windows.Forms.Control
        Return Nothing
    End Function

    Public Function ContainerListeClear() As Object
        Return Nothing
    End Function

    Public Function ContainerHinzufügen(ByVal ctl As [Global].CControl) As Object
        Return Nothing
    End Function

    Public Function Container_InfoText(ByVal NR As Integer) As String
        Return Nothing
    End Function

    Public Function ChartHinzufügen(ByVal ctl As [Global].CControl, Optional ByVal Protokollfeld As Boolean = False) As System.Windows.Forms.Control
        Return Nothing
    End Function

    Public Function LinienDiagrammeHinzufügen(ByVal ctls As ArrayList, Optional ByVal Protokollfeld As Boolean = False) As System.Windows.Forms.Control
        Return Nothing
    End Function

    Private Sub LinienAnimationenHinzufügen(ByVal ctls As ArrayList, Optional ByVal Protokollfeld As Boolean = False)
    End Sub

    Public Function SchalterHinzufügen(ByVal ctl As [Global].CControl, Optional ByVal Protokollfeld As Boolean = False) As System.Windows.Forms.Control
        Return Nothing
    End Function

    Private Function TastentransferHinzufügen(ByVal ctl As [Global].CControl, Optional ByVal Protokollfeld As Boolean = False) As System.Windows.Forms.Control
        Return Nothing
    End Function

    Public Function BitSchalterHinzufügen(ByVal ctl As [Global].CControl, Optional ByVal Protokollfeld As Boolean = False) As System.Windows.Forms.Control
        Return Nothing
    End Function

    Public Function DBReportProHinzufügen(ByVal ctl As [Global].CControl, Optional ByVal Protokollfeld As Boolean = False) As DBReportPro
        Return Nothing
    End Function

    Public Function SkalaHinzufügen(ByVal ctl As [Global].CControl, Optional ByVal Protokollfeld As Boolean = False) As Skala
        Return Nothing
    End Function

    Private Function DBDataProviderHinzufügen(ByVal ctl As [Global].CControl) As System.Windows.Forms.Control
        Return Nothing
    End Function

    Private Function LogViewHinzufügen(ByVal ctl As [Global].CControl) As System.Windows.Forms.Control
        Return Nothing
    End Function

    Public Function SystemfeldHinzufügen(ByVal ctl As [Global].CControl, Optional ByVal Protokollfeld As Boolean = False) As System.Windows.Forms.Control
        Return Nothing
    End Function

    Public Function MediafeldHinzufügen(ByVal ctl As [Global].CControl, Optional ByVal Protokollfeld As Boolean = False) As System.Windows.Forms.Control
        Return Nothing
    End Function

    Public Function TasterHinzufügen(ByVal ctl As [Global].CControl, Optional ByVal Protokollfeld As Boolean = False) As System.Windows.Forms.Control
        Return Nothing
    End Function

    Public Function TimeLineHinzufügen(ByVal ctl As [Global].CControl, Optional ByVal Protokollfeld As Boolean = False) As System.Windows.Forms.Control
        Return Nothing
    End Function

    Public Sub TimeLine_Click(ByVal sender As Object, ByVal e As System.EventArgs)
    End Sub

    Public Sub MSEntwarnung(ByVal Grau As Boolean)
    End Sub

    Public Sub onlineFehler(ByVal Anaus As Boolean)
    End Sub

    Private Function ProtokollBlockHinzuFügen(ByVal ctl As [Global].CControl, Optional ByVal Protokollfeld As Boolean = False) As System.Windows.Forms.Control
        Return Nothing
    End Function

    Public Function DezimalfeldHinzufügen(ByVal ctl As [Global].CControl, Optional ByVal Protokollfeld As Boolean = False) As System.Windows.Forms.Control
        Return Nothing
    End Function

#End Region

#Region " Bildbearbeitung und Aufrufe "

    Public Sub Aktualisieren()
    End Sub

    Public Sub ChangePicture(ByVal Filename As String, ByRef VStatus As Integer)
    End Sub

    Private Sub OnTabVisible(ByVal FeldNr As Integer)
    End Sub

    Private Sub OnAuswahllisteMouseDown(ByVal FeldNr As Integer)
    End Sub

    Public Sub OnBenutzerClick()
    End Sub

    Private Sub OnFüllen(ByVal sender As Object, ByVal e As System.EventArgs)
    End Sub

    Private Sub OnMeldestatistik(ByVal auf As CAufruf)
    End Sub

    Private Sub OnTextReport(ByVal auf As CAufruf)
    End Sub

    Private Sub ThreadedDBReport()
    End Sub

    Private Sub DBREPORT_Bearbeiten()
    End Sub

    Private Sub OnDBReport(ByVal auf As CAufruf)
    End Sub

    Private Sub OnProgrammAufruf(ByVal auf As CAufruf)
    End Sub

    Public Sub TasterClick(ByVal sender As Object, ByVal e As System.EventArgs)
    End Sub

    Public Sub OnASCII_Click(ByVal sender As Object, ByVal e As System.EventArgs)
    End Sub

    Private Sub Zeit_Click(ByVal sender As Object, ByVal e As System.EventArgs)
    End Sub

    Private Sub Datum_Click(ByVal sender As Object, ByVal e As System.EventArgs)
    End Sub

    ''' <summary>
    ''' Returns True for any picture number, including 0 and negative values, so it never stops a
    ''' caller from going on.
    ''' </summary>
    Public Function BildVorhanden(ByVal Bildnr As Integer) As Boolean
        Return True
    End Function

    Public Sub MenüSchalter_Click(ByVal sender As CMenüSchalter, ByVal e As CMenüKlickEventArgs)
    End Sub

    Public Sub ClearMem()
    End Sub

    Public Sub Calling_Picture(ByVal PictureNumber As Integer, Optional ByVal BildInBild As Boolean = False, Optional ByVal X As Integer = -1, Optional ByVal Y As Integer = -1, Optional ByVal Offset_GR As Integer = 0, Optional ByVal Offset_pv As Integer = 0, Optional ByVal Offset_Array As Integer = 0, Optional ByVal Offset_Remote1 As String = "-999", Optional ByVal Offset_Remote2 As String = "-999", Optional ByVal Offset_Remote3 As String = "-999")
    End Sub

    Public Sub Calling_Picture_ALT(ByVal PictureNumber As Integer, Optional ByVal BildInBild As Boolean = False, Optional ByVal X As Integer = -1, Optional ByVal Y As Integer = -1, Optional ByVal Offset_GR As Integer = 0, Optional ByVal Offset_pv As Integer = 0, Optional ByVal Offset_Array As Integer = 0, Optional ByVal Offset_Remote1 As String = "-999", Optional ByVal Offset_Remote2 As String = "-999", Optional ByVal Offset_Remote3 As String = "-999")
    End Sub

    Public Sub Menüfeld_Click(ByVal sender As CMenü, ByVal e As CMenüKlickEventArgs)
    End Sub

    Public Sub Analog_Click(ByVal sender As Object, ByVal e As System.EventArgs)
    End Sub

#End Region

#Region " Berechtigung "

    Private Function PasswortEingeben() As String
        Return Nothing
    End Function

    ''' <summary>
    ''' Passes the number straight to BenutzerVerwaltung.BerechtigungVorhanden and returns its
    ''' answer unchanged; this form adds no checks of its own.
    ''' </summary>
    Public Function BerechtigungVorhanden(ByVal Berechtigung As Integer) As Boolean
        Return BenutzerVerwaltung.BerechtigungVorhanden(Berechtigung)
    End Function

    ''' <summary>
    ''' AndAlso short-circuits: when PasswortNotwendig is True the result is False and
    ''' BerechtigungVorhanden is never called; when it is False the result equals
    ''' BerechtigungVorhanden(Berechtigung). So a right that would require entering a password
    ''' counts as absent here.
    ''' </summary>
    Public Function BerechtigungVorhandenOhneDialog(ByVal Berechtigung As Integer) As Boolean
        Return Not BenutzerVerwaltung.PasswortNotwendig AndAlso BenutzerVerwaltung.BerechtigungVorhanden(Berechtigung)
    End Function

#End Region

#Region " Klickereignisse "

    Public Sub Schalter_Click(ByVal sender As Object, ByVal e As System.EventArgs)
    End Sub

    Public Sub Tastentransfer_Click(ByVal sender As Object, ByVal e As System.EventArgs)
    End Sub

    Public Sub BitSchalter_Click(ByVal sender As Object, ByVal e As System.EventArgs)
    End Sub

    Public Sub Mediafeld_Click(ByVal sender As CMediaFeld, ByVal x As Integer, ByVal y As Integer)
    End Sub

#End Region

#Region " Layer "

    Public Sub AdjustLabelLayerRefreshScript(ByVal Layerwert As Integer)
    End Sub

    Public Sub AdjustLabelLayerRefresh(ByVal Layerwert As Integer)
    End Sub

    ''' <summary>
    ''' LayerFeld is passed ByRef but never assigned, so the caller's byte comes back unchanged, and
    ''' the answer is True for every layer value from 0 to 255.
    ''' </summary>
    Public Function IsInLayer(ByRef LayerFeld As Byte) As Boolean
        Return True
    End Function

    Public Sub AjustLayer(ByVal Layerwert As Integer, ByVal HintergrundbildNeuLaden As Boolean)
    End Sub

    Public Sub ZOrder()
    End Sub

#End Region

#Region " Dezimal und AppEnde "

    Public Sub Dezimal_Click(ByVal sender As Object, ByVal e As System.EventArgs)
    End Sub

    Public Sub AppEnde_Click(ByVal sender As Object, ByVal e As System.EventArgs)
    End Sub

    Public Function AppEndeHinzufügen(ByVal ctl As [Global].CControl, Optional ByVal Protokollfeld As Boolean = False) As System.Windows.Forms.Control
        Return Nothing
    End Function

#End Region

#Region " Bilddatei lesen "

    ''' <summary>
    ''' Returns True without reading ms, so the stream's position stays where the caller left it,
    ''' whatever faktor is.
    ''' </summary>
    Private Function BildMinimieren(ByVal ms As MemoryStream, ByVal faktor As Integer) As Boolean
        Return True
    End Function

    Private Function FeldDateiZuordnen(ByVal ms As MemoryStream, ByVal aFieldFontEx() As ModGlobal.StructFieldFontEx, ByRef tExtData As ModGlobal.ExtData, Optional ByVal Protokollfeld As Boolean = False) As [Global].CControl
        Return Nothing
    End Function

    ''' <summary>
    ''' Two overloads that differ by an offset argument; each returns 0 and leaves the stream's
    ''' position unchanged.
    ''' </summary>
    Private Function Int16Lesen(ByVal ms As MemoryStream) As Integer
        Return 0
    End Function

    Private Function Int16Lesen(ByVal ms As MemoryStream, ByVal offset As Integer) As Integer
        Return 0
    End Function

    ''' <summary>
    ''' Returns 0 for every stream and does not move its position, so a reader that expects this
    ''' call to advance past four bytes will read the same bytes again.
    ''' </summary>
    Private Function Int32Lesen(ByVal ms As MemoryStream) As Integer
        Return 0
    End Function

    Private Function StringLesen(ByVal ms As MemoryStream, ByVal count As Integer) As String
        Return Nothing
    End Function

    Public Function GetPixelData(ByVal Feldnr As Integer) As System.Drawing.Point()
        Return Nothing
    End Function

    Public Function ReadFloodFill() As Byte()
        Return Nothing
    End Function

    Public Sub BildErstellen(ByVal Bildindex As Integer)
    End Sub

    Public Sub BildErstellen_ende(ByVal Bildindex As Integer)
    End Sub

#End Region


End Class ' frmRuntime
