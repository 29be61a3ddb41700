''' <summary>
''' Declares data holders with no logic of their own: three integer-backed enumerations nested in
''' VDF, a job record that can point at a tree node, and plain property classes for a license, a
''' link and a device.
''' </summary>
Public Class VDF
    Public Enum VAR_Typ As Integer
        ''' <summary>
        ''' Members take implicit values counting up from 0, so VDFAbsolut is 0 and Array is 8;
        ''' inserting or reordering members shifts these values.
        ''' </summary>
        VDFAbsolut
        Bool
        ByteV
        Int
        DInt
        Real
        StringV
        Word
        Array
    End Enum
    Public Enum Modus As Integer
        Zyklisch
        StartBildbezogen
        Ereignis
        Fifo
        NurSchreiben
        Schreiben1Lesen
        DDE
        BildbezZyklisch
        BildbezZyklischIndex
    End Enum
    Public Enum Intervall As Integer
        ''' <summary>
        ''' Max is 0 and sek1 is 1, because the comment line is not a member; min60 ends at 9.
        ''' </summary>
        Max
        'Zyklische/Bildbezogene Aufträge
        sek1
        sek5
        sek10
        sek30
        min1
        min5
        min10
        min30
        min60

    End Enum
End Class
Public Class Auftrag
    Public Property ID As Integer
    Public Property Zone As String
    Public Property Device As String
    Public Property Arg1 As String
    Public Property Arg2 As String
    ''' <summary>
    ''' Typed against the DevExpress TreeList node class, so this class depends on that library.
    ''' </summary>
    Public Property Node As DevExpress.XtraTreeList.Nodes.TreeListNode
End Class
Public Class LITECOM_REST_License
    Public Property name As String
    Public Property status As Boolean
End Class

Public Class Link
    Public Property rel As String
    Public Property href As String
    Public Property method As String
End Class

Public Class Device

    Public Property id As String
    Public Property address As String
    Public Property type As String
    Public Property subtype As String
    Public Property name As String
    Public Property state As String
    ''' <summary>
    ''' No constructor creates this list, so it stays Nothing until something assigns it.
    ''' </summary>
    Public Property links As List(Of Link)

End Class
