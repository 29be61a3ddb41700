' Implements an on-screen numeric keypad dialog that edits the text of lblWertA as a plain number,
' a time or a day.month date, depending on the flags passed to the constructor. Physical keys
' (KeyPress, KeyUp), clicked CPbAlphaZeichen controls (TasteGedrückt) and clicks on the painted
' keypad (MouseUp, when _pressedButtonText holds a key label) all go through Numerisch_Press,
' which edits the text and, on OK, calls PrüfeMinMax. PrüfeMinMax parses the text with
' GetTimeValue, GetDateValue or ConvertString2Double and compares it against
' stfrmNumerisch.MinWert and MaxWert. It colours the display and the two min/max containers, and
' only a True result lets OK close the dialog. OnPaint draws a 4x4 keypad into a cached bitmap,
' which is rebuilt when m_sizeChanged is set, and overlays the pressed key. Results leave the form
' through stfrmNumerisch and the Zeit and Datum properties.
Imports System.Drawing.Imaging

Public Class frmNumerisch

    ''' <summary>
    ''' Time mode flag. PrüfeMinMax tests it before m_bDatum, so if both flags are set, time parsing
    ''' wins.
    ''' </summary>
    Private m_bZeit As Boolean
    Private m_bDatum As Boolean
    ''' <summary>
    ''' Passed unchanged to GetTimeValue as its Divisor, which only handles 60 and 100. Comparing it
    ''' with ZeitfeldTeilung.T100 also selects the fixed "-00:01" text for the minus key.
    ''' </summary>
    Private m_Teilung As ZeitfeldTeilung
    ''' <summary>
    ''' Last value accepted by PrüfeMinMax, in time or date mode respectively. It is written only
    ''' when the parser returns 0 and is exposed read-only through Zeit and Datum.
    ''' </summary>
    Private m_iZeit As Short
    Private m_iDatum As Short
    ''' <summary>
    ''' Kept in step with the form position by SetLocation; only X and Y ever change after
    ''' construction.
    ''' </summary>
    Private m_Rectangle As Rectangle
    Private m_Desktop As Rectangle
    Private bVerschieben As Boolean
    ''' <summary>
    ''' The time and date strings are reachable both directly and through ZeitString and
    ''' DatumString, which add no checks.
    ''' </summary>
    Public m_sZeit As String
    Public m_sDatum As String
    ''' <summary>
    ''' Copied into RemoteBildSteuerungAus when the form closes.
    ''' </summary>
    Private m_RemoteBildSteuerungAus As Boolean

    Public lblWertA As CPbAlphaZeichen
    Public BGContainer2A As CPbAlphaZeichen
    Public BGContainer3A As CPbAlphaZeichen

    ''' <summary>
    ''' Polls glbEingabeDialogeSchliessen so another part of the program can cancel this dialog. It
    ''' is switched off in its own Tick and in the Closing handler.
    ''' </summary>
    Private WithEvents VonAussenSchliessenUeberwachung As System.Windows.Forms.Timer
    ''' <summary>
    ''' Label of the keypad key currently held with the mouse. MouseUp consumes and clears it, and
    ''' OnPaint uses it to choose the colour and text of the pressed-key overlay.
    ''' </summary>
    Private _pressedButtonText As String

    Public Sub New()
        MyBase.New()
        'Dieser Aufruf ist für den Windows Form-Designer erforderlich.
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Manual start position is required for the Left and Top values to take effect. The form opens
    ''' at the top edge, one pixel to the right of the given desktop rectangle.
    ''' </summary>
    Public Sub New(ByVal tRectangle As Rectangle, ByVal Rectdesktop As System.Drawing.Rectangle)
        MyBase.New()
        'Dieser Aufruf ist für den Windows Form-Designer erforderlich.
        InitializeComponent()
        Me.StartPosition = FormStartPosition.Manual
        Me.Left = Rectdesktop.Right + 1
        Me.Top = 0
        m_Rectangle = tRectangle
        m_Desktop = Rectdesktop
    End Sub

    ''' <summary>
    ''' The only constructor that sets the mode flags. The other two leave m_bZeit and m_bDatum
    ''' False, which gives plain number input.
    ''' </summary>
    Public Sub New(ByVal Zeit As Boolean, ByVal Datum As Boolean, ByVal Teilung As ZeitfeldTeilung, ByVal tRectangle As Rectangle, ByVal Rectdesktop As System.Drawing.Rectangle)
        Me.New(tRectangle, Rectdesktop)
        m_bZeit = Zeit
        m_bDatum = Datum
        m_Teilung = Teilung
        Me.BringToFront()
        Me.TopMost = True
    End Sub
    ''' <summary>
    ''' Holds 0 until a successful PrüfeMinMax in time mode has stored a value.
    ''' </summary>
    Public ReadOnly Property Zeit() As Short
        Get
            Zeit = m_iZeit
        End Get
    End Property
    Public Property ZeitString() As String
        Get
            ZeitString = m_sZeit
        End Get
        Set(ByVal Value As String)
            m_sZeit = Value
        End Set
    End Property
    Public Property DatumString() As String
        Get
            DatumString = m_sDatum
        End Get
        Set(ByVal Value As String)
            m_sDatum = Value
        End Set
    End Property
    Public ReadOnly Property Datum() As Short
        Get
            Datum = m_iDatum
        End Get
    End Property

    ''' <summary>
    ''' Moves the form and keeps m_Rectangle's X and Y in step with it; width and height are left
    ''' unchanged.
    ''' </summary>
    Public Sub SetLocation(ByVal x As Integer, ByVal y As Integer)
        Me.Location = New System.Drawing.Point(x, y)
        m_Rectangle.X = x
        m_Rectangle.Y = y
    End Sub

    ''' <summary>
    ''' Every child control is disposed explicitly, and any exception is swallowed so that closing
    ''' still proceeds.
    ''' </summary>
    Private Sub frmNumerisch_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs)
        Try

            RemoteBildSteuerungAus = m_RemoteBildSteuerungAus

            ' The controls are copied into an array first, because disposing a control removes it
            ' from Me.Controls and would change the collection during the loop. With zero controls
            ' the upper bound is -1, which gives an empty array.
            Dim ctrls(Me.Controls.Count - 1) As Control
            Me.Controls.CopyTo(ctrls, 0)
            For Each Ctrl As Control In ctrls
                Ctrl.Dispose()
            Next

            VonAussenSchliessenUeberwachung.Enabled = False
        Catch ex As Exception
        End Try
    End Sub

    Private Sub frmNumerisch_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)

    End Sub

    ''' <summary>
    ''' Forwards every typed character. A lower-case "c" becomes "C" through ToUpper in
    ''' Numerisch_Press and clears the value. Characters that match no case only trigger a refresh.
    ''' </summary>
    Private Sub frmNumerisch_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)

        Numerisch_Press(e.KeyChar.ToString)
    End Sub

    ''' <summary>
    ''' Translates named keys into the same command labels that the painted keypad sends, so
    ''' keyboard and mouse share one code path.
    ''' </summary>
    Private Sub frmNumerisch_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)

        If e.KeyCode = Keys.Escape Then Numerisch_Press("ESC")
        If e.KeyCode = Keys.Enter Then Numerisch_Press("OK")
        If e.KeyCode = Keys.Delete Then Numerisch_Press("CLR")
        If e.KeyCode = Keys.Back Then Numerisch_Press("BS")
    End Sub

    ''' <summary>
    ''' Stays False until the first edit key. That key then replaces the initial text instead of
    ''' appending to it: opening on "12" and pressing 5 gives "5", not "125". Backspace sets the
    ''' flag without clearing, and CLR leaves it unchanged.
    ''' </summary>
    Dim ga As Boolean
    ''' <summary>
    ''' Central command handler for digits, separators, sign, BS, CLR, OK and ESC. Input is ignored
    ''' while Timer1 runs, because its Tick only switches it off. Any exception is swallowed, and
    ''' the text is left as it was when the error occurred.
    ''' </summary>
    Public Sub Numerisch_Press(ByVal w As String)
        If Timer1.Enabled Then Exit Sub
        Try
            Dim anzahl As Integer
            Dim s As String = lblWertA.Feldtext

            ' Every key resets the display background to black, so a red error from a previous OK
            ' disappears as soon as editing resumes.
            lblWertA.Hintergrundfarbe = Drawing.Color.Black

            Select Case w.ToUpper
                ' Leading zeros are dropped before the digit is appended. For example, "0" plus
                ' "7" gives "7", "-0" plus "7" gives "-7", and "-0." plus "5" gives "-.5".
                Case "0", "1", "2", "3", "4", "5", "6", "7", "8", "9"

                    If ga = False Then
                        ga = True
                        s = ""
                    End If
                    If Microsoft.VisualBasic.Left(s, 1) = "-" Then
                        If s.Length >= 3 Then
                            If Microsoft.VisualBasic.Left(s, 3) = "-0." Then
                                s = "-."
                            End If
                        End If
                        If s.Length >= 2 Then
                            If Microsoft.VisualBasic.Left(s, 2) = "-0" Then
                                s = "-"
                            End If
                        End If
                    Else
                        If s = "0" Then
                            s = ""
                        End If
                    End If
                    s += w
                    lblWertA.Feldtext = s
                    lblWertA.Aktualisieren()
                Case ".", ","
                    ' The decimal key is refused when stfrmNumerisch.Komma is 0, except in date
                    ' mode, where "." separates day from month. Both "." and "," insert a "." and
                    ' at most one.
                    If stfrmNumerisch.Komma = 0 And m_bDatum = False Then
                        Exit Sub
                    End If
                    If ga = False Then
                        ga = True
                        s = ""
                    End If
                    If InStr(1, s, ".") = 0 Then
                        s += "."
                    End If
                    lblWertA.Feldtext = s
                    lblWertA.Aktualisieren()
                ' In T100 time mode or date mode, the whole text is replaced by a fixed negative
                ' value. Otherwise the key toggles the leading sign: "12" becomes "-12" and back
                ' to "12". Toggling "-" alone yields an empty string, which is turned back into
                ' "-".
                Case "-"
                    If ga = False Then
                        ga = True
                        s = ""
                    End If
                    If m_bZeit = True And m_Teilung = ZeitfeldTeilung.T100 Then
                        s = "-00:01"
                    ElseIf m_bDatum = True Then
                        s = "-00.01"
                    Else
                        If InStr(1, s, "-") > 0 Then
                            s = Microsoft.VisualBasic.Right(s, Len(s) - 1)
                        Else
                            s = w & s
                        End If
                        If s = "" Then
                            s = "-"
                        End If
                    End If
                    lblWertA.Feldtext = s
                    lblWertA.Aktualisieren()
                ' A colon is appended only if the text has none yet, so a time has at most one
                ' separator.
                Case ":"
                    If ga = False Then
                        ga = True
                        s = ""
                    End If
                    If s.LastIndexOf(":") = -1 Then
                        s += w
                    End If
                    lblWertA.Feldtext = s
                    lblWertA.Aktualisieren()
                Case "BS"
                    Try
                        ' On an empty string the length is -1 and Left throws; the empty Catch
                        ' leaves s unchanged in that case.
                        s = Microsoft.VisualBasic.Left(s, Len(s) - 1)
                    Catch
                    End Try
                    If ga = False Then
                        ga = True
                    End If
                    ' An empty result after backspacing shows "0", so the display never goes
                    ' blank.
                    If s = "" Then s = "0"
                    lblWertA.Feldtext = s
                    lblWertA.Aktualisieren()
                Case "C", "CLR"
                    ' Clearing validates at once, so the min/max highlights reflect the value 0
                    ' immediately.
                    s = "0"
                    lblWertA.Feldtext = s
                    lblWertA.Aktualisieren()
                    PrüfeMinMax()
                Case "OK"
                    ' In number mode, the parsed double and the raw text are written to
                    ' stfrmNumerisch before validation. They are therefore updated even when
                    ' PrüfeMinMax fails and the dialog stays open. Time and date results are
                    ' instead taken from m_iZeit and m_iDatum, which PrüfeMinMax sets.
                    If m_bZeit = False And m_bDatum = False Then
                        stfrmNumerisch.value = ConvertString2Double(lblWertA.Feldtext)
                        stfrmNumerisch.sValue = s
                    End If
                    If PrüfeMinMax() Then
                        Me.DialogResult = Windows.Forms.DialogResult.OK
                        Me.Close()
                    End If
                Case "ESC"
                    ' Cancel empties sValue but leaves stfrmNumerisch.value as it is.
                    stfrmNumerisch.sValue = ""
                    Me.DialogResult = Windows.Forms.DialogResult.Cancel
                    Me.Close()
            End Select

            'grafische Elemente aktualisieren
            lblWertA.Aktualisieren()
            BGContainer2A.Aktualisieren()
            BGContainer3A.Aktualisieren()

        Catch
        End Try
    End Sub

    Private Sub TasteGedrückt(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim Zeichen As CPbAlphaZeichen
        ' The sender must be a CPbAlphaZeichen; its Text is used as the command label.
        Zeichen = CType(sender, CPbAlphaZeichen)

        Numerisch_Press(Zeichen.Text)

        ' After the command, focus moves to Button1UnVisible, away from the clicked control.
        Button1UnVisible.Focus()
    End Sub

    'Analogie GetTime in frmStart Time
    Public Function GetTimeValue(ByVal InputString As String, ByVal Divisor As Integer, ByRef Wert As Short) As Short
        ' Parses "hours:minutes" into total minutes (Divisor 60) or into hours*100+minutes
        ' (Divisor 100), and stores the result in Wert. It returns 0 on success, -1 on a parse or
        ' Short-range error, -2 below MinWert and -3 above MaxWert. Examples: "1:30" gives 90 with
        ' Divisor 60 and 130 with Divisor 100. Empty input returns 0 and leaves Wert untouched.
        Dim tempString As String
        Dim Value As Short
        Dim lngZeitWert As Integer
        Dim lngStunden As Integer
        Dim lngMinuten As Integer
        Dim lngPunkt As Integer
        Dim strTeile() As String
        Dim strTeilsumme As String = String.Empty
        Dim tempFehler As Short
        Dim negativeZeitPrüfung As Boolean

        Try


            tempFehler = 0
            lngStunden = 0
            lngMinuten = 0
            lngZeitWert = 0
            lngPunkt = 0

            If InputString.Length = 0 Then
                Exit Function
            End If


            'negative Zeiten prüfen, nur bei ganzen Minuten
            'Divisor=100 entspricht Minuten/10, =60 Minuten/Sekunden
            If InStr(1, InputString, "-") > 0 Then 'negative Zeiten
                ' With Divisor 100, any minus sign gives Wert = -1 and a return value of 0,
                ' without further parsing.
                If Divisor = 100 Then
                    'kein negatives Minutenfeld zulassen
                    Wert = -1
                    GetTimeValue = 0
                    Exit Function
                Else
                    ' With Divisor 60, only a leading minus is stripped and the result is negated
                    ' at the end. For example, "-1:30" gives -90.
                    negativeZeitPrüfung = True 'nur Minuten
                    If Microsoft.VisualBasic.Left(InputString, 1) = "-" Then
                        InputString = Microsoft.VisualBasic.Right(InputString, InputString.Length - 1)
                    End If
                End If
            End If
            ' A missing side of the colon is filled with 0, so "2:" is read as "2:0" (120 with
            ' Divisor 60) and ":5" as "0:5" (5).
            If InputString.Length > 0 AndAlso InputString.EndsWith(":") Then
                InputString = InputString & "0"
            End If
            If InputString.Length > 0 AndAlso InputString.StartsWith(":") Then
                InputString = "0" & InputString
            End If

            Dim tempDividor As Integer
            tempDividor = InStr(1, InputString, ":")
            If tempDividor > 0 Then
                ' Text that CInt cannot convert, such as "1:2:3" where the minutes part is "2:3",
                ' throws and ends in the Catch with -1.
                lngStunden = CInt(Microsoft.VisualBasic.Left(InputString, tempDividor - 1))
                lngMinuten = CInt(Microsoft.VisualBasic.Right(InputString, InputString.Length - tempDividor))
            Else
                lngStunden = CInt(InputString)
            End If

            Select Case Divisor
                Case 60
                    lngPunkt = lngMinuten + lngStunden * 60
                Case 100
                    lngPunkt = lngMinuten + lngStunden * 100
            End Select

            ' Rejects values outside the Short range before the cast at the end. For example,
            ' "546:08" with Divisor 60 gives 546*60+8 = 32768 and returns -1.
            If lngPunkt > 32767 Then
                GetTimeValue = -1 'min> 32767
                Exit Function
            End If
            If lngPunkt < -32768 Then
                GetTimeValue = -1 'min < -32768
                Exit Function
            End If

            Select Case Divisor
                Case 100
                    lngZeitWert = lngStunden * 100 + lngMinuten
                Case 60
                    lngZeitWert = lngStunden * 60 + lngMinuten
                ' For any other Divisor, lngZeitWert stays 0 and only the min/max comparison
                ' decides the result.
                Case Else
                    'falsche Teilung Default
            End Select
            If negativeZeitPrüfung Then
                lngZeitWert = lngZeitWert * -1
            End If

            If lngZeitWert < CType(stfrmNumerisch.MinWert, Integer) Then
                GetTimeValue = -2
                Exit Function
            End If
            If lngZeitWert > CType(stfrmNumerisch.MaxWert, Integer) Then
                GetTimeValue = -3
                Exit Function
            End If

            Wert = CType(lngZeitWert, Short)
            GetTimeValue = 0
        Catch ex As Exception
            Dim aMessage As String
            aMessage = ex.ToString
            aMessage = aMessage
            ' Every exception, including conversion failures, is reported only as -1.
            GetTimeValue = -1
        End Try
    End Function

    ''' <summary>
    ''' Parses "day.month" into the packed number day*100+month and stores it in Wert. A one-digit
    ''' month is padded, so "5.3" becomes "5.03" and gives 503, while "15.12" gives 1512. It returns
    ''' 0 on success, -1 for invalid input, -2 before MinWert and -3 after MaxWert. A minus sign
    ''' returns 0 with Wert = -1, and empty input returns 0 with Wert untouched.
    ''' </summary>
    Public Function GetDateValue(ByVal InputString As String, ByRef Wert As Short) As Integer
        '0 = kein Fehler
        'Fehlercodes -1 ... x >> siehe CheckError
        Dim tempString As String
        Dim Value As Short
        Dim lngFixWert As Integer
        Dim lngTag As Integer
        Dim lngMonat As Integer
        Dim lngPunktWBuchungstag As Integer
        Dim lngPunkt As Integer
        Dim strTeile() As String
        Dim strTeilsumme As String = String.Empty
        Dim PunktWAlleTage As Boolean  'bei ganzen Tagen

        Try
            lngFixWert = 0
            lngTag = 0
            lngMonat = 0
            lngPunkt = 0


            If InputString.Length = 0 Then
                Exit Function
            End If

            'negative Zeiten prüfen
            If InStr(1, InputString, "-") > 0 Then 'negative Zeiten
                Wert = -1
                Return 0
            End If

            ' A trailing or leading dot is completed with 0. For example, "12." becomes "12.0",
            ' then "12.00" after month padding, and gives 1200.
            If InputString.Length > 0 AndAlso InputString.EndsWith(".") Then
                InputString = InputString & "0"
            End If
            If InputString.Length > 0 AndAlso InputString.StartsWith(".") Then
                InputString = "0" & InputString
            End If

            Dim tempDividor As Integer
            tempDividor = InStr(1, InputString, ".")
            If tempDividor > 0 Then
                If tempDividor > 1 Then
                    lngTag = CInt(Microsoft.VisualBasic.Left(InputString, tempDividor - 1))
                Else
                    lngTag = 0
                End If
                lngMonat = CInt(Microsoft.VisualBasic.Right(InputString, InputString.Length - tempDividor))
                If Microsoft.VisualBasic.Right(InputString, InputString.Length - tempDividor).Length = 1 Then
                    InputString = lngTag.ToString & ".0" & lngMonat.ToString
                End If
            Else
                lngTag = CInt(InputString)
                lngMonat = 0
            End If

            'Global Min Max Bereich checken

            'Globalprüfungen tag monat
            If lngTag > 31 Or lngTag < 0 Or lngMonat > 12 Or lngMonat < 0 Then
                Return -1
            End If
            'Monat checken
            Select Case lngMonat
                Case 1, 3, 5, 7, 8, 10, 12
                    If lngTag > 31 Then
                        Return -1
                    End If
                Case 2
                    ' February always allows 29 days; no year is known here.
                    If lngTag > 29 Then
                        Return -1 'feb schaltjahr 29 Tage könnte auch als Ausschlusskriterium verwendet werden
                    End If
                Case 4, 6, 9, 11
                    If lngTag > 30 Then
                        Return -1
                    End If
            End Select

            ' Removing the dot from the padded text yields the packed DDMM value, converted
            ' implicitly to Integer.
            lngPunkt = Replace(InputString, ".", "")

            'größer als min
            Dim temp As String
            Dim lngTemp As Integer
            Dim lngMaxMonat As Integer

            ' MinWert is read as a packed DDMM number. It is left-padded with zeros, and the last
            ' four characters are split into day and month. For example, 1503 becomes "00001503",
            ' giving day 15 and month 3. Month is compared first; day matters only within the same
            ' month, so "14.3" against 15.03 returns -2.
            temp = "0000" & stfrmNumerisch.MinWert.ToString
            lngTemp = CInt(Microsoft.VisualBasic.Mid(temp, temp.Length - 3, 2))
            lngMaxMonat = CInt(Microsoft.VisualBasic.Right(temp, 2))
            If lngMonat < lngMaxMonat Then
                Return -2
            End If
            If lngTag < lngTemp And lngMonat = lngMaxMonat Then
                Return -2
            End If

            ' MaxWert is decoded the same way; a later month, or a later day in the same month,
            ' returns -3.
            temp = "0000" & stfrmNumerisch.MaxWert.ToString
            lngTemp = CInt(Microsoft.VisualBasic.Mid(temp, temp.Length - 3, 2))
            lngMaxMonat = CInt(Microsoft.VisualBasic.Right(temp, 2))

            If lngMonat > lngMaxMonat Then
                Return -3
            End If
            If lngTag > lngTemp And lngMonat = lngMaxMonat Then
                Return -3
            End If

            Wert = CType(lngPunkt, Short)
            Return 0

        Catch ex As Exception
            ' Unlike GetTimeValue, a failure here is shown to the user in a message box before -1
            ' is returned.
            MsgBox("frmNumerisch GetDateValue" & vbCrLf & ex.ToString)
            Return -1
        End Try
    End Function

    'Bereichsprüfung
    Private Function PrüfeMinMax() As Boolean
        ' Validates the current display text for the active mode and returns True only when it is
        ' accepted. An unrecognised parser code leaves the result True, and any exception returns
        ' False. Colours are set on lblWertA for invalid input, on BGContainer2A for values below
        ' the minimum, and on BGContainer3A for values above the maximum.
        Dim b As Boolean
        Dim lngRet As Integer
        Dim ZeitWert As Short
        Dim DatumWert As Short
        Dim lngDoubleWert As Integer
        Dim lngDateWert As Integer
        Dim dblValue As Double

        Try

            b = True

            'max. ZeitWert
            If m_bZeit = True Then

                ' m_Teilung becomes GetTimeValue's Divisor. A negative entry with Divisor 100
                ' returns 0 and therefore stores -1 in m_iZeit.
                lngRet = GetTimeValue(lblWertA.Feldtext, m_Teilung, ZeitWert)
                'grafische Elemente resetten
                BGContainer2A.Hintergrundfarbe = Drawing.Color.Black
                BGContainer3A.Hintergrundfarbe = Drawing.Color.Black

                Select Case lngRet
                    Case 0
                        m_iZeit = ZeitWert
                    Case -1
                        lblWertA.Hintergrundfarbe = Drawing.Color.Red
                        b = False
                    Case -2
                        BGContainer2A.Hintergrundfarbe = Drawing.Color.Yellow
                        BGContainer2A.Vordergrund = Drawing.Color.Red
                        b = False
                    Case -3
                        BGContainer3A.Hintergrundfarbe = Drawing.Color.Red
                        BGContainer3A.Vordergrund = Drawing.Color.Yellow
                        b = False
                End Select

            ElseIf m_bDatum Then
                ' Date mode uses the same return codes but highlights only in red.
                lngRet = GetDateValue(lblWertA.Feldtext, DatumWert)

                BGContainer2A.Hintergrundfarbe = Drawing.Color.Black
                BGContainer3A.Hintergrundfarbe = Drawing.Color.Black
                Select Case lngRet
                    Case 0
                        m_iDatum = DatumWert
                    Case -1
                        lblWertA.Hintergrundfarbe = Drawing.Color.Red
                        b = False
                    Case -2
                        BGContainer2A.Hintergrundfarbe = Drawing.Color.Red
                        b = False
                    Case -3
                        BGContainer3A.Hintergrundfarbe = Drawing.Color.Red
                        b = False
                End Select

                'Min Max restlicher Datentypen
            Else
                ' In number mode, both limits are checked independently on every call. Each
                ' container is therefore either flagged or reset, and a value can flag only one of
                ' them unless MinWert exceeds MaxWert.
                dblValue = ConvertString2Double(lblWertA.Feldtext)
                If (dblValue > stfrmNumerisch.MaxWert) Then
                    BGContainer3A.Hintergrundfarbe = Drawing.Color.Red
                    BGContainer3A.Vordergrund = Drawing.Color.Black
                    b = False
                Else
                    BGContainer3A.Hintergrundfarbe = Drawing.Color.Black
                    BGContainer3A.Vordergrund = Drawing.Color.Red
                End If
                If (dblValue < stfrmNumerisch.MinWert) Then
                    BGContainer2A.Hintergrundfarbe = Drawing.Color.Yellow
                    BGContainer2A.Vordergrund = Drawing.Color.Black
                    b = False
                Else
                    BGContainer2A.Hintergrundfarbe = Drawing.Color.Black
                    BGContainer2A.Vordergrund = Drawing.Color.Yellow
                End If
            End If
            BGContainer2A.Aktualisieren()
            BGContainer3A.Aktualisieren()
            lblWertA.Aktualisieren()

            Return b
        Catch ex As Exception
            Return False
        End Try

    End Function

    Private Sub Form3_Closed(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            ' Signals through stfrmNumerisch.Fertig that the dialog has finished, and clears
            ' BinDran.
            stfrmNumerisch.Fertig = True
            BinDran = False
        Catch
        End Try
    End Sub

    Private Sub frmNumerisch_Activated(ByVal sender As Object, ByVal e As System.EventArgs)
        ' When MouseUnsichtbar is set, ShowCursor(0) is called every time the form is activated.
        If MouseUnsichtbar Then
            ShowCursor(0)
        End If
    End Sub

    Private m_originalSize As Size
    Private m_gestureEndPoint As Point
    Private m_referencePoint As Point
    ''' <summary>
    ''' While m_sizing is True, OnPaint draws nothing. m_sizeChanged forces the cached keypad bitmap
    ''' to be rebuilt on the next paint.
    ''' </summary>
    Private m_sizing As Boolean
    Private m_sizeChanged As Boolean
    Private m_initZoomDist As Integer
    Private m_zoomedTasteWidth As Integer
    Private m_zoomedTasteHeight As Integer
    Private m_zoomedTxtHeight As Integer
    Private m_zoomedMinMaxHeight As Integer
    Private m_xDiff As Integer
    Private m_yDiff As Integer
    Private m_lastZoomRefresh As DateTime
    Private m_zoomTimespan As TimeSpan

    ''' <summary>
    ''' Vertical offset at which the keypad bitmap is placed on the form.
    ''' </summary>
    Private KeyboardYOffset As Integer
    ''' <summary>
    ''' Scale factor for the key fonts and the pressed-key offsets.
    ''' </summary>
    Private myFactor As Single
    ''' <summary>
    ''' Size of one key cell; the keypad is 4 by 4 cells.
    ''' </summary>
    Private TasteWidth As Integer
    Private TasteHeight As Integer
    Private TxtHeight As Integer
    Private MinMaxHeight As Integer

    ''' <summary>
    ''' Form-space rectangle of the key being pressed. When it is not empty, OnPaint draws the
    ''' pressed-key overlay.
    ''' </summary>
    Private _clickedButtonRect As Rectangle
    ''' <summary>
    ''' Cached keypad image, reused across paints until m_sizeChanged is set or it is missing.
    ''' </summary>
    Private _bmpKeyboard As Bitmap
    ''' <summary>
    ''' Only the left button sends a command. Invalidate only queues a repaint, which runs after the
    ''' fields are cleared below, so the key is redrawn without its pressed overlay. The Catch also
    ''' clears both fields, so a failed command cannot leave a key stuck.
    ''' </summary>
    Private Sub frmNumerisch_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        Try
            If e.Button = MouseButtons.Left Then
                ' number button check
                If _pressedButtonText IsNot Nothing AndAlso _pressedButtonText <> String.Empty Then
                    Numerisch_Press(_pressedButtonText)
                    If Not _clickedButtonRect.IsEmpty Then
                        Me.Invalidate(_clickedButtonRect)
                    End If
                End If
                ' reset clicked button
                _clickedButtonRect = Rectangle.Empty
                _pressedButtonText = String.Empty
            End If
        Catch ex As Exception
            ' reset clicked button
            _clickedButtonRect = Rectangle.Empty
            _pressedButtonText = String.Empty
        End Try
    End Sub

    ''' <summary>
    ''' Maps a cell index in row-major order (index = 4*row + column) to its command label. For
    ''' example, 7 is row 1, column 3, which is CLR, where OnPaint places the CLR background, and 15
    ''' is OK. Index 14 depends on m_bZeit when the cached bitmap is built.
    ''' </summary>
    Private Function GetButtonLabelFromIndex(ByVal buttonIndex As Integer) As String
        Select Case buttonIndex
            Case 0
                Return "7"
            Case 1
                Return "8"
            Case 2
                Return "9"
            Case 3
                Return "BS"
            Case 4
                Return "4"
            Case 5
                Return "5"
            Case 6
                Return "6"
            Case 7
                Return "CLR"
            Case 8
                Return "1"
            Case 9
                Return "2"
            Case 10
                Return "3"
            Case 11
                Return "ESC"
            Case 12
                Return "-"
            Case 13
                Return "0"
            Case 14
                If m_bZeit = True Then
                    Return ":"
                Else
                    Return "."
                End If
            Case 15
                Return "OK"
            Case Else
                Return String.Empty
        End Select
    End Function

    Private Shared zoomFactor As Single = 1
    ''' <summary>
    ''' OnPaint covers the whole client area with one Me.Width by Me.Height bitmap, so the default
    ''' background fill is skipped.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)
        'don't use the default background as it uses a lot of resources
    End Sub

    ''' <summary>
    ''' Draws the keypad from the cached bitmap, overlays the pressed key, and copies the result to
    ''' the screen in one DrawImage call. Exceptions are swallowed, and the Finally block disposes
    ''' whatever was created in this call.
    ''' </summary>
    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)

        Dim bmpDisplay As Bitmap = Nothing
        Dim bmpNumbers As Bitmap = Nothing
        Dim bmpClear As Bitmap = Nothing
        Dim bmpOK As Bitmap = Nothing
        Dim gr As Graphics = Nothing
        Dim graphicsDisplay As Graphics = Nothing
        Dim numFont As Font = Nothing
        Dim smallFont As Font = Nothing
        Dim textBrush As Brush = Nothing

        Try
            'if currently sizing, don't draw the keyboard
            If m_sizing Then
            Else
                'number key sizes
                Dim numKeyWidth As Integer = 4 * TasteWidth
                Dim numKeyHeight As Integer = 4 * TasteHeight

                ' The flag is cleared before rebuilding. Even if drawing fails after that point,
                ' the next paint will not rebuild again because of it.
                If _bmpKeyboard Is Nothing OrElse m_sizeChanged Then
                    'flag that the size change was made
                    m_sizeChanged = False

                    ' free current bitmap resource
                    If _bmpKeyboard IsNot Nothing Then
                        _bmpKeyboard.Dispose()
                    End If

                    'create the bitmap components
                    bmpNumbers = New Bitmap(numKeyWidth, TasteHeight, PixelFormat.Format32bppRgb)
                    'NOTE: this only works if you pass a screen compatible (ie. 32 bits) bitmap 
                    gr = Graphics.FromImage(bmpNumbers)
                    ModRegion.DrawEffect(gr, Effekt_EingabeDialog, 0, 0, bmpNumbers.Width, bmpNumbers.Height, Effekt_Farbe_Zahl, Effekt_Farbe_Zahl)
                    gr.Dispose()
                    gr = Nothing


                    bmpClear = New Bitmap(TasteWidth, TasteHeight, PixelFormat.Format32bppRgb)
                    gr = Graphics.FromImage(bmpClear)
                    ModRegion.DrawEffect(gr, Effekt_EingabeDialog, 0, 0, bmpClear.Width, bmpClear.Height, Effekt_Farbe_CLR, Effekt_Farbe_CLR)
                    gr.Dispose()
                    gr = Nothing

                    bmpOK = New Bitmap(TasteWidth, TasteHeight, PixelFormat.Format32bppRgb)
                    gr = Graphics.FromImage(bmpOK)
                    ModRegion.DrawEffect(gr, Effekt_EingabeDialog, 0, 0, bmpOK.Width, bmpOK.Height, Effekt_Farbe_OK, Effekt_Farbe_OK)
                    gr.Dispose()
                    gr = Nothing

                    ' build the offscreen keyboard bitmap
                    _bmpKeyboard = New Bitmap(numKeyWidth, numKeyHeight, PixelFormat.Format32bppRgb)
                    'NOTE: this only works if you pass a screen compatible (ie. 32 bits) bitmap 
                    gr = Graphics.FromImage(_bmpKeyboard)
                    Dim y As Integer
                    For y = 0 To 3
                        gr.DrawImage(bmpNumbers, 0, y * TasteHeight)
                    Next y
                    gr.DrawImage(bmpClear, 3 * TasteWidth, 1 * TasteHeight)
                    gr.DrawImage(bmpOK, 3 * TasteWidth, 3 * TasteHeight)

                    ' Labels longer than one character (BS, CLR, ESC, OK) use the smaller font.
                    numFont = New Font(FontFamily.GenericSansSerif, 12 * myFactor, FontStyle.Regular)
                    smallFont = New Font(FontFamily.GenericSansSerif, 8 * myFactor, FontStyle.Regular)
                    textBrush = New SolidBrush(SystemColors.ControlText)
                    For j As Integer = 0 To 3
                        For i As Integer = 0 To 3
                            Dim index As Integer = 4 * i + j
                            ModRegion.Draw3DBorder(gr, j * TasteWidth, i * TasteHeight, TasteWidth, TasteHeight, 1)
                            Dim btnLabel As String = GetButtonLabelFromIndex(index)
                            If btnLabel IsNot Nothing AndAlso btnLabel <> String.Empty Then
                                Dim textSize As SizeF
                                If (btnLabel.Length > 1) Then
                                    textSize = gr.MeasureString(btnLabel, smallFont)
                                    ' Centres the text in its cell. For example, with TasteWidth
                                    ' 60 and a text 20 wide in column 2, x = 120 + 30 - 10 = 140.
                                    gr.DrawString(btnLabel, smallFont, textBrush, CInt(j * TasteWidth + TasteWidth / 2 - textSize.Width / 2), CInt(i * TasteHeight + TasteHeight / 2 - textSize.Height / 2))
                                Else
                                    textSize = gr.MeasureString(btnLabel, numFont)
                                    gr.DrawString(btnLabel, numFont, textBrush, CInt(j * TasteWidth + TasteWidth / 2 - textSize.Width / 2), CInt(i * TasteHeight + TasteHeight / 2 - textSize.Height / 2))
                                End If
                            End If
                        Next i
                    Next j

                    ' dispose the graphics
                    gr.Dispose()
                    gr = Nothing
                    bmpNumbers.Dispose()
                    bmpClear.Dispose()
                    bmpOK.Dispose()
                    bmpNumbers = Nothing
                    bmpClear = Nothing
                    bmpOK = Nothing
                End If

                ' Composing everything offscreen first means the form is updated with a single
                ' image.
                bmpDisplay = New Bitmap(Me.Width, Me.Height, PixelFormat.Format32bppRgb)
                ' NOTE: this only works if you pass a screen compatible (ie. 32 bits) bitmap 
                graphicsDisplay = Graphics.FromImage(bmpDisplay)

                'draw the keyboard
                graphicsDisplay.DrawImage(_bmpKeyboard, 0, KeyboardYOffset)

                ' draw pressed button
                If Not _clickedButtonRect.IsEmpty Then
                    ' The pressed key's background is drawn edgeLength taller and its text is
                    ' shifted by diff, so the key looks pushed in. With myFactor 1, edgeLength is
                    ' 5 and diff is CInt(2.5) = 2, because of banker's rounding.
                    Dim edgeLength As Integer = CInt(5 * myFactor)
                    Dim diff As Integer = CInt(2.5 * myFactor)
                    Dim clickedButtonBitmap As New Bitmap(_clickedButtonRect.Width, _clickedButtonRect.Height, PixelFormat.Format32bppRgb)
                    gr = Graphics.FromImage(clickedButtonBitmap)
                    Select Case _pressedButtonText
                        Case "CLR"
                            ModRegion.DrawEffect(gr, Effekt_EingabeDialog, 0, 0, _clickedButtonRect.Width, _clickedButtonRect.Height + edgeLength, Effekt_Farbe_CLR, Effekt_Farbe_CLR)
                        Case "OK"
                            ModRegion.DrawEffect(gr, Effekt_EingabeDialog, 0, 0, _clickedButtonRect.Width, _clickedButtonRect.Height + edgeLength, Effekt_Farbe_OK, Effekt_Farbe_OK)
                        Case Else
                            ModRegion.DrawEffect(gr, Effekt_EingabeDialog, 0, 0, _clickedButtonRect.Width, _clickedButtonRect.Height + edgeLength, Effekt_Farbe_Zahl, Effekt_Farbe_Zahl)
                    End Select

                    If _pressedButtonText IsNot Nothing AndAlso _pressedButtonText <> String.Empty Then
                        ' Fonts and brush may already exist from a keypad rebuild in this same
                        ' paint, so they are created only when missing.
                        If textBrush Is Nothing Then
                            textBrush = New SolidBrush(SystemColors.ControlText)
                        End If
                        If _pressedButtonText.Length > 1 Then
                            If smallFont Is Nothing Then
                                smallFont = New Font(FontFamily.GenericSansSerif, 8 * myFactor, FontStyle.Regular)
                            End If
                            Dim textSize As SizeF = gr.MeasureString(_pressedButtonText, smallFont)
                            gr.DrawString(_pressedButtonText, smallFont, textBrush, _clickedButtonRect.Width / 2 - textSize.Width / 2 + diff, _clickedButtonRect.Height / 2 - textSize.Height / 2 + diff)
                        Else
                            If numFont Is Nothing Then
                                numFont = New Font(FontFamily.GenericSansSerif, 12 * myFactor, FontStyle.Regular)
                            End If
                            Dim textSize As SizeF = gr.MeasureString(_pressedButtonText, numFont)
                            gr.DrawString(_pressedButtonText, numFont, textBrush, _clickedButtonRect.Width / 2 - textSize.Width / 2 + diff, _clickedButtonRect.Height / 2 - textSize.Height / 2 + diff)
                        End If
                    End If
                    graphicsDisplay.DrawImage(clickedButtonBitmap, _clickedButtonRect.X, _clickedButtonRect.Y)
                    ' Graphics vor seiner Bitmap freigeben (Mono wirft sonst beim späteren Dispose)
                    gr.Dispose()
                    gr = Nothing
                    clickedButtonBitmap.Dispose()
                    clickedButtonBitmap = Nothing
                    ModRegion.Draw3DBorder(graphicsDisplay, _clickedButtonRect.X, _clickedButtonRect.Y, _clickedButtonRect.Width, _clickedButtonRect.Height, 0)
                End If

                ' The screen is touched only here, after all composition has succeeded.
                e.Graphics.DrawImage(bmpDisplay, 0, 0)
            End If
        Catch ex As Exception
        Finally
            ' Graphics vor ihren Bitmaps freigeben
            If gr IsNot Nothing Then
                gr.Dispose()
                gr = Nothing
            End If
            If graphicsDisplay IsNot Nothing Then
                graphicsDisplay.Dispose()
                graphicsDisplay = Nothing
            End If
            If bmpDisplay IsNot Nothing Then
                bmpDisplay.Dispose()
                bmpDisplay = Nothing
            End If
            If bmpNumbers IsNot Nothing Then
                bmpNumbers.Dispose()
                bmpNumbers = Nothing
            End If
            If bmpClear IsNot Nothing Then
                bmpClear.Dispose()
                bmpClear = Nothing
            End If
            If bmpOK IsNot Nothing Then
                bmpOK.Dispose()
                bmpOK = Nothing
            End If
            If numFont IsNot Nothing Then
                numFont.Dispose()
                numFont = Nothing
            End If
            If smallFont IsNot Nothing Then
                smallFont.Dispose()
                smallFont = Nothing
            End If
            If textBrush IsNot Nothing Then
                textBrush.Dispose()
                textBrush = Nothing
            End If
        End Try
    End Sub

    Private Sub VonAussenSchliessenUeberwachung_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles VonAussenSchliessenUeberwachung.Tick
        ' The timer is disabled before closing so that a later tick cannot close the form a second
        ' time.
        If glbEingabeDialogeSchliessen = True Then
            VonAussenSchliessenUeberwachung.Enabled = False
            stfrmNumerisch.sValue = ""
            Me.DialogResult = Windows.Forms.DialogResult.Cancel
            Me.Close()
        End If
    End Sub

    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        ' A single tick switches Timer1 off, which ends the period in which Numerisch_Press
        ' ignores input.
        Timer1.Enabled = False
    End Sub

End Class
