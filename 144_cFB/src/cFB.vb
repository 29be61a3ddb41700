Option Explicit On

''' <summary>
''' Die FB_Interface-Assembly beinhaltet verschiedene Interfaces.
''' Mit diesen Interfaces kann ein Grund- oder Hintergrund-FB mit VISAM kommunizieren.
''' You must implement the INTERFACE IFB
''' </summary>
''' <remarks></remarks>
Public Class cFB
    Implements FB_Interfaces.Lannetec.IFB

    Private m_VDF As FB_Interfaces.Lannetec.IVDF
    Private m_DEBUG As FB_Interfaces.Lannetec.IDEBUG
    Private m_CALROZO As FB_Interfaces.Lannetec.IVOK
    Private m_VISAMVB As FB_Interfaces.Lannetec.IVISAMVB

    ''' <summary>
    ''' Timeout in Millisekunden, nach dem ein Abbruch der Ausführung des Vbasic FB erfolgen muss. (im Remote-Betrieb)
    ''' </summary>
    ''' <remarks></remarks>
    Private m_Timeout As Integer = 1000
    Private m_Modus As Integer = 0
    ''' <summary>
    ''' aktueller Fehlercode
    ''' </summary>
    ''' <remarks></remarks>
    Private m_Error As Integer

    Private m_Fehlerstring As String
    Private m_BinNochDran As Boolean
    ''' <summary>
    ''' Sprache holen und beim Aufruf Language ID ausfüllen
    ''' </summary>
    ''' <remarks></remarks>
    Private Helper As Boolean 'True = Help abrufen
    Private m_LanguageID As Integer
    ''' <summary>
    ''' FB_Condition:
    ''' Auftreten der Conditions:
    ''' FB_No_condition=0 muss einmal pro Zyklus behandelt werden. (zyklisch)
    ''' FB_Bildwechsel=30 Änderung der aktuellen Maske im Visam(z.B. Wechsel von Bild Dosen nach Form1) ***
    ''' FB_Startabgeschlossen=31 Alle Formulare wurden geladen ***
    ''' FB_Beenden=32 VISAM wird beendet ***
    ''' FB_FehlerCALROZO=33 Ein VisamOK-Fehler wurde im System protokolliert. ***
    ''' FB_Feldeingabe=34 Ein Feld (FN) wurde abgearbeitet. ***
    ''' FB_LayerÄnderung=35 Eine Layeränderung ist erfolgt. ***
    ''' 
    ''' Conditions mit Datum-Zeitvergleich
    ''' FB_Bildwechsel=80 Änderung der aktuellen Maske im Visam(z.B. Wechsel von Bild Dosen nach Form1)  
    ''' FB_Startabgeschlossen=81 Alle Formulare wurden geladen   
    ''' FB_Beenden=82 VISAM wird beendet   
    ''' FB_FehlerCALROZO=83 Ein VisamOK-Fehler wurde im System protokolliert. 
    ''' FB_Feldeingabe=84 Ein Feld (FN) wurde abgearbeitet 
    ''' FB_LayerÄnderung=85 Eine Layeränderung ist erfolgr   
    ''' </summary>
    ''' <remarks></remarks>
    ''' 
    Private m_Condition As Integer
    Private m_FB_RunningTime As Long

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
        FB_LAST = 36 'Last Condition
    End Enum
    Private Enum CategorieType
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
    Private m_FB_NR As Integer
    Private p_ErrorString As String = ""
    Private Autoclose As Integer
    Private AutocloseTime As Date
    ''' <summary>
    ''' The upper bound 255 gives 256 elements, at indices 0 to 255.
    ''' </summary>
    Private m_IN(255) As FB_Interfaces.Lannetec.IFB.PV_Struct
    Private m_Out(255) As FB_Interfaces.Lannetec.IFB.PV_Struct
    Private m_Name As String = "CALLARO FB BCD32 to DINT"

    ''' <summary>
    ''' FB_Execute reads parameter index 1 on both sides, and these lengths are what the host is
    ''' told about the parameter count.
    ''' </summary>
    Private m_IN_Parameter_Length As Integer = 1
    Private m_Out_Parameter_Length As Integer = 1

    Private AnzBCDStellen As Int16, inx As Int16, BCDStelle As Byte, PVOff As Int16, BOffs As Int16, StBCD As String, Wert As Integer, VWert As Integer
    ''' <summary>
    ''' Lookups use the numeric CategorieType value as the index, so this list must keep the same
    ''' order as that enum.
    ''' </summary>
    Private Categories() As String = {"none",
                                      "logic",
                                      "data_management",
                                      "math_functions",
                                      "converter",
                                      "impulse_signal_gen",
                                      "management_ratios",
                                      "timer",
                                      "controlling",
                                      "handling_input_ass"}


    Private m_MainForm As Object

