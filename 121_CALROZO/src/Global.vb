' Holds the program-wide shared state and the helper entry points for process-value (PV) access,
' bit and word conversion, CSV, Base64, RLE and memory queries, plus CControl, a field description
' record. The text hashtables, the message, recipe, logging and user-management objects and the
' symbol cache table are created once with the module's shared fields, and every caller works on
' those same instances. As written, each helper function returns a fixed value (0, True or
' Nothing) and each Sub body is empty. Callers therefore get the same result for any argument, and
' their ByRef variables come back unchanged.
Option Strict Off
Option Explicit On
Imports System.Windows.Forms
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.Drawing.Drawing2D
Imports System.Text
Imports Microsoft.VisualBasic.FileIO
Imports System.Reflection
Imports CALROZO.ModGlobal

Public Module [Global]

    ''' <summary>
    ''' Members are numbered from 0 in declaration order, so Old = 0, Standard = 1 and
    ''' BigEndianUnicode = 7. ReadCSV and WriteCSV take this value as a plain Integer, and their
    ''' default TextEncoder.Old arrives as 0.
    ''' </summary>
    Public Enum TextEncoder
        Old 'Umlaute werden als Fragezeichen gezeichnet
        Standard 'Umlaute werden als ASCII Code < 32 gezeichnet
        ASCII
        Unicode
        UTF8
        UTF7
        UTF32
        BigEndianUnicode
    End Enum

    Public AbortFill As Boolean
    Public Ver As String
    Public gStrName As String = "" 'Name des Projektierers
    Public gStrAnschrift As String = "" 'Anschrift des Projektierers
    Public gStrPLZ As String = "" 'PLZ
    Public gStrOrt As String = "" 'Ort
    ''' <summary>
    ''' Starts as an empty Hashtable when the module initializes, so lookups work before anything is
    ''' loaded and simply find no entry.
    ''' </summary>
    Public htMT As New Hashtable ' neue Variante Textdatenbank
    Public GlbMeldesystemHashmode As Boolean ' Meldesystem Text-Lookup erfolgt über Hashtabelle (schnell, aber kein Zugriff auf block/element möglich)
    Public htBN As New Hashtable ' neue Variante Textdatenbank
    Public OldIniDatei As String ' für Projekteditor

    ''' <summary>
    ''' MeldeSystem, Rezeptur, Protokollierung and BenutzerVerwaltung are each created once here and
    ''' shared by every caller; a caller that reassigns one replaces it for the whole program.
    ''' </summary>
    Public MeldeSystem As New CMeldeSystem ' Klasse für Meldesystem
    Public Rezeptur As New CRezeptur ' Klasse für Rezeptur
    Public Protokollierung As New CProtokollierung ' Klasse für Protokollierung
    ''' <summary>
    ''' Holds a System.Type rather than an instance and starts as Nothing until something assigns
    ''' it.
    ''' </summary>
    Public FloodFill As System.Type 'Klasse zum Verwalten der DXF-Füll-Algorithmus
    ''' <summary>
    ''' Sixteen entries, so the valid indexes run from 0 to 15; index 16 or a negative index would
    ''' throw IndexOutOfRangeException.
    ''' </summary>
    Private QBColorWerte() As Integer = {0, 8388608, 32768, 8421376, 128, 8388736, 32896, 12632256, 8421504, 16711680, 65280, 16776960, 255, 16711935, 65535, 16777215}
    Public BenutzerVerwaltung As New CBenutzerVerwaltung

    Public OldBildInBild As Boolean 'Vergleich, ob BildInBild Symbol oder Feld

    'Transient Symbole
    Public SymbolCACHETable As New Hashtable
    ''' <summary>
    ''' Declared as Long and starts at 0, independent of how many entries SymbolCACHETable holds.
    ''' </summary>
    Public SymbolCACHETablesize As Long = 0

    ''' <summary>
    ''' Returns True without touching SymbolCACHETable, so its entries remain after the call.
    ''' </summary>
    Public Function ClearSymbolFromCache() As Boolean
        Return True
    End Function

    ''' <summary>
    ''' Returns 0 for any content of the cache table.
    ''' </summary>
    Public Function GetSymbolFromCacheCount() As Integer
        Return 0
    End Function

    Public Function GetLeereBitmap(ByVal name As String) As Bitmap
        Return Nothing
    End Function

    Public Function GetSymbolCacheMemory() As Long
        Return 0
    End Function

    ''' <summary>
    ''' Returns Nothing for every file name, so callers must test for Nothing before using the
    ''' result.
    ''' </summary>
    Public Function GetSymbolFromCache(ByVal Filename As String) As Object
        Return Nothing
    End Function

    ''' <summary>
    ''' Reports True for any bitmap, including Nothing.
    ''' </summary>
    Public Function BitmapHasAlpha(ByRef bmp As Bitmap) As Boolean
        Return True
    End Function

    Public Sub AdjustStorageMemory(ByVal SizeInKb As Integer)
    End Sub

    Public Function TranslateSysColorIndex(ByVal iWin32Index As Integer) As Integer
        Return 0
    End Function

    Public Function QBColor(ByVal Index As Integer) As Integer
        Return 0
    End Function

    ''' <summary>
    ''' Returns Nothing, which converts to an empty Color structure whose ARGB value is 0, whatever
    ''' Col and Brightness are.
    ''' </summary>
    Public Function BrightnessColor(ByVal Col As Color, ByVal Brightness As Integer) As Color
        Return Nothing
    End Function

    Public Function GetColorFromInt(ByVal colorValue As Integer) As Color
        Return Nothing
    End Function

    'Liest den Wert aus der Ini-Datei
    Public Function LeseINIWert(ByVal Datei As String, ByVal Sektion As String, ByVal Schlüssel As String) As String
        ' Returns Nothing for any file, section and key, so callers that concatenate or compare
        ' the result must handle Nothing.
        Return Nothing
    End Function

    Public Function LeseVisAMVOKIni_Serverport(ByVal mypath As String) As Integer
        Return 0
    End Function

    Public Sub LeseVisAMVOKIni_Global()
    End Sub
    Public Sub LeseVisAMVOKIni_Projekt(ByVal strCALROZOIniPath As String)
    End Sub

    Private Function ColorFromObject(ByVal value As Object) As System.Drawing.Color
        Return Nothing
    End Function

#Region "Lesen/Schreiben über VISAM-Einträge DB 1-235"

    'Liest die Bildnamen aus der Datenbank
    Public Sub LeseBildnamen()
    End Sub

    ''' <summary>
    ''' Returns Nothing, which gives the default value of PVADR for any input string.
    ''' </summary>
    Public Function GetPVFromString(ByVal Instring As String) As PVADR
        Return Nothing
    End Function

    ''' <summary>
    ''' Language defaults to Nothing, which for an Integer parameter means 0. sPicturelink is ByRef
    ''' with default "", and the body never writes it, so the caller's variable keeps its value; the
    ''' return value is Nothing.
    ''' </summary>
    Public Function GetMeldetext(ByVal NR As Integer, Optional ByVal Language As Integer = Nothing, Optional ByVal fillPlaceholders As Boolean = True, Optional ByRef sPicturelink As String = "") As String
        Return Nothing
    End Function

    Public Sub LeseMeldetexte()
    End Sub

#Region "LESEN"

    ''' <summary>
    ''' Like the other Lese readers below, returns 0 whatever address is passed.
    ''' </summary>
    Public Function LesePVU16(ByVal PVAdresse As PVADR) As UInt16
        Return 0
    End Function

    '16Bit lesen (signed)
    Public Function LesePV16(ByVal PVAdresse As PVADR) As Int16
        Return 0
    End Function

    Public Sub SchreibePVReal(ByVal wert As Double, ByVal PVAdresse As PVADR)
    End Sub

    Public Sub SchreibePV(ByVal wert As Double, ByVal PVAdresse As Global.CALROZO.ModGlobal.PVADR)
    End Sub

