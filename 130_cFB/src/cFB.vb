Imports System.Threading
Imports System.Security
Imports System.Security.Cryptography

Public Class cFB
    Implements FB_Interfaces.Lannetec.IFB


#Region "Variable Declaration"
    Private m_VDF As FB_Interfaces.Lannetec.IVDF
    Private m_DEBUG As FB_Interfaces.Lannetec.IDEBUG
    Private m_CALROZO As FB_Interfaces.Lannetec.IVOK
    Private m_VISAMVB As FB_Interfaces.Lannetec.IVISAMVB


    Private m_Timeout As Integer = 1000
    Private m_Modus As Integer = 0

    Dim m_Error As Integer
    Dim m_Fehlerstring As String
    Private m_BinNochDran As Boolean
    Private Helper As Boolean
    Private m_LanguageID As Integer
    Private m_Condition As Integer
    'Kommunikation
    Private m_FB_RunningTime As Long

    Private m_FB_NR As Integer
    Private m_IN(255) As FB_Interfaces.Lannetec.IFB.PV_Struct
    Private m_Out(255) As FB_Interfaces.Lannetec.IFB.PV_Struct
    Private m_Name As String = "CALLARO FB MKT"
    Private m_IN_Parameter_Length As Integer = 6
    Private m_Out_Parameter_Length As Integer = 7
    Private DezTrenZ As Short = 0

    Private Const uniGasKonst            As Double = 8.3144598 'in j/K

    Private tempList As New List(Of Single)

    Private MaxMKT As Single = -5000
    Private MinMKT As Single = 5000

    Private MaxTeIn As Single = -5000
    Private MinTeIn As Single = 5000

    Dim strMessageboxtext As String = ""
    Private p_ErrorString As String = ""

    Public Function FB_Execute() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Execute
        Try
            If FB_Paused() = -1 Then
                Exit Function
            End If
            'VDF Eingänge: Reset,Einheiten IN/Out,Anzahl der Werte
            'VDF Ausgänge (Resets): MinMKT,MaxMKT Max/Min.Eingangstemp
            Dim ValueOut As Double
            Dim intWert As Integer
            Dim strEingang As String
            Dim IN_ME As Integer = 0
            Dim OUT_ME As Integer = 0
            Dim intCount As Integer = 3600
            Dim boo_reset As Boolean
            Dim flt_aktTempIN As Single
            Dim flt_aktTempKelvin As Single
            Dim flt_aktEnergie As Single
            Dim flt_aktTempOUT As Double

            'VDF (Reset) zuweisen
            '-------------------------
            '0 = RESET MaxMKT,MinMKT,Max/Min.Temp.IN
            intWert = 4
            '
            'Max MKT
            '
            If m_Out(intWert).Anzahl = 32 Then
                MaxMKT = VDF.ReadReal(m_Out(intWert).GR, m_Out(intWert).PV)
            End If
            intWert = 5
            '
            'Min MKT
            '
            If m_Out(intWert).Anzahl = 32 Then
                MinMKT = VDF.ReadReal(m_Out(intWert).GR, m_Out(intWert).PV)
            End If
            intWert = 6
            '
            'Max Eingangstemp
            '
            If m_Out(intWert).Anzahl = 32 Then
                MaxTeIn = VDF.ReadReal(m_Out(intWert).GR, m_Out(intWert).PV)
            End If
            intWert = 7
            '
            'Min Eingangstemp
            '


            If m_Out(intWert).Anzahl = 32 Then
                MinTeIn = VDF.ReadReal(m_Out(intWert).GR, m_Out(intWert).PV)
            End If
            '
            'REset Max/Min
            '
            intWert = 5
            'Reset
            '

            If m_IN(intWert).Konstante IsNot Nothing AndAlso m_IN(intWert).Konstante.Length > 0 Then
                strEingang = m_IN(intWert).Konstante
                If CInt(DezFormat(strEingang)) > 0 Then
                    boo_reset = True
                End If
            ElseIf m_IN(intWert).Anzahl = 1 Then
                boo_reset = CBool(VDF.ReadBitB(m_IN(intWert).GR, m_IN(intWert).PV, m_IN(intWert).Offset, 1))
            End If
            '
            'Reset ausfüllen
            '
            If boo_reset = True Then
                MaxMKT = -5000 : MinMKT = 5000 : MaxTeIn = -5000 : MinTeIn = 5000
                tempList.Clear()
                VDF.WriteBitB(m_IN(intWert).GR, m_IN(intWert).PV, m_IN(intWert).Offset, 1, 0, 0)
            End If
            intWert = 6
            'Länge des Templist übergeben
            '

            If m_IN(intWert).Konstante IsNot Nothing AndAlso m_IN(intWert).Konstante.Length > 0 Then
                strEingang = m_IN(intWert).Konstante
                intCount = CInt(DezFormat(strEingang))
            ElseIf m_IN(intWert).Anzahl = 16 Then
                intCount = VDF.ReadInt(m_IN(intWert).GR, m_IN(intWert).PV)
            End If
            '
            'entfernt ersten Wert falls Maxtemplist erreicht
            '
            If tempList.Count > 0 AndAlso tempList.Count >= intCount Then
                tempList.RemoveAt(0)
            End If

            intWert = 3
            'Einheit IN
            '
            If m_IN(intWert).Konstante IsNot Nothing AndAlso m_IN(intWert).Konstante.Length > 0 Then
                strEingang = m_IN(intWert).Konstante
                IN_ME = CInt(DezFormat(strEingang))
            ElseIf m_IN(intWert).Anzahl = 16 Then
                IN_ME = VDF.ReadInt(m_IN(intWert).GR, m_IN(intWert).PV)
            End If

            intWert = 4
            'Einheit OUT
            '
            If m_IN(intWert).Konstante IsNot Nothing AndAlso m_IN(intWert).Konstante.Length > 0 Then
                strEingang = m_IN(intWert).Konstante
                OUT_ME = CInt(DezFormat(strEingang))
            ElseIf m_IN(intWert).Anzahl = 16 Then
                OUT_ME = VDF.ReadInt(m_IN(intWert).GR, m_IN(intWert).PV)
            End If

            'VDF (Temp.IN) zuweisen
            '-------------------------
            '1
            '  flt_aktTempIN
            '
            intWert = 1
            If m_IN(intWert).Konstante IsNot Nothing AndAlso m_IN(intWert).Konstante.Length > 0 Then
                strEingang = m_IN(intWert).Konstante
                flt_aktTempIN = CSng(DezFormat(strEingang))
            ElseIf m_IN(intWert).Anzahl = 32 Then
                flt_aktTempIN = VDF.ReadReal(m_IN(intWert).GR, m_IN(intWert).PV)
            End If
      
            'VDF (Sonstiges) zuweisen
            '-------------------------
            ' 2
            '  flt_aktEnergie
            '
            ' 3
            '  Einheit
            '

            Select Case IN_ME
                Case 1
                    flt_aktTempKelvin = CSng(flt_aktTempIN + 273.15) '°C to k
                Case 2
                    flt_aktTempKelvin = CSng((flt_aktTempIN + 459.67) * 5 / 9) 'F° to K°
                Case Else
                    flt_aktTempKelvin = flt_aktTempIN
            End Select

            tempList.Add(flt_aktTempKelvin)

            intWert = 2
            'flt_aktEnergie
            '
            If m_IN(intWert).Konstante IsNot Nothing AndAlso m_IN(intWert).Konstante.Length > 0 Then
                strEingang = m_IN(intWert).Konstante
                flt_aktEnergie = CSng(DezFormat(strEingang))
            ElseIf m_IN(intWert).Anzahl = 32 Then
                flt_aktEnergie = VDF.ReadReal(m_IN(intWert).GR, m_IN(intWert).PV)
            End If

            '
            'BERECHNUNG
            '
            flt_aktTempOUT = MKT(flt_aktEnergie, tempList)
            If OUT_ME = 0 Then
                OUT_ME = IN_ME
            End If

            Select Case OUT_ME
                Case 1
                    ''K° to °C
                    ValueOut = flt_aktTempOUT - 273.15

                Case 2
                    '' K° to F°   'Convert K° to °F
                    ValueOut = flt_aktTempOUT / 5 * 9 - 459.67
                Case Else
                    ValueOut = flt_aktTempOUT

            End Select

            'VDF (OK) zuweisen
            '------------------
            intWert = 1
            '
            'flt_aktTempOUT
            '
            If m_Out(intWert).Anzahl = 32 Then
                VDF.WriteReal(m_Out(intWert).GR, m_Out(intWert).PV, CSng(ValueOut), 0)
            End If
            '
            intWert = 2
            'Update
            '
            If m_Out(intWert).Anzahl > 0 Then
                VDF.WriteBitB(m_Out(intWert).GR, m_Out(intWert).PV, m_Out(intWert).Offset, 1, 1, 0)
            End If
            'Neg. Update
            '
            intWert = 3
            '
            If m_Out(intWert).Anzahl > 0 Then
                VDF.WriteBitB(m_Out(intWert).GR, m_Out(intWert).PV, m_Out(intWert).Offset, 1, 0, 0)
            End If

            'Max MKT
            '
            If ValueOut > MaxMKT Then
                MaxMKT = CSng(ValueOut)
                intWert = 4

                If m_Out(intWert).Anzahl = 32 Then
                    VDF.WriteReal(m_Out(intWert).GR, m_Out(intWert).PV, MaxMKT, 0)
                End If
            End If

            'Min MKT
            '
            If ValueOut < MinMKT Then
                MinMKT = CSng(ValueOut)
                intWert = 5

                If m_Out(intWert).Anzahl = 32 Then
                    VDF.WriteReal(m_Out(intWert).GR, m_Out(intWert).PV, MinMKT, 0)
                End If
            End If
            'Max Eingangstemp
            '
            If flt_aktTempIN > MaxTeIn Then
                MaxTeIn = flt_aktTempIN
                intWert = 6

                If m_Out(intWert).Anzahl = 32 Then
                    VDF.WriteReal(m_Out(intWert).GR, m_Out(intWert).PV, MaxTeIn, 0)
                End If
            End If
            'Min Eingangstemp
            '
            If flt_aktTempIN < MinTeIn Then
                MinTeIn = flt_aktTempIN
                intWert = 7

                If m_Out(intWert).Anzahl = 32 Then
                    VDF.WriteReal(m_Out(intWert).GR, m_Out(intWert).PV, MinTeIn, 0)
                End If
            End If

        Catch ex As Exception
            p_ErrorString = ex.ToString
        End Try
    End Function

    Function DezFormat(ByVal strEingang As String) As String 'Dez.trenz.ändern
        If InStr(1, strEingang, ".", CompareMethod.Binary) > 0 _
            Or InStr(1, strEingang, ",", CompareMethod.Binary) > 0 Then

            If DezTrenZ = 1 Then
                DezFormat = strEingang.Replace(",", ".")
            Else
                DezFormat = strEingang.Replace(".", ",")
            End If
        Else
            DezFormat = strEingang
        End If

    End Function

    Function MKT(ByRef aktEnergie As Single, ByRef Temperatur As List(Of Single)) As Single

        Dim krit_fläche As Double =(aktEnergie / uniGasKonst)
        Dim exp_sum             As Double
        Dim term_exp            As Double      'temporary variable for a term of the sum in exp(-∆H/(Rx°K))
        Dim abs_temp            As Double


        For i As Integer = 0 To Temperatur.Count - 1
            term_exp =(Math.Exp(-aktEnergie /(uniGasKonst * Temperatur(i))))
            exp_sum += term_exp
        Next i

        abs_temp = -(Math.Log(exp_sum / Temperatur.Count))

        Return CSng((krit_fläche / abs_temp))
    End Function



    Public Property FB_ErrorText As String Implements FB_Interfaces.Lannetec.IFB.FB_ErrorText
        Get
            Return p_ErrorString
        End Get
        Set(ByVal value As String)
            p_ErrorString = value
        End Set
    End Property

    Private Enum CategorieType
        none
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

    Private Enum Conditions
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
        FB_Bildwechsel = 30
        FB_Startabgeschlossen
        FB_Beenden
        FB_FehlerCALROZO
        FB_Feldeingabe
        FB_LayerÄnderung
        FB_LAST
       

    End Enum
    Private Categories() As String = {"none", "logic", "data_management", "math_functions", _
                                      "converter", "impulse_signal_gen", "management_ratios", "timer", "controlling", _
                                      "handling_input_ass"} ' IOModule Cat.

