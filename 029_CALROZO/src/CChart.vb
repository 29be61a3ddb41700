''' <summary>
''' Chart control built on CSchalter that exposes its chart style, legend, unit and color settings
''' as properties and owns an off-screen bitmap that it releases when disposed. The chart type is
''' held as a plain Integer that the _CHART_TYP values map onto. Angles in degrees convert to
''' radians through ANGLE_MULTIPLY.
''' </summary>
Public Class CChart
    Inherits CSchalter

    ''' <summary>
    ''' Degrees-to-radians factor (pi/180): 90 degrees times this gives about 1.5708 radians. It is
    ''' a shared, writable field, so changing it affects every instance.
    ''' </summary>
    Public Shared ANGLE_MULTIPLY As Single = 0.017453292F

#Region "Eigenschaften"
    ''' <summary>
    ''' Pie and Ring are the round styles. The other six are bar layouts: two single-bar
    ''' orientations and four direction variants. CHART_TYP is an Integer, so compare it with CInt
    ''' of these members.
    ''' </summary>
    Public Enum _CHART_TYP As Integer
        Pie = 0
        Ring = 1
        Bar_One_Vertical = 2
        Bar_One_Horizontal = 3
        Bar_Bottom_to_Top = 4
        Bar_Top_to_Bottom = 5
        Bar_Left_to_Right = 6
        Bar_Right_to_Left = 7
    End Enum
    Private m_iWinkel As Integer
    Private m_bAktualisieren As Boolean

    Public Property Winkel() As Integer
        Get
            Return m_iWinkel
        End Get
        Set(ByVal value As Integer)
        End Set
    End Property


    ''' <summary>
    ''' Off-screen bitmap owned by this control. Within this class only Dispose releases it.
    ''' </summary>
    Private m_bmpOff As System.Drawing.Bitmap
    Public Property DatenTypAnzeige() As Integer
        Get
            Return pr_DatenTyp
        End Get
        Set(ByVal Value As Integer)
        End Set
    End Property
    Private pr_DatenTyp As Integer

    Public Overridable Property CHART_TYP() As Integer
        Get
            Return pr_CHART_TYP
        End Get
        Set(ByVal Value As Integer)
        End Set
    End Property
    Private pr_CHART_TYP As Integer

    Public Property Grid() As Boolean
        Get
            Return True
        End Get
        Set(ByVal value As Boolean)
        End Set
    End Property
    Private pr_Grid As Boolean

    Public Property Legende() As Integer
        Get
            Return pr_Legende
        End Get
        Set(ByVal value As Integer)
        End Set
    End Property
    Private pr_Legende As Integer

    Public Property Einheit() As String
        Get
            Return pr_Einheit
        End Get
        Set(ByVal value As String)
        End Set
    End Property
    Private pr_Einheit As String

    Public Property Farben() As Color()
        Get
            ' Returns the stored array itself, not a copy, so a caller that changes its elements
            ' changes this control's colors directly.
            Return pr_Farben
        End Get
        Set(ByVal value As Color())
        End Set
    End Property
    Private pr_Farben() As Color

#End Region

#Region "Private Variablen"
    Private MessWerte() As Double
    Private PercentValues() As Double
    Private vdfBCK() As Int16
    Private MaxMessWert As Double
    Private GesamtWert As Double
    Private MesswertAnzahl As Integer
#End Region

    Public Sub New()

    End Sub

    ''' <summary>
    ''' Releases the bitmap only on an explicit dispose, not during finalization, because managed
    ''' objects may already be gone then. Setting the field to Nothing keeps a second Dispose call
    ''' from disposing it twice. The base class is disposed last, after this class's own resources.
    ''' </summary>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso m_bmpOff IsNot Nothing Then
            m_bmpOff.Dispose()
            m_bmpOff = Nothing
        End If
        MyBase.Dispose(disposing)
    End Sub

    Public Overrides Sub Aktualisieren()

    End Sub

    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)

    End Sub

    Public Sub DrawStringRotated(ByRef m_Graphics As Graphics, ByVal strText As String, ByVal X As Integer, ByVal y As Integer, ByVal Vordergrundfarbe As System.Drawing.Color, ByRef fnt As System.Drawing.Font, ByVal angle As Integer)

    End Sub

    Public Function HoleSchriftart() As System.Drawing.Font
        Return Nothing
    End Function

    Public Function HoleErsatzSchriftart() As System.Drawing.Font
        Return Nothing
    End Function

#Region "FillEffect"

    Private Function FillEffectRectangle(ByVal g As Drawing.Graphics, ByVal MyRect As Rectangle, ByVal fCol As Color, ByVal bCol As Color, ByVal e As ModRegion.FieldEffect, ByVal Orientierung As Integer) As Integer
        Return 0
    End Function

    Private Sub FillPie(ByRef gr As Drawing.Graphics, ByVal b As Drawing.Brush, ByVal x As Integer, ByVal y As Integer, ByVal Radius As Integer, ByVal StartGrad As Single, ByVal Zielgrad As Single, Optional ByVal Border As Boolean = False)

    End Sub
    Private Sub FillRingPie(ByRef gr As Drawing.Graphics, ByVal b As Drawing.Brush, ByVal x As Integer, ByVal y As Integer, ByVal Radius As Integer, ByVal StartGrad As Single, ByVal Zielgrad As Single, Optional ByVal Border As Boolean = False)

    End Sub
#End Region

End Class