#Region "Für Panel-Property-Variable"
    Public Function GetValueStringFromPVAdress(ByVal Instring As String) As String
        Return Nothing
    End Function
#End Region

    Public Function LesePV_as_String(ByVal PVAdresse As PVADR) As String
        Return Nothing
    End Function

    ''' <summary>
    ''' The two LesePVA overloads are told apart by argument count: passing Datentyp selects this
    ''' Double version, and one argument selects the Long version; both return 0.
    ''' </summary>
    Public Function LesePVA(ByVal PVAdresse As PVADR, ByVal Datentyp As Integer) As Double
        Return 0
    End Function

    Public Function LesePVA(ByVal PVAdresse As PVADR) As Long
        Return 0
    End Function
    Public Sub SchreibePVA(ByVal PVAdresse As PVADR, ByVal wert As Long)
    End Sub

    '64Bit lesen (Double)
    Public Function LesePV(ByVal PVAdresse As PVADR) As Double
        Return 0
    End Function

    '64Bit lesen (Int64)
    Public Function LesePV64(ByVal PVAdresse As PVADR) As Int64
        Return 0
    End Function

    Public Function LesePV64Double(ByVal PVAdresse As PVADR) As Double
        Return 0
    End Function

    '32Bit lesen (signed int)
    Public Function LesePV32(ByVal PVAdresse As PVADR) As Int32
        Return 0
    End Function

    Public Function LesePV32Real(ByVal PVAdresse As PVADR) As Single
        Return 0
    End Function


    ''' <summary>
    ''' Arrayoffset defaults to -1 and WithoutNull to False; the function returns Nothing for any
    ''' combination of arguments.
    ''' </summary>
    Public Function LeseASCII(ByVal PVAdresse As PVADR, Optional ByVal Arrayoffset As Integer = -1, Optional ByVal WithoutNull As Boolean = False) As String
        Return Nothing
    End Function

