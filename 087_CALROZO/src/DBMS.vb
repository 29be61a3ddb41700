''' <summary>
''' Datenbanksystem einer DBConnection; die Zahl steht so in DBConnections.xml (Element DBMS).
''' </summary>
Public Enum DBMS
    Firebird = 0
    Microsoft_SQL_Server = 1
    MySQL = 2
End Enum
