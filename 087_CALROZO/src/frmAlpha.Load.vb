''' <summary>
''' Aufbau der Texteingabe: oben die Textanzeige (eine Tastenhöhe), darunter die Tasten, die
''' OnPaint zeichnet. Maße und Tastenindizes wie in frmAlphaCode.TastenErstellen; ein Klick trifft
''' die Taste über MouseDown, MouseUp gibt sie ein (exTasteGedrückt).
''' </summary>
Partial Public Class frmAlpha

    Private Sub TastenErstellen()
        Dim Faktor As Single = glbNumerischFaktor
        Dim Desktop_Width As Integer = Screen.PrimaryScreen.Bounds.Width
        Dim Desktop_Height As Integer = Screen.PrimaryScreen.Bounds.Height
        HochKant = Desktop_Height > Desktop_Width
        If HochKant Then
            buttonsPerRow = 8
            buttonsPerColumn = 7
            spacebarStart = 50
            spacebarEnd = 54
            okIndex = 31
            okIndex2 = 39
            ToggleIndex = 55
        Else
            buttonsPerRow = 11
            buttonsPerColumn = 5
            spacebarStart = 49
            spacebarEnd = 52
            okIndex = 43
            okIndex2 = 54
            ToggleIndex = 53
        End If
        TasteHeight = 30
        ' passt das Tastenfeld nicht auf den Bildschirm, wird es kleiner, doch nie unter 1
        If buttonsPerRow * TasteHeight * Faktor > Desktop_Width Then Faktor = CSng(Desktop_Width / (buttonsPerRow * TasteHeight))
        If Faktor < 1 Then Faktor = 1
        TasteHeight = CInt(TasteHeight * Faktor)
        myFactor = Faktor
        Table1 = "FUNC1"
        Table2 = "FUNC2"
        Table3 = "FUNC3"
        cShiftFontsize = 8
        Me.ClientSize = New Size(buttonsPerRow * TasteHeight, (buttonsPerColumn + 1) * TasteHeight)
        m_originalSize = Me.ClientSize

        Me.TextAnzeige = New System.Windows.Forms.TextBox
        With Me.TextAnzeige
            .Location = New Point(0, 0)
            .Size = New Size(Me.ClientSize.Width, TasteHeight)
            .BackColor = Color.Black
            .ForeColor = Color.FromArgb(20, 255, 20)
            .Font = New Font(FontFamily.GenericSansSerif, 12 * Faktor, FontStyle.Bold)
            .Text = If(m_Text, "")
            If m_MaxLänge > 0 Then .MaxLength = m_MaxLänge
            .SelectionStart = 0
            .SelectionLength = .Text.Length
            If m_Passwort Then .PasswordChar = "*"c
        End With
        Me.Controls.Add(Me.TextAnzeige)

        Inputpanel1 = New Microsoft.WindowsCE.Forms.InputPanel
        VonAussenSchliessenUeberwachung = New System.Windows.Forms.Timer
        AddHandler Me.KeyPress, AddressOf frmAlpha_KeyPress
        AddHandler Me.KeyUp, AddressOf frmAlpha_KeyUp
        AddHandler Me.MouseUp, AddressOf frmAlpha_MouseUp
        AddHandler Me.Closing, AddressOf frmNumerisch_Closing
    End Sub

    ''' <summary>
    ''' Merkt sich die Taste unter dem Mauszeiger: Zelle im Raster unter der Textanzeige,
    ''' Index = buttonsPerRow * Zeile + Spalte wie in GetButtonLabelFromIndex.
    ''' </summary>
    Private Sub frmAlpha_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseDown
        _pressedButtonText = String.Empty
        _clickedButtonRect = Rectangle.Empty
        If e.Button <> MouseButtons.Left OrElse TasteHeight <= 0 OrElse e.X < 0 OrElse e.Y < TasteHeight Then Exit Sub
        Dim spalte As Integer = e.X \ TasteHeight
        Dim zeile As Integer = (e.Y - TasteHeight) \ TasteHeight
        If spalte >= buttonsPerRow OrElse zeile >= buttonsPerColumn Then Exit Sub
        _pressedButtonText = GetButtonLabelFromIndex(buttonsPerRow * zeile + spalte)
        _clickedButtonRect = New Rectangle(spalte * TasteHeight, TasteHeight + zeile * TasteHeight, TasteHeight, TasteHeight)
        Me.Invalidate(_clickedButtonRect)
    End Sub

End Class
