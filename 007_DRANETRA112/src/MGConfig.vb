''' <summary>
''' Stores a type code, two area bytes and a text for one entry, and maps the type code to a German
''' label. The public fields stay writable after construction.
''' </summary>
Public Class MGConfig

    Public MGTyp As Byte
    Public SB As Byte
    Public MB As Byte
    Public Text As String

    ''' <summary>
    ''' Text falls back to "-" when omitted.
    ''' </summary>
    Public Sub New(ByVal MGType As Byte, ByVal Sicherungsbereich As Byte, ByVal Meldebereich As Byte, Optional ByVal ParamText As String = "-")
        MGTyp = MGType
        SB = Sicherungsbereich
        MB = Meldebereich
        Text = ParamText
    End Sub

    Public Function getTypText() As String
        Select Case MGTyp
            Case 0
                Return "Einbruch"
            Case 1
                Return "Sabotage"
            Case 2
                Return "Überfall"
            Case 3
                Return "Verschluss"
            Case 4
                Return "Technik"
            Case 5
                Return "Alarm"
            Case 6
                Return "Außer Funktion"
            Case 7
                Return "Totmann"
            ' Codes 8 to 255 land here. For example, MGTyp = 9 returns "-".
            Case Else
                Return "-"
        End Select
    End Function

End Class
