' Holds state shared across the whole program: name and address strings, two hashtables, a symbol
' cache, abort and mode flags, and single instances of CMeldeSystem, CRezeptur, CProtokollierung
' and CBenutzerVerwaltung. It also defines a text encoding enum and the CControl field record. No
' methods coordinate these members, so callers read and write them directly.
Imports System.IO.Ports
Imports Dart.Snmp.CF20
Imports System.Threading.Thread
Imports SnmpSharpNet
Imports System.Management

''' <summary>
''' Members of a module are shared and can be used without qualifying them by the module name.
''' </summary>
Public Module [Global]
#Region "InScada Variables"

    Public Ver As String

    ''' <summary>
    ''' These four start as empty strings, so string operations on them never meet Nothing.
    ''' </summary>
    Public gStrName As String = ""
    Public gStrAnschrift As String = ""
    Public gStrPLZ As String = ""
    Public gStrOrt As String = ""

#End Region


    ''' <summary>
    ''' Non-generic hashtables take Object keys and values, so readers must cast what they take out.
    ''' </summary>
    Public htMT As New Hashtable
    Public GlbMeldesystemHashmode As Boolean
    Public htBN As New Hashtable

    Public OldIniDatei As String
    ''' <summary>
    ''' These instances are created when the module is first used, and every caller works on the
    ''' same object.
    ''' </summary>
    Public MeldeSystem As New CMeldeSystem
    Public Rezeptur As New CRezeptur
    Public Protokollierung As New CProtokollierung
    Public FloodFill As Type

    Private qbFarben() As Integer = {0, 8388608, 32768, 8421376, 128, 8388736, 32896, 12632256, 8421504, 16711680, 65280, 16776960, 255, 16711935, 65535, 16777215}

    Public BenutzerVerwaltung As New CBenutzerVerwaltung
#Region "SymbolCache"       'Alle Symbole der Scada und PPS werden nicht mehr von Platte gelesen, sondern aus dem Arbeitsspeicher zur Verfügung gestellt

    Public OldBildInBild As Boolean

    Public SymbolCACHETable As New Hashtable
    ''' <summary>
    ''' This size counter starts at 0 and is kept apart from the table's own Count.
    ''' </summary>
    Public SymbolCACHETablesize As Long = 0

#End Region

#Region "SPS Kommunikation"

    Public AbortFill As Boolean

#End Region

#Region "FileIO"
    ''' <summary>
    ''' The values are explicit, so an integer converts straight to a member; an uninitialised
    ''' variable of this type equals Old.
    ''' </summary>
    Public Enum TextEncoder As Integer
        [Old] = 0
        [Standard] = 1
        [ASCII] = 2
        [Unicode] = 3
        [UTF8] = 4
        [UTF7] = 5
        [UTF32] = 6
        [BigEndianUnicode] = 7
    End Enum

#End Region

    ''' <summary>
    ''' CControl has public fields only and is a reference type, so assigning one variable to
    ''' another shares the same instance.
    ''' </summary>
    Public Class CControl
        Public FeldNum As Short
        Public LayerNR As Byte
        Public Effect As Byte
        Public Rounded As Byte
        Public FeldNam As String
        Public Feldtyp As Short
        Public Position1 As Short
        Public Position2 As Short
        Public Position3 As Short
        Public Position4 As Short
        Public PVADResse As ModGlobal.PVADR
        Public Adresse1 As Byte
        Public Adresse2 As Byte
        Public Adresse3 As Byte
        Public Adresse4 As Short
        Public Formel As String
        Public Nachkomma As Byte
        Public MinAdr1 As Byte
        Public MinAdr2 As Byte
        Public MinAdr3 As Byte
        Public MinAdr4 As Short
        Public MaxAdr1 As Byte
        Public MaxAdr2 As Byte
        Public MaxAdr3 As Byte
        Public MaxAdr4 As Short
        Public EinFeld As Byte
        Public Passwort As Byte
        Public Winkel As Byte
        Public D3Darst As Byte
        Public MinGrenz1 As Byte
        Public MinGrenz2 As Byte
        Public MinGrenz3 As Byte
        Public MinGrenz4 As Short
        Public MaxGrenz1 As Byte
        Public MaxGrenz2 As Byte
        Public MaxGrenz3 As Byte
        Public MaxGrenz4 As Short
        Public Status1 As Byte
        Public Status2 As Byte
        Public Status3 As Byte
        Public Status4 As Short
        Public FüNull As Byte
        Public Offset As Integer
        Public Aufruf As String
        Public Hotkey As String
        ''' <summary>
        ''' Arrays declared without bounds stay Nothing until they are sized.
        ''' </summary>
        Public Farbwahl() As Integer
        Public Schrift() As String
        Public TextHöhe() As Byte
        Public TextPara() As Byte
        Public TextVote() As Short
        Public FieldFontEx() As ModGlobal.StructFieldFontEx
        Public Visible As Boolean
        Public BildOffset_GR As Integer
        Public BildOffset_PV As Integer
        Public BildOffset_Array As Integer
        Public ContainerNR As Integer
        ''' <summary>
        ''' These indices default to 0, which is also a valid index, so 0 alone cannot mark an index
        ''' as unset.
        ''' </summary>
        Public HauptArrayIndex As Integer
        Public StatusArrayIndex As Integer
        Public MinArrayIndex As Integer
        Public MaxArrayIndex As Integer
        Public MinGWArrayIndex As Integer
        Public MaxGWArrayIndex As Integer
        Public FieldGroupableBlocked As Byte
    End Class

End Module
