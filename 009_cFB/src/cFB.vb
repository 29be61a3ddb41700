' Implements a function block loaded by a host that spreads the bits of one input variable onto up
' to sixteen single-bit output variables. The host passes its parameter descriptors through
' FB_Init, which copies them into fixed arrays, and supplies the data accessor through the VDF
' property. FB_Execute then reads and writes values only through that accessor, so VDF must be set
' and FB_Init called before it runs. The IN_ and Out_Parameter properties describe each slot to
' the host by index. The remaining members report fixed identification and platform flags, or hold
' values the host sets.
Imports FB_Interfaces.Lannetec

'''------------------------------------------------------------------------------------------------
''' <summary> Function Bausteinkopie von INT zu den Status-Ausangsbits</summary>
'''------------------------------------------------------------------------------------------------

Public Class cFB
  Implements IFB
#Region "public Definitions"
  ''' <summary>
  ''' Values jump from 14 to 30, so nothing between them maps to a named condition.
  ''' </summary>
  Private Enum Conditions As Integer
    FB_No_condition = 0
    FB_Zyklisch = 1
    FB_VDF_BEDINGUNG = 2
    FB_Sekuendlich = 3
    FB_Sekuendlich_10 = 4
    FB_Minütlich = 5
    FB_Minütlich_5 = 6
    FB_Minütlich_10 = 7
    FB_Minütlich_15 = 8
    FB_Stündlich = 9
    FB_Tageswechsel = 10
    FB_TagesAbschluss = 11

    FB_Wochenwechsel = 12
    FB_Monatswechsel = 13
    FB_Jahreswechsel = 14

    FB_Bildwechsel = 30
    FB_Startabgeschlossen = 31
    FB_Beenden = 32
    FB_FehlerCALROZO = 33
    FB_Feldeingabe = 34
    FB_LayerÄnderung = 35
    FB_LAST = 36
  End Enum
  ''' <summary>
  ''' Each member's ordinal equals the position of the matching text in Categories, which is what
  ''' lets IN_Parameter_Description index that array with a member cast to Integer.
  ''' </summary>
  Private Enum CategorieType As Integer
    none = 0
    logic
    data_management
    math_functions
    converter
    impulse_signal_gen
    management_ratios
    timer
    controlling
    handling_input_ass
  End Enum
#End Region
#Region "Variables"
  Private m_VDF As IVDF
  Private m_DEBUG As IDEBUG
  Private m_CALROZO As IVOK
  Private m_VISAMVB As IVISAMVB
  Private m_Timeout As Integer = 1000
  Private m_Modus As Integer = 0
  Private m_Error As Integer
  Private m_Fehlerstring As String
  Private m_BinNochDran As Boolean
  Private Helper As Boolean

  Private m_LanguageID As Integer
  Private m_Condition As Integer
  Private m_FB_RunningTime As Long

  Private m_FB_NR As Integer
  Private p_ErrorString As String = ""

  ''' <summary>
  ''' Declared with upper bound 255, so each array has 256 slots. FB_Execute reads input slot 1 and
  ''' output slots 1 to 16.
  ''' </summary>
  Private m_IN(255) As IFB.PV_Struct
  Private m_Out(255) As IFB.PV_Struct


  Private m_Name As String = "CALLARO FB INT_to_Bits"


#Region "Parameter"

  Private m_IN_Parameter_Length As Integer = 1
  ''' <summary>
  ''' Sets how many output slots FB_Execute walks through and what Out_Parameter_Length reports to
  ''' the host.
  ''' </summary>
  Private m_Out_Parameter_Length As Integer = 16
  Private Categories() As String = {"none", "logic", "data_management", "math_functions", "converter", "impulse_signal_gen", "management_ratios", "timer", "controlling", "handling_input_ass"}