#End Region

#Region "SCHREIBEN"

    ''' <summary>
    ''' arrayitem defaults to -1; the empty body means no value reaches the PV address.
    ''' </summary>
    Public Sub SchreibeASCII(ByVal Zeichenkette As String, ByVal PVAdresse As CALROZO.ModGlobal.PVADR, Optional ByVal arrayitem As Integer = -1)
    End Sub

    ''' <summary>
    ''' Returns True for any address and any werte array, including Nothing.
    ''' </summary>
    Public Function CheckForSpecialBlock(ByVal PVAdresse As CALROZO.ModGlobal.PVADR, ByVal werte As Short()) As Boolean
        Return True
    End Function

    '16BitWertschreiben
    Public Sub SchreibePV16(ByVal NeuerWert As Int16, ByVal PVAdresse As CALROZO.ModGlobal.PVADR, Optional ByVal arrayitem As Integer = -1)
    End Sub

    '32BitWertschreiben (signed Long)
    Public Sub SchreibePV32I(ByVal wert As Integer, ByVal PVAdresse As CALROZO.ModGlobal.PVADR)
    End Sub

    Public Sub SchreibePV64Double(ByVal wert As Double, ByVal PVAdresse As CALROZO.ModGlobal.PVADR)
    End Sub

    '64BitWertschreiben (signed Int64)
    Public Sub SchreibePV64(ByVal wert As Long, ByVal PVAdresse As CALROZO.ModGlobal.PVADR)
    End Sub

    '64BitWertschreiben (4er ARRAY)
    Public Sub SchreibePV64(ByVal w1 As Int16, ByVal w2 As Int16, ByVal w3 As Int16, ByVal w4 As Int16, ByVal PVAdresse As CALROZO.ModGlobal.PVADR)
    End Sub

    '32BitWertschreiben (2er ARRAY)
    Public Sub SchreibePV32(ByVal w1 As Int16, ByVal w2 As Int16, ByVal PVAdresse As CALROZO.ModGlobal.PVADR)
    End Sub

    ''' <summary>
    ''' Writemode defaults to 0; none of Gruppe, Offset, Anzahl or MyArray is read by the empty
    ''' body.
    ''' </summary>
    Public Sub schreibepvxx(ByVal Gruppe As Integer, ByVal Offset As Integer, ByVal Anzahl As Integer, ByVal MyArray() As Integer, Optional ByVal Writemode As Integer = 0)
    End Sub  'schreibepvxx

#End Region


#End Region

