' Exposes script-callable operations for the nested class CVOK, which implements two interface
' variants with the same members. The operations cover user handling, logging, starting programs,
' database reports, media fields, screen hardcopies, line printing, field and info texts, and the
' message window. Most entry points follow one pattern. When ScriptEngine_Threaded or Projekt.FB
' is set, the matching DG_ worker runs on the form fr's thread: BeginInvoke queues it without
' waiting, while Invoke waits where a result is needed. Otherwise the worker is called directly.
' DG_HardCopy and HandlePrintPage share the captured bitmap m_Hardcopy, and the screen-side entry
' points set Bildwechsel.ScriptAktiv before queuing.
Partial Public Class SCRIPTHost
    Partial Public Class CVOK
        Implements ScriptingInterfaces.Lannetec.IVOK, FB_Interfaces.Lannetec.IVOK

#Region "User"

#Region "DefUser"
        ''' <summary>
        ''' Replaces the current user with the entry at index UserNR in the user administration. If
        ''' the lookup throws, the assignment never happens and the previous current user stays in
        ''' place.
        ''' </summary>
        Public Sub DefUser(ByVal UserNR As Integer) Implements ScriptingInterfaces.Lannetec.IVOK.DefUser, FB_Interfaces.Lannetec.IVOK.DefUser
            Try

                [Global].BenutzerVerwaltung.Akt_Benutzer = [Global].BenutzerVerwaltung(UserNR)

            Catch ex As System.Exception


            End Try
        End Sub
#End Region

#Region "AktUserAddr"
        Public Sub AktUserAdr(ByVal VDFGruppe As Integer, ByVal VDFPV As Integer) Implements ScriptingInterfaces.Lannetec.IVOK.AktUserAdr, FB_Interfaces.Lannetec.IVOK.AktUserAdr
            Try
                ' Group and process-variable numbers go straight to the user administration, and
                ' any exception is dropped so the calling script keeps running.
                [Global].BenutzerVerwaltung.AktUserAdr(VDFGruppe, VDFPV)
            Catch
            End Try
        End Sub
#End Region

#Region "SaveUserLogin/LogoutBlock"
        ''' <summary>
        ''' Returns Convert.ToInt32(True), which is 1, when the save succeeds and 0 when it throws,
        ''' so a script can test the result as a number.
        ''' </summary>
        Public Function SaveUserLogin(ByVal status As Integer, ByVal Zeit As Integer) As Integer Implements ScriptingInterfaces.Lannetec.IVOK.SaveUserLogin, FB_Interfaces.Lannetec.IVOK.SaveUserLogin
            Try
                [Global].BenutzerVerwaltung.SaveUserLogin(status, Zeit)
                SaveUserLogin = System.Convert.ToInt32(True)
            Catch
                SaveUserLogin = System.Convert.ToInt32(False)
            End Try
        End Function
#End Region

#Region "ReadUserName"
        Public Function ReadUserName(ByVal UserNo As Integer) As String Implements ScriptingInterfaces.Lannetec.IVOK.ReadUserName, FB_Interfaces.Lannetec.IVOK.ReadUserName
            Try

                ' Maps script user numbers to lookups: 0 gives the current user, 1 to 128 index
                ' the user list directly, and 129 gives entry 0. For example, ReadUserName(129)
                ' returns the name stored at index 0, while ReadUserName(130) or ReadUserName(-1)
                ' returns an empty string.
                Select Case UserNo
                    Case 0
                        Return [Global].BenutzerVerwaltung.Akt_Benutzer.Benutzername
                    Case 1 To 128
                        Return [Global].BenutzerVerwaltung(UserNo).Benutzername
                    Case 129
                        Return [Global].BenutzerVerwaltung(0).Benutzername
                    Case Else
                        Return String.Empty
                End Select

            Catch
                ' Lookup failures also end here, for example when no current user is set and
                ' Benutzername is read on Nothing, so callers always get a string.
                Return String.Empty
            End Try
        End Function
#End Region

#Region "WriteLOGRow"
        Public Sub WriteLOGRow(ByVal Text As String) Implements ScriptingInterfaces.Lannetec.IVOK.WriteLogRow, FB_Interfaces.Lannetec.IVOK.WriteLogRow
            Try
                ' Each comma becomes Chr(255) before logging, so "a,b" reaches SysLog as "a",
                ' Chr(255), "b" and the passed text contains no commas.
                Text = Replace(Text, ",", Chr(255))
                ' Logged under code 90 with the current user's name. If there is no current user,
                ' the exception is swallowed and nothing is logged.
                Call SysLog(90, Text, 0, 0, [Global].BenutzerVerwaltung.Akt_Benutzer.Benutzername, "", "", "")
            Catch ex As System.Exception

            End Try
        End Sub

#End Region

#Region "AppRunEnd"
        Public Sub AppRunEnd(ByVal vaAufruf As String) Implements ScriptingInterfaces.Lannetec.IVOK.AppRunEnd, FB_Interfaces.Lannetec.IVOK.AppRunEnd
            Try
                ' AppRun catches its own errors, so a failed start does not stop the next line.
                ' BeendenFlag is therefore set even when the program could not be started.
                AppRun(vaAufruf)
                BeendenFlag = True 'Programm wird beendet
            Catch
            End Try
        End Sub
#End Region

#Region "AppRun"
        Public Sub AppRun(ByVal vaAufruf As String) Implements ScriptingInterfaces.Lannetec.IVOK.AppRun, FB_Interfaces.Lannetec.IVOK.AppRun
            Try
                ' On failure, the call string is attached to the DebugMeldung text so the failing
                ' call can be identified.
                glbAufruf(vaAufruf)
            Catch ex As System.Exception
                DebugMeldung("error Script AppRun:" & vaAufruf, 0)
            End Try
        End Sub
#End Region

#End Region

#Region "DBReport"
        Public Sub CallDBRep(ByVal SegNR As Integer, ByVal DBName As String, ByVal Reporttyp As Integer) Implements ScriptingInterfaces.Lannetec.IVOK.CallDBRep, FB_Interfaces.Lannetec.IVOK.CallDBRep
            ' With a threaded script engine or Projekt.FB, the report forms are created on fr's
            ' thread through BeginInvoke and the script continues at once. Otherwise they are
            ' built synchronously on the calling thread.
            If ScriptEngine_Threaded OrElse Projekt.FB Then
                fr.BeginInvoke(New DG_TYPE_CallDBRep(AddressOf DG_CallDBRep), New Object() {SegNR, DBName, Reporttyp})
            Else
                DG_CallDBRep(SegNR, DBName, Reporttyp)
            End If
        End Sub

        ''' <summary>
        ''' Reporttyp 0 and 2 open a text report (name-related or date-related), and 1 and 3 open a
        ''' diagram (name-related or date-related). Any other value does nothing. For example,
        ''' Reporttyp 3 with SegNR 5 sets DiagrammHelper to the date-related view with segment 5,
        ''' then shows a new diagram form.
        ''' </summary>
        Public Sub DG_CallDBRep(ByVal SegNR As Integer, ByVal DBName As String, ByVal Reporttyp As Integer)
            Dim ReportForm As FrmTxtReport
            Dim DiagrammForm As frmDiaGramm
            Select Case Reporttyp
                Case 0, 2
                    ' The text report is configured on its own instance, and Go runs before Show,
                    ' so the form is prepared before it appears.
                    ReportForm = New FrmTxtReport
                    ReportForm.Ordner = Projekt.Protok6
                    If Reporttyp = 0 Then ReportForm.frmTxtReportTextViewtyp = FrmTxtReport.TextViewTypEnum.DBReportTabelle_NamensBezogen
                    If Reporttyp = 2 Then ReportForm.frmTxtReportTextViewtyp = FrmTxtReport.TextViewTypEnum.DBReportTabelle_DatumsBezogen
                    ReportForm.Segment = SegNR
                    ReportForm.Go()
                    ReportForm.Show()
                Case 1, 3
                    ' The diagram settings go to DiagrammHelper instead of the form instance, and
                    ' they are assigned before the form is constructed.
                    DiagrammHelper.Protokollpfad = Projekt.Protok6
                    If Reporttyp = 1 Then DiagrammHelper.frmDiagrammTextViewtyp = DiagrammHelper.TextViewTypEnum.DBReportTabelle_NamensBezogen
                    If Reporttyp = 3 Then DiagrammHelper.frmDiagrammTextViewtyp = DiagrammHelper.TextViewTypEnum.DBReportTabelle_DatumsBezogen
                    DiagrammHelper.Segment = SegNR
                    DiagrammForm = New frmDiaGramm
                    DiagrammForm.Show()
            End Select
        End Sub
#End Region

#Region "Debug Meldung auf dem Debug Schreiben"
        Sub eMsgbox(ByVal MelBoMeld As String)
            ' The arguments give title "Debug" and one "ok" button. The expression 0 - 1 evaluates
            ' to -1, the same value as the next argument.
            Meldefenster("Debug", MelBoMeld, "ok", "", "", 1, 0 - 1, -1, 4)
        End Sub
#End Region

#Region "Media"

#Region "Mediaexecute"
        Public Sub Mediaexecute(ByVal FeldNR As Integer, ByVal Befehl As String) Implements ScriptingInterfaces.Lannetec.IVOK.Mediaexecute, FB_Interfaces.Lannetec.IVOK.Mediaexecute
            If ScriptEngine_Threaded OrElse Projekt.FB Then
                ' ScriptAktiv is set only on the queued path; the direct call leaves it unchanged.
                Bildwechsel.ScriptAktiv = True
                fr.BeginInvoke(New DG_TYPE_Mediaexecute(AddressOf DG_Mediaexecute), New Object() {FeldNR, Befehl})
            Else
                DG_Mediaexecute(FeldNR, Befehl)
            End If
        End Sub

        Sub DG_Mediaexecute(ByVal FeldNR As Integer, ByVal Befehl As String)
            Dim Element As CSteuerelement
            ' Only the direct children of fr are searched, so a field nested inside a container
            ' control is not found.
            For Each ctrl As Control In fr.Controls
                If TypeOf ctrl Is CSteuerelement Then
                    Element = CType(ctrl, CSteuerelement)
                    ' A non-media control with the matching field number does not end the loop.
                    ' The search stops only at the first media field with that number.
                    If Element.Feldnummer = FeldNR Then
                        If TypeOf ctrl Is CMediaFeld Then
                            Dim fed As CMediaFeld = CType(ctrl, CMediaFeld)
                            Select Case fed.Type
                                ' Image-type media fields ignore the command. All other types take
                                ' Befehl as new data and are invalidated so they repaint.
                                Case CMediaFeld.MediaTypeEnum.Bild
                                Case Else
                                    fed.DatenNeu = Befehl
                                    fed.Invalidate()
                            End Select
                            Exit For
                        End If
                    End If
                End If
            Next
        End Sub
#End Region
#End Region

#Region "Hardcopy"
        Public Sub Hardcopy(Optional ByVal X As Integer = 0, Optional ByVal Y As Integer = 0, Optional ByVal Breite As Integer = -1, Optional ByVal Höhe As Integer = -1) Implements ScriptingInterfaces.Lannetec.IVOK.HardCopy, FB_Interfaces.Lannetec.IVOK.HardCopy
            If ScriptEngine_Threaded OrElse Projekt.FB Then
                Bildwechsel.ScriptAktiv = True
                fr.BeginInvoke(New DG_TYPE_Hardcopy(AddressOf DG_HardCopy), New Object() {X, Y, Breite, Höhe})
            Else
                DG_HardCopy(X, Y, Breite, Höhe)
            End If
        End Sub

        ''' <summary>
        ''' Holds the most recent capture between DG_HardCopy and the PrintPage handler. Each
        ''' hardcopy replaces it.
        ''' </summary>
        Private m_Hardcopy As Bitmap

        ''' <summary>
        ''' Bildschirmkopie des Bildausschnitts X, Y, Breite, Höhe (-1: bis zum Rand) auf dem Drucker
        ''' printer_Hardcopy ("Default": der Standarddrucker).
        ''' </summary>
        Public Sub DG_HardCopy(Optional ByVal X As Integer = 0, Optional ByVal Y As Integer = 0, Optional ByVal Breite As Integer = -1, Optional ByVal Höhe As Integer = -1)
            Try
                ' A width or height of -1 (or any negative value) means "up to the client edge".
                ' For example, with a client width of 800 and X = 100, the width becomes 700.
                If Breite < 0 Then Breite = fr.ClientSize.Width - X
                If Höhe < 0 Then Höhe = fr.ClientSize.Height - Y
                ' If the area is empty or lies beyond the client edge, the width or height becomes
                ' 0 or negative. The Bitmap constructor then throws, and the error is logged under
                ' code 98.
                m_Hardcopy = New Bitmap(Breite, Höhe)
                Using g As Graphics = Graphics.FromImage(m_Hardcopy)
                    ' Client coordinates are converted to screen coordinates. CopyFromScreen takes
                    ' the pixels actually on screen, so windows overlapping the form are captured
                    ' as well.
                    g.CopyFromScreen(fr.PointToScreen(New Point(X, Y)), Point.Empty, m_Hardcopy.Size)
                End Using
                Using Printer As New System.Drawing.Printing.PrintDocument
                    Printer.DocumentName = "Hardcopy " & fr.BildIndex.ToString
                    ' With "Default", the PrintDocument keeps the system's default printer.
                    If printer_Hardcopy <> "Default" Then Printer.PrinterSettings.PrinterName = printer_Hardcopy
                    ' The handler is attached to a fresh PrintDocument on every call. Print runs
                    ' synchronously and raises PrintPage, and the Using block disposes the
                    ' document afterwards.
                    AddHandler Printer.PrintPage, AddressOf HandlePrintPage
                    Printer.Print()
                End Using
            Catch ex As Exception
                SysLog(98, "HARDCOPY: " & ex.Message)
            End Try
        End Sub

        ''' <summary>
        ''' Die Kopie kommt im Seitenverhältnis in die Ränder der Seite.
        ''' </summary>
        Private Sub HandlePrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)
            ' The smaller of the two ratios keeps the aspect ratio within the margins. For
            ' example, with margins of 650×900 and an image of 800×600, the ratios are 0.8125 and
            ' 1.5. The factor is 0.8125, and the drawn size is 650×488 (487.5 rounds to even).
            Dim faktor As Double = Math.Min(e.MarginBounds.Width / m_Hardcopy.Width, e.MarginBounds.Height / m_Hardcopy.Height)
            ' The image is anchored at the top-left of the margin area and can be scaled up when
            ' it is smaller than the margins. No further pages are requested, so a single page is
            ' printed.
            e.Graphics.DrawImage(m_Hardcopy, e.MarginBounds.X, e.MarginBounds.Y, CInt(m_Hardcopy.Width * faktor), CInt(m_Hardcopy.Height * faktor))
        End Sub
