' Implements a function block that keeps only the most recently switched-on bit of an input bit
' range active. The host hands over parameter descriptors through FB_Init, assigns the VDF
' interface, and then calls the parameterless FB_Execute again and again. Each call reads the bits
' through VDF and clears any bit that was already on in an earlier call, unless it is the
' remembered last one. It then writes the 1-based number of the last active bit and an
' any-bit-active flag to the output descriptors. BitAry and LastActivBit carry state from one call
' to the next, and the remaining members report metadata and parameter layout to the host.
Imports FB_Interfaces.Lannetec

Imports System.Runtime.InteropServices


Public Class cFB
    Implements IFB

#Region "Member variables"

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

    ''' <summary>
    ''' Fixed 256-slot descriptor tables filled by FB_Init; FB_Execute reads only slot 1 of m_IN and
    ''' slots 1 and 2 of m_Out.
    ''' </summary>
    Private m_IN(255) As IFB.PV_Struct
    Private m_Out(255) As IFB.PV_Struct

    Private m_Name As String = "CALLARO FB One of 64"

    Private m_IN_Parameter_Length As Integer = 1

    Private m_Out_Parameter_Length As Integer = 2

    ''' <summary>
    ''' Indices 0 to 64 give 65 entries, of which FB_Execute uses 0 to 63; entry n records that bit
    ''' n+1 was seen on in an earlier call.
    ''' </summary>
    Private BitAry(64) As Boolean
    ''' <summary>
    ''' Holds the 1-based number of the bit treated as the last activated one; it starts at 0, which
    ''' matches no bit.
    ''' </summary>
    Private LastActivBit As Int16

    Private strMessageboxtext As String = ""

    Private p_ErrorString As String = ""
    ''' <summary>
    ''' The order must stay aligned with CategorieType, because IN_Parameter_Description indexes
    ''' this array with an enum value.
    ''' </summary>
    Private Categories() As String = {"none", "logic", "data_management", "math_functions", "converter", "impulse_signal_gen", "management_ratios", "timer", "control", "handling_input_ass"}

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

    Public Property FB_ErrorText() As String Implements IFB.FB_ErrorText
        Get
            Return p_ErrorString
        End Get
        Set(ByVal Value As String)

            p_ErrorString = Value

        End Set
    End Property


