' Keeps one shared timer and one message window, created once on first use of the class.
Option Strict Off
Option Explicit On

Public Class CAsyncMessage

    Protected Shared m_MsgTimer As Timer

    Protected Shared fm As frmMessageWnd

    Shared Sub New()
        m_MsgTimer = New Timer
        fm = New frmMessageWnd
    End Sub

    Shared Sub Show(Message As String)

    End Sub

End Class