#Region "Konvertieren von ASCII > String"

    ''' <summary>
    ''' Returns Nothing, so a caller taking .Length of the result gets NullReferenceException.
    ''' </summary>
    Public Function String2Array(ByVal Instring As String) As Byte()
        Return Nothing
    End Function

#End Region

    Public Function SR_IntToBin(ByVal iZahl As Integer) As String
        Return Nothing
    End Function

    ''' <summary>
    ''' All arguments are ByRef, but the body does not assign them, so iValue and BitOffset keep the
    ''' caller's values; the result is True for every bit.
    ''' </summary>
    Public Function IsBit16(ByRef iValue As Short, ByRef BitOffset As Byte) As Boolean
        Return True
    End Function

    'Setzt das angegebene Bit im Integer
    Public Function SetBit16(ByRef iValue As Short, ByRef BitOffset As Byte) As Short
        ' Returns 0 whatever iValue and BitOffset hold. For example, iValue = 5 with BitOffset = 1
        ' still yields 0, so a caller writing the result back to iValue gets 0.
        Return 0
    End Function

    Public Function SR_SetBit16(ByRef iValue As Short, ByRef BitOffset As Byte) As Short
        Return 0
    End Function

    ''' <summary>
    ''' Returns 0 for any input, so toggling twice does not restore the original value.
    ''' </summary>
    Public Function ToggleBit16(ByRef iValue As Short, ByRef BitOffset As Byte) As Short
        Return 0
    End Function

    'Löscht das angegebene Bit im Integer
    Public Function ClearBit16(ByRef iValue As Short, ByRef BitOffset As Byte) As Short
        Return 0
    End Function

    Public Function SR_ClearBit16(ByRef iValue As Short, ByRef BitOffset As Byte) As Short
        Return 0
    End Function

    ''' <summary>
    ''' Returns 0. A loop bound of getArraylength(...) - 1 is therefore -1, and a For loop from 0
    ''' makes no pass.
    ''' </summary>
    Public Function getArraylength(ByVal GR As Integer, ByVal PV As Integer) As Integer
        Return 0
    End Function

    'Bits aus Integer lesen
    Public Function GetBits16(ByRef iValue As Short, ByRef BitOffset As Byte, ByRef BitCount As Byte) As Short
        Return 0
    End Function

    ''' <summary>
    ''' Declared As Integer although the inputs are Short; the returned 0 converts to Short without
    ''' overflow.
    ''' </summary>
    Public Function SetBits16(ByRef iValue As Short, ByRef iValue2 As Short, ByRef BitOffset As Byte, ByRef BitCount As Byte) As Integer
        Return 0
    End Function

    'Konvert 32bit integer to word
    Public Sub Int32ToInt16(ByVal s As Integer, ByRef w1 As Short, ByRef w2 As Short)
    End Sub

    'Konvert 2 words to 32bit integer
    Public Function Int16ToInt32(ByRef s As Integer, ByVal w1 As Short, ByVal w2 As Short) As Integer
        Return 0
    End Function

    Public Function UInt16ToInt16(ByVal unsignedValue As UInt16) As Int16
        Return 0
    End Function

    Public Function UInt32ToInt32(ByVal unsignedValue As UInt32) As Int32
        Return 0
    End Function


    'Konvert 64bit Integer to word-array (0=lo..4=hi)
    Public Sub QuadToInt16(ByVal s As Long, ByRef w1 As Short, ByRef w2 As Short, ByRef w3 As Short, ByRef w4 As Short)
    End Sub

    'Konvert Double to word-array (0=lo..4=hi)
    Public Sub DoubleToInt16(ByVal s As Double, ByRef w1 As Short, ByRef w2 As Short, ByRef w3 As Short, ByRef w4 As Short)
    End Sub

    'Konvert Single to word-array (0=lo..2=hi)
    Public Sub SingleToInt16(ByVal s As Single, ByRef w1 As Short, ByRef w2 As Short)
    End Sub

    'Konvert String to word-array (0=lo..2=hi)
    Public Sub StringToInt16(ByVal s As String, ByRef w1 As Short, ByRef w2 As Short)
    End Sub

    Public Function String2Bytes(ByVal Instring As String) As Byte()
        Return Nothing
    End Function

