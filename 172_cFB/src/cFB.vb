' Implements a function block that copies a whole array, or a range of it, from one group/PV
' address to another through the VDF object. The host passes the parameter tables to FB_Init,
' which copies them into m_IN and m_Out, and sets VDF before FB_Execute runs. FB_Execute reads the
' two addresses plus an optional start index pair and count from m_IN, and validates them into a
' status code. It then either reports that code or does the copy, writing the count and two done
' bits to the m_Out slots. The remaining members return fixed metadata about the parameters, the
' block name and its description.
Imports System
Imports System.Math
Imports System.Threading
Imports System.Runtime
Imports System.Runtime.InteropServices

Imports System.ComponentModel

Imports FB_Interfaces


Imports Microsoft.VisualBasic


Public Class cFB
    Implements FB_Interfaces.Lannetec.IFB

    Private m_VDF As Visam.IVDF
    Private m_DEBUG As Visam.IDEBUG
    Private m_CALROZO As Visam.IVOK
    Private m_VISAMVB As Visam.IVISAMVB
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
    ''' Parameter tables filled by FB_Init, each with 256 entries (0 to 255); FB_Execute reads
    ''' m_IN(1) to m_IN(7) and writes m_Out(1) to m_Out(3).
    ''' </summary>
    Private m_IN(255) As FB_Interfaces.Lannetec.IFB.PV_Struct
    Private m_Out(255) As FB_Interfaces.Lannetec.IFB.PV_Struct

    Private m_Name As String = "CALLARO FB ArrayINT_Copy"
    ''' <summary>
    ''' These counts match the entries described by IN_Parameter_Description (0 to 6) and
    ''' Out_Parameter_Description (0 to 2).
    ''' </summary>
    Private m_IN_Parameter_Length As Integer = 7
    Private m_Out_Parameter_Length As Integer = 3
    Dim strMessageboxtext As String = ""
    Public Property FB_ErrorText() As String Implements FB_Interfaces.Lannetec.IFB.FB_ErrorText
        Get
            Return p_ErrorString
        End Get
        Set(ByVal value As String)
            p_ErrorString = value
        End Set
    End Property
'###########################################################################################################################################
    Private p_FB_Paused As Integer
    Private p_ErrorString As String = ""
    ''' <summary>
    ''' Indexed by CategorieType values; IN_Parameter_Description(-1) uses it to return the category
    ''' name.
    ''' </summary>
    Private Categories() As String = {"none", "logic", "data_management", "math_functions", "converter", "impulse_signal_gen", "management_ratios", "timer", "controlling", "handling_input_ass"}

    Private Enum CategorieType As Integer
        none = 0
        logic = 1
        data_management = 2
        math_functions = 3
        converter = 4
        impulse_signal_gen = 5
        management_ratios = 6
        timer = 7
        controlling = 8
        handling_input_ass = 9
    End Enum

    ''' <summary>
    ''' The numeric codes jump from 14 to 30, so values 15 to 29 have no name here.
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

    ''' <summary>
    ''' Copies each passed entry into the fixed 256-slot tables; Bedingung is not used. An array
    ''' with more than 256 entries throws on the copy, and slots beyond the passed length keep their
    ''' earlier contents.
    ''' </summary>
    Public Sub FB_Init(ByRef IN_P() As FB_Interfaces.Lannetec.IFB.PV_Struct, ByRef Out_P() As FB_Interfaces.Lannetec.IFB.PV_Struct, ByVal Bedingung As Integer) Implements FB_Interfaces.Lannetec.IFB.FB_Init
        Dim i As Integer
        Dim j As Integer
        For i = 0 To IN_P.Length - 1
            m_IN(i) = IN_P(i)
        Next
        For j = 0 To Out_P.Length - 1
            m_Out(j) = Out_P(j)
        Next
    End Sub

    ''' <summary>
    ''' Both helpers show strMessageboxtext in a modal box and differ only in the icon style.
    ''' </summary>
    Private Sub ShowMSG_Info()
        MsgBox(strMessageboxtext, MsgBoxStyle.Information)
    End Sub

    Private Sub ShowMSG_Error()
        MsgBox(strMessageboxtext, MsgBoxStyle.Critical)
    End Sub

    Public Sub FB_Close() Implements FB_Interfaces.Lannetec.IFB.FB_Close
    End Sub

    ''' <summary>
    ''' Clears the pause flag so FB_Execute no longer exits early on -1.
    ''' </summary>
    Public Function FB_Reset() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Reset
        p_FB_Paused = 0
    End Function
