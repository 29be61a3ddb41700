''' <summary>
''' Funktionsbausteine im Projekt (Projekt.FB); 0 = keine.
''' </summary>
Public Enum eFBArt
    no = 0
End Enum
