' Shows a confirmation with an image for deleting (symbol 1) or overwriting (symbol 2) a recipe
' and reports OK or Cancel through DialogResult. The constructor stores the symbol number and
' caption that Load uses. Load saves the global RemoteBildSteuerungAus, forces it to True, and
' Closing writes the saved value back, so the two handlers work as a pair. Load also sizes the
' form to the screen, builds two CPbAlphaZeichen buttons whose clicks go to TasteGedrückt, and
' centres the form within fr's bounds. Timer1 closes the dialog as Cancel, while Timer2 keeps it
' topmost.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System
Imports System.IO
Public Class frmRezeptSicherheitsAbfrage

    Public Sub New(ByVal SymbolNR As Integer, ByVal Caption As String)
        MyBase.New()

        'Dieser Aufruf ist für den Windows Form-Designer erforderlich.
        InitializeComponent()



        'Fügen Sie Initialisierende Informationen nach dem Aufruf InitializeComponent() hinzu.
        m_WasFürnSymbol = SymbolNR
        m_Caption = Caption
    End Sub

    Dim m_WasFürnSymbol As Integer
    Dim m_Caption As String = ""
    ''' <summary>
    ''' Holds the value RemoteBildSteuerungAus had before this dialog opened; restoring that value
    ''' instead of False keeps transmission stopped if an outer caller had already stopped it.
    ''' </summary>
    Dim m_RemoteBildSteuerungAus As Boolean

    Private Sub frmRezeptSicherheitsAbfrage_Closing(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        ' Both timers are stopped before the form goes away, so no late tick acts on a closing
        ' form.
        Timer1.Enabled = False
        Timer2.Enabled = False

        '' Bildschirmübertragung freigeben
        RemoteBildSteuerungAus = m_RemoteBildSteuerungAus
    End Sub

    Private Sub frmRezeptSicherheitsAbfrage_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '' Bildschirmübertragung stoppen
        m_RemoteBildSteuerungAus = RemoteBildSteuerungAus
        RemoteBildSteuerungAus = True
        Dim obAssembly As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly()
        Dim imgLaden As Bitmap
        Dim Laden As System.IO.Stream

        Try

            ' Any other symbol number leaves PictureBox1 without an image, but the caption is
            ' still set.
            Select Case m_WasFürnSymbol
                Case 1
                    'löschen
                    Laden = obAssembly.GetManifestResourceStream("CALROZO.Rezept löschen_128_128.png")
                    imgLaden = New Bitmap(Laden)
                    Me.PictureBox1.Image = imgLaden
                Case 2
                    'überschreiben
                    Laden = obAssembly.GetManifestResourceStream("CALROZO.Rezept überschreiben_128_128.png")
                    imgLaden = New Bitmap(Laden)
                    Me.PictureBox1.Image = imgLaden

            End Select
            Laden = Nothing
            obAssembly = Nothing
            Me.Text = m_Caption
        Catch ex As Exception
            Dim strText As String = ""
            strText = ex.ToString
            strText = strText & ""
        End Try

        ' Two layouts: a 1024-pixel-wide work area gives a 320 x 388 form with the image stretched
        ' to 256 x 256 and 80 x 52 buttons; below 600 pixels everything is halved to 160 x 194
        ' with 40 x 26 buttons, and the picture box keeps its designer size.
        If Screen.PrimaryScreen.WorkingArea.Width >= 600 Then
        Me.Width = 320
        Me.Height = 388
        Me.PictureBox1.Width = 256
        Me.PictureBox1.Height = 256
        PictureBox1.SizeMode = PictureBoxSizeMode.StretchImage

        Button(" ESC", 10, 280, 80, 52, Color.LightGray, Color.Black)
        Button(" OK ", 210, 280, 80, 52, Color.LightGray, Color.Red)
        Else ' Auflösung 240 x 280 (max. Höhe 1 Zeile = 26 Pixel)
            Me.Width = 160
            Me.Height = 194

            Button(" ESC", 10, 136, 40, 26, Color.LightGray, Color.Black)
            Button(" OK ", 80, 136, 40, 26, Color.LightGray, Color.Red)

        End If

        ' Centres the form in fr's rectangle: with fr.Width 800 and a 320-wide form, Left becomes
        ' fr.Left + 240.
        Me.Location = New System.Drawing.Point( _
        fr.Left + CInt((fr.Width - Me.Width) / 2), _
        fr.Top + CInt((fr.Height - Me.Height) / 2) _
        )
        Me.BringToFront()
        SetActiveWindowPos(GetHwnd(Me), HWND_TOPMOST, Me.Left, Me.Top, 0, 0, 67)
    End Sub

    ''' <summary>
    ''' Shared click handler for both generated buttons: the button's Zeichen text picks the result,
    ''' with " OK " giving OK and "ESC" giving Cancel, and the form is closed on every click.
    ''' </summary>
    Private Sub TasteGedrückt(ByVal sender As Object, ByVal e As System.EventArgs)

        Dim t_Zeichen As CPbAlphaZeichen
        t_Zeichen = CType(sender, CPbAlphaZeichen)
        Dim strTaste As String = t_Zeichen.Zeichen
        Select Case strTaste
            Case " OK "
                Me.DialogResult = Windows.Forms.DialogResult.OK
            Case "ESC"
                Me.DialogResult = Windows.Forms.DialogResult.Cancel
        End Select
        Timer1.Enabled = False
        Timer2.Enabled = False
        Me.Close()

    End Sub

    ''' <summary>
    ''' Builds one CPbAlphaZeichen at (x, y) with size w x h, background c1 and text colour c2, adds
    ''' it to the form and wires its Click to TasteGedrückt.
    ''' </summary>
    Sub Button(ByVal tString As String, ByVal x As Integer, ByVal y As Integer, ByVal w As Integer, ByVal h As Integer, ByVal c1 As System.Drawing.Color, ByVal c2 As System.Drawing.Color)
        Dim B0 As CPbAlphaZeichen
        B0 = New CPbAlphaZeichen(tString, New Size(w, h))
        B0.Location = New Point(x, y)
        B0.Border = 2
        B0.Hintergrundfarbe = c1
        B0.Schriftart = New System.Drawing.Font(FontFamily.GenericSansSerif, 10, FontStyle.Regular)
        B0.Vordergrund = c2
        Me.Controls.Add(B0)
        AddHandler B0.Click, AddressOf TasteGedrückt
    End Sub

    Private Sub Timer2_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Timer2.Tick
        Me.BringToFront()
        SetActiveWindowPos(GetHwnd(Me), HWND_TOPMOST, Me.Left, Me.Top, 0, 0, 67)
    End Sub

    ''' <summary>
    ''' Closes the dialog as Cancel, so a timeout counts as declining.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub
End Class
