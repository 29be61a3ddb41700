''' <summary>
''' One shared timer and one frmMessageWnd window serve every caller, and the shared constructor
''' creates both once, before Show first runs.
''' </summary>
Public Class CAsyncMessage
    Protected Shared m_MsgTimer As System.Windows.Forms.Timer
    Protected Shared fm As frmMessageWnd

    Shared Sub New()
        m_MsgTimer = New System.Windows.Forms.Timer()
        fm = New frmMessageWnd
    End Sub

    Public Shared Sub Show(ByVal Message As String)

    End Sub

End Class
