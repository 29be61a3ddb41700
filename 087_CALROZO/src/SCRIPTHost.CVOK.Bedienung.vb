' Implements the script-facing IVOK members of both the ScriptingInterfaces and FB_Interfaces
' contracts on top of the runtime form fr, the shared globals and the user administration: field
' attribute writes, mouse cursor control, picture and status queries, SQL log errors, picture
' changes, bit-driven timers, clipboard access and user rights. Members that touch controls follow
' one pattern: they run directly when the script engine is not threaded and Projekt.FB is 0,
' otherwise they hand their work to a DG_ or DG2_ counterpart on fr's UI thread through Invoke or
' BeginInvoke. Many read-only status values are taken from cScriptVdf at group 999, each at its
' own point number. Most members catch every exception and then return a default value or do
' nothing, so a script sees no error.
Imports Lannetec.Global


Partial Public Class SCRIPTHost

    Partial Public Class CVOK
        Implements ScriptingInterfaces.Lannetec.IVOK
        Implements FB_Interfaces.Lannetec.IVOK


        ''' <summary>
        ''' Scales or offsets one column of a DBReportPro field; the attribute number picks both the
        ''' kind of change and the column, as decoded in DG2_WriteFattr.
        ''' </summary>
        Public Sub WriteFattr(ByVal FeldNR As Integer, ByVal AttribNR As Integer, ByVal Wert As Single) Implements ScriptingInterfaces.Lannetec.IVOK.WriteFattr, FB_Interfaces.Lannetec.IVOK.WriteFattr
            'ScriptEintrag WritePictureFieldAttrib	31.03.08
            'Alarmfeld Offsetwerte bzw Anzeigeskalierung anpassen
            If Not ScriptEngine_Threaded = True AndAlso Projekt.FB = 0 Then
                DG2_WriteFattr(FeldNR, AttribNR, Wert)
            Else
                ' Set before the work is posted, so it is already True while the queued call is
                ' still waiting on the UI thread.
                Bildwechsel.ScriptAktiv = True
                fr.BeginInvoke(New DG2_TYPE_WriteFattr(AddressOf DG2_WriteFattr), New Object() {FeldNR, AttribNR, Wert})
            End If
        End Sub

        ''' <summary>
        ''' Must run on fr's UI thread because it walks fr.Controls and calls methods on the
        ''' controls it finds there.
        ''' </summary>
        Public Sub DG2_WriteFattr(ByVal FeldNR As Integer, ByVal AttribNR As Integer, ByVal Wert As Single)
            Dim sx As CSteuerelement = Nothing
            Dim i As Integer

            Try
                If Not fr Is Nothing AndAlso fr.Controls.Count > 0 Then
                    For Each iCntrl As Control In fr.Controls
                        If TypeOf iCntrl Is CSteuerelement Then
                            sx = CType(iCntrl, CSteuerelement)
                            ' The first CSteuerelement whose Feldnummer matches ends the search,
                            ' even when it is not a DBReportPro or the attribute number is outside
                            ' both ranges, so later controls with the same field number are never
                            ' reached.
                            If sx.Feldnummer = FeldNR Then
                                'OHNE DG
                                Select Case AttribNR
                                    ' Attributes 200 to 209 address offset slots 0 to 9; for
                                    ' example AttribNR 204 with Wert 1.5 becomes SetOffset(4,
                                    ' 1.5).
                                    Case 200 To 209
                                        If TypeOf iCntrl Is DBReportPro Then
                                            Dim db As DBReportPro = CType(iCntrl, DBReportPro)
                                            db.SetOffset(AttribNR - 200, Wert)
                                            db = Nothing
                                        End If
                                    ' Attributes 210 to 219 address factor slots 0 to 9; for
                                    ' example AttribNR 213 becomes SetFactor(3, Wert). Any other
                                    ' AttribNR matches the field but changes nothing.
                                    Case 210 To 219
                                        If TypeOf iCntrl Is DBReportPro Then
                                            Dim db As DBReportPro = CType(iCntrl, DBReportPro)
                                            db.SetFactor(AttribNR - 210, Wert)
                                            db = Nothing
                                        End If
                                End Select
                                Exit For
                            End If
                            sx = Nothing
                        End If
                    Next
                End If
            Catch ex As Exception
                sx = Nothing
            End Try
        End Sub


        ''' <summary>
        ''' Hands the field number straight to the form; an exception, for example while fr is
        ''' Nothing, is swallowed.
        ''' </summary>
        Public Sub SetFieldCurs(ByVal FeldNR As Integer) Implements ScriptingInterfaces.Lannetec.IVOK.SetFieldCurs, FB_Interfaces.Lannetec.IVOK.SetFieldCurs
            Try
                fr.AktuellesEingabeFeld = FeldNR
            Catch ex As Exception

            End Try
        End Sub



        ''' <summary>
        ''' Takes a position relative to the picture and moves the real cursor there, keeping the
        ''' resulting screen position in glbMouseX and glbMouseY.
        ''' </summary>
        Public Sub SetMousepos(ByVal XPos As Integer, ByVal YPos As Integer) Implements ScriptingInterfaces.Lannetec.IVOK.SetMousePos, FB_Interfaces.Lannetec.IVOK.SetMousePos
            Try
                glbMouseX = XPos
                glbMouseY = YPos

                ' SetCursorPos expects screen coordinates, so the form origin is added; with XPos
                ' 100 and fr.Left 20 the cursor goes to x 120.
                glbMouseX = glbMouseX + fr.Left
                glbMouseY = glbMouseY + fr.Top
                ' The status bar offset shifts the picture down inside the form, so it is added to
                ' y as well; GetMousePos subtracts the same offset again.
                If Not fr.m_statusLeisteOffset = 0 Then
                    glbMouseY += fr.m_statusLeisteOffset
                End If

                SetCursorPos(glbMouseX, glbMouseY)
            Catch ex As Exception

            End Try
        End Sub

        ''' <summary>
        ''' Reads the last stored position from glbMouseX and glbMouseY and undoes the shifts for
        ''' scrolling and the status bar, so a script gets picture coordinates back.
        ''' </summary>
        Public Sub GetMousePos(ByRef XPos As Integer, ByRef YPos As Integer, Optional ByRef bm As Integer = 0) Implements ScriptingInterfaces.Lannetec.IVOK.GetMousePos, FB_Interfaces.Lannetec.IVOK.GetMousePos
            Try
                XPos = glbMouseX
                YPos = glbMouseY
                ' bm is the plain sum of the left, right and middle button globals; the individual
                ' buttons are not kept apart here.
                bm = glbMouseBL + glbMouseBR + glbMouseBM


                If Projekt.FensterModus = True Then
                    If fr.AutoScroll = True Then
                        ' AutoScrollPosition is zero or negative in Windows Forms, so multiplying
                        ' it by -1 adds the scrolled distance; with the picture scrolled 50 pixels
                        ' right, a stored x of 30 becomes 80. This happens only in window mode.
                        XPos += fr.AutoScrollPosition.X * -1
                        YPos += fr.AutoScrollPosition.Y * -1
                    End If
                End If

                ' The reverse of the addition in SetMousepos; the stored values in glbMouseX and
                ' glbMouseY are left unchanged.
                If Not fr.m_statusLeisteOffset = 0 Then
                    YPos += -fr.m_statusLeisteOffset
                End If


            Catch ex As Exception

            End Try
        End Sub

        ''' <summary>
        ''' Unlike GetMousePos, these values come from cScriptVdf points 975 to 979 and receive no
        ''' scroll or status bar correction.
        ''' </summary>
        Public Sub GetMousePosAbsolute(ByRef XPos As Integer, ByRef YPos As Integer, ByRef MouseButtonLeft As Integer, ByRef MouseButtonMiddle As Integer, ByRef MouseButtonRight As Integer) Implements ScriptingInterfaces.Lannetec.IVOK.GetMousePosAbsolute, FB_Interfaces.Lannetec.IVOK.GetMousePosAbsolute
            Try
                MouseButtonLeft = cScriptVdf.ReadInt(999, 975)
                MouseButtonMiddle = cScriptVdf.ReadInt(999, 976)
                MouseButtonRight = cScriptVdf.ReadInt(999, 977)
                XPos = cScriptVdf.ReadInt(999, 978)
                YPos = cScriptVdf.ReadInt(999, 979)
            Catch ex As Exception
            End Try
        End Sub

        ''' <summary>
        ''' Passes the coordinates to SetCursorPos without the form or status bar offsets that
        ''' SetMousepos adds, and it does not update glbMouseX or glbMouseY.
        ''' </summary>
        Public Sub SetMousePosAbsolute(ByVal XPos As Integer, ByVal yPos As Integer) Implements ScriptingInterfaces.Lannetec.IVOK.SetMousePosAbsolute, FB_Interfaces.Lannetec.IVOK.SetMousePosAbsolute
            Try
                SetCursorPos(XPos, yPos)
            Catch ex As Exception
            End Try
        End Sub

        ''' <summary>
        ''' The arguments go unchanged to the Win32 mouse_event call, so their meaning follows that
        ''' API.
        ''' </summary>
        Public Sub SetMouseEvent(ByVal dwFlags As Integer, ByVal dx As Integer, ByVal dy As Integer, ByVal cButtons As Integer, ByVal dwExtraInfo As Integer) Implements ScriptingInterfaces.Lannetec.IVOK.SetMouseEvent, FB_Interfaces.Lannetec.IVOK.SetMouseEvent
            Try
                mouse_event(dwFlags, dx, dy, cButtons, dwExtraInfo)
            Catch ex As Exception
            End Try
        End Sub

        ''' <summary>
        ''' Points 981 and 982 give the position; GetPictureDimension uses points 983 and 984 next
        ''' to them.
        ''' </summary>
        Public Sub GetPicturePos(ByRef XPos As Integer, ByRef YPos As Integer) Implements ScriptingInterfaces.Lannetec.IVOK.GetPicturePos, FB_Interfaces.Lannetec.IVOK.GetPicturePos
            Try
                XPos = cScriptVdf.ReadInt(999, 981)
                YPos = cScriptVdf.ReadInt(999, 982)
            Catch ex As Exception
            End Try
        End Sub

        Public Sub GetPictureDimension(ByRef w As Integer, ByRef h As Integer) Implements ScriptingInterfaces.Lannetec.IVOK.GetPictureDimension, FB_Interfaces.Lannetec.IVOK.GetPictureDimension
            Try
                w = cScriptVdf.ReadInt(999, 983)
                h = cScriptVdf.ReadInt(999, 984)
            Catch ex As Exception
            End Try
        End Sub

        ''' <summary>
        ''' Builds a bit mask: 1 for window mode, 2 when point 980 is non-zero, 4 when there is no
        ''' status bar and 8 for the small status bar; window mode with a small status bar gives 9.
        ''' If an exception occurs, the bits gathered so far are returned.
        ''' </summary>
        Public Function GetPictureMode() As Integer Implements ScriptingInterfaces.Lannetec.IVOK.GetPictureMode, FB_Interfaces.Lannetec.IVOK.GetPictureMode
            Dim retVal As Integer
            Try
                If Projekt.FensterModus = True Then
                    retVal = 1
                End If
                If cScriptVdf.ReadInt(999, 980) <> 0 Then
                    retVal += 2
                End If
                If Not Projekt.OhneStatusleiste = 0 Then
                    retVal += 4
                End If
                If Not Projekt.KleineStatusleiste = 0 Then
                    retVal += 8
                End If

            Catch ex As Exception
            End Try
            Return retVal
        End Function

        Public Function GetAlarmStatus() As Integer Implements ScriptingInterfaces.Lannetec.IVOK.GetAlarmStatus, FB_Interfaces.Lannetec.IVOK.GetAlarmStatus
            Return cScriptVdf.ReadInt(999, 985)
        End Function

        Public Function GetUserLoginTime() As Integer Implements ScriptingInterfaces.Lannetec.IVOK.GetUserLoginTime, FB_Interfaces.Lannetec.IVOK.GetUserLoginTime
            Return cScriptVdf.ReadInt(999, 986)
        End Function



        ''' <summary>
        ''' Slot is one-based and is clamped to the stored indices 0 to 15, so Slot 0 reads index 0
        ''' and Slot 20 reads index 15. Without a Protokollierung instance the result is 0.
        ''' </summary>
        Public Function Prot_GetLastSQLErrorNr(ByVal Slot As Integer) As Integer Implements ScriptingInterfaces.Lannetec.IVOK.Prot_GetLastSQLErrorNr, FB_Interfaces.Lannetec.IVOK.Prot_GetLastSQLErrorNr
            Dim n As Integer = Slot - 1
            If n < 0 Then
                n = 0
            End If
            If n > 15 Then
                n = 15
            End If

            If Protokollierung Is Nothing Then
                Return 0
            End If
            Return Protokollierung.GetLastSQLErrorNR(n)
        End Function


        ''' <summary>
        ''' Uses the same clamping of Slot as Prot_GetLastSQLErrorNr and returns an empty string
        ''' when there is no Protokollierung instance.
        ''' </summary>
        Public Function Prot_GetLastSQLErrorString(ByVal Slot As Integer) As String Implements ScriptingInterfaces.Lannetec.IVOK.Prot_GetLastSQLErrorString, FB_Interfaces.Lannetec.IVOK.Prot_GetLastSQLErrorString
            Dim retWert As String = ""
            If Not Protokollierung Is Nothing Then
                Dim n As Integer = Slot - 1
                If n < 0 Then
                    n = 0
                End If
                If n > 15 Then
                    n = 15
                End If

                retWert = Protokollierung.GetLastSQLError(n)
            End If

            Return retWert
        End Function

        Public Sub DG_MovePicture(ByVal PictureNR As Integer, ByVal BName As String, ByVal Bild_Offset_GR As Integer, ByVal Bild_Offset_pv As Integer, ByVal Bild_Offset_array As Integer, ByVal Bild_Offset_station As String, ByVal Bild_Offset_datenbereich As String, ByVal Bild_Offset_Offset As String)
        End Sub


        ''' <summary>
        ''' Unlike the other wrappers, this one always posts asynchronously, whatever the threading
        ''' mode; it returns before the picture change has run.
        ''' </summary>
        Public Sub Changepicture(ByVal BName As String, ByRef Vstatus As Integer) Implements ScriptingInterfaces.Lannetec.IVOK.Changepicture, FB_Interfaces.Lannetec.IVOK.Changepicture
            fr.BeginInvoke(New DG_TYPE_Changepicture(AddressOf DG_Changepicture), New Object() {BName, Vstatus})
        End Sub

        ''' <summary>
        ''' Switches the picture first and then brings dependent controls up to date, because they
        ''' rely on the new picture's controls already being on fr.
        ''' </summary>
        Public Sub DG_Changepicture(ByVal BName As String, ByRef Vstatus As Integer)
            Try
                fr.ChangePicture(BName, Vstatus)

                '20100928 update CFormFarbschalter pictures
                'fix that user reported
                'was fixed in frmRuntime.ChangePicture - fix herein was no complete solution
                'Right hand scale wasn't updated
                Dim cc As Control
                For Each cc In fr.Controls
                    If TypeOf (cc) Is CFormFarbschalter Then
                        ' A CFormFarbschalter is forced to fill again after the switch, otherwise
                        ' its displayed content stays as it was before the switch.
                        CType(cc, CFormFarbschalter).FillForce()
                    End If
                Next

                ' Layer visibility follows LayerSteuerwortWert, and -1 is passed when transparent
                ' backgrounds are adjusted; both steps run after the controls have been refilled.
                fr.AdjustLabelLayerRefreshScript(LayerSteuerwortWert)
                fr.AdjustTransparentBackgroundControls(-1)

                Dim c As Control
                For Each c In fr.Controls
                    ' Each control is invalidated so that it repaints with the new state on the
                    ' next paint cycle.
                    c.Invalidate()
                Next

            Catch ex As Exception
                ' Any failure during the switch or the refresh is reported to the script as
                ' Vstatus 4.
                Vstatus = 4
            End Try
        End Sub

        ''' <summary>
        ''' Timer numbers 0 to 99 are valid; setting Counter to 0 stops a timer, and numbers outside
        ''' that range are ignored.
        ''' </summary>
        Public Sub StopTimer(ByVal TimerNr As Integer) Implements ScriptingInterfaces.Lannetec.IVOK.StopTimer, FB_Interfaces.Lannetec.IVOK.StopTimer
            If (TimerNr > 99) Or (TimerNr < 0) Then
                Exit Sub
            Else
                ScriptTimer(TimerNr).Counter = 0
            End If
        End Sub

        ''' <summary>
        ''' Resets the bit Bit of the process value at GR and PV to its starting state, then arms
        ''' timer TimerNr with that bit address and a due time Zeit milliseconds from now.
        ''' </summary>
        Public Sub StartTimer(ByVal TimerNr As Integer, ByVal Zeit As Integer, ByVal GR As Integer, ByVal PV As Integer, ByVal Bit As Integer, Optional ByVal Inverted As Integer = 0) Implements ScriptingInterfaces.Lannetec.IVOK.StartTimer, FB_Interfaces.Lannetec.IVOK.StartTimer
            'ScriptEintrag StartPVTimer	29.05.08
            Dim TS As DateTime
            Dim a As System.Exception
            Dim n As PVADR
            Dim PVWert As Int16
            Try
                If TimerNr > 1 Then
                End If
                If (TimerNr > 99) Or (TimerNr < 0) Then
                    Exit Sub
                Else
                    ' The counter is cleared before the other arguments are checked, so a call
                    ' with a bad GR, PV or Bit still stops a running timer.
                    ScriptTimer(TimerNr).Counter = 0
                End If

                If Inverted = 0 Then
                    ScriptTimer(TimerNr).Inverted = False
                Else
                    ScriptTimer(TimerNr).Inverted = True
                End If


                If GR < 0 Or GR > 255 Then
                    Exit Sub
                End If
                If PV < 0 Or PV > 255 Then
                    Exit Sub
                End If

                ' These checks keep GR and PV within 0 to 255 and Bit within 0 to 15, which also
                ' keeps Convert.ToByte(Bit) within range.
                If Bit < 0 Or Bit > 15 Then
                    Exit Sub
                End If

                'Reset Timer bit
                PVWert = VDF(GR, PV).Wert

                ' The starting state is 0 for a normal timer and 1 for an inverted one; the 16-bit
                ' word is read, changed in that one bit and written back whole with offset 0.
                If Inverted = 0 Then
                    PVWert = ClearBit16(PVWert, Convert.ToByte(Bit))
                Else
                    PVWert = SetBit16(PVWert, Convert.ToByte(Bit))
                End If

                n.GR = Convert.ToInt16(GR)
                n.PV = Convert.ToInt16(PV)
                n.BitAnzahl = 16
                n.Offset = 0
                Call SchreibePV16(Convert.ToInt16(PVWert), n, -1)
                ' A time below 1 only leaves the timer stopped, after the bit has already been
                ' written.
                If Zeit < 1 Then
                    Call StopTimer(TimerNr)
                Else

                    ScriptTimer(TimerNr).PV.GR = GR
                    ScriptTimer(TimerNr).PV.PV = PV
                    ' Offset holds the bit number, not a word offset; the word itself is given by
                    ' GR and PV.
                    ScriptTimer(TimerNr).PV.Offset = Bit
                    ScriptTimer(TimerNr).PV.BitAnzahl = 16
                    ScriptTimer(TimerNr).isRealTimer = True

                    TS = GetNow()
                    ScriptTimer(TimerNr).Create_TimeStamp = TS
                    'Timerauflösung im 0,1s
                    If Zeit > 10 Then
                        Zeit -= 2
                    End If
                    ScriptTimer(TimerNr).Fire_TimeStamp = TS.AddMilliseconds(Zeit)

                    ScriptTimer(TimerNr).Counter = Zeit

                End If

            Catch ex As Exception
                a = ex
            End Try
        End Sub

        ''' <summary>
        ''' Calls StartTimer with the opposite inversion flag, so a normal pulse sets the bit when
        ''' it starts and an inverted pulse clears it.
        ''' </summary>
        Public Sub PulseTimer(ByVal TimerNr As Integer, ByVal Zeit As Integer, ByVal GR As Integer, ByVal PV As Integer, ByVal Bit As Integer, Optional ByVal Inverted As Integer = 0) Implements ScriptingInterfaces.Lannetec.IVOK.PulseTimer, FB_Interfaces.Lannetec.IVOK.PulseTimer
            Try
                Dim i As Integer
                If Inverted = 0 Then
                    i = 1
                Else
                    i = 0
                End If
                StartTimer(TimerNr, Zeit, GR, PV, Bit, i)
            Catch ex As Exception

            End Try
        End Sub

#Region "Clipb"
        ''' <summary>
        ''' Uses the blocking Invoke because the text has to come back to the script; if this fails,
        ''' an empty string is returned.
        ''' </summary>
        Public Function SClipbGetText() As String Implements ScriptingInterfaces.Lannetec.IVOK.SClipbGetText, FB_Interfaces.Lannetec.IVOK.SClipbGetText
            'ScriptEintrag ClipboardIOSet	17.02.09
            Try
                If Not ScriptEngine_Threaded = True AndAlso Projekt.FB = 0 Then
                    Return DG_SClipbGetText()
                Else
                    Return fr.Invoke(New DG_TYPE_SClipbGetText(AddressOf DG_SClipbGetText)).ToString
                End If
            Catch ex As Exception
            End Try
            Return ""
        End Function

        Public Function DG_SClipbGetText() As String
            Try

                Return GetClipboardText()

            Catch ex As Exception
            End Try
            Return ""
        End Function

        ''' <summary>
        ''' Setting the text uses BeginInvoke, so the clipboard may change only after the script has
        ''' moved on.
        ''' </summary>
        Public Sub SClipbSetText(ByVal Text As String) Implements ScriptingInterfaces.Lannetec.IVOK.SClipbSetText, FB_Interfaces.Lannetec.IVOK.SClipbSetText
            'ScriptEintrag ClipboardIOSet	17.02.09
            Try
                If Not ScriptEngine_Threaded = True AndAlso Projekt.FB = 0 Then
                    Call DG_SClipbSetText(Text)
                Else
                    Dim Ds As DG_TYPE_SClipbSetText = New DG_TYPE_SClipbSetText(AddressOf DG_SClipbSetText)
                    fr.BeginInvoke(Ds, New Object() {Text})
                End If
            Catch ex As Exception
            End Try
        End Sub
        Public Sub DG_SClipbSetText(ByVal Text As String)
            Try
                SetClipboardText(Text)
            Catch ex As Exception
            End Try
        End Sub
#End Region


#Region "User..."

        ''' <summary>
        ''' Logs on without a password. A successful logon is written to SysLog with code 91 and a
        ''' failed one with code 95; Name is not changed here even though it is passed ByRef.
        ''' </summary>
        Public Sub LogOnUserName(ByRef Name As String, Optional ByVal Anmeldezeit As Integer = 32567) Implements ScriptingInterfaces.Lannetec.IVOK.LogOnUserName, FB_Interfaces.Lannetec.IVOK.LogOnUserName
            If BenutzerVerwaltung.AnmeldenOhnePW(Name) Then
                SysLog(91, " ", 0, 0, Name, "", "", "")

                ' The default of 32567 is saved as it is, while 0 means the logon time from
                ' BenutzerVerwaltung.UserLoginTime; both are passed to SaveUserLogin.
                If Anmeldezeit = 0 Then
                    Anmeldezeit = BenutzerVerwaltung.UserLoginTime
                End If

                Call SaveUserLogin(1, Anmeldezeit)
            Else
                SysLog(95, " ", 0, 0, Name, "", "", "")
            End If
        End Sub

        ''' <summary>
        ''' Accepts user numbers 0 to 32 and looks up the name; numbers outside that range are
        ''' ignored without a log entry.
        ''' </summary>
        Public Sub LogOnUserNr(ByRef vaUserNo As Integer, Optional ByVal Anmeldezeit As Integer = 32567) Implements ScriptingInterfaces.Lannetec.IVOK.LogOnUserNR, FB_Interfaces.Lannetec.IVOK.LogOnUserNR
            If vaUserNo > -1 And vaUserNo <= 32 Then
                Dim uN As String = BenutzerVerwaltung(vaUserNo).Benutzername
                If BenutzerVerwaltung.AnmeldenOhnePW(uN) Then
                    SysLog(91, " ", 0, 0, uN, "", "", "")
                    If Anmeldezeit = 0 Then
                        Anmeldezeit = BenutzerVerwaltung.UserLoginTime
                    End If

                    Call SaveUserLogin(1, Anmeldezeit)
                Else
                    SysLog(95, " ", 0, 0, uN, "", "", "")
                End If

            End If
        End Sub

        ''' <summary>
        ''' Right numbers 0 to 32 are valid; the name is stored trimmed, and a Nothing name ends in
        ''' the swallowed exception.
        ''' </summary>
        Public Sub SetRiName(ByVal vaRiNo As Integer, ByVal vaName As String) Implements ScriptingInterfaces.Lannetec.IVOK.SetRiName, FB_Interfaces.Lannetec.IVOK.SetRiName
            Try
                If vaRiNo < 33 And vaRiNo > -1 Then
                    BenutzerVerwaltung.RechteBezeichnungen(vaRiNo) = vaName.Trim
                End If
            Catch ex As Exception
            End Try
        End Sub

        ''' <summary>
        ''' Only users 1 to 32 can be renamed, and an empty name is ignored; a name of only spaces
        ''' is still stored and becomes empty after trimming.
        ''' </summary>
        Public Sub SetUserName(ByVal vaUserNo As Integer, ByVal vaUserName As String) Implements ScriptingInterfaces.Lannetec.IVOK.SetUserName, FB_Interfaces.Lannetec.IVOK.SetUserName
            Try
                If vaUserNo > 0 And vaUserNo <= 32 Then
                    If vaUserName.Length > 0 Then
                        BenutzerVerwaltung(vaUserNo).Benutzername = vaUserName.Trim
                    End If
                End If
            Catch ex As Exception
            End Try
        End Sub

        ''' <summary>
        ''' User 0 returns 0 at once, because the function's default value is 0, while 129 is mapped
        ''' to slot 0, so slot 0 is reachable only as 129. For example GetUserRi(129, 5) reads right
        ''' 5 of slot 0.
        ''' </summary>
        Public Function GetUserRi(ByVal vaUserNo As Integer, ByVal vaRiNo As Integer) As Integer Implements ScriptingInterfaces.Lannetec.IVOK.GetUserRi, FB_Interfaces.Lannetec.IVOK.GetUserRi
            Try
                If vaUserNo = 0 Then
                    Exit Function
                End If
                If vaUserNo = 129 Then
                    vaUserNo = 0
                End If
                If vaUserNo > -1 And vaUserNo <= 32 Then
                    ' Rights 0 to 32 come from the user's indexer; 101 to 107 are account flags;
                    ' any other right number drops out of both branches and returns 0.
                    If vaRiNo > -1 And vaRiNo <= 32 Then

                        If Not BenutzerVerwaltung(vaUserNo)(vaRiNo) Then
                            Return 0
                        Else
                            Return 1
                        End If
                    Else
                        Select Case vaRiNo
                            Case 101 'Task Manager Enabled
                                If BenutzerVerwaltung(vaUserNo).TaskManagerEnabled = True Then
                                    Return 1
                                Else
                                    Return 0
                                End If
                            Case 102 'Taskbar Visible
                                If BenutzerVerwaltung(vaUserNo).TaskbarVisible = True Then
                                    Return 1
                                Else
                                    Return 0
                                End If
                            Case 103 'Startbutton Visible
                                If BenutzerVerwaltung(vaUserNo).StartButtonVisible = True Then
                                    Return 1
                                Else
                                    Return 0
                                End If
                            Case 104 'Desktop Icons Visible
                                If BenutzerVerwaltung(vaUserNo).DesktopIconsVisible = True Then
                                    Return 1
                                Else
                                    Return 0
                                End If
                            Case 105 'Benutzer darf Code ändern
                                If BenutzerVerwaltung(vaUserNo).BenutzerDarfCodeÄndern = True Then
                                    Return 1
                                Else
                                    Return 0
                                End If
                            Case 106 'BenutzerAccount aktiv
                                If BenutzerVerwaltung(vaUserNo).BenutzerAccountAktiv = True Then
                                    Return 1
                                Else
                                    Return 0
                                End If
                            Case 107 'Web Remote Login Allowed
                                If BenutzerVerwaltung(vaUserNo).WebRemoteLoginAllowed = True Then
                                    Return 1
                                Else
                                    Return 0
                                End If
                        End Select
                    End If
                End If
            Catch ex As Exception
            End Try
        End Function

        ''' <summary>
        ''' Uses the same user mapping as GetUserRi: 0 is ignored and 129 addresses slot 0. Any
        ''' non-zero vaRiStatus counts as granted.
        ''' </summary>
        Public Sub SetUserRi(ByVal vaUserNo As Integer, ByVal vaRiNo As Integer, ByVal vaRiStatus As Integer) Implements ScriptingInterfaces.Lannetec.IVOK.SetUserRi, FB_Interfaces.Lannetec.IVOK.SetUserRi
            Try
                If vaUserNo = 0 Then
                    Exit Sub
                End If
                If vaUserNo = 129 Then
                    vaUserNo = 0
                End If
                If vaUserNo > -1 And vaUserNo <= 32 Then
                    Dim state As Boolean = False
                    If Not vaRiStatus = 0 Then
                        state = True
                    End If
                    If vaRiNo > -1 And vaRiNo <= 32 Then

                        BenutzerVerwaltung(vaUserNo)(vaRiNo) = state

                    End If
                    ' Right number -1 does not match the range check above, so it only calls
                    ' BenutzerVerwaltung.Speichern; 101 to 107 set the account flags.
                    Select Case vaRiNo
                        Case -1
                            BenutzerVerwaltung.Speichern()
                        Case 101 'Task Manager Enabled
                            BenutzerVerwaltung(vaUserNo).TaskManagerEnabled = state
                        Case 102 'Taskbar Visible
                            BenutzerVerwaltung(vaUserNo).TaskbarVisible = state
                        Case 103 'Startbutton Visible
                            BenutzerVerwaltung(vaUserNo).StartButtonVisible = state
                        Case 104 'Desktop Icons Visible
                            BenutzerVerwaltung(vaUserNo).DesktopIconsVisible = state
                        Case 105 'BenutzerDarfCodeÄndern
                            BenutzerVerwaltung(vaUserNo).BenutzerDarfCodeÄndern = state
                        Case 106 'BenutzerAccountAktiv
                            BenutzerVerwaltung(vaUserNo).BenutzerAccountAktiv = state
                        Case 107 'WebRemoteLoginAllowed
                            BenutzerVerwaltung(vaUserNo).WebRemoteLoginAllowed = state

                    End Select


                End If
            Catch ex As Exception
            End Try
        End Sub

        ''' <summary>
        ''' Users 1 to 32 only; an empty password is ignored and the stored value is trimmed.
        ''' </summary>
        Public Sub SetUserPW(ByVal vaUserNo As Integer, ByVal vaUserPW As String) Implements ScriptingInterfaces.Lannetec.IVOK.SetUserPW, FB_Interfaces.Lannetec.IVOK.SetUserPW
            Try
                If vaUserNo > 0 And vaUserNo <= 32 Then
                    If vaUserPW.Length > 0 Then
                        BenutzerVerwaltung(vaUserNo).Passwort = vaUserPW.Trim
                    End If
                End If
            Catch ex As Exception
            End Try
        End Sub


#End Region


    End Class
End Class