#End Region

#Region "HardcopyToFile "
        Sub HardcopyToFile(ByVal Filename1 As String, Optional ByVal X As Integer = 0, Optional ByVal Y As Integer = 0, Optional ByVal Breite As Integer = -1, Optional ByVal Höhe As Integer = -1) Implements ScriptingInterfaces.Lannetec.IVOK.HardcopyToFile, FB_Interfaces.Lannetec.IVOK.HardcopyToFile
            ' File name and area are forwarded unchanged, using the same threading choice as the
            ' printed hardcopy.
            If ScriptEngine_Threaded OrElse Projekt.FB Then
                Bildwechsel.ScriptAktiv = True
                fr.BeginInvoke(New DG_TYPE_HardcopyToFile(AddressOf DG_HardcopyToFile), New Object() {Filename1, X, Y, Breite, Höhe})
            Else
                DG_HardcopyToFile(Filename1, X, Y, Breite, Höhe)
            End If
        End Sub

        Public Sub DG_HardcopyToFile(ByVal Filename1 As String, Optional ByVal X As Integer = 0, Optional ByVal Y As Integer = 0, Optional ByVal Breite As Integer = -1, Optional ByVal Höhe As Integer = -1)

        End Sub
#End Region

#Region "Printer Functions"

#Region "RPrint"
        Public Function RPrint(ByVal MText As String, ByVal LPTNR As Integer) As Integer Implements ScriptingInterfaces.Lannetec.IVOK.RPrint, FB_Interfaces.Lannetec.IVOK.RPrint
            Try
                ' A negative number selects DruckeZeile with the absolute value as text, so -2
                ' becomes "2". Zero or a positive number writes raw text to the port name "LPT"
                ' followed by the number, so 1 becomes "LPT1".
                If LPTNR < 0 Then
                    DruckeZeile(MText, (LPTNR * -1).ToString)
                Else
                    Dim Pseudofister = "LPT" & LPTNR.ToString
                    WriteRaw(Pseudofister, MText)
                End If
                ' Returns 1 on success. Any exception, including the overflow from negating
                ' Integer.MinValue, returns 0.
                RPrint = 1
            Catch ex As Exception
                Dim Fehler$ = ex.Message
                RPrint = 0
            End Try
        End Function
