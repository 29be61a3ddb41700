''' <summary>
''' Presents a pick list of names in a dialog, filled either from the top-level files of a directory
''' that match a suffix or from a supplied array of names. The chosen entry is read back through
''' Dateiname, which appends cDataBlock to it and passes the result through AscFileSave. Typing a
''' character moves the selection to the first entry that starts with it, and the up and down key
''' handlers step the selection without leaving the list bounds. On load the caption and position
''' set by the constructor are applied and a timer is started, which ListeZuDs stops once an entry
''' is taken.
''' </summary>
Public Class frmDateiAuswahl
    Private Shared VorlagenDateiDeklarationen As New ArrayList
    Private rm_ist_manuell As Boolean
    Private LocationPopUp As Point
    Private strBeschriftung As String

    Public ReadOnly Property Dateiname() As String
        Get
            ' Builds the name from the current list selection, so its value follows whatever entry
            ' is selected at the moment it is read.
            Return CStr(CFG.Utils.Bausteine.AscFileSave(Me.lbDateien.SelectedItem + CFG.Utils.Bausteine.cDataBlock))
        End Get
    End Property

    ''' <summary>
    ''' Location is only copied into LocationPopUp here, and Load later moves the form to that
    ''' point.
    ''' </summary>
    Public Sub New(ByVal SearchDirectory As String, ByVal Suffix As String, ByVal Beschriftung As String, ByRef Location As Point, Optional ByVal Segment As Int32 = 1)

        ' Dieser Aufruf ist für den Windows Form-Designer erforderlich.
        InitializeComponent()

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
        LocationPopUp = Location
        Dim Files As String()
        Dim Entitys As Object
        strBeschriftung = Beschriftung
        ' Only the top level of SearchDirectory is searched, with Suffix passed through
        ' SetBackLash to form the search pattern.
        Entitys = CFG.Files.FileSystem.GetFiles(SearchDirectory, FileIO.SearchOption.SearchTopLevelOnly, CFG.Files.FileSystem.nBackLash.SetBackLash(Suffix))
        For Each Datei As String In Entitys
            ' Each found path is passed through ascFileOPEN and then FileneinKalibrierung before
            ' it is listed, so the list entries are not the raw paths.
            Me.lbDateien.Items.Add(CFG.Files.Utils.Wandlung.FileneinKalibrierung(CFG.Utils.Bausteine.ascFileOPEN(Datei)))
        Next

    End Sub

    ''' <summary>
    ''' LocationPopUp keeps its default of (0,0) in this overload, so Load places the form at the
    ''' top left corner of the screen.
    ''' </summary>
    Public Sub New(ByVal SearchDirectory As String, ByVal Suffix As String, ByVal Beschriftung As String)

        ' Dieser Aufruf ist für den Windows Form-Designer erforderlich.
        InitializeComponent()

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
        Dim Files As String()
        Dim Entitys As Object
        Me.strBeschriftung = Beschriftung
        Entitys = CFG.Files.FileSystem.GetFiles(SearchDirectory, FileIO.SearchOption.SearchTopLevelOnly, CFG.Files.FileSystem.nBackLash.SetBackLash(Suffix))
        For Each Datei As String In Entitys
            Me.lbDateien.Items.Add(CFG.Files.Utils.Wandlung.FileneinKalibrierung(CFG.Utils.Bausteine.ascFileOPEN(Datei)))
        Next

    End Sub
#Region "Proz Initialisieren"
    ''' <summary>
    ''' Names are listed exactly as given, with no file access. The caption is also stored in
    ''' strBeschriftung because Load reassigns Text from it.
    ''' </summary>
    Public Sub New(ByVal title As String, ByVal recipeNames As String())
        InitializeComponent()
        Me.Text = title
        Me.strBeschriftung = title
        For Each recipeName As String In recipeNames
            Me.lbDateien.Items.Add(recipeName)
        Next
    End Sub
#End Region

    Private Sub frmSchreibwerte2Datei_MouseClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseClick

    End Sub

    Private Sub Button9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
    End Sub

    Private Sub Button10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub


    Private Sub frmDateiAuswahl2_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
    End Sub

    Private Sub frmDateiAuswahl2_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles MyBase.KeyPress
        ' Umlauts are mapped to their base capital letter, so pressing ä selects the first entry
        ' that begins with A or a. Any other key searches for itself.
        Select Case e.KeyChar
            Case "Ü"c, "ü"c
                Me.SucheListe("U")
            Case "Ö"c, "ö"c
                Me.SucheListe("O")
            Case "Ä"c, "ä"c
                Me.SucheListe("A")
            Case Else
                Me.SucheListe(e.KeyChar)

        End Select
    End Sub

    Private Sub frmDateiAuswahl_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Text = Me.strBeschriftung
        Me.Location = LocationPopUp
        ' The timer started here keeps running until ListeZuDs stops it. Its Tick handler does
        ' nothing.
        Me.VonAussenSchliessenUeberwachung.Start()
    End Sub

    Private Sub VonAnzeigeAusSchliessenUeberwachung_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles VonAussenSchliessenUeberwachung.Tick
        'Depreciated ab 11.7.0.5
    End Sub

    Private VorlagenDatei As String
    Private Sub ListeZuDs()
        Me.rm_ist_manuell = True
        If Me.lbDateien.SelectedItem IsNot Nothing Then
            ' Combines the selection and cDataBlock in the same way as Dateiname, but passes the
            ' result through ascFileOPEN instead. Nothing happens when no entry is selected.
            Me.VorlagenDatei = CStr(CFG.Utils.Bausteine.ascFileOPEN(Me.lbDateien.SelectedItem + CFG.Utils.Bausteine.cDataBlock))
            Me.VonAussenSchliessenUeberwachung.Stop()
        End If
    End Sub

#Region "ÜberwachungVonAussen"

#End Region
#Region "Automatisch Generierter code"
    Private Sub btnESC_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnESC.Click
        Me.Close()
    End Sub

#End Region

    Private Sub Internal_STOP_BTN_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
    End Sub

#Region "QuickSelect"
    Private Sub txtSearchString_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
    End Sub

    Private Sub Formularschließen_OnClick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.Close()
    End Sub

    Private Sub txtSearchString_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
    End Sub
    Public Sub SucheListe(ByVal SuchString As String)
        For i As Int32 = 0 To Me.lbDateien.Items.Count - 1
            ' The comparison ignores case and the first match wins. With no match the selection
            ' stays as it was, and an empty search string matches index 0.
            If Me.lbDateien.Items(i).ToString.ToUpper.StartsWith(SuchString.ToUpper) Then
                Me.lbDateien.SelectedIndex = i
                Exit For
            End If
        Next
    End Sub

    Private Sub Esc_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        ' The > 0 guard keeps the index from going below zero. With nothing selected (index -1),
        ' the key does nothing.
        If e.KeyCode = Keys.Up AndAlso Me.lbDateien.SelectedIndex > 0 Then
            Me.lbDateien.SelectedIndex = Me.lbDateien.SelectedIndex - 1
        End If
    End Sub

    Private Sub lbDateien_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs)

        ' The selection stops at the last entry. With nothing selected (index -1) and at least one
        ' entry, the first Down press selects index 0.
        If e.KeyCode = Keys.Down AndAlso Me.lbDateien.SelectedIndex < Me.lbDateien.Items.Count - 1 Then
            Me.lbDateien.SelectedIndex = Me.lbDateien.SelectedIndex + 1

        End If
    End Sub


#End Region

End Class
