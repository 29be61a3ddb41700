Imports FB_Interfaces.Lannetec

Public Class cFB
    Implements IFB

    Private m_VDF As IVDF
    Private m_DEBUG As IDEBUG
    Private m_CALROZO As IVOK
    Private m_VISAMVB As IVISAMVB

    Private m_Timeout As Integer = 1000 '1000 msec = 1 Sekunde Ausführungszeit 
    Private m_Modus As Integer = 0
    Private m_Error As Integer
    Private m_Fehlerstring As String
    Private m_BinNochDran As Boolean
    Private Helper As Boolean


    Private m_LanguageID As Integer

    'Conditions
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
    Private m_Condition As Integer
    'Running Time
    Private m_FB_RunningTime As Long
    'Function Block number
    Private m_FB_NR As Integer
    Private p_ErrorString As String = "" 'letzter Fehler

    Private m_IN(255) As IFB.PV_Struct 'Prozessvariablen
    Private m_Out(255) As IFB.PV_Struct

    Private m_Name As String = "CALLARO FB Average_INT" 'Name des Function Blocks
    ''' <summary>
    ''' The Select ranges in the parameter properties, 0 to 15 for inputs and 0 to 2 for
    ''' outputs, must change together with these two lengths.
    ''' </summary>
    Private m_IN_Parameter_Length As Integer = 16 'Anzahl der Parameter darf für IN maximal 16 und Out maximal 3 sein
    'Damit die Parameter immer angezeigt werden und nicht jedesmal die MessageBox erscheint, wenn der Anwender im IPL die Prozessvariablen und Bedingungen anschaut.
    'Geht es hier um Effizienz wird einfach die Liste in zwei Sektoren aufgeteilt. Im FB wird dann immer anhand der IN_Parameter die IPL Augaben 
    'empfangen, in der untersten Schleife nach Veränderungen geprüft und bei Veränderung wiederum in den IPL Output geschrieben.
    'In der untersten Schleife können die IN Parameter das selbe sein oder anders als am IPL angezeigt.
    Private m_Out_Parameter_Length As Integer = 3

    ' Globale Variablen und Konstanten hier deklarieren
    Dim NeuWert, Inx As Integer
    Dim Gleich As Boolean = False
    Dim EingangNr, AusgangNr As Integer
    Dim Summe As Integer = 0
    Dim Anz As Short = 0
    Dim Kleinster As Integer = 0
    Dim Groester As Integer = 0
    Dim Mittelwert, Wert As Integer
    Dim Erster As Boolean = False

    ''' <summary>
    ''' Categories must list its names in the same order as these values, since the description
    ''' for index -1 picks its name by position.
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

    ''' <summary>
    ''' Kategorien um den FB zu kategorisieren
    ''' </summary>
    ''' <remarks></remarks>
    Private Categories() As String = New String() {"none", "logic", "data_management", "math_functions", "converter", "impulse_signal_gen", "management_ratios", "timer", "controlling", "handling_input_ass"}
    'Oberfläche für GUI
    Private m_MainForm As Object

    Public Property FB_Paused() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Paused
        Get
            Return Nothing
        End Get
        Set(ByVal value As Integer)

        End Set
    End Property

    Public ReadOnly Property FB_Threaded() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Threaded
        Get
            Return 0
        End Get
    End Property

    ''' <summary>
    ''' Initialisiert alle Prozessvariablen eines Function Blocks und lädt ggf. die Standardparameter.
    ''' </summary>
    ''' <param name="IN_P">Prozessvariablen Input</param>
    ''' <param name="Out_P">Prozessvariablen Output</param>
    ''' <param name="Bedingung"></param>
    ''' <remarks></remarks>
    Sub FB_Init(ByRef IN_P() As IFB.PV_Struct, ByRef Out_P() As IFB.PV_Struct, ByVal Bedingung As Integer) Implements FB_Interfaces.Lannetec.IFB.FB_Init
        ' Entries are copied into the fixed 256-slot arrays; an array longer than 256 throws
        ' IndexOutOfRangeException, which is not caught here, and slots past the supplied
        ' length keep what they held before.
        For i As Integer = 0 To IN_P.Length - 1
            m_IN(i) = IN_P(i) 'undefinierte Initialierung der Prozessvariablen
        Next

        ' The same 256-slot limit applies to the output array.
        For i As Integer = 0 To Out_P.Length - 1
            m_Out(i) = Out_P(i)
        Next
    End Sub

    ''' <summary>
    ''' Wird beim Beenden der Anwendung aufgerufen, wenn der Function Block in der Liste ist.
    ''' </summary>
    ''' <remarks></remarks>
    Sub FB_Close() Implements FB_Interfaces.Lannetec.IFB.FB_Close

    End Sub

    ''' <summary>
    ''' Gibt den letzten Fehler zurück
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property FB_ErrorText() As String Implements FB_Interfaces.Lannetec.IFB.FB_ErrorText
        Get
            Return p_ErrorString
        End Get
        Set(ByVal value As String)
            p_ErrorString = value
        End Set
    End Property

    ''' <summary>
    ''' Funktion wird als letztes beim Runterfahren einmal aufgerufen
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function FB_Reset() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Reset

    End Function

    '''<summary>
    ''' Zentrale Ausführfunktion hier ist die Hauptfunktionalität des Bausteins hinterlegt
    '''</summary>
    ''' <remarks></remarks>
    Public Function FB_Execute() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Execute
        Try
            If FB_Paused = -1 Then Return Nothing

            ' These working fields live on the instance; resetting them here keeps one cycle's
            ' values out of the next.
            Anz = 0
            Summe = 0
            ' These starting values stay only when no input contributes; the min output then
            ' gets -32768 and the max output 32767, while the average output gets 0.
            Kleinster = -32768
            Groester = 32767
            Erster = False

            ' Only slots 1 to 16 are read and slot 0 never is, while IN_Parameter_Description
            ' numbers its entries 0 to 15.
            For Inx = 1 To 16 Step 1
                ' Cleared for every slot so the flag from the previous input is not reused; -1
                ' marks that Wert holds a value for this slot.
                NeuWert = 0
                'Konstante prüfen welche Notation INT?
                If Not (m_IN(Inx).Konstante Is Nothing) AndAlso m_IN(Inx).Konstante.Length > 0 Then
                    ' The constant text is converted to Integer by Visual Basic rules,
                    ' rounding half to even; text that does not convert throws, the Catch
                    ' below keeps the message and none of the outputs is written this cycle.
                    Wert = m_IN(Inx).Konstante
                    NeuWert = -1 'Konstante
                ElseIf m_IN(Inx).Anzahl > 15 Then
                    Wert = VDF.ReadInt(m_IN(Inx).GR, m_IN(Inx).PV)
                    NeuWert = -1
                End If

                If NeuWert = -1 Then
                    ' The first contributing value seeds both min and max, so the starting
                    ' values take no part in the comparison once any input counts.
                    If Erster = False Then
                        Kleinster = Wert
                        Groester = Wert
                        Erster = True
                    Else
                        If Wert < Kleinster Then Kleinster = Wert
                        If Wert > Groester Then Groester = Wert
                    End If
                    ' With values in the 16-bit INT range the sum stays small: 16 × 32767 =
                    ' 524272 fits an Integer easily.
                    Summe += Wert
                    Anz += 1
                End If
            Next

            'FB-spezifischer Algorithmus
            If m_Out(1).Anzahl > 15 Then
                ' The count check keeps a cycle without inputs from dividing by zero; the
                ' average output is then written as 0.
                If Anz > 0 Then
                    ' "/" divides as Double and the assignment to Integer rounds half to even,
                    ' so a sum of 7 over 2 inputs gives 4, 5 over 2 gives 2, and -5 over 2
                    ' gives -2.
                    Mittelwert = Summe / Anz
                Else
                    Mittelwert = 0
                End If
                ' Outputs are taken from slots 1 to 3, while Out_Parameter_Description numbers
                ' them 0 to 2.
                VDF.WriteInt(m_Out(1).GR, m_Out(1).PV, Mittelwert, 0) 'Mittelwert in Sammelvariabel oder Datenwort
            End If

            ' The min and max outputs are written in every cycle in which their slot is
            ' configured, even when no input counted.
            If m_Out(2).Anzahl > 15 Then
                VDF.WriteInt(m_Out(2).GR, m_Out(2).PV, Kleinster, 0) 'Kleinster Wert in Sammelvariabel oder Datenwort
            End If

            If m_Out(3).Anzahl > 15 Then
                VDF.WriteInt(m_Out(3).GR, m_Out(3).PV, Groester, 0) 'Groester Wert in Sammelvariabel oder Datenwort
            End If

        Catch ex As Exception
            ' Errors are only recorded here; FB_Execute returns 0 in every path, so the host
            ' learns of a failure only through FB_ErrorText. The text stays until a later
            ' error or the setter replaces it, and a successful cycle does not clear it.
            p_ErrorString = ex.ToString
        End Try
    End Function

    ''' <summary>
    ''' Wichtig im Mock Modus kann ohne InOutParameter auch der FB gestartet werden, für die Einstellungen und Testläufe
    ''' </summary>
    ''' <param name="IN_P"></param>
    ''' <param name="Out_P"></param>
    ''' <param name="Fehlerstring"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Function FB_Execute(ByRef IN_P() As IFB.PV_Struct, ByRef Out_P() As IFB.PV_Struct, ByRef Fehlerstring As String) As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Execute

    End Function

    ''' <summary>
    ''' Name der Firma oder Institution von der der FB stammt
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property FB_Vendor() As String Implements FB_Interfaces.Lannetec.IFB.FB_Vendor
        Get
            Return "Jan Beispiel"
        End Get
    End Property

    ''' <summary>
    ''' Copyrightinhaber
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property FB_Copyright() As String Implements FB_Interfaces.Lannetec.IFB.FB_Copyright
        Get
            Return "(c) 2016 VISAM GmbH. www.visam.com"
        End Get
    End Property

    ''' <summary>
    ''' Version des Bausteins
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property FB_Version() As String Implements FB_Interfaces.Lannetec.IFB.FB_Version
        Get
            Return "1.0.0.3"
        End Get
    End Property

    ''' <summary>
    ''' Erstelldatum
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property FB_DateCreated() As String Implements FB_Interfaces.Lannetec.IFB.FB_DateCreated
        Get
            Return "2016.04.08"
        End Get
    End Property

    ''' <summary>
    ''' Legt fest ob eine zusätzliche Lizenzierung über VISAM notwendig ist. Eine kostenlose Registrierung beim Steller ist hierfür notwendig.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property FB_IsLicensed() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_IsLicensed
        Get
            Return 1
        End Get
    End Property

    ''' <summary>
    ''' Berechnung der CRC-Nummer des Function Blocks für die Lizenzierung
    ''' </summary>
    ''' <param name="t"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function FB_CRC(ByVal t As String) As String Implements FB_Interfaces.Lannetec.IFB.FB_CRC
        ' An empty string returns "" rather than a number.
        If t.Length = 0 Then Return ""

        Dim crc As Integer
        Dim i As Integer
        ' Every character adds its Asc code, so the order of characters does not matter: "AB"
        ' and "BA" both give 65 + 66 = 131.
        For i = 0 To t.Length - 1
            crc += Asc(t.Substring(i, 1))
        Next
        ' CInt rounds the square root half to even; 131 gives about 11.45 and so "11".
        crc = CInt(System.Math.Sqrt(crc))
        Return crc.ToString
    End Function

    ''' <summary>
    ''' Letzte Rechenzeit eines Function Blocks in msec
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property FB_RunningTime() As Long Implements FB_Interfaces.Lannetec.IFB.FB_RunningTime
        Get
            Return m_FB_RunningTime
        End Get
    End Property

    ''' <summary>
    ''' Liste der Eingangsparameter, Speicherbereich für Streaming und Trending 
    ''' </summary>
    ''' <param name="Index"></param>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property IN_Parameter_Type(ByVal Index As Integer) As String Implements FB_Interfaces.Lannetec.IFB.IN_Parameter_Type
        Get
            ' Every index, inside or outside 0 to 15, reports "INT".
            Select Case Index
                Case 0 To 15
                    Return "INT"
                Case Else
                    Return "INT"
            End Select
        End Get
    End Property

    ''' <summary>
    ''' Delegiert die Anzahl der optionalen übergebenen Variablen an visam weiter
    ''' </summary>
    ''' <param name="Index"></param>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property IN_Parameter_Optional(ByVal Index As Integer) As Integer Implements FB_Interfaces.Lannetec.IFB.IN_Parameter_Optional
        Get
            Select Case Index
                Case 0 To 15
                    Return 1 'optional
                Case Else
                    ' Nothing in an Integer property is 0, so any index outside 0 to 15
                    ' reports 0 instead of the 1 used for optional.
                    Return Nothing
            End Select
        End Get
    End Property

    Public ReadOnly Property IN_Parameter_Description(ByVal Index As Integer) As String Implements FB_Interfaces.Lannetec.IFB.IN_Parameter_Description
        Get
            Select Case Index
                Case -1
                    ' Index -1 returns the category name, not a parameter label; Categories(2)
                    ' is "data_management".
                    Return Categories(2)
                Case 0 To 15
                    Return "Value" & Index
                Case Else
                    Return "Value"
            End Select
        End Get
    End Property

    Public ReadOnly Property IN_Parameter_Length() As Integer Implements FB_Interfaces.Lannetec.IFB.IN_Parameter_Length
        Get
            Return m_IN_Parameter_Length
        End Get
    End Property

    Public ReadOnly Property Out_Parameter_Type(ByVal Index As Integer) As String Implements FB_Interfaces.Lannetec.IFB.Out_Parameter_Type
        Get
            Return "INT"
        End Get
    End Property

    Public ReadOnly Property Out_Parameter_Description(ByVal Index As Integer) As String Implements FB_Interfaces.Lannetec.IFB.Out_Parameter_Description
        Get
            Select Case Index
                Case 0
                    Return "Avarage"
                Case 1
                    Return "Min. value"
                Case 2
                    Return "Max. Value"
                Case Else
                    ' Indexes outside 0 to 2 get an empty label.
                    Return ""
            End Select
        End Get
    End Property

    Public ReadOnly Property OUT_Parameter_Optional(ByVal Index As Integer) As Integer Implements FB_Interfaces.Lannetec.IFB.OUT_Parameter_Optional
        Get
            Select Case Index
                Case 0 To 2
                    Return 1
                Case Else
                    ' As with the inputs, any index outside 0 to 2 reports 0 instead of 1.
                    Return Nothing
            End Select
        End Get
    End Property


    Public ReadOnly Property Out_Parameter_Length() As Integer Implements FB_Interfaces.Lannetec.IFB.Out_Parameter_Length
        Get
            Return m_Out_Parameter_Length
        End Get
    End Property

    ''' <summary>
    ''' Zugriff auf die Bedingung letzter Aufruf
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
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
            Return -1 '0 = eine der Bedingungen, -1 alle Bedingungen
        End Get
    End Property

    ''' <summary>
    ''' ID der Sprache 0 Deutsch, ansonsten Englisch
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property FB_LanguageID() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_LanguageID
        Get
            Select Case m_LanguageID
                Case Else
                    Return m_LanguageID
            End Select
        End Get
        Set(ByVal Value As Integer)
            m_LanguageID = Value
        End Set
    End Property

    ''' <summary>
    ''' Kurzbeschreibung des Function Blocks z.B. Datenaufzeichnung
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property FB_Description() As String Implements FB_Interfaces.Lannetec.IFB.FB_Description
        Get
            ' Any language ID other than 0 gets the English text.
            Select Case m_LanguageID
                Case 0
                    Return "Mittelwert von INT"
                Case 1
                    Return "Average of INT"
                Case Else
                    Return "Average of INT"
            End Select
        End Get
    End Property

    ''' <summary>
    ''' Functionsblockname Name der als Klasse abgelegt wird. Und als Name in den Inf Dateien verwendet wird.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property FB_Name() As String Implements FB_Interfaces.Lannetec.IFB.FB_Name
        Get
            Return m_Name
        End Get
        Set(ByVal Value As String)
            m_Name = Value
        End Set
    End Property

    ''' <summary>
    ''' Function Block number
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property FB_NR() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_NR
        Get
            Return m_FB_NR
        End Get
        Set(ByVal Value As Integer)
            m_FB_NR = Value
        End Set
    End Property

    ''' <summary>
    ''' Wird vom Compiler für das Zeitmanagement und das Watchdog benötigt.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property FB_Timeout() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Timeout
        Get
            Return m_Timeout
        End Get
        Set(ByVal Value As Integer)
            m_Timeout = Value
        End Set
    End Property

    ''' <summary>
    ''' Legt fest, ob der FB unter Windows CE zur Verfügung steht
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property FB_Available_in_CE() As Boolean Implements FB_Interfaces.Lannetec.IFB.FB_Available_in_CE
        Get
            Return True
        End Get
    End Property

    ''' <summary>
    ''' Erlaubt oder verbietet den Aufruf in einem Win32 System
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property FB_Available_in_Win32() As Boolean Implements FB_Interfaces.Lannetec.IFB.FB_Available_in_Win32
        Get
            Return True
        End Get
    End Property

    ''' <summary>
    ''' Wird nur unter x64 Oberflächenumgebung benötigt
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property FB_64BitNeeded() As Boolean Implements FB_Interfaces.Lannetec.IFB.FB_64BitNeeded
        Get
            Return False
        End Get
    End Property

    ''' <summary>
    ''' Setzt ein Hintergrundbild für den FB im IPL
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property FB_GUI() As Boolean Implements FB_Interfaces.Lannetec.IFB.FB_GUI
        Get
            Return False
        End Get
    End Property

    ''' <summary>
    ''' Setzen des MainForm Objects für Zentrales Error und Eingabehandling und Visam VB Menü
    ''' </summary>
    ''' <value></value>
    ''' <returns>Das MainForm Object des Framework</returns>
    ''' <remarks></remarks>
    Public Property FB_MainForm(ByVal Form As Object) As Object Implements FB_Interfaces.Lannetec.IFB.FB_MainForm
        Get
            Return m_MainForm
        End Get
        Set(ByVal Value As Object)
            m_MainForm = Value
        End Set
    End Property

    ''' <summary>
    ''' Interface für das VISAM DataFramework zum Zugriff auf Daten
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property VDF() As IVDF Implements IFB.VDF
        Get
            Return m_VDF
        End Get
        Set(ByVal Value As IVDF)
            m_VDF = Value
        End Set
    End Property

    ''' <summary>
    ''' Interface für das CALROZO Visam OberflächenKern
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property CALROZO() As IVOK Implements IFB.CALROZO
        Get
            Return m_CALROZO
        End Get
        Set(ByVal Value As IVOK)
            m_CALROZO = Value
        End Set
    End Property

    ''' <summary>
    ''' Interface für das VISAM Debug um interne Vorgänge zu loggen.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property DEBUG() As IDEBUG Implements IFB.DEBUG
        Get
            Return m_DEBUG
        End Get
        Set(ByVal Value As IDEBUG)
            m_DEBUG = Value
        End Set
    End Property

    ''' <summary>
    ''' Interface für den Zugriff auf VISAM VB Menü.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property VISAMVB() As IVISAMVB Implements IFB.VISAMVB
        Get
            Return m_VISAMVB
        End Get
        Set(ByVal Value As IVISAMVB)
            m_VISAMVB = Value
        End Set
    End Property

End Class
