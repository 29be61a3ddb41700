''' <summary>
''' Signing helpers whose routines return Nothing or exit at once, so UnSignData leaves the ByRef
''' Valid flag as the caller set it.
''' </summary>
Module ModSignData
    Public Function UnSignData(ByVal instring As String, ByVal Key As Integer, ByRef Valid As Boolean) As String
        Return Nothing
    End Function

    Public Sub ByteCrypt(ByRef b() As Byte)
        Exit Sub
    End Sub
    Public Function SignData(ByVal instring As String, ByVal Key As Integer) As String
        Return Nothing
    End Function
    Private Function StringReverse(ByVal Instring As String) As String
        Return Nothing
    End Function
End Module
