Public Class MessageFilter
    Implements IMessageFilter

    Public Function PreFilterMessage(ByRef m As System.Windows.Forms.Message) As Boolean Implements System.Windows.Forms.IMessageFilter.PreFilterMessage

        ' True marks every message handled, so none reaches any control.
        Return True

    End Function

End Class
