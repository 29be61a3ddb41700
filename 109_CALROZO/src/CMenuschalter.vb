' A CSchalter-derived menu switch that turns a mouse release into a MenüClick notification.
' ProcessUpEvent lets the base class handle the release first, then raises MenüClick and
' invalidates the control so it repaints. ProcessDownEvent likewise repaints once the base has
' handled the press. OnClick is overridden without calling the base, so the base click handling is
' not run here. The other overrides, including OnPaint, pass straight to CSchalter.
Option Explicit On
Option Strict Off

Public Class CMenüSchalter
    Inherits CSchalter

    Private Shared ablauf_List As New ArrayList

    ' Local Variables
    Dim m_ButtonState As Integer
    Dim m_pvstyle As Boolean
    Dim m_Caption As String
    Dim m_Bild As String
    Dim m_Bild_Down As String
    Dim m_PosX As Integer
    Dim m_PosY As Integer

    Protected Overrides Sub OnKeyDown(ByVal e As System.Windows.Forms.KeyEventArgs)
        MyBase.OnKeyDown(e)
    End Sub
    Protected Overrides Sub OnKeyUp(ByVal e As System.Windows.Forms.KeyEventArgs)
        MyBase.OnKeyUp(e)
    End Sub

    Public Overloads Overrides Sub Aktualisieren()
        MyBase.Aktualisieren()


    End Sub
    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)

        MyBase.OnPaint(e)

    End Sub

    Protected Overrides Sub OnClick(ByVal e As System.EventArgs)

    End Sub

    Protected Overrides Sub OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseDown(e)
    End Sub
    Public Overrides Sub ProcessDownEvent(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.ProcessDownEvent(e)
        ' Queues a repaint only after the base has processed the press, so any state it changed is
        ' what gets drawn.
        Me.Invalidate()
    End Sub

    Protected Overrides Sub OnMouseUp(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseUp(e)
    End Sub

    Public Overrides Sub ProcessUpEvent(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.ProcessUpEvent(e)

        ' Neither property is set, so handlers see BildIndex 0 and Sender Nothing; the control
        ' itself arrives as the handler's sender parameter.
        Dim evt As New CMenüKlickEventArgs

        RaiseEvent MenüClick(Me, evt)

        ' RaiseEvent runs the handlers synchronously, so this repaint reflects whatever they
        ' changed.
        Me.Invalidate()

    End Sub

    Public Event MenüClick As MenüClickEventHandler

    Delegate Sub MenüClickEventHandler(ByVal sender As Object, ByVal Event_e As CMenüKlickEventArgs)

    Public Property Aufruf() As String

    ''' <summary>
    ''' Read-only in this class, and its getter returns True.
    ''' </summary>
    Public ReadOnly Property BildImBild() As Boolean
        Get
            Return True

        End Get
    End Property
    Public Property Bild_Offset_Station() As String
    Public Property Bild_Offset_Datenbereich() As String
    Public Property Bild_Offset_Offset() As String
    Public Property BildinBild_X() As Integer
    Public Property BildinBild_Y() As Integer
End Class
