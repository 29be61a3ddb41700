Imports System

''' <summary>
''' The exception that is thrown when an unsupported communication protocol is opened.
''' </summary>
Public Class ProtocolNotSupportedException
    Inherits Exception
    ''' <summary>
    ''' Creates a new ProtocolNotSupportedException instance with a default error message
    ''' </summary>
    Public Sub New()
        ' InitializeClient throws this default form for any Protocol other than Udp, and its
        ' own catch turns it into a message box instead of letting it propagate.
        MyBase.New("The protocol selected is not supported.")
    End Sub

    ''' <summary>
    ''' Creates a new ProtocolNotSupportedException instance with a custom error message
    ''' </summary>
    ''' <param name="Message">A message that shows what went wrong</param>
    Public Sub New(ByVal Message As String)
        MyBase.New(Message)
    End Sub
End Class
