' Script-callable commands for one screen's form (fr) cover tables, field name lookups, refreshing
' colour switches, the alarm, user, online and info windows, and server features. Most commands
' come in pairs: when ScriptEngine_Threaded is set or Projekt.FB is nonzero, the public method
' sets Bildwechsel.ScriptAktiv and marshals its DG_ partner onto fr's thread; otherwise it calls
' the DG_ partner directly. The DG_ table methods first resolve the CTabelle through
' GetTabByFieldNr and return quietly when no table has that field number. The field lookups,
' RefreshPicture and ServerStart run straight on the caller's thread without marshalling. The kn
' and kp flags are shared with the online and info window openers.
Imports System.Threading
Imports System.Runtime.InteropServices

Partial Public Class SCRIPTHost

    Partial Public Class CVOK
        Implements ScriptingInterfaces.Lannetec.IVOK
        Implements FB_Interfaces.Lannetec.IVOK
        ' Fenster Online-Status (kn) und Info (kp) werden gerade geöffnet
        Private kn, kp As Boolean

#Region "Tabelle()"

        ''' <summary>
        ''' BeginInvoke queues the work and returns at once, so the column may not be removed yet
        ''' when the script continues. The object array must list the arguments in the order the
        ''' DG_TYPE_TabRemoveCol delegate expects.
        ''' </summary>
        Public Sub TabRemoveCol(ByVal vaFeldNr As Integer, ByVal vaSpalte As Integer) Implements ScriptingInterfaces.Lannetec.IVOK.TabRemoveCol, FB_Interfaces.Lannetec.IVOK.TabRemoveCol
            ' The same test decides marshalling in every paired command of this file; ScriptAktiv
            ' is set before the work is queued.
            If ScriptEngine_Threaded OrElse Projekt.FB <> 0 Then
                Bildwechsel.ScriptAktiv = True
                fr.BeginInvoke(New DG_TYPE_TabRemoveCol(AddressOf DG_TabRemoveCol), New Object() {vaFeldNr, vaSpalte})
            Else
                DG_TabRemoveCol(vaFeldNr, vaSpalte)
            End If
        End Sub

        ''' <summary>
        ''' Runs on fr's thread when marshalled; an unknown field number ends the call without
        ''' error.
        ''' </summary>
        Public Sub DG_TabRemoveCol(ByVal vaFeldNr As Integer, ByVal vaSpalte As Integer)
            Dim iTab As CTabelle = GetTabByFieldNr(vaFeldNr)
            If iTab Is Nothing Then Exit Sub

            Try

            Catch
            End Try
        End Sub

        ''' <summary>
        ''' Same dispatch pattern as TabRemoveCol, passing the row index instead of a column.
        ''' </summary>
        Public Sub TabRemoveRow(ByVal vaFeldNr As Integer, ByVal vaZeile As Integer) Implements ScriptingInterfaces.Lannetec.IVOK.TabRemoveRow, FB_Interfaces.Lannetec.IVOK.TabRemoveRow
            If ScriptEngine_Threaded OrElse Projekt.FB <> 0 Then
                Bildwechsel.ScriptAktiv = True
                fr.BeginInvoke(New DG_TYPE_TabRemoveRow(AddressOf DG_TabRemoveRow), New Object() {vaFeldNr, vaZeile})
            Else
                DG_TabRemoveRow(vaFeldNr, vaZeile)
            End If
        End Sub

        Public Sub DG_TabRemoveRow(ByVal vaFeldNr As Integer, ByVal vaZeile As Integer)
            Dim iTab As CTabelle = GetTabByFieldNr(vaFeldNr)
            If iTab Is Nothing Then Exit Sub

            Try
            Catch
            End Try
        End Sub

        ''' <summary>
        ''' Uses the blocking Invoke rather than BeginInvoke because the caller needs the result, so
        ''' the script thread waits until fr's thread has run DG_TabGetRowSelected; CInt unboxes the
        ''' returned Object.
        ''' </summary>
        Public Function TabGetRowSelected(ByVal vaFeldNr As Integer) As Integer Implements ScriptingInterfaces.Lannetec.IVOK.TabGetRowSelected, FB_Interfaces.Lannetec.IVOK.TabGetRowSelected
            ' Preset to -1, although both branches below return their own value.
            TabGetRowSelected = -1
            If ScriptEngine_Threaded OrElse Projekt.FB <> 0 Then
                Bildwechsel.ScriptAktiv = True
                Return CInt(fr.Invoke(New DG_TYPE_TabGetRowSelected(AddressOf DG_TabGetRowSelected), New Object() {vaFeldNr}))
            Else
                Return DG_TabGetRowSelected(vaFeldNr)
            End If
        End Function

        Public Function DG_TabGetRowSelected(ByVal vaFeldNr As Integer) As Integer
            Dim iTab As CTabelle = GetTabByFieldNr(vaFeldNr)
            ' -1 signals that no table exists for this field number.
            If iTab Is Nothing Then
                Return -1
            End If

            Try
            Catch
            End Try
        End Function

        ''' <summary>
        ''' Fire-and-forget like TabRemoveCol; the selection may change only after this returns.
        ''' </summary>
        Public Sub TabSetRowSelected(ByVal vaFeldNr As Integer, ByVal vaZeile As Integer) Implements ScriptingInterfaces.Lannetec.IVOK.TabSetRowSelected, FB_Interfaces.Lannetec.IVOK.TabSetRowSelected
            If ScriptEngine_Threaded OrElse Projekt.FB <> 0 Then
                Bildwechsel.ScriptAktiv = True
                fr.BeginInvoke(New DG_TYPE_TabSetRowSelected(AddressOf DG_TabSetRowSelected), New Object() {vaFeldNr, vaZeile})
            Else
                DG_TabSetRowSelected(vaFeldNr, vaZeile)
            End If
        End Sub

        Public Sub DG_TabSetRowSelected(ByVal vaFeldNr As Integer, ByVal vaZeile As Integer)
            Dim iTab As CTabelle = GetTabByFieldNr(vaFeldNr)
            If iTab Is Nothing Then Exit Sub

            Try
            Catch
            End Try
        End Sub

        ''' <summary>
        ''' All six arguments, including the defaulted optional ones, are boxed and passed on, so
        ''' the DG_ method receives exactly what the script passed or the defaults.
        ''' </summary>
        Public Sub TabPrint(ByVal vaFeldNr As Integer, Optional ByVal sPrinter As String = "", Optional ByVal Ausrichtung As Integer = 0, Optional ByVal Header As String = "", Optional ByVal Mode As Integer = 0, Optional ByVal UseDialog As Boolean = False) Implements ScriptingInterfaces.Lannetec.IVOK.TabPrint, FB_Interfaces.Lannetec.IVOK.TabPrint
            If ScriptEngine_Threaded OrElse Projekt.FB <> 0 Then
                Bildwechsel.ScriptAktiv = True
                fr.BeginInvoke(New DG_TYPE_TabPrint(AddressOf DG_TabPrint), New Object() {vaFeldNr, sPrinter, Ausrichtung, Header, Mode, UseDialog})
            Else
                DG_TabPrint(vaFeldNr, sPrinter, Ausrichtung, Header, Mode, UseDialog)
            End If
        End Sub

        Public Sub DG_TabPrint(ByVal vaFeldNr As Integer, Optional ByVal sPrinter As String = "", Optional ByVal Ausrichtung As Integer = 0, Optional ByVal Header As String = "", Optional ByVal Mode As Integer = 0, Optional ByVal UseDialog As Boolean = False)
            Dim iTab As CTabelle = GetTabByFieldNr(vaFeldNr)
            If iTab Is Nothing Then Exit Sub

            Try
            Catch
            End Try
        End Sub

        ''' <summary>
        ''' Mode is passed through unchanged to DG_TabSort together with the column index.
        ''' </summary>
        Public Sub TabSort(ByVal vaFeldNr As Integer, ByVal vaSpalte As Integer, ByVal Mode As Integer) Implements ScriptingInterfaces.Lannetec.IVOK.TabSort, FB_Interfaces.Lannetec.IVOK.TabSort
            If ScriptEngine_Threaded OrElse Projekt.FB <> 0 Then
                Bildwechsel.ScriptAktiv = True
                fr.BeginInvoke(New DG_TYPE_TabSort(AddressOf DG_TabSort), New Object() {vaFeldNr, vaSpalte, Mode})
            Else
                DG_TabSort(vaFeldNr, vaSpalte, Mode)
            End If
        End Sub

        Public Sub DG_TabSort(ByVal vaFeldNr As Integer, ByVal vaspalte As Integer, ByVal Mode As Integer)
            Dim iTab As CTabelle = GetTabByFieldNr(vaFeldNr)
            If iTab Is Nothing Then Exit Sub

            Try
            Catch
            End Try
        End Sub

        ''' <summary>
        ''' Queues a row-height change; the row and height reach CTabelle.TabRow unchanged.
        ''' </summary>
        Public Sub TabRow(ByVal vaFeldNr As Integer, ByVal vaZeile As Integer, ByVal vaHoehe As Integer) Implements ScriptingInterfaces.Lannetec.IVOK.TabRow, FB_Interfaces.Lannetec.IVOK.TabRow
            If ScriptEngine_Threaded OrElse Projekt.FB <> 0 Then
                Bildwechsel.ScriptAktiv = True
                fr.BeginInvoke(New DG_TYPE_TabRow(AddressOf DG_TabRow), New Object() {vaFeldNr, vaZeile, vaHoehe})
            Else
                DG_TabRow(vaFeldNr, vaZeile, vaHoehe)
            End If
        End Sub

        Public Sub DG_TabRow(ByVal vaFeldNr As Integer, ByVal vaZeile As Integer, ByVal vaHoehe As Integer)
            Dim iTab As CTabelle = GetTabByFieldNr(vaFeldNr)
            If iTab Is Nothing Then Exit Sub

            Try
                ' Any exception from the table is swallowed, so a bad row index leaves the script
                ' running with no error.
                iTab.TabRow(vaZeile, vaHoehe)

            Catch
            End Try
        End Sub

        ''' <summary>
        ''' wordWrap stays an Integer across the script interface and is turned into a Boolean only
        ''' in DG_TabInit.
        ''' </summary>
        Public Sub TabInit(ByVal vaFeldNr As Integer, ByVal vaSpalten As Integer, ByVal vaSpFix As Integer, ByVal vaZeilen As Integer, ByVal vaZeiFix As Integer, Optional ByVal vaGrFontName As String = "", Optional ByVal vaFontSize As Integer = 0, Optional ByVal vaModus As Integer = 0, Optional ByVal wordWrap As Integer = 0) Implements ScriptingInterfaces.Lannetec.IVOK.TabInit, FB_Interfaces.Lannetec.IVOK.TabInit
            If ScriptEngine_Threaded OrElse Projekt.FB <> 0 Then
                Bildwechsel.ScriptAktiv = True
                fr.BeginInvoke(New DG_TYPE_TabInit(AddressOf DG_TabInit), New Object() {vaFeldNr, vaSpalten, vaSpFix, vaZeilen, vaZeiFix, vaGrFontName, vaFontSize, vaModus, wordWrap})
            Else
                DG_TabInit(vaFeldNr, vaSpalten, vaSpFix, vaZeilen, vaZeiFix, vaGrFontName, vaFontSize, vaModus, wordWrap)
            End If
        End Sub

        Public Sub DG_TabInit(ByVal vaFeldNr As Integer, ByVal vaSpalten As Integer, ByVal vaSpFix As Integer, ByVal vaZeilen As Integer, ByVal vaZeiFix As Integer, Optional ByVal vaGrFontName As String = "", Optional ByVal vaFontSize As Integer = 0, Optional ByVal vaModus As Integer = 0, Optional ByVal wordWrap As Integer = 0)
            Dim iTab As CTabelle = GetTabByFieldNr(vaFeldNr)

            If iTab Is Nothing Then Exit Sub

            ' With a 16-bit layer control word, bit number LayerNR of LayerSteuerwortWert must be
            ' set or the table is not initialised. Example: LayerNR 3 gives mask 2^3 = 8; a value
            ' of 5 (binary 0101) And 8 is 0, so the call ends, while 12 (binary 1100) And 8 is 8,
            ' so it continues.
            If Projekt.LayerSteuerwort.BitAnzahl = 16 Then
                Dim i As Integer = iTab.LayerNR
                If (LayerSteuerwortWert And CLng(2 ^ i)) = 0 Then Exit Sub
            End If

            Try

                ' An empty font name falls back to MS Sans Serif, and a size of 0 falls back to 8.
                If vaGrFontName = String.Empty Then vaGrFontName = "MS Sans Serif"
                If vaFontSize = 0 Then vaFontSize = 8
                ' wordWrap <> 0 maps 0 to False and any other value, including negatives, to True.
                iTab.TabInit(vaFeldNr, vaSpalten, vaSpFix, vaZeilen, vaZeiFix, vaGrFontName, vaFontSize, vaModus, wordWrap <> 0)


                ' In mode 1 the table becomes the current input field and is moved to the front,
                ' so tab navigation moves the cursor inside the table.
                If vaModus = 1 Then
                    'Tabelleneingabe, damit der Cursor nicht im Bild ist, und somit die Tab-Steuerung den Cursor verschiebt.
                    fr.AktuellesEingabeFeld_FeldNummer = vaFeldNr
                    iTab.BringToFront()
                End If

            Catch ex As System.Exception
                ' The exception text is only copied into a local; nothing is rethrown, so the
                ' script sees no failure.
                Dim s As String = ex.ToString
            End Try
        End Sub