#End Region

#Region "IOPortRead"
        Public Function IOPortRead(ByVal IOPort As Integer) As Integer Implements ScriptingInterfaces.Lannetec.IVOK.IOPortRead, FB_Interfaces.Lannetec.IVOK.IOPortRead
        End Function
#End Region

#Region "IOPortWrite"
        Public Sub IOPortWrite(ByVal IOPort As Integer, ByVal Data As Integer) Implements ScriptingInterfaces.Lannetec.IVOK.IOPortWrite, FB_Interfaces.Lannetec.IVOK.IOPortWrite
        End Sub
#End Region

#Region "PrinterStatus"
        Public Function PrinterStatus(ByVal LPTNR As Integer) As Integer Implements ScriptingInterfaces.Lannetec.IVOK.PrinterStatus, FB_Interfaces.Lannetec.IVOK.PrinterStatus
            ' Returns 0 for every port number.
            PrinterStatus = 0
        End Function
#End Region

#End Region

#Region "Sonstige Funktionen"

#Region "StartHtml"
        Public Sub StartHtml(ByVal Gruppe As Integer, Optional ByVal PV As Integer = 0) Implements ScriptingInterfaces.Lannetec.IVOK.StartHtml, FB_Interfaces.Lannetec.IVOK.StartHtml
        End Sub
