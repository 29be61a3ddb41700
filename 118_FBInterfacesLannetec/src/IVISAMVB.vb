''' <summary>
''' Declares helper functions over strings and numbers, plus a few system calls, as instance
''' members. A function block reaches them through the object held in IFB.VISAMVB rather than
''' through shared functions.
''' </summary>
Public Interface IVISAMVB
    'LannetecVB
    Function VBVal(ByVal Wert As String) As Integer
    Function VBHex(ByVal Wert As Integer) As String
    Function VBOct(ByVal Wert As Integer) As String
    Function VBchr(ByVal Wert As Integer) As String
    Function VBFix(ByVal Wert As Single) As Integer
    Function VBTrim(ByVal Wert As String) As String
    Function VBRTrim(ByVal Wert As String) As String
    Function VBLTrim(ByVal Wert As String) As String
    Function VBMid(ByVal Wert As String, ByVal Start As Integer, ByVal Len As Integer) As String

    Function VBRight(ByVal Wert As String, ByVal len As Integer) As String
    Function VBLeft(ByVal Wert As String, ByVal len As Integer) As String
    Function VBLen(ByVal Wert As String) As Integer
    Function VBAsc(ByVal Wert As String) As Byte
    Function VBLcase(ByVal Wert As String) As String
    Function VBUcase(ByVal Wert As String) As String
    Function VBStrRevers(ByVal Wert As String) As String
    Function VBString(ByVal Anzahl As Integer, ByVal Zeichen As String) As String
    Function VBSpace(ByVal Wert As Integer) As String
    Function VBSplit(ByVal Wert As String, ByVal trenner As String) As String()
    Function VBInstr(ByVal Startpos As Integer, ByVal Inhalt As String, ByVal Such As String) As Integer
    ''' <summary>
    ''' Wert defaults to 1, so VBRnd() passes 1.
    ''' </summary>
    Function VBRnd(Optional ByVal Wert As Single = 1) As Single
    Function VBTimer() As Single
    Function VBWeekdayName(ByVal weekday As Integer, Optional ByVal Abbreviate As Boolean = False) As String
    Function VBMonthName(ByVal Month As Integer, Optional ByVal Abbreviate As Boolean = False) As String
    Function VBStrDup(ByVal Number As Integer, ByVal Zeichen As String) As String
    Function VBStrComp(ByVal String1 As String, ByVal String2 As String) As Integer
    Function VBReplace(ByVal Expression_String As String, ByVal Find_String As String, ByVal Replacement_String As String) As String
    Function VBQBColor(ByVal Wert As Integer) As Integer
    Function VBFormat(ByVal Expression As String, ByVal Style As String) As String
    Sub VBBeep()
    Sub VBAppActivate(ByVal TiTel As String)
    ''' <summary>
    ''' Overloaded on String versus Integer, so a number held in a String variable still selects the
    ''' String form.
    ''' </summary>
    Sub VBAppActivate(ByVal PID As Integer)

    'Sprachcodes wie m_LanguageID der Bausteine (031)
    Enum LngCodes
        ''' <summary>
        ''' Uses the same 0 and 1 as IFB.ELanguage German and English, so an FB_LanguageID value
        ''' converts to either enum.
        ''' </summary>
        Deutsch = 0
        English = 1
    End Enum

End Interface