#End Region
    Public Sub New()

    End Sub
    Public Property FB_Paused As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Paused
        Get

        End Get
        Set(ByVal value As Integer)
        End Set
    End Property
    Public ReadOnly Property FB_Threaded As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Threaded
        Get
            Return 0
        End Get
    End Property
    Public Sub FB_Init(ByRef IN_P() As FB_Interfaces.Lannetec.IFB.PV_Struct, ByRef Out_P() As FB_Interfaces.Lannetec.IFB.PV_Struct, ByVal Bedingung As Integer) Implements FB_Interfaces.Lannetec.IFB.FB_Init
        Dim TestDez As Double
        Dim i As Integer
        For i = 0 To IN_P.Length - 1
            m_IN(i) = IN_P(i)
        Next
        For i = 0 To Out_P.Length - 1
            m_Out(i) = Out_P(i)
        Next
        TestDez = 3.14


        If "3.14" = TestDez Then
            DezTrenZ = 1 'Punkt = 1 ,Komma=0
        Else
            DezTrenZ = 0 'Punkt = 1 ,Komma=0
        End If

    End Sub

    Public Sub FB_Close() Implements FB_Interfaces.Lannetec.IFB.FB_Close

    End Sub


    Public Function FB_Reset() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Reset

    End Function

    Public Function FB_Execute(ByRef IN_P() As FB_Interfaces.Lannetec.IFB.PV_Struct, ByRef Out_P() As FB_Interfaces.Lannetec.IFB.PV_Struct, ByRef Fehlerstring As String) As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Execute

    End Function

