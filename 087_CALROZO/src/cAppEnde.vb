' A button that is locked and triggered from a process variable. Aktualisieren reads one word: bit
' 0 locks the button and is mirrored into PVWert. A change of bit 1 from 0 to 1 clicks the button,
' but only after the first refresh and only when it is unlocked. While locked, key events and
' clicks are ignored; clicks are also ignored once BeendenFlag is set.
Option Strict Off

Public Class CAppEnde
    Inherits CSchalter

    Private m_Aufruf As Integer
    Private m_bGesperrt As Boolean
    ''' <summary>
    ''' Stays false during the first Aktualisieren, so a bit 1 that is already set at start does not
    ''' click.
    ''' </summary>
    Private m_bInitialized As Boolean = False
    ''' <summary>
    ''' The last seen state of bit 1, used to detect edges.
    ''' </summary>
    Private m_bAufruf As Boolean = False

    Private m_bReboot As Integer = 0

    Public Property Neustart() As Integer
        Get
            Return m_bReboot
        End Get
        Set(ByVal value As Integer)
            m_bReboot = value
        End Set
    End Property

    Protected Overrides Sub OnKeyDown(ByVal e As System.Windows.Forms.KeyEventArgs)
        If m_bGesperrt Then Exit Sub
        MyBase.OnKeyDown(e)
    End Sub

    Protected Overrides Sub OnKeyUp(ByVal e As System.Windows.Forms.KeyEventArgs)
        If m_bGesperrt Then Exit Sub
        MyBase.OnKeyUp(e)
    End Sub


    Public Overrides Sub Aktualisieren()
        Try
            Dim wert As Short
            Dim bit As Byte
            Dim li As Boolean
            Dim m_bGesperrtNeu As Boolean

            wert = LesePVA(PVADResse)
            bit = 0
            m_bGesperrtNeu = IsBit16(wert, bit)

            If (m_bGesperrtNeu = True) Then
                PVWert = 1
            Else
                PVWert = 0
            End If

            If (ValueIsInvalid_Changed) Then Invalidate()

            ' The lock toggles only on a change and is repainted then.
            If m_bGesperrt <> m_bGesperrtNeu Then
                Invalidate()
                m_bGesperrt = Not m_bGesperrt
            End If

            bit = 1
            li = IsBit16(wert, bit)

            ' A change from 0 to 1 clicks; a change from 1 to 0 is only recorded.
            If (li <> m_bAufruf) Then
                m_bAufruf = li
                If m_bInitialized And Not m_bGesperrt And li Then MyBase.OnClick(New System.EventArgs())
            End If

            m_bInitialized = True
        Catch ex As Exception
        End Try
    End Sub

    Protected Overrides Sub OnClick(ByVal e As System.EventArgs)
        If BeendenFlag = True Then Exit Sub

        If m_bGesperrt Then Exit Sub
        MyBase.OnClick(Nothing)
    End Sub

    Protected Overrides Sub OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs)
        ProcessDownEvent(e)
    End Sub

    Protected Overrides Sub OnMouseUp(ByVal e As System.Windows.Forms.MouseEventArgs)
        ProcessUpEvent(e)
    End Sub

    Public Overrides Sub ProcessDownEvent(ByVal e As System.Windows.Forms.MouseEventArgs)
        SetMouseDownStatus()
        If m_bGesperrt = False Then
            bMouseDown = True
            Invalidate()
        End If
    End Sub

    Public Overrides Sub ProcessUpEvent(ByVal e As System.Windows.Forms.MouseEventArgs)
        SetzeSystemEreignisMaustaste(e)

        SetMouseUpStatus()
        If bMouseDown = True Then
            bMouseDown = False
            Invalidate()
            ' A release only ends the pressed look; no click is raised here.
            If Not m_bGesperrt AndAlso IsEnabled() Then
                If ((e.X >= 0)) AndAlso ((e.Y >= 0)) AndAlso ((e.X < Me.Width)) AndAlso ((e.Y < Me.Height)) Then
                End If
            End If
        End If
    End Sub
End Class
