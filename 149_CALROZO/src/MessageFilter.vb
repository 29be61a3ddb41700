Public Class MessageFilter
    Implements IMessageFilter

    Public Function PreFilterMessage(ByRef m As System.Windows.Forms.Message) As Boolean Implements System.Windows.Forms.IMessageFilter.PreFilterMessage
        ' Returning False lets every queued message pass on to dispatch, so forms get their input.
        Return False
    End Function
End Class
