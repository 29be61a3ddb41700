''' <summary>
''' Maustasten-Werte, wie sie glbMouseBL/BR/BM und GetMousePos weitergeben (links 1, rechts 2, Mitte 4).
''' </summary>
Public Module MouseButtonConstants
    Public Const vbLeftButton As Integer = 1
    Public Const vbRightButton As Integer = 2
    Public Const vbMiddleButton As Integer = 4
End Module
