''' <summary>
''' VariablenTyp einer VDF-Variablen, wie ihn die Diagramme lesen (CLinienDiagramm); Werte wie
''' ModGlobal.VDF_VarTypen: 1 Bit, 2 Byte (8 Bit), 3 INT, 4 DINT, 5 Real, 7 Word, 10 Quad, die
''' Arrays 8 bis 18 (Int16-Speicher 8, 9, 12, 13, 14; Double 15, 18; Int64 17; Text 16).
''' </summary>
Public Enum enVariablenTyp
    Bit = 1
    Bool = 2
    INT = 3
    [Long] = 4
    Real = 5
    UINT = 7
    INTArray = 8
    UINTArray = 9
    [ULong] = 10
    RealArray = 12
    ByteArray = 13
    LongArray = 14
    LongRealArray = 15
    LongLong = 16
    Integer64 = 17
    StringArray = 18
End Enum
