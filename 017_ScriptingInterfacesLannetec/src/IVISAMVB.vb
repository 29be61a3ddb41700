''' <summary>
''' Declares helper functions named after classic VB runtime calls: trimming, slicing, case, search
''' and replace on strings, numeric conversions, random and timer values, weekday and month names,
''' formatting, plus members named VBBeep and VBAppActivate. Parameters and results are plain .NET
''' types. The Optional defaults written here are the ones compiled into calls made through this
''' interface.
''' </summary>
Public Interface IVISAMVB

    Function VBVal(ByVal Wert As String) As Integer
    Function VBHex(ByVal Wert As Integer) As String
    Function VBOct(ByVal Wert As Integer) As String
    Function VBchr(ByVal Wert As Integer) As String
    Function VBFix(ByVal Wert As Single) As Integer
    Function VBTrim(ByVal Wert As String) As String
    Function VBRTrim(ByVal Wert As String) As String
    Function VBLTrim(ByVal Wert As String) As String
    Function VBMid(ByVal Wert As String, ByVal Start As Int32, ByVal Len As Int32) As String
    Function VBRight(ByVal Wert As String, ByVal len As Int32) As String
    Function VBLeft(ByVal Wert As String, ByVal len As Int32) As String
    Function VBLen(ByVal Wert As String) As Int32
    ''' <summary>
    ''' VBAsc returns Byte, so its result is limited to 0..255 whatever the character.
    ''' </summary>
    Function VBAsc(ByVal Wert As String) As Byte
    Function VBLcase(ByVal Wert As String) As String
    Function VBUcase(ByVal Wert As String) As String
    Function VBStrRevers(ByVal Wert As String) As String
    Function VBString(ByVal Anzahl As Int32, ByVal Zeichen As String) As String
    Function VBSpace(ByVal Wert As Int32) As String
    Function VBSplit(ByVal Wert As String, ByVal trenner As String) As String()
    Function VBInstr(ByVal Startpos As Int32, ByVal Inhalt As String, ByVal Such As String) As Int32
    Function VBRnd(Optional ByVal Wert As Single = 1) As Single
    Function VBTimer() As Single

    Function VBWeekdayName(ByVal weekday As Int32, Optional ByVal Abbreviate As Boolean = False) As String
    Function VBMonthName(ByVal Month As Int32, Optional ByVal Abbreviate As Boolean = False) As String

    '    STRDUP()
    Function VBStrDup(ByVal Number As Int32, ByVal Zeichen As String) As String

    '    STRCOMP()
    Function VBStrComp(ByVal String1 As String, ByVal String2 As String) As Int32

    Function VBReplace(ByVal Expression_String As String, ByVal Find_String As String, ByVal Replacement_String As String) As String


    Function VBQBColor(ByVal Wert As Int32) As Integer
    Function VBFormat(ByVal Expression As String, ByVal Style As String) As String


    Sub VBBeep()
    Sub VBAppActivate(ByVal TiTel As String)
    ''' <summary>
    ''' VBAppActivate is overloaded on a String TiTel versus an Int32 PID; VBAppActivate(1234) binds
    ''' the PID form and VBAppActivate("x") the TiTel form.
    ''' </summary>
    Sub VBAppActivate(ByVal PID As Int32)


End Interface