#End Region

#Region "StartDircheck"
        Public Function StartDircheck() As Integer Implements ScriptingInterfaces.Lannetec.IVOK.StartDircheck, FB_Interfaces.Lannetec.IVOK.StartDircheck
        End Function
#End Region

#Region "UserLogoff"
        Public Sub UserLogoff(Optional ByVal Username As String = "") Implements ScriptingInterfaces.Lannetec.IVOK.UserLogoff, FB_Interfaces.Lannetec.IVOK.UserLogoff
            Try
                ' An omitted name passes an empty string to LogOff, and errors from LogOff are
                ' ignored.
                BenutzerVerwaltung.LogOff(Username)
            Catch
            End Try
        End Sub
#End Region

#Region "ReadFText"
        Public Function ReadFText(ByVal vaTIndex As Integer) As String Implements ScriptingInterfaces.Lannetec.IVOK.ReadFText, FB_Interfaces.Lannetec.IVOK.ReadFText
            Try
                ' The language index is passed one higher than Projekt.AktuelleSprache, so
                ' language 0 reads column 1. Any failure yields an empty string.
                ReadFText = GetFieldtext(vaTIndex, Projekt.AktuelleSprache + 1)
            Catch ex As Exception
                ReadFText = ""
            End Try
        End Function
#End Region

