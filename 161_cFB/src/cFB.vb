' Builds a tolerance band around a given value and checks an actual value against it. The host
' hands over parameter descriptors through FB_Init and sets VDF, then calls FB_Execute; that call
' reads the integer inputs from constants or from VDF and writes the band limits, three state bits
' and two differences back through VDF. The descriptors copied into m_IN and m_Out are the only
' state shared between FB_Init and FB_Execute. The remaining members report to the host how many
' parameters there are and what type and description each has.
Imports FB_Interfaces.Lannetec

Public Class cFB
    Implements IFB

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

    Dim m_LanguageID As Integer
    Private m_Condition As Integer
    Private m_FB_RunningTime As Long
    Private m_FB_NR As Integer
    ''' <summary>
    ''' Fixed at 256 slots (0 to 255), so FB_Init throws if the host passes more than 256
    ''' descriptors; FB_Execute uses slots 1 to 4 and 1 to 7, one above the metadata indices 0 to 3
    ''' and 0 to 6.
    ''' </summary>
    Dim m_IN(255) As IFB.PV_Struct
    Dim m_Out(255) As IFB.PV_Struct
    Dim m_Name As String = "CALLARO FB Threshold INT"
    ''' <summary>
    ''' These counts match the described parameters: four INT inputs and seven outputs (two INT,
    ''' three BIT, two DINT).
    ''' </summary>
    Dim m_IN_Parameter_Length As Integer = 4
    Dim m_Out_Parameter_Length As Integer = 7
    Dim strMessageboxtext As String = ""

    Public Property FB_ErrorText As String Implements IFB.FB_ErrorText
        Get
            Return p_ErrorString
        End Get
        Set(value As String)
            p_ErrorString = value
        End Set
    End Property

    Dim p_ErrorString As String = ""

#Region "Eigene Deklarationen"
#End Region

    Private Enum CategorieType As Integer
        none = 0
        logic
        data_management
        math_functions
        converter
        impulse_signal_gen
        management_ratios
        timer
        control
        handling_input_ass
    End Enum

    ''' <summary>
    ''' Indexed by CategorieType values, so entries must stay in the same order as that enum.
    ''' </summary>
    Private Categories() As String = {"none",
                                      "logic",
                                      "data_management",
                                      "math_functions",
                                      "converter",
                                      "impulse_signal_gen",
                                      "management_ratios",
                                      "timer", "control", "handling_input_ass"}

    Private Enum Conditions As Integer
        FB_No_condition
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

        ''' <summary>
        ''' Numbering jumps here: values before this run 0 to 14, this one is 30 and the following
        ''' members continue 31, 32 and so on up to FB_LAST at 36.
        ''' </summary>
        FB_Bildwechsel = 30
        FB_Startabgeschlossen
        FB_Beenden
        FB_FehlerCALROZO
        FB_Feldeingabe
        FB_LayerÄnderung

        FB_LAST
    End Enum

    Property FB_Paused As Integer Implements IFB.FB_Paused
        Get
        End Get
        Set(value As Integer)
        End Set
    End Property

    ReadOnly Property FB_Threaded As Integer Implements IFB.FB_Threaded
        Get
            Return 0
        End Get
    End Property

    ''' <summary>
    ''' Copies each descriptor into the same index of m_IN and m_Out; slots beyond the passed arrays
    ''' keep their earlier contents. Bedingung is not stored.
    ''' </summary>
    Sub FB_Init(ByRef IN_P() As IFB.PV_Struct, ByRef Out_P() As IFB.PV_Struct, ByVal Bedingung As Integer) Implements IFB.FB_Init

        For i = 0 To IN_P.Length - 1
            m_IN(i) = IN_P(i)
        Next
        For i = 0 To Out_P.Length - 1
            m_Out(i) = Out_P(i)
        Next

    End Sub

    Private Sub ShowMSG_Info()
        MsgBox(strMessageboxtext, MsgBoxStyle.Information + MsgBoxStyle.OkOnly)

    End Sub

    Private Sub ShowMSG_Error()
        MsgBox(strMessageboxtext, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly)
    End Sub

    Sub FB_Close() Implements IFB.FB_Close

    End Sub

    Function FB_Reset() As Integer Implements IFB.FB_Reset

    End Function

    ''' <summary>
    ''' Returns 1 on any exception, otherwise the Integer default 0. VDF must be set before the
    ''' first call, since every non-constant read and every write goes through it.
    ''' </summary>
    Function FB_Execute() As Integer Implements IFB.FB_Execute
        Try
            ' When FB_Paused reports -1 the function leaves at once and returns 0 without touching
            ' any output.
            If FB_Paused = -1 Then Exit Function

            ' Hier der FB_Code :
            Dim In2 As Integer = 0
            Dim In3 As Integer = 0
            Dim In4 As Integer = 0
            Dim Anz4 As Integer
            Dim MinThresh As Integer = 0
            Dim MaxThresh As Integer = 0
            Dim Diff As Integer = 0
            Dim VarDint As Integer = 0

            ' A non-empty constant is converted implicitly to Integer, so a value that does not
            ' convert raises an exception handled by the Catch; otherwise the value is read from
            ' VDF only when Anzahl exceeds 15, and In2 stays 0 when neither applies.
            If Not m_IN(1).Konstante Is Nothing AndAlso m_IN(1).Konstante.Length > 0 Then
                In2 = m_IN(1).Konstante
            ElseIf m_IN(1).Anzahl > 15 Then
                In2 = VDF.ReadInt(m_IN(1).GR, m_IN(1).PV)
            End If

            If Not m_IN(2).Konstante Is Nothing AndAlso m_IN(2).Konstante.Length > 0 Then
                In3 = m_IN(2).Konstante
            ElseIf m_IN(2).Anzahl > 15 Then
                In3 = VDF.ReadInt(m_IN(2).GR, m_IN(2).PV)
            End If


            ' Negative tolerances are forced to 0, so MinThresh can never rise above In2 and
            ' MaxThresh can never fall below it.
            If In3 < 0 Then In3 = 0


            If Not m_IN(3).Konstante Is Nothing AndAlso m_IN(3).Konstante.Length > 0 Then
                In4 = m_IN(3).Konstante
            ElseIf m_IN(3).Anzahl > 15 Then
                In4 = VDF.ReadInt(m_IN(3).GR, m_IN(3).PV)
            End If


            If In4 < 0 Then In4 = 0

            ' The actual value has no constant path; when Anzahl is 15 or less Anz4 keeps its
            ' default 0.
            If m_IN(4).Anzahl > 15 Then
                Anz4 = VDF.ReadInt(m_IN(4).GR, m_IN(4).PV)
            End If

            ' Berechnung:
            MinThresh = In2 - In3
            ' Since In3 is at least 0, MinThresh can only move down from In2, so only the lower
            ' INT limit is checked here; likewise MaxThresh only moves up, so only the upper limit
            ' is checked.
            If MinThresh < -32768 Then MinThresh = -32768 ' Begrenzen des Minimum thresholds
            MaxThresh = In2 + In4
            If MaxThresh > 32767 Then MaxThresh = 32767 ' Begrenzen des Maximum thresholds

            ' Write Minimum Threshold:
            If m_Out(1).Anzahl = 16 Then
                ' The current value is read first and written only when it differs, so an
                ' unchanged limit causes no write.
                VarDint = VDF.ReadInt(m_Out(1).GR, m_Out(1).PV)
                If MinThresh <> VarDint Then
                    VDF.WriteInt(m_Out(1).GR, m_Out(1).PV, MinThresh, 0)
                End If

            End If

            ' Write Maximum Threshold::
            If m_Out(2).Anzahl = 16 Then
                VarDint = VDF.ReadInt(m_Out(2).GR, m_Out(2).PV)
                If MaxThresh <> VarDint Then
                    VDF.WriteInt(m_Out(2).GR, m_Out(2).PV, MaxThresh, 0)
                End If
            End If


            ' Set or Reset outside bit:
            If m_Out(3).Anzahl > 0 Then
                ' Each bit is rewritten on every call, whatever its current state; the two
                ' branches differ only in the fifth argument, 1 when the condition holds and 0
                ' otherwise. Example: In2 100, In3 10, In4 20 gives a band of 90 to 120; Anz4 85
                ' sets this bit and the undercut bit and clears the overrun bit.
                If (Anz4 < MinThresh) Or (Anz4 > MaxThresh) Then
                    VDF.WriteBitB(m_Out(3).GR, m_Out(3).PV, m_Out(3).Offset, 1, 1, 0)
                Else
                    VDF.WriteBitB(m_Out(3).GR, m_Out(3).PV, m_Out(3).Offset, 1, 0, 0)
                End If
            End If
            ' Set or Reset undercut bit:
            If m_Out(4).Anzahl > 0 Then
                If Anz4 < MinThresh Then
                    VDF.WriteBitB(m_Out(4).GR, m_Out(4).PV, m_Out(4).Offset, 1, 1, 0)
                Else
                    VDF.WriteBitB(m_Out(4).GR, m_Out(4).PV, m_Out(4).Offset, 1, 0, 0)
                End If
            End If

            ' Set or Reset overrun bit:
            If m_Out(5).Anzahl > 0 Then
                If Anz4 > MaxThresh Then
                    VDF.WriteBitB(m_Out(5).GR, m_Out(5).PV, m_Out(5).Offset, 1, 1, 0)
                Else
                    VDF.WriteBitB(m_Out(5).GR, m_Out(5).PV, m_Out(5).Offset, 1, 0, 0)
                End If
            End If

            ' Write difference between threshold and actual value as DINT, if outside threshold rang:
            If m_Out(6).Anzahl = 32 Then
                VarDint = VDF.ReadInt(m_Out(6).GR, m_Out(6).PV)
                ' Diff stays 0 inside the band and otherwise measures the distance past the nearer
                ' limit: with the band 90 to 120, Anz4 85 gives -5, Anz4 130 gives 10 and Anz4 100
                ' gives 0.
                If Anz4 < MinThresh Then Diff = Anz4 - MinThresh
                If Anz4 > MaxThresh Then Diff = Anz4 - MaxThresh
                If Diff <> VarDint Then
                    VDF.WriteDint(m_Out(6).GR, m_Out(6).PV, Diff, 0)
                End If
            End If

            ' Write difference between given value and actual value as DINT:
            If m_Out(7).Anzahl = 32 Then
                VarDint = VDF.ReadInt(m_Out(7).GR, m_Out(7).PV)
                ' Diff is reset here because the block above may have changed it. In every case
                ' the result equals Anz4 minus In2, for example 85 - 100 = -15 and 130 - 100 = 30.
                Diff = 0
                If Anz4 < In2 Then Diff = Anz4 - In2
                If Anz4 > In2 Then Diff = Anz4 - In2
                If Diff <> VarDint Then
                    VDF.WriteDint(m_Out(7).GR, m_Out(7).PV, Diff, 0)
                End If
            End If
        Catch ex As Exception
            ' The error text combines the object's ToString with the exception message, and the
            ' host sees the failure through the return value 1.
            p_ErrorString = Me.ToString & " " & ex.Message.ToString
            ' Set the return parameter to error
            Return 1
        End Try

    End Function

    Function FB_Execute(ByRef IN_P() As IFB.PV_Struct, ByRef Out_P() As IFB.PV_Struct, ByRef Fehlerstring As String) As Integer Implements IFB.FB_Execute

    End Function

    ReadOnly Property FB_Vendor As String Implements IFB.FB_Vendor
        Get
            Return "Jan Muster"
        End Get
    End Property

    ReadOnly Property FB_Copyright As String Implements IFB.FB_Copyright
        Get
            Return "(c) 2016 Sample Controls Ltd., www.samplecontrols.example"
        End Get
    End Property

    ReadOnly Property FB_Version As String Implements IFB.FB_Version
        Get
            Return "1.0.0.2"
        End Get
    End Property

    ReadOnly Property FB_DateCreated As String Implements IFB.FB_DateCreated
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
    ''' Returns an empty string for empty input; otherwise it adds the Asc codes of all characters
    ''' and returns the square root of that sum as an integer string.
    ''' </summary>
    Function FB_CRC(t As String) As String Implements IFB.FB_CRC
        Dim sum As Integer
        If t.Length = 0 Then Return ("")
        For i = 0 To t.Length - 1
            sum = sum + Asc(t.Substring(i, 1))
        Next
        ' Assigning the Double root to an Integer rounds it, so "AB" gives 65 + 66 = 131, whose
        ' root of about 11.45 becomes "11".
        sum = Math.Sqrt(CDbl(sum))
        Return sum.ToString
    End Function

    ReadOnly Property FB_RunningTime As Long Implements IFB.FB_RunningTime
        Get
            Return m_FB_RunningTime
        End Get
    End Property

    ReadOnly Property IN_Parameter_Type(Index As Integer) As String Implements IFB.IN_Parameter_Type
        Get
            ' Indices 0 to 3 are the four described inputs; any other index falls through to BIT.
            Select Case Index
                Case 0, 1, 2, 3
                    Return "INT"
                Case Else
                    Return "BIT"
            End Select
        End Get
    End Property


    ReadOnly Property IN_Parameter_Optional(Index As Integer) As Integer Implements IFB.IN_Parameter_Optional
        Get
            ' Both branches return 2, so every index reports the same value.
            Select Case Index
                Case 0
                    Return 2
                Case Else
                    Return 2
            End Select
        End Get
    End Property

    ReadOnly Property IN_Parameter_Description(Index As Integer) As String Implements IFB.IN_Parameter_Description
        Get
            Select Case Index
                Case -1
                    ' Index -1 asks for the category instead of a parameter; it resolves through
                    ' the enum value into Categories and yields "data_management".
                    Return Categories(CategorieType.data_management) ' Categorie !
                Case 0
                    Return "Given value"
                Case 1
                    Return "- Diff."
                Case 2
                    Return "+ Diff."
                Case 3
                    Return "Actual value"
                Case Else
                    Return ""
            End Select
        End Get
    End Property

    ReadOnly Property IN_Parameter_Length As Integer Implements IFB.IN_Parameter_Length
        Get
            Return m_IN_Parameter_Length
        End Get
    End Property

    ReadOnly Property Out_Parameter_Type(Index As Integer) As String Implements IFB.Out_Parameter_Type
        Get
            ' Types follow the width checks in FB_Execute: INT outputs are tested for Anzahl 16,
            ' DINT outputs for 32, and BIT outputs for anything above 0.
            Select Case Index
                Case 0, 1
                    Return "INT"
                Case 2, 3, 4
                    Return "BIT"
                Case 5, 6
                    Return "DINT"
                Case Else
                    Return "BIT"
            End Select
        End Get
    End Property

    ReadOnly Property Out_Parameter_Description(Index As Integer) As String Implements IFB.Out_Parameter_Description
        Get
            Select Case Index
                Case 0
                    Return "Min. threshold"
                Case 1
                    Return "Max. threshold"
                Case 2
                    Return "Out of range"
                Case 3
                    Return "Undercut"
                Case 4
                    Return "Overrun"
                Case 5
                    Return "Thresh. diff."
                Case 6
                    Return "G-A diff."
                Case Else
                    Return ""
            End Select
        End Get
    End Property

    ReadOnly Property OUT_Parameter_Optional(Index As Integer) As Integer Implements IFB.OUT_Parameter_Optional
        Get
            Select Case Index
                ' Only index -5 returns 1; all real output indices return 0.
                Case -5
                    Return 1
                Case Else
                    Return 0
            End Select
        End Get
    End Property

    ReadOnly Property Out_Parameter_Length As Integer Implements IFB.Out_Parameter_Length
        Get
            Return m_Out_Parameter_Length
        End Get
    End Property

    Property FB_Condition() As Integer Implements IFB.FB_Condition
        Get
            Return m_Condition
        End Get
        Set(ByVal Value As Integer)
            m_Condition = Value
        End Set
    End Property

    ReadOnly Property FB_ConditionMust As Integer Implements IFB.FB_ConditionMust
        Get
            Return -1
        End Get
    End Property

    Property FB_LanguageID As Integer Implements IFB.FB_LanguageID
        Get
            Return m_LanguageID
        End Get
        Set(Value As Integer)
            m_LanguageID = Value
        End Set
    End Property

    ReadOnly Property FB_Description As String Implements IFB.FB_Description
        Get
            ' Language 0 gives the German text; 1 and every other ID give the English text.
            Select Case m_LanguageID
                Case 0 ' German
                    Return "Erzeugen und prüfen von Grenzwerten"
                Case 1 ' English
                    Return "Build & check threshold"
                Case Else
                    Return "Build & check threshold"
            End Select
        End Get
    End Property

    Property FB_Name As String Implements IFB.FB_Name
        Get
            Return m_Name
        End Get
        Set(ByVal Value As String)
            m_Name = Value
        End Set
    End Property

    Property FB_NR As Integer Implements IFB.FB_NR
        Get
            Return m_FB_NR
        End Get
        Set(ByVal Value As Integer)
            m_FB_NR = Value
        End Set
    End Property

    Property FB_Timeout As Integer Implements IFB.FB_Timeout
        Get

            Return m_Timeout

        End Get
        Set(ByVal Value As Integer)

            m_Timeout = Value

        End Set
    End Property

    ReadOnly Property FB_Available_in_CE As Boolean Implements IFB.FB_Available_in_CE
        Get
            Return True
        End Get
    End Property

    ReadOnly Property FB_Available_in_Win32 As Boolean Implements IFB.FB_Available_in_Win32
        Get
            Return True
        End Get
    End Property

    ReadOnly Property FB_64BitNeeded As Boolean Implements IFB.FB_64BitNeeded
        Get
            Return False
        End Get
    End Property

    ReadOnly Property FB_GUI As Boolean Implements IFB.FB_GUI
        Get
            Return False
        End Get
    End Property

    ''' <summary>
    ''' The Form argument is never consulted, so get and set always work on the single m_MainForm
    ''' field.
    ''' </summary>
    Property FB_MainForm(Form As Object) As Object Implements IFB.FB_MainForm
        Get
            Return m_MainForm
        End Get
        Set(ByVal Value As Object)
            m_MainForm = Value
        End Set
    End Property

    Dim m_MainForm As Object

    ''' <summary>
    ''' FB_Execute reads and writes through this property, so it has to be assigned before
    ''' FB_Execute runs; if it is left as Nothing, the first access raises an exception, which makes
    ''' FB_Execute return 1.
    ''' </summary>
    Property VDF() As IVDF Implements IFB.VDF
        Get
            Return m_VDF
        End Get
        Set(ByVal Value As IVDF)
            m_VDF = Value
        End Set
    End Property

    Property CALROZO() As IVOK Implements IFB.CALROZO

        Get
            Return m_CALROZO
        End Get
        Set(ByVal Value As IVOK)
            m_CALROZO = Value
        End Set

    End Property

    Property DEBUG() As IDEBUG Implements IFB.DEBUG
        Get
            Return m_DEBUG
        End Get
        Set(ByVal Value As IDEBUG)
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
