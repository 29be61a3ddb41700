Public Class MessageFilter : Implements IMessageFilter
    Public Function PreFilterMessage(ByRef m As Windows.Forms.Message) As Boolean Implements Windows.Forms.IMessageFilter.PreFilterMessage
        ' True stops every filtered message here, so no control receives it.
        Return True
    End Function
End Class
