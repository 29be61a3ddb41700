' Displays the import error log in a window whose texts come from a language file, and lets the
' user open that log in Notepad or copy selected text from it. The constructor fixes the
' application and system folder paths, which SaveFormState and LoadFormState later use to find the
' XML settings file. Load restores the saved position, size and state, Shown reads the log into
' the rich text box, and FormClosing writes the bounds back under the form's name. Failures while
' handling settings go through WriteToErrorLog, which appends to a separate text file beside the
' executable.
Imports System
Imports System.Windows.Forms
Imports System.Xml
Imports System.IO

Public Class ErrorViewer
    Private AppFilename As String
    Private AppPath As String
    ''' <summary>
    ''' Folder holding VLanguage.INI and VSettings.xml; it is set once in the constructor and always
    ''' ends with a directory separator.
    ''' </summary>
    Private SysPath As String
    Public Language As New CSprachen
    Private saveFileName As String
    Private str As String
    ''' <summary>
    ''' The language file must be loaded before the label texts are looked up, and the labels can
    ''' only be set after InitializeComponent has created the controls, so the steps below keep both
    ''' orders.
    ''' </summary>
    Sub New(ByVal myCurrentLang As Lang)
        Dim args As String() = Environment.GetCommandLineArgs
        AppFilename = System.IO.Path.GetFileNameWithoutExtension(args(0))
        AppPath = System.IO.Path.GetDirectoryName(Application.ExecutablePath)
        ' The trailing separator lets the folder names below be appended directly, e.g. "C:\Tool"
        ' becomes "C:\Tool\CALLAROSys\".
        If (Not AppPath.EndsWith(System.IO.Path.DirectorySeparatorChar)) Then AppPath += System.IO.Path.DirectorySeparatorChar
        SysPath = AppPath & "CALLAROSys" & System.IO.Path.DirectorySeparatorChar
        Dim PicPath As String = AppPath & "VisSymbo\"
        'Language
        Language.Sprache = myCurrentLang
        Language.ReLoad_Sprache(SysPath & "VLanguage.INI")
        InitializeComponent()
        ' Keys such as "*errorViewerText1" are resolved against the language chosen by
        ' myCurrentLang.
        Label1.Text = Language.GetString("*errorViewerText1")
        Label2.Text = Language.GetString("*errorViewerText2")
        ToolStripButton3.ToolTipText = Language.GetString("*OpenLogInEditor")
        ToolStripButton1.ToolTipText = Language.GetString("*ButtonClose")
        ToolStripMenuItem1.Text = Language.GetString("*contextMenuCopy")
        ToolStripMenuItem1.ToolTipText = Language.GetString("*contextMenuCopyToolTip")

        Application.DoEvents()
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Application.DoEvents()
        Me.Close()
    End Sub

    Private Sub ErrorViewer_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        Dim FileToOpen, FileContent As String
        ' The path is built from the startup folder, so a StartupPath of "C:\Tool" gives
        ' "C:\Tool\Logs\ImportErrorLog.txt"; the toolbar handlers below build the same path by
        ' string concatenation.
        FileToOpen = System.IO.Path.Combine(System.Windows.Forms.Application.StartupPath, "Logs", "ImportErrorLog.txt")
        FileContent = ""
        System.Windows.Forms.Application.DoEvents()
        ' If the log does not exist, the text box keeps its designer content and nothing is
        ' reported.
        If System.IO.File.Exists(FileToOpen) = True Then
            Dim objFile1 As New System.IO.StreamReader(FileToOpen)
            Application.DoEvents()
            Do While objFile1.Peek() >= 0
                ' Every line, the first included, is prefixed with a newline, so the displayed
                ' text starts with an empty line: a three-line file shows as four lines.
                FileContent &= System.Environment.NewLine & objFile1.ReadLine()
                ' Yielding after each line keeps the window repainting while a long log is read.
                System.Windows.Forms.Application.DoEvents()
            Loop
            objFile1.Close()
            System.Windows.Forms.Application.DoEvents()
            RichTextBox1.Text = FileContent
            RichTextBox1.Invalidate()
            RichTextBox1.ScrollToCaret()
        End If
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim FileToOpen As String = System.Windows.Forms.Application.StartupPath & "\Logs\ImportErrorLog.txt"

        ' Notepad is started from a fixed system path, and the call returns without waiting for
        ' the editor to close.
        Process.Start("c:\windows\system32\notepad.exe", FileToOpen)
    End Sub

    Private Sub ToolStripButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton1.Click
        Application.DoEvents()
        Me.Close()
    End Sub

    Private Sub ToolStripButton3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton3.Click
        Dim FileToOpen As String = System.Windows.Forms.Application.StartupPath & "\Logs\ImportErrorLog.txt"
        Process.Start("c:\windows\system32\notepad.exe", FileToOpen)
    End Sub

    Private Sub ToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem1.Click
        ' Only the current selection in the text box is copied, not the whole log.
        RichTextBox1.Copy()
    End Sub

    ''' <summary>Rules saving Form Position</summary>
    ''' <remarks>Afterwards use LoadFormState() in the form_shown - event.</remarks>
    Public Sub SaveFormState(ByVal frm As Form, Optional ByVal options As String = "")

        If frm Is Nothing Then Exit Sub

        Try
            Dim m_sConfigFile As String
            If SysPath.EndsWith(System.IO.Path.DirectorySeparatorChar) Then
                m_sConfigFile = SysPath & "VSettings.xml"
            Else
                m_sConfigFile = SysPath & "\" & "VSettings.xml"
            End If

            Dim myDOMDoc As New XmlDocument()
            myDOMDoc.XmlResolver = Nothing
            Dim myBounds As Rectangle = frm.Bounds
            Dim formNode As XmlNode = Nothing
            Dim myForm As String = String.Empty
            ' The entry key is the form name, or the name plus an underscore plus options, e.g.
            ' "ErrorViewer" with "Grid" gives "ErrorViewer_Grid"; the key must be a valid XML
            ' element name, or CreateElement throws and the general handler below reports it.
            If options IsNot Nothing AndAlso options <> String.Empty Then myForm = frm.Name & "_" & options Else myForm = frm.Name

            ' For a maximized or minimized form, RestoreBounds holds the normal-state rectangle,
            ' so the stored size is the one the window returns to when restored.
            If frm.WindowState <> FormWindowState.Normal Then myBounds = frm.RestoreBounds

            If IO.File.Exists(m_sConfigFile) Then
                myDOMDoc.Load(m_sConfigFile)
                Dim nXMLSettings_Root As XmlNode = myDOMDoc.Item("ValvoTra_Settings")
                ' When the file exists but has no ValvoTra_Settings root, formNode stays Nothing
                ' and the document is saved back without a window entry.
                If nXMLSettings_Root IsNot Nothing Then
                    If nXMLSettings_Root.Item("ValvoTra_WindowSettings") IsNot Nothing Then
                        Dim nXMLSettings As XmlNode = nXMLSettings_Root.Item("ValvoTra_WindowSettings")
                        If nXMLSettings IsNot Nothing Then
                            If nXMLSettings.Item(myForm) Is Nothing Then
                                formNode = nXMLSettings.AppendChild(myDOMDoc.CreateElement(myForm))
                            Else
                                formNode = nXMLSettings.Item(myForm)
                                ' RemoveAll clears the old child elements and attributes, so the
                                ' entry is rebuilt instead of gaining duplicate Location and Size
                                ' nodes.
                                formNode.RemoveAll()
                            End If
                        End If
                    Else
                        Dim nXMLSettings As XmlNode = nXMLSettings_Root.AppendChild(myDOMDoc.CreateElement("ValvoTra_WindowSettings"))
                        formNode = nXMLSettings.AppendChild(myDOMDoc.CreateElement(myForm))
                    End If
                End If
            Else
                ' With no settings file yet, the whole root, window-settings and form chain is
                ' created here and written by the Save call below.
                Dim existRoot As XmlNode = myDOMDoc.AppendChild(myDOMDoc.CreateElement("ValvoTra_Settings"))
                Dim nXMLSettings As XmlNode = existRoot.AppendChild(myDOMDoc.CreateElement("ValvoTra_WindowSettings"))
                formNode = nXMLSettings.AppendChild(myDOMDoc.CreateElement(myForm))
            End If
            If formNode IsNot Nothing Then
                Dim locNode As XmlNode = formNode.AppendChild(myDOMDoc.CreateElement("Location"))
                locNode.AppendChild(myDOMDoc.CreateElement("X")).InnerText = myBounds.X.ToString
                locNode.AppendChild(myDOMDoc.CreateElement("Y")).InnerText = myBounds.Y.ToString
                Dim sizeNode As XmlNode = formNode.AppendChild(myDOMDoc.CreateElement("Size"))
                sizeNode.AppendChild(myDOMDoc.CreateElement("Width")).InnerText = myBounds.Width.ToString
                sizeNode.AppendChild(myDOMDoc.CreateElement("Height")).InnerText = myBounds.Height.ToString
                formNode.AppendChild(myDOMDoc.CreateElement("WindowState")).InnerText = frm.WindowState.ToString
            End If


            myDOMDoc.Save(m_sConfigFile)
        Catch iAcE As UnauthorizedAccessException
            WriteToErrorLog(iAcE.ToString)
            MsgBox(Language.GetString("*AccessErrorSettings"), MsgBoxStyle.Exclamation)
        Catch iEx As Exception
            WriteToErrorLog(iEx.ToString)
            MsgBox(Language.GetString("*UnknownErrorSettings"), MsgBoxStyle.Exclamation)
        End Try
    End Sub
    ''' <summary>Rules loading Form Position</summary>
    ''' <remarks>Use SaveFormState() to save the position before in the form_closing - event.</remarks>
    Public Sub LoadFormState(ByVal frm As Form, Optional ByVal options As String = "")

        If frm Is Nothing Then Exit Sub
        Try
            Dim m_sConfigFile As String
            If SysPath.EndsWith(System.IO.Path.DirectorySeparatorChar) Then
                m_sConfigFile = SysPath & "VSettings.xml"
            Else
                m_sConfigFile = SysPath & "\" & "VSettings.xml"
            End If

            If IO.File.Exists(m_sConfigFile) Then
                Dim myDOMDoc As New XmlDocument()
                myDOMDoc.XmlResolver = Nothing
                myDOMDoc.Load(m_sConfigFile)
                Dim nXMLSettings_Root As XmlNode = myDOMDoc.Item("ValvoTra_Settings")
                If nXMLSettings_Root IsNot Nothing Then
                    If nXMLSettings_Root.Item("ValvoTra_WindowSettings") IsNot Nothing Then
                        Dim nXMLSettings As XmlNode = nXMLSettings_Root.Item("ValvoTra_WindowSettings")
                        ' The options-qualified entry is only searched for after an entry under
                        ' the plain form name has been found.
                        If nXMLSettings.Item(frm.Name) IsNot Nothing Then
                            Dim formNode As XmlNode
                            If options IsNot Nothing AndAlso options <> String.Empty Then
                                formNode = nXMLSettings.Item(frm.Name & "_" & options)
                            Else
                                formNode = nXMLSettings.Item(frm.Name)
                            End If
                            If formNode IsNot Nothing Then
                                If TypeOf formNode Is XmlNode Then
                                    If formNode.Item("Location") IsNot Nothing Then
                                        ' Convert.ToInt32 throws on non-numeric text; the
                                        ' exception is caught below, and any values already
                                        ' applied stay in place.
                                        If formNode.Item("Location").Item("X") IsNot Nothing Then frm.Left = Convert.ToInt32(formNode.Item("Location").Item("X").InnerText)
                                        If formNode.Item("Location").Item("Y") IsNot Nothing Then frm.Top = Convert.ToInt32(formNode.Item("Location").Item("Y").InnerText)
                                        ' Only the restored top-left corner is tested: a saved X
                                        ' of 3000 on a single screen 1920 pixels wide moves the
                                        ' form to the primary working area's top-left.
                                        If Not IsWindowOnAnyDesktop(frm.Left, frm.Top) Then
                                            frm.Left = System.Windows.Forms.Screen.PrimaryScreen.WorkingArea.Left
                                            frm.Top = System.Windows.Forms.Screen.PrimaryScreen.WorkingArea.Top
                                        End If
                                    End If
                                    If formNode.Item("Size") IsNot Nothing Then
                                        ' The size is applied after the position check, so a very
                                        ' large saved size is not tested against the screens.
                                        If formNode.Item("Size").Item("Width") IsNot Nothing Then frm.Width = Convert.ToInt32(formNode.Item("Size").Item("Width").InnerText)
                                        If formNode.Item("Size").Item("Height") IsNot Nothing Then frm.Height = Convert.ToInt32(formNode.Item("Size").Item("Height").InnerText)
                                    End If
                                    If formNode.Item("WindowState") IsNot Nothing Then
                                        ' The stored text is compared with the enum names
                                        ' "Maximized", "Minimized" and "Normal"; any other text
                                        ' leaves the current state unchanged.
                                        If formNode.Item("WindowState").InnerText = FormWindowState.Maximized.ToString Then
                                            frm.WindowState = FormWindowState.Maximized
                                        ElseIf formNode.Item("WindowState").InnerText = FormWindowState.Minimized.ToString Then
                                            frm.WindowState = FormWindowState.Minimized
                                        ElseIf formNode.Item("WindowState").InnerText = FormWindowState.Normal.ToString Then
                                            frm.WindowState = FormWindowState.Normal
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        Catch iAcE As UnauthorizedAccessException
            ' Failures here are only logged, with no message, so a damaged settings file just
            ' leaves the form at its default bounds.
            WriteToErrorLog(iAcE.ToString)
        Catch iEx As Exception
            WriteToErrorLog(iEx.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Returns True when x and y both lie in the working area of the same screen. The right and
    ''' bottom edges are excluded: with X=0 and Width=1920, x from 0 to 1919 is
    ''' accepted.
    ''' </summary>
    Public Function IsWindowOnAnyDesktop(ByVal x As Integer, ByVal y As Integer) As Boolean
        Dim sreenX_ok As Boolean = False
        Dim sreenY_ok As Boolean = False
        For Each Screen As System.Windows.Forms.Screen In System.Windows.Forms.Screen.AllScreens
            ' The flags are reset for each screen, so both tests must pass on the same screen: x
            ' inside one monitor and y inside another gives False.
            sreenX_ok = False
            sreenY_ok = False
            If x >= Screen.WorkingArea.X.ToString Then
                If x < Screen.WorkingArea.X + Screen.WorkingArea.Width Then
                    sreenX_ok = True
                End If
            End If
            If y >= Screen.WorkingArea.Y.ToString Then
                If y < Screen.WorkingArea.Y + Screen.WorkingArea.Height Then
                    sreenY_ok = True
                End If
            End If
            ' The loop stops at the first matching screen, so after it the flags describe either
            ' that screen or the last one examined.
            If sreenX_ok And sreenY_ok Then Exit For
        Next Screen
        If sreenX_ok And sreenY_ok Then
            Return True
        Else
            ' Nothing converted to Boolean is False.
            Return Nothing
        End If
    End Function

    Public Sub WriteToErrorLog(ByVal err As String)
        ' Any failure while writing is swallowed, so logging never throws back into the catch
        ' handlers that call it.
        Try
            ' The second argument True appends, so each call adds a block of separator, timestamp,
            ' separator and message to ErrLog.txt in the executable's folder, a different file
            ' from the one this window displays.
            Dim objFile1 As StreamWriter = New StreamWriter(System.IO.Path.Combine(AppPath, "ErrLog.txt"), True)
            objFile1.WriteLine("====================================================")
            objFile1.WriteLine(DateTime.Now.ToString())
            objFile1.WriteLine("====================================================")
            objFile1.Write(err)
            objFile1.WriteLine()
            objFile1.Close()
            objFile1.Dispose()
            objFile1 = Nothing
        Catch ex As Exception
        End Try
    End Sub
    Private Sub ErrorViewer_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' The state is saved without options, so the entry is keyed by the plain form name that
        ' LoadFormState looks up on Load.
        SaveFormState(Me)
    End Sub

    Private Sub ErrorViewer_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        LoadFormState(Me)
    End Sub
End Class
