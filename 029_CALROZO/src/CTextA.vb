''' <summary>
''' Holds three public strings with no behaviour; callers read and set them directly.
''' </summary>
Public Class CTextA
Public Spra1 As String
Public Spra2 As String
Public Spra3 As String

End Class
