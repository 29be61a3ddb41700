' Menu buttons built on CSchalter that turn a configured call number into a picture index and
' raise MenüClick with a CMenüKlickEventArgs. CMenü parses Aufruf, where an optional "BIB" prefix
' switches on BildImBild. It raises the event on a click, on a release inside the control through
' ProcessUpEvent and ExtClick, or on a rising edge of bit number 1 in the word polled by
' Aktualisieren. Bit number 0 of the same word drives PVWert and the lock m_bGesperrt, which
' blocks key forwarding, clicks and the pressed state. CMenüSchalter repeats the parsing and index
' mapping without polling or lock.
Imports System.Runtime.InteropServices
Imports System.ComponentModel

Public Class CMenü
    Inherits CSchalter
    ' Busy-Anzeige: ungültige Werte, der Rahmen ist gesperrt
    Private m_bUngültigeWerte As Boolean

    Public Event MenüClick(ByVal sender As CMenü, ByVal e As CMenüKlickEventArgs)

    ''' <summary>
    ''' Configured call number taken from Aufruf, or 0 when the text cannot be converted; OnClick
    ''' and ExtClick derive BildIndex from it.
    ''' </summary>
    Private m_Aufruf As Integer
    ''' <summary>
    ''' Set True by an Aufruf value that starts with BIB in any letter case, or directly through
    ''' BildImBild; the Aufruf setter never sets it back to False.
    ''' </summary>
    Private m_bBildImBild As Boolean = False
    ''' <summary>
    ''' Lock flag. Aktualisieren keeps it equal to the bit number 0 result, and while it is True
    ''' keys, clicks and the pressed state are ignored. A value written through Gesperrt that
    ''' differs from the polled bit is flipped back on the next poll.
    ''' </summary>
    Private m_bGesperrt As Boolean
    ''' <summary>
    ''' Stays False until the first Aktualisieren pass finishes, so a bit number 1 that is already
    ''' set at the first poll does not raise a click.
    ''' </summary>
    Private m_bInitialized As Boolean = False
    ''' <summary>
    ''' Bit number 1 state from the previous poll; Aktualisieren compares against it so that only a
    ''' change from False to True raises a click.
    ''' </summary>
    Private m_bAufruf As Boolean = False               '22.08.2011
    Private m_Bild_Offset_Station As String = ""       '19.210.07
    Private m_Bild_Offset_Datenbereich As String = ""  '19.210.07
    Private m_Bild_Offset_Offset As String = ""        '19.210.07
    Private m_BildinBild_X As Integer = -1             '12.09.2008
    Private m_BildinBild_Y As Integer = -1             '12.09.2008


    Public Property Bild_Offset_Station() As String
        Get
            Return m_Bild_Offset_Station
        End Get
        Set(ByVal Value As String)
            m_Bild_Offset_Station = Value
        End Set
    End Property
    Public Property Bild_Offset_Datenbereich() As String
        Get
            Return m_Bild_Offset_Datenbereich
        End Get
        Set(ByVal Value As String)
            m_Bild_Offset_Datenbereich = Value
        End Set
    End Property
    Public Property Bild_Offset_Offset() As String
        Get
            Return m_Bild_Offset_Offset
        End Get
        Set(ByVal Value As String)
            m_Bild_Offset_Offset = Value
        End Set
    End Property

    Public Property BildinBild_X() As Integer
        Get
            Return m_BildinBild_X
        End Get
        Set(ByVal Value As Integer)
            m_BildinBild_X = Value
        End Set
    End Property
    Public Property BildinBild_Y() As Integer
        Get
            Return m_BildinBild_Y
        End Get
        Set(ByVal Value As Integer)
            m_BildinBild_Y = Value
        End Set
    End Property

    ''' <summary>
    ''' Reads back only the number, so "BIB12" is returned as "12". An empty string leaves both
    ''' fields unchanged. Text that Convert.ToInt32 rejects, such as "abc" or a bare "BIB", stores
    ''' 0, and a BIB prefix still leaves the picture-in-picture flag set.
    ''' </summary>
    Public Property Aufruf() As String
        Get
            Return m_Aufruf.ToString
        End Get
        Set(ByVal value As String)
            If value.Length > 0 Then
                Try
                    If value.ToUpper.StartsWith("BIB") Then
                        ' Removes the three prefix characters whatever their case, e.g. "bib7"
                        ' becomes "7".
                        value = value.Remove(0, 3)
                        m_bBildImBild = True
                    End If
                    m_Aufruf = Convert.ToInt32(value)
                Catch ex As Exception
                    m_Aufruf = 0
                End Try
            End If
        End Set
    End Property

    Public Property BildImBild() As Boolean
        Get
            Return m_bBildImBild
        End Get
        Set(ByVal value As Boolean)
            m_bBildImBild = value
        End Set
    End Property

    Public Property Gesperrt() As Boolean
        Get
            Return m_bGesperrt
        End Get
        Set(ByVal value As Boolean)
            m_bGesperrt = value
        End Set
    End Property

    Protected Overrides Sub OnKeyDown(ByVal e As System.Windows.Forms.KeyEventArgs)
        ' While locked, key events do not reach the base class at all.
        If m_bGesperrt Then Exit Sub
        MyBase.OnKeyDown(e)
    End Sub
    Protected Overrides Sub OnKeyUp(ByVal e As System.Windows.Forms.KeyEventArgs)
        If m_bGesperrt Then Exit Sub
        MyBase.OnKeyUp(e)
    End Sub
    Protected Overrides Sub OnClick(ByVal e As EventArgs)
        If m_bGesperrt Then Exit Sub
        Dim MenüClickEventArgs As CMenüKlickEventArgs = New CMenüKlickEventArgs

        ' -1, -2 and -3 are passed on as they are; every other number is shifted by one, so Aufruf
        ' "0" gives BildIndex 1 and "5" gives 6.
        Select Case m_Aufruf
            Case -1
                MenüClickEventArgs.BildIndex = m_Aufruf
            Case -2
                MenüClickEventArgs.BildIndex = m_Aufruf
            Case -3
                MenüClickEventArgs.BildIndex = m_Aufruf

            Case Else
                MenüClickEventArgs.BildIndex = m_Aufruf + 1
        End Select
        ' Also reached from Aktualisieren with e = Nothing; e is never read here.
        RaiseEvent MenüClick(Me, MenüClickEventArgs)
    End Sub

    'Als Schalter werden die Parameter des Menüs nicht aktualisiert
    Public Overrides Sub Aktualisieren()
        ' An exception in any step below is dropped, and the rest of that poll is skipped,
        ' including marking the control initialised.
        Try
            'Layeraktualisierung?
            If Global.CALROZO.ModGlobal.BinAmLayerAktualisieren Then Exit Sub

            '09.10.2012
            'Wenn die Busy-Anzeige da ist ist der Frame "gesperrt".
            If Me.m_bUngültigeWerte Then Me.Invalidate()

            ' The one 16-bit word returned by LesePVA for PVADResse feeds both the lock state (bit
            ' number 0) and the call trigger (bit number 1).
            Dim wVal As Int16 = LesePVA(PVADResse), bRet As Boolean
            Dim bitNummer As Byte = 0
            bRet = Global.CALROZO.[Global].IsBit16(wVal, bitNummer)
            If bRet Then
                Me.PVWert = 1
            Else
                Me.PVWert = 0
            End If

            ' Flipping the flag gives the same result as assigning bRet, because the two differ
            ' here; a repaint is requested only when the state changes.
            If Me.m_bGesperrt <> bRet Then
                Me.Invalidate()
                Me.m_bGesperrt = Not Me.m_bGesperrt
            End If

            bitNummer = 1
            bRet = Global.CALROZO.[Global].IsBit16(wVal, bitNummer)
            ' Edge detection: polls that read bit number 1 as False, True, True raise one click,
            ' on the second poll. The click fires only if the control is initialised and not
            ' locked by bit number 0 of the same word, which is applied above.
            If bRet <> m_bAufruf Then
                m_bAufruf = bRet
                If m_bInitialized And Not Me.m_bGesperrt And bRet = True Then
                    ' OnClick raises MenüClick with the same index mapping as ExtClick.
                    Me.OnClick(Nothing)
                End If
            End If

            If m_bInitialized = False Then
                m_bInitialized = True
            End If
        Catch
        End Try

    End Sub

    Protected Overrides Sub OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs)
        'Wenn im OnTouch schon ausgewertet, dann zurücksetzen und raus.
        If Me.TouchDownHandled = False Then
            Me.ProcessDownEvent(e)
        Else
            Me.TouchDownHandled = False
        End If
    End Sub
    Protected Overrides Sub OnMouseUp(ByVal e As System.Windows.Forms.MouseEventArgs)
        ' The mouse-up status is recorded before the lock check, so it is updated even while
        ' locked; only the pressed-state reset is skipped.
        ModGlobal.SetzeSystemEreignisMaustaste(e)
        SetMouseUpStatus()

        If m_bGesperrt Then Exit Sub
        bMouseDown = False
        Invalidate()
    End Sub

    'Kernfunktionen des Parentcontrols. Aufrufbereitstellung für OnMouse-Events erfolgt in der Parentklasse.
    Public Overrides Sub ProcessDownEvent(ByVal e As System.Windows.Forms.MouseEventArgs)
        SetMouseDownStatus()

        ' A locked control records the press status but never enters the pressed state, so the
        ' following ProcessUpEvent finds bMouseDown False and raises nothing.
        If m_bGesperrt Then Exit Sub
        bMouseDown = True
        Invalidate()
    End Sub
    Public Overrides Sub ProcessUpEvent(ByVal e As System.Windows.Forms.MouseEventArgs)
        ModGlobal.SetzeSystemEreignisMaustaste(e)
        SetMouseUpStatus()

        If bMouseDown Then
            bMouseDown = False
            Invalidate()
            ' A release outside the client rectangle, e.g. at X = Width, cancels the click. The
            ' lock is checked again here, so a lock set by a poll while the button was held also
            ' cancels it.
            If e.X >= 0 AndAlso e.Y >= 0 AndAlso e.X < Width AndAlso e.Y < Height Then
                If Me.IsEnabled = True AndAlso Not m_bGesperrt Then
                    Me.ExtClick()
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' -1, -2 and -3 pass through unchanged, as in OnClick. This method does not check
    ''' m_bGesperrt itself.
    ''' </summary>
    Public Sub ExtClick()
        Dim MenüClickEventArgs As CMenüKlickEventArgs = Nothing
        Try
            MenüClickEventArgs = New CMenüKlickEventArgs
            If m_Aufruf < -3 Or m_Aufruf > -1 Then MenüClickEventArgs.BildIndex = m_Aufruf + 1 Else MenüClickEventArgs.BildIndex = m_Aufruf
            ' MenüClick handlers that throw do not propagate out of ExtClick; the empty Catch ends
            ' the call.
            RaiseEvent MenüClick(Me, MenüClickEventArgs)
        Catch
        Finally
            MenüClickEventArgs = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' The getter assigns nothing, so it returns the Boolean default False.
    ''' </summary>
    Public Overrides ReadOnly Property Blinken() As Boolean
        Get
            'Als Schalter wird die blinkende Darstellung nicht benötigt.
        End Get
    End Property

End Class

#Region "Baustelle-Menü"

''' <summary>
''' Same Aufruf parsing and index shift as CMenü, without the lock. -1, -2 and -3 pass through
''' unchanged. BildImBild can only be set through the "BIB" prefix.
''' </summary>
Public Class CMenüSchalter
    Inherits CSchalter

    Public Event MenüClick(ByVal sender As CMenüSchalter, ByVal e As CMenüKlickEventArgs)

    Private m_Aufruf As Integer
    Private m_bBildImBild As Boolean = False
    Private m_Bild_Offset_Station As String = ""       '19.210.07
    Private m_Bild_Offset_Datenbereich As String = ""  '19.210.07
    Private m_Bild_Offset_Offset As String = ""        '19.210.07
    Private m_BildinBild_X As Integer = -1             '12.09.2008
    Private m_BildinBild_Y As Integer = -1             '12.09.2008

    Public Property Aufruf() As String
        Get
            Return m_Aufruf.ToString
        End Get
        'Menüaufrufe
        Set(ByVal value As String)
            If value.Length > 0 Then
                Try
                    If value.ToUpper.StartsWith("BIB") Then
                        value = value.Remove(0, 3)
                        m_bBildImBild = True
                    End If
                    m_Aufruf = Convert.ToInt32(value)
                Catch ex As Exception
                    m_Aufruf = 0
                End Try
            End If
        End Set
    End Property

    Public ReadOnly Property BildImBild() As Boolean
        Get
            Return m_bBildImBild
        End Get
    End Property

    Public Property Bild_Offset_Station() As String
        Get
            Return m_Bild_Offset_Station
        End Get
        Set(ByVal Value As String)
            m_Bild_Offset_Station = Value
        End Set
    End Property
    Public Property Bild_Offset_Datenbereich() As String
        Get
            Return m_Bild_Offset_Datenbereich
        End Get
        Set(ByVal Value As String)
            m_Bild_Offset_Datenbereich = Value
        End Set
    End Property
    Public Property Bild_Offset_Offset() As String
        Get
            Return m_Bild_Offset_Offset
        End Get
        Set(ByVal Value As String)
            m_Bild_Offset_Offset = Value
        End Set
    End Property

    Public Property BildinBild_X() As Integer
        Get
            Return m_BildinBild_X
        End Get
        Set(ByVal Value As Integer)
            m_BildinBild_X = Value
        End Set
    End Property
    Public Property BildinBild_Y() As Integer
        Get
            Return m_BildinBild_Y
        End Get
        Set(ByVal Value As Integer)
            m_BildinBild_Y = Value
        End Set
    End Property

    'Overrides --> KeyHandler
    Protected Overrides Sub OnKeyDown(ByVal e As System.Windows.Forms.KeyEventArgs)
        MyBase.OnKeyDown(e)
    End Sub
    Protected Overrides Sub OnKeyUp(ByVal e As System.Windows.Forms.KeyEventArgs)
        MyBase.OnKeyUp(e)
    End Sub
    'Overrides --> Click
    Protected Overrides Sub OnClick(ByVal e As EventArgs)
        Dim MenüClickEventArgs As CMenüKlickEventArgs = New CMenüKlickEventArgs
        If m_Aufruf < -3 Or m_Aufruf > -1 Then MenüClickEventArgs.BildIndex = m_Aufruf + 1 Else MenüClickEventArgs.BildIndex = m_Aufruf
        RaiseEvent MenüClick(Me, MenüClickEventArgs)
    End Sub

    Public Overrides Sub Aktualisieren()
        MyBase.Aktualisieren()
        'SchalterspezifischePollingabfragen die nicht aus Datenstellen resultieren.
    End Sub

    'Ambientzuweisungen --> OnPaint
    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        MyBase.OnPaint(e)
    End Sub

    'Overrides --> Mouse
    Protected Overrides Sub OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs)
        'Wenn im OnTouch schon ausgewertet, dann zurücksetzen und raus.
        If Me.TouchDownHandled = False Then
            Me.ProcessDownEvent(e)
        Else
            Me.TouchDownHandled = False
        End If
    End Sub
    Protected Overrides Sub OnMouseUp(ByVal e As System.Windows.Forms.MouseEventArgs)
        ModGlobal.SetzeSystemEreignisMaustaste(e)
        SetMouseUpStatus()

        ' There is no lock in this class, so every mouse-up clears the pressed state and repaints.
        bMouseDown = False
        Invalidate()
    End Sub

    'Kernfunktion, Verarbeitungsebene des Parent-Controls. OnMouse-Routing erfolgt in die Parentklasse
    Public Overrides Sub ProcessDownEvent(ByVal e As System.Windows.Forms.MouseEventArgs)
        SetMouseDownStatus()

        bMouseDown = True
        Invalidate()
    End Sub
    Public Overrides Sub ProcessUpEvent(ByVal e As System.Windows.Forms.MouseEventArgs)
        ModGlobal.SetzeSystemEreignisMaustaste(e)
        SetMouseUpStatus()

        If bMouseDown Then
            bMouseDown = False
            Invalidate()
            If e.X >= 0 AndAlso e.Y >= 0 AndAlso e.X < Width AndAlso e.Y < Height Then
                If Me.IsEnabled = True Then
                    ' OnClick does not read e and raises MenüClick without a Try, so exceptions
                    ' from handlers propagate back through this method.
                    OnClick(e)
                End If
            End If
        End If
    End Sub

End Class
''' <summary>
''' Event data for MenüClick; BildIndex holds the mapped index, e.g. Aufruf 5 arrives as 6.
''' </summary>
Public Class CMenüKlickEventArgs
    Inherits EventArgs
    Private m_BildIndex As Integer                      'Neue Menüklickinterpretation
    Private m_sender As CMenü   'Neu 2007-08-20 für Handling Bild im Bild
    Public Property BildIndex() As Integer
        Get
            Return m_BildIndex
        End Get
        Set(ByVal Value As Integer)
            m_BildIndex = Value
        End Set
    End Property
    Public Property Sender() As CMenü
        Get
            Return m_sender
        End Get
        Set(ByVal Value As CMenü)
            m_sender = Value
        End Set
    End Property

End Class
#End Region