#Region "Properties of the FB"
    Public ReadOnly Property FB_Vendor As String Implements FB_Interfaces.Lannetec.IFB.FB_Vendor
        Get
            Return "John Sample"
        End Get
    End Property
    Public ReadOnly Property FB_Copyright() As String Implements FB_Interfaces.Lannetec.IFB.FB_Copyright
        Get
            Return "(c) 2017 Sample Automation GmbH, www.sample-automation.example"
        End Get
    End Property

    Public ReadOnly Property FB_Version As String Implements FB_Interfaces.Lannetec.IFB.FB_Version
        Get
            Return "1.0.0.6"

        End Get
    End Property

    Public ReadOnly Property FB_DateCreated As String Implements FB_Interfaces.Lannetec.IFB.FB_DateCreated
        Get
            Return "2017.06.26"
        End Get
    End Property
    Public ReadOnly Property FB_IsLicensed As Integer Implements FB_Interfaces.Lannetec.IFB.FB_IsLicensed
        Get
            Return 1
        End Get

    End Property

    Public Function FB_CRC(ByVal t As String) As String Implements FB_Interfaces.Lannetec.IFB.FB_CRC
        If t.Length = 0 Then Return ""

        Dim result As Integer
        Dim x As Integer

        For x = 0 To t.Length - 1
            result = result + Asc(t.Substring(x, 1))
        Next

        result = CInt(Math.Sqrt(result))


        Return result.ToString
    End Function


    Public ReadOnly Property FB_RunningTime() As Long Implements FB_Interfaces.Lannetec.IFB.FB_RunningTime
        Get
            Return m_FB_RunningTime
        End Get
    End Property

    Public ReadOnly Property IN_Parameter_Type(ByVal Index As Integer) As String Implements FB_Interfaces.Lannetec.IFB.IN_Parameter_Type
        Get
            Select Case Index
                Case 0
                    Return "REAL"
                Case 1
                    Return "REAL"
                Case 2
                    Return "INT"
                Case 3
                    Return "INT"
                Case 4
                    Return "BIT"
                Case 5
                    Return "INT"
            End Select
            Return "BIT"
        End Get
    End Property

    Public ReadOnly Property IN_Parameter_Optional(ByVal Index As Integer) As Integer Implements FB_Interfaces.Lannetec.IFB.IN_Parameter_Optional
        Get
            Select Case Index
                Case 0
                    Return 2
                Case 1
                    Return 2
                Case 2
                    Return 0
                Case 3
                    Return 0
                Case 4
                    Return 0
                Case 5
                    Return 0
            End Select
            Return 0
        End Get
    End Property
    Public ReadOnly Property IN_Parameter_Description(ByVal Index As Integer) As String Implements FB_Interfaces.Lannetec.IFB.IN_Parameter_Description
        Get
            Select Case Index
                Case -1
                    Return Categories(CategorieType.math_functions)
                Case 0
                    Return "temperature"
                Case 1
                    Return "activation energy"
                Case 2
                    Return "unit IN"
                Case 3
                    Return "unit OUT"
                Case 4
                    Return "reset"
                Case 5
                    Return "no of value"
            End Select
            Return ""
        End Get
    End Property


    Public ReadOnly Property IN_Parameter_Length() As Integer Implements FB_Interfaces.Lannetec.IFB.IN_Parameter_Length
        Get
            Return m_IN_Parameter_Length
        End Get
    End Property

    Public ReadOnly Property Out_Parameter_Type(ByVal Index As Integer) As String Implements FB_Interfaces.Lannetec.IFB.Out_Parameter_Type
        Get
            Select Case Index
                Case 0
                    Return "REAL"
                Case 1
                    Return "BIT"
                Case 2
                    Return "BIT"
                Case 3
                    Return "REAL"
                Case 4
                    Return "REAL"
                Case 5
                    Return "REAL"
                Case 6
                    Return "REAL"

            End Select
            Return "BIT"
        End Get
    End Property

    Public ReadOnly Property Out_Parameter_Description(ByVal Index As Integer) As String Implements FB_Interfaces.Lannetec.IFB.Out_Parameter_Description
        Get
            Select Case Index
                Case 0
                    Return "mean kinetic temperature"
                Case 1
                    Return "update"
                Case 2
                    Return "neg.update"
                Case 3
                    Return "max.MKT"
                Case 4
                    Return "min.MKT"
                Case 5
                    Return "max.temp.IN"
                Case 6
                    Return "min.temp.IN"
            End Select
            Return ""
        End Get
    End Property

    Public ReadOnly Property OUT_Parameter_Optional(ByVal Index As Integer) As Integer Implements FB_Interfaces.Lannetec.IFB.OUT_Parameter_Optional
        Get
            Select Case Index
                Case 0
                    Return 2
                Case 1
                    Return 0
                Case 2
                    Return 0
                Case 3
                    Return 0
                Case 4
                    Return 0
                Case 5
                    Return 0
                Case 6
                    Return 0
            End Select
            Return 0
        End Get
    End Property

    Public ReadOnly Property Out_Parameter_Length() As Integer Implements FB_Interfaces.Lannetec.IFB.Out_Parameter_Length
        Get
            Return m_Out_Parameter_Length
        End Get
    End Property

    Public Property FB_Condition As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Condition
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
            Select m_LanguageID
                Case 0
                    Return "Mittlere kinetische Temperatur"
                Case 1
                    Return "mean kinetic temperature"
            End Select
            Return "mean kinetic temperature"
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

    Public ReadOnly Property FB_Available_in_CE As Boolean Implements FB_Interfaces.Lannetec.IFB.FB_Available_in_CE
        Get
            Return True
        End Get
    End Property
    Public ReadOnly Property FB_Available_in_Win32 As Boolean Implements FB_Interfaces.Lannetec.IFB.FB_Available_in_Win32
        Get
            Return True
        End Get
    End Property

    Public ReadOnly Property FB_64BitNeeded As Boolean Implements FB_Interfaces.Lannetec.IFB.FB_64BitNeeded
        Get
            Return False
        End Get
    End Property

    Public ReadOnly Property FB_GUI As Boolean Implements FB_Interfaces.Lannetec.IFB.FB_GUI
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
    '---Visam Interface properties---'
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
