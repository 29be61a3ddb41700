' A Windows Forms control built on CSchalter that declares fields for a time line's settings,
' drawing, text labels and mouse input, plus an enum of input modes. The only member that changes
' state is Dispose, which frees the offscreen bitmap and then hands off to the base class. The
' public properties return fixed values and do not store what they are given. The overridden
' paint, mouse and refresh methods, and both event handlers, have empty bodies.
Imports VB = Microsoft.VisualBasic
Imports System.Drawing.Drawing2D
Imports System.Drawing.Text

Public Class CTimeLine
    Inherits CSchalter
    ''' <summary>
    ''' Members carry explicit Integer values 0 to 3, so a mode can be cast to or from the Integer
    ''' kept in m_inputMethod.
    ''' </summary>
    Public Enum TimeLineInputMethod As Integer
        NoInput = 0
        Dialog = 1
        Slider_ohne_Icon = 2
        Slider_mit_Icon = 3
    End Enum
    Private m_iWinkel As Integer
    Private m_bAktualisieren As Boolean
    Private m_geÄndert As Boolean
    ''' <summary>
    ''' Bitmap owned by this control; Dispose is the only code that releases it.
    ''' </summary>
    Private m_bmpOff As Bitmap
    Private pr_Grid As Boolean
    Private pr_ShowActualTime As Boolean
    Private pr_ShowActualTimeNow As Boolean
    Private pr_Legende As Integer
    Private m_inputMethod As Integer
    Private pr_Farben As Color()

    Private m_Texte(,) As String
    Private EingabeX As Integer
    Private EingabeY As Integer
    Private EingabeElement As Integer
    Private EingabeElementValue As Integer
    Private MouseStatus As Integer
    Private m_callOnClick As Boolean
    Private m_mouseEventArgs As MouseEventArgs
    Private Timeline_Times() As Int16
    Private Timeline_Value() As Int16
    Private ZeitStempel As Long
    Private m_TextBezeichnung As Integer
    Private m_MaxSchaltPunkte As Integer
    Private WerkzeugX As Integer
    Private WerkzeugY As Integer
    Private WerkzeugW As Integer
    Private WerkzeugH As Integer
    Public DialogZeigen As Boolean
    Public DialogX As Integer
    Public DialogY As Integer

    Public Property MaxSchaltPunkte() As Integer
        Get
            Return 0
        End Get
        Set(ByVal Value As Integer)
        End Set
    End Property

    Public Property Winkel() As Integer
        Get
            Return 0
        End Get
        Set(ByVal Value As Integer)
        End Set
    End Property
    ''' <summary>
    ''' Uses the Visual Basic function-name return form: assigning to ShowActualTime inside Get sets
    ''' the result, here True on every read.
    ''' </summary>
    Public Property ShowActualTime() As Boolean
        Get
            ShowActualTime = True
        End Get
        Set(ByVal Value As Boolean)
        End Set
    End Property
    Public Property Grid() As Boolean
        Get
            ' Same form as ShowActualTime, so Grid reads True whatever value was assigned.
            Grid = True
        End Get
        Set(ByVal Value As Boolean)
        End Set
    End Property
    Public Property Legende() As Integer
        Get
            Legende = 0
        End Get
        Set(ByVal Value As Integer)
        End Set
    End Property
    Public Property Farben() As Color()
        Get
            Farben = Nothing
        End Get
        Set(ByVal Value As Color())
        End Set
    End Property

    Public Property TextBezeichnung() As Integer
        Get
            TextBezeichnung = 0
        End Get
        Set(ByVal Value As Integer)
        End Set
    End Property
    Public Property Feldtexte() As String(,)
        Get
            Feldtexte = Nothing
        End Get
        Set(ByVal Value As String(,))
        End Set
    End Property
    Public Property InputMethod() As TimeLineInputMethod
        Get
            InputMethod = TimeLineInputMethod.NoInput
        End Get
        Set(ByVal Value As TimeLineInputMethod)
        End Set
    End Property

    ''' <summary>
    ''' Freeing the bitmap only when disposing is True keeps a finalizer-driven call from touching
    ''' another managed object that may already be finalized.
    ''' </summary>
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If m_bmpOff IsNot Nothing Then
                m_bmpOff.Dispose()
                ' Clearing the field means a second Dispose call skips the bitmap instead of
                ' disposing it twice.
                m_bmpOff = Nothing
            End If
        End If
        ' The base class call sits outside the If, so CSchalter gets its cleanup on both the
        ' explicit and the finalizer path.
        MyBase.Dispose(disposing)
    End Sub

    Public Overloads Overrides Sub Aktualisieren()
    End Sub

    Public Sub ShowFormInput(Optional ByVal Arrayitem As Integer = -1, Optional ByVal x As Integer = -1, Optional ByVal y As Integer = -1)
    End Sub

    Protected Overloads Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
    End Sub

    Public Overrides Sub ProcessDownEvent(ByVal e As MouseEventArgs)
    End Sub

    Protected Overloads Overrides Sub OnMouseMove(ByVal e As MouseEventArgs)
    End Sub

    Public Overrides Sub ProcessMoveEvent(ByVal e As MouseEventArgs)
    End Sub

    Private Sub MyLostFocus()
    End Sub
    Public Sub MouseLosgelassen()
    End Sub
    Protected Overloads Overrides Sub OnMouseUp(ByVal e As MouseEventArgs)
    End Sub

    Public Overrides Sub ProcessUpEvent(ByVal e As MouseEventArgs)
    End Sub

    Protected Overloads Overrides Sub OnPaintBackground(ByVal pevent As PaintEventArgs)
    End Sub

    Protected Overloads Overrides Sub OnPaint(ByVal e As PaintEventArgs)
    End Sub

    Public Sub DrawStringRotated(ByRef m_Graphics As Graphics, ByVal strText As String, ByVal X As Integer, ByVal y As Integer, ByVal Vordergrundfarbe As Color, ByRef fnt As Font, ByVal angle As Integer)
    End Sub
    Public Function HoleSchriftart() As Font
        Return Nothing
    End Function

    Private Sub DrawEffect_(ByRef g As Graphics, ByVal effects As Integer, ByVal x0 As Integer, ByVal y0 As Integer, ByVal w As Integer, ByVal h As Integer, ByVal fcol As Color, ByVal bcol As Color)
    End Sub

    Private Function FillEffectRectangle(ByRef g As Graphics, ByRef MyRect As System.Drawing.Rectangle, ByRef fCol As Color, ByRef bCol As Color, ByVal Byrefe As ModRegion.FieldEffect, ByRef Orientierung As Integer) As Integer
        Return 0
    End Function
    Private Function FillEffectRectangle_old(ByVal g As Graphics, ByVal MyRect As System.Drawing.Rectangle, ByVal fCol As Color, ByVal bCol As Color, ByVal e As ModRegion.FieldEffect, ByVal Orientierung As Integer) As Integer
        Return 0
    End Function

    Public Function Sort_Times() As Boolean
        Return True
    End Function
    ''' <summary>
    ''' Attached with Handles to this control's own KeyPress event, so it is connected without
    ''' AddHandler; keys reach it but change nothing.
    ''' </summary>
    Private Sub CTimeLine_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
    End Sub

    ''' <summary>
    ''' Wired to ParentChanged through Handles, so it runs each time the control is added to or
    ''' removed from a container.
    ''' </summary>
    Private Sub CTimeLine_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.ParentChanged
    End Sub
End Class
