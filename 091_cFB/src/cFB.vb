#Region "Imports"

Imports System
Imports System.Math
Imports FB_Interfaces

#End Region

'''-----------------------------------------------------------------------------
''' <summary>
''' Die Klasse für den Funktionsbaustein
''' </summary>
''' <remarks>
''' </remarks>
'''-----------------------------------------------------------------------------
Public Class cFB
    Implements Visam.IFB

#Region "Enumeration"

    ''' <summary>
    ''' The members are used as indexes into Categories, so their order must match that array
    ''' exactly. For example, converter = 4 selects "converter".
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
        controlling
        handling_input_ass
    End Enum

    ''' <summary>
    ''' Bedingungen unter der ein FB ausgeführt wird.
    ''' </summary>
    ''' <remarks>
    ''' Hier gibt es verschiedene Bedingungen, die bei der Konstruktion des
    ''' FB berücksichtigt werden sollten.
    ''' </remarks>
    ''' 
    Private Enum Conditions
        FB_No_condition = 0
        FB_Zyklisch = 1
        FB_VDF_BEDINGUNG = 2
        FB_Sekuendlich = 3 'Alle Sekunde
        FB_Sekuendlich_10 = 4 'Alle 10den Sekunde
        FB_Minütlich = 5 'Alle Minute
        FB_Minütlich_5 = 6 'Alle 5 Minuten
        FB_Minütlich_10 = 7 'Alle 10 Minuten
        FB_Minütlich_15 = 8 'Alle 15 Minuten
        FB_Stündlich = 9 'Jede Stunde
        FB_Tageswechsel = 10 'Wird ausgeführt nach einem Tageswechsel
        FB_TagesAbschluss = 11 'Kurz vor dem Tagesabschluss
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

#End Region

#Region " Interne Variablen"

    '''<summary>
    ''' VDF-Datei
    ''' </summary>
    Private m_VDF As Visam.IVDF

    ''' <summary>
    ''' CALROZO
    ''' </summary>
    Private m_CALROZO As Visam.IVOK

    ''' <summary>
    ''' Debugfenster von Visam
    ''' </summary>
    Private m_DEBUG As Visam.IDEBUG

    ''' <summary>
    ''' DLL von Visam
    ''' </summary>
    Private m_VISAMVB As Visam.IVISAMVB

    ''' <summary>
    ''' Timeout in Sekunden
    ''' </summary>
    Private m_Timeout As Integer = 1000

    ''' <summary>
    ''' m_Modus
    ''' </summary>
    Private m_Modus As Integer = 0

    ''' <summary>
    ''' Fehlercode
    ''' </summary>
    ''' <remarks>
    ''' Für Fehler-Code-Wert = 0: kein Fehler
    ''' Jeder Fehler-Code-Wert = x <> 0 : kennzeichnet die Art des Fehlers.
    '''    Die Zuweisung <> 0, ist eine zusätzliche Fehlerausgabe und
    '''    bewirkt die Stopp der Berarbeitung des Bausteins in VISAM.
    ''' </remarks>
    Private m_Error As Integer

    '''<summary>
    ''' Der zu übergebende Fehlerstring
    ''' </summary>
    Private m_Fehlerstring As String

    '''<summary>
    ''' Ist ein Fehler aufgetreten
    ''' </summary>
    Private m_BinNochDran As Boolean

    ''' <summary>
    ''' helper
    ''' </summary>
    Private Helper As Boolean

    '''<summary>
    ''' Die Sprache, des Form, fuer Meldungen
    ''' </summary>
    Private m_LanguageID As Integer

    ''' <summary>
    ''' m_Condition Bedingung in diesem Baustein
    ''' </summary>
    Private m_Condition As Integer

    ''' <summary>
    ''' Die Zeit die benötigt wird per CRC
    ''' </summary>
    ''' <remarks></remarks>
    Private m_FB_RunningTime As Long

    ''' <summary>
    ''' Die Nr. unter der der Baustein aufgerufen wurde
    ''' </summary>
    ''' <remarks>
    ''' In der FB_Init werden die Parametern durchgeschleift.
    ''' </remarks>
    Private m_FB_NR As Integer


    ''' <summary>
    ''' Der Fehlertext, der über FB_ExexuteC zurück gegeben wird,
    ''' </summary>
    ''' <remarks>
    ''' Mit der Property "FB_ErrorText" kann beim Aufruf, ein Text zurückgegeben
    ''' werden, der in den Meldungsspeicher, der entsprechenden Task übertragen wird.
    '''  </remarks>
    Private p_ErrorString As String = ""

    ''' <summary>
    ''' AutoClose Enabled
    ''' 0  	= False
    ''' &lt;> 0 	= AutoClose nach xxx Sekunden
    ''' </summary>
    Private Autoclose As Integer

    ''' <summary>
    ''' Die Startzeit wann der Dialog aufgerufen wurde, um entsprechend nach
    ''' der in AutoClose angegebenen Zeit wieder geschlossen zu werden.
    ''' </summary>
    ''' <remarks></remarks>
    Private AutocloseTime As Date

    ''' <summary>
    ''' m_IN: Variablen mit Parameter aus Editor kommend
    ''' </summary>
    ''' <remarks>
    ''' Schnittstellendefinierte Parameter (In)
    ''' </remarks>
    Private m_IN(255) As Visam.IFB.PV_Struct

    ''' <summary>
    ''' m_Out: Schnittstellendefinierte OUT-Parameter
    ''' </summary>
    ''' <remarks>
    ''' Schnittstellendefinierte Parameter (Out)
    ''' </remarks>
    Private m_Out(255) As Visam.IFB.PV_Struct

    ''' <summary>
    ''' Instanz des Baustein, Name wird beim Laden abgefragt.
    ''' </summary>
    Private m_Name As String = "CALLARO FB DEC-BCD"


    ''' <summary>
    ''' Anzahl der IN-Parameter
    ''' </summary>
    Private m_IN_Parameter_Length As Integer = 2

    ''' <summary>
    ''' Anzahl der OUT-Parameter
    ''' </summary>
    Private m_Out_Parameter_Length As Integer = 2

    ''' <summary>
    ''' Hier die Categorieen die für den FB gültig sind
    ''' </summary>
    Private Categories() As String = {"none", _
                                        "logic", _
                                        "data_management", _
                                        "math_functions", _
                                        "converter", _
                                        "impulse_signal_gen", _
                                        "management_ratios", _
                                        "timer", _
                                        "controlling", _
                                        "handling_input_ass"}


    ''' <summary>
    ''' Gibt zurück ob der FB im Main-Form angezeigt wird
    ''' </summary>
    Private m_MainForm As Object

