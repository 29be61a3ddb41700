' Shows a version and information dialog. On load it adds assembly, operating system, free memory
' and main module file details to a label, fills a read-only text box from the project info, loads
' an embedded image, centres itself over fr and positions itself with HWND_TOPMOST. A 100 ms timer
' polls the shared flag glbEingabeDialogeSchliessen, which the constructor clears, so other code
' can close the dialog; the Closed handler stops and disposes that timer. Clicking the info image
' shows product and licence text, and clicking the second image asks for a code that can set
' BeendenFlag.
Imports System.IO
Imports System.Reflection

Public Class frmVerInfo
    Inherits System.Windows.Forms.Form

    Dim WithEvents VonAussenSchliessenUeberwachung As New Timer

    Public Sub New()

        MyBase.New()

        'Dieser Aufruf ist für den Windows Form-Designer erforderlich.
        InitializeComponent()
        ' The flag is cleared here so that a close request left over from an earlier dialog does
        ' not close this one on the first timer tick.
        glbEingabeDialogeSchliessen = False

    End Sub

    Private Sub btnSchließen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSchließen.Click
        Me.Close()
    End Sub


    Private Sub frmVerInfo_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp
        If e.KeyCode = Keys.Escape Then
            Me.Close()
        End If
    End Sub

    Private Sub frmVerInfo_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Closed
        ' The timer is stopped before it is disposed, so no further tick can call Close on a form
        ' that is already closed.
        Me.VonAussenSchliessenUeberwachung.Enabled = False
        Me.VonAussenSchliessenUeberwachung.Dispose()
    End Sub

    Private Sub frmVerInfo_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim Directory As String
        If MouseUnsichtbar Then ShowCursor(0)

        Try
            Dim assemblyInst As [Assembly] = [Assembly].GetExecutingAssembly()
            ' Appends to the label's existing designer text rather than replacing it.
            lblVer.Text += " " + assemblyInst.GetName().Version.ToString()
            If System.Environment.OSVersion.Platform = System.PlatformID.WinCE Then
                lblVer.Text += vbCrLf & "WinCE " + System.Environment.OSVersion.Version.ToString()
                Dim strOsVer As String = ""
                ' The OS build is added only when GetValue returns True and the value it returns
                ' is not empty.
                If GetValue("Lannetec GmbH", "Version", strOsVer) Then
                    If strOsVer.Length > 0 Then
                        lblVer.Text += " OsVer:" + strOsVer
                    End If
                End If
            Else
                lblVer.Text += vbCrLf & "Windows " + System.Environment.OSVersion.Version.ToString()
            End If
            Dim strFreeMem As String = ""
            ' A failing memory query is silently ignored, so the file name, project text and image
            ' below are still loaded.
            Try
                GetAvailablePhysicalMemory(strFreeMem)
                lblVer.Text += vbCrLf & "free=" + strFreeMem
            Catch exp As Exception
            End Try 'Ohne Fehlermeldung

            ' Despite its name, Directory holds the full path of the main module file; its last
            ' write time is shown next to its file name.
            Directory = System.Reflection.Assembly.GetExecutingAssembly().GetModules()(0).FullyQualifiedName
            lblVer.Text &= vbCrLf & Path.GetFileName(Directory)
            Dim lastD As DateTime = File.GetLastWriteTime(Directory)
            lblVer.Text &= "    " + lastD.ToShortDateString + " " + lastD.ToShortTimeString


            TextBox1.WordWrap = False

            ' Falls back to m_ProjectFile when the project description is empty or only
            ' whitespace.
            If Projekt.Info_Bezeichnung.Trim.Length = 0 Then
                TextBox1.Text = m_ProjectFile & vbCrLf
            Else
                TextBox1.Text = Projekt.Info_Bezeichnung & vbCrLf
            End If
            TextBox1.Text &= "(" & Projekt.Info_Datum & ")" & vbCrLf
            TextBox1.Text &= Projekt.Info_Firma & vbCrLf
            TextBox1.Text &= Projekt.Info_Sitz & vbCrLf
            TextBox1.Text &= Projekt.Info_Name & vbCrLf
            ' Disabled so the project text cannot be edited.
            TextBox1.Enabled = False
            ' Image Resource aus jeweiligen Assembly holen

            ' grab the assembly for this app and the image resource...
            Dim assy As Assembly = Assembly.GetExecutingAssembly()
            ' The resource name must match the embedded resource exactly; otherwise creating the
            ' Bitmap fails, and the outer Catch skips the image without a message.
            Dim st As Stream = assy.GetManifestResourceStream("CALROZO.SYSTEM_info_32.PNG")

            ' Objekt erstellen
            Dim PicBoxInfo As New Bitmap(st)
            PicInfo.Image = CType(PicBoxInfo, Image)

        Catch exp As Exception
        End Try
        ' Runs outside the Try, so the dialog is centred even if loading failed. Example: fr.Left
        ' 0, fr.Width 800, Me.Width 400 gives Left = 0 + CInt(400 / 2) = 200.
        Me.Location = New Point(fr.Left + CInt((fr.Width - Me.Width) / 2), fr.Top + CInt((fr.Height - Me.Height) / 2))
        SetActiveWindowPos(ModAPIWrapper.GetHwnd(Me), HWND_TOPMOST, Me.Left, Me.Top, 0, 0, 67)
        ' 100 Millisekunden
        Me.VonAussenSchliessenUeberwachung.Interval = 100
        'Timer aktivieren
        Me.VonAussenSchliessenUeberwachung.Enabled = True


    End Sub


    Private Sub PictureBox1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PicInfo.MouseDown
        Dim sText As String
        Dim v As Integer
        Try
            System.GC.Collect()
        Catch exp As Exception
        End Try 'Ohne Fehlermeldung
        ' The message starts with localized text 22, then the product name, then an edition chosen
        ' from v.
        sText = sLocale(22)
        v = 10
        v = v * 4
        ' 10 * 4 / 40 - 1 is 0, so v is simply the integer from SerComportType's string form. For
        ' example, "2" gives " Kompakt RT", and 5 gives " Offline RT (5)".
        v = CInt(v / 40) - 1 + CInt(SerComportType.ToString)

        sText &= ModGlobal.ProductName
        Select Case v
            Case 1
                sText &= " Kompakt Plus RT"
            Case 2
                sText &= " Kompakt RT"
            Case 3
                sText &= " Kompakt UL RT"
            Case Else
                sText &= " Offline RT (" & v.ToString & ")"
        End Select
        sText &= vbCrLf
        Try

            ' If gStrName is Nothing, no licence line is added. If it is empty, "Demo" is added.
            ' Otherwise localized text 23 is followed by the non-empty name and address parts,
            ' each separated by ", ".
            If Not [Global].gStrName Is Nothing Then
                If [Global].gStrName.Length = 0 Then
                    sText &= "Demo"
                Else
                    sText &= sLocale(23) & vbCrLf
                    ' The value "OEM" is replaced by a fixed device text instead of being shown as
                    ' a name.
                    If [Global].gStrName = "OEM" Then
                        sText &= "for VTP-ICxx "
                    Else
                        If [Global].gStrName.Length > 0 Then
                            sText &= [Global].gStrName & ", "
                        End If
                    End If
                    If Not [Global].gStrAnschrift Is Nothing Then
                        If [Global].gStrAnschrift.Length > 0 Then
                            sText &= [Global].gStrAnschrift & ", "
                        End If
                    End If
                    If Not [Global].gStrPLZ Is Nothing Then
                        If [Global].gStrPLZ.Length > 0 Then
                            sText &= [Global].gStrPLZ & ", "
                        End If
                    End If
                    If Not [Global].gStrOrt Is Nothing Then
                        If [Global].gStrOrt.Length > 0 Then
                            sText &= [Global].gStrOrt
                        End If
                    End If
                End If
            End If
        Catch
        End Try
        MsgBox(sText)
    End Sub

    Private Sub PictureBox2_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox2.MouseDown
        Dim f As frmAlpha = New frmAlpha("", 10, True)
        f.Top = 1
        f.Left = 1
        If f.ShowDialog() = Windows.Forms.DialogResult.OK Then
            If Not f.Zeichenfolge Is Nothing Then
                If f.Zeichenfolge.Length > 0 Then
                    ' The entered text is compared in lower case against two fixed strings, so
                    ' case does not matter. Any other input, or a cancelled dialog, leaves
                    ' BeendenFlag unchanged.
                    If LCase(f.Zeichenfolge) = "01esabv" OrElse LCase(f.Zeichenfolge) = "11esabv" Then
                        BeendenFlag = True
                    End If

                End If
            End If
        End If
        ' The dialog is disposed explicitly because a form shown with ShowDialog is not disposed
        ' when it closes.
        f.Dispose()
        f = Nothing
    End Sub

    Private Sub Timer1_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        ' Brings the dialog to the front again on each Timer1 tick.
        Me.BringToFront()
    End Sub
    ''' <summary>
    ''' Schliessen des Dialoges, wenn von Winsock eine Kontaktabfrage (Uebertragung des Tagesendes)
    ''' oder ein Heartbeat von aussen gekommen ist
    ''' </summary>
    ''' <param name="sender">Objekt</param>
    ''' <param name="e">EventArgs</param>
    Private Sub VonAussenSchliessenUeberwachung_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles VonAussenSchliessenUeberwachung.Tick
        ' Checks the flag every 100 ms. The timer is disabled first so that Close is not reached
        ' again by a later tick.
        If glbEingabeDialogeSchliessen Then
            Me.VonAussenSchliessenUeberwachung.Enabled = False

            Me.Close()
        End If
    End Sub
End Class
