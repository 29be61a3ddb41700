' Copies one day's block of a timer-switch word table onto another day's block inside the same
' process-variable table, as a function block driven by a host through the IFB interface. The host
' assigns VDF and the other service objects, then calls FB_Init with the bound input and output
' descriptors, which are kept in m_IN and m_Out. Each later call to the parameterless FB_Execute
' reads those stored descriptors and does all reads, writes and the copy through VDF. FB_Execute
' checks the table length and both day numbers, copies 94 words and reports the result on two
' complementary bits. The remaining members hand fixed metadata and parameter descriptions to the
' host.
Imports System.IO
Imports System.IO.Ports
Imports Microsoft.Win32
Imports System.Net.Mail
Imports System.ComponentModel
Imports System.Threading
Imports System.Runtime.InteropServices

Imports FB_Interfaces
Imports FB_Interfaces.Lannetec

Public Class cFB
Implements Visam.IFB

    Private Enum Conditions
        FB_No_condition = 0     'Keine Zeitbedingung
        FB_Zyklisch     ' Zyklisch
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

        'Sondercodes starten bei 30
        FB_Bildwechsel = 30
        FB_Startabgeschlossen
        FB_Beenden
        FB_FehlerCALROZO
        FB_Feldeingabe
        FB_LayerÄnderung
        FB_LAST
    End Enum
    ''' <summary>
    ''' The values match positions in the Categories array, so Categories(CategorieType.timer) picks
    ''' index 7, "timer".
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

    Dim m_VDF As IVDF
    Dim m_DEBUG As IDEBUG
    Dim m_CALROZO As IVOK
    Dim m_VISAMVB As IVISAMVB

    Dim m_Timeout As Integer = 1000
    Dim m_Modus As Integer = 0      '0=Normal, 1=Einstellung
    Dim m_Error As Integer
    Dim m_Fehlerstring As String
    Dim m_BinNochDran As Boolean
    Dim Helper As Boolean


    Dim m_LanguageID As Integer     '0=deutsch, 1=englisch
    Dim m_Condition As Integer
    Dim m_FB_RunningTime As Long    'Millisekunden

    Dim m_FB_NR As Integer
    ''' <summary>
    ''' Filled by FB_Init from index 0, with 256 slots each, so FB_Init throws if the host passes
    ''' more than 256 entries. FB_Execute reads input entries 1 to 3 and output entries 1 and 2.
    ''' </summary>
    Dim m_IN(255) As Visam.IFB.PV_Struct
    Dim m_Out(255) As Visam.IFB.PV_Struct
    Dim m_Name As String = "CALLARO FB TAy_DayCopy"
    ''' <summary>
    ''' Reported to the host as 3 inputs and 2 outputs, matching the descriptions offered for
    ''' indices 0 to 2 and 0 to 1.
    ''' </summary>
    Dim m_IN_Parameter_Length As Integer = 3
    Dim m_Out_Parameter_Length As Integer = 2
    Dim strMessageboxtext As String = ""

    ''' <summary>
    ''' A value of -1 makes FB_Execute return before any output is written; FB_Reset sets it back to
    ''' 0.
    ''' </summary>
    Dim p_FB_Paused As Integer
    Dim p_ErrorString As String = ""


    Dim Categories() As String = {"none", "logic", "data_management", "math_functions", "converter", "impulse_signal_gen", "management_ratios", "timer", "control", "handling_input_ass"}

    Dim m_MainForm As Object

    ''' <summary>
    ''' Set only by the Catch in FB_Execute and by the host; nothing shown clears it, so it keeps
    ''' the latest failure text after later successful runs.
    ''' </summary>
    Public Property FB_ErrorText As String Implements FB_Interfaces.Lannetec.IFB.FB_ErrorText
        Get
            Return p_ErrorString
        End Get
        Set(ByVal value As String)
            p_ErrorString = value
        End Set
    End Property

    Sub New()

    End Sub
    Public Property FB_Paused() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Paused
        Get
            Return p_FB_Paused
        End Get
        Set(ByVal value As Integer)
            p_FB_Paused = value
        End Set
    End Property
    Public ReadOnly Property FB_Threaded() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Threaded
        Get
            Return 0
        End Get

    End Property
    Sub FB_Init(ByRef IN_P() As Visam.IFB.PV_Struct, ByRef Out_P() As Visam.IFB.PV_Struct, ByVal Bedingung As Integer) Implements FB_Interfaces.Lannetec.IFB.FB_Init

        ' Slots past the passed lengths keep whatever an earlier FB_Init left there.
        For i = 0 To IN_P.Length - 1
            m_IN(i) = IN_P(i)
        Next

        For i = 0 To Out_P.Length - 1
            m_Out(i) = Out_P(i)
        Next

        ' Both branches only warn: initialization still completes, and FB_Execute repeats the
        ' length test on every call. The message box runs on its own thread so FB_Init returns
        ' without waiting for it to be closed; that thread reads strMessageboxtext when it starts,
        ' so a later write to the field before then changes the text shown.
        If (VDF.Array_Length(m_IN(1).GR, m_IN(1).PV) = 0) Then
            Me.strMessageboxtext = "FB INIT Failed, no Timer Array at Input 1" & vbNewLine & FB_Name & vbNewLine & FB_Version & vbNewLine & IN_P(1).GR.ToString & "/" & IN_P(1).PV.ToString
            Dim myThread As New System.Threading.Thread(AddressOf ShowMSG_Error)
            myThread.Start()
        ElseIf (VDF.Array_Length(m_IN(1).GR, m_IN(1).PV) < 1938) Then
            Me.strMessageboxtext = "FB INIT Failed, Timer Array must be at least 1940 Words long" & vbNewLine & FB_Name & vbNewLine & FB_Version & vbNewLine & IN_P(1).GR.ToString & "/" & IN_P(1).PV.ToString
            Dim myThread As New System.Threading.Thread(AddressOf ShowMSG_Error)
            myThread.Start()
        End If

    End Sub

    Private Sub ShowMSG_Info()
        MsgBox(strMessageboxtext, MsgBoxStyle.Information)
    End Sub
    ''' <summary>
    ''' Thread entry point used by FB_Init; it takes no arguments, which is why the text travels
    ''' through the strMessageboxtext field.
    ''' </summary>
    Private Sub ShowMSG_Error()
        MsgBox(strMessageboxtext, MsgBoxStyle.Critical)
    End Sub
    Sub FB_Close() Implements FB_Interfaces.Lannetec.IFB.FB_Close

    End Sub
    ''' <summary>
    ''' No Return is given, so the function yields 0.
    ''' </summary>
    Function FB_Reset() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Reset
        p_FB_Paused = 0
    End Function
    ''' <summary>
    ''' No Return value is set on any path, so the host always gets 0; results travel only through
    ''' the output bits and FB_ErrorText.
    ''' </summary>
    Function FB_Execute() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Execute

        Try

            If Me.FB_Paused = -1 Then Exit Function
            ' The fifth argument carries the bit value: output 1 gets 0 and output 2 gets 1 here,
            ' the reverse of what a successful copy writes. A paused block skips this, so its
            ' outputs keep their last state.
            If Me.m_Out(1).Anzahl = 1 Then VDF.WriteBitB(Me.m_Out(1).GR, Me.m_Out(1).PV, Me.m_Out(1).Offset, 1, 0, 0)
            If Me.m_Out(2).Anzahl = 1 Then VDF.WriteBitB(Me.m_Out(2).GR, Me.m_Out(2).PV, Me.m_Out(2).Offset, 1, 1, 0)
            ' This threshold must match the one in FB_Init. A table that is too short is skipped
            ' silently, with the outputs left at not done.
            If (VDF.Array_Length(m_IN(1).GR, m_IN(1).PV) < 1938) Then Exit Function

            ' Words copied per day block.
            Const cLaenge As Integer = 94   'a0 bis z9

            Dim x As Integer = 0
            Dim zielTag As Integer = 0
            Dim quellTag As Integer = 0
            Dim gr As Integer = m_IN(1).GR
            Dim pv As Integer = m_IN(1).PV

            Dim von As Integer
            Dim bis As Integer       '1=Montag bis 15=alle

            ' Constant text takes priority over a binding. CInt throws on non-numeric text, and
            ' the Catch turns that into FB_ErrorText. Without a constant, the value is read from
            ' the variable only when Anzahl exceeds 15; otherwise the call ends with outputs at
            ' not done.
            If Not m_IN(2).Konstante Is Nothing AndAlso m_IN(2).Konstante.Length > 0 Then
                von = CInt(m_IN(2).Konstante)
            ElseIf m_IN(2).Anzahl > 15 Then
                von = VDF.ReadInt(m_IN(2).GR, m_IN(2).PV)
            Else
                Exit Function
            End If

            ' Values outside 1..15 end the call without copying, so the outputs stay at not
            ' done.
            If von < 1 Or von > 15 Then Exit Function

            ' Same lookup order as for von: constant text first, then a bound variable with Anzahl
            ' above 15.
            If Not m_IN(3).Konstante Is Nothing AndAlso m_IN(3).Konstante.Length > 0 Then
                bis = CInt(m_IN(3).Konstante)
            ElseIf m_IN(3).Anzahl > 15 Then
                bis = VDF.ReadInt(m_IN(3).GR, m_IN(3).PV)
            Else
                Exit Function
            End If

            If bis < 1 Or bis > 15 Then Exit Function

            ' Copying a day onto itself would change nothing, so the outputs stay at not done.
            If von = bis Then Exit Function

            ' Each day's block starts at day*100+337, so blocks lie 100 words apart and 94 are
            ' copied, leaving 6 words between blocks untouched. For von=2 and bis=5 the offsets
            ' are 537 and 837. The largest day, 15, starts at 1837 and ends at 1930, inside the
            ' 1938-word minimum checked above.
            zielTag = von * 100 + 337
            quellTag = bis * 100 + 337

            ' Both sides use the same table (gr, pv); the offset derived from von is passed before
            ' the one derived from bis, with cLaenge as the word count.
            VDF.Array_Copy(gr, pv, gr, pv, zielTag, quellTag, cLaenge)

            ' The output is written only when it is bound to a single bit. Output 1 is set to 1
            ' and output 2 to 0 after every copy. Both are reset at the start of each execution.
            If Me.m_Out(1).Anzahl = 1 Then
                VDF.WriteBitB(Me.m_Out(1).GR, Me.m_Out(1).PV, Me.m_Out(1).Offset, 1, 1, 0)
            End If

            If Me.m_Out(2).Anzahl = 1 Then
                VDF.WriteBitB(Me.m_Out(2).GR, Me.m_Out(2).PV, Me.m_Out(2).Offset, 1, 0, 0)
            End If

        Catch ex As Exception
            ' Exceptions are not passed on to the host. The full exception text is stored in
            ' FB_ErrorText instead, and the outputs stay at not done.
            p_ErrorString = ex.ToString
        End Try

    End Function
    ''' <summary>
    ''' Does nothing and returns 0; the block takes its descriptors only from FB_Init.
    ''' </summary>
    Function FB_Execute(ByRef IN_P() As Visam.IFB.PV_Struct, ByRef Out_P() As Visam.IFB.PV_Struct, ByRef Fehlerstring As String) As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Execute

    End Function
    Public ReadOnly Property FB_Vendor() As String Implements FB_Interfaces.Lannetec.IFB.FB_Vendor
        Get
            Return "Jan Muster"
        End Get

    End Property
    Public ReadOnly Property FB_Copyright() As String Implements FB_Interfaces.Lannetec.IFB.FB_Copyright
        Get
            Return "(c) 2016 Muster Automation GmbH, www.muster-automation.example"
        End Get

    End Property

    Public ReadOnly Property FB_Version() As String Implements FB_Interfaces.Lannetec.IFB.FB_Version
        Get
            Return "1.0.0.8"

        End Get
    End Property
    Public ReadOnly Property FB_DateCreated() As String Implements FB_Interfaces.Lannetec.IFB.FB_DateCreated
        Get
            Return "2016.04.08"
        End Get

    End Property
    Public ReadOnly Property FB_IsLicensed() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_IsLicensed
        Get
            Return 1
        End Get
    End Property

    ''' <summary>
    ''' Sums the character codes and returns the rounded square root as text. For "AB": 65+66=131,
    ''' sqrt is about 11.45, result "11". Empty text returns an empty string without summing.
    ''' </summary>
    Function FB_CRC(ByVal t As String) As String Implements FB_Interfaces.Lannetec.IFB.FB_CRC
        'bildet eine 16-Bit Hash-Summe
        'Dient dem Kopierschutz
        '**********************************
        If t.Length = 0 Then Return ""
        Dim crc As Integer
        For i = 0 To t.Length - 1
            crc += Asc(t.Substring(i, 1))
        Next

        ' CInt rounds to the nearest integer, with halves going to the even neighbour.
        crc = CInt(Math.Sqrt(crc))

        Return crc.ToString

    End Function

    ReadOnly Property FB_RunningTime() As Long Implements FB_Interfaces.Lannetec.IFB.FB_RunningTime
        Get
            Return m_FB_RunningTime
        End Get
    End Property

    ''' <summary>
    ''' Index 0 is the table, 1 and 2 are the day numbers; any higher index reports BIT even though
    ''' only three inputs are declared.
    ''' </summary>
    ReadOnly Property IN_Parameter_Type(ByVal Index As Integer) As String Implements FB_Interfaces.Lannetec.IFB.IN_Parameter_Type
        Get
            Select Case Index
                Case 0
                    Return "ARRAY INT"
                Case 1, 2
                    Return "INT"
                Case Else
                    Return "BIT"
            End Select
        End Get
    End Property
    ReadOnly Property IN_Parameter_Optional(ByVal Index As Integer) As Integer Implements FB_Interfaces.Lannetec.IFB.IN_Parameter_Optional
        Get

            Select Case Index
                Case 0, 1, 2
                    Return 2
                Case Else
                    Return 0
            End Select
        End Get
    End Property

    ReadOnly Property IN_Parameter_Description(ByVal Index As Integer) As String Implements FB_Interfaces.Lannetec.IFB.IN_Parameter_Description
        Get
            Select Case Index
                ' Index -1 is not a parameter; it returns the block's category name, here "timer".
                Case -1

                    Return Categories(CategorieType.timer)
                Case 0
                    Return "Array of INT"
                Case 1
                    Return "from Day"
                Case 2
                    Return "to Day"


                Case Else
                    Return ""

            End Select
        End Get
    End Property
    ReadOnly Property IN_Parameter_Length() As Integer Implements FB_Interfaces.Lannetec.IFB.IN_Parameter_Length
        Get
            Return m_IN_Parameter_Length
        End Get
    End Property
    ReadOnly Property Out_Parameter_Type(ByVal Index As Integer) As String Implements FB_Interfaces.Lannetec.IFB.Out_Parameter_Type
        Get

            Select Case Index
                Case 0
                    Return "BIT"

                Case 1
                    Return "BIT"

                Case Else
                    Return "BIT"
            End Select
        End Get
    End Property

    ReadOnly Property Out_Parameter_Description(ByVal Index As Integer) As String Implements FB_Interfaces.Lannetec.IFB.Out_Parameter_Description
        Get
            ' Index 0 is set to 1 after a copy, index 1 is its complement.
            Select Case Index
                Case 0
                    Return "done"
                Case 1
                    Return "done neg."

                Case Else
                    Return ""
            End Select
        End Get
    End Property
    ReadOnly Property OUT_Parameter_Optional(ByVal Index As Integer) As Integer Implements FB_Interfaces.Lannetec.IFB.Out_Parameter_Optional
        Get
            Select Case Index
                Case 0, 1
                    Return 0
                Case Else
                    Return 0
            End Select
        End Get
    End Property
    ReadOnly Property Out_Parameter_Length() As Integer Implements FB_Interfaces.Lannetec.IFB.Out_Parameter_Length
        Get
            Return m_Out_Parameter_Length
        End Get
    End Property

    Property FB_Condition() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Condition
        Get
            Return m_Condition
        End Get
        Set(ByVal Value As Integer)
            m_Condition = Value
        End Set
    End Property
    ReadOnly Property FB_ConditionMust() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_ConditionMust
        Get
            Return -1
        End Get
    End Property

    Property FB_LanguageID() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_LanguageID
        Get
            Return m_LanguageID
        End Get
        Set(ByVal Value As Integer)
            m_LanguageID = Value
        End Set
    End Property

    ReadOnly Property FB_Description() As String Implements FB_Interfaces.Lannetec.IFB.FB_Description
        'Das reine FB-Beschreibung, der Text ist auf alle Fälle in ein XML-File auszulagern
        '************************************************************************
        Get

            ' Any language ID other than 0 falls back to the English text.
            Select Case m_LanguageID
                Case 0
                    Return "Zeitschalter-Array Tag kopieren"
                Case 1
                    Return "timer-switch array copy day"
                Case Else
                    Return "timer-switch array copy day"
            End Select

        End Get
    End Property

    Property FB_Name() As String Implements FB_Interfaces.Lannetec.IFB.FB_Name
        Get
            Return m_Name
        End Get
        Set(ByVal Value As String)
            m_Name = Value
        End Set

    End Property

    Property FB_NR() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_NR
        Get
            Return m_FB_NR
        End Get
        Set(ByVal Value As Integer)
            m_FB_NR = Value
        End Set
    End Property

    Public Property FB_Timeout() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Timeout
        'Was immer du willst, es ist am Ende eine ganze Zahl, evtl. verwendet man 1000 für 1 Sekunde
        '********************************************************************************************
        Get
            Return m_Timeout

        End Get

        Set(ByVal Value As Integer)
            m_Timeout = Value

        End Set

    End Property

    ReadOnly Property FB_Available_in_CE() As Boolean Implements FB_Interfaces.Lannetec.IFB.FB_Available_in_CE
        Get
            Return True
        End Get
    End Property

    ReadOnly Property FB_Available_in_Win32() As Boolean Implements FB_Interfaces.Lannetec.IFB.FB_Available_in_Win32
        Get
            Return True
        End Get
    End Property

    ReadOnly Property FB_64BitNeeded() As Boolean Implements FB_Interfaces.Lannetec.IFB.FB_64BitNeeded
        Get
            Return False
        End Get
    End Property

    ReadOnly Property FB_GUI() As Boolean Implements FB_Interfaces.Lannetec.IFB.FB_GUI
        Get
            Return False
        End Get
    End Property

    ''' <summary>
    ''' The Form argument is ignored; a single reference is stored and returned whatever is passed.
    ''' </summary>
    Property FB_MainForm(Form As Object) As Object Implements FB_Interfaces.Lannetec.IFB.FB_MainForm
        Get
            Return m_MainForm
        End Get
        Set(Value As Object)
            m_MainForm = Value

        End Set
    End Property

    ''' <summary>
    ''' Must be set before FB_Init, which calls it outside any Try and throws if it is Nothing. In
    ''' FB_Execute the same failure is caught and stored in FB_ErrorText.
    ''' </summary>
    Property VDF() As Visam.IVDF Implements FB_Interfaces.Lannetec.IFB.VDF
        Get
            Return m_VDF

        End Get

        Set(ByVal Value As Visam.IVDF)
            m_VDF = Value

        End Set

    End Property

    Property CALROZO() As Visam.IVOK Implements FB_Interfaces.Lannetec.IFB.CALROZO
        Get
            Return m_CALROZO
        End Get

        Set(ByVal Value As Visam.IVOK)
            m_CALROZO = Value

        End Set

    End Property

    Property DEBUG() As Visam.IDEBUG Implements FB_Interfaces.Lannetec.IFB.DEBUG
        Get
            Return m_DEBUG
        End Get
        Set(ByVal Value As Visam.IDEBUG)
            m_DEBUG = Value
        End Set
    End Property

    Property VISAMVB() As Visam.IVISAMVB Implements FB_Interfaces.Lannetec.IFB.VISAMVB
        Get
            Return m_VISAMVB
        End Get
        Set(ByVal Value As Visam.IVISAMVB)
            m_VISAMVB = Value
        End Set
    End Property



End Class
