''' <summary>
''' A CSchalter-derived menu control whose key, mouse, ProcessDownEvent, ProcessUpEvent and
''' Aktualisieren overrides pass straight to the base class, so press and release handling comes
''' entirely from CSchalter. OnClick does not call the base implementation, so the base click path,
''' including raising the Click event, is not run for this control. Blinken, BildImBild and Gesperrt
''' all report True from their getters. The class also declares its own MenüClick event, carrying
''' CMenüKlickEventArgs, and auto-properties for an Aufruf string, picture offset strings and
''' picture-in-picture coordinates.
''' </summary>
Public Class CMenü
    Inherits CSchalter

    Private Shared ablauf_List As New ArrayList


    Public Event MenüClick As MenüClickEventHandler


    ' Local Variables
    Dim m_ButtonState As Integer

    Dim m_pvstyle As Boolean
    Dim m_Gesperrt As Boolean
    Dim m_BildImBild As Boolean
    Dim m_Blinkzustand As Boolean
    ''' <summary>
    ''' Handlers receive the sender and a CMenüKlickEventArgs holding a picture index and the
    ''' sending menu.
    ''' </summary>
    Delegate Sub MenüClickEventHandler(ByVal sender As Object, ByVal Event_e As CMenüKlickEventArgs)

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

    ''' <summary>
    ''' Worked trace: Blinken returns True and Gesperrt returns True, so both conditions pass on
    ''' every click, and then nothing further runs.
    ''' </summary>
    Protected Overrides Sub OnClick(ByVal e As System.EventArgs)

        If MyBase.Blinken Then
            If Me.Gesperrt Then

            End If

        End If
    End Sub


    Public Overrides Sub Aktualisieren()
        MyBase.Aktualisieren()

    End Sub

    Protected Overrides Sub OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseDown(e)
    End Sub
    Public Overrides Sub ProcessDownEvent(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.ProcessDownEvent(e)
    End Sub

    Protected Overrides Sub OnMouseUp(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseUp(e)
    End Sub

    Public Overrides Sub ProcessUpEvent(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.ProcessUpEvent(e)
    End Sub

    Public Sub ExtClick()

    End Sub
    Public Overrides ReadOnly Property Blinken As Boolean
        Get

            Return True
        End Get
    End Property

    Public Property BildImBild() As Boolean
        Get
            Return True
        End Get
        Set(ByVal Value As Boolean)

        End Set
    End Property

    Public Property Gesperrt() As Boolean
        Get
            Return True
        End Get
        Set(ByVal Value As Boolean)

        End Set
    End Property

    ''' <summary>
    ''' Auto-implemented: this string is Nothing until it is assigned.
    ''' </summary>
    Public Property Aufruf() As String

    Public Property Bild_Offset_Station() As String
    Public Property Bild_Offset_Datenbereich() As String
    Public Property Bild_Offset_Offset() As String
    ''' <summary>
    ''' Both picture-in-picture coordinates start at 0 until they are set.
    ''' </summary>
    Public Property BildinBild_X() As Integer
    Public Property BildinBild_Y() As Integer



End Class
