' Implements a function block that uses a selector to pick one of eight integer inputs and writes
' that value to an integer output. The caller passes parameter descriptors to FB_Init, which
' copies them into the fixed m_IN and m_Out arrays, and sets the VDF data interface through its
' property. FB_Execute then reads the selector from m_IN(1) and the chosen value from one of
' m_IN(2) to m_IN(9). It writes that value through VDF only when it differs from the last value
' written, which is kept in SpeicherWert. The remaining members report fixed metadata: parameter
' types, descriptions, optional codes, counts and descriptive strings.
Imports System
Imports System.String
Imports FB_Interfaces.Lannetec

Public Class cFB
    Implements IFB

    ''' <summary>
    ''' Backs the VDF property, and FB_Execute does every read and write through it. If it is still
    ''' Nothing when FB_Execute runs, the NullReferenceException is caught and stored as error text.
    ''' </summary>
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
    Private m_FB_NR As Int32
    ''' <summary>
    ''' Both arrays have 256 slots, 0 to 255. FB_Init fills them by index, and FB_Execute reads
    ''' slots 1 to 9 of m_IN and slot 1 of m_Out.
    ''' </summary>
    Private m_IN(255) As PV_Struct
    Private m_Out(255) As PV_Struct
    Private m_Name As String = "CALLARO FB Swi_to_Value"
    Private m_IN_Parameter_Length As Integer = 9
    Private m_Out_Parameter_Length As Integer = 1
    ''' <summary>
    ''' Holds the last value written to the output and starts at 0, so a selected value of 0 is not
    ''' written until some other value has been written first.
    ''' </summary>
    Private SpeicherWert As Integer                               ' Out > DB


    ''' <summary>
    ''' Member order must match the Categories array, because IN_Parameter_Description indexes that
    ''' array with a member of this enum; converter = 4 gives "converter".
    ''' </summary>
    Private Enum CategorieType
        none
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
    ''' Members without an explicit value count up from the one before: FB_No_condition is 0 and
    ''' FB_Jahreswechsel is 14. After FB_Bildwechsel = 30 the rest continue from 31 to 36, as the
    ''' trailing notes state.
    ''' </summary>
    Private Enum Conditions
        FB_No_condition ' = 0
        FB_Zyklisch     ' = 1
        FB_VDF_BEDINGUNG ' = 2 ' nur Windows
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
        FB_Bildwechsel = 30 ' =30  'nur Windows
        FB_Startabgeschlossen
        FB_Beenden
        FB_FehlerCALROZO
        FB_Feldeingabe
        FB_LayerÄnderung ' =35
        FB_LAST ' =36
    End Enum
    Private strMessageboxtext As String = ""
    Private p_ErrorString As String = ""
    ''' <summary>
    ''' Holds the text of the last exception caught in FB_Execute. FB_Execute never clears it, so
    ''' the text survives later runs that succeed.
    ''' </summary>
    Public Property FB_ErrorText() As String Implements FB_Interfaces.Lannetec.IFB.FB_ErrorText
        Get
            Return p_ErrorString
        End Get
        Set(ByVal value As String)
            p_ErrorString = value
        End Set
    End Property

    Private Categories() As String = {"none", "logic", "data_management", "math_functions", "converter", "impulse_signal_gen", "management_ratios", "timer", "control", "handling_input_ass"}

    ''' <summary>
    ''' Both accessors are empty, so a read yields the Integer default 0 and an assigned value is
    ''' dropped. As a result, the pause check in FB_Execute passes on every call.
    ''' </summary>
    Public Property FB_Paused() As Integer Implements IFB.FB_Paused
        Get

        End Get
        Set(ByVal value As Integer)

        End Set
    End Property
    Public ReadOnly Property FB_Threaded() As Integer Implements IFB.FB_Threaded
        Get
            Return 0
        End Get
    End Property

    ''' <summary>
    ''' Copies the descriptors element by element into the 256-slot arrays, so each array passed in
    ''' may hold at most 256 elements. A longer array raises IndexOutOfRangeException, which is not
    ''' caught here, and slots past the passed length keep their earlier contents.
    ''' </summary>
    Public Sub FB_Init(ByRef IN_P() As PV_Struct, ByRef Out_P() As PV_Struct, ByVal Bedingung As Integer) Implements FB_Interfaces.Lannetec.IFB.FB_Init

        For i As Integer = 0 To IN_P.Length - 1
            m_IN(i) = IN_P(i)
        Next
        For i As Integer = 0 To Out_P.Length - 1
            m_Out(i) = Out_P(i)
        Next
    End Sub

    Public Sub FB_Close() Implements FB_Interfaces.Lannetec.IFB.FB_Close

    End Sub

    Public Function FB_Reset() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Reset

    End Function
    ''' <summary>
    ''' Has no Return statement, so every path, including the exception path, returns the Integer
    ''' default 0. Failures show only through FB_ErrorText.
    ''' </summary>
    Public Function FB_Execute() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Execute
        Try
            ' Not binds looser than =, so this reads as Not (FB_Paused = -1).
            If Not FB_Paused = -1 Then

                Dim SwitchWert As Boolean = False
                Dim In_Nr As Object
                Dim Wert As Integer
                In_Nr = 1

                ' Bedingung stays -1 unless slot 1 has a non-empty constant or a bit width from 1
                ' to 14, and in that case the range check below skips all work.
                Dim Bedingung As Integer = -1
                If Not m_IN(In_Nr).Konstante Is Nothing Then                      ' Konstante
                    If m_IN(In_Nr).Konstante.Length > 0 Then
                        ' CInt throws on text that is not numeric; the Catch below stores that
                        ' exception in the error text.
                        Bedingung = CInt(m_IN(In_Nr).Konstante)
                    End If
                ElseIf (m_IN(In_Nr).Anzahl > 0) And (m_IN(In_Nr).Anzahl < 15) Then ' Bedingung muss Bit sein
                    ' A live selector needs a width in Anzahl from 1 to 14. It is read as bits
                    ' from group GR, process value PV, starting at Offset.
                    Bedingung = VDF.ReadBitB(m_IN(In_Nr).GR, m_IN(In_Nr).PV, m_IN(In_Nr).Offset, m_IN(In_Nr).Anzahl)
                End If

                ' Only selectors 0 to 7 are accepted; any other value, including the -1 default,
                ' leaves the output untouched.
                If (Bedingung >= 0) And Bedingung < 8 Then
                    ' Maps the selector to its source slot: 0 reads m_IN(2), 3 reads m_IN(5) and 7
                    ' reads m_IN(9), the last of the nine input slots.
                    Dim InAdr As Integer = Bedingung + 2 ' Adresse vom Quellwert

                    Wert = 0
                    ' The output is written only when m_Out(1) has a width above 15, the same test
                    ' used for integer sources below.
                    If (m_Out(1).Anzahl > 15) Then
                        If Not m_IN(InAdr).Konstante Is Nothing Then
                            If m_IN(InAdr).Konstante.Length > 0 Then
                                Wert = CInt(m_IN(InAdr).Konstante)
                            End If
                        ElseIf (m_IN(InAdr).Anzahl > 15) Then                     ' Wert muss Integer sein
                            ' A source with neither a non-empty constant nor a width above 15
                            ' leaves Wert at 0, so it counts as selecting 0.
                            Wert = VDF.ReadInt(m_IN(InAdr).GR, m_IN(InAdr).PV)
                        End If

                        ' Comparing with the last written value means repeated calls with an
                        ' unchanged selection and source make no further write.
                        If Not (SpeicherWert = Wert) Then           'nun Wert schreiben
                            VDF.WriteInt(m_Out(1).GR, m_Out(1).PV, Wert, 0)
                            SpeicherWert = Wert
                        End If
                    End If
                End If
            End If

        Catch ex As Exception
            ' ex.ToString holds the exception type, message and stack trace.
            p_ErrorString = ex.ToString
        End Try
    End Function

    Public Function FB_Execute(ByRef IN_P() As PV_Struct, ByRef Out_P() As PV_Struct, ByRef Fehlerstring As String) As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Execute

    End Function

    Public ReadOnly Property FB_Vendor() As String Implements FB_Interfaces.Lannetec.IFB.FB_Vendor
        Get
            Return "Telvidor Eltenor"
        End Get
    End Property

    Public ReadOnly Property FB_Copyright() As String Implements FB_Interfaces.Lannetec.IFB.FB_Copyright
        Get
            Return "(c) 2016 LANNETEC GmbH, www.lannetec.example"
        End Get
    End Property

    Public ReadOnly Property FB_Version() As String Implements FB_Interfaces.Lannetec.IFB.FB_Version
        Get
            Return "1.0.0.4"
        End Get
    End Property

    Public ReadOnly Property FB_DateCreated() As String Implements FB_Interfaces.Lannetec.IFB.FB_DateCreated
        Get
            Return "2016.08.12"
        End Get
    End Property

    Public ReadOnly Property FB_IsLicensed() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_IsLicensed
        Get
            Return 1
        End Get
    End Property

    ''' <summary>
    ''' Adds up the Asc code of each character, takes the square root and assigns it to an Integer,
    ''' which rounds: "AB" gives 65 + 66 = 131, sqrt about 11.45, result "11". An empty string
    ''' returns "" before the loop, and a long enough text overflows the Integer sum and throws
    ''' OverflowException.
    ''' </summary>
    Public Function FB_CRC(ByVal t As String) As String Implements FB_Interfaces.Lannetec.IFB.FB_CRC
        Dim crc As Integer
        If t.Length = 0 Then Return ""
        For i As Integer = 0 To t.Length - 1
            crc += Asc(t.Substring(i, 1))
        Next
        crc = System.Math.Sqrt(crc)
        Return crc.ToString
    End Function
    Public ReadOnly Property FB_RunningTime() As Long Implements FB_Interfaces.Lannetec.IFB.FB_RunningTime
        Get
            Return m_FB_RunningTime
        End Get
    End Property

    ''' <summary>
    ''' Index 0 is BYTE and indexes 1 to 8 are INT, covering the 9 slots reported by
    ''' IN_Parameter_Length; any other index falls through to BIT.
    ''' </summary>
    Public ReadOnly Property IN_Parameter_Type(ByVal Index As Integer) As String Implements IFB.IN_Parameter_Type
        Get

            Select Case Index
                Case 0
                    Return "BYTE"
                Case 1, 2, 3, 4, 5, 6, 7, 8
                    Return "INT"
                Case Else : Return "BIT"
            End Select
        End Get
    End Property

    Public ReadOnly Property IN_Parameter_Optional(ByVal Index As Integer) As Integer Implements IFB.IN_Parameter_Optional
        Get
            ' Index 0 gives 2, indexes 1 to 8 give 1 and all others give 0, the same codes
            ' OUT_Parameter_Optional uses for its indexes 0 and 1.
            Select Case Index
                Case 0 : Return 2
                Case 1, 2, 3, 4, 5, 6, 7, 8 : Return 1
                Case Else : Return 0
            End Select

        End Get
    End Property
    Public ReadOnly Property IN_Parameter_Description(ByVal Index As Integer) As String Implements FB_Interfaces.Lannetec.IFB.IN_Parameter_Description
        Get
            Select Case Index
                ' Index -1 returns the block's category name rather than a parameter description.
                Case -1 : Return Categories(CategorieType.converter)
                Case 0 : Return "Switch state"
                ' The label number is one less than the index, so index 1 gives "Value no.0" and
                ' index 8 gives "Value no.7".
                Case 1, 2, 3, 4, 5, 6, 7, 8 : Dim i As Integer = Index - 1 : Return "Value no." & i.ToString
                Case Else : Return ""
            End Select
        End Get
    End Property

    Public ReadOnly Property IN_Parameter_Length() As Integer Implements IFB.IN_Parameter_Length
        Get
            Return m_IN_Parameter_Length
        End Get

    End Property

    Public ReadOnly Property Out_Parameter_Type(ByVal Index As Integer) As String Implements IFB.Out_Parameter_Type
        Get
            ' Index 0 is INT; every other index, including 1, is BIT.
            Select Case Index
                Case 0 : Return "INT"
                Case Else : Return "BIT"
            End Select
        End Get
    End Property

    Public ReadOnly Property Out_Parameter_Description(ByVal Index As Integer) As String Implements IFB.Out_Parameter_Description
        Get
            Select Case Index
                Case 0 : Return "Value"
                Case 1 : Return "Bit active"
                Case Else : Return ""
            End Select
        End Get
    End Property
    Public ReadOnly Property OUT_Parameter_Optional(ByVal Index As Integer) As Integer Implements IFB.Out_Parameter_Optional

        Get
            Select Case Index
                Case 0 : Return 2
                Case 1 : Return 1
                Case Else : Return 0
            End Select
        End Get
    End Property

    Public ReadOnly Property Out_Parameter_Length() As Integer Implements IFB.Out_Parameter_Length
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

    Public ReadOnly Property FB_Description() As String Implements FB_Interfaces.Lannetec.IFB.FB_Description
        Get
            ' Language ID 0 gives the German text; every other ID gives the English one.
            Select Case m_LanguageID
                Case 0 : Return "Setzt Wert für ein Schalter-Status"
                Case 1 : Return "Set value for a switch state"
                Case Else : Return "Set value for a switch state"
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

    Private m_MainForm As Object
    Public Property FB_MainForm(ByVal Form As Object) As Object Implements FB_Interfaces.Lannetec.IFB.FB_MainForm
        Get
            Return m_MainForm
        End Get
        Set(ByVal Value As Object)
            m_MainForm = Value
        End Set
    End Property

    ''' <summary>
    ''' Must be assigned before the first FB_Execute call, since FB_Execute reaches VDF only through
    ''' this property.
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
End Class
