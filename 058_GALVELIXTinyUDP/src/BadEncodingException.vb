Imports System

''' <summary>
''' The exception that is thrown when an encoding specified in an application is not found or is invalid.
''' </summary>
Public Class BadEncodingException
    Inherits Exception
    ''' <summary>
    ''' Creates a new BadEncodingException instance with a default error message
    ''' </summary>
    Public Sub New()
        ' The parameterless form always carries this fixed text, so a caller that needs to
        ' name the failing encoding must pass its own message.
        MyBase.New("The encoding type selected is not valid.")
    End Sub

    ''' <summary>
    ''' Creates a new BadEncodingException instance with a custom error message
    ''' </summary>
    ''' <param name="Message">A message that shows what went wrong</param>
    Public Sub New(ByVal Message As String)
        MyBase.New(Message)
    End Sub
End Class
