' A dialog for choosing or naming a color palette, where each palette is a subdirectory of
' Data\ColorPalettes holding a Palette.txt file. The ColorPaletteAction given to the constructor
' sets the title and, for Save, makes the name box editable. On load, GetPalettes fills the list
' and selects its first entry, which copies that name into the text box. GetPalette and
' SavePalette read and write one ARGB integer per line under PalettePath, which is built from
' PaletteName.
Option Strict On
Option Explicit On 

Imports System.IO
Imports System.Text.RegularExpressions
Public Class frmColorPaletteManager

#Region "Enums"

#End Region ' Enums

#Region "Finals"


#End Region ' Finals

#Region "Variables"

    Private _paletteName As String

    ''' <summary>
    ''' Set only by the constructor and read in the Load handler.
    ''' </summary>
    Private _action As ColorPaletteAction

#End Region ' Variables

#Region "Properties"


    Public Property PaletteName() As String
        Get
            Return Me._paletteName
        End Get
        Set(ByVal value As String)
            Me._paletteName = value
        End Set
    End Property

    Public ReadOnly Property PalettePath() As String
        Get
            Return GlobalVariables.ApplicationDirectory & "Data\ColorPalettes\" & Me.PaletteName
        End Get
    End Property

#End Region ' Properties

#Region "Constructors"

    Public Sub New(ByVal action As ColorPaletteAction)
        MyBase.New()

        Me.InitializeComponent()

        Me._action = action

    End Sub

#End Region ' Constructors

#Region "Methods"

#Region "Event Handlers"

    Private Sub frmColorPaletteManager_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp
        ' Every key release is consumed, but only Enter sets the OK result, whatever the state of
        ' btnOK.
        If e.KeyCode = Windows.Forms.Keys.Enter Then Me.DialogResult = Windows.Forms.DialogResult.OK

        e.Handled = True
        e.SuppressKeyPress = True
    End Sub

    Private Sub frmColorPaletteManager_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If Me._action = ColorPaletteAction.Load Then
            Me.Text = "Farbpalette laden"
        ElseIf Me._action = ColorPaletteAction.Save Then
            Me.Text = "Farbpalette speichern"
            ' This may be undone at once, because GetPalettes enables OK whenever at least one
            ' palette exists.
            Me.btnOK.Enabled = False
            Me.txtPaletteName.Enabled = True

        End If

        Me.GetPalettes()
    End Sub

    Private Sub txtPaletteName_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtPaletteName.TextChanged
        ' A name passes only if it is not blank, not that fixed placeholder text, has no "(...)"
        ' part, contains no asterisk or CR/LF/tab/form-feed/vertical-tab, and has no invalid
        ' file-name character. For example, "Blau*" splits into two parts and "Herbst (alt)"
        ' matches the parentheses, so both disable OK.
        If _
            Me.txtPaletteName.Text.Trim() <> "" AndAlso _
            Me.txtPaletteName.Text <> "Kein Eintrag ausgew" AndAlso _
        Not Regex.Match(Me.txtPaletteName.Text, "\(.*\)").Success AndAlso _
        Regex.Split(Me.txtPaletteName.Text, Regex.Unescape("[\\*\r\n\t\f\v]")).Length = 1 AndAlso _
        Me.txtPaletteName.Text.IndexOfAny(System.IO.Path.GetInvalidFileNameChars()) < 0 Then
            Me.btnOK.Enabled = True
        Else
            Me.btnOK.Enabled = False
        End If
    End Sub

    Private Sub lstPalettes_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstPalettes.SelectedIndexChanged
        ' SelectedIndex is -1 after the list is cleared, so the index check keeps Items(-1) from
        ' being read.
        If Me.lstPalettes.Items.Count > 0 AndAlso Directory.GetDirectories(GlobalVariables.ApplicationDirectory & "Data\ColorPalettes\").Length > 0 AndAlso Me.lstPalettes.SelectedIndex > -1 Then
            Me.btnOK.Enabled = True
            Me.txtPaletteName.Text = CStr(Me.lstPalettes.Items(Me.lstPalettes.SelectedIndex))

        End If


    End Sub

    Private Sub frmColorPaletteManager_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        Me.FitButtons()
    End Sub

    Private Sub FitButtons()
        ' The buttons sit on either side of the horizontal center: with a client width of 300,
        ' Cancel goes to x=153 and OK to x=46.
        Me.btnCancel.Location = New Point((Me.ClientSize.Width \ 2) + 3, Me.btnCancel.Location.Y)
        Me.btnOK.Location = New Point((Me.ClientSize.Width \ 2) - 104, Me.btnCancel.Location.Y)
    End Sub

#End Region ' Event Handlers

    Private Sub GetPalettes()
        Try
            Me.lstPalettes.Items.Clear()
            For Each Dir As String In Directory.GetDirectories(GlobalVariables.ApplicationDirectory & "Data\ColorPalettes\")
                ' Keeps only the last path segment, the directory name.
                Me.lstPalettes.Items.Add(Dir.Split("\"c)(Dir.Split("\"c).Length - 1))
            Next
            If Me.lstPalettes.Items.Count > 0 Then
                ' Raises lstPalettes_SelectedIndexChanged, which puts this name into
                ' txtPaletteName.
                Me.lstPalettes.SelectedIndex = 0
                Me.btnOK.Enabled = True
            Else
                Me.btnOK.Enabled = False
            End If
        Catch ex As IOException
            ' DirectoryNotFoundException derives from IOException, so a missing palette folder is
            ' handled here.
            MsgBox("Die Palette konnte nicht gefunden werden.")
            Me.btnOK.Enabled = False
        End Try


    End Sub

    Public Function GetPalette() As Color()
        Dim colors As New List(Of Color)
        Dim argb As Integer
        Dim file As String = Path.Combine(Me.PalettePath, "Palette.txt")

        If System.IO.File.Exists(file) Then
            For Each line As String In System.IO.File.ReadAllLines(file)
                ' Non-numeric lines are skipped. ARGB values are signed, so opaque colors are
                ' negative; white is -1.
                If Integer.TryParse(line, argb) Then colors.Add(Color.FromArgb(argb))
            Next
        End If

        Return colors.ToArray()
    End Function

    Public Sub SavePalette(ByRef colors As Color())
        Dim lines As New List(Of String)

        ' Creates any missing parent folders and does nothing if the folder already exists.
        Directory.CreateDirectory(Me.PalettePath)

        For Each paletteColor As Color In colors
            lines.Add(CStr(paletteColor.ToArgb()))
        Next

        ' Replaces any existing Palette.txt, using the integer format that GetPalette parses.
        System.IO.File.WriteAllLines(Path.Combine(Me.PalettePath, "Palette.txt"), lines)


    End Sub

#End Region ' Methods


End Class