#Region " Declarations "

#End Region

#Region " FB_Running. Sub - Funktionen "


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

    ''' <summary>
    ''' m_IN and m_Out hold 256 entries each, so a host array longer than 256 raises an
    ''' IndexOutOfRangeException here. FB_Execute only uses index 1 of each array.
    ''' </summary>
    Public Sub FB_Init(ByRef IN_P() As FB_Interfaces.Lannetec.IFB.PV_Struct, ByRef Out_P() As FB_Interfaces.Lannetec.IFB.PV_Struct, ByVal Bedingung As Integer) Implements FB_Interfaces.Lannetec.IFB.FB_Init
        Dim i As Integer

        For i = 0 To IN_P.Length - 1
            m_IN(i) = IN_P(i)
        Next
        For i = 0 To Out_P.Length - 1
            m_Out(i) = Out_P(i)
        Next

    End Sub

    Public Sub FB_Close() Implements FB_Interfaces.Lannetec.IFB.FB_Close


    End Sub


    Public Property FB_ErrorText As String Implements FB_Interfaces.Lannetec.IFB.FB_ErrorText
        Get
            Return p_ErrorString
        End Get
        Set(ByVal value As String)
            p_ErrorString = value
        End Set
    End Property

    ''' <summary>
    ''' FB_Reset wird bei einer Wegnahme der Connection aufgerufen.
    ''' In dieser Routine sollte das Reset der initiierenden Variablen ausgeführt werden.
    ''' </summary>
    Public Function FB_Reset() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Reset

    End Function

    ''' <summary>
    ''' FB_Running beinhaltet die Ausführende Hauptroutine. Hier wird die Zyklische Ausgabefunktion aufgerufen.
    ''' </summary>
    ''' <returns> 
    ''' 0 = ok, kein Fehler.
    ''' ungleich 0 = Fehler, Programm kann nicht fortgesetzt werden, FB wird entladen.
    ''' </returns>
    ''' <remarks></remarks>
    Public Function FB_Execute() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Execute

        ' VDF and DEBUG are set by the host through their properties. If either is missing, the
        ' call fails inside this Try and only FB_ErrorText shows it.
        Try
            ' A paused value of -1 skips the cycle and reports success without touching the
            ' outputs.
            If FB_Paused = -1 Then Return 0

            'Funktion muss innerhalb des Timeouts enden
            'für Asynchrone Ein/ Ausgabe, Ausgaben sind hier sicher und Eingangswerte dürfen nicht geändert werden (da asynchron) und 
            'werden aus dem Speicherbereich im Form in dem der FB ausgeführt wird geholt.
            'Return error> 0 muss FB_ErrorText gesetzt werden

            '.GR | Grupper
            '.PV | Prozessvariable
            '.DVal | double Value
            '.SVal | String Value
            '.Anzahl | Bitlänge (Byte=0 Bit=8 Int=16 Int32=32 Int64=64 String=8 *Anzahl der Zeichen)
            '.ID | VISAM-TYPENkennung 
            '.Dim | Dimension
            '.OPC_ID | Id zur Anbindung an OPC-Server
            '.Anzeige | Anzeigename in der Maske
            '.LimitHigh |  Limit Highwert
            '.LimitLow | Limit Lowwert
            '.Inverted | Wert ist invertiert.
            '.alarm|Meldung der CALROZO
            '.Signifikanz|Signifikanz der Meldung
            '.Alarmetext | Alarmtext
            '.Timestamp | Zeitstempel des Eingangwerts vom Server
            '.Zyklus | Zyklusnummer
            '.Channel | Channelnummer

            If m_IN(1).Anzahl > 3 And m_IN(1).Anzahl < 33 Then
                ' Only input widths of 4 to 32 bits are decoded, which is 1 to 8 digits. Any other
                ' width writes nothing to the output. Wert and StBCD are instance fields, so they
                ' must be cleared here on every cycle.
                Wert = 0
                StBCD = ""
                'Byte in Word Wandeln
                AnzBCDStellen = CShort(Fix(m_IN(1).Anzahl / 4))
                PVOff = 0 'PV-Offset für Bitroutinen ermitteln
                ' Digits are read least significant first. Nibbles 0 to 3 come from the word at PV
                ' and nibbles 4 to 7 from the word at PV+1, so the bit offset restarts at 0 for
                ' the second word. For example, with Anzahl = 32 there are 8 digits, and inx = 6
                ' gives PVOff = 1 and BOffs = 8.
                For inx = 0 To AnzBCDStellen - 1
                    If inx > 3 Then
                        PVOff = 1
                        BOffs = CShort(inx * 4 - 16)
                    Else
                        PVOff = 0
                        BOffs = CShort(inx * 4)
                    End If
                    ' Reads 4 bits at bit offset BOffs from the word chosen by PVOff, giving one
                    ' BCD digit.
                    BCDStelle = CByte(VDF.ReadBitB(m_IN(1).GR, m_IN(1).PV + PVOff, BOffs, 4))
                    ' The raw nibble is logged before the range check, so a non-BCD nibble shows
                    ' up here with its real value even though it is decoded as 0.
                    DEBUG.DPrint(">" & BCDStelle.ToString)
                    ' A nibble above 9 is not a BCD digit and is taken as 0. For example, nibbles
                    ' 3, 12 and 1 (least significant first) decode to 103.
                    If BCDStelle < 0 Or BCDStelle > 9 Then BCDStelle = 0
                    ' For 0 to 9, Hex returns the same single character as the decimal digit.
                    ' Prepending each new digit puts the most significant digit first, so reading
                    ' 3, 2, 1 builds "123".
                    StBCD = Trim(Hex(BCDStelle)) & StBCD
                Next
                ' StBCD always has at least one digit, because Anzahl is at least 4. It has at
                ' most 8 digits, so the largest result, 99999999, fits in an Integer. Leading
                ' zeros vanish: "0042" gives 42.
                Wert = CInt(StBCD)
                If m_Out(1).Anzahl = 16 Then
                    ' A 16-bit output cannot hold more than 32767. Inputs with more than 4 digits
                    ' can exceed that, and then -1 is written to mark the value as out of range.
                    If Wert <= 32767 Then
                        VDF.WriteInt(m_Out(1).GR, m_Out(1).PV, Wert, 0)
                    Else
                        VDF.WriteInt(m_Out(1).GR, m_Out(1).PV, -1, 0)
                    End If
                ElseIf m_Out(1).Anzahl > 31 Then
                    ' Outputs of 32 bits or more get the full value. Output widths other than 16
                    ' and at least 32 receive no write at all.
                    VDF.WriteDint(m_Out(1).GR, m_Out(1).PV, Wert, 0)
                End If
                VWert = Wert
            End If

        Catch ex As Exception
            ' The exception is recorded only as error text. The function still returns 0, and
            ' since any non-zero result unloads the block, a failing cycle leaves it loaded.
            p_ErrorString = ex.ToString
        End Try

    End Function

    Public Function FB_Execute(ByRef IN_P() As FB_Interfaces.Lannetec.IFB.PV_Struct, ByRef Out_P() As FB_Interfaces.Lannetec.IFB.PV_Struct, ByRef Fehlerstring As String) As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Execute


    End Function