#End Region

#Region "all"


    ''' <summary>
    ''' Wenn der FB sich zurzeit im Pausenmodus befindet, oder das Script zur Zeit gestoppt ist, kommt mit FB_Paused = -1
    ''' Diesen Wert kann man als ReadOnly behandeln und mit FB_Execute abprüfen und und bei Programmierung nach Intervallen berücksichtigen.
    ''' </summary>
    ''' <remarks>nur um Unterscheidung zwischen Threaded und Nicht-Threaded zu realisieren</remarks>
    Public Property FB_Paused() As Integer Implements Visam.IFB.FB_Paused
        Get

        End Get
        Set(ByVal Value As Integer)

        End Set
    End Property

    ''' <summary>
    ''' Threaded 
    ''' 0   = Baustein ist im Main
    ''' &lt;> 0 = Threaded
    ''' </summary>
    Public ReadOnly Property FB_Threaded() As Integer Implements Visam.IFB.FB_Threaded
        Get
            Return 0
        End Get
    End Property

    ''' <summary>
    ''' Einmaliger Aufruf: Initialisierung und Parameterübergabe für den FB.
    ''' </summary>
    ''' <param name="IN_P">Input Parameter aus der XML</param>
    ''' <param name="Out_P">Output Parameter aus der XML</param>
    ''' <remarks> 
    ''' Es werden die Parameter an die interne Struktur "m_IN? bzw. "m_Out?" 
    ''' in der Schnittstelle "Funktionsbaustein" weiter geleitet.
    ''' </remarks>
    Public Sub FB_Init(ByRef IN_P() As Visam.IFB.PV_Struct, ByRef Out_P() As Visam.IFB.PV_Struct, ByVal Bedingung As Integer) Implements Visam.IFB.FB_Init
        ' Entries are copied by position into fixed arrays of 256 slots. An IN_P or Out_P with
        ' more than 256 entries would run past m_IN or m_Out. Slots beyond the passed length
        ' keep whatever they held before.
        For i As Integer = 0 To IN_P.Length - 1
            m_IN(i) = IN_P(i)
        Next
        For i As Integer = 0 To Out_P.Length - 1
            m_Out(i) = Out_P(i)
        Next
    End Sub

    ''' <summary>
    ''' Einmaliger Aufruf: Bevor die Task endgültig geschlossen wird.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub FB_Close() Implements Visam.IFB.FB_Close

    End Sub

    ''' <summary>
    ''' Der Fehlertext, der über FB_ExexuteC zurück gegeben wird,
    ''' </summary>
    ''' <remarks>
    ''' Mit der Property "FB_ErrorText" kann beim Aufruf, ein Text zurückgegeben
    ''' werden, der in den Meldungsspeicher, der entsprechenden Task übertragen wird.
    '''  </remarks>
    Public Property FB_ErrorText() As String Implements Visam.IFB.FB_ErrorText
        Get
            ' Holds the text of the last exception caught in FB_Execute. A later cycle that
            ' succeeds does not reset it.
            Return p_ErrorString
        End Get
        Set(ByVal Value As String)
            p_ErrorString = Value
        End Set
    End Property

    ''' <summary>
    ''' Der FB wird resetted.
    ''' </summary>
    ''' <remarks>
    ''' Ist kein Baustein-Reset möglich, so wird der Returnwert, größer 0 zurückgegeben.
    ''' </remarks>
    Public Function FB_Reset() As Integer Implements Visam.IFB.FB_Reset

    End Function


    ''' <summary>
    ''' Converts a decimal value to packed BCD by putting each decimal digit into its own hex
    ''' nibble. Example: 1234 gives 1*4096 + 2*256 + 3*16 + 4 = 4660, which is &amp;H1234. Up to
    ''' seven digits always fit the Integer result, and 9999999 gives &amp;H9999999.
    ''' </summary>
    Private Function ToBCD(ByVal Wert1 As Integer) As Integer
        ' The digits are taken from the decimal text, so the conversion works digit by digit
        ' and not by arithmetic.
        Dim strWert As String = Wert1.ToString
        Dim tempVal As Integer
        ' The parameter is reused as the accumulator once its text has been captured.
        Wert1 = 0

        For i = 1 To strWert.Length
            tempVal = 0
            Try
                ' Mid returns a one-character string that is converted implicitly to Integer.
                ' A character that is not a digit, such as the minus sign, throws and leaves
                ' tempVal at 0. The sign is therefore dropped: -12 gives &H12 = 18.
                tempVal = Mid(strWert, i, 1)
            Catch ex As Exception
            End Try
            ' 16 ^ n is a Double, and the product is converted back to Integer. The digit at
            ' position i lands in nibble (Length - i), counted from the right.
            tempVal = tempVal * (16 ^ (strWert.Length - i))
            Wert1 += tempVal
        Next
        Return Wert1
    End Function

    ''' <summary>
    ''' Converts packed BCD back to decimal. Only the lowest four nibbles are read, so the
    ''' result is always between 0 and 9999. Example: 4660 (&amp;H1234) gives 1234. &amp;H12345
    ''' gives 2345, so a five-digit value sent through ToBCD does not come back whole.
    ''' </summary>
    Private Function BCD2Int(ByVal Wert1 As Integer) As Integer
        Dim s As String
        ' Hex returns uppercase digits with no leading zeros and at least one character. A
        ' negative input gives eight digits in two's complement.
        s = Hex(Wert1)
        'Sollten mehr als 4 Stellen in s enthalten sein, so werden nur die letzten 4 verwendet
        s = Right(s, 4)

        ' 0 is the result for every invalid input. Example: -1 becomes "FFFFFFFF", then
        ' "FFFF", and is rejected.
        Dim ReturnVal As Integer = 0
        If (s.Length > 0) Then
            Dim Fehler As Boolean = False
            For i As Integer = 1 To s.Length
                ' Any nibble from A to F is not a valid BCD digit. A binary compare against
                ' uppercase letters is enough because Hex never returns lowercase.
                If InStr(1, "ABCDEF", Mid(s, i, 1), CompareMethod.Binary) > 0 Then
                    Fehler = True
                    Exit For
                End If
            Next
            If Not Fehler Then
                ' The hex digit string is parsed as a decimal number, so "0459" becomes 459.
                ReturnVal = s
            Else
                ReturnVal = 0
            End If
        End If
        Return ReturnVal
    End Function

    ''' <summary>
    ''' Wird zyklisch ausgeführt,
    ''' </summary>
    ''' <remarks></remarks>
    Public Function FB_Execute() As Integer Implements Visam.IFB.FB_Execute
        Try
            If Me.FB_Paused = -1 Then Exit Function '# nur um Unterscheidung zwischen Threaded und Nicht-Threaded zu realisieren, falls unnötig kann Zeile auch gelöscht werden

            ' This is the cross-wired case. All four connections are present, the decimal
            ' input is the same data point as the decimal output (IN 1 = Out 2), and the BCD
            ' input is the same data point as the BCD output (IN 2 = Out 1). Converting both
            ' directions every cycle here would make each side overwrite the other. Only the
            ' side that changed since the last cycle is converted instead.
            If _
                m_IN(1).Anzahl > 0 AndAlso _
                m_IN(2).Anzahl > 0 AndAlso _
                m_Out(1).Anzahl > 0 AndAlso _
                m_Out(2).Anzahl > 0 AndAlso _
                m_IN(1).GR = m_Out(2).GR AndAlso _
                m_IN(1).PV = m_Out(2).PV AndAlso _
                m_IN(2).GR = m_Out(1).GR AndAlso _
                m_IN(2).PV = m_Out(1).PV Then

                ' Static locals keep their values between cycles for this instance. Both start
                ' at 0, so on the first cycle any nonzero input counts as a change.
                Static HelperOld1 As Integer = 0, HelperOld2 As Integer = 0

                Dim HelperNew1, HelperNew2 As Integer
                Dim Changed As Integer = 0

                'Werte aus eingestellten Datenworten abholen
                HelperNew1 = VDF.ReadInt(m_IN(1).GR, m_IN(1).PV)
                ' In this branch HelperNew1 is the decimal data point and HelperNew2 is the
                ' BCD data point.
                HelperNew2 = VDF.ReadInt(m_IN(2).GR, m_IN(2).PV)

                'welcher von den Datenworten (Input) wurde verändert?
                If HelperOld1 <> HelperNew1 Then Changed = 1
                ' This check runs second. If both data points changed in the same cycle,
                ' Changed ends as 2: the BCD side is converted and the new decimal value is
                ' overwritten.
                If HelperOld2 <> HelperNew2 Then Changed = 2

                ' Example: the decimal point holds 25 and both old values are 0. Case 1 writes
                ' ToBCD(25) = 37 (&H25) to the BCD point and stores 25 and 37. On the next
                ' cycle nothing differs, so nothing is written.
                Select Case Changed
                    Case 1
                        Dim BcdWert As Integer
                        BcdWert = Me.ToBCD(HelperNew1)
                        VDF.WriteInt(m_Out(1).GR, m_Out(1).PV, BcdWert, 0)
                        ' Out 1 is the BCD input data point. Recording the value just written
                        ' there stops the next cycle from treating it as a user change and
                        ' converting it back.
                        HelperOld2 = BcdWert
                        HelperOld1 = HelperNew1
                    Case 2
                        Dim DezimalWert As Integer
                        DezimalWert = Me.BCD2Int(HelperNew2)
                        VDF.WriteInt(m_Out(2).GR, m_Out(2).PV, DezimalWert, 0)
                        ' Out 2 is the decimal input data point. Storing DezimalWert, which may be 0
                        ' after a rejected BCD value, keeps HelperOld1 equal to what that
                        ' point now holds.
                        HelperOld2 = HelperNew2
                        HelperOld1 = DezimalWert
                    ' When neither input changed, nothing is written. In this mode outputs are
                    ' only refreshed on a change.
                    Case Else
                End Select

            Else

                ' When the points are not cross-wired, each direction that has both its input
                ' and output connected is converted unconditionally on every cycle. Either
                ' direction may be left unconnected.
                If m_IN(1).Anzahl > 0 AndAlso _
                    m_Out(1).Anzahl > 0 Then
                    VDF.WriteInt(m_Out(1).GR, m_Out(1).PV, Me.ToBCD(VDF.ReadInt(m_IN(1).GR, m_IN(1).PV)), 0)
                End If

                If m_IN(2).Anzahl > 0 AndAlso _
                    m_Out(2).Anzahl > 0 Then
                    VDF.WriteInt(m_Out(2).GR, m_Out(2).PV, Me.BCD2Int(VDF.ReadInt(m_IN(2).GR, m_IN(2).PV)), 0)
                End If
            End If
        Catch ex As Exception
            ' The full exception text, including the stack trace, is exposed through
            ' FB_ErrorText. The function still returns 0.
            p_ErrorString = ex.ToString
        End Try
    End Function

    ''' <summary>
    ''' Wird zyklisch ausgeführt,
    ''' </summary>
    ''' <remarks>
    ''' Parameter:
    '''		<param>IN_P The Input-Variables</param>
    '''		<param>Out_P The Output-Variables</param>
    ''' </remarks>
    ''' <returns>0 = Ok, alles andere ist ein Fehler</returns>
    Public Function FB_Execute(ByRef IN_P() As Visam.IFB.PV_Struct, ByRef Out_P() As Visam.IFB.PV_Struct, ByRef Fehlerstring As String) As Integer Implements Visam.IFB.FB_Execute

    End Function


#End Region

#Region "Interface INFO"

    ''' <summary>
    ''' Hersteller des FB
    ''' </summary>
    ''' <remarks>Wird in der FB-Info ausgegeben.</remarks>
    Public ReadOnly Property FB_Vendor() As String Implements Visam.IFB.FB_Vendor
        Get
            Return "M.Mustermann"
        End Get
    End Property

    ''' <summary>
    ''' Copyright-Informationen für dieses Modul.
    ''' </summary>
    ''' <remarks>Wird in der FB-Info ausgegeben.</remarks>
    Public ReadOnly Property FB_Copyright() As String Implements Visam.IFB.FB_Copyright
        Get
            Return "(c) 2016 Muster Automation GmbH. www.muster-automation.example"
        End Get
    End Property

    ''' <summary>
    ''' Verionsinformationen für dieses Modul.
    ''' </summary>
    ''' <remarks>Wird in der FB-Info ausgegeben.</remarks>
    Public ReadOnly Property FB_Version() As String Implements Visam.IFB.FB_Version
        Get
            Return "1.0.0.3"
        End Get
    End Property

    ''' <summary>
    ''' Date Created
    ''' </summary>
    ''' <remarks>Wird in der FB-Info ausgegeben.</remarks>
    Public ReadOnly Property FB_DateCreated() As String Implements Visam.IFB.FB_DateCreated
        Get
            Return "2016.04.08"
        End Get
    End Property

    ''' <summary>
    ''' IsLicensed
    ''' </summary>
    ''' <remarks>Wird in der FB-Info ausgegeben.</remarks>
    Public ReadOnly Property FB_IsLicensed() As Integer Implements Visam.IFB.FB_IsLicensed
        Get
            Return 1
        End Get
    End Property

    ''' <summary>
    ''' Gibt den Wert für die Licence aus, falls die Attribute PV_LICKEY und
    ''' PV_OEMNAME in der FBS existiert.
    ''' </summary>
    ''' <param name="t"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function FB_CRC(ByVal t As String) As String Implements Visam.IFB.FB_CRC
        ' An empty string returns an empty result and not "0".
        If t.Length = 0 Then Return ""
        Dim Result As Integer
        'hier liefern wir einfach ein CRC zurueck
        For i As Integer = 0 To t.Length - 1
            ' Sums the character codes of the string.
            Result += Asc(t.Substring(i, 1))
        Next
        ' Sqrt returns a Double, and assigning it to the Integer rounds to the nearest whole
        ' number. Example: "AB" gives 65 + 66 = 131, whose square root is about 11.45, so the
        ' result is "11".
        Result = Sqrt(Result)
        Return Result.ToString
    End Function

    ''' <summary>
    ''' FB_RunningTime
    ''' </summary>
    ''' <value>Gibt die Dauer der Berechnung in Millisekunden an.</value>
    ''' <remarks>Kann durch Timer ermittelt werden, oder wenn
    ''' Threaded = 0, automatisch ermittelt werden.</remarks>
    Public ReadOnly Property FB_RunningTime() As Long Implements Visam.IFB.FB_RunningTime
        Get
            Return m_FB_RunningTime
        End Get
    End Property

    ''' <summary>
    ''' Parametertyp abfragen
    ''' </summary>
    ''' <param name="Index">Index der IN-Parameter beginnt bei 0</param>
    ''' <value>Gibt den Typ der Parameter (Bit, Int, Real, Char, String) zurück.</value>
    ''' <remarks></remarks>
    Public ReadOnly Property IN_Parameter_Type(ByVal Index As Integer) As String Implements Visam.IFB.IN_Parameter_Type
        Get
            ' Every index reports INT, so the two inputs and anything else queried share the
            ' integer type.
            Select Case Index
                Case 0
                    Return "INT"
                Case 1
                    Return "INT"

                Case Else 'alle anderen Parameter immer Zahl
                    Return "INT"
            End Select
        End Get
    End Property

    ''' <summary>
    ''' IN_Parameter_Optional
    ''' </summary>
    ''' <param name="Index">Index der IN-Parameter beginnt bei 0</param>
    ''' <value>Ist der Parameter Optional eingebbar oder Pflicht</value>
    ''' <returns>
    ''' 0   = Parameter muss ein Verbinder sein oder ausgefüllt werden.
    ''' 1   = Parameter kann ein Wert oder ein Verbinder sein, muss aber nicht
    '''       angelegt werden.
    ''' 2   = Parameter kann nicht angezeigt werden!!!
    ''' Dieser Wert wird nur dann in VISAM übernommen wenn der FB geladen
    ''' wird oder für einen Neuanlage von Objekten.
    ''' </returns>
    '''<remarks>
    '''Wird in der Info der entsprechenden Editoren angezeigt.
    '''</remarks>
    Public ReadOnly Property IN_Parameter_Optional(ByVal Index As Integer) As Integer Implements Visam.IFB.IN_Parameter_Optional
        Get
            Select Case Index
                Case 0
                    ' Both inputs are optional because FB_Execute checks Anzahl on each
                    ' connection before using it.
                    Return 1
                Case 1
                    Return 1

                Case Else
                    Return 0
            End Select
        End Get
    End Property


    ''' <summary>
    ''' Beschreibung abfragen.
    ''' </summary>
    ''' <param name="Index">Index für die IN-Parameter ist nullbasierend.</param>
    ''' <value>Gibt einen Text zurück.</value>
    ''' <remarks></remarks>
    Public ReadOnly Property IN_Parameter_Description(ByVal Index As Integer) As String Implements Visam.IFB.IN_Parameter_Description
        Get
            Select Case Index
                Case -1
                    ' Index -1 is used to report the block's category, not a parameter.
                    Return Categories(CategorieType.converter)
                Case 0
                    ' Index 0 is the decimal input, which FB_Execute reads as m_IN(1) and
                    ' sends through ToBCD.
                    Return "DEC"
                Case 1
                    ' Index 1 is the BCD input, which FB_Execute reads as m_IN(2) and sends
                    ' through BCD2Int.
                    Return "BCD"
                Case Else
                    Return "Value"
            End Select
        End Get
    End Property

    ''' <summary>
    ''' Rückgabe der Länge zu welchem Wert die Beschreibung gehört.
    ''' </summary>
    ''' <value>Wird unter IN_Parameter_Description benötigt.</value>
    ''' <remarks>Gibt die Anzahl an definierten IN-Paramtern bei der FB-Erstellung zurück.</remarks>
    Public ReadOnly Property IN_Parameter_Length() As Integer Implements Visam.IFB.IN_Parameter_Length
        Get
            ' Two inputs are reported, so the host queries indexes 0 and 1 only.
            Return m_IN_Parameter_Length
        End Get
    End Property


    ''' <summary>
    ''' Typ abfragen
    ''' </summary>
    ''' <param name="Index">Nummer der Parameter beginnt bei 0</param>
    ''' <value>Gibt den Typ (Bit, Int, Real, Char, String) des Out-Parameters zurück. </value>
    ''' <remarks></remarks>
    Public ReadOnly Property Out_Parameter_Type(ByVal Index As Integer) As String Implements Visam.IFB.Out_Parameter_Type
        Get
            Select Case Index
                ' Output index 0 receives the BCD result (m_Out(1)), and index 1 receives the
                ' decimal result (m_Out(2)).
                Case 0 : Return "INT"
                Case 1 : Return "INT"

                Case Else
                    ' With Out_Parameter_Length = 2, indexes past 1 are outside the reported
                    ' outputs.
                    Return "BIT"
            End Select
        End Get
    End Property

    ''' <summary>
    ''' Out_Parameter_Description
    ''' </summary>
    ''' <param name="Index">Index der OUT-Parameter beginnt bei 0</param>
    ''' <value>Gibt einen Text für die Info für die Parameter zurück.</value>
    ''' <remarks>Die Info wird in der Parametereingabe oder im Baustein angezeigt.</remarks>
    Public ReadOnly Property Out_Parameter_Description(ByVal Index As Integer) As String Implements Visam.IFB.Out_Parameter_Description
        Get
            Select Case Index
                Case 0 : Return "BCD"
                Case 1 : Return "DEC"

                Case Else
                    Return ""
            End Select
        End Get
    End Property

    ''' <summary>
    ''' Ist der Parameter Optional eingebbar
    ''' </summary>
    ''' <param name="Index">Index der OUT-Parameter beginnt bei 0</param>
    ''' <value>Gibt die Optionalität des Parameters zurück.</value>
    ''' <remarks>
    ''' 0   = Parameter muss ein Verbinder sein oder ausgefüllt werden.
    ''' 1   = Parameter kann ein Wert oder ein Verbinder sein, muss aber nicht
    '''       angelegt werden.
    ''' 2   = Parameter kann nicht angezeigt werden!!!
    ''' Dieser Wert wird nur dann in VISAM übernommen wenn der FB geladen
    ''' wird oder für einen Neuanlage von Objekten.
    ''' </remarks>
    Public ReadOnly Property OUT_Parameter_Optional(ByVal Index As Integer) As Integer Implements Visam.IFB.OUT_Parameter_Optional
        Get
            Select Case Index
                Case 0
                    ' Both outputs are optional for the same reason as the inputs: each
                    ' direction is skipped if its output is not connected.
                    Return 1
                Case 1
                    Return 1
                Case Else
                    Return 0
            End Select
        End Get
    End Property

    ''' <summary>
    ''' Rückgabe der Länge zu welchem Wert die Beschreibung gehört.
    ''' </summary>
    ''' <value>Wird unter Out_Parameter_Description benötigt.</value>
    ''' <remarks></remarks>
    Public ReadOnly Property Out_Parameter_Length() As Integer Implements Visam.IFB.Out_Parameter_Length
        Get
            Return m_Out_Parameter_Length
        End Get
    End Property

    ''' <summary>
    ''' FB_Condition:
    ''' </summary>
    ''' <remarks>
    ''' Gibt die Ausführungsbedingung zurück oder wird in der Init des FB
    ''' belegt, erlaubte Werte:
    '''
    '''normale Bedingungen:
    '''<code>
    ''' FB_No_condition = 0
    ''' FB_Zyklisch = 1
    ''' FB_VDF_Bedingung = 2
    ''' FB_Sekuendlich = 3
    ''' FB_Sekuendlich_10 = 4
    ''' FB_Minütlich = 5
    ''' FB_Minütlich_5 = 6
    ''' FB_Minütlich_10 = 7
    ''' FB_Minütlich_15 = 8
    ''' FB_Stündlich = 9
    ''' FB_Tageswechsel = 10
    ''' FB_TagesAbschluss = 11
    ''' </code>
    '''
    ''' weitere Bedingungen:
    ''' Dieser FB kann nur bei den folgenden Bedingungen ausgeführt werden
    ''' Weiterhin sind auch die Bedingungen für die Optimierung und Wartung möglich.
    ''' Als Bedingungen sind die im CALROZO (iCALROZO.vb) deklariert Bedingungen muss wie bei den anderen
    ''' nZyklisch als Konstante angegeben werden.
    ''' Wird in einem vorangegangenen FB eine der angegebenen Bedingungen erfüllt,
    ''' kann kann der Mikro_FB_END ausgewählt werden und unterhalb können die entsprechenden FB's
    ''' eingefügt werden.
    ''' <code>
    ''' FB_Wochenwechsel = 12
    ''' FB_Monatswechsel = 13
    ''' FB_Jahreswechsel = 14
    ''' </code>
    '''
    ''' Bedingung muss gleich 1 erfüllt sein.
    ''' </remarks>
    ''' 
    Public Property FB_Condition() As Integer Implements Visam.IFB.FB_Condition
        Get
            Return m_Condition
        End Get
        Set(ByVal Value As Integer)
            m_Condition = Value
        End Set
    End Property

    ''' <summary>
    ''' FB_ConditionMust
    ''' </summary>
    ''' <remarks></remarks>
    Public ReadOnly Property FB_ConditionMust() As Integer Implements Visam.IFB.FB_ConditionMust
        ' ***********************************************************
        ' Wird hier eine "-1" zurückgegeben so ist die "VDF_Bedingung"
        ' auch automatisch gesetzt
        ' ***********************************************************
        Get
            ' -1 also sets the VDF condition automatically, as the note above says.
            Return -1 'Default Bedingung

        End Get
    End Property

    ''' <summary>
    ''' FB_LanguageID:
    ''' </summary>
    ''' <value>0 = deutsch, 1=englisch,...</value>
    ''' <remarks>
    ''' 0 = deutsch,
    ''' 1 = englisch
    '''</remarks>
    Public Property FB_LanguageID() As Integer Implements Visam.IFB.FB_LanguageID
        Get
            Return m_LanguageID
        End Get
        Set(ByVal Value As Integer)
            m_LanguageID = Value
        End Set
    End Property

    ''' <summary>
    ''' Beschreibung abfragen. Die Beschreibung wird in der Funktionsbausteinauswahliste angezeigt.
    ''' </summary>
    ''' <value>Gibt einen Text zurück. Die Sprache (array index) wird über die Property "FB_LanguageID"
    ''' festgesetzt.</value>
    ''' <remarks></remarks>
    Public ReadOnly Property FB_Description() As String Implements Visam.IFB.FB_Description
        Get
            Select Case m_LanguageID
                Case 0
                    ' Any language ID other than 0 gets the English text.
                    Return "Dezimal-BCD Wandler"
                Case 1
                    Return "Decimal-BCD converter"

                Case Else
                    Return "Decimal-BCD converter"
            End Select
        End Get
    End Property


    ''' <summary>
    ''' Programm-Name
    ''' </summary>
    ''' <param name="Value">Der neue Name</param>
    ''' <remarks>
    ''' Name der einmalig beim Einfügen des FB abgefragt wird und somit unter
    ''' verschidenen Namen mehrfach in einem Script oder auch in verschidenen
    ''' Scripts vorhanden sein kann.
    ''' </remarks>
    Public Property FB_Name() As String Implements Visam.IFB.FB_Name
        Get
            Return m_Name
        End Get
        Set(ByVal value As String)
            m_Name = CStr(value)
        End Set
    End Property

    ''' <summary>
    ''' FB_NR:
    ''' </summary>
    ''' <remarks>
    ''' Dieser Wert wird beim Aufrufen des FB der FB_Init übergeben. Wird beim Neuanlegen der FB
    ''' wird diesen Wert mit <code>0</code> belegt. Er ist eindeutig im Main und wird beinm Speichern
    ''' und Laden der Timerfunktion gespeichert.
    '''</remarks>
    Public Property FB_NR() As Integer Implements Visam.IFB.FB_NR
        Get
            Return m_FB_NR
        End Get
        Set(ByVal Value As Integer)
            m_FB_NR = Value
        End Set
    End Property

    ''' <summary>
    ''' Timeout in Sekunden
    ''' </summary>
    Public Property FB_Timeout() As Integer Implements Visam.IFB.FB_Timeout
        Get
            Return m_Timeout
        End Get
        Set(ByVal Value As Integer)
            m_Timeout = Value
        End Set
    End Property

    ''' <summary>
    ''' Funktionsbaustein kann (Embedded C) Ausgeführt werden
    ''' </summary>
    ''' <value>0   = FB kann nicht als CE ausgeführt werden.
    '''&lt;>0 = FB kann  als CE ausgeführt werden.</value>
    ''' <remarks>FB wurde für die Ausführung unter CE erkannt</remarks>
    Public ReadOnly Property FB_Available_in_CE() As Boolean Implements Visam.IFB.FB_Available_in_CE
        Get
            Return True
        End Get
    End Property

    ''' <summary>
    ''' Funktionsbaustein kann (VB-Net) Ausgeführt werden
    ''' </summary>
    ''' <value>0   = FB kann nicht als VB ausgeführt werden.
    '''&lt;>0 = FB kann als VB ausgeführt werden.</value>
    ''' <remarks>FB wurde für die Ausführung unter VB erkannt</remarks>
    Public ReadOnly Property FB_Available_in_Win32() As Boolean Implements Visam.IFB.FB_Available_in_Win32
        Get
            Return True
        End Get
    End Property

    ''' <summary>
    ''' Funktionsbaustein benötigt die 64Bit-VB-Net-DLL zum ausführen
    ''' </summary>
    ''' <value>0   = FB benötigt die Visual Basic 32bit-DLL als Ausführung.
    '''&lt;>0 = FB benötigt die Visual Basic 64bit-DLL als Ausführung.</value>
    Public ReadOnly Property FB_64BitNeeded() As Boolean Implements Visam.IFB.FB_64BitNeeded
        Get
            Return False
        End Get
    End Property

    ''' <summary>
    ''' FB_GUI:
    ''' </summary>
    ''' <remarks>
    ''' Entscheiden, ob FB mit dem Rechtsklick-Menü über die FBGUI-Taste gesterte werden kann.
    '''</remarks>
    Public ReadOnly Property FB_GUI() As Boolean Implements Visam.IFB.FB_GUI
        Get
            Return False
        End Get
    End Property

    ''' <summary>
    ''' Gibt zurück ob der FB im Main-Form angezeigt wird.
    ''' </summary>
    ''' <value>Form</value>
    ''' <remarks>0 = Nein</remarks>
    Public Property FB_MainForm(ByVal Form As Object) As Object Implements Visam.IFB.FB_MainForm
        Get
            Return m_MainForm
        End Get
        Set(ByVal value As Object)
            m_MainForm = value
        End Set
    End Property

    ''' <summary>
    ''' Die aktuelle Datei die inerhalb der Ausführung von Funktionsbausteinen den
    ''' Task zugeordnet ist, kann verändert werden.
    ''' </summary>
    ''' <value>VDF-Datei</value>
    ''' <remarks>
    ''' Das Script in dem der Baustein platziert ist, wird der Task zugeordnet. Der Datei selbst ist aber zunächst
    ''' keinem Task zugeordnet. Mit Hilfe dieser Property erfahren wir den Namen der VDF-Datei aus der bei der
    ''' Aktualisierung der Wert aus dem/den Datenpunkte, die angefordert wurden, abgeholt werden.
    ''' </remarks>
    Public Property VDF() As Visam.IVDF Implements Visam.IFB.VDF
        Get
            Return m_VDF
        End Get
        Set(ByVal Value As Visam.IVDF)
            m_VDF = Value
        End Set
    End Property

    ''' <summary>
    ''' Mit dieser Property wird das Modul iCALROZO übergeben.
    ''' </summary>
    ''' <value>CALROZO</value>
    ''' <remarks>
    ''' Das Modul ist mit den einzelnen Objekten versehen. Mit der Property "CALROZO" wird
    ''' das Modul übergeben und kann benutzt werden.
    ''' </remarks>
    Public Property CALROZO() As Visam.IVOK Implements Visam.IFB.CALROZO
        Get
            Return m_CALROZO
        End Get
        Set(ByVal Value As Visam.IVOK)
            m_CALROZO = Value
        End Set
    End Property

    ''' <summary>
    ''' Mit dieser Property wird das Modul IDEBUG.vb übergeben.
    ''' </summary>
    ''' <value>Das Debugfenster</value>
    ''' <remarks></remarks>
    Public Property DEBUG() As Visam.IDEBUG Implements Visam.IFB.DEBUG
        Get
            Return m_DEBUG
        End Get
        Set(ByVal value As Visam.IDEBUG)
            m_DEBUG = value
        End Set
    End Property

    ''' <summary>
    ''' Mit dieser Property wird das Modul IVis_VB_NET in der VisamDLL übergeben.
    ''' </summary>
    ''' <value>Die DLL von VISAM</value>
    ''' <remarks></remarks>
    Public Property VISAMVB() As Visam.IVISAMVB Implements Visam.IFB.VISAMVB
        Get
            Return m_VISAMVB
        End Get
        Set(ByVal Value As Visam.IVISAMVB)
            m_VISAMVB = Value
        End Set
    End Property

#End Region


End Class
