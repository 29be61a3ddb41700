' A Windows Forms message filter that blocks no messages.
Imports System.Windows.Forms
Public Class MessageFilter
    Implements IMessageFilter

    Public Function PreFilterMessage(ByRef m As Message) As Boolean Implements IMessageFilter.PreFilterMessage
        ' False lets the message dispatch normally.
        Return False
    End Function
End Class
