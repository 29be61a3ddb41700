''' <summary>
''' VariablenTyp einer VDF-Variablen beim SNMP-Server (c_SNMP_Server.Datenzuordnen); 0 bis 8 wie
''' im Projekt-Editor (Absolut, Bool, Byte, INT, DINT, Real, String, Word, Array).
''' </summary>
Public Enum PV_Typ
    VT_ABSOLUT = 0
    VT_BOOLEAN = 1
    VT_BYTE = 2
    VT_INT = 3
    VT_DINT = 4
    VT_REAL = 5
    VT_ASCII = 6
    VT_WORD = 7
    VT_STRUCT = 8
    VT_QUAD = 10
    VT_Double = 11
End Enum
