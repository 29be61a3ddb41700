Public Class MessageFilter
     Implements IMessageFilter

     Public Function PreFilterMessage(ByRef m As System.Windows.Forms.Message) As Boolean Implements IMessageFilter.PreFilterMessage
          ' True discards every message, so no window receives any while registered.
          Return True
     End Function
 End Class
