' Subclass of CSchalter whose overrides give the keyboard, mouse, click and refresh handlers empty
' bodies, so these calls return without acting.
Imports Schnittstellen
Public Class CAppEnde
    Inherits CSchalter

    Private cycZeit As Integer
    Private MyKeyUp As Boolean
    Private MyHasFocus As Boolean
    Private MyHasKeyboardFocus As Boolean
    Private MouseDownZeit As Integer
    Public Sub New()
        MyBase.New()
    End Sub
    ''' <summary>
    ''' Reads always return 0, and any value assigned is discarded.
    ''' </summary>
    Public Property Neustart() As Integer
        Get
            Return 0
        End Get
        Set(ByVal Value As Integer)
        End Set
    End Property
    ''' <summary>
    ''' No MyBase call is made, so key events stop here instead of reaching CSchalter's handler.
    ''' </summary>
    Protected Overrides Sub OnKeyDown(ByVal e As System.Windows.Forms.KeyEventArgs)
    End Sub
    Protected Overrides Sub OnKeyUp(ByVal e As System.Windows.Forms.KeyEventArgs)
    End Sub
    Public Overrides Sub Aktualisieren()
    End Sub
    Protected Overrides Sub OnClick(ByVal e As System.EventArgs)
    End Sub
    Protected Overrides Sub OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs)

    End Sub
    Protected Overrides Sub OnMouseUp(ByVal e As System.Windows.Forms.MouseEventArgs)
    End Sub
    ''' <summary>
    ''' Like the mouse overrides above, these accept the event and do nothing.
    ''' </summary>
    Public Overrides Sub ProcessDownEvent(ByVal e As System.Windows.Forms.MouseEventArgs)
    End Sub
    Public Overrides Sub ProcessUpEvent(ByVal e As System.Windows.Forms.MouseEventArgs)
    End Sub
End Class
