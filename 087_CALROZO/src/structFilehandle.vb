''' <summary>
''' Eine von einem Skript geöffnete Datei (CVOK.File_Open, File_ReadBin, File_WriteBin, File_Close).
''' </summary>
Public Structure structFilehandle
    Dim HandleNr As Integer
    Dim Name As String
    Dim Modus As Integer
    Dim Offset As Integer
    Dim Length As Integer
End Structure
