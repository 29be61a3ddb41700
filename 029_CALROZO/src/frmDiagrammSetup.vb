' Lets the user set up the trend diagram: pick a component for each of nine channels, choose a
' y-axis type, and set a color, scale factor and offset per channel. Load fills the nine selection
' boxes from the shared component list and adds the four axis entries. Color, factor and offset
' edits are written straight into Configuration.MySystem.TrendAnzeigen the moment the user
' confirms them. There is no separate apply step, and closing the form keeps every change already
' made. A timer passes the form's window handle to OnTopBelnoNex on each tick.
Imports System.Security
Imports Microsoft.Win32

Public Class frmDiagrammSetup

    ''' <summary>
    ''' Only closes the form; edits were already stored in the shared configuration as they were
    ''' made, so nothing is undone here.
    ''' </summary>
    Private Sub ZurückButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ZurückButton.Click
        Me.Close()
    End Sub

    Private Sub Form2_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The component boxes are filled before the axis box, and each fill starts from a cleared
        ' list, so reloading the form does not duplicate entries.
        Call Comboboxfuellen()

        With Me.ComboBoxyachse.Items
            Call .Add("Temperatur-Achse")
            Call .Add("Differenzdruck-Achse")
            Call .Add("Druck-Achse")
            Call .Add("Messbereichs-Achse")
        End With

        ' Selects the first entry, "Temperatur-Achse", so the axis box never opens empty; the four
        ' entries added above occupy indices 0 to 3.
        Me.ComboBoxyachse.SelectedIndex = 0


    End Sub

    ''' <summary>
    ''' Gives all nine selection boxes the same list, in the order the shared component collection
    ''' enumerates, so position n in any box refers to the same component. An empty collection
    ''' leaves all nine boxes empty.
    ''' </summary>
    Sub Comboboxfuellen()
        ' Clearing first makes repeated calls rebuild the lists instead of appending a second copy
        ' of every designation.
        Call Me.CBoxAuswahl1.Items.Clear()
        Call Me.CBoxAuswahl2.Items.Clear()
        Call Me.CBoxAuswahl3.Items.Clear()
        Call Me.CBoxAuswahl4.Items.Clear()
        Call Me.CBoxAuswahl5.Items.Clear()
        Call Me.CBoxAuswahl6.Items.Clear()
        Call Me.CBoxAuswahl7.Items.Clear()
        Call Me.CBoxAuswahl8.Items.Clear()
        Call Me.CBoxAuswahl9.Items.Clear()


        Dim MyKomponente As Komponente
        For Each MyKomponente In Configuration.MySystem.komponenten
            Call Me.CBoxAuswahl1.Items.Add(MyKomponente.Bezeichnung_A)
            Call Me.CBoxAuswahl2.Items.Add(MyKomponente.Bezeichnung_A)
            Call Me.CBoxAuswahl3.Items.Add(MyKomponente.Bezeichnung_A)
            Call Me.CBoxAuswahl4.Items.Add(MyKomponente.Bezeichnung_A)
            Call Me.CBoxAuswahl5.Items.Add(MyKomponente.Bezeichnung_A)
            Call Me.CBoxAuswahl6.Items.Add(MyKomponente.Bezeichnung_A)
            Call Me.CBoxAuswahl7.Items.Add(MyKomponente.Bezeichnung_A)
            Call Me.CBoxAuswahl8.Items.Add(MyKomponente.Bezeichnung_A)
            Call Me.CBoxAuswahl9.Items.Add(MyKomponente.Bezeichnung_A)

        Next

    End Sub

    ''' <summary>
    ''' Index is used twice: to find the form control named "Color" plus the number, and to pick the
    ''' matching entry in Kanaele. For example, Index 3 recolors control "Color3" and sets
    ''' Kanaele(3).mycolor. Both lookups must succeed for the chosen number, so a control with that
    ''' name must sit directly on the form and Kanaele must accept that index.
    ''' </summary>
    Public Sub ColorClick(ByVal Index As Integer)
        Dim newcolor As Color
        Dim farbDialog As ColorDialog = New ColorDialog()
        ' Cancelling the dialog changes neither the swatch nor the stored channel color.
        If farbDialog.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            newcolor = farbDialog.Color
            ' The swatch is updated before the configuration. If the name lookup finds no control,
            ' the assignment fails and the channel color is not stored.
            Me.Controls("Color" + Index.ToString).BackColor = newcolor
            Configuration.MySystem.TrendAnzeigen.Kanaele(Index).mycolor = farbDialog.Color
        End If


    End Sub

    ''' <summary>
    ''' Each of these small handlers only passes its fixed channel number, 1 to 9, to ColorClick,
    ''' which does all of the work.
    ''' </summary>
    Private Sub Color1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        Call ColorClick(1)

    End Sub

    Private Sub Color2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Call ColorClick(2)
    End Sub

    Private Sub Color3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Call ColorClick(3)
    End Sub

    Private Sub Color4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Call ColorClick(4)
    End Sub

    Private Sub Color5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Call ColorClick(5)
    End Sub

    Private Sub Color6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Call ColorClick(6)
    End Sub

    Private Sub Color7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Call ColorClick(7)
    End Sub

    Private Sub Color8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Call ColorClick(8)
    End Sub

    Private Sub Color9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Call ColorClick(9)
    End Sub

    Private Sub PicBoxOpen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    ''' <summary>
    ''' M is shown as the prefilled default, so the user edits the current value rather than
    ''' retyping it. The dialog opens at a fixed position. When the user cancels, InputBox returns
    ''' an empty string.
    ''' </summary>
    Function Eingabe(ByVal M As String) As String

        Return InputBox("Bitte neuen Wert angeben !", "Skalenfaktor ändern.", M, 400, 400)

    End Function


    ''' <summary>
    ''' Reads the current factor, offers it for editing, and stores the result only if CDbl accepts
    ''' it. CStr and CDbl both follow the current culture, so the displayed value parses back
    ''' unchanged. Under a German culture, 2.5 appears as "2,5" and reads back as 2.5. Cancel or
    ''' text such as "abc" makes CDbl throw; the message appears and the stored factor stays as it
    ''' was.
    ''' </summary>
    Private Sub Faktor1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Faktor1.Click
        Dim setup As String
        setup = CStr(Eingabe(CStr(Configuration.MySystem.TrendAnzeigen.skalierungsfaktor1)))

        ' Only the conversion can fail here, and the assignment happens only after it succeeds, so
        ' a bad entry never leaves a partial value in the configuration.
        Try
            Configuration.MySystem.TrendAnzeigen.skalierungsfaktor1 = CDbl(setup)
        Catch
            Call MsgBox("Bitte geben Sie eine Zahl ein!")
        End Try

    End Sub

    ''' <summary>
    ''' Same edit-and-validate sequence as Faktor1, applied to skalierungsfaktor2. The remaining
    ''' factor handlers differ only in which numbered field they read and write.
    ''' </summary>
    Private Sub Faktor2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Faktor2.Click
        Dim setup As String
        setup = CStr(Eingabe(CStr(Configuration.MySystem.TrendAnzeigen.skalierungsfaktor2)))

        Try
            Configuration.MySystem.TrendAnzeigen.skalierungsfaktor2 = CDbl(setup)
        Catch
            Call MsgBox("Bitte geben Sie eine Zahl ein!")
        End Try

    End Sub

    Private Sub Faktor3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Faktor3.Click
        Dim setup As String
        setup = CStr(Eingabe(CStr(Configuration.MySystem.TrendAnzeigen.skalierungsfaktor3)))

        Try
            Configuration.MySystem.TrendAnzeigen.skalierungsfaktor3 = CDbl(setup)
        Catch
            Call MsgBox("Bitte geben Sie eine Zahl ein!")
        End Try

    End Sub

    Private Sub Faktor4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Faktor4.Click
        Dim setup As String
        setup = CStr(Eingabe(CStr(Configuration.MySystem.TrendAnzeigen.skalierungsfaktor4)))

        Try
            Configuration.MySystem.TrendAnzeigen.skalierungsfaktor4 = CDbl(setup)
        Catch
            Call MsgBox("Bitte geben Sie eine Zahl ein!")
        End Try

    End Sub

    Private Sub Faktor5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Faktor5.Click
        Dim setup As String
        setup = CStr(Eingabe(CStr(Configuration.MySystem.TrendAnzeigen.skalierungsfaktor5)))

        Try
            Configuration.MySystem.TrendAnzeigen.skalierungsfaktor5 = CDbl(setup)
        Catch
            Call MsgBox("Bitte geben Sie eine Zahl ein!")
        End Try

    End Sub

    Private Sub Faktor6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Faktor6.Click
        Dim setup As String
        setup = CStr(Eingabe(CStr(Configuration.MySystem.TrendAnzeigen.skalierungsfaktor6)))

        Try
            Configuration.MySystem.TrendAnzeigen.skalierungsfaktor6 = CDbl(setup)
        Catch
            Call MsgBox("Bitte geben Sie eine Zahl ein!")
        End Try

    End Sub

    Private Sub Faktor7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Faktor7.Click
        Dim setup As String
        setup = CStr(Eingabe(CStr(Configuration.MySystem.TrendAnzeigen.skalierungsfaktor7)))

        Try
            Configuration.MySystem.TrendAnzeigen.skalierungsfaktor7 = CDbl(setup)
        Catch
            Call MsgBox("Bitte geben Sie eine Zahl ein!")
        End Try

    End Sub

    Private Sub Faktor8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Faktor8.Click
        Dim setup As String
        setup = CStr(Eingabe(CStr(Configuration.MySystem.TrendAnzeigen.skalierungsfaktor8)))

        Try
            Configuration.MySystem.TrendAnzeigen.skalierungsfaktor8 = CDbl(setup)
        Catch
            Call MsgBox("Bitte geben Sie eine Zahl ein!")
        End Try

    End Sub

    ''' <summary>
    ''' Last of the factor handlers; skalierungsfaktor9 belongs to the ninth channel, matching the
    ''' nine selection boxes and color indices 1 to 9.
    ''' </summary>
    Private Sub Faktor9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Faktor9.Click
        Dim setup As String
        setup = CStr(Eingabe(CStr(Configuration.MySystem.TrendAnzeigen.skalierungsfaktor9)))

        Try
            Configuration.MySystem.TrendAnzeigen.skalierungsfaktor9 = CDbl(setup)
        Catch
            Call MsgBox("Bitte geben Sie eine Zahl ein!")
        End Try

    End Sub

    ''' <summary>
    ''' Offsets use the same edit-and-validate pattern as the factors, against the numbered Offset
    ''' fields. An empty or non-numeric entry keeps the old offset and shows the message.
    ''' </summary>
    Private Sub Offset1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Offset1.Click
        Dim setup As String
        setup = CStr(Eingabe(CStr(Configuration.MySystem.TrendAnzeigen.Offset1)))

        Try
            Configuration.MySystem.TrendAnzeigen.Offset1 = CDbl(setup)
        Catch
            Call MsgBox("Bitte geben Sie eine Zahl ein!")
        End Try

    End Sub

    Private Sub Offset2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Offset2.Click
        Dim setup As String
        setup = CStr(Eingabe(CStr(Configuration.MySystem.TrendAnzeigen.Offset2)))

        Try
            Configuration.MySystem.TrendAnzeigen.Offset2 = CDbl(setup)
        Catch
            Call MsgBox("Bitte geben Sie eine Zahl ein!")
        End Try

    End Sub

    Private Sub Offset3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Offset3.Click
        Dim setup As String
        setup = CStr(Eingabe(CStr(Configuration.MySystem.TrendAnzeigen.Offset3)))

        Try
            Configuration.MySystem.TrendAnzeigen.Offset3 = CDbl(setup)
        Catch
            Call MsgBox("Bitte geben Sie eine Zahl ein!")
        End Try

    End Sub

    ''' <summary>
    ''' The handler and control names are lower-case for channels 4 and 5, but they still write the
    ''' capitalised Offset4 and Offset5 fields.
    ''' </summary>
    Private Sub offset4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles offset4.Click
        Dim setup As String
        setup = CStr(Eingabe(CStr(Configuration.MySystem.TrendAnzeigen.Offset4)))

        Try
            Configuration.MySystem.TrendAnzeigen.Offset4 = CDbl(setup)
        Catch
            Call MsgBox("Bitte geben Sie eine Zahl ein!")
        End Try

    End Sub

    Private Sub offset5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles offset5.Click
        Dim setup As String
        setup = CStr(Eingabe(CStr(Configuration.MySystem.TrendAnzeigen.Offset5)))

        Try
            Configuration.MySystem.TrendAnzeigen.Offset5 = CDbl(setup)
        Catch
            Call MsgBox("Bitte geben Sie eine Zahl ein!")
        End Try

    End Sub

    Private Sub Offset6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Offset6.Click
        Dim setup As String
        setup = CStr(Eingabe(CStr(Configuration.MySystem.TrendAnzeigen.Offset6)))

        Try
            Configuration.MySystem.TrendAnzeigen.Offset6 = CDbl(setup)
        Catch
            Call MsgBox("Bitte geben Sie eine Zahl ein!")
        End Try

    End Sub

    Private Sub Offset7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Offset7.Click
        Dim setup As String
        setup = CStr(Eingabe(CStr(Configuration.MySystem.TrendAnzeigen.Offset7)))

        Try
            Configuration.MySystem.TrendAnzeigen.Offset7 = CDbl(setup)
        Catch
            Call MsgBox("Bitte geben Sie eine Zahl ein!")
        End Try

    End Sub

    Private Sub Offset8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Offset8.Click
        Dim setup As String
        setup = CStr(Eingabe(CStr(Configuration.MySystem.TrendAnzeigen.Offset8)))

        Try
            Configuration.MySystem.TrendAnzeigen.Offset8 = CDbl(setup)
        Catch
            Call MsgBox("Bitte geben Sie eine Zahl ein!")
        End Try

    End Sub

    ''' <summary>
    ''' Ninth and last offset handler. Like the others, it changes shared state at once, so any
    ''' diagram reading TrendAnzeigen sees the new offset without further calls.
    ''' </summary>
    Private Sub Offset9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Offset9.Click
        Dim setup As String
        setup = CStr(Eingabe(CStr(Configuration.MySystem.TrendAnzeigen.Offset9)))

        Try
            Configuration.MySystem.TrendAnzeigen.Offset9 = CDbl(setup)
        Catch
            Call MsgBox("Bitte geben Sie eine Zahl ein!")
        End Try

    End Sub

    ''' <summary>
    ''' Runs on every timer tick while the timer is enabled. Me.Handle supplies this form's window
    ''' handle and creates the handle first if it does not exist yet.
    ''' </summary>
    Private Sub VonAussenSchliessenUeberwachung_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles VonAussenSchliessenUeberwachung.Tick
        Call OnTopBelnoNex(Me.Handle)
    End Sub

End Class
