''' <summary>
''' Plain data record for one diagram line: PVADR addresses for values, value count, limits and
''' status, plus colour, width, type, factor and offset.
''' </summary>
Public Class LDInfo
    Public PVAdresse As ModGlobal.PVADR
    Public PVAnzMW As ModGlobal.PVADR
    Public VGFarbe As Integer
    Public MinAdresse As ModGlobal.PVADR
    Public MaxAdresse As ModGlobal.PVADR
    Public Faktor As Double
    Public Offset As Integer
    Public Linienbreite As Linienbreite
    Public Linientyp As Linientyp
    Public MinWert As Double
    Public MaxWert As Double
    Public AnzMW As Integer
    ''' <summary>
    ''' Both arrays stay Nothing until assigned, since the class has no constructor creating them.
    ''' </summary>
    Public Messwerte As Double()
    Public Messwerte_Kopie As Double()
    Public Abstand As Double
    Public LayerNR As Integer
    Public DatenTypAnzeige As Integer
    Public Orientierung As Integer
    Public FeldNR As Integer
    Public StatusAdresse As ModGlobal.PVADR

End Class