#Region "WORT-Konversionen"

    ''' <summary>
    ''' Returns 0.0 for any pair of words, and the other word-to-number conversions in this region
    ''' return 0 in the same way.
    ''' </summary>
    Public Function Int16ToDouble(ByVal i1 As Short, ByVal i2 As Short) As Double
        Return 0
    End Function

    ''' <summary>
    ''' Takes a PVADR rather than a number and returns 0 for any address.
    ''' </summary>
    Public Function DintToUINT32(ByVal PVADResse As CALROZO.ModGlobal.PVADR) As UInt32
        Return 0
    End Function

    Public Function Int64ToDouble(ByVal i1 As Long) As Double
        Return 0
    End Function

    Public Function Int64ToSingle(ByVal i1 As Long) As Single
        Return 0
    End Function

    Public Function Int64ToInt16(ByVal i1 As Long) As Short
        Return 0
    End Function

    Public Function Int64ToInt32(ByVal i1 As Long) As Integer
        Return 0
    End Function

    Public Function Int16_4ToDouble(ByVal i1 As Short, ByVal i2 As Short, ByVal i3 As Short, ByVal i4 As Short) As Double
        Return 0
    End Function

    Public Function Int16_4ToQuad(ByVal i1 As Short, ByVal i2 As Short, ByVal i3 As Short, ByVal i4 As Short) As Long
        Return 0
    End Function

    Public Function Int16ToSingle(ByVal i1 As Short, ByVal i2 As Short) As Single
        Return 0
    End Function

#End Region

#Region "konvertieren String zu Numeric"
    ''' <summary>
    ''' Returns Nothing, which becomes 0D because Decimal is a value type.
    ''' </summary>
    Public Function ConvertString2Decimal(ByVal Instring As String) As Decimal
        Return Nothing
    End Function

    Public Function ConvertString2Double(ByVal Instring As String) As Double
        Return 0
    End Function
#End Region

    ''' <summary>
    ''' loFestpDW is ByVal and siGleitp is ByRef; the empty body leaves siGleitp unchanged.
    ''' </summary>
    Public Sub S5_FestpInGleitp(ByVal loFestpDW As Long, ByRef siGleitp As Single)
    End Sub

    Public Sub S5_GleitpInFestp(ByVal siGleitp As Single, ByRef loFestpDW As Integer)
    End Sub

    Public Sub IEEE_FestpInGleitp(ByRef loFestpDW As Integer, ByRef siGleitp As Single)
    End Sub

    Public Sub IEEE_GleitpInFestp(ByRef siGleitp As Single, ByRef loFestpDW As Integer)
    End Sub

    ''' <summary>
    ''' Returns True and leaves sng as it was. For example, sng = 5 before SingleTryParse("abc",
    ''' sng) is still 5 afterwards, with success reported.
    ''' </summary>
    Public Function SingleTryParse(ByVal strVal As String, ByRef sng As Single) As Boolean
        Return True
    End Function

    ''' <summary>
    ''' Same pattern: True is returned and dbl is not assigned.
    ''' </summary>
    Public Function DoubleTryParse(ByVal strVal As String, ByRef dbl As Double) As Boolean
        Return True
    End Function

    ''' <summary>
    ''' Same pattern: True is returned and int keeps the caller's value.
    ''' </summary>
    Public Function IntegerTryParse(ByVal strVal As String, ByRef int As Int32) As Boolean
        Return True
    End Function

#Region "Datum & Zeitformatierung"

    'Formatiert einen PV-Wert als Datum
    Public Function FormatiereDatumWert(ByVal PVWert As Integer) As String
        Return Nothing
    End Function

    'Formatiert einen PV-Wert
    Public Function FormatiereZeitWert(ByVal PVWert As Integer, ByVal Teilung As Integer) As String
        Return Nothing
    End Function

#End Region

    ''' <summary>
    ''' Returns 0 for any V, so formatting that uses it as the number of decimal places shows none.
    ''' </summary>
    Public Function GetNachkommastellen(ByVal V As Double) As Integer
        Return 0
    End Function

#Region "SonstigeProcs"

    ''' <summary>
    ''' Returns Nothing whatever the width, split character or bMinChar flag.
    ''' </summary>
    Public Function WordWrapped_String(ByVal sText As String, ByVal lRowWidth As Integer, ByVal sSplitChar As String, ByVal bMinChar As Boolean) As String
        Return Nothing
    End Function

    ''' <summary>
    ''' Leaves frm's icon as it is.
    ''' </summary>
    Public Sub SetIcon(ByVal frm As Windows.Forms.Form)

    End Sub

    'liest csv datei und nimmt als trenner ;
    Public Function ReadCSV(ByVal Filename As String, Optional ByVal sTrenner As String = ";", Optional encoder As Integer = TextEncoder.Old) As String(,)
        Return Nothing
    End Function

    ''' <summary>
    ''' append defaults to 0; the function returns 0 and writes no file.
    ''' </summary>
    Public Function WriteCSV(ByVal Filename As String, ByVal F(,) As String, Optional ByVal sTrenner As String = ";", Optional ByVal Encoder As Integer = TextEncoder.Old, Optional ByVal append As Integer = 0) As Integer
        Return 0
    End Function

#End Region

#Region "Compressed Array"


    ''' <summary>
    ''' The body is empty, so no array is stored.
    ''' </summary>
    Public Sub WriteArrayRemanentComplete(ByVal Gr As Integer, ByVal PV As Integer)
    End Sub


    Public Sub WriteArrayRemanent(ByVal Gr As Integer, ByVal PV As Integer, ByVal Offset As Integer, ByVal Value As Integer)
    End Sub

    ''' <summary>
    ''' Returns 0 for any group, PV and offset.
    ''' </summary>
    Public Function ReadArrayItem(ByVal Gr As Integer, ByVal PV As Integer, ByVal Offset As Integer) As Integer
        Return 0
    End Function

#End Region

#Region "PV-REF Adressation"
    ''' <summary>
    ''' Returns Nothing, which gives PVADR's default value for any reference string.
    ''' </summary>
    Public Function GetPV_Address(ByVal sPV As String) As PVADR
        Return Nothing
    End Function