#End Region

#Region " FB_Running. Eigene Funktionen "

    ''' <summary>
    ''' Packs a decimal integer into BCD, one nibble per decimal digit. For example, 123 becomes
    ''' 1*256 + 2*16 + 3 = 291, which is 0x123.
    ''' </summary>
    Private Function ToBCD(ByVal Wert1 As Integer) As Integer
        Dim i
        Dim t1 As String
        Dim t2 As Integer
        t1 = Wert1.ToString
        Wert1 = 0
        For i = 1 To t1.Length
            t2 = 0
            Try
                ' A non-digit character, such as the minus sign of a negative number, fails to
                ' convert and counts as digit 0.
                t2 = CInt(Mid(t1, i, 1))
            Catch ex As Exception

            End Try
            ' The power is computed as a Double and converted back to Integer. A number with 9 or
            ' more digits can exceed the Integer range and throw an OverflowException outside the
            ' Try.
            t2 = t2 * 16 ^ (t1.Length - i)
            Wert1 += t2
        Next
        Return Wert1
    End Function

    ''' <summary>
    ''' Bitwert aus Prozessvariable lesen
    ''' </summary>
    ''' <param name="Wert1">BCD Wort</param>
    ''' <returns> 
    ''' Wert im Bereich 0-9; Falscher Wert -1
    ''' </returns>
    ''' <remarks></remarks>
    Private Function BCD2Int(ByVal Wert1 As Integer) As Integer
        ' Decodes only the low 16 bits of a BCD word. In the code, an invalid word returns 0, not
        ' -1.
        Dim i
        Dim t1 As String
        Dim t2 As Integer
        Dim FError As Boolean
        t1 = Hex(Wert1)

        ' Hex of a negative number has 8 digits, so keeping the last 4 always selects the low
        ' word. For example, 0x1234 (4660) gives "1234" and returns 1234.
        t1 = Right(t1, 4)
        t2 = 0
        If t1.Length > 0 Then
            FError = False
            For i = 1 To t1.Length
                ' Any hex letter means a nibble above 9, so the whole word is rejected and returns
                ' 0. For example, 0x12A4 gives 0.
                If InStr(1, "ABCDEF", Mid(t1, i, 1)) > 0 Then
                    FError = True
                    Exit For
                End If
            Next
            If Not FError Then
                t2 = CInt(t1)
            Else
                t2 = 0
            End If
        End If
        Return t2
    End Function


