Public Class MessageFilter
    Implements IMessageFilter

    Public Function PreFilterMessage(ByRef m As System.Windows.Forms.Message) As Boolean Implements System.Windows.Forms.IMessageFilter.PreFilterMessage

        ' False marks no message handled, so each reaches its control.
        Return False

    End Function

End Class