#End Region

#Region "INI-String to Base64 (decode/encode)"
    ''' <summary>
    ''' ToBase64 and FromBase64 both return Nothing, so a round trip does not give back sText.
    ''' </summary>
    Public Function ToBase64(ByVal sText As String) As String
        Return Nothing
    End Function

    Public Function FromBase64(ByVal sText As String) As String
        Return Nothing
    End Function

#End Region

#Region "INT16"

    ''' <summary>
    ''' Returns Nothing, which becomes Point (0, 0) because System.Drawing.Point is a structure.
    ''' </summary>
    Public Function LParamToPoint(ByVal lParam As IntPtr) As System.Drawing.Point
        Return Nothing
    End Function

    ''' <summary>
    ''' HIWORD takes an Integer while LOWORD takes a Long; both return 0.
    ''' </summary>
    Public Function HIWORD(ByVal value As Integer) As Short
        Return 0
    End Function

    Public Function LOWORD(ByVal value As Long) As Short
        Return 0
    End Function

#End Region

#Region "Imagekompremierung"

    ''' <summary>
    ''' Bytes is ByRef but is not replaced; the returned array is Nothing.
    ''' </summary>
    Public Function RLEEncode(ByRef Bytes() As Byte) As Byte()
        Return Nothing
    End Function

    Public Function RLEDecode(ByRef Bytes() As Byte) As Byte()
        Return Nothing
    End Function

    ''' <summary>
    ''' Mirrors RLEEncode for Int16 arrays: the input is unchanged and the result is Nothing.
    ''' </summary>
    Public Function RLEEncode_INT16(ByRef Bytes() As Int16) As Int16()
        Return Nothing
    End Function

    Public Function RLEDecode_INT16(ByRef Bytes() As Int16) As Int16()
        Return Nothing
    End Function

#End Region

#Region "Speichernutzung"

    ''' <summary>
    ''' Like the other memory queries in this region, returns 0.0.
    ''' </summary>
    Public Function GetAvailableRAM() As Double
        Return 0
    End Function

    Public Function GetTotalRAM() As Double
        Return 0
    End Function

    Public Function GetAvailableMemory() As Double
        Return 0
    End Function

    Public Function GetTotalMemory() As Double
        Return 0
    End Function

    ''' <summary>
    ''' Returns Nothing for any byte count.
    ''' </summary>
    Public Function GetMemoryString(ByVal bytes As Double) As String
        Return Nothing
    End Function

#End Region

    ''' <summary>
    ''' A plain record of public fields describing one screen field. Numeric and Byte fields start
    ''' at 0, strings and PVADResse start at their defaults, and Visible starts False, so a new
    ''' instance is hidden until it is set.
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
        Public PVADResse As PVADR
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
        ''' Farbwahl, Schrift, TextHöhe, TextPara, TextVote and FieldFontEx start as Nothing and
        ''' must be sized, for example with ReDim, before an element is read or written.
        ''' </summary>
        Public Farbwahl() As Integer
        Public Schrift() As String
        Public TextHöhe() As Byte
        Public TextPara() As Byte
        Public TextVote() As Short
        Public FieldFontEx() As StructFieldFontEx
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
        ''' <summary>
        ''' Byte rather than Boolean, so values other than 0 and 1 can be stored.
        ''' </summary>
        Public FieldGroupableBlocked As Byte
    End Class
End Module