#End Region

#Region "FELD()"

        ''' <summary>
        ''' Returns -1 when nothing matches or when an exception occurs. Without a container name it
        ''' searches plain screen fields; with one, it first finds the container's running number
        ''' and then searches only fields whose numbers encode that container.
        ''' </summary>
        Private Function GetFieldNRbyFieldName(ByVal Fieldname As String, Optional ByVal ContainerName As String = "") As Integer Implements ScriptingInterfaces.Lannetec.IVOK.GetFieldNRByFieldName, FB_Interfaces.Lannetec.IVOK.GetFieldNRByFieldName
            GetFieldNRbyFieldName = -1
            Try
                If ContainerName.Length = 0 Then
                    For Each iControl As Control In fr.Controls
                        If TypeOf iControl Is CSteuerelement Then
                            If CType(iControl, CSteuerelement).Feldname IsNot Nothing Then
                                If CType(iControl, CSteuerelement).Feldname.Length > 0 Then
                                    ' Only the stored name is trimmed; the argument is lowercased
                                    ' but not trimmed, so an argument with surrounding spaces
                                    ' never matches.
                                    If CType(iControl, CSteuerelement).Feldname.Trim.ToLower = Fieldname.ToLower Then
                                        ' The first matching control in fr.Controls order wins if
                                        ' several share a name.
                                        Return CType(iControl, CSteuerelement).Feldnummer
                                    End If
                                End If
                            End If
                        End If
                    Next
                Else
                    ' Feldzugriff auf Plugin
                    If fr.Container_Collection Is Nothing Then Exit Function
                    Dim iPlugIN_Nr As Integer = -1
                    If fr.Container_Collection.Count > 0 Then
                        For iContainer_idx As Integer = 0 To fr.Container_Collection.Count - 1
                            Dim iContainer As New struct_ContainerListe_Entry
                            iContainer = CType(fr.Container_Collection.Item(iContainer_idx), struct_ContainerListe_Entry)
                            If iContainer.FeldName IsNot Nothing AndAlso iContainer.FeldName.Trim.Length > 0 Then
                                ' Container names are compared trimmed and case-insensitively on
                                ' both sides; the first match supplies lfdContainerNR.
                                If iContainer.FeldName.Trim.ToLower = ContainerName.Trim.ToLower Then
                                    iPlugIN_Nr = iContainer.lfdContainerNR
                                    Exit For
                                End If
                            End If
                        Next
                    End If
                    If iPlugIN_Nr > -1 Then
                        For Each iControl As Control In fr.Controls
                            If TypeOf iControl Is CSteuerelement Then
                                ' Field numbers of 10000 and above carry the container number in
                                ' their hundreds. Example: 10305 - 10000 = 305, and 305 \ 100 = 3,
                                ' so the field belongs to container 3. Exactly 10000 gives 0, the
                                ' first container.
                                If CType(iControl, CSteuerelement).Feldnummer >= 10000 AndAlso
                                   CType(iControl, CSteuerelement).Feldname.Trim.ToLower = Fieldname.ToLower Then
                                    Dim tmp As Integer = 0
                                    tmp = CType(iControl, CSteuerelement).Feldnummer - 10000
                                    ' Integer division drops the last two digits, which hold the
                                    ' field's index within the container.
                                    If tmp > 0 Then tmp = tmp \ 100
                                    If tmp = iPlugIN_Nr Then
                                        Return CType(iControl, CSteuerelement).Feldnummer
                                    End If
                                End If
                            End If
                        Next
                    End If
                End If
            Catch ex As Exception
                ' Errors are logged at level 1 and the preset -1 is returned.
                DebugMeldung("ERR GetFieldNRbyFieldName:" & ex.ToString, 1)
            End Try
        End Function

        ''' <summary>
        ''' Linear scan of fr.Controls; returns the first matching control's Feldname, or an empty
        ''' string when no CSteuerelement has that number.
        ''' </summary>
        Public Function GetFieldNameByFieldNR(ByVal FieldNumber As Integer) As String Implements ScriptingInterfaces.Lannetec.IVOK.GetFieldNameByFieldNR, FB_Interfaces.Lannetec.IVOK.GetFieldNameByFieldNR
            For Each iControl As Control In fr.Controls

                If TypeOf iControl Is CSteuerelement Then
                    If CType(iControl, CSteuerelement).Feldnummer = FieldNumber Then
                        Return CType(iControl, CSteuerelement).Feldname
                    End If
                End If
            Next
            Return ""
        End Function

        ''' <summary>
        ''' Renames only the first control with the number; an unknown number changes nothing.
        ''' </summary>
        Public Sub SetFieldNameByFieldNR(ByVal FieldNumber As Integer, ByVal FieldName As String) Implements ScriptingInterfaces.Lannetec.IVOK.SetFieldNameByFieldNR, FB_Interfaces.Lannetec.IVOK.SetFieldNameByFieldNR
            For Each iControl As Control In fr.Controls

                If TypeOf iControl Is CSteuerelement Then
                    If CType(iControl, CSteuerelement).Feldnummer = FieldNumber Then
                        CType(iControl, CSteuerelement).Feldname = FieldName
                        Exit For
                    End If
                End If
            Next
        End Sub

