Public Class MessageFilter
     Implements IMessageFilter

     Public Function PreFilterMessage(ByRef m As System.Windows.Forms.Message) As Boolean Implements IMessageFilter.PreFilterMessage
          ' False passes every message on, so windows receive them while registered.
          Return False
     End Function
 End Class
