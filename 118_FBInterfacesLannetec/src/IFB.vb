''' <summary>
''' Declares the contract a function block class implements. FB_Init receives input and output
''' arrays of PV_Struct plus an Integer condition, and FB_Execute runs either with no arguments or
''' with those arrays and a ByRef String. Before either call, a caller can size and label the arrays
''' through the Length, Type, Description and Optional properties, which are indexed by position.
''' The other properties report identity, platform needs, timing and licensing, and four settable
''' properties hand the block its IVDF, IVOK, IDEBUG and IVISAMVB objects.
''' </summary>
Public Interface IFB

    ''' <summary>
    ''' A value type: reading an array element into a variable copies every field, so changes to
    ''' that copy do not reach the array and must be written back through the index. Dim fields in a
    ''' Structure are Public, and a fresh instance has Nothing in its Strings and zero in its
    ''' numbers.
    ''' </summary>
    Structure PV_Struct
        Dim GlobalName As String
        Dim VariablenTyp As Byte
        Dim Kopplung As Byte
        Dim StationsNR As Byte
        Dim DatenBereich As Short
        Dim Offset As Short
        Dim Anzahl As Short
        Dim Modus As Byte
        Dim Intervall As Byte
        Dim Vorgabe As Short
        Dim Vorgabe16 As Short
        Dim Vorgabe32 As Integer
        Dim VorgabeReal As Single
        Dim VorgabeString As String
        Dim VorgabeQuad As Long
        Dim VorgabeDouble As Double
        Dim Konstante As String
        Dim GeändertFlag As Boolean
        Dim SchreibenFlag As Boolean
        Dim SchreibenZeitstempel As Long
        Dim Reserve As Short
        Dim Wert As Short
        Dim PV As Integer
        Dim GR As Integer
        Dim RemanentWert As Short
        Dim ValidOnlineValue As Boolean
    End Structure

    ''' <summary>
    ''' No explicit values, so VB numbers the members from 0 in order: VDF_Absolut = 0, VDF_STRING =
    ''' 6, VDF_ARRAY_OF_DOUBLE = 18. All of them fit the Byte VariablenTyp field. Inserting or
    ''' moving a member renumbers every member after it.
    ''' </summary>
    Enum VDF_VarTypen
        VDF_Absolut
        VDF_Boolean
        VDF_Byte
        VDF_Integer
        VDF_DINT
        VDF_REAL
        VDF_STRING
        VDF_WORD
        VDF_ARRAY_OF_INTEGER
        VDF_ARRAY_OF_WORD
        VDF_QUAD
        VDF_DOUBLE
        VDF_ARRAY_OF_BIT
        VDF_ARRAY_OF_BYTE
        VDF_ARRAY_OF_DINT
        VDF_ARRAY_OF_REAL
        VDF_ARRAY_OF_STRING
        VDF_ARRAY_OF_QUAD
        VDF_ARRAY_OF_DOUBLE
    End Enum

    'Aufzählungen, die Bausteine älterer und neuerer Generationen unter IFB nennen (nur die benutzten Werte).
    'Pause wie FB_Paused = -1 (003); Sprache 0 = Deutsch, 1 = Englisch wie m_LanguageID;
    'Parameter optional 0 = nicht optional, 1 = optional, 2 = Konstante (051), ConditionMust alle = -1 (137).
    Enum enumStatus
        Paused = -1
    End Enum

    Enum ELanguage
        German = 0
        English = 1
    End Enum

    Enum OPTIONAL_VALUES
        OPTIONAL__KONSTANTE_OR_ANLAGE = 1
        OPTIONAL__KONSTANTE = 2
    End Enum

    Enum fbenOptional
        fbenOptRequired = 0
        fbenOptOptional = 1
        fbenOptOptional_Constant_allowed = 2
    End Enum

    Enum E_Optional
        NO = 0
        ConstAllowed = 2
    End Enum

    Enum IFB_Parameter_Optional
        Fest = 0
        [Optional] = 1
        Variable = 2
    End Enum

    Enum IFB_Parameter_Must
        MUSS = -1
    End Enum


    'Procedure/Sub/Function Declarations, die an den VDF weitergeleitet werden sollen
    Sub FB_Init(ByRef IN_Parameter() As PV_Struct, ByRef Out_Parameter() As PV_Struct, ByVal Bedingung As Integer)
    Sub FB_Close()
    Function FB_Reset() As Integer
    Function FB_Execute() As Integer
    Function FB_Execute(ByRef IN_Parameter() As PV_Struct, ByRef Out_Parameter() As PV_Struct, ByRef Fehlerstring As String) As Integer
    Function FB_CRC(ByVal Startvalue As String) As String

    ReadOnly Property IN_Parameter_Length() As Integer
    ReadOnly Property Out_Parameter_Length() As Integer
    ''' <summary>
    ''' Default makes fb(i) shorthand for fb.IN_Parameter_Type(i); no other property here is
    ''' Default.
    ''' </summary>
    Default ReadOnly Property IN_Parameter_Type(ByVal Index As Integer) As String
    ReadOnly Property Out_Parameter_Type(ByVal Index As Integer) As String
    ReadOnly Property IN_Parameter_Description(ByVal Index As Integer) As String
    ReadOnly Property Out_Parameter_Description(ByVal Index As Integer) As String
    ''' <summary>
    ''' Returns a plain Integer, so an implementation can return any of the Optional enums above
    ''' after conversion; for example, fbenOptOptional gives 1.
    ''' </summary>
    ReadOnly Property IN_Parameter_Optional(ByVal Index As Integer) As Integer
    ReadOnly Property OUT_Parameter_Optional(ByVal Index As Integer) As Integer

    'Properties, die an den VDF weitergeleitet werden sollen
    'Innerhalb des FB's bei Bedarf anpassen!!!
    ReadOnly Property FB_Description() As String
    Property FB_Name() As String
    Property FB_NR() As Integer
    Property FB_ErrorText() As String

    ReadOnly Property FB_Available_in_CE() As Boolean
    ReadOnly Property FB_Available_in_Win32() As Boolean

    ReadOnly Property FB_64BitNeeded() As Boolean
    ReadOnly Property FB_GUI() As Boolean

    ''' <summary>
    ''' A parameterized property: both reading and assigning need the Form argument, as in
    ''' fb.FB_MainForm(f) = x.
    ''' </summary>
    Property FB_MainForm(ByVal Form As Object) As Object
    Property FB_Condition() As Integer
    ReadOnly Property FB_ConditionMust() As Integer
    Property FB_LanguageID() As Integer

    ReadOnly Property FB_Threaded() As Integer
    Property FB_Paused() As Integer
    Property FB_Timeout() As Integer
    ReadOnly Property FB_RunningTime() As Long

    ReadOnly Property FB_Vendor() As String
    ReadOnly Property FB_Copyright() As String
    ReadOnly Property FB_Version() As String
    ReadOnly Property FB_DateCreated() As String
    ReadOnly Property FB_IsLicensed() As Integer

    Property VDF() As IVDF

    Property CALROZO() As IVOK

    Property DEBUG() As IDEBUG

    Property VISAMVB() As IVISAMVB

End Interface