#End Region
#End Region
  Private m_MainForm As Object

  Public Property FB_Paused() As Integer Implements IFB.FB_Paused
    Get

    End Get
    Set(ByVal Value As Integer)

    End Set
  End Property
  Public ReadOnly Property FB_Threaded() As Integer Implements IFB.FB_Threaded
    Get
      Return 0
    End Get
  End Property
  ''' <summary>
  ''' Copies the descriptors element by element into the class's own arrays, so later changes to the
  ''' host's arrays do not reach m_IN or m_Out. A host array longer than 256 entries would raise an
  ''' index exception here.
  ''' </summary>
  Public Sub FB_Init(ByRef IN_P() As IFB.PV_Struct, ByRef Out_P() As IFB.PV_Struct, ByVal Bedingung As Integer) Implements IFB.FB_Init
    For ii As Integer = 0 To IN_P.Length - 1
      m_IN(ii) = IN_P(ii)
    Next ii
    For ii As Integer = 0 To Out_P.Length - 1
      m_Out(ii) = Out_P(ii)
    Next
  End Sub

  Public Sub FB_Close() Implements IFB.FB_Close
  End Sub

  Public Property FB_ErrorText() As String Implements IFB.FB_ErrorText
    Get
      Return p_ErrorString
    End Get
    Set(ByVal value As String)
      p_ErrorString = value
    End Set
  End Property

  Public Function FB_Reset() As Integer Implements IFB.FB_Reset
  End Function

  ''' <summary>
  ''' For each output slot ii from 1 to 16, bit ii-1 of the input variable in slot 1 is copied, but
  ''' only while ii does not exceed that input's Anzahl. For example, with Anzahl = 8, outputs 1 to
  ''' 8 receive bits 0 to 7 and outputs 9 to 16 are left alone.
  ''' </summary>
  Public Function FB_Execute() As Integer Implements IFB.FB_Execute
    If FB_Paused = -1 Then Exit Function
    Dim BitWert As Integer
    Try

      If BitWert < 0 Then BitWert = 0
      If BitWert > 1 Then BitWert = 1


      ' Output slots start at 1, so slot ii takes bit ii-1. Slot 3 therefore receives bit 2.
      For ii As Integer = 1 To m_Out_Parameter_Length


        If m_IN(1).Anzahl >= ii Then
          BitWert = VDF.ReadBitB(m_IN(1).GR, m_IN(1).PV, ii - 1, 1)


          ' Only outputs whose descriptor has Anzahl = 1 are written. Any other count causes that
          ' output to be skipped.
          If m_Out(ii).Anzahl = 1 Then
            ' kopiere nur bei Änderung.
            If VDF.ReadBitB(m_Out(ii).GR, m_Out(ii).PV, m_Out(ii).Offset, 1) <> BitWert Then
              ' Writing only on a difference means an output whose value already matches gets no
              ' write in that cycle.
              VDF.WriteBitB(m_Out(ii).GR, m_Out(ii).PV, m_Out(ii).Offset, 1, BitWert, 0)
            End If
          End If

        End If

      Next ii


    Catch ex As Exception
      ' The full exception text stays in p_ErrorString for the host to read through FB_ErrorText.
      ' The function has no Return statement, so it yields the Integer default of 0 whether or not
      ' an exception occurred.
      p_ErrorString = ex.ToString()
    End Try
  End Function
  Public Function FB_Execute(ByRef IN_P() As IFB.PV_Struct, ByRef Out_P() As IFB.PV_Struct, ByRef Fehlerstring As String) As Integer Implements IFB.FB_Execute

  End Function
#Region "Print_Functions"

