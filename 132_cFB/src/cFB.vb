' Implements a host-loaded function block that acts as an off/on/auto switch over bit process
' variables reached through the VDF interface. The host passes parameter descriptors to FB_Init,
' which copies them into the fixed slot arrays m_IN and m_Out. It must also assign VDF before
' calling the parameterless FB_Execute, which reads trigger bits from input slots 1 to 3, writes a
' two-bit state into output slot 1 and clears the trigger bits. The remaining properties report
' metadata the host uses to lay out and describe the block's parameters.
Imports FB_Interfaces
Imports FB_Interfaces.Lannetec

Public Class cFB
    Implements FB_Interfaces.Lannetec.IFB
    ''' <summary>
    ''' Used by FB_Execute for every bit read and write; it stays Nothing until the host assigns the
    ''' VDF property.
    ''' </summary>
    Private m_VDF As IVDF
    Private m_DEBUG As IDEBUG
    Private m_CALROZO As IVOK
    Private m_VISAMVB As IVISAMVB
    Public Property FB_ErrorText As String Implements Lannetec.IFB.FB_ErrorText
        Get
            Return p_ErrorString
        End Get
        Set(ByVal value As String)
            p_ErrorString = value
        End Set
    End Property

    ''' <summary>
    ''' Initial value returned through FB_Timeout until the host sets another one.
    ''' </summary>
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
    ''' <summary>
    ''' Input descriptors, slots 0 to 255 (256 entries), filled by FB_Init; FB_Execute reads slots
    ''' 1, 2 and 3.
    ''' </summary>
    Private m_IN(255) As IFB.PV_Struct
    ''' <summary>
    ''' Output descriptors, same 256-slot layout; FB_Execute writes only slot 1, as two adjacent
    ''' bits.
    ''' </summary>
    Private m_Out(255) As IFB.PV_Struct
    ''' <summary>
    ''' Default block name, returned by FB_Name until the host overwrites it.
    ''' </summary>
    Private m_Name As String = "CALLARO FB OOA_Switch"
    ''' <summary>
    ''' Reported to the host through IN_Parameter_Length as the number of input parameters.
    ''' </summary>
    Private m_IN_Parameter_Length As Integer = 3
    ''' <summary>
    ''' Reported through Out_Parameter_Length as the number of output parameters.
    ''' </summary>
    Private m_Out_Parameter_Length As Integer = 1
    Private m_Counter As Integer
    Private m_Flank_high As Integer
    Private m_Flank_low As Integer

    ''' <summary>
    ''' Each value doubles as an index into the Categories array, so handling_input_ass (9) selects
    ''' the string "handling_input_ass".
    ''' </summary>
    Private Enum CategorieType
        none = 0
        logic = 1
        data_management = 2
        math_functions = 3
        converter = 4
        impulse_signal_gen = 5
        management_ratios = 6
        timer = 7
        control = 8
        handling_input_ass = 9
    End Enum

    Private strMessageboxtext As String = ""
    Private p_ErrorString As String = ""

    ''' <summary>
    ''' Members count up from 0, so FB_Jahreswechsel is 14; the explicit 30 restarts numbering,
    ''' giving FB_Startabgeschlossen 31 through FB_LAST 36.
    ''' </summary>
    Private Enum Conditions
        FB_No_condition 'FB_INIT : kann nicht auf die Optionen zugreifen => immer im FB_init einstellen!!
        FB_Zyklisch
        FB_VDF_BEDINGUNG
        FB_Sekuendlich
        FB_Sekuendlich_10
        FB_Minütlich
        FB_Minütlich_5
        FB_Minütlich_10
        FB_Minütlich_15
        FB_Stündlich
        FB_Tageswechsel
        FB_TagesAbschluss
        FB_Wochenwechsel
        FB_Monatswechsel
        FB_Jahreswechsel
        FB_Bildwechsel = 30
        FB_Startabgeschlossen
        FB_Beenden
        FB_FehlerCALROZO
        FB_Feldeingabe
        FB_LayerÄnderung
        FB_LAST
    End Enum

    ''' <summary>
    ''' The getter has no Return, so it yields the Integer default 0, and the setter stores nothing.
    ''' </summary>
    Public Property FB_Paused() As Integer Implements Lannetec.IFB.FB_Paused
        Get

        End Get
        Set(ByVal value As Integer)

        End Set
    End Property

    Public ReadOnly Property FB_Threaded() As Integer Implements Lannetec.IFB.FB_Threaded
        Get
            Return 0
        End Get
    End Property

    ''' <summary>
    ''' Copies each supplied descriptor into the slot with the same index, starting at 0; entries
    ''' beyond the supplied arrays keep their earlier contents, and an array longer than 256 entries
    ''' raises an exception here because the slot arrays end at index 255.
    ''' </summary>
    Public Sub FB_Init(ByRef IN_P() As Lannetec.IFB.PV_Struct, ByRef Out_P() As Lannetec.IFB.PV_Struct, ByVal Bedingung As Integer) Implements Lannetec.IFB.FB_Init
        Dim inl0 As Integer
        inl0 = 0
        Dim inl1 As Integer
        For inl1 = inl0 To IN_P.Length - 1
            m_IN(inl1) = IN_P(inl1)
        Next

        Dim outl0 As Integer
        outl0 = 0
        Dim outl1 As Integer
        For outl1 = outl0 To Out_P.Length - 1
            m_Out(outl1) = Out_P(outl1)
        Next
    End Sub

    ' Hier können sie alles was bei einer Veränderun sämtlicher Objekte bei 
    ' Veränderung erneut initialisiert werden muss
    Public Sub FB_Close() Implements Lannetec.IFB.FB_Close

    End Sub

    Public Function FB_Reset() As Integer Implements Lannetec.IFB.FB_Reset

    End Function

    ''' <summary>
    ''' Handles one trigger per branch: slot 1 writes output bits (0,0), slot 2 writes (1,0) and
    ''' slot 3 writes (0,1), each time clearing the trigger bits involved. Any exception, including
    ''' a missing VDF reference, is caught and its text kept for FB_ErrorText.
    ''' </summary>
    Public Function FB_Execute() As Integer Implements Lannetec.IFB.FB_Execute
        Try

            ' A pause value of -1 skips the whole cycle.
            If FB_Paused = -1 Then Exit Function


            Dim i As Object = 1
            ' A slot whose Anzahl is 0 is treated as not connected and is neither read nor
            ' written.
            If m_IN(i).Anzahl > 0 Then
                If (VDF.ReadBitB(m_IN(i).GR, m_IN(i).PV, m_IN(i).Offset, 1) = 1) Then

                    ' Two bits are written, at Offset and Offset + 1, so the output needs an
                    ' Anzahl of at least 2; with 1 or less the state bits are left untouched.
                    If m_Out(1).Anzahl > 1 Then
                        VDF.WriteBitB(m_Out(1).GR, m_Out(1).PV, m_Out(1).Offset, 1, 0)
                        VDF.WriteBitB(m_Out(1).GR, m_Out(1).PV, m_Out(1).Offset + 1, 1, 0)
                    End If
                    If m_IN(2).Anzahl > 0 Then
                        VDF.WriteBitB(m_IN(2).GR, m_IN(2).PV, m_IN(2).Offset, 1, 0)
                    End If
                    If m_IN(3).Anzahl > 0 Then
                        VDF.WriteBitB(m_IN(3).GR, m_IN(3).PV, m_IN(3).Offset, 1, 0)
                    End If
                    ' Clearing the slot-1 bit after handling makes it a one-shot trigger, so the
                    ' same set bit is not acted on again next cycle.
                    VDF.WriteBitB(m_IN(i).GR, m_IN(i).PV, m_IN(i).Offset, 1, 0)
                Else
                    ' Slots 2 and 3 are only checked when slot 1 was not set, so slot 1 takes
                    ' priority over both.
                    i = 2
                    If m_IN(i).Anzahl > 0 Then
                        If (VDF.ReadBitB(m_IN(i).GR, m_IN(i).PV, m_IN(i).Offset, 1) = 1) Then

                            If m_Out(1).Anzahl > 1 Then
                                VDF.WriteBitB(m_Out(1).GR, m_Out(1).PV, m_Out(1).Offset, 1, 1)
                                VDF.WriteBitB(m_Out(1).GR, m_Out(1).PV, m_Out(1).Offset + 1, 1, 0)
                            End If
                            If m_IN(1).Anzahl > 0 Then
                                VDF.WriteBitB(m_IN(2).GR, m_IN(2).PV, m_IN(2).Offset, 1, 0)
                            End If
                            If m_IN(3).Anzahl > 0 Then
                                VDF.WriteBitB(m_IN(3).GR, m_IN(3).PV, m_IN(3).Offset, 1, 0)
                            End If

                        End If
                    End If
                    ' Slot 3 is checked after the slot-2 branch, so whenever both branches write
                    ' in one call, the slot-3 pattern (0,1) is the one left on the output.
                    i = 3
                    If m_IN(i).Anzahl > 0 Then
                        If (VDF.ReadBitB(m_IN(i).GR, m_IN(i).PV, m_IN(i).Offset, 1) = 1) Then

                            If m_Out(1).Anzahl > 1 Then
                                VDF.WriteBitB(m_Out(1).GR, m_Out(1).PV, m_Out(1).Offset, 1, 0)
                                VDF.WriteBitB(m_Out(1).GR, m_Out(1).PV, m_Out(1).Offset + 1, 1, 1)
                            End If
                            If m_IN(2).Anzahl > 0 Then
                                VDF.WriteBitB(m_IN(2).GR, m_IN(2).PV, m_IN(2).Offset, 1, 0)
                            End If
                            If m_IN(3).Anzahl > 0 Then
                                VDF.WriteBitB(m_IN(3).GR, m_IN(3).PV, m_IN(3).Offset, 1, 0)
                            End If

                        End If
                    End If

                End If
            End If
        Catch ex As Exception
            ' The full exception text, stack trace included, replaces any previous error string
            ' rather than adding to it.
            p_ErrorString = ex.ToString
        End Try
        ' Nothing converts to 0 for an Integer result, so every completed or failed call returns
        ' 0.
        Return Nothing
    End Function

    Public Function FB_Execute(ByRef IN_P() As IFB.PV_Struct, ByRef Out_P() As IFB.PV_Struct, ByRef Fehlerstring As String) As Integer Implements Lannetec.IFB.FB_Execute

    End Function

    Public ReadOnly Property FB_Vendor() As String Implements Lannetec.IFB.FB_Vendor
        Get
            Return "Jan Beispiel"
        End Get
    End Property

    Public ReadOnly Property FB_Copyright() As String Implements Lannetec.IFB.FB_Copyright
        Get
            Return "(c) 2016 Sample Controls GmbH, www.samplecontrols.example"
        End Get
    End Property

    Public ReadOnly Property FB_Version() As String Implements Lannetec.IFB.FB_Version
        Get
            Return "1.0.0.2"
        End Get
    End Property

    Public ReadOnly Property FB_DateCreated() As String Implements Lannetec.IFB.FB_DateCreated
        Get
            Return "2016.04.08"
        End Get
    End Property

    Public ReadOnly Property FB_IsLicensed() As Integer Implements Lannetec.IFB.FB_IsLicensed
        Get
            Return 1
        End Get
    End Property

    ''' <summary>
    ''' Sums the character codes of the text and returns the rounded square root as a decimal
    ''' string; for "AB" the sum is 65 + 66 = 131, whose root 11.45 rounds to 11, giving "11". An
    ''' empty string returns "", while Nothing throws at the Length check.
    ''' </summary>
    Public Function FB_CRC(ByVal t As String) As String Implements Lannetec.IFB.FB_CRC
        If t.Length = 0 Then Return ""
        Dim sum As Integer
        Dim CRC1 As Integer
        For CRC1 = 0 To t.Length - 1
            ' Asc returns the code of the single character taken from each position in turn.
            sum += Asc(t.Substring(CRC1, 1))
        Next
        sum = CInt(Math.Sqrt(sum)) ' Diese Quadratwurzel sorgt dafür, dass es nicht wirklich möglich ist, den Klarbegriff zu finden
        Return sum.ToString
    End Function

    Public ReadOnly Property FB_RunningTime() As Long Implements Lannetec.IFB.FB_RunningTime
        Get
            Return m_FB_RunningTime
        End Get
    End Property

    ' Parameter für VB Skript Verbindungen

    Private Categories() As String = {"none", "logic", "data_management", "math_functions", "converter", "impulse_signal_gen", "management_ratios", "timer", "control", "handling_input_ass"}

    ''' <summary>
    ''' Every index, listed or not, reports "BIT", so all inputs are single bits.
    ''' </summary>
    Public ReadOnly Property IN_Parameter_Type(ByVal Index As Integer) As String Implements Lannetec.IFB.IN_Parameter_Type
        Get
            Select Case Index
                Case 0
                    Return "BIT"
                Case 1
                    Return "BIT"
                Case 2
                    Return "BIT"

                Case Else

                    Return "BIT"
            End Select

        End Get
    End Property

    ''' <summary>
    ''' Indices 0 to 2, the three declared inputs, report 2; any other index reports 0.
    ''' </summary>
    Public ReadOnly Property IN_Parameter_Optional(ByVal Index As Integer) As Integer Implements Lannetec.IFB.IN_Parameter_Optional
        Get
            Select Case Index

                Case 0
                    Return 2
                Case 1
                    Return 2
                Case 2
                    Return 2

                Case Else
                    Return 0
            End Select
        End Get
    End Property

    ''' <summary>
    ''' Index -1 is answered with the category name instead of a parameter label; indices 0 to 2
    ''' label the three inputs and anything else gives an empty string.
    ''' </summary>
    Public ReadOnly Property IN_Parameter_Description(ByVal Index As Integer) As String Implements Lannetec.IFB.IN_Parameter_Description
        Get

            Select Case Index
                Case -1
                    ' CategorieType.handling_input_ass is 9, so this returns Categories(9),
                    ' "handling_input_ass".
                    Return Categories(CategorieType.handling_input_ass)

                Case 0

                    Return "Off"
                Case 1
                    Return "On"
                Case 2

                    Return "Automatic"
                Case Else

                    Return ""
            End Select
        End Get
    End Property

    Public ReadOnly Property IN_Parameter_Length() As Integer Implements Lannetec.IFB.IN_Parameter_Length
        Get
            Return m_IN_Parameter_Length
        End Get

    End Property

    ''' <summary>
    ''' Indices 0 and 1 report "BYTE"; every other index falls through to "BIT".
    ''' </summary>
    Public ReadOnly Property Out_Parameter_Type(ByVal Index As Integer) As String Implements Lannetec.IFB.Out_Parameter_Type
        Get
            Select Case Index
                Case 0, 1
                    Return "BYTE"
                Case Else

                    Return "BIT"

            End Select

        End Get
    End Property

    ''' <summary>
    ''' Only index 0 has a label; every other index returns an empty string.
    ''' </summary>
    Public ReadOnly Property Out_Parameter_Description(ByVal Index As Integer) As String Implements Lannetec.IFB.Out_Parameter_Description
        Get
            Select Case Index
                Case 0
                    Return "result"
                Case Else

                    Return ""
            End Select
        End Get
    End Property

    ''' <summary>
    ''' Index 0 reports 2 and all others 0, matching the single declared output.
    ''' </summary>
    Public ReadOnly Property OUT_Parameter_Optional(ByVal Index As Integer) As Integer Implements Lannetec.IFB.OUT_Parameter_Optional
        Get
            Select Case Index
                Case 0
                    Return 2
                Case Else

                    Return 0
            End Select
        End Get
    End Property

    Public ReadOnly Property Out_Parameter_Length() As Integer Implements Lannetec.IFB.Out_Parameter_Length
        Get
            Return m_Out_Parameter_Length
        End Get
    End Property

    Public Property FB_Condition() As Integer Implements Lannetec.IFB.FB_Condition
        Get
            Return m_Condition
        End Get
        Set(ByVal Value As Integer)
            m_Condition = Value
        End Set
    End Property

    ''' <summary>
    ''' A fixed -1 is reported to the host whatever FB_Condition holds.
    ''' </summary>
    Public ReadOnly Property FB_ConditionMust() As Integer Implements Lannetec.IFB.FB_ConditionMust
        Get
            Return -1
        End Get
    End Property

    Public Property FB_LanguageID() As Integer Implements Lannetec.IFB.FB_LanguageID
        Get
            Return m_LanguageID
        End Get
        Set(ByVal Value As Integer)
            m_LanguageID = Value
        End Set
    End Property

    Public ReadOnly Property FB_Description() As String Implements Lannetec.IFB.FB_Description
        Get
            ' Language 0 gives the German text; 1 and every other value give the English one.
            Select Case m_LanguageID
                Case 0
                    Return "AUS-EIN-AUTO Schalter"
                Case 1
                    Return "OFF-ON-AUTO switch"
                Case Else
                    Return "OFF-ON-AUTO switch"

            End Select
        End Get
    End Property

    Public Property FB_Name() As String Implements Lannetec.IFB.FB_Name
        Get
            Return m_Name
        End Get
        Set(ByVal Value As String)
            m_Name = Value
        End Set
    End Property

    Public Property FB_NR() As Integer Implements Lannetec.IFB.FB_NR
        Get
            Return m_FB_NR
        End Get
        Set(ByVal Value As Integer)
            m_FB_NR = Value
        End Set
    End Property

    Public Property FB_Timeout() As Integer Implements Lannetec.IFB.FB_Timeout
        Get
            Return m_Timeout
        End Get
        Set(ByVal Value As Integer)
            m_Timeout = Value
        End Set
    End Property

    Public ReadOnly Property FB_Available_in_CE() As Boolean Implements Lannetec.IFB.FB_Available_in_CE
        Get
            Return True
        End Get
    End Property

    Public ReadOnly Property FB_Available_in_Win32() As Boolean Implements Lannetec.IFB.FB_Available_in_Win32
        Get
            Return True
        End Get
    End Property

    Public ReadOnly Property FB_64BitNeeded() As Boolean Implements Lannetec.IFB.FB_64BitNeeded
        Get
            Return False
        End Get
    End Property

    Public ReadOnly Property FB_GUI() As Boolean Implements Lannetec.IFB.FB_GUI
        Get
            Return False
        End Get
    End Property

    Dim m_MainForm As Object
    ''' <summary>
    ''' The Form argument is ignored; the getter always returns the one stored object and the setter
    ''' replaces it.
    ''' </summary>
    Public Property FB_MainForm(Form As Object) As Object Implements Lannetec.IFB.FB_MainForm
        Get
            Return m_MainForm
        End Get
        Set(ByVal Value As Object)
            m_MainForm = Value
        End Set
    End Property

    ' Variable zum Abspeichern der VDF-Referenz
    Property VDF() As IVDF Implements Lannetec.IFB.VDF
        Get
            Return m_VDF
        End Get
        Set(ByVal Value As IVDF)
            m_VDF = Value
        End Set
    End Property

    ' Variable zum Abspeichern der CALROZO-Referenz
    Property CALROZO() As IVOK Implements IFB.CALROZO
        Get
            Return m_CALROZO
        End Get
        Set(ByVal Value As IVOK)
            m_CALROZO = Value
        End Set
    End Property

    ' Variable zum Abspeichern der DEBUG Schnittstelle
    'Inputs Minimum drei
    'Reset
    'Trigger1 set Out 0
    'Triger2 set Out1
    'Default State
    '
    Property DEBUG() As IDEBUG Implements IFB.DEBUG
        Get
            Return m_DEBUG
        End Get
        Set(ByVal Value As IDEBUG)
            ' Hier können Funktions Initialisierungen aufgerufen werden, die nur 
            ' einmalig nach Anwahl des FB`s ablaufen muss. z.B. Datei Handling
            m_DEBUG = Value
        End Set
    End Property
    Property VISAMVB() As IVISAMVB Implements IFB.VISAMVB
        Get
            Return m_VISAMVB
        End Get
        Set(ByVal Value As IVISAMVB)
            m_VISAMVB = Value
        End Set
    End Property
End Class
