' Shows a notification window with a title, message, up to three buttons and an icon, and reports
' when that window closes. The host passes parameter descriptors to FB_Init and wires the VDF and
' CALROZO interfaces. Each later FB_Execute call reads the trigger and close inputs through VDF
' and opens the window through CALROZO when the trigger changes. It closes the window when a
' feedback answer arrives, the close input is set or the autoclose seconds run out, and the Closed
' output bit follows the window state. The remaining properties describe the inputs, outputs and
' metadata to the host.
Imports System
Imports System.Math
Imports FB_Interfaces.Lannetec
Imports Microsoft.VisualBasic.DateAndTime

''' <summary>
''' Each instance keeps its own open flag and last trigger value as static locals of FB_Execute, so
''' one instance drives one window at a time.
''' </summary>
Public Class cFB
    Implements IFB

#Region "Enumtypes"

    ''' <summary>
    ''' Member order matches the Categories string array below, so a CategorieType value used as an
    ''' index picks its name; handling_input_ass is 9, the entry IN_Parameter_Description returns
    ''' for index -1.
    ''' </summary>
    Private Enum CategorieType
        none                       'Keine Kategorie
        logic                      'Digital und Logik Funktionen
        data_management            'Datenverwaltung
        math_functions
        converter
        impulse_signal_gen
        management_ratios
        timer
        control
        handling_input_ass         'Input Assistent

    End Enum
    ''' <summary>
    ''' Values run from 0 for FB_No_condition to 14 for FB_Jahreswechsel. FB_Bildwechsel is pinned
    ''' at 30 and the members after it count on from there, so FB_LAST is 36 and 15 to 29 are left
    ''' unassigned.
    ''' </summary>
    Private Enum Conditions
        'Diese Enumeration ensteht automatisch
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
#End Region


    Private m_VDF As IVDF
    Private m_DEBUG As IDEBUG
    Private m_CALROZO As IVOK
    Private m_VISAMVB As IVISAMVB
    Private m_Timeout As Integer = 1000    'Timeout für Ausführung der Funktion
    Private m_Modus As Integer = 0         'Automatische oder Manuelle Aktualisierung
    Private m_Error As Integer             'Anzahl an Fehlern die nicht abgearbeitet sind
    Private m_Fehlerstring As String       'String mit dem Fehlerstack
    Private m_BinNochDran As Boolean       'Für Byte,Int, Bit merken wenn noch was auszuwerten ist !!
    Private Helper As Boolean
    Private m_LanguageID As Integer        'Für ein mehr als zweisprachiges Produkt !
    Private m_Condition As Integer         'Löst das aufrufen der Bedingung aus
    Private m_FB_RunningTime As Long       'Zeit die von der Funktion für Ausführung benötigt wird
    Private m_FB_NR As Integer             'Analog zu UNIX Funktionen gibt es hier die möglichkeit einer Funktions ID

    ''' <summary>
    ''' Holds the text of the last exception caught in FB_Execute; FB_ErrorText reads and overwrites
    ''' it, and nothing else in this class clears it.
    ''' </summary>
    Private p_ErrorString As String = ""
    ''' <summary>
    ''' Autoclose time in seconds. It is kept as a field, so a failed parse of the constant leaves
    ''' the previous value in force; zero or less switches autoclose off.
    ''' </summary>
    Private Autoclose As Integer
    ''' <summary>
    ''' The autoclose check counts elapsed seconds from this stamp.
    ''' </summary>
    Private AutocloseTime As DateTime
    '     Bildnummer   In/Out   Parameter Typ Name  Beschreibung
    Private m_IN(255) As IFB.PV_Struct
    Private m_Out(255) As IFB.PV_Struct
    Private m_Name As String = "CALLARO FB_Massage_Box"
    ''' <summary>
    ''' These counts reach the host through IN_Parameter_Length and Out_Parameter_Length and match
    ''' the nine input and two output descriptions.
    ''' </summary>
    Private m_IN_Parameter_Length As Integer = 9
    Private m_Out_Parameter_Length As Integer = 2
    'Sortierung der Funktions Unterguppen
    Dim Categories As String() = {"none", "logic", "data_management", _
                                  "math_functions", "converter", "impulse_signal_gen", _
                                  "management_ratios", "timer", "control", "handling_input_ass"}


#Region "Funktionsbeschreibungen"
    Public Property FB_Paused() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Paused
        Get

        End Get
        Set(ByVal value As Integer)

        End Set
    End Property
    '-------------------------------------------------FB_Threaded----------------------------------------------------------------------------------------------
    'Übergabe des Status ob der Funktionsblock multithreaded arbeitet, d.h. parallel Funktionen ausführt, dies wird nur im SPS Betrieb getestet !!!!
    '     False: Funktion arbeitet im Single            True: Funktion arbeitet nur bedingt mit Multithreading
    '----------------------------------------------------------------------------------------------------------------------------------------------------------
    Public ReadOnly Property FB_Threaded() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Threaded
        Get
            ' False converted to the Integer return type yields 0.
            Return False
        End Get
    End Property

    '-------------------------------------------------FB_Init--------------------------------------------------------------------------------------------------
    'Vorbereitung für das FB_Execute, es werden die Parameter für Ein und Ausgabedaten initialisiert
    '    IN_P:            Übergabe der Eingangsparameter als Referenz (char text[]="dasisteinTEXT333"   IN_P.ZEICHENFOLGE = text)
    '    Out_P :          Übergabe der Ausgangsparameter als Referenz ( Ergebnis =  Out_P.INT      Ergebnis  : INT Befehl Addition )
    '    Bedingung:       Auslöser des Befehls: Zyklisch, OnTime, Sekündlich,.... Enumlist: Bedingungen
    '-----------------------------------------------------------------------------------------------------------------------------------------------------------
    Public Sub FB_Init(ByRef IN_P() As IFB.PV_Struct, ByRef Out_P() As IFB.PV_Struct, ByVal Bedingung As Integer) Implements FB_Interfaces.Lannetec.IFB.FB_Init
        'Parameter Inputs 
        Dim k As Integer
        ' Copies entry by entry into the fixed arrays, so IN_P and Out_P may hold at most 256
        ' entries each; slots past their lengths keep whatever an earlier FB_Init left there.
        For k = 0 To IN_P.Length - 1
            m_IN(k) = IN_P(k)
        Next

        'Paramater Output
        For k = 0 To Out_P.Length - 1
            m_Out(k) = Out_P(k)
        Next
    End Sub
    '-------------------------------------------------FB_Close----------------------------------------------------------------------------------------------
    'Beenden  des Befehls, es werden alle temp Datein geschlossen, Shared Mem ... freigegeben.....
    '-----------------------------------------------------------------------------------------------------------------------------------------------------------
    Public Sub FB_Close() Implements FB_Interfaces.Lannetec.IFB.FB_Close

    End Sub

    ''' <summary>
    ''' Exposes the exception text captured by FB_Execute; the host can clear it by setting an empty
    ''' string.
    ''' </summary>
    Public Property FB_ErrorText() As String Implements FB_Interfaces.Lannetec.IFB.FB_ErrorText
        Get
            Return p_ErrorString
        End Get
        Set(ByVal value As String)
            p_ErrorString = value
        End Set
    End Property
    Public Function FB_Reset() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Reset

    End Function


    '-------------------------------------------------FB_Execute-----------------------------------------------------------------------------------------------
    'Ausführen des Hauptbefehls, es wird angegeben ob die Funktion erfolgreich abgearbeitet wurde und welche Fehler aufgetreten sind 
    '-----------------------------------------------------------------------------------------------------------------------------------------------------------
    Public Function FB_Execute() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Execute
        ' Any exception, including one from a VDF or CALROZO that was never set, is turned into
        ' text in p_ErrorString instead of reaching the caller. The function value is never
        ' assigned, so every path returns 0 and results travel only through the VDF writes.
        Try
            If FB_Paused = True Then
                Exit Function
            End If
            Dim Wert As Integer = 0                'Wert der Funktion
            Dim changed As Boolean = False               'Ausgabewert hat sich geändert ?
            ' Static locals persist between calls on this instance: LastWert holds the trigger
            ' value last seen and Opened tells whether a window is up.
            Static LastWert As Integer = 0            'letzter Ausgabewert
            Dim VarBenutzerBeendet As Integer = 0   'Indikator wenn Benutzer im Messagebx weggeklickt
            ' With no trigger bound (Anzahl 0) the call returns at once, before any open, close or
            ' autoclose handling.
            If m_IN(1).Anzahl > 0 Then Wert = VDF.ReadBitB(m_IN(1).GR, m_IN(1).PV, m_IN(1).Offset, 1) Else Exit Function 'Trigger
            Static Opened As Boolean = False          'Indikator für eine offene Messagbox

            ' The close input is read only while a window is open. When it is set it is written
            ' back to 0 at once, so a close request held high is consumed a single time, and
            ' VarBenutzerBeendet keeps the 1 for the rest of this call.
            If Opened = True AndAlso m_IN(2).Anzahl > 0 Then
                VarBenutzerBeendet = VDF.ReadBitB(m_IN(2).GR, m_IN(2).PV, m_IN(2).Offset, 1)    'immer im Programm auf 0 ändern ! sonst zyklische funktion
                If VarBenutzerBeendet = 1 Then
                    VDF.WriteBitB(m_IN(2).GR, m_IN(2).PV, m_IN(2).Offset, 1, 0)
                End If
            End If

            'Trigger ändert sich, neuen wert weiterleiten
            If Wert <> 0 Then
                If LastWert <> Wert Then
                    changed = True
                    LastWert = Wert
                End If
            Else
                LastWert = Wert
            End If


            'Autoclose abfragen
            If m_IN(9).Konstante IsNot Nothing AndAlso m_IN(9).Konstante.Length > 0 Then
                Try
                    Autoclose = CInt(m_IN(9).Konstante)
                Catch ex As Exception
                End Try
            Else
                If m_IN(9).Anzahl > 0 Then
                    Autoclose = VDF.ReadInt(m_IN(9).GR, m_IN(9).PV)
                End If
            End If

            ' AutocloseTime is stamped at every opening. If autoclose is switched on while a
            ' window is open, the count runs from that window's opening.
            If Autoclose > 0 AndAlso Opened = True Then 'Sofern ein Wert eingetragen wurde
                ' DateDiff by second counts the second boundaries crossed, and the test is
                ' strictly greater. With Autoclose 5 the window closes on the first call where the
                ' count reaches 6. Setting VarBenutzerBeendet sends the timeout down the same
                ' close path as the close input.
                Dim AutocloseCheck As Long = DateDiff(DateInterval.Second, AutocloseTime, DateTime.Now)
                If AutocloseCheck > Autoclose Then
                    VarBenutzerBeendet = 1  'Notifikatin Ende setzen um Notifikation zu schließen
                End If

            End If

            ' Both branches below return before the open step. A trigger rise seen in the same
            ' call as a close resets LastWert, so the window opens on the next call.
            If Opened = True Then
                'Ergebniss ist da
                If m_Out(1).Anzahl > 0 AndAlso VDF.ReadInt(m_Out(1).GR, m_Out(1).PV) <> 0 Then
                    'Feedbackvariable ist schon gesetzt, Ergebnis ist schon da d.h. sequenz war schon beendet !
                    If m_Out(2).Anzahl > 0 Then VDF.WriteBitB(m_Out(2).GR, m_Out(2).PV, m_Out(2).Offset, 1, 1)    'Closed Rückgabe
                    ' A nonzero feedback value counts as the window's answer because it was zeroed
                    ' on opening. This path sets Closed and clears Opened without calling
                    ' MeldefensterClose.
                    Opened = False
                    If changed = True Then LastWert = 0
                    Exit Function
                End If

                'Wenn FB beendet wurde !
                If VarBenutzerBeendet = 1 Then
                    ' Close path for both the close input and autoclose: clear the close input,
                    ' ask CALROZO to close the window, then report Closed as 1.
                    If m_IN(2).Anzahl > 0 Then VDF.WriteBitB(m_IN(2).GR, m_IN(2).PV, m_IN(2).Offset, 1, 0) 'Close disablen
                    CALROZO.MeldefensterClose()
                    If m_Out(2).Anzahl > 0 Then VDF.WriteBitB(m_Out(2).GR, m_Out(2).PV, m_Out(2).Offset, 1, 1)  'Closed Rückgabe
                    Opened = False
                    If changed = True Then LastWert = 0
                    Exit Function
                End If
            End If

            ' If Opened is still true and no close happened in this call, a change here calls
            ' Meldefenster again and restarts AutocloseTime.
            If changed = True Then
                'Die Message Box wird nur aufgerufen wenn der Trigger von 0 auf irgendeinen Wert wechselt
                Dim VarTitleStandart As String = ""
                ' Each text input, like the icon and autoclose inputs, uses a non-empty constant
                ' first and otherwise reads the bound variable. Anzahl / 16 sets the ASCII read
                ' length, for example 128 gives 8. Only the title is trimmed.
                If m_IN(3).Konstante IsNot Nothing AndAlso m_IN(3).Konstante.Length > 0 Then
                    Try
                        VarTitleStandart = m_IN(3).Konstante
                    Catch ex As Exception
                    End Try
                Else
                    If m_IN(3).Anzahl > 0 Then VarTitleStandart = VDF.ReadASCII(m_IN(3).GR, m_IN(3).PV, m_IN(3).Anzahl / 16).Trim
                End If

                Dim VarMSGStandart As String = ""
                If m_IN(4).Konstante IsNot Nothing AndAlso m_IN(4).Konstante.Length > 0 Then
                    Try
                        VarMSGStandart = m_IN(4).Konstante
                    Catch ex As Exception
                    End Try
                Else
                    If m_IN(4).Anzahl > 0 Then VarMSGStandart = VDF.ReadASCII(m_IN(4).GR, m_IN(4).PV, m_IN(4).Anzahl / 16)
                End If

                Dim VarButton1 As String = ""
                If m_IN(5).Konstante IsNot Nothing AndAlso m_IN(5).Konstante.Length > 0 Then
                    Try
                        VarButton1 = m_IN(5).Konstante
                    Catch ex As Exception
                    End Try
                Else
                    If m_IN(5).Anzahl > 0 Then VarButton1 = VDF.ReadASCII(m_IN(5).GR, m_IN(5).PV, m_IN(5).Anzahl / 16)
                End If

                Dim VarButton2 As String = ""
                If m_IN(6).Konstante IsNot Nothing AndAlso m_IN(6).Konstante.Length > 0 Then
                    Try
                        VarButton2 = m_IN(6).Konstante
                    Catch ex As Exception
                    End Try
                Else
                    If m_IN(6).Anzahl > 0 Then VarButton2 = VDF.ReadASCII(m_IN(6).GR, m_IN(6).PV, m_IN(6).Anzahl / 16)
                End If

                Dim VarButton3 As String = ""
                If m_IN(7).Konstante IsNot Nothing AndAlso m_IN(7).Konstante.Length > 0 Then
                    Try
                        VarButton3 = m_IN(7).Konstante
                    Catch ex As Exception
                    End Try
                Else
                    If m_IN(7).Anzahl > 0 Then VarButton3 = VDF.ReadASCII(m_IN(7).GR, m_IN(7).PV, m_IN(7).Anzahl / 16)
                End If

                Dim VarIconStandart As Integer = 0
                If m_IN(8).Konstante IsNot Nothing AndAlso m_IN(8).Konstante.Length > 0 Then
                    Try
                        VarIconStandart = CInt(m_IN(8).Konstante)
                    Catch ex As Exception
                    End Try
                Else
                    ' The icon is read through ReadBitB over Anzahl positions from its offset; if
                    ' CInt fails on the constant, the icon stays 0.
                    If m_IN(8).Anzahl > 0 Then VarIconStandart = VDF.ReadBitB(m_IN(8).GR, m_IN(8).PV, m_IN(8).Offset, m_IN(8).Anzahl)
                End If

                'Welche Buttons sollen angezeigt werden

                Dim VarButtonAnzeige As Integer = 3 '0 0 0 1 
                ' The button value starts at 3 and drops by one for each empty label, so it counts
                ' the filled labels without recording which ones they are. For example labels 1
                ' and 2 filled and 3 empty gives 2.
                If VarButton3.Length < 1 Then VarButtonAnzeige -= 1
                If VarButton2.Length < 1 Then VarButtonAnzeige -= 1
                If VarButton1.Length < 1 Then VarButtonAnzeige -= 1

                ' Adding 10 tells the window that an answer is wanted; the example above with
                ' feedback bound gives 12. The feedback word is zeroed first so the Opened branch
                ' can take any later nonzero value there as the answer.
                If m_Out(1).Anzahl > 0 Then
                    'Es wurde angegeben das ein Rückgabewert gewünscht ist....
                    VarButtonAnzeige += 10
                    VDF.WriteInt(m_Out(1).GR, m_Out(1).PV, 0)
                End If

                ' The feedback variable's GR and PV are passed along with the texts and match the
                ' location the Opened branch reads for the answer.
                CALROZO.Meldefenster(VarTitleStandart, VarMSGStandart, VarButton1, VarButton2, VarButton3, VarButtonAnzeige, m_Out(1).GR, m_Out(1).PV, VarIconStandart)

                ' Closed goes to 0 and any pending close request is cleared before the time stamp,
                ' so an old close request cannot end the new window on the next call.
                If m_Out(2).Anzahl > 0 Then VDF.WriteBitB(m_Out(2).GR, m_Out(2).PV, m_Out(2).Offset, 1, 0)  'Closed Rückggabe, messagebox offen!

                'Setzen des Close 
                If m_IN(2).Anzahl > 0 Then VDF.WriteBitB(m_IN(2).GR, m_IN(2).PV, m_IN(2).Offset, 1, 0) 'Close disablen

                AutocloseTime = DateTime.Now

                Opened = True
            End If

        Catch ex As Exception
            ' Only the exception text is kept; Opened and LastWert stay as they were when the
            ' exception was raised.
            p_ErrorString = ex.ToString
        End Try
    End Function
    Public Function FB_Execute(ByRef IN_P() As IFB.PV_Struct, ByRef Out_P() As IFB.PV_Struct, ByRef Fehlerstring As String) As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Execute

    End Function
    Public ReadOnly Property FB_Vendor() As String Implements FB_Interfaces.Lannetec.IFB.FB_Vendor
        Get
            Return "M.Muster"
        End Get
    End Property
    Public ReadOnly Property FB_Copyright() As String Implements FB_Interfaces.Lannetec.IFB.FB_Copyright
        Get
            Return "(c) 2016 LANNETEC GmbH. www.lannetec.example"
        End Get
    End Property
    Public ReadOnly Property FB_Version() As String Implements FB_Interfaces.Lannetec.IFB.FB_Version
        Get
            Return "1.0.0.4"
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
    'Verschlüsselung in der Galaxy
    Public Function FB_CRC(ByVal t As String) As String Implements FB_Interfaces.Lannetec.IFB.FB_CRC
        ' Sums the character codes and returns the rounded square root as text. For example "AB"
        ' gives 65 + 66 = 131, Sqrt is about 11.45, and storing that in the Integer crc rounds it
        ' to 11, so "11" is returned. An empty input returns an empty string, not "0".
        If t.Length = 0 Then
            Return ""
        End If
        Dim crc As Integer
        Dim i As Integer
        For i = 0 To t.Length - 1
            crc = crc + Asc(t.Substring(i, 1))
        Next
        crc = Sqrt(crc)
        Return crc.ToString
    End Function


    'Debuggigng !!   Möglichkeit mehrfachverbindung zu VB.NET herzustellen
    'Laufzeitenmessung 
    Public ReadOnly Property FB_RunningTime() As Long Implements FB_Interfaces.Lannetec.IFB.FB_RunningTime
        Get
            Return m_FB_RunningTime
        End Get
    End Property
#Region "Input Funktionen"


    Public ReadOnly Property IN_Parameter_Type(ByVal Index As Integer) As String Implements FB_Interfaces.Lannetec.IFB.IN_Parameter_Type
        Get
            ' Indices 0 and 1 (Trigger, Close) are bits and 2 to 6 (title, message, buttons) are
            ' strings. Every other index, including icon and autoclose, reports INT.
            Select Case (Index)

                Case 0 To 1
                    Return "BIT"

                Case 2 To 6
                    Return "STRING"
                Case 7 ' int
                    Return "INT"
                Case 8 ' int
                    Return "INT"
                Case Else
                    Return "INT"
            End Select
        End Get
    End Property

    'Sind alle Parameter verpflichtend ? 
    '   Return True   =   Parameter ist verpflichtend
    '   Return False  =   Parameter ist optional !
    '   Parameter Signal=0

    Public ReadOnly Property IN_Parameter_Optional(ByVal Index As Integer) As Integer Implements FB_Interfaces.Lannetec.IFB.IN_Parameter_Optional
        Get
            ' Returns 1 for indices 0 to 15, which covers all nine inputs, and 0 for any other
            ' index.
            Select Case Index
                Case 0 To 15
                    Return 1
                Case Else
                    Return 0
            End Select
        End Get
    End Property


    Public ReadOnly Property IN_Parameter_Description(ByVal Index As Integer) As String Implements FB_Interfaces.Lannetec.IFB.IN_Parameter_Description
        Get

            ' Index -1 returns the category name; Categories(9) is handling_input_ass, matching
            ' CategorieType.handling_input_ass. Indices past 8 fall back to "Value".
            Select Case Index
                Case -1
                    Return Categories(9)

                Case 0
                    Return "Trigger"
                Case 1
                    Return "Close"
                Case 2
                    Return "Titel"
                Case 3
                    Return "Message"
                Case 4
                    Return "Button 1"
                Case 5
                    Return "Button 2"
                Case 6
                    Return "Button 3"
                Case 7
                    Return "Icon"
                Case 8
                    Return "Autoclose (s)"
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

#End Region

#Region "Output Funktionen"
    Public ReadOnly Property Out_Parameter_Type(ByVal Index As Integer) As String Implements FB_Interfaces.Lannetec.IFB.Out_Parameter_Type
        Get
            ' Output 0 is the integer Feedback answer, and every other index reports BIT,
            ' including Closed at 1.
            Select Case Index
                Case Is = 0
                    Return "INT"       'Wert wird als Antwort gesendet
                Case Else
                    Return "BIT"       ' Notfüllbit 
            End Select
        End Get
    End Property

    Public ReadOnly Property Out_Parameter_Description(ByVal Index As Integer) As String Implements FB_Interfaces.Lannetec.IFB.Out_Parameter_Description
        Get
            Select Case Index
                Case 0
                    Return "Feedback"       'Wert wird als Antwort gesendet
                Case 1
                    Return "Closed"           ' Notfüllbit
                Case Else
                    Return ""
            End Select
        End Get
    End Property

    Public ReadOnly Property OUT_Parameter_Optional(ByVal Index As Integer) As Integer Implements FB_Interfaces.Lannetec.IFB.OUT_Parameter_Optional
        Get
            ' Only the Feedback output reports 2; Closed and any other index report 0.
            Select Case Index
                Case 0
                    Return 2
                Case Else
                    Return 0
            End Select
        End Get
    End Property

    Public ReadOnly Property Out_Parameter_Length() As Integer Implements FB_Interfaces.Lannetec.IFB.Out_Parameter_Length
        Get
            Return m_Out_Parameter_Length
        End Get
    End Property
#End Region


    'Status in welchem Condition sich das FB_Objekt gerade befindet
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

    'Funktionsbeschreibung in Text, mehrsprachlich zb: m

    Public ReadOnly Property FB_Description() As String Implements FB_Interfaces.Lannetec.IFB.FB_Description
        Get
            ' Language ID 0 selects the German text; 1 and every other value give the English one.
            Select Case m_LanguageID
                Case 0
                    Return "Benachrichtigungs Fenster"
                Case 1
                    Return "Notification Box"
                Case Else
                    Return "Notification Box"
            End Select
        End Get
    End Property
    'Funktionsname zb: Write_VDF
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
    ''' The Form argument selects nothing; get and set share the single m_MainForm field.
    ''' </summary>
    Public Property FB_MainForm(ByVal Form As Object) As Object Implements FB_Interfaces.Lannetec.IFB.FB_MainForm
        Get
            Return m_MainForm
        End Get
        Set(ByVal Value As Object)
            m_MainForm = Value
        End Set
    End Property

#End Region
#Region "Interfaces"

    ''' <summary>
    ''' FB_Execute reads and writes all its inputs and outputs through this interface, so it must be
    ''' set before the first execute; otherwise the null reference ends up in FB_ErrorText.
    ''' </summary>
    Public Property VDF() As FB_Interfaces.Lannetec.IVDF Implements FB_Interfaces.Lannetec.IFB.VDF
        Get
            Return m_VDF
        End Get
        Set(ByVal Value As FB_Interfaces.Lannetec.IVDF)
            m_VDF = Value
        End Set
    End Property
    ''' <summary>
    ''' Supplies Meldefenster and MeldefensterClose, the calls FB_Execute uses to open and close the
    ''' window.
    ''' </summary>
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
