''' <summary>
''' Holds one license entry as a name and a Boolean status.
''' </summary>
Public Class LITECOM_REST_License
    Public Property name As String
    Public Property status As Boolean
End Class