#Region "WriteFText"
        Public Sub WriteFText(ByVal vaTIndex As Integer, ByVal vaText As String) Implements ScriptingInterfaces.Lannetec.IVOK.WriteFText, FB_Interfaces.Lannetec.IVOK.WriteFText
            Try
                ' Both change flags are set only after SetFieldtext returns. A throwing write
                ' leaves them untouched.
                SetFieldtext(vaTIndex, Projekt.AktuelleSprache + 1, vaText)
                glb_FeldÄnderung_durchScripte = True
                glb_FeldTextÄnderung_durchScripte = True
            Catch ex As Exception
                Dim Fehler$ = ex.ToString
                Fehler$ = Fehler$
            End Try
        End Sub
#End Region

#Region "ReadInfoText"
        Public Function ReadInfoText(ByVal vaTIndex As Integer) As String Implements ScriptingInterfaces.Lannetec.IVOK.ReadIText, FB_Interfaces.Lannetec.IVOK.ReadIText
            Try
                ' Uses the same language offset of one as the field texts. Failures return an
                ' empty string.
                ReadInfoText = GetInfotext(vaTIndex, Projekt.AktuelleSprache + 1)
            Catch ex As Exception
                ReadInfoText = ""
            End Try
        End Function
#End Region

#Region "WriteInfoText"
        Public Sub WriteInfoText(ByVal vaTIndex As Integer, ByVal vaText As String) Implements ScriptingInterfaces.Lannetec.IVOK.WriteIText, FB_Interfaces.Lannetec.IVOK.WriteIText
            Try
                SetInfotext(vaTIndex, Projekt.AktuelleSprache + 1, vaText)
                ' Only a successful write sets the info-text change flag.
                glb_InfoTextÄnderung_durchScripte = True
            Catch
            End Try
        End Sub
