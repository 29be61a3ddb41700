' A modal form lets the user choose or name a color palette file in the project folder, then reads
' that file into a Color array or writes one out. The constructor's action sets the title and
' whether the name box can be edited, and Load fills the list with the folder's .cpl files, shown
' without their extension. Typing a name or picking a list entry stores it in _paletteName with
' the extension added, while the PaletteName setter stores its value unchanged. GetPalette and
' SavePalette join that name to ModGlobal.m_ProjectFolder, so a name must be set before either is
' called, and both store each color as four bytes.
Imports System.IO

Public Class frmColorPaletteManager

    Private Const EXTENSION As String = ".cpl"

#Region "Fields"

    Private _paletteName As String
    Private _action As ColorPaletteAction

#End Region

#Region "Construction"

    Public Sub New(ByVal action As ColorPaletteAction)
        MyBase.New()
        InitializeComponent()
        _action = action
        _paletteName = String.Empty
    End Sub

#End Region

#Region "Properties"

    ''' <summary>
    ''' A value set here is kept exactly as given, with no extension added, and GetPalette and
    ''' SavePalette use it as the full file name.
    ''' </summary>
    Public Property PaletteName() As String
        Get
            Return _paletteName
        End Get
        Set(ByVal value As String)
            If Not value = _paletteName Then
                _paletteName = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Gives Nothing when the folder or the name is Nothing; an empty name yields just the folder
    ''' path, because Path.Combine ignores an empty second part.
    ''' </summary>
    Public ReadOnly Property PalettePath() As String
        Get
            If ModGlobal.m_ProjectFolder Is Nothing OrElse _
                _paletteName Is Nothing Then Return Nothing
            Return Path.Combine(ModGlobal.m_ProjectFolder, _paletteName)
        End Get
    End Property

