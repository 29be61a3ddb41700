Partial Public Module ModGlobal
    ''' <summary>
    ''' VariablenTyp einer VDF-Variablen, wo das Programm ihn mit Namen prüft: 6 Text, 8 Array.
    ''' </summary>
    Public Enum VariablenTypen
        ASCII = 6
        Wht_Array = 8
        VT_INTERNES_ARRAY = 8
    End Enum
End Module