#End Region

#Region "Meldefenster"
        Public Sub Meldefenster(ByVal MelBoTitel As String, ByVal MelBoMeld As String, ByVal MelBoTxtB1 As String, ByVal MelBoTxtB2 As String, ByVal MelBoTxtB3 As String, ByVal MelBoFu As Integer,
                                ByVal MelBoPVGR As Integer, ByVal MelBoPVNR As Integer, ByVal MelBoSymb As Integer) Implements ScriptingInterfaces.Lannetec.IVOK.Meldefenster, FB_Interfaces.Lannetec.IVOK.Meldefenster

            Try
                ' Unlike the other entry points, this one always queues through BeginInvoke,
                ' whatever the threading mode. It returns before the box is shown, and eMsgbox
                ' also goes through this path.
                fr.BeginInvoke(New DG_TYPE_Meldefenster(AddressOf DG_Meldefenster), New Object() {MelBoTitel, MelBoMeld, MelBoTxtB1, MelBoTxtB2, MelBoTxtB3, MelBoFu, MelBoPVGR, MelBoPVNR, MelBoSymb})
            Catch ex As System.Exception

            End Try
        End Sub

        Public Sub DG_Meldefenster(ByVal MelBoTitel As String, ByVal MelBoMeld As String, ByVal MelBoTxtB1 As String, ByVal MelBoTxtB2 As String, ByVal MelBoTxtB3 As String, ByVal MelBoFu As Integer, ByVal MelBoPVGR As Integer, ByVal MelBoPVNR As Integer, ByVal MelBoSymb As Integer)
            Try
                ScriptMeldeBox.MeldeFenster(MelBoTitel, MelBoMeld, MelBoTxtB1, MelBoTxtB2, MelBoTxtB3, MelBoFu, MelBoPVGR, MelBoPVNR, MelBoSymb)
            Catch ex As System.Exception

            End Try
        End Sub
#End Region

#Region "Meldefenster Close"
        Public Sub MeldefensterClose() Implements ScriptingInterfaces.Lannetec.IVOK.MeldefensterClose, FB_Interfaces.Lannetec.IVOK.MeldefensterClose
            Try
                ' Closing follows the usual threading choice. The queued close runs only after
                ' earlier queued calls such as a pending Meldefenster.
                If ScriptEngine_Threaded OrElse Projekt.FB Then
                    fr.BeginInvoke(New DG_TYPE_MeldefensterClose(AddressOf DG_MeldefensterClose))
                Else
                    DG_MeldefensterClose()
                End If
            Catch
            End Try
        End Sub

        Public Sub DG_MeldefensterClose()
            Try
                ' Closing is attempted only while the message box is visible, so closing twice or
                ' with no box open does nothing.
                If ScriptMeldeBox.Visible Then
                    ScriptMeldeBox.MeldeFensterClose()
                End If
            Catch
            End Try
        End Sub
#End Region

#End Region

