Imports FB_Interfaces.Lannetec.Tools


Public Class cFB
    Implements FB_Interfaces.Lannetec.IFB


    Private m_VDF As FB_Interfaces.Lannetec.IVDF
    Private m_DEBUG As FB_Interfaces.Lannetec.IDEBUG

    Private m_CALROZO As FB_Interfaces.Lannetec.IVOK

    Private m_VISAMVB As FB_Interfaces.Lannetec.IVISAMVB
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
    Private m_IN(255) As FB_Interfaces.Lannetec.IFB.PV_Struct
    Private m_Out(255) As FB_Interfaces.Lannetec.IFB.PV_Struct
    Private m_Name As String = "CALLARO FB NoOfBit"

    ''' <summary>
    ''' This must agree with the 0 To 15 cases of the IN_Parameter properties and with the 1 To 16
    ''' loop in FB_Execute.
    ''' </summary>
    Private m_IN_Parameter_Length As Integer = 16

    ''' <summary>
    ''' This must agree with the five cases in Out_Parameter_Description and with the five output
    ''' slots written in FB_Execute.
    ''' </summary>
    Private m_Out_Parameter_Length As Integer = 5

    Private BitAry(16) As Boolean
    Private LastActivBit As Int16
    Private LastNumber As Int16
    Private strMessageboxtext As String = ""
    Private p_ErrorString As String = ""

    ' between Categories are Aliase
    ' If the FB is not Categorised, put in "none" or "All" what you like!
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

    Private Enum Conditions As Integer
        FB_No_condition ' Wird NUR eingesetzt, wenn keine Bedingung vorliegt
        FB_Zyklisch ' Wird unbedingt alle 100ms aufgerufen !!! (Reaktionszeiten 80% der Zeit !!! ) Nicht zeitlich kritliche bedingungen mit niedriger Taktperiode aufrufen
        FB_VDF_BEDINGUNG ' Zum Triggern von Bedingungen (High = Lösen der Kopierbedingung aus)
        FB_Sekuendlich ' Sekündlich = Wird sekündlich, wenn High, aufgerufen(außer innerhalb der letzten 20 ms) alle 100 ms wird der Step aufgerufen
        FB_Sekuendlich_10 ' Sekündlich_10 = Wird 10 Sekündlich,, wenn High, aufgerufen
        FB_Minütlich ' Minütlich = Wird minütlich, wenn High, aufgerufen(außer innerhalb der letzten 200 ms) , alle 100 ms wird der Step aufgerufen
        FB_Minütlich_5 ' MIN5 = Wird alle 5 Minuten, wenn High aufgerufen
        FB_Minütlich_10 ' MIN10 = Wird alle 10 Minuten, wenn High aufgerufen
        FB_Minütlich_15 ' MIN15 = Wird alle 15 Minuten, wenn High aufgerufen
        FB_Stündlich ' STD = Wird Stündlich, wenn High, aufgerufen(außer innerhalb der letzten 200 ms) , alle 100 ms wird der Step aufgerufen
        FB_Tageswechsel ' Tageswechsel =  Wird sofort einmalig nach einem Tageswechsel aufgerufen
        FB_TagesAbschluss ' TagesAbschluss =  Wird sofort einmalig nach ein 19:59 Uhr aufgerufen
        FB_Wochenwechsel ' Wochenwechsel  Wird sofort einmalig nach einem Wochenwechsel aufgerufen
        FB_Monatswechsel ' Monatswechsel  Wird sofort einmalig nach einem Monatswechsel aufgerufen
        FB_Jahreswechsel ' Jahreswechsel =  Wird sofort einmalig nach einem Jahreswechsel aufgerufen
        ''' <summary>
        ''' The explicit 30 leaves 15 to 29 unused, and the following entries continue from 31 up to
        ''' FB_LAST = 36. Inserting a member after this one shifts every later value.
        ''' </summary>
        FB_Bildwechsel = 30 ' Wird Je Sekunde 1 mal aufgerufen
        FB_Startabgeschlossen ' Wird  1 mal nach Systemstart aufgerufen
        FB_Beenden ' Wird genau 1 mal, beim beenden von Visamtask ausgeführt
        FB_FehlerCALROZO ' Wird genau 1 mal ausgeführt, wenn ein Fehler bei der Kommunikation mit CALROZO war oder Verbindung nicht zustandegekommen ist
        FB_Feldeingabe 'Wird genau 1 mal ausgeführt, wenn e.g. Tasten gedrückt wird oder RTFTextbox im edit modus ist und Zeichen eingegeben wird
        FB_LayerÄnderung 'Wird genau 1 mal ausgeführt, wenn ein neues Pic angezeigt wird
        FB_LAST ' kennung für den letzten Eintrag in enum Conditions....  Bitte NUR Eiträge oberhalb von FB_LAST setzten
    End Enum ' Conditions

    Public Property FB_Paused() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Paused
        Get

        End Get
        Set(ByVal Value As Integer)

        End Set
    End Property

    Public ReadOnly Property FB_Threaded() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Threaded
        Get
            Return 0
        End Get
    End Property


    ''' <summary>
    ''' Wird nach dem laden der FB 1 mal aufgerufen, kann zur Initialisierung der Parameter verwendet werden
    ''' </summary>
    ''' <param name="IN_P">Array of input parameters, where which give the values at the inputs of the FB at the time the FB_INIT is drawn</param>
    ''' <param name="Out_P">Array of output parameters, at the time when the FB_INIT is drawn</param>
    ''' <param name="Bedingung">Integer with condition which initiates the FB_INIT</param>
    ''' <remarks>Befehl der beim Einfügen zuerst ausgeführt wird</remarks>
    Public Sub FB_Init(ByRef IN_P() As PV_Struct, ByRef Out_P() As PV_Struct, ByVal Bedingung As Integer) Implements FB_Interfaces.Lannetec.IFB.FB_Init

        ' m_IN and m_Out hold 256 entries (0 to 255), so an array longer than that raises an
        ' exception here and leaves the copy incomplete.
        For i As Integer = 0 To IN_P.Length - 1
            m_IN(i) = IN_P(i)
        Next
        For i As Integer = 0 To Out_P.Length - 1
            m_Out(i) = Out_P(i)
        Next
    End Sub
    Public Sub FB_Close() Implements FB_Interfaces.Lannetec.IFB.FB_Close
        ' beim Schließen jeder PIC, wird zu Beginn FB_Close aufgerufen
        ' entländt ALLE evt Memory die vom FB angelegt wurden...
    End Sub

    ''' <summary>
    ''' Wird nflbesonderen auftreten (e.g. minütlich) aufgerufen
    ''' </summary>
    ''' <returns>0=done ,-1=Paused,1=keine Ahnung</returns>
    ''' <remarks></remarks>
    Public Function FB_Reset() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Reset

    End Function

    ''' <summary>
    ''' No path assigns a return value, so the result is always 0, including the paused exit.
    ''' </summary>
    Public Function FB_Execute() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Execute
        If FB_Paused = -1 Then
            Exit Function
        End If
        Try
            Dim DecInZahl As Int32 = 0
            Dim AlterWert As Boolean = False
            Dim ActivInput As Int16 = 0
            Dim AnzahlGültigeInputs As Int16 = 0
            Dim I As Int16
            ' Input slots 1 to 16 are read, so slot 0 is never counted, while the type and
            ' description properties number the same sixteen inputs 0 to 15.
            For I = 1 To 16

                ' Only inputs with Anzahl above 0 count as connected, and an unconnected input is
                ' neither on nor off. For example, with 10 connected inputs of which 3 are on, the
                ' first output gets 3 and the second gets 10 - 3 = 7.
                If Me.m_IN(I).Anzahl > 0 Then
                    AnzahlGültigeInputs += 1
                    ' An input counts as on only when ReadBitB returns exactly 1. Any other result
                    ' counts it as off.
                    If VDF.ReadBitB(Me.m_IN(I).GR, Me.m_IN(I).PV, Me.m_IN(I).Offset, 1) = 1 Then
                        ActivInput += 1
                        DecInZahl = ActivInput
                    End If
                End If
            Next
            ' Output slots 1 to 5 sit one above the indexes 0 to 4 used by Out_Parameter_Type and
            ' Out_Parameter_Description.
            I = 1 'Value
            ' The integer outputs are written only when Anzahl exceeds 15, while the bit outputs
            ' below need only Anzahl above 0. A slot that fails its test is not written.
            If Me.m_Out(I).Anzahl > 15 Then
                VDF.WriteInt(Me.m_Out(I).GR, Me.m_Out(I).PV, ActivInput, 0)
            End If
            I = 2 'Countee
            If Me.m_Out(I).Anzahl > 15 Then
                ' Unconnected inputs are left out of both counts, so the two integer outputs
                ' always add up to the number of connected inputs.
                VDF.WriteInt(Me.m_Out(I).GR, Me.m_Out(I).PV, AnzahlGültigeInputs - ActivInput, 0)
            End If
            I = 3 'One Active
            If Me.m_Out(I).Anzahl > 0 Then
                ' This output goes high for any number of active inputs from one upward, not only
                ' for exactly one.
                If ActivInput = 0 Then
                    VDF.WriteBitB(Me.m_Out(I).GR, Me.m_Out(I).PV, Me.m_Out(I).Offset, 1, 0, 0)
                Else
                    VDF.WriteBitB(Me.m_Out(I).GR, Me.m_Out(I).PV, Me.m_Out(I).Offset, 1, 1, 0)
                End If
            End If
            I = 4 'All Active
            If Me.m_Out(I).Anzahl > 0 Then
                ' With no connected inputs both counts are 0, so 0 >= 0 sets All Active here while
                ' None Active below is also set high.
                If ActivInput >= AnzahlGültigeInputs Then
                    VDF.WriteBitB(Me.m_Out(I).GR, Me.m_Out(I).PV, Me.m_Out(I).Offset, 1, 1, 0)
                Else
                    VDF.WriteBitB(Me.m_Out(I).GR, Me.m_Out(I).PV, Me.m_Out(I).Offset, 1, 0, 0)
                End If
            End If
            I = 5 'None Active
            If Me.m_Out(I).Anzahl > 0 Then
                If ActivInput = 0 Then
                    VDF.WriteBitB(Me.m_Out(I).GR, Me.m_Out(I).PV, Me.m_Out(I).Offset, 1, 1, 0)
                Else
                    VDF.WriteBitB(Me.m_Out(I).GR, Me.m_Out(I).PV, Me.m_Out(I).Offset, 1, 0, 0)
                End If
            End If
        Catch ex As Exception
            ' The exception text is only stored for FB_ErrorText and is not rethrown. Outputs
            ' written before the failure stay written, and the function still returns 0.
            p_ErrorString = ex.ToString
        End Try
    End Function

    Public Function FB_Execute(ByRef IN_P() As PV_Struct, ByRef Out_P() As PV_Struct, ByRef Fehlerstring As String) As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Execute

    End Function
    Public ReadOnly Property FB_Vendor() As String Implements FB_Interfaces.Lannetec.IFB.FB_Vendor
        Get
            Return "J. Sample"
        End Get
    End Property
    Public ReadOnly Property FB_Copyright() As String Implements FB_Interfaces.Lannetec.IFB.FB_Copyright
        Get
            Return "(c) 2018 Sample Automation GmbH, www.sample-automation.example"
        End Get
    End Property
    Public ReadOnly Property FB_Version() As String Implements FB_Interfaces.Lannetec.IFB.FB_Version
        Get
            Return "1.0.0.2"
        End Get
    End Property
    Public ReadOnly Property FB_DateCreated() As String Implements FB_Interfaces.Lannetec.IFB.FB_DateCreated
        Get
            Return "2018.02.08"
        End Get
    End Property
    Public ReadOnly Property FB_IsLicensed() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_IsLicensed
        Get
            Return 1
        End Get
    End Property

    Public Function FB_CRC(ByVal t As String) As String Implements FB_Interfaces.Lannetec.IFB.FB_CRC
        Dim CRC As Integer
        Dim I As Integer
        ' An empty string returns an empty string rather than "0".
        If t.Length = 0 Then
            Return ""
        End If
        For I = 0 To t.Length - 1
            CRC = CRC + Asc(t.Substring(I, 1))
        Next
        ' CInt rounds the square root to the nearest whole number, with halves going to even. For
        ' "AB" the character codes sum to 65 + 66 = 131, and the square root of 131 is about
        ' 11.45, which gives "11".
        CRC = CInt(Math.Sqrt(CRC))
        Return (CRC.ToString)
    End Function

    Public ReadOnly Property FB_RunningTime() As Long Implements FB_Interfaces.Lannetec.IFB.FB_RunningTime
        Get
            Return m_FB_RunningTime
        End Get
    End Property

    Public Property FB_ErrorText() As String Implements FB_Interfaces.Lannetec.IFB.FB_ErrorText
        Get
            Return p_ErrorString
        End Get
        Set(value As String)
            p_ErrorString = value
        End Set
    End Property

    Public ReadOnly Property IN_Parameter_Type(ByVal Index As Integer) As String Implements FB_Interfaces.Lannetec.IFB.IN_Parameter_Type
        Get
            ' Sollen für Refrenzierungsdatei Variable an Eingänge des FB angelegt werden ?
            Select Case Index
                Case 0 To 15
                    Return ("BIT")
                Case Else
                    Return ("BIT")
            End Select
        End Get
    End Property
    Public ReadOnly Property IN_Parameter_Optional(ByVal Index As Integer) As Integer Implements FB_Interfaces.Lannetec.IFB.IN_Parameter_Optional
        Get
            ' Sollen für Refrenzierungsdatei Variable an Eingänge des FB angelegt werden ?
            Select Case Index
                Case 0 To 15
                    Return (1)
                Case Else
                    Return (0)
            End Select
        End Get
    End Property
    Public ReadOnly Property IN_Parameter_Description(ByVal Index As Integer) As String Implements FB_Interfaces.Lannetec.IFB.IN_Parameter_Description
        Get
            Select Case Index
                ' Index -1 asks for the category rather than an input label.
                Case -1
                    Return Categories(CategorieType.data_management)
                Case 0 To 15
                    ' Inputs are labelled from 1, so Index 0 gives " 1" and Index 15 gives " 16".
                    Dim Nr As Int16 = Index + 1
                    Return (" " & Nr.ToString)
                Case Else

            End Select
            Return ("")
        End Get
    End Property

    Public ReadOnly Property IN_Parameter_Length() As Integer Implements FB_Interfaces.Lannetec.IFB.IN_Parameter_Length
        Get
            Return (m_IN_Parameter_Length)
        End Get
    End Property

    Public ReadOnly Property Out_Parameter_Type(ByVal Index As Integer) As String Implements FB_Interfaces.Lannetec.IFB.Out_Parameter_Type
        Get
            Select Case Index
                ' Indexes 0 and 1 are integers because FB_Execute writes the two counts with
                ' WriteInt. All other outputs take bits.
                Case 0
                    Return "INT"
                Case 1

                    Return "INT"

                Case 2 To 4
                    Return ("BIT")
                Case Else
                    Return ("BIT")
            End Select
        End Get
    End Property
    Public ReadOnly Property Out_Parameter_Description(ByVal Index As Integer) As String Implements FB_Interfaces.Lannetec.IFB.Out_Parameter_Description
        Get
            Select Case Index
                Case 0
                    Return ("inputs ON")
                Case 1
                    Return ("inputs OFF")
                Case 2
                    Return ("one activ")
                Case 3
                    Return ("all activ")
                Case 4
                    Return ("none activ")

            End Select
            Return ("")
        End Get
    End Property

    Public ReadOnly Property OUT_Parameter_Optional(ByVal Index As Integer) As Integer Implements FB_Interfaces.Lannetec.IFB.OUT_Parameter_Optional
        Get
            Select Case Index
                Case 0 To 1
                    ' soll ein Ausgang einen Variablennamen haben, ja ja nein nein, kein Index ist auch erlaubt
                    Return (1)
                Case Else
                    Return (0)
            End Select
        End Get
    End Property
    Public ReadOnly Property Out_Parameter_Length() As Integer Implements FB_Interfaces.Lannetec.IFB.Out_Parameter_Length
        Get
            Return m_Out_Parameter_Length
        End Get
    End Property

    ''' <summary>
    ''' Entries are picked by CategorieType values, so their order must match the enum. For example,
    ''' data_management = 2 selects "data_management".
    ''' </summary>
    Private Categories() As String =
        {
            "none",
            "logic",
            "data_management",
            "math_functions",
            "converter",
            "impulse_signal_gen",
            "management_ratios",
            "timer",
            "control",
            "handling_input_ass"
        }
    Public Property FB_Condition() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Condition
        Get
            Return (m_Condition)
        End Get
        Set(ByVal Value As Integer)
            m_Condition = Value
        End Set
    End Property
    Public ReadOnly Property FB_ConditionMust() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_ConditionMust
        ' only one condition must be selected, can be more selected
        Get
            ' Without a type suffix this literal is the Integer -1, with all 32 bits set.
            Return (&HFFFFFFFF)
        End Get
    End Property

    Public Property FB_LanguageID() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_LanguageID
        Get
            Return m_LanguageID
        End Get
        Set(Value As Integer)
            m_LanguageID = Value
        End Set
    End Property
    Public ReadOnly Property FB_Description() As String Implements FB_Interfaces.Lannetec.IFB.FB_Description
        Get
            Select Case m_LanguageID
                Case FB_Interfaces.FB_Language.ENG
                    Return ("Count activ input bits")
                Case FB_Interfaces.FB_Language.GER
                    Return ("Aktive Bit am Eingang zählen")
                ' Any language other than German falls back to the English text.
                Case Else
                    Return ("Count activ input bits")
            End Select
        End Get
    End Property

    Public Property FB_Name() As String Implements FB_Interfaces.Lannetec.IFB.FB_Name
        Get
            Return (m_Name)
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
            Return (m_Timeout)
        End Get
        Set(ByVal Value As Integer)
            m_Timeout = Value
        End Set
    End Property
    Public ReadOnly Property FB_Available_in_CE() As Boolean Implements FB_Interfaces.Lannetec.IFB.FB_Available_in_CE
        Get
            Return (True)
        End Get
    End Property

    Public ReadOnly Property FB_Available_in_Win32() As Boolean Implements FB_Interfaces.Lannetec.IFB.FB_Available_in_Win32
        Get
            Return (True)
        End Get
    End Property

    Public ReadOnly Property FB_64BitNeeded() As Boolean Implements FB_Interfaces.Lannetec.IFB.FB_64BitNeeded
        Get
            Return (False)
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
            Return (m_MainForm)
        End Get
        Set(ByVal Value As Object)
            m_MainForm = Value
        End Set
    End Property

    Public Property VDF() As FB_Interfaces.Lannetec.IVDF Implements FB_Interfaces.Lannetec.IFB.VDF
        Get
            Return (m_VDF)
        End Get
        Set(ByVal Value As FB_Interfaces.Lannetec.IVDF)
            m_VDF = Value
        End Set
    End Property
    Public Property CALROZO() As FB_Interfaces.Lannetec.IVOK Implements FB_Interfaces.Lannetec.IFB.CALROZO
        Get
            Return (m_CALROZO)
        End Get
        Set(ByVal Value As FB_Interfaces.Lannetec.IVOK)
            m_CALROZO = Value
        End Set
    End Property

    Public Property DEBUG() As FB_Interfaces.Lannetec.IDEBUG Implements FB_Interfaces.Lannetec.IFB.DEBUG
        Get
            Return (m_DEBUG)
        End Get
        Set(ByVal Value As FB_Interfaces.Lannetec.IDEBUG)
            m_DEBUG = Value
        End Set
    End Property

    Public Property VISAMVB() As FB_Interfaces.Lannetec.IVISAMVB Implements FB_Interfaces.Lannetec.IFB.VISAMVB
        Get
            Return (m_VISAMVB)
        End Get
        Set(ByVal Value As FB_Interfaces.Lannetec.IVISAMVB)
            m_VISAMVB = Value
        End Set
    End Property
End Class
