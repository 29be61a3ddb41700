''' <summary>
''' Array-Typen einer VDF-Variablen, benannt nach Breite und Art der Elemente; Werte wie
''' ModGlobal.VDF_VarTypen (8 bis 18, 10 und 11 sind keine Arrays). 8, 9, 12, 13, 14 liegen als
''' Int16 in INT_ARRAY, 15 und 18 als Double, 17 als Int64, 16 als Text (LoadVDF_Setup).
''' </summary>
Public Enum VdfTypen
    wBit16_Integer_Var = 8
    wBit16_Integer_fix = 9
    wBit8_Byte_Var = 12
    wBit8_Byte_fix = 13
    wBit32_Long_Var = 14
    wBit32_Single_fix = 15
    wBit128_String_fix = 16
    wBit64_INT64_Var = 17
    wBit64_Double_fix = 18
End Enum
