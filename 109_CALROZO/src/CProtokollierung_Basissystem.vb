' Adds nested types to CProtokollierung. DBDataTypes lists twelve data kinds numbered from zero
' and is the element type of the m_Spaltentypen lists. Dao_FeldTyp groups a field's name, integer
' type, length, number and two flags, and Position pairs an integer Nr with a PVADR.
Partial Public Class CProtokollierung
    Public Enum DBDataTypes
        DB_Double
        DB_Single
        DB_Long
        DB_Byte
        DB_Text
        DB_Date
        DB_Time
        DB_DateTime
        DB_AutoIncrement
        DB_Int16
        DB_Int32
        DB_AutoIncrement_Primary
    End Enum

    Public Structure Dao_FeldTyp
        Dim Name As String
        Dim Type As Integer
        Dim Autoincrement As Boolean
        Dim PRIMARY As Boolean
        Dim Length As Integer
        Dim FeldNR As Integer
    End Structure

    Public Structure Position
        Dim Nr As Integer
        Dim pv As ModGlobal.PVADR
    End Structure
End Class
