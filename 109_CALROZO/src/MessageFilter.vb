Public Class MessageFilter : Implements IMessageFilter
    Public Function PreFilterMessage(ByRef m As Windows.Forms.Message) As Boolean Implements Windows.Forms.IMessageFilter.PreFilterMessage
        ' False passes every filtered message on, so controls receive it.
        Return False
    End Function
End Class