#End Region

#Region " Allgemeine Funktionen bzw. Standartfunktionen; nicht verändern"

    Public ReadOnly Property FB_Vendor() As String Implements FB_Interfaces.Lannetec.IFB.FB_Vendor
        Get
            Return "Jan Muster"

        End Get

    End Property

    Public ReadOnly Property FB_Copyright() As String Implements FB_Interfaces.Lannetec.IFB.FB_Copyright
        Get
            Return "(c) 2018 Beispiel Automation GmbH. www.beispiel-automation.example"

        End Get
    End Property

    ''' <summary>
    ''' FB_Version
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property FB_Version() As String Implements FB_Interfaces.Lannetec.IFB.FB_Version
        Get
            Return "1.0.0.2"
        End Get
    End Property

    ''' <summary>
    ''' Ertellungsdatum
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property FB_DateCreated() As String Implements FB_Interfaces.Lannetec.IFB.FB_DateCreated
        Get
            Return "2018.03.06"
        End Get
    End Property
    ''' <summary>
    ''' FB_IsLicensed
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks>
    ''' Return 1 um Freizugeben
    ''' Nicht implementiert = 0
    ''' Freigegeben = 1
    ''' Nicht Freigegeben =2
    ''' </remarks>
    Public ReadOnly Property FB_IsLicensed() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_IsLicensed
        Get
            Return 1

        End Get
    End Property
    ''' <summary>
    ''' Verschlüsselte Kodierung berechnen
    ''' </summary>
    ''' <param name="t">Übergabeparamameter</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function FB_CRC(ByVal t As String) As String Implements FB_Interfaces.Lannetec.IFB.FB_CRC
        ' An empty string returns an empty result instead of "0".
        If t.Length = 0 Then
            Return ""
        End If

        Dim crc As Integer

        For i = 0 To t.Length - 1
            ' Asc returns the ANSI code of each character, so the sum depends on the code page for
            ' characters outside ASCII.
            crc += Asc(t.Substring(i, 1))
        Next

        ' The square root is rounded by CInt, which uses banker's rounding at .5. For example,
        ' "AB" gives 65 + 66 = 131, whose root 11.45 becomes 11.
        crc = CInt(Math.Sqrt(crc))

        Return crc.ToString
    End Function

    ''' <summary>
    ''' FB_RunningTime
    ''' Enthält die Symbole der Zeigerapplikation.
    ''' Wird beim Aufruf der Property FB_Symbols die List erzeugt.
    ''' </summary>
    ''' <value></value>
    ''' <returns>
    ''' </returns>
    ''' <remarks></remarks>
    Public ReadOnly Property FB_RunningTime() As Long Implements FB_Interfaces.Lannetec.IFB.FB_RunningTime
        Get
            Return m_FB_RunningTime
        End Get
    End Property

    ''' <summary>
    ''' IN_Parameter_Type
    ''' Zuordnung des Typs der Eingangswerte
    ''' </summary>
    ''' <param name="Index"></param>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property IN_Parameter_Type(ByVal Index As Integer) As String Implements FB_Interfaces.Lannetec.IFB.IN_Parameter_Type
        Get
            Select Case Index
                Case 0
                    Return "DINT"  'BCD Wort wegen fehlender Mapbarkeit als DINT
                Case 1
                    Return "DINT"  'Dezimalstelle
                Case Else
                    Return "INT"   'Wert
            End Select
        End Get

    End Property

    ''' <summary>
    ''' IN_Parameter_Optional
    ''' Optionale Parameter eintragen.
    ''' </summary>
    ''' <param name="Index"></param>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks> Optional = 1
    ''' Optional_no_value_entered_allowed =2
    ''' Optional_counter_Param = 64
    ''' </remarks>
    Public ReadOnly Property IN_Parameter_Optional(ByVal Index As Integer) As Integer Implements FB_Interfaces.Lannetec.IFB.IN_Parameter_Optional
        Get
            Select Case Index
                Case 0
                    Return 2  'BCD Eingangswert
                Case 1
                    Return 2  'Dezimalstelle
                Case Else
                    Return 0  'Wert
            End Select
        End Get
    End Property

    ''' <summary>
    ''' IN_Parameter_Description
    ''' Zuordnung der Titel für in der Dialogbox der Eingangsparameter
    ''' </summary>
    ''' <param name="Index"></param>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks>Index = -1 Titel des FB</remarks>
    Public ReadOnly Property IN_Parameter_Description(ByVal Index As Integer) As String Implements FB_Interfaces.Lannetec.IFB.IN_Parameter_Description
        Get
            Select Case Index
                Case -1
                    ' Index 4 is "converter", matching CategorieType.converter, and serves as the
                    ' block title.
                    Return Categories(4)
                Case 0
                    Return "BCD"
                Case 1
                    Return "dec.place"
                Case Else
                    Return "Value"
            End Select
        End Get
    End Property

    ''' <summary>
    ''' IN_Parameter_Length
    ''' Anzahl der Eingangsparameter
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property IN_Parameter_Length() As Integer Implements FB_Interfaces.Lannetec.IFB.IN_Parameter_Length
        Get
            Return m_IN_Parameter_Length
        End Get

    End Property

    ''' <summary>
    '''  Out_Parameter_Type
    '''  Zuordnung des Typs der Ausgangswerte
    ''' </summary>
    ''' <param name="Index">0-x</param>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property Out_Parameter_Type(ByVal Index As Integer) As String Implements FB_Interfaces.Lannetec.IFB.Out_Parameter_Type
        Get
            Select Case Index
                Case 0
                    Return "DINT"
                Case Else
                    Return "BIT"

            End Select
        End Get
    End Property

    ''' <summary>
    ''' Out_Parameter_Description
    ''' Zuordnung der Titel für in der Dialogbox der Ausgangsparameter
    ''' </summary>
    ''' <param name="Index">0-x</param>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property Out_Parameter_Description(ByVal Index As Integer) As String Implements FB_Interfaces.Lannetec.IFB.Out_Parameter_Description
        Get
            Select Case Index
                Case 0
                    Return "DEC"
                Case 1
                    Return "DEC"
                Case Else
                    Return ""

            End Select

        End Get

    End Property

    ''' <summary>
    ''' OUT_Parameter_Optional
    ''' Optionale Parameter eintragen.
    ''' </summary>
    ''' <param name="Index">0-x</param>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks> Optional = 1
    ''' Optional_no_value_entered_allowed =2
    ''' Optional_counter_Param = 64
    ''' </remarks>
    Public ReadOnly Property OUT_Parameter_Optional(ByVal Index As Integer) As Integer Implements FB_Interfaces.Lannetec.IFB.OUT_Parameter_Optional
        Get
            Select Case Index
                Case 0
                    Return 2  'Ausgangswert
                Case 1
                    Return 2  'Zählwert
                Case Else
                    Return 0  'Wert
            End Select
        End Get
    End Property

    ''' <summary>
    ''' Out_Parameter_Length
    ''' Auszugebende Parameter.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property Out_Parameter_Length() As Integer Implements FB_Interfaces.Lannetec.IFB.Out_Parameter_Length
        Get
            Return m_Out_Parameter_Length
        End Get
    End Property

    ''' <summary>
    ''' Bedingung für das aufrufende Verhalten des FB.
    ''' 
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
    ''' Language_Description
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property FB_Description() As String Implements FB_Interfaces.Lannetec.IFB.FB_Description
        Get
            Select Case m_LanguageID
                Case 0  'deu
                    Return "BCD32 nach DINT Wandler"
                Case 1  'eng
                    Return "BCD32 to DINT converter"
                Case Else
                    Return "BCD32 to DINT converter"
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
    ''' <summary>
    ''' FB_MainForm
    ''' FB kann als Anzeige dienen, um Daten in einer Form anzuzeigen
    ''' </summary>
    ''' <param name="Form"> 0-Invisible 1-Maximize 2-Minimize 3-TopLeft 4-TopRight 5-BottomLeft 6-BottomRight 7-Unknown  </param>
    ''' <value>0=Form nicht anzeigen</value>
    ''' <returns>Fensterform = 0</returns>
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
    ''' Wenn die Zugriffe auf die Prozessabbildung mit VDF erfolgen sollen muss vor
    ''' der Deklaration die Property VDF mit Get und Set implementiert werden. Bei der Entwicklung in Visual Studio werden
    ''' die nicht benötigten Funktionen vom FB freigestellt. 
    ''' </summary>
    ''' <param></param>
    Public Property VDF() As FB_Interfaces.Lannetec.IVDF Implements FB_Interfaces.Lannetec.IFB.VDF
        Get
            Return m_VDF

        End Get
        Set(ByVal Value As FB_Interfaces.Lannetec.IVDF)
            m_VDF = Value

        End Set
    End Property

    ''' <summary>
    ''' Wenn Messages geschickt werden sollen muss vor
    ''' der Deklaration die Property CALROZO implementiert werden. 
    ''' </summary>
    ''' <param></param>
    Public Property CALROZO() As FB_Interfaces.Lannetec.IVOK Implements FB_Interfaces.Lannetec.IFB.CALROZO
        Get
            Return m_CALROZO

        End Get
        Set(ByVal Value As FB_Interfaces.Lannetec.IVOK)
            m_CALROZO = Value

        End Set
    End Property

    ''' <summary>
    ''' Wenn Messages geschickt werden sollen muss vor
    ''' der Deklaration die Property CALROZO implementiert werden. 
    ''' </summary>
    ''' <param></param>
    Public Property DEBUG() As FB_Interfaces.Lannetec.IDEBUG Implements FB_Interfaces.Lannetec.IFB.DEBUG
        Get
            Return m_DEBUG
        End Get
        Set(ByVal Value As FB_Interfaces.Lannetec.IDEBUG)
            m_DEBUG = Value

        End Set
    End Property

    ''' <summary>
    ''' Wenn erweiterte Funktionen des FB_Interfaces benutzt werden sollen muss vor
    ''' der Deklaration das Property Visamvb implementiert werden. 
    ''' </summary>
    ''' <param></param>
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