'***************************************************************************************************-------------------------------------------
'ErrorNr
'-11 array empty
'-12 too more elements 
'-13 not enough source elements
'-----------------------------------------------------------

    Public Function FB_Execute() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Execute
        ' Any exception is caught and stored as text in p_ErrorString, for example a non-numeric
        ' Konstante that cannot be converted to Integer, or a VDF that was never set. The function
        ' still returns 0, so callers must read FB_ErrorText to see the failure.
        Try

            ' A paused block does nothing and returns the Integer default 0.
            If FB_Paused = -1 Then Exit Function
            Dim i
            Dim Gruppe1 As Integer = 0
            Dim PV1 As Integer = 0
            Dim Gruppe2 As Integer = 0
            Dim PV2 As Integer = 0
            Dim Anzahl As Integer = 0
            Dim sourceStart As Integer = 0
            Dim destinationStart As Integer = 0
            Dim z_Arraylength As Integer
            Dim z_Arraylength2 As Integer
            ' SES starts at 0 and each failing check below overwrites it, so the last failing
            ' check decides the code reported. For example, a missing first input (-1) followed by
            ' an empty array ends as -11.
            Dim SES As Integer


            ' Defaults taken from the table entries; each is replaced below when its slot carries
            ' a constant or is read from VDF.
            Gruppe1 = m_IN(1).GR
            PV1 = m_IN(1).PV
            Gruppe2 = m_IN(2).GR
            PV2 = m_IN(2).PV
            i = 1
            ' A non-empty Konstante is converted implicitly from string to Integer. Otherwise the
            ' value is read from VDF only when the slot's Anzahl exceeds 7, and if not, this
            ' required input is flagged with -1. The next three slots flag -2, -3 and -4 the same
            ' way.
            If m_IN(i).Konstante IsNot Nothing AndAlso m_IN(i).Konstante.Length > 0 Then
                Gruppe1 = m_IN(i).Konstante
            Else
                If m_IN(i).Anzahl > 7 Then
                    Gruppe1 = VDF.ReadInt(m_IN(i).GR, m_IN(i).PV)
                Else
                    SES = -1
                End If
            End If

            i = 2
            If m_IN(i).Konstante IsNot Nothing AndAlso m_IN(i).Konstante.Length > 0 Then
                PV1 = m_IN(i).Konstante
            Else
                If m_IN(i).Anzahl > 7 Then
                    PV1 = VDF.ReadInt(m_IN(i).GR, m_IN(i).PV)
                Else
                    SES = -2
                End If
            End If

            i = 3
            If m_IN(i).Konstante IsNot Nothing AndAlso m_IN(i).Konstante.Length > 0 Then
                Gruppe2 = m_IN(i).Konstante
            Else
                If m_IN(i).Anzahl > 7 Then
                    Gruppe2 = VDF.ReadInt(m_IN(i).GR, m_IN(i).PV)
                Else
                    SES = -3
                End If
            End If

            i = 4
            If m_IN(i).Konstante IsNot Nothing AndAlso m_IN(i).Konstante.Length > 0 Then
                PV2 = m_IN(i).Konstante
            Else
                If m_IN(i).Anzahl > 7 Then
                    PV2 = VDF.ReadInt(m_IN(i).GR, m_IN(i).PV)
                Else
                    SES = -4
                End If
            End If

            ' Group and PV addresses must lie in 0 to 255; for example Gruppe2 = 300 sets -7.
            If Gruppe1 > 255 Or Gruppe1 < 0 Then SES = -5
            If PV1 > 255 Or PV1 < 0 Then SES = -6
            If Gruppe2 > 255 Or Gruppe2 < 0 Then SES = -7
            If PV2 > 255 Or PV2 < 0 Then SES = -8

            i = 5
            ' The optional start indices and count use a higher threshold: a linked slot is read
            ' only when Anzahl exceeds 15. Otherwise the value stays 0 and no error is set.
            If m_IN(i).Konstante IsNot Nothing AndAlso m_IN(i).Konstante.Length > 0 Then
                sourceStart = m_IN(i).Konstante
            Else
                If m_IN(i).Anzahl > 15 Then
                    sourceStart = VDF.ReadInt(m_IN(i).GR, m_IN(i).PV)
                End If
            End If

            i = 6
            If m_IN(i).Konstante IsNot Nothing AndAlso m_IN(i).Konstante.Length > 0 Then
                destinationStart = m_IN(i).Konstante
            Else
                If m_IN(i).Anzahl > 15 Then
                    destinationStart = VDF.ReadInt(m_IN(i).GR, m_IN(i).PV)
                End If
            End If

            i = 7
            If m_IN(i).Konstante IsNot Nothing AndAlso m_IN(i).Konstante.Length > 0 Then
                Anzahl = m_IN(i).Konstante
            Else
                If m_IN(i).Anzahl > 15 Then
                    Anzahl = VDF.ReadInt(m_IN(i).GR, m_IN(i).PV)
                End If
            End If
            ' Both lengths come from VDF; a length below 1 on either side gives -11.
            z_Arraylength = VDF.Array_Length(Gruppe1, PV1)
            z_Arraylength2 = VDF.Array_Length(Gruppe2, PV2)
            If z_Arraylength < 1 Or z_Arraylength2 < 1 Then SES = -11
            ' A count of 0 means the whole source is copied, so the source must not be longer than
            ' the destination: lengths 10 and 8 give -12. With a count, sourceStart 2 and count 5
            ' on a source of length 6 give 7 > 6 and -13.
            If Anzahl = 0 Then
                If z_Arraylength > z_Arraylength2 Then SES = -12
            Else
                ' A count must not exceed either array length, otherwise -13. The start indices
                ' are added to the count in this check.
                If (sourceStart + Anzahl > z_Arraylength) Or (destinationStart + Anzahl > z_Arraylength2) Then SES = -13
            End If

            ' A negative status is written to m_Out(1) when its Anzahl exceeds 15, and the
            ' function leaves before the copy, so the done bits are not written on failure.
            If SES < 0 Then
                If m_Out(1).Anzahl > 15 Then VDF.WriteInt(m_Out(1).GR, m_Out(1).PV, SES, 0)
                Exit Function
            End If

            If Anzahl = 0 Then
                ' The whole-array copy passes zero start indices and count, and the reported count
                ' is the source length.
                VDF.Array_Copy(Gruppe1, PV1, Gruppe2, PV2, 0, 0, 0)
                If m_Out(1).Anzahl > 15 Then VDF.WriteInt(m_Out(1).GR, m_Out(1).PV, z_Arraylength, 0)
                'Übertragung fertig
                If m_Out(2).Anzahl = 1 Then
                    ' m_Out(2) is written 1 and m_Out(3) 0, each only when its Anzahl equals 1,
                    ' matching their BIT type in Out_Parameter_Type.
                    VDF.WriteBitB(m_Out(2).GR, m_Out(2).PV, m_Out(2).Offset, 1, 1, 0)
                End If
                If m_Out(3).Anzahl = 1 Then
                    VDF.WriteBitB(m_Out(3).GR, m_Out(3).PV, m_Out(3).Offset, 1, 0, 0)
                End If
            Else
                ' The range copy uses the validated start indices, and the reported count is
                ' Anzahl itself.
                VDF.Array_Copy(Gruppe1, PV1, Gruppe2, PV2, sourceStart, destinationStart, Anzahl)
                If m_Out(1).Anzahl > 15 Then VDF.WriteInt(m_Out(1).GR, m_Out(1).PV, Anzahl, 0)
                'Übertragung fertig
                If m_Out(2).Anzahl = 1 Then
                    VDF.WriteBitB(m_Out(2).GR, m_Out(2).PV, m_Out(2).Offset, 1, 1, 0)
                End If
                If m_Out(3).Anzahl = 1 Then
                    VDF.WriteBitB(m_Out(3).GR, m_Out(3).PV, m_Out(3).Offset, 1, 0, 0)
                End If
            End If

        Catch ex As Exception
            p_ErrorString = ex.ToString
        End Try
        Return 0
    End Function

    ''' <summary>
    ''' Overload for the Visam.IFB interface. Its body is empty, so it returns 0 and leaves the
    ''' passed arrays and Fehlerstring unchanged.
    ''' </summary>
    Public Function FB_Execute(ByRef IN_P() As FB_Interfaces.Lannetec.IFB.PV_Struct, ByRef Out_P() As FB_Interfaces.Lannetec.IFB.PV_Struct, ByRef Fehlerstring As String) As Integer Implements Visam.IFB.FB_Execute
    End Function
    ReadOnly Property FB_Vendor() As String Implements FB_Interfaces.Lannetec.IFB.FB_Vendor
        Get
            Return "Jan Beispiel"
        End Get
    End Property
    ReadOnly Property FB_Copyright() As String Implements FB_Interfaces.Lannetec.IFB.FB_Copyright
        Get
            Return "(c) 2019 Sample Controls GmbH, www.samplecontrols.example"
        End Get
    End Property
    ReadOnly Property FB_Version() As String Implements FB_Interfaces.Lannetec.IFB.FB_Version
        Get
            Return "1.0.0.7"
        End Get
    End Property
    ReadOnly Property FB_DateCreated() As String Implements FB_Interfaces.Lannetec.IFB.FB_DateCreated
        Get
            Return "2019.09.05"
        End Get
    End Property
    ReadOnly Property FB_IsLicensed() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_IsLicensed
        Get
            FB_IsLicensed = 1
        End Get
    End Property
    ''' <summary>
    ''' Sums the character codes of t and returns the rounded square root as text; an empty string
    ''' returns an empty string.
    ''' </summary>
    Function FB_CRC(ByVal t As String) As String Implements FB_Interfaces.Lannetec.IFB.FB_CRC
        If t.Length = 0 Then Return ""
        Dim s As Integer
        Dim i As Integer
        For i = 0 To t.Length - 1
            s = s + Asc(t.Substring(i, 1))
        Next
        ' Assigning the Double result to an Integer rounds it: "AB" sums to 65 + 66 = 131, whose
        ' root of about 11.45 becomes 11.
        s = Sqrt(s)
        Dim q As String
        q = s.ToString()
        Return q
    End Function
    Public ReadOnly Property FB_RunningTime() As Long Implements FB_Interfaces.Lannetec.IFB.FB_RunningTime
        Get
            Return m_FB_RunningTime
        End Get
    End Property
    ''' <summary>
    ''' Every index, in or out of range, returns INT.
    ''' </summary>
    Public ReadOnly Property IN_Parameter_Type(ByVal Index As Integer) As String Implements FB_Interfaces.Lannetec.IFB.IN_Parameter_Type
        Get
            Select Case Index
                Case 0 To 3
                    Return "INT"
                Case 4 To 6
                    Return "INT"
                Case Else
                    Return "INT"
            End Select
        End Get
    End Property
    ''' <summary>
    ''' Indices 0 to 3, the two address pairs, are mandatory, while the start indices and count, 4
    ''' to 6, are optional. This matches FB_Execute, which raises -1 to -4 only for the first four
    ''' inputs.
    ''' </summary>
    Public ReadOnly Property IN_Parameter_Optional(ByVal Index As Integer) As Integer Implements FB_Interfaces.Lannetec.IFB.IN_Parameter_Optional
        Get
            Select Case Index
                Case 0 To 3
                    Return 2  ' [2] not optional, no defaultvalue
                Case 4 To 6
                    Return 0  '[0] optional, no defaultvalue
                Case Else
                    Return 0
            End Select
        End Get
    End Property
    ''' <summary>
    ''' Index n describes the slot FB_Execute reads as m_IN(n + 1), so "from Group" is m_IN(1).
    ''' Index -1 returns the category name instead of a parameter.
    ''' </summary>
    Public ReadOnly Property IN_Parameter_Description(ByVal Index As Integer) As String Implements FB_Interfaces.Lannetec.IFB.IN_Parameter_Description
        Get
            Select Case Index
                Case -1 : Return Categories(CategorieType.data_management)
                Case 0 : Return "from Group"
                Case 1 : Return "from PV"
                Case 2 : Return "to Group"
                Case 3 : Return "to PV"
                Case 4 : Return "opt. from Index"
                Case 5 : Return "opt. to Index"
                Case 6 : Return "opt. to count"
                Case Else
                    Return ""
            End Select
        End Get
    End Property
    '  **************************************************

    Public ReadOnly Property IN_Parameter_Length() As Integer Implements FB_Interfaces.Lannetec.IFB.IN_Parameter_Length
        Get
            Return m_IN_Parameter_Length
        End Get
    End Property

    ''' <summary>
    ''' Index 0 is the integer count or status written to m_Out(1); every other index is a bit.
    ''' </summary>
    Public ReadOnly Property Out_Parameter_Type(ByVal Index As Integer) As String Implements FB_Interfaces.Lannetec.IFB.Out_Parameter_Type
        Get
            Select Case Index
                Case 0
                    Return "INT"
                Case 1 To 2 : Return "BIT"
                Case Else
                    Return "BIT"

            End Select
        End Get
    End Property
    '  **************************************************
    Public ReadOnly Property Out_Parameter_Description(ByVal Index As Integer) As String Implements FB_Interfaces.Lannetec.IFB.Out_Parameter_Description
        Get
            Select Case Index

                Case 0 : Return "done count"
                Case 1 : Return "done"
                Case 2 : Return "done neg."
                Case Else
                    Return ""
            End Select
        End Get
    End Property
    ''' <summary>
    ''' Every output index reports 0.
    ''' </summary>
    Public ReadOnly Property OUT_Parameter_Optional(ByVal Index As Integer) As Integer Implements FB_Interfaces.Lannetec.IFB.OUT_Parameter_Optional
        Get
            Select Case Index
                Case 0 To 2
                    Return 0
                Case Else
                    Return 0
            End Select
        End Get
    End Property

    '  **************************************************

    Public ReadOnly Property Out_Parameter_Length() As Integer Implements FB_Interfaces.Lannetec.IFB.Out_Parameter_Length
        Get
            Return m_Out_Parameter_Length
        End Get
    End Property


    Public Property FB_Condition() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Condition
        Get
            Return m_Condition
        End Get
        Set(ByVal Value As Integer)
            m_Condition = Value
        End Set
    End Property
    Public ReadOnly Property FB_ConditionMust() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_ConditionMust
        Get
            Return -1
        End Get
    End Property
    Public Property FB_LanguageID() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_LanguageID
        Get
            Return m_LanguageID
        End Get
        Set(ByVal Value As Integer)
            m_LanguageID = Value
        End Set
    End Property

    ''' <summary>
    ''' Language ID 0 returns the German text; 1 and any other ID return the English text.
    ''' </summary>
    Public ReadOnly Property FB_Description() As String Implements FB_Interfaces.Lannetec.IFB.FB_Description
        Get

            Select Case m_LanguageID
                Case 0 : Return "Array/-Bereich kopieren"

                Case 1 : Return "copy Array/-range"

                Case Else
                    Return "copy Array/-range"
            End Select
        End Get
    End Property
    Public Property FB_Name() As String Implements FB_Interfaces.Lannetec.IFB.FB_Name
        Get
            Return m_Name
        End Get
        Set(ByVal Value As String)
            m_Name = Value
        End Set
    End Property
    Public Property FB_NR() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_NR
        Get
            Return m_FB_NR
        End Get
        Set(ByVal Value As Integer)
            m_FB_NR = Value
        End Set
    End Property

    Public Property FB_Timeout() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Timeout
        Get
            Return m_Timeout
        End Get
        Set(ByVal Value As Integer)
            m_Timeout = Value
        End Set
    End Property
    Public ReadOnly Property FB_Available_in_CE() As Boolean Implements FB_Interfaces.Lannetec.IFB.FB_Available_in_CE
        Get
            Return True
        End Get
    End Property
    Public ReadOnly Property FB_Available_in_Win32() As Boolean Implements FB_Interfaces.Lannetec.IFB.FB_Available_in_Win32
        Get
            Return True
        End Get
    End Property
    Public ReadOnly Property FB_64BitNeeded() As Boolean Implements FB_Interfaces.Lannetec.IFB.FB_64BitNeeded
        Get
            Return False
        End Get
    End Property
    Public ReadOnly Property FB_GUI() As Boolean Implements FB_Interfaces.Lannetec.IFB.FB_GUI
        Get
            Return False
        End Get

    End Property
    Dim m_MainForm As Object

    ''' <summary>
    ''' The Form argument is ignored; the getter and setter only use m_MainForm.
    ''' </summary>
    Public Property FB_MainForm(ByVal Form As Object) As Object Implements FB_Interfaces.Lannetec.IFB.FB_MainForm
        Get
            Return m_MainForm
        End Get
        Set(ByVal Value As Object)
            m_MainForm = Value

        End Set
    End Property

    ''' <summary>
    ''' FB_Execute reads and writes all process values through this object, so it must be set before
    ''' execution.
    ''' </summary>
    Public Property VDF() As Visam.IVDF Implements Visam.IFB.VDF
        Get
            Return m_VDF
        End Get
        Set(ByVal Value As Visam.IVDF)
            m_VDF = Value
        End Set
    End Property
    Public Property CALROZO() As Visam.IVOK Implements Visam.IFB.CALROZO
        Get
            Return m_CALROZO
        End Get
        Set(ByVal Value As Visam.IVOK)
            m_CALROZO = Value
        End Set
    End Property
    Public Property DEBUG() As Visam.IDEBUG Implements Visam.IFB.DEBUG
        Get
            Return m_DEBUG
        End Get
        Set(ByVal Value As Visam.IDEBUG)
            m_DEBUG = Value
        End Set
    End Property
    Public Property VISAMVB() As Visam.IVISAMVB Implements Visam.IFB.VISAMVB
        Get
            Return m_VISAMVB
        End Get
        Set(ByVal Value As Visam.IVISAMVB)
            m_VISAMVB = Value
        End Set
    End Property
End Class