#End Region
    Public Property FB_Paused() As Integer Implements IFB.FB_Paused
        Get
        End Get
        Set(ByVal value As Integer)
        End Set
    End Property
    Public ReadOnly Property FB_Threaded() As Integer Implements IFB.FB_Threaded
        Get


            FB_Threaded = 0


        End Get
    End Property

    Private Enum Conditions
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
    ''' Copies each descriptor into the same slot of the member tables, so slot numbers keep their
    ''' meaning; more than 256 entries in either array would throw an index error.
    ''' </summary>
    Public Sub FB_Init(ByRef IN_P() As IFB.PV_Struct, ByRef Out_P() As IFB.PV_Struct, ByVal Bedingung As Integer) Implements IFB.FB_Init

        For i As Integer = 0 To IN_P.Length - 1

            m_IN(i) = IN_P(i)

        Next

        For i As Integer = 0 To Out_P.Length - 1

            m_Out(i) = Out_P(i)

        Next

    End Sub

    Public Sub FB_Close() Implements IFB.FB_Close

    End Sub

    Public Function FB_Reset() As Integer Implements IFB.FB_Reset

    End Function

   

    Public Function FB_Execute() As Integer Implements IFB.FB_Execute

        Try

            If FB_Paused = -1 Then
                Exit Function
            End If

            Dim i As Int16
            Dim j As Int16
            Dim Byteanzahl As Integer = 0
            Dim Bytenr As Int16 = 0
            Dim ActivBitFound As Boolean = False
            Dim Idx As Object

            ' Idx holds the value 1 as an Object and is converted when used as an array index, so
            ' m_IN(1) is the bit-range descriptor.
            Idx = 1

            ' Anzahl is the number of bits to watch; zero or a negative count skips the whole pass
            ' and writes no outputs.
            If m_IN(Idx).Anzahl > 0 Then

                Byteanzahl = m_IN(Idx).Anzahl
                ' Capped at 64 because BitAry covers only 64 bits.
                If Byteanzahl > 64 Then
                    Byteanzahl = 64
                End If

                If Byteanzahl > 15 Then
                    ' Integer division gives the index of the last word touched.
                    ' For example, 64 bits give 3 (words 0 to 3) and 32 bits give 1 (words 0 and
                    ' 1).
                    Bytenr = (Byteanzahl - 1) \ 16
                Else
                    Bytenr = 0
                End If


                ' Each j addresses one 16-bit word starting at the descriptor's PV address, so
                ' word j sits at PV + j.
                For j = 0 To Bytenr
                    ' Words whose address would reach 256 or beyond are skipped, while the words
                    ' before them are still processed.
                    If m_IN(Idx).PV + j < 256 Then
                        ' i is the 1-based bit number across the whole range. For example, with 20
                        ' bits and j = 1, i runs from 17 to 20, and i - 1 - j * 16 gives the
                        ' positions 0 to 3 inside the second word.
                        For i = j * 16 + 1 To Math.Min(Byteanzahl, j * 16 + 16)


                            If VDF.ReadBitB(m_IN(Idx).GR, m_IN(Idx).PV + j, i - 1 - j * 16, 1) = 1 Then

                                ' A bit that was already on earlier and is not the last activated
                                ' one is switched off in VDF. For example, if bits 3 and 5 both
                                ' turn on in the same call, both are kept and LastActivBit ends at
                                ' 5. On the next call, bit 3 finds BitAry(2) set and 3 differs
                                ' from 5, so it is cleared.
                                If BitAry(i - 1) And Not LastActivBit = i Then


                                    VDF.WriteBitB(m_IN(Idx).GR, m_IN(Idx).PV + j, i - 1 - j * 16, 1, 0, 0)

                                    BitAry(i - 1) = False


                                Else
                                    ' Reached both for a bit that has just turned on and for the
                                    ' current last bit that is still on, so the last bit's number
                                    ' is written again on every call while it stays on.
                                    BitAry(i - 1) = True
                                    LastActivBit = i
                                    ActivBitFound = True

                                    ' The bit number is written as an 8-bit value, and only when
                                    ' the output descriptor spans at least 8 bits.
                                    If m_Out(1).Anzahl > 7 Then
                                        VDF.WriteBitB(m_Out(1).GR, m_Out(1).PV, m_Out(1).Offset, 8, LastActivBit, 0)
                                    End If

                                End If


                            Else
                                ' Clearing the marker means the bit counts as newly activated the
                                ' next time it turns on, which lets it take over as the last bit.
                                BitAry(i - 1) = False
                            End If
                        Next



                    End If



                Next
                ' The active flag is written only when the second output descriptor is exactly one
                ' bit wide.
                If m_Out(2).Anzahl = 1 Then
                    If ActivBitFound Then
                        VDF.WriteBitB(m_Out(2).GR, m_Out(2).PV, m_Out(2).Offset, 1, 1, 0)
                    Else
                        VDF.WriteBitB(m_Out(2).GR, m_Out(2).PV, m_Out(2).Offset, 1, 0, 0)
                    End If

                End If
                ' When no watched bit is on, the bit-number output is reset to 0, the same value
                ' as an unset LastActivBit. LastActivBit itself keeps its old value.
                If ActivBitFound = False Then
                    If m_Out(1).Anzahl > 7 Then
                        VDF.WriteBitB(m_Out(1).GR, m_Out(1).PV, m_Out(1).Offset, 8, 0, 0)
                    End If


                End If

            End If

        Catch ex As Exception

            ' Any exception, including one from VDF being unset, ends the pass silently. The only
            ' record is the text stored here, which FB_ErrorText exposes.
            p_ErrorString = ex.ToString

        End Try

    End Function

    Public Function FB_Execute(ByRef IN_P() As IFB.PV_Struct, ByRef Out_P() As IFB.PV_Struct, ByRef Fehlerstring As String) As Integer Implements IFB.FB_Execute

    End Function


    Public ReadOnly Property FB_Vendor() As String Implements IFB.FB_Vendor
        Get
            FB_Vendor = "Jan Beispiel"
        End Get
    End Property

    Public ReadOnly Property FB_Copyright() As String Implements IFB.FB_Copyright
        Get
            FB_Copyright = "(c) 2016 Beispiel GmbH, www.fbvendor.example"
        End Get
    End Property

    Public ReadOnly Property FB_Version() As String Implements IFB.FB_Version
        Get
            FB_Version = "1.0.0.2"
        End Get
    End Property

    Public ReadOnly Property FB_DateCreated() As String Implements IFB.FB_DateCreated
        Get
            FB_DateCreated = "2016.04.08"
        End Get
    End Property

    Public ReadOnly Property FB_IsLicensed() As Integer Implements IFB.FB_IsLicensed
        Get
            'Kostenfreies FB
            FB_IsLicensed = 1

        End Get
    End Property


    Public Function FB_CRC(ByVal t As String) As String Implements IFB.FB_CRC

        '*********************************************************************************************************************************************
        '
        ' Die Funktion FB_CRC() wird nicht mehr benötigt. Bitte lassen Sie die Funktion trotzdem in Ihren Bausteinen enthalten, sollten aber am Ersten 
        ' Programmschritt, den Rückgabewert "" übergeben, da Sie sonst nicht garantieren können in Zukunft noch Bausteine zur Verfügung stellen zu können.
        '
        '*********************************************************************************************************************************************

        If t.Length = 0 Then Return ""

        ' Adds up the character codes of the string and returns the square root of the sum,
        ' rounded to a whole number.
        Dim l As Integer
        For i As Integer = 0 To t.Length - 1

            l += Asc(t.Substring(i, 1))

        Next
        ' Assigning the Double to an Integer rounds it. For example, "AB" gives 65 + 66 = 131,
        ' whose square root of about 11.45 becomes 11, so the result is "11".
        l = Math.Sqrt(l)
        Return l.ToString


    End Function

    Public ReadOnly Property FB_RunningTime() As Long Implements IFB.FB_RunningTime
        Get
            FB_RunningTime = m_FB_RunningTime
        End Get
    End Property

    ' Input Parameters ------------------------------------------------------------------------------


    Public ReadOnly Property IN_Parameter_Type(ByVal Index As Integer) As String Implements IFB.IN_Parameter_Type

        Get
            ' Index 0 describes the bit range as a DINT; every other index reports a single BIT.
            Select Case Index

                Case 0

                    Return "DINT"

                Case Else

                    Return "BIT"


            End Select

        End Get
    End Property


    Public ReadOnly Property IN_Parameter_Optional(ByVal Index As Integer) As Integer Implements IFB.IN_Parameter_Optional
        Get
            ' Indices 0 and 1 report 2; any other index falls through and returns the Integer
            ' default 0.
            Select Case Index

                Case 0 To 1
                    Return 2

            End Select
        End Get
    End Property


    Public ReadOnly Property IN_Parameter_Description(ByVal Index As Integer) As String Implements IFB.IN_Parameter_Description

        Get

            Select Case Index

                ' Index -1 does not name a parameter; it returns the category name "logic" from
                ' the Categories table.
                Case -1

                    Return Categories(CategorieType.logic)


                    'Bezeichnung der Input-Werte
                Case 0

                    Return "Bit range"

                Case Else

                    Return ""

            End Select

        End Get
    End Property


    ' Ruft die Anzahl der IN-Parameter-Felder ab
    Public ReadOnly Property IN_Parameter_Length() As Integer Implements IFB.IN_Parameter_Length
        Get
            ' Reports one input parameter, which matches the single bit-range description at index
            ' 0.
            Return m_IN_Parameter_Length
        End Get
    End Property

    Public ReadOnly Property Out_Parameter_Type(ByVal Index As Integer) As String Implements IFB.Out_Parameter_Type

        Get
            ' Index 0 is the byte that holds the bit number; FB_Execute writes it through m_Out(1)
            ' with an 8-bit width.
            Select Case Index

                Case 0 'Data type Bitnr

                    Return "BYTE"

                Case Else

                    Return "BIT"

            End Select

        End Get
    End Property

    Public ReadOnly Property Out_Parameter_Description(ByVal Index As Integer) As String Implements IFB.Out_Parameter_Description

        Get
            Select Case Index

                Case 0 'Bezeichnung Bitnummer

                    Return "Bit No."

                Case 1

                    Return "Bit active"

                Case Else

                    Return ""

            End Select

        End Get
    End Property


    Public ReadOnly Property OUT_Parameter_Optional(ByVal Index As Integer) As Integer Implements IFB.OUT_Parameter_Optional

        Get
            ' Both declared outputs report 1; indices beyond them return 0.
            Select Case Index

                Case 0
                    Return 1
                Case 1
                    Return 1
                Case Else

                    Return 0

            End Select

        End Get
    End Property

    Public ReadOnly Property Out_Parameter_Length() As Integer Implements IFB.Out_Parameter_Length
        Get

            ' Reports two output parameters, the bit number and the active flag.
            Return m_Out_Parameter_Length

        End Get
    End Property

    Public Property FB_Condition() As Integer Implements IFB.FB_Condition
        Get
            FB_Condition = m_Condition
        End Get
        Set(ByVal Value As Integer)
            m_Condition = Value
        End Set
    End Property

    Public ReadOnly Property FB_ConditionMust() As Integer Implements IFB.FB_ConditionMust
        Get
            ' Returns -1 regardless of the value stored through FB_Condition.
            Return -1
        End Get
    End Property

    Public Property FB_LanguageID() As Integer Implements IFB.FB_LanguageID
        Get
            FB_LanguageID = m_LanguageID
        End Get
        Set(ByVal Value As Integer)
            m_LanguageID = Value
        End Set
    End Property

    Public ReadOnly Property FB_Description() As String Implements IFB.FB_Description
        Get

            ' Language 0 selects the German text; every other ID, including unknown ones, gets the
            ' English text.
            Select Case m_LanguageID

                Case 0

                    Return "Nur zuletzt aktiviertes Bit an"
                Case 1

                    Return "Only last activated bit on"
                Case Else

                    Return "Only last activated bit on"

            End Select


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
            FB_NR = m_FB_NR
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

    Dim m_MainForm As Object


    ''' <summary>
    ''' The Form argument is ignored; the getter and setter both use the single m_MainForm field.
    ''' </summary>
    Public Property FB_MainForm(ByVal Form As Object) As Object Implements IFB.FB_MainForm
        Get
            Return m_MainForm
        End Get
        Set(ByVal Value As Object)
            m_MainForm = Value
        End Set
    End Property


    ''' <summary>
    ''' Must be assigned before FB_Execute runs, since every bit read and write goes through this
    ''' interface.
    ''' </summary>
    Public Property VDF() As IVDF Implements IFB.VDF
        Get
            Return m_VDF
        End Get
        Set(ByVal Value As IVDF)

            m_VDF = Value

        End Set
    End Property

    Public Property CALROZO() As IVOK Implements IFB.CALROZO

        Get
            CALROZO = m_CALROZO
        End Get

        Set(ByVal Value As IVOK)
            m_CALROZO = Value
        End Set

    End Property

    Public Property DEBUG() As IDEBUG Implements IFB.DEBUG
        Get
            DEBUG = m_DEBUG
        End Get
        Set(ByVal Value As IDEBUG)
            m_DEBUG = Value
        End Set
    End Property

    Public Property VISAMVB() As IVISAMVB Implements IFB.VISAMVB
        Get
            VISAMVB = m_VISAMVB

        End Get
        Set(ByVal Value As IVISAMVB)

            m_VISAMVB = Value

        End Set
    End Property
End Class
