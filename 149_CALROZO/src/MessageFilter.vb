Public Class MessageFilter
    Implements IMessageFilter

    Public Function PreFilterMessage(ByRef m As System.Windows.Forms.Message) As Boolean Implements System.Windows.Forms.IMessageFilter.PreFilterMessage
        ' Returning True drops every queued message before dispatch, so forms get no input.
        Return True
    End Function
End Class