#End Region
  Public ReadOnly Property FB_Vendor() As String Implements IFB.FB_Vendor
    Get
      Return "Max Mustermann"
    End Get
  End Property

  Public ReadOnly Property FB_Copyright() As String Implements IFB.FB_Copyright
    Get
      Return "(c) 2016 Beispiel Automation GmbH, www.beispiel-automation.example"
    End Get
  End Property
  Public ReadOnly Property FB_Version() As String Implements IFB.FB_Version
    Get
      Return "1.0.0.3"
    End Get
  End Property
  Public ReadOnly Property FB_DateCreated() As String Implements IFB.FB_DateCreated
    Get
      Return "2016.04.08"
    End Get
  End Property

  Public ReadOnly Property FB_IsLicensed() As Integer Implements IFB.FB_IsLicensed
    Get
      Return 1
    End Get
  End Property
  ''' <summary>
  ''' Adds the character codes of t, takes the square root and rounds it with CInt. For example,
  ''' "AB" gives 65 + 66 = 131, whose root is about 11.45, so the result is "11". An empty string
  ''' returns "" before the loop runs.
  ''' </summary>
  Public Function FB_CRC(ByVal t As String) As String Implements IFB.FB_CRC
    If t.Length = 0 Then Return ""
    Dim crc As Integer
    For ii As Integer = 0 To t.Length - 1
      crc += Asc(t.Substring(ii, 1))
    Next
    crc = CInt(Math.Sqrt(crc))
    Return crc.ToString()
  End Function

  Public ReadOnly Property FB_RunningTime() As Long Implements IFB.FB_RunningTime
    Get
      Return m_FB_RunningTime
    End Get
  End Property

  Public ReadOnly Property IN_Parameter_Type(ByVal Index As Integer) As String Implements IFB.IN_Parameter_Type
    Get
      ' Index 0 is reported as "INT". Every other index, including ones out of range, falls
      ' through to "BIT".
      Select Case Index
        Case 0 : Return "INT"
        Case 1 : Return "BIT"
      End Select
      Return "BIT"
    End Get
  End Property
  Public ReadOnly Property IN_Parameter_Optional(ByVal Index As Integer) As Integer Implements IFB.IN_Parameter_Optional
    Get
      Select Case Index
        ' Index 0 reports 2 and every other index reports 0. The meaning of these numbers is left
        ' to the host.
        Case 0 : Return 2
      End Select
      Return 0
    End Get
  End Property
  Public ReadOnly Property IN_Parameter_Description(ByVal Index As Integer) As String Implements IFB.IN_Parameter_Description
    Get
      Select Case Index
        ' Index -1 does not name a parameter. It returns the block's category text, which is
        ' "converter" through the enum-to-array mapping.
        Case -1 : Return Categories(CategorieType.converter)
        Case 0 : Return "Value"
        Case Else
      End Select

      Return ""
    End Get
  End Property
  Public ReadOnly Property IN_Parameter_Length() As Integer Implements IFB.IN_Parameter_Length
    Get
      Return m_IN_Parameter_Length
    End Get
  End Property
  Public ReadOnly Property Out_Parameter_Type(ByVal Index As Integer) As String Implements IFB.Out_Parameter_Type
    Get
      Select Case Index
        Case 0 To 16
          Return "BIT"
        Case Else
      End Select
      Return "BIT"
    End Get
  End Property
  Public ReadOnly Property Out_Parameter_Description(ByVal Index As Integer) As String Implements IFB.Out_Parameter_Description
    Get
      Select Case Index
        ' Indices 0 to 16 produce names built from the index, so index 3 gives "State3". Indices
        ' outside that range return "".
        Case 0 To 16
          Return "State" & Index
        Case Else
      End Select
      Return ""
    End Get
  End Property
  Public ReadOnly Property OUT_Parameter_Optional(ByVal Index As Integer) As Integer Implements IFB.OUT_Parameter_Optional
    Get
      Select Case Index
        ' Indices 0 to 16 report 1 and every other index reports 0.
        Case 0 To 16
          Return 1
        Case Else
      End Select
      Return 0
    End Get
  End Property
  Public ReadOnly Property Out_Parameter_Length() As Integer Implements IFB.Out_Parameter_Length
    Get
      Return m_Out_Parameter_Length
    End Get

  End Property
  Public Property FB_Condition() As Integer Implements IFB.FB_Condition
    Get
      Return m_Condition
    End Get
    Set(ByVal Value As Integer)
      m_Condition = Value
    End Set
  End Property
  Public ReadOnly Property FB_ConditionMust() As Integer Implements IFB.FB_ConditionMust
    Get
      Return -1
    End Get
  End Property

  Public Property FB_LanguageID() As Integer Implements IFB.FB_LanguageID
    Get
      Return m_LanguageID
    End Get
    Set(ByVal Value As Integer)
      m_LanguageID = Value
    End Set
  End Property
  Public ReadOnly Property FB_Description() As String Implements IFB.FB_Description
    Get
      ' Language 0 selects the German text. Language 1 and any other value select the English
      ' text.
      Select Case m_LanguageID
        Case 0
          Return "INT nach Bits kopieren"
        Case 1
          Return "copy INT to bits"
        Case Else
      End Select
      Return "copy INT to bits"
    End Get
  End Property


  Public Property FB_Name() As String Implements IFB.FB_Name
    Get
      Return m_Name
    End Get
    Set(ByVal Value As String)
      m_Name = Value
    End Set
  End Property

  Public Property FB_NR() As Integer Implements IFB.FB_NR
    Get
      Return m_FB_NR
    End Get
    Set(ByVal Value As Integer)
      m_FB_NR = Value
    End Set
  End Property

  Public Property FB_Timeout() As Integer Implements IFB.FB_Timeout
    Get
      Return m_Timeout
    End Get
    Set(ByVal Value As Integer)
      m_Timeout = Value
    End Set
  End Property
  Public ReadOnly Property FB_Available_in_CE() As Boolean Implements IFB.FB_Available_in_CE
    Get
      Return True
    End Get
  End Property
  Public ReadOnly Property FB_Available_in_Win32() As Boolean Implements IFB.FB_Available_in_Win32
    Get
      Return True
    End Get
  End Property
  Public ReadOnly Property FB_64BitNeeded() As Boolean Implements IFB.FB_64BitNeeded
    Get
      Return False
    End Get
  End Property
  Public ReadOnly Property FB_GUI() As Boolean Implements IFB.FB_GUI
    Get
      Return False
    End Get
  End Property
  Public Property FB_MainForm(ByVal Form As Object) As Object Implements IFB.FB_MainForm
    Get
      Return m_MainForm
    End Get
    Set(ByVal Value As Object)
      m_MainForm = Value
    End Set
  End Property
#Region "System Variables"
  ''' <summary>
  ''' FB_Execute reads and writes only through this accessor, so it must be assigned before
  ''' execution. Until then, the exception caught in FB_Execute ends up in the error text.
  ''' </summary>
  Public Property VDF() As FB_Interfaces.Lannetec.IVDF Implements FB_Interfaces.Lannetec.IFB.VDF
    Get
      Return m_VDF
    End Get
    Set(ByVal Value As FB_Interfaces.Lannetec.IVDF)
      m_VDF = Value
    End Set
  End Property
  Public Property CALROZO() As FB_Interfaces.Lannetec.IVOK Implements FB_Interfaces.Lannetec.IFB.CALROZO
    Get
      Return m_CALROZO
    End Get
    Set(ByVal Value As FB_Interfaces.Lannetec.IVOK)
      m_CALROZO = Value
    End Set
  End Property
  Public Property DEBUG() As FB_Interfaces.Lannetec.IDEBUG Implements FB_Interfaces.Lannetec.IFB.DEBUG
    Get
      Return m_DEBUG
    End Get
    Set(ByVal Value As FB_Interfaces.Lannetec.IDEBUG)
      m_DEBUG = Value
    End Set
  End Property
  Public Property VISAMVB() As FB_Interfaces.Lannetec.IVISAMVB Implements FB_Interfaces.Lannetec.IFB.VISAMVB
    Get
      Return m_VISAMVB
    End Get
    Set(ByVal Value As FB_Interfaces.Lannetec.IVISAMVB)
      m_VISAMVB = Value
    End Set
  End Property
#End Region
End Class