#End Region

#Region "Bild()"

        ''' <summary>
        ''' Marks field, field text and info text changes as script-made through the three globals,
        ''' then makes each CFormFarbschalter recompute (Aktualisieren) and repaint (FillForce), in
        ''' that order.
        ''' </summary>
        Public Sub RefreshPicture() Implements ScriptingInterfaces.Lannetec.IVOK.RefreshPicture, FB_Interfaces.Lannetec.IVOK.RefreshPicture
            glb_FeldÄnderung_durchScripte = True
            glb_FeldTextÄnderung_durchScripte = True
            glb_InfoTextÄnderung_durchScripte = True
            For Each iControl As Control In fr.Controls
                If TypeOf iControl Is CFormFarbschalter Then
                    CType(iControl, CFormFarbschalter).Aktualisieren()
                    CType(iControl, CFormFarbschalter).FillForce()
                End If
            Next
        End Sub

#End Region

#Region "Alarme()"

        Public Sub ShowWindowAlarms() Implements ScriptingInterfaces.Lannetec.IVOK.ShowWindowAlarms, FB_Interfaces.Lannetec.IVOK.ShowWindowAlarms
            If ScriptEngine_Threaded OrElse Projekt.FB <> 0 Then
                Bildwechsel.ScriptAktiv = True
                fr.BeginInvoke(New DG_TYPE_ShowWindowAlarms(AddressOf DG_ShowWindowAlarms))
            Else
                DG_ShowWindowAlarms()
            End If
        End Sub

        Public Sub DG_ShowWindowAlarms()
            Try
                ' With Projekt.Melde at 0 the alarm list is disabled and no window opens.
                If Projekt.Melde = 0 Then
                    Exit Sub
                End If
                ' The flag is set here and not cleared in this method, so later calls return at
                ' once until the flag is reset.
                If frmMeldungslisteBinDran Then Exit Sub
                frmMeldungslisteBinDran = True
                ' When marshalled, this sleep blocks fr's thread for 40 ms before the form is
                ' created.
                Thread.Sleep(40)
                Dim t As New frmMeldungsliste
                ' Keeping the form in glbfrmMeldungsliste lets DG_CloseWindowAlarms close it
                ' later.
                glbfrmMeldungsliste = t
                t.Show()
            Catch ex As Exception
            End Try
        End Sub

        Public Sub CloseWindowAlarms() Implements ScriptingInterfaces.Lannetec.IVOK.CloseWindowAlarms, FB_Interfaces.Lannetec.IVOK.CloseWindowAlarms
            If ScriptEngine_Threaded OrElse Projekt.FB <> 0 Then
                Bildwechsel.ScriptAktiv = True
                fr.BeginInvoke(New DG_TYPE_CloseWindowAlarms(AddressOf DG_CloseWindowAlarms))
            Else
                DG_CloseWindowAlarms()
            End If
        End Sub

        ''' <summary>
        ''' Closes the stored alarm list if there is one; neither the reference nor
        ''' frmMeldungslisteBinDran is cleared here.
        ''' </summary>
        Public Sub DG_CloseWindowAlarms()
            If glbfrmMeldungsliste IsNot Nothing Then
                glbfrmMeldungsliste.Close()
            End If
        End Sub

#End Region

#Region "Benutzerverwaltung()"

        Public Sub ShowWindowUserAdministration() Implements ScriptingInterfaces.Lannetec.IVOK.ShowWindowUserAdministration, FB_Interfaces.Lannetec.IVOK.ShowWindowUserAdministration
            If ScriptEngine_Threaded OrElse Projekt.FB <> 0 Then
                Bildwechsel.ScriptAktiv = True
                fr.BeginInvoke(New DG_TYPE_ShowWindowUserAdministration(AddressOf DG_ShowWindowUserAdministration))
            Else
                DG_ShowWindowUserAdministration()
            End If
        End Sub

        ''' <summary>
        ''' Opens user administration through the same handler as the form's own user button;
        ''' exceptions are swallowed.
        ''' </summary>
        Public Sub DG_ShowWindowUserAdministration()
            Try
                fr.OnBenutzerClick()
            Catch ex As Exception
            End Try
        End Sub
#End Region

#Region "Online/Systeminfo()"

        Public Sub ShowWindowOnline() Implements ScriptingInterfaces.Lannetec.IVOK.ShowWindowOnline, FB_Interfaces.Lannetec.IVOK.ShowWindowOnline
            If ScriptEngine_Threaded OrElse Projekt.FB <> 0 Then
                Bildwechsel.ScriptAktiv = True
                fr.BeginInvoke(New DG_TYPE_ShowWindowOnline(AddressOf DG_ShowWindowOnline))
            Else
                DG_ShowWindowOnline()
            End If
        End Sub

        Public Sub DG_ShowWindowOnline()
            Try
                ' Waits 100 ms on the executing thread, fr's thread when marshalled, before
                ' checking the guard.
                System.Threading.Thread.Sleep(100)
                If kn = True Then Exit Sub
                kn = True
                'Fenster wird sofort geöffnet
                Dim t As New frmOnlineStatus         'eigenes Form
                t.Show()
                ' Show is non-modal and returns at once, so kn is cleared right away and a later
                ' call opens another status window.
                kn = False
            Catch ex As Exception
            End Try
        End Sub

        Public Sub ShowWindowInfo() Implements ScriptingInterfaces.Lannetec.IVOK.ShowWindowInfo, FB_Interfaces.Lannetec.IVOK.ShowWindowInfo
            If ScriptEngine_Threaded OrElse Projekt.FB <> 0 Then
                Bildwechsel.ScriptAktiv = True
                fr.BeginInvoke(New DG_TYPE_ShowWindowInfo(AddressOf DG_ShowWindowInfo))
            Else
                DG_ShowWindowInfo()
            End If
        End Sub

        Public Sub DG_ShowWindowInfo()
            Try
                ' Waits 400 ms before the guard check; kp then covers only the creation and Show
                ' of this window.
                System.Threading.Thread.Sleep(400)
                If kp = True Then Exit Sub
                kp = True
                'Fenster wird sofort geöffnet
                Dim t As New frmVerInfo         'eigenes Form
                t.Show()
                kp = False
            Catch ex As Exception
            End Try
        End Sub

#End Region

#Region "Server()"

        ''' <summary>
        ''' Always sets glbServer_Features_ON_OFF to True. Numbers 1, 2, 3, 4, 8, 9, 15 and 16 are
        ''' only stored as glbServer_Features; any other number is switched on through
        ''' Server_On_Off. Example: 4 sets glbServer_Features = 4, while 5 calls Server_On_Off(5,
        ''' True).
        ''' </summary>
        Public Sub ServerStart(ByVal ServerNR As Integer) Implements ScriptingInterfaces.Lannetec.IVOK.ServerStart, FB_Interfaces.Lannetec.IVOK.ServerStart
            glbServer_Features_ON_OFF = True
            Select Case ServerNR
                Case 1, 2, 3, 4, 8, 9, 15, 16
                    glbServer_Features = ServerNR
                Case Else
                    Server_On_Off(ServerNR, glbServer_Features_ON_OFF)
            End Select
        End Sub

#End Region

    End Class

End Class
