''' <summary>
''' Werte von VDF-Variablen (SCRIPTHost.CVDF.StringArray: Array_Save/Array_Load).
''' </summary>
Public Module ModVar
    ''' <summary>
    ''' Die Array-Typen, die in INT_ARRAY liegen (8, 9, 12, 13, 14).
    ''' </summary>
    Public Enum VariablenTyp
        Real159 = 8
        Real189 = 9
        [Char] = 12
        [String] = 13
        Animation = 14
    End Enum

    ''' <summary>
    ''' Kopplung 13: remanente Variable (Vdf_Sav.BIN, VDF_Laden_Remanent).
    ''' </summary>
    Public Enum Kopplung
        remanent = 13
    End Enum
End Module
