' Stand-in for Microsoft.WindowsCE.Forms.InputPanel, the soft input panel (on-screen keyboard) of
' Windows CE, which is not to be had off CE. There is no such panel here: it only keeps the Enabled
' state that 087_CALROZO frmAlpha sets.
Namespace Microsoft.WindowsCE.Forms
    Public Class InputPanel
        Public Property Enabled As Boolean
    End Class
End Namespace
