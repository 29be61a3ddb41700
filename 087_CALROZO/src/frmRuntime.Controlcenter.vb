' Handles operator calls from runtime screen elements: text and database reports, external program
' calls, button clicks and ASCII string input. Each handler records the active input field, checks
' the element's password level when password management is on, logs through SysLog and reports the
' input through EingabeErfolgt. The report paths share the DBREPORT_Verriegelung flag, so only one
' report viewer is open at a time. OnDBReport stores the call string in DBREPORT_Thread_Aufruf,
' which DBREPORT_Bearbeiten later parses either directly or on a worker thread. ASCII input reads
' the current text from a process variable or array cache, offers an entry or file dialog, pads
' the result to the variable's byte width and writes it back.
Option Strict Off
Option Explicit On
Imports System
Imports System.Threading
Imports System.Drawing
Imports System.Windows.Forms
Imports VB = Microsoft.VisualBasic

Imports System.IO
Imports FirebirdSql.Data.FirebirdClient
Imports Utility

Partial Public Class frmRuntime
	Inherits System.Windows.Forms.Form

#Region "Controlcenter"

	''' <summary>
	''' Shows the message protocol or the system log. It prefers the external TextView.exe and falls
	''' back to the built-in FrmTxtReport on Windows CE or when no executable is found. The call
	''' text selects the content: "meldeprotokoll"/"m" or "log-datei"/"l", in any case.
	''' </summary>
	Private Sub OnTextReport(ByVal auf As CAufruf)
		' Set only once this call has taken the report lock, so the Catch block releases the lock
		' only when it was taken here and never a lock held by another report.
		Dim bVerriegelt As Boolean = False
		Try

			Dim aufruf As String = auf.Aufruf
			Me.AktuellesEingabeFeld = auf.Feldnummer
			Dim bFallBack As Boolean = False
			If System.Environment.OSVersion.Platform = PlatformID.WinCE Then
				bFallBack = True
			Else
                'TEXTVIEW
                Dim TextViewPath As String = ModGlobal.visampfad & "TextView.exe"
                ' TextView.exe is looked up in visampfad first, then in the application path.
                If Not IO.File.Exists(TextViewPath) Then
                    TextViewPath = m_appPath & "TextView.exe"
                End If
                If Not (IO.File.Exists(TextViewPath) = False) Then
                    ' The executable path is quoted so that paths with spaces stay one argument.
                    ' With an unknown call text, no arguments are appended and the viewer starts
                    ' with its bare path.
                    Dim runFile As String = """" & TextViewPath & """"
                    Dim MeldeOrdner As String
                    Select Case aufruf.ToLower
                        Case "meldeprotokoll", "m"
                            MeldeOrdner = ModGlobal.Projekt.Meldeordner.Trim
                            ' A trailing backslash is removed before the folder is passed. For
                            ' example, "D:\Mel\" becomes "D:\Mel", and the command line ends with
                            ' " /DOTNET D:\Mel +MEL".
                            If VB.Right(MeldeOrdner, 1) = "\" Then MeldeOrdner = VB.Left(MeldeOrdner, MeldeOrdner.Length - 1)
                            runFile = runFile & " /DOTNET " + MeldeOrdner + " +MEL"
                        Case "log-datei", "l"
                            MeldeOrdner = ModGlobal.Projekt.LOG_Kat.Trim
                            If VB.Right(MeldeOrdner, 1) = "\" Then MeldeOrdner = VB.Left(MeldeOrdner, MeldeOrdner.Length - 1)
                            runFile = runFile & " " + MeldeOrdner + " +VLO"
                        Case Else
                    End Select
                    ProzessStarten(TextViewPath, runFile)
                    ' After starting the external viewer the method returns at once, so neither
                    ' SysLog nor EingabeErfolgt runs on this path.
                    Exit Sub
                End If
                bFallBack = True
            End If

			'KOMPONENTE
			If bFallBack = True Then
				' If another text or database report is already open, the request is dropped
				' without a log entry or input confirmation.
				If DBREPORT_Verriegelung = True Then
					Exit Sub
				End If
				DBREPORT_Verriegelung = True
				bVerriegelt = True
				' The viewer is shown modeless with Show, so this method returns while it is still
				' open. That is why the lock is released by the FormClosed handler and not at the
				' end of the method.
				Dim txtReport As New FrmTxtReport
				Select Case aufruf.ToLower
					Case "meldeprotokoll", "m"
						txtReport.Ordner = ModGlobal.Projekt.Meldeordner
						txtReport.frmTxtReportTextViewtyp = FrmTxtReport.TextViewTypEnum.Meldeprotokoll
					Case "log-datei", "l"
						txtReport.Ordner = ModGlobal.Projekt.LOG_Kat
						txtReport.frmTxtReportTextViewtyp = FrmTxtReport.TextViewTypEnum.SystemLog
					Case Else
						' An unknown call text only produces a message box. The viewer is still
						' opened, without a folder or view type being set.
						MsgBox("uups ?" & vbCrLf & "#" & aufruf & "#")
				End Select
				txtReport.Go()
				' Die Sperre gilt, bis der Text-Report geschlossen wird.
				AddHandler txtReport.FormClosed, Sub() DBREPORT_Verriegelung = False
				txtReport.Show()
			End If
			SysLog(2, "TXT-REPORT CALL", m_iBildIndex, 0, "", "", "", "")
			EingabeErfolgt(auf.Feldnummer)

		Catch ex As Exception
			If bVerriegelt Then DBREPORT_Verriegelung = False
			MsgBox("error aufruf txtreport !" & vbCrLf & ex.ToString)
		End Try
	End Sub

	''' <summary>
	''' Takes the report lock and runs DBREPORT_Bearbeiten. On small screens with a client width of
	''' 320 or less it runs directly on the calling thread. Otherwise it runs on a new thread with
	''' AboveNormal priority, and the caller returns at once.
	''' </summary>
	Private Sub ThreadedDBReport()
		' While the lock is set, further report requests return without doing anything. The lock
		' is set here, set again inside DBREPORT_Bearbeiten and cleared there when the report ends.
		If DBREPORT_Verriegelung = True Then
			Exit Sub
		End If
		DBREPORT_Verriegelung = True
		If Me.ClientSize.Width <= 320 Then
			DBREPORT_Bearbeiten()
		Else
			DBREPORT_Thread = New Thread(AddressOf DBREPORT_Bearbeiten)
			DBREPORT_Thread.Priority = ThreadPriority.AboveNormal
			DBREPORT_Thread.Start()
		End If
	End Sub

	''' <summary>
	''' Parses DBREPORT_Thread_Aufruf and opens a table report for "/T" or a diagram for "/D". "A=D"
	''' selects a date-based view and "A=U" a name-based view; the remaining text must be the
	''' segment number. For example, "/TA=U/S=5" loses "/T", then "A=U", then "/S=", leaving "5" for
	''' CInt. The Finally block clears the lock whether the dialog closed normally or the parsing
	''' failed.
	''' </summary>
	Private Sub DBREPORT_Bearbeiten()
		DBREPORT_Verriegelung = True
		Try
		Dim auf As String = DBREPORT_Thread_Aufruf
		If InStr(1, auf, "/T") > 0 Then
			Dim txtReport As New FrmTxtReport
			txtReport.Ordner = ModGlobal.Projekt.Protok6
			' Removing "/T" also lets the later "/" removal strip every slash. A call that
			' contains both "/T" and "/D" therefore opens only the table report, because "/D" is
			' gone before it is tested.
			auf = Replace(auf, "/T", "")
			txtReport.frmTxtReportTextViewtyp = FrmTxtReport.TextViewTypEnum.DBReportTabelle_DatumsBezogen
			If InStr(1, auf, "A=D") > 0 Then
				txtReport.frmTxtReportTextViewtyp = FrmTxtReport.TextViewTypEnum.DBReportTabelle_DatumsBezogen
				auf = Replace(auf, "A=D", "")
			End If
			If InStr(1, auf, "A=U") > 0 Then
				txtReport.frmTxtReportTextViewtyp = FrmTxtReport.TextViewTypEnum.DBReportTabelle_NamensBezogen
				auf = Replace(auf, "A=U", "")
			End If
			If InStr(1, auf, "/S=") > 0 Then
				auf = Replace(auf, "/S=", "")
			End If
			If InStr(1, auf, "/") > 0 Then
				auf = Replace(auf, "/", "")
			End If
			' Any text left over besides the digits, such as an unknown option, makes CInt throw.
			' The Catch block shows the error and the report is not opened.
			txtReport.Segment = CInt(auf)
			txtReport.Go()
			txtReport.ShowDialog()
		End If

		If InStr(1, auf, "/D") > 0 Then
			DiagrammHelper.Protokollpfad = ModGlobal.Projekt.Protok6
			auf = Replace(auf, "/D", "")
			' Date-based is the default. If both "A=U" and "A=D" are present, "A=D" is tested last
			' and wins, because it overwrites the earlier choice.
			DiagrammHelper.frmDiagrammTextViewtyp = DiagrammHelper.TextViewTypEnum.DBReportTabelle_DatumsBezogen
			If InStr(1, auf, "A=U") > 0 Then
				DiagrammHelper.frmDiagrammTextViewtyp = DiagrammHelper.TextViewTypEnum.DBReportTabelle_NamensBezogen
				auf = Replace(auf, "A=U", "")
			End If
			If InStr(1, auf, "A=D") > 0 Then
				DiagrammHelper.frmDiagrammTextViewtyp = DiagrammHelper.TextViewTypEnum.DBReportTabelle_DatumsBezogen
				auf = Replace(auf, "A=D", "")
			End If
			If InStr(1, auf, "/S=") > 0 Then
				auf = Replace(auf, "/S=", "")
			End If
			If InStr(1, auf, "/") > 0 Then
				auf = Replace(auf, "/", "")
			End If
			' The diagram form reads its settings from the shared DiagrammHelper fields, so these
			' fields must be set before frmDiaGramm is created.
			DiagrammHelper.Segment = CInt(auf)
			Dim diagramm As New frmDiaGramm
			diagramm.ShowDialog()
			diagramm = Nothing
		End If

		Catch ex As Exception
			MsgBox("error aufruf dbreport !" & vbCrLf & ex.ToString)
		Finally
			DBREPORT_Verriegelung = False
		End Try

    End Sub
    ''' <summary>
    ''' Entry point for a database report request from a screen element. It checks the password,
    ''' hands the call text to ThreadedDBReport, and keeps ModGlobal.FehlerStehtAnVeriegelung
    ''' unchanged across the call.
    ''' </summary>
    Private Sub OnDBReport(ByVal auf As CAufruf)
        lastActivity = Date.Now
        Dim bMerkeStehtAnVeriegelung As Boolean = ModGlobal.FehlerStehtAnVeriegelung
        Try
            Dim aufruf As String = auf.Aufruf
            Me.AktuellesEingabeFeld = auf.Feldnummer
            ' The permission is checked only when the element has a password level above zero and
            ' project password management is set to 1. A refused permission returns silently.
            If auf.Passwort > 0 And ModGlobal.Projekt.PasswortVerwaltung = 1 Then
                If Not BerechtigungVorhanden(auf.Passwort) Then
                    Exit Sub
                End If
            End If
            ' The call string is replaced only while no report is running. This keeps an active
            ' report's parameters intact, and ThreadedDBReport then ignores the new request.
            If DBREPORT_Verriegelung = False Then DBREPORT_Thread_Aufruf = aufruf
            ThreadedDBReport()
            ModGlobal.FehlerStehtAnVeriegelung = bMerkeStehtAnVeriegelung
        Catch ex As Exception
            ModGlobal.FehlerStehtAnVeriegelung = bMerkeStehtAnVeriegelung
            MsgBox("error aufruf dbreport !" & vbCrLf & ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Runs a program call through glbAufruf after the permission check. It logs the call and
    ''' confirms the input first, so both happen even if glbAufruf then fails.
    ''' </summary>
    Private Sub OnProgrammAufruf(ByVal auf As CAufruf)
        Dim strProgramm As String = auf.Aufruf
        Try

            If auf.Passwort > 0 And ModGlobal.Projekt.PasswortVerwaltung = 1 Then
                If Not BerechtigungVorhanden(auf.Passwort) Then
                    Exit Sub
                End If
            End If
            Me.AktuellesEingabeFeld = auf.Feldnummer
            SysLog(2, "PRG CALL " & strProgramm, m_iBildIndex, auf.Feldnummer, auf.Feldname, "", "", "")
            EingabeErfolgt(auf.Feldnummer)
            glbAufruf(strProgramm)
        Catch ex As Exception
            'WIRD im Live-Systen nicht angezeigt:
            Dim meldung As String = ""
            meldung = ex.ToString
            ' A failure is passed only to DebugMeldung together with the call text. The exception
            ' text is kept in a local variable and is not used further.
            Call DebugMeldung("error Call: " + strProgramm, 0)
        End Try
    End Sub
#End Region

    ''' <summary>
    ''' Handles a button click. For password-protected buttons, a login time below 1 is first set to
    ''' 60, and then the permission is checked. The click is logged and confirmed only if the
    ''' permission is granted.
    ''' </summary>
    Public Sub TasterClick(ByVal sender As Object, ByVal e As System.EventArgs)

        Dim aTaster As CTaster
        aTaster = CType(sender, CTaster)
        If aTaster.Passwort > 0 And ModGlobal.Projekt.PasswortVerwaltung = 1 Then
            If BenutzerVerwaltung.UserLoginTime < 1 Then BenutzerVerwaltung.UserLoginTime = 60
            If Not BerechtigungVorhanden(aTaster.Passwort) Then
                Exit Sub
            End If
        End If
        ' The same sender is cast to its base element type to read the field number and name for
        ' the log.
        Dim objObjekt As CSteuerelement = CType(sender, CSteuerelement)
        SysLog(2, "TASTER CLICK", m_iBildIndex, objObjekt.Feldnummer, objObjekt.Feldname, "", "", "")
        lastActivity = Date.Now
        EingabeErfolgt(aTaster.Feldnummer)

    End Sub
    ''' <summary>
    ''' Lets the operator edit an ASCII string variable. It reads the current text, picks a dialog
    ''' from AnzeigeModus (0 or 1 for free text entry, 2 to 17 for recipe file selection, 18 to 33
    ''' for protocol file selection), pads the result and writes it back. KeyStateTimer is off while
    ''' a dialog is open and is switched on again at the end.
    ''' </summary>
    Public Sub OnASCII_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' The desktop position is temporarily set to this form's position. The restore at the
        ' end also runs if an exception occurs.
        Dim d As Integer = glb_DesktopX
        Dim f As Integer = glb_DesktopY
        Try

            glb_DesktopX = Me.Left
            glb_DesktopY = Me.Top

            If ModGlobal.MouseUnsichtbar Then
                ShowCursor(0)
            End If

            Dim objAsciiZeichenkette As CASCIIZeichenkette
            objAsciiZeichenkette = CType(sender, CASCIIZeichenkette)

            ' A touch can raise two clicks. When TouchClicked is already set, this click is the
            ' repeat: all three touch flags are reset and the click is ignored.
            If objAsciiZeichenkette.TouchClicked Then
                objAsciiZeichenkette.TouchClicked = False
                objAsciiZeichenkette.TouchDownHandled = False
                objAsciiZeichenkette.TouchUpHandled = False
                Exit Sub
            End If
            ' After a handled touch-up, TouchClicked is set so that the next click event for the
            ' same touch is ignored.
            If objAsciiZeichenkette.TouchUpHandled Then
                objAsciiZeichenkette.TouchClicked = True
            End If


            AktuellesEingabeFeld = objAsciiZeichenkette.Feldnummer
            If objAsciiZeichenkette.Passwort > 0 And ModGlobal.Projekt.PasswortVerwaltung = 1 Then
                If Not BerechtigungVorhanden(objAsciiZeichenkette.Passwort) Then
                    Exit Sub
                End If
            End If
            KeyStateTimer.Enabled = False

            Dim ARRAY_Mode As Boolean = False
            Dim htKey As String
            Dim objContent As ht_ARRAY_Content_Structure

            ' Variable type code 8 means the text is held in the array cache ht_ARRAY, not read
            ' through LeseASCII.
            If VDF(CType(sender, CASCIIZeichenkette).PVADResse.GR, CType(sender, CASCIIZeichenkette).PVADResse.PV).VariablenTyp = 8 Then
                ARRAY_Mode = True
            End If

            Dim strOldText As String = ""
            If ARRAY_Mode Then
                ' The cache key is the group and variable number, each as three digits. For
                ' example, GR 3 and PV 12 give "003012".
                htKey = Format(objAsciiZeichenkette.PVADResse.GR, "000") & Format(objAsciiZeichenkette.PVADResse.PV, "000")
                If ht_ARRAY.ContainsKey(htKey) Then
                    objContent = New ht_ARRAY_Content_Structure
                    objContent = CType(ht_ARRAY(htKey), ht_ARRAY_Content_Structure)

                    Dim indexOfEntry As Integer = 0
                    Dim intWert As Integer = 0
                    Dim intWerteBreite As Integer
                    Dim bBuffer() As Byte = New Byte(2) {}

                    indexOfEntry = objAsciiZeichenkette.ArrayItem
                    ' Each 16-bit array word holds two characters, so this is the index of the
                    ' last word. For example, BitAnzahl 64 gives 64 \ 16 - 1 = 3, so words 0 to 3
                    ' are read, which gives 8 characters.
                    intWerteBreite = objAsciiZeichenkette.PVADResse.BitAnzahl \ 16 - 1

                    Dim intASC1 As Char
                    Dim intASC2 As Char

                    Dim nI As Integer
                    Dim iKopplung As Integer
                    Dim intKoppelVariablenTyp As Int16

                    For nI = 0 To intWerteBreite
                        indexOfEntry = objAsciiZeichenkette.ArrayItem + nI
                        ' Indexes past the end of the array are clamped to the last entry, so a
                        ' short array repeats its last word instead of throwing.
                        If indexOfEntry > objContent.INT_ARRAY.Length - 1 Then
                            indexOfEntry = objContent.INT_ARRAY.Length - 1
                        End If
                        intWert = 0

                        intWert = objContent.INT_ARRAY(indexOfEntry)
                        ' Only bytes 0 and 1, the low and high byte of the word, are used. Zero
                        ' bytes are shown as spaces.
                        bBuffer = BitConverter.GetBytes(intWert)
                        intASC1 = Chr(bBuffer(0))
                        If bBuffer(0) = 0 Then
                            intASC1 = " "c
                        End If
                        intASC2 = Chr(bBuffer(1))
                        If bBuffer(1) = 0 Then
                            intASC2 = " "c
                        End If

                        iKopplung = VDF(CType(sender, CASCIIZeichenkette).PVADResse.GR, CType(sender, CASCIIZeichenkette).PVADResse.PV).Kopplung
                        If iKopplung > 0 Then
                            ' For coupled channel types 57 and 78 the two bytes are swapped.
                            ' Without the swap the high byte is appended before the low byte; with
                            ' it the low byte comes first.
                            intKoppelVariablenTyp = Projekt.KanalBackup(iKopplung - 1, 0)
                            Select Case intKoppelVariablenTyp
                                Case 57, 78
                                    Dim temp As Char = intASC1
                                    intASC1 = intASC2
                                    intASC2 = temp
                            End Select
                        End If

                        If intASC1 <> ChrW(0) Then strOldText = strOldText & intASC2
                        If intASC2 <> ChrW(0) Then strOldText = strOldText & intASC1
                    Next
                Else
                    ' Without a cache entry there is nothing to edit. The desktop position and the
                    ' timer are restored before returning.
                    glb_DesktopX = d
                    glb_DesktopY = f
                    KeyStateTimer.Enabled = True
                    Exit Sub
                End If
            Else
                strOldText = LeseASCII(objAsciiZeichenkette.PVADResse, -1, True)
            End If

            ' Recipe modes fall back to plain text entry when the project has no recipes, and
            ' protocol modes fall back when it has no protocols. This fallback changes
            ' AnzeigeModus on the element itself, so it stays in place for later clicks.
            If objAsciiZeichenkette.AnzeigeModus >= 2 AndAlso objAsciiZeichenkette.AnzeigeModus <= 17 Then
                If Projekt.Rezept = 0 Then
                    objAsciiZeichenkette.AnzeigeModus = 0
                End If
            ElseIf objAsciiZeichenkette.AnzeigeModus >= 18 AndAlso objAsciiZeichenkette.AnzeigeModus <= 33 Then
                If Projekt.Proto = 0 Then
                    objAsciiZeichenkette.AnzeigeModus = 0
                End If
            End If

            Select Case objAsciiZeichenkette.AnzeigeModus
                Case 0
                    ' The second argument is the maximum length in characters, taken as one
                    ' character per byte, for example 80 bits give 10 characters.
                    Dim frmAl As New frmAlpha(strOldText, CInt(objAsciiZeichenkette.PVADResse.BitAnzahl / 8))
                    If frmAl.ShowDialog() = DialogResult.OK Then
                        Dim Item As CSteuerelement = CType(sender, CSteuerelement)
                        EingabeErfolgt(objAsciiZeichenkette.Feldnummer)

                        Dim iKopplung As Integer = VDF(CType(sender, CASCIIZeichenkette).PVADResse.GR, CType(sender, CASCIIZeichenkette).PVADResse.PV).Kopplung
                        If iKopplung <> 0 Then
                            Dim iKoppelVariablenTyp As Integer
                            iKoppelVariablenTyp = Projekt.Kanal(iKopplung - 1, 0)
                            If iKoppelVariablenTyp = 78 Then
                                ' For coupled channel type 78 the entry is padded with null
                                ' characters. Otherwise it is padded with spaces and cut to the
                                ' byte width, so "ABC" in a 10-byte variable becomes "ABC"
                                ' followed by seven spaces.
                                frmAl.Zeichenfolge = frmAl.Zeichenfolge.PadRight(CInt(objAsciiZeichenkette.PVADResse.BitAnzahl / 8), vbNullChar)
                            Else
                                frmAl.Zeichenfolge = VB.Left(frmAl.Zeichenfolge & VB.Space(CInt(objAsciiZeichenkette.PVADResse.BitAnzahl / 8)), CInt(objAsciiZeichenkette.PVADResse.BitAnzahl / 8))
                            End If
                        Else
                            frmAl.Zeichenfolge = VB.Left(frmAl.Zeichenfolge & VB.Space(CInt(objAsciiZeichenkette.PVADResse.BitAnzahl / 8)), CInt(objAsciiZeichenkette.PVADResse.BitAnzahl / 8))
                        End If
                        SysLog(2, "ASCII INPUT", m_iBildIndex, Item.Feldnummer, Item.Feldname, strOldText, frmAl.Zeichenfolge, "")
                        If ARRAY_Mode Then
                            ' Array variables are written at the element's array item, and plain
                            ' variables with index -1.
                            SchreibeASCII(frmAl.Zeichenfolge, objAsciiZeichenkette.PVADResse, objAsciiZeichenkette.ArrayItem)
                        Else
                            SchreibeASCII(frmAl.Zeichenfolge, objAsciiZeichenkette.PVADResse, -1)
                        End If
                    End If
                    frmAl.Dispose()
                    frmAl = Nothing
                Case 1
                    ' Mode 1 opens frmAlpha with an extra True flag. Its result is always padded
                    ' with spaces, whatever the coupled channel type.
                    Dim frmAl As New frmAlpha(strOldText, CInt(objAsciiZeichenkette.PVADResse.BitAnzahl / 8), True)
                    If frmAl.ShowDialog() = DialogResult.OK Then
                        Dim Item As CSteuerelement = CType(sender, CSteuerelement)
                        EingabeErfolgt(objAsciiZeichenkette.Feldnummer)
                        frmAl.Zeichenfolge = VB.Left(frmAl.Zeichenfolge & VB.Space(CInt(objAsciiZeichenkette.PVADResse.BitAnzahl / 8)), CInt(objAsciiZeichenkette.PVADResse.BitAnzahl / 8))
                        SysLog(2, "ASCII INPUT", m_iBildIndex, Item.Feldnummer, Item.Feldname, strOldText, frmAl.Zeichenfolge, "")
                        If ARRAY_Mode Then
                            SchreibeASCII(frmAl.Zeichenfolge, objAsciiZeichenkette.PVADResse, objAsciiZeichenkette.ArrayItem)
                        Else
                            SchreibeASCII(frmAl.Zeichenfolge, objAsciiZeichenkette.PVADResse, -1)
                        End If
                    End If
                    frmAl.Dispose()
                    frmAl = Nothing
                Case 2 To 17
                    If Projekt.Rezept = 0 Then
                        Exit Sub
                    End If
                    ' Modes 2 to 17 map to recipe numbers 0 to 15.
                    Dim iRez As Integer = objAsciiZeichenkette.AnzeigeModus - 2
                    Dim strPfad As String = ""
                    If Projekt.RezeptOrdner.Length > 0 Then
                        Dim pfad As String = Projekt.RezeptOrdner
                        If VB.Right(pfad, 1) = System.IO.Path.DirectorySeparatorChar.ToString Then
                            pfad = VB.Left(pfad, pfad.Length - 1)
                        End If
                        ' Takes the last folder name of the recipe path as the starting selection.
                        ' For example, "C:\Data\Rezepte\" is trimmed to "C:\Data\Rezepte", and the
                        ' backward scan stops at the last separator, giving "Rezepte".
                        For n As Integer = pfad.Length To 1 Step -1
                            If VB.Mid(pfad, n, 1) = System.IO.Path.DirectorySeparatorChar.ToString Then
                                strPfad = VB.Right(pfad, pfad.Length - n)
                                Exit For
                            End If
                        Next
                    End If

                    Dim h As Integer = 0
                    Dim b As Integer = 0
                    ' Offsets that centre a 320 by 240 dialog on the desktop. For example, an 800
                    ' by 480 desktop gives b = 240 and h = 120.
                    If ModGlobal.glb_DesktopW > 320 Then b = CInt((ModGlobal.glb_DesktopW - 320) / 2)
                    If ModGlobal.glb_DesktopH > 240 Then h = CInt((ModGlobal.glb_DesktopH - 240) / 2)
                    Dim muster As String = ""
                    ' Bit 0 of Protok8(0) chooses database files. Otherwise the pattern uses the
                    ' recipe number as the extension, for example mode 4 gives recipe 2 and the
                    ' pattern "*.R3".
                    If (Projekt.Protok8(0) And 1) <> 0 Then
                        muster = "*.mdb"
                    Else
                        muster = "*.R" & (iRez + 1).ToString
                    End If

                    Dim RezeptAuswahl As New frmDateiAuswahl(Projekt.RezeptOrdner, muster, strPfad, New Point(b, h), (iRez + 1))

                    Dim iDA_Proc As DialogResult = RezeptAuswahl.ShowDialog()
                    If iDA_Proc = System.Windows.Forms.DialogResult.OK Then
                        If RezeptAuswahl.Dateiname.Trim.Length > 0 Then
                            ' Only the file name without folder or extension is stored, padded
                            ' with spaces and cut to the variable's byte width.
                            Dim sRes As String = System.IO.Path.GetFileNameWithoutExtension(RezeptAuswahl.Dateiname)
                            sRes = VB.Left(sRes & VB.Space(CInt(objAsciiZeichenkette.PVADResse.BitAnzahl / 8)), CInt(objAsciiZeichenkette.PVADResse.BitAnzahl / 8))
                            SysLog(2, "ASCII INPUT", m_iBildIndex, objAsciiZeichenkette.Feldnummer, objAsciiZeichenkette.Feldname, strOldText, sRes, "")
                            If ARRAY_Mode Then
                                SchreibeASCII(sRes, objAsciiZeichenkette.PVADResse, objAsciiZeichenkette.ArrayItem)
                            Else
                                SchreibeASCII(sRes, objAsciiZeichenkette.PVADResse, -1)
                            End If
                        End If
                        EingabeErfolgt(objAsciiZeichenkette.Feldnummer)
                    Else
                        ' If file selection is cancelled, the operator can still type the name by
                        ' hand in the text entry dialog, which is padded as in mode 0.
                        Dim frmAl As New frmAlpha(strOldText, CInt(objAsciiZeichenkette.PVADResse.BitAnzahl / 8))
                        If frmAl.ShowDialog() = DialogResult.OK Then
                            Dim Item As CSteuerelement = CType(sender, CSteuerelement)
                            EingabeErfolgt(objAsciiZeichenkette.Feldnummer)

                            Dim iKopplung As Integer = VDF(CType(sender, CASCIIZeichenkette).PVADResse.GR, CType(sender, CASCIIZeichenkette).PVADResse.PV).Kopplung
                            If iKopplung <> 0 Then
                                Dim iKoppelVariablenTyp As Integer
                                iKoppelVariablenTyp = Projekt.Kanal(iKopplung - 1, 0)
                                If iKoppelVariablenTyp = 78 Then
                                    frmAl.Zeichenfolge = frmAl.Zeichenfolge.PadRight(CInt(objAsciiZeichenkette.PVADResse.BitAnzahl / 8), vbNullChar)
                                Else
                                    frmAl.Zeichenfolge = VB.Left(frmAl.Zeichenfolge & VB.Space(CInt(objAsciiZeichenkette.PVADResse.BitAnzahl / 8)), CInt(objAsciiZeichenkette.PVADResse.BitAnzahl / 8))
                                End If
                            Else
                                frmAl.Zeichenfolge = VB.Left(frmAl.Zeichenfolge & VB.Space(CInt(objAsciiZeichenkette.PVADResse.BitAnzahl / 8)), CInt(objAsciiZeichenkette.PVADResse.BitAnzahl / 8))
                            End If
                            SysLog(2, "ASCII INPUT", m_iBildIndex, Item.Feldnummer, Item.Feldname, strOldText, frmAl.Zeichenfolge, "")
                            If ARRAY_Mode Then
                                SchreibeASCII(frmAl.Zeichenfolge, objAsciiZeichenkette.PVADResse, objAsciiZeichenkette.ArrayItem)
                            Else
                                SchreibeASCII(frmAl.Zeichenfolge, objAsciiZeichenkette.PVADResse, -1)
                            End If
                        End If
                        frmAl.Dispose()
                        frmAl = Nothing
                    End If

                Case 18 To 33
                    ' Modes 18 to 33 map to protocol numbers 0 to 15. The pattern is built from
                    ' the protocol number plus one, with bits in Protok5(4) and Protok5(1) adding
                    ' "csv" and "mdb". For example, mode 20 gives "*3.", and then "*3.csv" if bit
                    ' 2 of Protok5(4) is set.
                    Dim iProto As Integer = objAsciiZeichenkette.AnzeigeModus - 18
                    Dim strPfad As String = ""
                    If Projekt.Protok6.Length > 0 Then
                        Dim pfad As String = Projekt.Protok6
                        If VB.Right(pfad, 1) = System.IO.Path.DirectorySeparatorChar.ToString Then
                            pfad = VB.Left(pfad, pfad.Length - 1)
                        End If
                        For n As Integer = pfad.Length To 1 Step -1
                            If VB.Mid(pfad, n, 1) = System.IO.Path.DirectorySeparatorChar.ToString Then
                                strPfad = VB.Right(pfad, pfad.Length - n)
                                Exit For
                            End If
                        Next
                    End If
                    Dim muster As String = ""
                    muster = "*" & (iProto + 1).ToString & "."
                    Dim bitNr As Byte = CByte(iProto)
                    If IsBit16(Projekt.Protok5(4), bitNr) Then muster += "csv"
                    bitNr = CByte(iProto)
                    ' If both bits are set, both extensions are appended one after the other.
                    If IsBit16(Projekt.Protok5(1), bitNr) Then muster += "mdb"

                    Dim ProtokollAuswahl As New frmDateiAuswahl(Projekt.Protok6, muster, strPfad)
                    Dim iDA_Proc As DialogResult
                    iDA_Proc = ProtokollAuswahl.ShowDialog()
                    If iDA_Proc = System.Windows.Forms.DialogResult.OK Then
                        If ProtokollAuswahl.Dateiname.Trim.Length > 0 Then
                            Dim sRes As String = System.IO.Path.GetFileNameWithoutExtension(ProtokollAuswahl.Dateiname)
                            sRes = VB.Left(sRes & VB.Space(CInt(objAsciiZeichenkette.PVADResse.BitAnzahl / 8)), CInt(objAsciiZeichenkette.PVADResse.BitAnzahl / 8))
                            SysLog(2, "ASCII INPUT", m_iBildIndex, objAsciiZeichenkette.Feldnummer, objAsciiZeichenkette.Feldname, strOldText, sRes, "")
                            If ARRAY_Mode Then
                                SchreibeASCII(sRes, objAsciiZeichenkette.PVADResse, objAsciiZeichenkette.ArrayItem)
                            Else
                                SchreibeASCII(sRes, objAsciiZeichenkette.PVADResse, -1)
                            End If
                        End If
                        EingabeErfolgt(objAsciiZeichenkette.Feldnummer)
                    Else
                        Dim frmAl As New frmAlpha(strOldText, CInt(objAsciiZeichenkette.PVADResse.BitAnzahl / 8))
                        If frmAl.ShowDialog() = DialogResult.OK Then
                            Dim Item As CSteuerelement = CType(sender, CSteuerelement)
                            EingabeErfolgt(objAsciiZeichenkette.Feldnummer)

                            Dim iKopplung As Integer = VDF(CType(sender, CASCIIZeichenkette).PVADResse.GR, CType(sender, CASCIIZeichenkette).PVADResse.PV).Kopplung
                            If iKopplung <> 0 Then
                                Dim iKoppelVariablenTyp As Integer
                                iKoppelVariablenTyp = Projekt.Kanal(iKopplung - 1, 0)
                                If iKoppelVariablenTyp = 78 Then
                                    frmAl.Zeichenfolge = frmAl.Zeichenfolge.PadRight(CInt(objAsciiZeichenkette.PVADResse.BitAnzahl / 8), vbNullChar)
                                Else
                                    frmAl.Zeichenfolge = VB.Left(frmAl.Zeichenfolge & VB.Space(CInt(objAsciiZeichenkette.PVADResse.BitAnzahl / 8)), CInt(objAsciiZeichenkette.PVADResse.BitAnzahl / 8))
                                End If
                            Else
                                frmAl.Zeichenfolge = VB.Left(frmAl.Zeichenfolge & VB.Space(CInt(objAsciiZeichenkette.PVADResse.BitAnzahl / 8)), CInt(objAsciiZeichenkette.PVADResse.BitAnzahl / 8))
                            End If
                            SysLog(2, "ASCII INPUT", m_iBildIndex, Item.Feldnummer, Item.Feldname, strOldText, frmAl.Zeichenfolge, "")
                            If ARRAY_Mode Then
                                SchreibeASCII(frmAl.Zeichenfolge, objAsciiZeichenkette.PVADResse, objAsciiZeichenkette.ArrayItem)
                            Else
                                SchreibeASCII(frmAl.Zeichenfolge, objAsciiZeichenkette.PVADResse, -1)
                            End If
                        End If
                        frmAl.Dispose()
                        frmAl = Nothing
                    End If
            End Select
            glb_DesktopX = d
            glb_DesktopY = f
        Catch ex As Exception
            ' On an exception, the saved desktop position is restored here, and the timer is
            ' re-enabled after the Try block.
            glb_DesktopX = d
            glb_DesktopY = f
            MsgBox("error ascii input !" & vbCrLf & ex.Message)
        End Try
        KeyStateTimer.Enabled = True
    End Sub

End Class