#End Region

    Private Sub frmColorPaletteManager_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp
        Select Case e.KeyCode
            Case Keys.Escape
                Me.Close()
                e.Handled = True
            Case Else
                e.Handled = False
        End Select
    End Sub

    Private Sub frmColorPaletteManager_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Import disables the name box, so there the name can only come from a list selection.
        Select Case _action
            Case ColorPaletteAction.Export
                Me.Text = "Export Palette"
                txtPaletteName.Enabled = True
            Case ColorPaletteAction.Import
                Me.Text = "Import Palette"
                txtPaletteName.Enabled = False
        End Select

        ' Centers the form on the desktop area held in ModGlobal, e.g. a left of 0, a width of
        ' 1920 and a form width of 400 give Left = 760.
        Location = New Point(ModGlobal.glb_DesktopX + CInt((ModGlobal.glb_DesktopW - Width) / 2), ModGlobal.glb_DesktopY + CInt((ModGlobal.glb_DesktopH - Height) / 2))
        [Global].SetIcon(Me)

        Me.TopMost = True
        FitButtons()
        GetPalettes()

    End Sub

    Private Sub txtPaletteName_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtPaletteName.TextChanged
        If Not txtPaletteName.Text Is Nothing AndAlso txtPaletteName.Text.Trim() <> String.Empty Then
            ' The extension is appended here, so _paletteName is never empty once a name is typed. A
            ' blank box leaves the name empty so the empty-name checks catch it.
            _paletteName = txtPaletteName.Text.Trim() & EXTENSION
        Else
            _paletteName = String.Empty
        End If
    End Sub

    Private Sub lstPalettes_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstPalettes.SelectedIndexChanged
        If Not lstPalettes.SelectedItem Is Nothing Then
            ' Setting the text fires txtPaletteName_TextChanged even when the box is disabled, and
            ' that handler stores the same name with the extension.
            txtPaletteName.Text = lstPalettes.SelectedItem.ToString()
            _paletteName = lstPalettes.SelectedItem.ToString() & EXTENSION
        End If
    End Sub

    Private Sub frmColorPaletteManager_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        FitButtons()
    End Sub

    ''' <summary>
    ''' Splits the strip below the list between the two buttons, with OK on the left half and Cancel
    ''' on the rest; a client width of 301 gives CInt(150.5) = 150 (banker's rounding), so OK is 150
    ''' wide and Cancel 151.
    ''' </summary>
    Private Sub FitButtons()
        Me.SuspendLayout()
        With btnOK
            .Height = ClientRectangle.Height - lstPalettes.Bottom
            .Top = lstPalettes.Bottom
            .Width = CInt(Me.ClientRectangle.Width / 2)
        End With

        With btnCancel
            .Top = lstPalettes.Bottom
            .Height = ClientRectangle.Height - .Top
            .Left = btnOK.Right
            .Width = ClientRectangle.Width - btnOK.Right
        End With
        Me.ResumeLayout(True)
    End Sub

    ''' <summary>
    ''' Adds items without clearing the list first and does nothing if the folder is unset or
    ''' missing; it is called only from Load.
    ''' </summary>
    Private Sub GetPalettes()
        If ModGlobal.m_ProjectFolder Is Nothing OrElse _
            Not Directory.Exists(ModGlobal.m_ProjectFolder) Then Exit Sub
        Dim dinfo As New DirectoryInfo(ModGlobal.m_ProjectFolder)
        Dim finfo() As FileInfo = dinfo.GetFiles("*.cpl")
        If Not finfo Is Nothing AndAlso finfo.Length > 0 Then
            Dim z As Integer
            For z = 0 To finfo.Length - 1
                lstPalettes.Items.Add(Path.GetFileNameWithoutExtension(finfo(z).Name))
            Next
        End If
        finfo = Nothing
        dinfo = Nothing
    End Sub

    ''' <summary>
    ''' Returns Nothing after showing a message when the folder, the name or the file is missing.
    ''' </summary>
    Public Function GetPalette() As Color()

        Dim ret() As Color = Nothing

        If ModGlobal.m_ProjectFolder Is Nothing OrElse _
            Not Directory.Exists(ModGlobal.m_ProjectFolder) Then
            MsgBox("Invalid folder!", MsgBoxStyle.Exclamation)
            Return Nothing
        End If

        If _paletteName Is Nothing OrElse _paletteName = String.Empty Then
            MsgBox("No palette name specified!", MsgBoxStyle.Exclamation)
            Return Nothing
        End If

        Dim paletteFile As String = Path.Combine(ModGlobal.m_ProjectFolder, _paletteName)


        If Not File.Exists(paletteFile) Then
            MsgBox("Palette does not exist!", MsgBoxStyle.Exclamation)
            Return Nothing
        End If

        Dim fs As FileStream = Nothing
        Try

            fs = New FileStream(paletteFile, FileMode.Open, FileAccess.Read)
            ' Only a non-empty length divisible by 4 is accepted, e.g. 12 bytes give 3 colors; any
            ' other length leaves ret as Nothing.
            If fs.Length > 0 AndAlso fs.Length Mod 4 = 0 Then
                Dim buff() As Byte = New Byte(CInt(fs.Length - 1)) {}
                fs.Read(buff, 0, buff.Length)

                ReDim ret(CInt(fs.Length \ 4) - 1)
                Dim z As Integer
                ' Byte 0 of each record, the alpha that SavePalette writes, is skipped, so every
                ' loaded color is fully opaque; bytes 80 FF 00 00 at offset 4 give ret(1) = opaque
                ' red.
                For z = 0 To buff.Length - 1 Step 4
                    ret(z \ 4) = Color.FromArgb(buff(z + 1), buff(z + 2), buff(z + 3))
                Next

                buff = Nothing
            Else
                MsgBox("Invalid color-palette file!", MsgBoxStyle.Exclamation)
            End If

        Catch ex As Exception
            MsgBox("GetPalette():" & vbNewLine & ex.ToString, MsgBoxStyle.Exclamation)
        Finally
            If Not fs Is Nothing Then
                fs.Close()
                fs = Nothing
            End If
        End Try

        paletteFile = Nothing
        Return ret

    End Function

    ''' <summary>
    ''' The array is only read here, so passing it ByRef leaves the caller's array unchanged.
    ''' </summary>
    Public Sub SavePalette(ByRef colors() As Color)

        If colors Is Nothing OrElse colors.Length = 0 Then
            MsgBox("No palette specified!", MsgBoxStyle.Exclamation)
            Exit Sub
        End If

        If ModGlobal.m_ProjectFolder Is Nothing OrElse _
            Not Directory.Exists(ModGlobal.m_ProjectFolder) Then
            MsgBox("Invalid folder!", MsgBoxStyle.Exclamation)
            Exit Sub
        End If

        If _paletteName Is Nothing OrElse _paletteName = String.Empty Then
            MsgBox("No palette name specified!", MsgBoxStyle.Exclamation)
            Exit Sub
        End If

        Dim paletteFile As String = Path.Combine(ModGlobal.m_ProjectFolder, _paletteName)

        Dim fs As FileStream = Nothing

        Try
            ' Records are written in A, R, G, B order, e.g. 3 colors fill bytes 0 to 11; the
            ' buffer is built before the file is opened.
            Dim buffer() As Byte = New Byte(colors.Length * 4 - 1) {}
            Dim z As Integer
            For z = 0 To colors.Length - 1
                buffer(z * 4 + 0) = colors(z).A
                buffer((z * 4) + 1) = colors(z).R
                buffer((z * 4) + 2) = colors(z).G
                buffer((z * 4) + 3) = colors(z).B
            Next

            ' FileMode.Create truncates any existing palette with the same name, and
            ' FileShare.None blocks other access while it is written.
            fs = New FileStream(paletteFile, FileMode.Create, FileAccess.Write, FileShare.None)
            fs.Write(buffer, 0, buffer.Length)
            buffer = Nothing

        Catch ex As Exception
            MsgBox("SavePalette():" & vbNewLine & ex.ToString)

        Finally
            If Not fs Is Nothing Then
                fs.Close()
                fs = Nothing
            End If
        End Try

        paletteFile = Nothing

    End Sub

End Class