#Region "SchriftDrucken"

        Public Function PrintText(ByVal Datei As String, Optional ByVal TextHand As String = "", Optional ByVal Drucker As String = "system", Optional ByVal Fontname As String = "Courier New", Optional ByVal Fontsize As Integer = 12) As Integer Implements ScriptingInterfaces.Lannetec.IVOK.PrintText, FB_Interfaces.Lannetec.IVOK.PrintText
            If ScriptEngine_Threaded OrElse Projekt.FB Then
                Bildwechsel.ScriptAktiv = True
                ' Invoke blocks the script until the worker returns. The Object result is
                ' converted with ToInt16 and then widened to the Integer return value.
                Return System.Convert.ToInt16(fr.Invoke(New DG_TYPE_PrintText(AddressOf DG_PrintText), New Object() {Datei, TextHand, Drucker, Fontname, Fontsize}))
            Else
                Return DG_PrintText(Datei, TextHand, Drucker, Fontname, Fontsize)
            End If
        End Function

        Public Function DG_PrintText(ByVal Datei As String, Optional ByVal TextHand As String = "", Optional ByVal Drucker As String = "system", Optional ByVal Fontname As String = "Courier New", Optional ByVal Fontsize As Integer = 12) As Integer
        End Function
#End Region

#Region "BildDrucken"
        Sub PrintDocument(ByVal BildNummer As Integer, Optional ByVal Drucker As String = "", Optional ByVal Druckerparameter As String = "") Implements ScriptingInterfaces.Lannetec.IVOK.PrintDocument, FB_Interfaces.Lannetec.IVOK.PrintDocument
            If ScriptEngine_Threaded OrElse Projekt.FB Then
                Bildwechsel.ScriptAktiv = True
                ' The picture number and printer arguments are queued without waiting, so the
                ' script continues before printing starts.
                fr.BeginInvoke(New DG_TYPE_PrintDocument(AddressOf DG_PrintDocument), New Object() {BildNummer, Drucker, Druckerparameter})
            Else
                DG_PrintDocument(BildNummer, Drucker, Druckerparameter)
            End If
        End Sub

        Public Sub DG_PrintDocument(ByVal BildNummer As Integer, Optional ByVal Drucker As String = "", Optional ByVal Druckerparameter As String = "")
        End Sub
#End Region

#Region "TabGetSelection"
        Public Sub TabGetSelection(ByVal FeldNR As Integer, ByRef X1 As Integer, ByRef Y1 As Integer, ByRef X2 As Integer, ByRef Y2 As Integer) Implements ScriptingInterfaces.Lannetec.IVOK.TabGetSelection, FB_Interfaces.Lannetec.IVOK.TabGetSelection
            Dim Bereich As Rectangle
            If ScriptEngine_Threaded OrElse Projekt.FB Then
                Bildwechsel.ScriptAktiv = True
                ' Invoke waits so the selection is available before the output parameters are
                ' filled.
                Bereich = fr.Invoke(New DG_TYPE_TabGetSelection(AddressOf DG_TabGetSelection), New Object() {FeldNR})
            Else
                Bereich = DG_TabGetSelection(FeldNR)
            End If
            ' The rectangle is split field by field: X2 and Y2 receive Width and Height, whatever
            ' the worker stored there.
            X1 = Bereich.X
            Y1 = Bereich.Y
            X2 = Bereich.Width
            Y2 = Bereich.Height
        End Sub

        Public Function DG_TabGetSelection(ByVal FeldNR As Integer) As Rectangle

        End Function
#End Region

#Region "TabAutoformat"
        Public Sub TabAutoFormat(ByVal vaFeldNr As Integer, Optional ByVal Column As Integer = -1) Implements ScriptingInterfaces.Lannetec.IVOK.TabAutoFormat, FB_Interfaces.Lannetec.IVOK.TabAutoFormat
            If ScriptEngine_Threaded OrElse Projekt.FB Then
                Bildwechsel.ScriptAktiv = True
                ' Invoke makes the script wait until the formatting call has finished on fr's
                ' thread.
                fr.Invoke(New DG_TYPE_TabAutoFormat(AddressOf DG_TabAutoFormat), New Object() {vaFeldNr, Column})
            Else
                DG_TabAutoFormat(vaFeldNr, Column)
            End If
        End Sub

        Public Sub DG_TabAutoFormat(ByVal vaFeldNr As Integer, Optional ByVal Column As Integer = -1)
            ' An unknown field number yields Nothing, and the method returns without doing
            ' anything. The default Column of -1 is passed through unchanged.
            Dim vaTableObj As CTabelle = GetTabByFieldNr(vaFeldNr)
            If vaTableObj Is Nothing Then
                Exit Sub
            End If
            Try
            Catch
            End Try
        End Sub
#End Region

    End Class
End Class
