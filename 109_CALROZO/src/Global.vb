' Keeps program-wide state in one module: a CControl record for screen field definitions, a text
' encoding enum, global flags and strings, lookup hashtables, a symbol cache, and single instances
' of the message system, recipe, logging and user management classes. Module members are shared,
' so every caller reads and writes the same copies.
Imports System.Char
Imports System.Security.Cryptography
Imports CALROZO.ModGlobal
Imports System.Drawing.Imaging
Imports System.Runtime.InteropServices
imports System.threading
Imports System.Text
Imports System.Text.RegularExpressions


Module [Global]
    Public Ver As String
    ''' <summary>
    ''' Plain mutable record with only public fields and no validation, so range checks on
    ''' positions, addresses and limits fall to the code that fills it.
    ''' </summary>
    Public Class CControl
        Public FeldNum As Short 'Integer16
        Public LayerNR As Byte
        Public Effect As Byte
        Public Rounded As Byte
        Public FeldNam As String

        Public Feldtyp As Short
        Public Position1, Position2, Position3, Position4 As Short  'koordinaten

        Public PVADResse As CALROZO.ModGlobal.PVADR  'PVADR: Byte(PVBereich),Byte(will_Gruppe,will_Adresse,wert in ProgByte1,ProgByte2,...)

        Public Adresse1, Adresse2, Adresse3 As Byte
        Public Adresse4 As Short

        Public Formel As String
        Public Nachkomma As Byte

        Public MinAdr1, MinAdr2, MinAdr3 As Byte
        Public MinAdr4 As Short
        Public MaxAdr1, MaxAdr2, MaxAdr3 As Byte
        Public MaxAdr4 As Short

        Public EinFeld, Passwort, Winkel, D3Darst As Byte

        Public MinGrenz1, MinGrenz2, MinGrenz3 As Byte
        Public MinGrenz4 As Short
        Public MaxGrenz1, MaxGrenz2, MaxGrenz3 As Byte
        Public MaxGrenz4 As Short

        Public Status1, Status2, Status3 As Byte
        Public Status4 As Short
        Public FüNull As Byte
        Public Offset As Integer
        Public Aufruf As String
        Public Hotkey As String
        ''' <summary>
        ''' These arrays are declared without a size, so they stay Nothing until code assigns them
        ''' or uses ReDim.
        ''' </summary>
        Public Farbwahl() As Integer
        Public Schrift() As String
        Public TextHöhe() As Byte
        Public TextPara() As Byte
        Public TextVote() As Short
        Public FieldFontEx() As CALROZO.ModGlobal.StructFieldFontEx
        Public Visible As Boolean
        Public BildOffset_GR As Integer
        Public BildOffset_PV As Integer
        Public BildOffset_Array As Integer

        Public ContainerNR As Integer
        Public HauptArrayIndex As Integer
        Public StatusArrayIndex As Integer
        Public MinArrayIndex As Integer
        Public MaxArrayIndex As Integer
        Public MinGWArrayIndex As Integer
        Public MaxGWArrayIndex As Integer

        ' that is not saved and only created during runtime and handled programmatically (for alpha text blocking per button group)
        Public FieldGroupableBlocked As Byte
    End Class

#Region "Hashmode Functions"
    Public GlbMeldesystemHashmode As Boolean
#End Region

#Region "Unterstützende Funktionen"

    ''' <summary>
    ''' Members take the values 0 to 7 in declared order, so Old is 0 and is also the value of an
    ''' unassigned TextEncoder.
    ''' </summary>
    Public Enum TextEncoder
        [Old]
        [Standard]
        [ASCII]
        [Unicode]
        [UTF8]
        [UTF7]
        [UTF32]
        [BigEndianUnicode]
    End Enum

#End Region

#Region "Allgemeine Funktionen"
    Public AbortFill As Boolean
    ''' <summary>
    ''' Unlike Ver, these start as empty strings rather than Nothing.
    ''' </summary>
    Public gStrName As String = ""
    Public gStrAnschrift As String = ""
    Public gStrPLZ As String = ""
    Public gStrOrt As String = ""
    Public htMT As System.Collections.Hashtable = New System.Collections.Hashtable()

    Public FloodFill As System.Type
#End Region
    Public htBN As System.Collections.Hashtable = New System.Collections.Hashtable() ' Hashzuordnung Bildnamen nach Index
    Public OldIniDatei As String
    ''' <summary>
    ''' These New instances are built once, when the module is first accessed, and every caller
    ''' shares them.
    ''' </summary>
    Public MeldeSystem As CMeldeSystem = New CMeldeSystem()
    Public Rezeptur As CRezeptur = New CRezeptur()
    Public Protokollierung As CProtokollierung = New CProtokollierung()
    ''' <summary>
    ''' Sixteen entries, so valid indices run from 0 to 15; being Private, only code in this module
    ''' can reach it.
    ''' </summary>
    Private mQBColors As Int32() = {0, 8388608, 32768, 8421376, 128, 8388736, 32896, 12632256, 8421504, 16711680, 65280, 16776960, 255, 16711935, 65535, 16777215}
    Public BenutzerVerwaltung As CBenutzerVerwaltung = New CBenutzerVerwaltung()


    Public OldBildInBild As Boolean

    'symbol cache
    Public SymbolCACHETable As Hashtable = New Hashtable()
    ''' <summary>
    ''' Kept apart from the Hashtable's own Count; nothing in this module updates it.
    ''' </summary>
    Public SymbolCACHETablesize As Long = 0L
End Module
