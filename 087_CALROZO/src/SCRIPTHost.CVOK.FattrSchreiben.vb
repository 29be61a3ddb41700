' Applies attribute changes from scripts to one screen field on the form fr, picked out by its
' field number. DG1_WriteFattr first searches fr.labelliste for a label with that number, and
' labels react only to visibility. It then searches the form's direct controls for the first
' CSteuerelement with the number, and a Select Case on the attribute number casts that control to
' its concrete type and writes colours, geometry, fonts, texts, address parts, scaling,
' visibility, enabled state, input mode or report settings. Layout of the form and of the control
' is suspended while a branch runs and resumed in a Finally block. The outcome is reported through
' glb_FeldÄnderung_durchScripte, glb_FeldEingabeÄnderung_durchScripte and the control's
' Geändert_durchScript, and any exception is discarded, so changes applied before a failure stay
' in place.
Imports System.Drawing
Imports System.Windows.Forms
Imports CALROZO.CModGlobal
Imports CALROZO.CModStart



''' <summary>
''' Diese Klasse stellt Proizedüren zur Verfügung, die vom Lannetec aufgerufen werden können
''' </summary>
Partial Public Class SCRIPTHost


    Partial Public Class CVOK
        Implements FB_Interfaces.Lannetec.IVOK
        Implements ScriptingInterfaces.Lannetec.IVOK
#Region "Prozeduren zur Zuweisung von Feldattributen "
        'Maximale Indexnummer 255


        Public Sub DG1_WriteFattr(ByVal FeldNR As Integer, ByVal AttribNR As Integer, ByVal Wert As Integer) Implements ScriptingInterfaces.Lannetec.IVOK.DG1_WriteFattr

            ' Applies one script attribute, given by AttribNR, with the value Wert to the screen
            ' field numbered FeldNR. Colours are 0-15, position and size 16-19, fonts 20-32, texts
            ' 49-57, and process-variable address parts 60-64. Scaling is 90-92, visibility,
            ' enabled state, redraw, click, password and input mode are 99-105, and report
            ' settings are 200-233. Unknown numbers are ignored for the field's type.
            Dim s As CSteuerelement
            ' c takes each entry of fr.labelliste in turn. Only its FeldNum and Visible members
            ' are used, and after the loop it still refers to the last entry examined.
            Dim c As [Global].CControl
            ' changed becomes True only when a matching label's Visible property really flipped,
            ' and it alone decides whether the call stops after the label search.
            Dim changed As Boolean
            ' myctrl is the loop variable over fr.Controls and is kept as a plain Control, so each
            ' branch below can test its concrete type with TypeOf before casting.
            Dim myctrl As System.Windows.Forms.Control

            ' The outer Try covers both searches, so no exception from the label loop or from the
            ' control handling reaches the caller.
            Try
                ' Labels are checked before controls and only understand attribute 99. If a label
                ' with this field number actually changes visibility, the procedure returns at
                ' once. If the label was already in the requested state, or the attribute is
                ' anything else, the search goes on through the controls. A field number shared by
                ' a label and a control therefore reaches the control only when the label did not
                ' change.
                If fr.labelliste.Count > 0 Then

                    ' c and changed start cleared. If no label carries FeldNR, changed stays False
                    ' and the control search runs.
                    c = Nothing
                    changed = False
                    Dim i As Integer
                    ' The list is walked by index from 0, so when two labels carry FeldNR, the one
                    ' with the lower index is the one examined.
                    For i = 0 To fr.labelliste.Count - 1
                        c = fr.labelliste.Item(i)
                        ' Labels are matched on their FeldNum member, while controls are matched
                        ' on Feldnummer further down.
                        If c.FeldNum = FeldNR Then
                            ' Any attribute other than 99 matches no case here, so the label is
                            ' left alone, changed stays False and the search goes on with the
                            ' controls.
                            Select Case AttribNR
                                Case 99
                                    ' Wert 0 hides the label, and every other value, including
                                    ' negative numbers such as -1, shows it.
                                    Select Case Wert
                                        Case 0
                                            ' Because Visible is checked first, changed stays
                                            ' False when the label is already hidden, and that is
                                            ' what lets the call fall through to the controls.
                                            If c.Visible = True Then
                                                c.Visible = False
                                                changed = True
                                            End If
                                        Case Else
                                            If c.Visible = False Then
                                                c.Visible = True
                                                changed = True
                                            End If
                                    End Select
                            End Select
                            ' Only the first label with this field number is considered.
                            Exit For
                        End If
                    Next

                    ' Returns early only when a label's visibility actually changed. Otherwise the
                    ' controls are searched as well.
                    If changed Then
                        ' Only the general change flag is raised for labels.
                        ' glb_FeldEingabeÄnderung_durchScripte and Geändert_durchScript are not
                        ' touched on this path.
                        glb_FeldÄnderung_durchScripte = True
                        Exit Sub
                    End If
                End If

                ' fr.Controls holds only the form's direct child controls, so a CSteuerelement
                ' placed inside another container on the form is not found by this search.
                For Each myctrl In fr.Controls
                    ' Controls that are not CSteuerelement are skipped with no side effects, even
                    ' when their type appears in one of the branches below.
                    If TypeOf myctrl Is CSteuerelement Then
                        ' s and myctrl refer to the same object. s gives access to the members
                        ' shared by all field controls, such as Feldnummer, Left, Top, Status and
                        ' PVADResse, and myctrl is cast to the specific type in each branch.
                        s = myctrl
                        ' The control's Feldnummer is compared with FeldNR, and the label rule
                        ' that only attribute 99 counts does not apply from here on.
                        If s.Feldnummer = FeldNR Then

                            ' From this point on, every attribute number marks the control as
                            ' changed by script and sets the global change flag. This includes
                            ' numbers with no branch below, such as 97, 98 and 23. For attributes
                            ' 99 and 100, Geändert_durchScript is set back to False when the field
                            ' is already in the requested state.
                            fr.SuspendLayout()
                            s.Geändert_durchScript = True
                            ' Layout of both the control and the form stays suspended until the
                            ' Finally block, so several geometry writes made during one call are
                            ' laid out together when it ends.
                            s.SuspendLayout()
                            glb_FeldÄnderung_durchScripte = True
                            ' The inner Try has only a Finally, so an exception from a branch
                            ' still reaches the outer Catch, but only after layout has been
                            ' resumed.
                            Try
                            ' Exactly one Case runs per call. Numbers with no Case, such as 23 to
                            ' 29, 33 to 48, 58, 59, 65 to 89 and 93 to 96, leave the Select
                            ' without any write, keeping only the flags set just above.
                            Select Case AttribNR
                                ' Within a case, the type tests are separate If blocks rather than
                                ' ElseIf. A control is therefore checked against every listed
                                ' type, and a type derived from one of them is handled by that
                                ' block as well.
                                Case 0 To 7
                                    ' Atribut 0-2   :   Farbe im Eingabe Zustand (Steuer bit Gesetzt)
                                    ' Atribut 3-5   :   Farbe im Ausgabe Zustand (Steuer Bit nicht gesetzt )
                                    ' Atribut 6 und 7   :   Blink und und Inverse Farbe
                                    If TypeOf myctrl Is CFormFarbschalter Then
                                        Dim Schalter As CFormFarbschalter
                                        ' The assignment converts myctrl to the concrete type
                                        ' implicitly, and the TypeOf test just above ensures that
                                        ' the conversion succeeds.
                                        Schalter = myctrl
                                        ' Füllfarben takes the attribute number directly as its
                                        ' index, so attribute 6 lands in element 6 with no shift.
                                        Schalter.Füllfarben(AttribNR) = SaveColor(Wert)
                                        ' The switch is first marked for repaint, and FillForce is
                                        ' then called on it after the new fill colour has been
                                        ' stored.
                                        Schalter.Invalidate()
                                        Schalter.FillForce()
                                    End If

                                    ' The three switch types take all eight values, 0 to 7,
                                    ' straight into Vordergrundfarben. Attributes 6 and 7
                                    ' therefore reach only these types and CFormFarbschalter.
                                    If TypeOf myctrl Is CSchalter Then
                                        Dim Schalter As CSchalter
                                        Schalter = myctrl
                                        ' For example, attribute 3 writes element 3 of
                                        ' Vordergrundfarben, and CSchalter, CTaster and
                                        ' cBitschalter are treated alike.
                                        Schalter.Vordergrundfarben(AttribNR) = SaveColor(Wert)
                                    End If
                                    If TypeOf myctrl Is CTaster Then
                                        Dim Schalter As CTaster
                                        Schalter = myctrl
                                        Schalter.Vordergrundfarben(AttribNR) = SaveColor(Wert)
                                    End If
                                    If TypeOf myctrl Is cBitschalter Then
                                        Dim Schalter As cBitschalter
                                        Schalter = myctrl
                                        Schalter.Vordergrundfarben(AttribNR) = SaveColor(Wert)
                                    End If

                                    ' The colour mapping differs by type. CDezimal takes
                                    ' background colours at 0-2 and foreground colours at 3-5.
                                    ' CAnalogbalken and CMeldetext take foreground at 0-2 and
                                    ' background at 3-5. Menu, call, exit and recipe types use 0-1
                                    ' and 2-3. Time, date and string fields use only 0 and 1, and
                                    ' CKreisZeiger uses only 0. Numbers outside a type's range are
                                    ' ignored for that type.
                                    If TypeOf myctrl Is CDezimal Then
                                        Dim Deziml As CDezimal
                                        Deziml = myctrl
                                        Select Case AttribNR
                                            Case 0 To 2
                                                ' For CDezimal, attribute 1 writes
                                                ' Hintergrundfarben(1), while attribute 4 writes
                                                ' Vordergrundfarben(1).
                                                Deziml.Hintergrundfarben(AttribNR) = SaveColor(Wert)
                                            Case 3 To 5
                                                ' Subtracting 3 maps attributes 3, 4 and 5 to
                                                ' indices 0, 1 and 2. Attributes 6 and 7 match
                                                ' neither case and leave the CDezimal unchanged.
                                                Deziml.Vordergrundfarben(AttribNR - 3) = SaveColor(Wert)
                                        End Select
                                    End If

                                    If TypeOf myctrl Is CAnalogbalken Then
                                        Dim Analogbalken As CAnalogbalken
                                        Analogbalken = myctrl
                                        Select Case AttribNR
                                            Case 0 To 2
                                                Analogbalken.Vordergrundfarben(AttribNR) = SaveColor(Wert)
                                            Case 3 To 5
                                                ' Attribute 5 writes Hintergrundfarben(2) of the
                                                ' bar, and the same shift by 3 applies to CMeldetext
                                                ' below.
                                                Analogbalken.Hintergrundfarben(AttribNR - 3) = SaveColor(Wert)
                                        End Select
                                    End If
                                    If TypeOf myctrl Is CMeldetext Then
                                        Dim Text As CMeldetext
                                        Text = myctrl
                                        Select Case AttribNR
                                            Case 0 To 2
                                                Text.Vordergrundfarben(AttribNR) = SaveColor(Wert)
                                            Case 3 To 5
                                                Text.Hintergrundfarben(AttribNR - 3) = SaveColor(Wert)
                                        End Select
                                    End If
                                    If TypeOf myctrl Is CMenü Then
                                        Dim Menü As CMenü
                                        Menü = myctrl
                                        Select Case AttribNR
                                            ' Menu-like types have two entries per colour group.
                                            ' Attribute 1 writes Vordergrundfarben(1), attribute 3
                                            ' writes Hintergrundfarben(1), and attributes 4 to 7
                                            ' leave them unchanged.
                                            Case 0 To 1
                                                Menü.Vordergrundfarben(AttribNR) = SaveColor(Wert)
                                            Case 2 To 3
                                                Menü.Hintergrundfarben(AttribNR - 2) = SaveColor(Wert)
                                        End Select
                                    End If
                                    If TypeOf myctrl Is CMenüSchalter Then
                                        Dim Schalter As CMenüSchalter
                                        Schalter = myctrl
                                        Select Case AttribNR
                                            Case 0 To 1
                                                Schalter.Vordergrundfarben(AttribNR) = SaveColor(Wert)
                                            Case 2 To 3
                                                Schalter.Hintergrundfarben(AttribNR - 2) = SaveColor(Wert)
                                        End Select
                                    End If
                                    If TypeOf myctrl Is CAufruf Then
                                        Dim Auf As CAufruf
                                        Auf = myctrl
                                        Select Case AttribNR
                                            Case 0 To 1
                                                Auf.Vordergrundfarben(AttribNR) = SaveColor(Wert)
                                            Case 2 To 3
                                                Auf.Hintergrundfarben(AttribNR - 2) = SaveColor(Wert)
                                        End Select
                                    End If
                                    If TypeOf myctrl Is CAppEnde Then
                                        Dim Auf As CAppEnde
                                        Auf = myctrl
                                        Select Case AttribNR
                                            Case 0 To 1
                                                Auf.Vordergrundfarben(AttribNR) = SaveColor(Wert)
                                            Case 2 To 3
                                                Auf.Hintergrundfarben(AttribNR - 2) = SaveColor(Wert)
                                        End Select
                                    End If
                                    ' CRezeptSchalter follows the same scheme of 0-1 and 2-3, so
                                    ' attribute 2 writes Hintergrundfarben(0).
                                    If TypeOf myctrl Is CRezeptSchalter Then
                                        Dim Schalter As CRezeptSchalter
                                        Schalter = myctrl
                                        Select Case AttribNR
                                            Case 0 To 1
                                                Schalter.Vordergrundfarben(AttribNR) = SaveColor(Wert)
                                            Case 2 To 3
                                                Schalter.Hintergrundfarben(AttribNR - 2) = SaveColor(Wert)
                                        End Select
                                    End If
                                    If TypeOf myctrl Is CLinienDiagramm Then
                                        Dim LD As CLinienDiagramm
                                        LD = myctrl
                                        Select Case AttribNR
                                            Case 0
                                                ' Both line chart types receive the raw Wert as
                                                ' their background colour, not a colour produced by
                                                ' SaveColor.
                                                LD.Hintergrundfarbe = Wert
                                        End Select
                                    End If
                                    If TypeOf myctrl Is CLinienAnimation Then
                                        Dim LD As CLinienAnimation
                                        LD = myctrl
                                        Select Case AttribNR
                                            Case 0
                                                LD.Hintergrundfarbe = Wert
                                        End Select
                                    End If
                                    If TypeOf myctrl Is CZeit Then
                                        Dim Zt As CZeit
                                        Zt = myctrl
                                        Select Case AttribNR
                                            Case 0
                                                ' For time, date and string fields, Vordergrundfarbe
                                                ' and Hintergrundfarbe are single values rather than
                                                ' arrays, so no index shift applies.
                                                Zt.Vordergrundfarbe = SaveColor(Wert)
                                            Case 1
                                                Zt.Hintergrundfarbe = SaveColor(Wert)
                                        End Select
                                    End If

                                    If TypeOf myctrl Is CDatum Then
                                        Dim Dt As CDatum
                                        Dt = myctrl
                                        Select Case AttribNR
                                            Case 0
                                                Dt.Vordergrundfarbe = SaveColor(Wert)
                                            Case 1
                                                Dt.Hintergrundfarbe = SaveColor(Wert)
                                        End Select
                                    End If
                                    If TypeOf myctrl Is CKreisZeiger Then
                                        Dim Liste As CKreisZeiger
                                        Liste = myctrl
                                        Select Case AttribNR
                                            Case 0
                                                ' CKreisZeiger receives its colour through the
                                                ' standard Control.ForeColor property rather than
                                                ' through a colour array of its own.
                                                Liste.ForeColor = SaveColor(Wert)
                                        End Select
                                    End If
                                    If TypeOf myctrl Is CASCIIZeichenkette Then
                                        Dim Zk As CASCIIZeichenkette
                                        Zk = myctrl
                                        Select Case AttribNR
                                            Case 0
                                                Zk.Vordergrundfarbe = SaveColor(Wert)
                                            Case 1
                                                Zk.Hintergrundfarbe = SaveColor(Wert)
                                        End Select
                                    End If
                                ' Only CFormFarbschalter and the three switch types react to this
                                ' range, and all other field types keep their colours.
                                Case 8 To 15
                                    ' Schußfarbe der Schalter
                                    ' Atribut 8 - 10   :   Farbe im Eingabe Zustand ( Steuer bit Gesetzt )
                                    ' Atribut 11 - 13  :   Farbe im Ausgabe Zustand ( Steuer Bit nicht gesetzt )
                                    ' Atribut 14 + 15   :   Schußfarbe im Eingabe Zustand / Bid und Inverse Farbe
                                    If TypeOf myctrl Is CFormFarbschalter Then
                                        Dim Schalter As CFormFarbschalter
                                        Schalter = myctrl
                                        Dim h As String
                                        h = Microsoft.VisualBasic.Right("000000" & Microsoft.VisualBasic.Hex$(Wert), 6)
                                        ' For CFormFarbschalter, attributes 8 to 15 do not go
                                        ' through SaveColor. Wert is written as hex, padded to six
                                        ' digits and cut to the last six, and the digit pairs are
                                        ' read back to front: digits 5-6 give red, 3-4 green and
                                        ' 1-2 blue. For example, Wert &H123456 gives red &H56 =
                                        ' 86, green &H34 = 52 and blue &H12 = 18, and Wert 255
                                        ' gives pure red. Bits above the lowest 24 are dropped,
                                        ' and a negative Wert such as -1 ends in "FFFFFF", which
                                        ' gives white. Füllfarben is indexed here by the raw
                                        ' number 8 to 15, not shifted down by 8 as for the other
                                        ' switch types.
                                        Schalter.Füllfarben(AttribNR) = System.Drawing.Color.FromArgb(Val("&H" & Mid$(Microsoft.VisualBasic.Right("000000" & Microsoft.VisualBasic.Hex$(Wert), 6), 5, 2)), Val("&H" & Mid$(Microsoft.VisualBasic.Right("000000" & Microsoft.VisualBasic.Hex$(Wert), 6), 3, 2)), Val("&H" & Mid$(Microsoft.VisualBasic.Right("000000" & Microsoft.VisualBasic.Hex$(Wert), 6), 1, 2)))
                                        ' As for attributes 0 to 7, the switch is repainted and
                                        ' FillForce runs after the new colour has been stored.
                                        Schalter.Invalidate()
                                        Schalter.FillForce()
                                    End If
                                    ' The switch types store attributes 8 to 15 at index 0 to 7 of
                                    ' Hintergrundfarben. For example, attribute 11 goes to index
                                    ' 3.
                                    If TypeOf myctrl Is CSchalter Then
                                        Dim Schalter As CSchalter
                                        Schalter = myctrl
                                        Schalter.Hintergrundfarben(AttribNR - 8) = SaveColor(Wert)
                                    End If
                                    If TypeOf myctrl Is CTaster Then
                                        Dim Schalter As CTaster
                                        Schalter = myctrl
                                        Schalter.Hintergrundfarben(AttribNR - 8) = SaveColor(Wert)
                                    End If
                                    If TypeOf myctrl Is cBitschalter Then
                                        Dim Schalter As cBitschalter
                                        Schalter = myctrl
                                        Schalter.Hintergrundfarben(AttribNR - 8) = SaveColor(Wert)
                                    End If

                                ' Left is written straight to the control in the form's client
                                ' coordinates, while layout stays suspended.
                                Case 16
                                    s.Left = Wert
                                Case 17
                                    ' Working on a copy lets the status bar offset be added
                                    ' without changing Wert.
                                    Dim lWert As Integer
                                    lWert = Wert



                                    ' The top position from the script is shifted by the status
                                    ' bar offset minus one. For example, with an offset of 25 and
                                    ' Wert 40, Top becomes 64. With an offset of 0, Wert is used
                                    ' unchanged. Left (16) and the CBildFormat Top (55) get no
                                    ' such shift.
                                    If fr.m_statusLeisteOffset <> 0 Then
                                        ' Wenn eine Statusleiste vorhanden ist, muss der Offset mit einbezogen werden
                                        lWert = lWert + (fr.m_statusLeisteOffset - 1)
                                    End If
                                    ' Top receives the shifted value. For example, Wert 0 with an
                                    ' offset of 25 places the field at 24.
                                    s.Top = lWert
                                Case 18
                                    ' Width and Height take Wert as given, with no range check,
                                    ' and the control's position stays as it was.
                                    s.Width = Wert
                                Case 19
                                    s.Height = Wert
                                Case 20 To 22
                                    ' Atribut 20 - 22   :   Schriftart 0 - 2
                                    If TypeOf myctrl Is CSchalter Then
                                        Dim Schalter As CSchalter
                                        Schalter = myctrl
                                        ' The font is passed on as the decimal text of Wert, so 3
                                        ' becomes "3". CASCIIZeichenkette has a single font, so
                                        ' each of 20, 21 and 22 overwrites it.
                                        Schalter.Schriftarten(AttribNR - 20) = Wert.ToString
                                    End If
                                    If TypeOf myctrl Is CTaster Then
                                        Dim Schalter As CTaster
                                        Schalter = myctrl
                                        Schalter.Schriftarten(AttribNR - 20) = Wert.ToString
                                    End If
                                    If TypeOf myctrl Is CMenü Then
                                        Dim Schalter As CMenü
                                        Schalter = myctrl
                                        Schalter.Schriftarten(AttribNR - 20) = Wert.ToString
                                    End If
                                    If TypeOf myctrl Is CMenüSchalter Then
                                        Dim Schalter As CMenüSchalter
                                        Schalter = myctrl
                                        Schalter.Schriftarten(AttribNR - 20) = Wert.ToString
                                    End If
                                    If TypeOf myctrl Is CDezimal Then
                                        Dim Feld As CDezimal
                                        Feld = myctrl
                                        Feld.Schriftarten(AttribNR - 20) = Wert.ToString
                                    End If
                                    If TypeOf myctrl Is CAufruf Then
                                        Dim Feld As CAufruf
                                        Feld = myctrl
                                        Feld.Schriftarten(AttribNR - 20) = Wert.ToString
                                    End If

                                    If TypeOf myctrl Is CASCIIZeichenkette Then
                                        Dim Feld As CASCIIZeichenkette
                                        Feld = myctrl
                                        Feld.Schriftart = Wert.ToString
                                    End If
                                ' Font sizes are stored as the plain number Wert. CTaster takes
                                ' fonts in the range above but gets no size here, and types not
                                ' listed in this case ignore it.
                                Case 30 To 32
                                    ' Schriftgrößen 0-2
                                    If TypeOf myctrl Is CSchalter Then
                                        Dim Schalter As CSchalter
                                        Schalter = myctrl
                                        ' Font sizes 30 to 32 map to index 0 to 2.
                                        ' CASCIIZeichenkette has a single size, so each of the
                                        ' three numbers sets it.
                                        Schalter.Schriftgrößen(AttribNR - 30) = Wert
                                    End If
                                    If TypeOf myctrl Is CDezimal Then
                                        Dim Feld As CDezimal
                                        Feld = myctrl
                                        Feld.Schriftgrößen(AttribNR - 30) = Wert
                                    End If
                                    If TypeOf myctrl Is CAufruf Then
                                        Dim Feld As CAufruf
                                        Feld = myctrl
                                        Feld.Schriftgrößen(AttribNR - 30) = Wert
                                    End If
                                    If TypeOf myctrl Is CMenü Then
                                        Dim Feld As CMenü
                                        Feld = myctrl
                                        Feld.Schriftgrößen(AttribNR - 30) = Wert
                                    End If
                                    If TypeOf myctrl Is CMenüSchalter Then
                                        Dim Feld As CMenüSchalter
                                        Feld = myctrl
                                        Feld.Schriftgrößen(AttribNR - 30) = Wert
                                    End If
                                    If TypeOf myctrl Is CASCIIZeichenkette Then
                                        Dim Feld As CASCIIZeichenkette
                                        Feld = myctrl
                                        Feld.Schriftgröße = Wert
                                    End If


                                ' Only the six listed types accept attribute 49. Wert is stored in
                                ' FüNull as given, and the field is refreshed at once with
                                ' Aktualisieren.
                                Case 49
                                    ' Attribut 49: 0 oder 255 soll angezeigt werden 
                                    If TypeOf myctrl Is CSchalter Then
                                        Dim Schalter As CSchalter
                                        Schalter = myctrl
                                        Schalter.FüNull = Wert
                                        ' CSchalter and CDezimal also clear m_bInitialized before
                                        ' Aktualisieren runs. CTaster, CMeldetext, CAnalogbalken
                                        ' and CMenüSchalter are refreshed without touching that
                                        ' flag.
                                        Schalter.m_bInitialized = False
                                        Schalter.Aktualisieren()
                                    End If
                                    If TypeOf myctrl Is CTaster Then
                                        Dim Schalter As CTaster
                                        Schalter = myctrl
                                        Schalter.FüNull = Wert
                                        Schalter.Aktualisieren()
                                    End If
                                    If TypeOf myctrl Is CDezimal Then
                                        Dim Schalter As CDezimal
                                        Schalter = myctrl
                                        Schalter.FüNull = Wert
                                        Schalter.m_bInitialized = False
                                        Schalter.Aktualisieren()
                                    End If
                                    If TypeOf myctrl Is CMeldetext Then
                                        Dim Schalter As CMeldetext
                                        Schalter = myctrl
                                        Schalter.FüNull = Wert
                                        Schalter.Aktualisieren()
                                    End If
                                    If TypeOf myctrl Is CAnalogbalken Then
                                        Dim Schalter As CAnalogbalken
                                        Schalter = myctrl
                                        Schalter.FüNull = Wert
                                        Schalter.Aktualisieren()
                                    End If
                                    If TypeOf myctrl Is CMenüSchalter Then
                                        Dim Schalter As CMenüSchalter
                                        Schalter = myctrl
                                        Schalter.FüNull = Wert
                                        Schalter.Aktualisieren()
                                    End If
                                ' Besides the six types that take texts, CBildFormat also reacts
                                ' to this range, but with geometry instead of texts.
                                Case 50 To 57
                                    ' Attribut 50 - 57: Feldtexte festlegen
                                    If TypeOf myctrl Is CSchalter Then
                                        Dim Schalter As CSchalter
                                        Schalter = myctrl
                                        ' Wert is stored as a text number, not as text. Attribute
                                        ' 50 fills index 0 and attribute 57 fills index 7.
                                        Schalter.iFeldtexte(AttribNR - 50) = Wert
                                        ' Invalidate requests a repaint so the new text number is
                                        ' drawn. No Aktualisieren call is made for texts.
                                        Schalter.Invalidate()
                                    End If
                                    If TypeOf myctrl Is CTaster Then
                                        Dim Schalter As CTaster
                                        Schalter = myctrl
                                        Schalter.iFeldtexte(AttribNR - 50) = Wert
                                        Schalter.Invalidate()
                                    End If
                                    If TypeOf myctrl Is CAufruf Then
                                        Dim Schalter As CAufruf
                                        Schalter = myctrl
                                        Schalter.iFeldtexte(AttribNR - 50) = Wert
                                        Schalter.Invalidate()
                                    End If
                                    If TypeOf myctrl Is CRezeptSchalter Then
                                        Dim Schalter As CRezeptSchalter
                                        Schalter = myctrl
                                        Schalter.iFeldtexte(AttribNR - 50) = Wert
                                        Schalter.Invalidate()
                                    End If
                                    If TypeOf myctrl Is CMenü Then
                                        Dim Schalter As CMenü
                                        Schalter = myctrl
                                        Schalter.iFeldtexte(AttribNR - 50) = Wert
                                        Schalter.Invalidate()
                                    End If
                                    If TypeOf myctrl Is CMenüSchalter Then
                                        Dim Schalter As CMenüSchalter
                                        Schalter = myctrl
                                        Schalter.iFeldtexte(AttribNR - 50) = Wert
                                        Schalter.Invalidate()
                                    End If
                                    ' For CBildFormat, only attributes 54 to 57 map to Left, Top,
                                    ' Width and Height. Attributes 50 to 53 change nothing on it,
                                    ' but BildFormatÄndern is still called with the current
                                    ' geometry.
                                    If TypeOf myctrl Is CBildFormat Then
                                        Dim Bild As CBildFormat
                                        Bild = myctrl
                                        Select Case AttribNR
                                            Case 54
                                                Bild.Left = Wert
                                            Case 55
                                                Bild.Top = Wert
                                            Case 56
                                                Bild.Width = Wert
                                            Case 57
                                                Bild.Height = Wert
                                        End Select
                                        ' The form's BildFormatÄndern receives the CBildFormat
                                        ' after its geometry has been set, so it works with the
                                        ' updated Left, Top, Width or Height.
                                        fr.BildFormatÄndern(Bild)
                                    End If
                                ' Attributes 60 to 64 each change one part of the process-variable
                                ' address. The part is written first to s for any field type and
                                ' then, for line charts, into the matching diagram entry.
                                Case 60
                                    ' Variablen
                                    ' VA_GR auf Wert Setzen
                                    If Wert > -1 And Wert < 256 Then
                                        Dim myPvAd As ModGlobal.PVADR
                                        ' The whole address is read into a local, changed, and
                                        ' assigned back, so that the PVADResse setter runs with
                                        ' the complete new address.
                                        myPvAd = s.PVADResse
                                        myPvAd.GR = Wert
                                        s.PVADResse = myPvAd
                                    End If


                                    ' This block runs in addition to the generic write above,
                                    ' because a CLinienDiagramm has already passed the
                                    ' CSteuerelement test and its PVADResse is updated as well.
                                    If TypeOf myctrl Is CLinienDiagramm Then
                                        Dim LD As CLinienDiagramm
                                        Dim LDtmp As LDInfo
                                        LD = myctrl
                                        ' A chart whose Diagramme list is Nothing keeps only the
                                        ' generic write above and is neither refreshed nor
                                        ' repainted.
                                        If Not LD.Diagramme Is Nothing Then
                                            ' Only the first diagram entry whose FeldNR equals the
                                            ' chart's own field number is changed, and it is
                                            ' locked while its address member is written.
                                            ' Aktualisieren and Invalidate run after the loop even
                                            ' when no entry matched.
                                            For Each LDtmp In LD.Diagramme
                                                If LDtmp.FeldNR = LD.Feldnummer Then
                                                    ' SyncLock needs a reference type, so LDInfo is a
                                                    ' class and the lock is taken on the entry itself.
                                                    ' Other code that locks the same entry waits while
                                                    ' GR is written.
                                                    SyncLock LDtmp
                                                        LDtmp.PVAdresse.GR = Wert
                                                    End SyncLock
                                                    Exit For
                                                End If
                                            Next
                                            ' Aktualisieren refreshes the chart first, and
                                            ' Invalidate then schedules the repaint.
                                            LD.Aktualisieren()
                                            LD.Invalidate()
                                        End If
                                    End If

                                Case 61
                                    ' Variablen
                                    ' VA_PV auf Wert Setzen
                                    If Wert > -1 And Wert < 256 Then
                                        Dim myPvAd As ModGlobal.PVADR
                                        myPvAd = s.PVADResse
                                        myPvAd.PV = Wert
                                        s.PVADResse = myPvAd
                                    End If


                                    If TypeOf myctrl Is CLinienDiagramm Then
                                        Dim LD As CLinienDiagramm
                                        Dim LDtmp As LDInfo
                                        LD = myctrl
                                        If Not LD.Diagramme Is Nothing Then
                                            For Each LDtmp In LD.Diagramme
                                                If LDtmp.FeldNR = LD.Feldnummer Then
                                                    SyncLock LDtmp
                                                        LDtmp.PVAdresse.PV = Wert
                                                    End SyncLock
                                                    Exit For
                                                End If
                                            Next
                                            LD.Aktualisieren()
                                            LD.Invalidate()
                                        End If
                                    End If

                                Case 62
                                    ' Variablen
                                    ' VA_Offset auf Wert Setzen
                                    If Wert > -1 And Wert < 17 Then
                                        Dim myPvAd As ModGlobal.PVADR
                                        myPvAd = s.PVADResse
                                        myPvAd.Offset = Wert
                                        s.PVADResse = myPvAd
                                    End If


                                    If TypeOf myctrl Is CLinienDiagramm Then
                                        Dim LD As CLinienDiagramm
                                        Dim LDtmp As LDInfo
                                        LD = myctrl
                                        If Not LD.Diagramme Is Nothing Then
                                            For Each LDtmp In LD.Diagramme
                                                If LDtmp.FeldNR = LD.Feldnummer Then
                                                    SyncLock LDtmp
                                                        LDtmp.PVAdresse.Offset = Wert
                                                    End SyncLock
                                                    Exit For
                                                End If
                                            Next
                                            LD.Aktualisieren()
                                            LD.Invalidate()
                                        End If
                                    End If

                                Case 63
                                    ' Variablen
                                    ' VA_Bitanzahl auf Wert Setzen
                                    If Wert > -1 And Wert < 4097 Then
                                        Dim myPvAd As ModGlobal.PVADR
                                        myPvAd = s.PVADResse
                                        myPvAd.BitAnzahl = Wert
                                        s.PVADResse = myPvAd
                                    End If


                                    If TypeOf myctrl Is CLinienDiagramm Then
                                        Dim LD As CLinienDiagramm
                                        Dim LDtmp As LDInfo
                                        LD = myctrl
                                        If Not LD.Diagramme Is Nothing Then
                                            For Each LDtmp In LD.Diagramme
                                                If LDtmp.FeldNR = LD.Feldnummer Then
                                                    SyncLock LDtmp
                                                        LDtmp.PVAdresse.BitAnzahl = Wert
                                                    End SyncLock
                                                    Exit For
                                                End If
                                            Next
                                            LD.Aktualisieren()
                                            LD.Invalidate()
                                        End If
                                    End If

                                Case 64
                                    ' Variablen
                                    ' VA_HAT auf Wert Setzen
                                    If Wert > -1 And Wert < 32767 Then
                                        Dim myPvAd As ModGlobal.PVADR
                                        myPvAd = s.PVADResse
                                        myPvAd.ArrayIndex = Wert
                                        s.PVADResse = myPvAd
                                    End If


                                    If TypeOf myctrl Is CLinienDiagramm Then
                                        Dim LD As CLinienDiagramm
                                        Dim LDtmp As LDInfo
                                        LD = myctrl
                                        If Not LD.Diagramme Is Nothing Then
                                            For Each LDtmp In LD.Diagramme
                                                If LDtmp.FeldNR = LD.Feldnummer Then
                                                    SyncLock LDtmp
                                                        ' As with the other address parts, the diagram entry
                                                        ' receives Wert unchecked, so 32767 reaches it even
                                                        ' though s.PVADResse did not take it.
                                                        LDtmp.PVAdresse.ArrayIndex = Wert
                                                    End SyncLock
                                                    Exit For
                                                End If
                                            Next
                                            LD.Aktualisieren()
                                            LD.Invalidate()
                                        End If
                                    End If

                                ' Attribute 90 sets the scaling factor. CDezimal is handled in the
                                ' first branch, and every other field type goes to the Else
                                ' branch.
                                Case 90
                                    If TypeOf myctrl Is CDezimal Then
                                        Dim Deziml As CDezimal
                                        Deziml = myctrl
                                        Dim d As Decimal
                                        ' A negative Wert stands for a divisor: -10 gives 1 / -10
                                        ' = -0.1, which is negated to a factor of 0.1, and -4
                                        ' gives 0.25. Zero and positive values are used as they
                                        ' are, so 0 gives a factor of 0. Controls that are not
                                        ' CDezimal take Wert unchanged in the Else branch, so a
                                        ' negative number there stays a negative factor.
                                        If Wert < 0 Then
                                            ' Wert is an Integer, but the / operator always
                                            ' divides as Double in Visual Basic, so the fraction
                                            ' survives until it is converted to Decimal. Wert -3
                                            ' therefore gives a factor close to 0.3333 rather than
                                            ' an exact third.
                                            d = 1 / Wert
                                            d = -d
                                        Else
                                            d = Wert
                                        End If
                                        Deziml.Faktor = d
                                        ' As with attribute 49, m_bInitialized is cleared and
                                        ' Aktualisieren is called, so the field is refreshed with
                                        ' the new factor.
                                        Deziml.m_bInitialized = False
                                        Deziml.Aktualisieren()
                                    Else
                                        s.Faktor = Convert.ToDecimal(Wert)
                                    End If

                                Case 91
                                    ' The offset is taken as Wert for every field type, with no
                                    ' special handling of negative numbers and no refresh call.
                                    s.Offset = Wert

                                Case 92
                                    If TypeOf myctrl Is CDezimal Then
                                        Dim Deziml As CDezimal
                                        Deziml = myctrl

                                        ' Wert is stored in Nachkommastellen without a range
                                        ' check, and the field is refreshed in the same way as for
                                        ' the factor. Field types other than CDezimal ignore
                                        ' attribute 92.
                                        Deziml.Nachkommastellen = Wert
                                        Deziml.m_bInitialized = False
                                        Deziml.Aktualisieren()
                                    End If
                                ' Attributes 97 and 98 do nothing beyond the change flags already
                                ' set above.
                                Case 97
                                Case 98

                                Case 99
                                    ' Feld Nicht anzeigen
                                    Dim Änderung As Boolean
                                    Änderung = False
                                    FeldNR = FeldNR
                                    ' Das Script wandte das Ausblenden des Feldes auch an, wenn es nicht sichtbar war.
                                    Dim anzeigebDa As Boolean = True
                                    ' The layer test runs only when Projekt.LayerSteuerwort has a
                                    ' BitAnzahl of exactly 16. The current word is read from
                                    ' LayerSteuerwortWert.
                                    If Projekt.LayerSteuerwort.BitAnzahl = 16 Then
                                        Dim ws As Long
                                        Dim layerNr As Integer
                                        ' The visibility request is honoured only when the field's
                                        ' layer is shown. This test applies only when the layer
                                        ' control word is 16 bits wide; for any other width the
                                        ' request always goes through. Bit layerNr of the word
                                        ' must be set: with word 9 (binary 1001), layer 3 passes
                                        ' because 9 And 8 = 8, but layer 2 fails because 9 And 4 =
                                        ' 0. When the test fails, attribute 99 changes nothing for
                                        ' this field, neither Visible nor Status, and
                                        ' Geändert_durchScript stays True.
                                        ws = CLng("&H" & Hex(LayerSteuerwortWert))
                                        layerNr = s.LayerNR

                                        ' 2 ^ layerNr is a Double that is converted to a whole
                                        ' number for the And. Layer 0 therefore tests the lowest
                                        ' bit, the one with value 1.
                                        If (ws And 2 ^ layerNr) <> 0 Then
                                        Else
                                            anzeigebDa = False
                                        End If
                                    Else
                                    End If
                                    ' When the layer test fails, nothing else in this case runs,
                                    ' so glb_FeldEingabeÄnderung_durchScripte is not raised
                                    ' either.
                                    If anzeigebDa Then
                                        Select Case Wert
                                            Case 0
                                                ' Element nicht anzeigen
                                                If s.Visible Then s.Visible = False : Änderung = True Else s.Geändert_durchScript = False
                                                ' Status is read, changed and assigned back as a
                                                ' whole, so the setter runs with the new visibility.
                                                Dim st As FieldStatus
                                                ' Unlike Visible, Status.Invisible is written on
                                                ' every call that gets this far, even when the field
                                                ' was already hidden.
                                                st = s.Status
                                                st.Invisible = True
                                                s.Status = st

                                            ' Any Wert other than 0, including negative values,
                                            ' shows the field and clears Status.Invisible.
                                            Case Else
                                                ' Element anzeigen
                                                If Not s.Visible Then s.Visible = True : Änderung = True Else s.Geändert_durchScript = False

                                                Dim st As FieldStatus
                                                st = s.Status
                                                st.Invisible = False
                                                s.Status = st

                                        End Select
                                        ' The input-change flag is separate from
                                        ' glb_FeldÄnderung_durchScripte, which was set above. It
                                        ' is raised only when visibility really flipped.
                                        If Änderung Then glb_FeldEingabeÄnderung_durchScripte = True
                                    End If
                                ' Attribute 100 is not subject to the layer test. Wert 0 disables
                                ' the field, and any other value, negative ones included, enables
                                ' it.
                                Case 100
                                    ' Feld Deaktivieren
                                    FeldNR = FeldNR
                                    Select Case Wert
                                        Case 0
                                            ' Element Deaktivieren
                                            If s.Enabled Then
                                                s.Enabled = False
                                                ' Invalidate makes the control redraw in its new
                                                ' enabled state.
                                                s.Invalidate()
                                                Dim st As FieldStatus
                                                st = s.Status
                                                st.Disabled = True
                                                s.Status = st
                                                ' The input change flag is raised only on a real
                                                ' switch, the same rule that attribute 99 uses for
                                                ' visibility.
                                                glb_FeldEingabeÄnderung_durchScripte = True
                                            Else
                                                s.Geändert_durchScript = False
                                            End If
                                        Case Else
                                            ' Element Aktivieren
                                            If Not s.Enabled Then
                                                s.Enabled = True
                                                s.Invalidate()
                                                Dim st As FieldStatus
                                                st = s.Status
                                                st.Disabled = False
                                                s.Status = st
                                                glb_FeldEingabeÄnderung_durchScripte = True
                                            Else
                                                s.Geändert_durchScript = False
                                            End If
                                    End Select
                                Case 101
                                    ' Only CTabelle reacts to attribute 101. Other field types are
                                    ' flagged as changed but otherwise left as they are.
                                    If TypeOf myctrl Is CTabelle Then
                                        Dim Liste As CTabelle
                                        Liste = myctrl
                                        ' Values other than 0 and 1 leave Neuzeichnen as it is.
                                        If Wert = 0 Then Liste.Neuzeichnen = False
                                        If Wert = 1 Then Liste.Neuzeichnen = True
                                    End If

                                Case 102
                                    ' For DBReportPro, any Wert sets ForceRefresh to True, because
                                    ' Wert itself is not read. Other field types ignore this
                                    ' attribute.
                                    If TypeOf myctrl Is DBReportPro Then
                                        Dim Liste As DBReportPro
                                        Liste = myctrl
                                        Liste.ForceRefresh = True
                                        ' Setting Liste to Nothing clears only the local
                                        ' reference, and the control stays on the form.
                                        Liste = Nothing
                                    Else
                                    End If
                                ' Attribute 103 does not use Wert. The click is raised on
                                ' CRezeptSchalter through extClick and on CMenü through ExtClick,
                                ' and other types do nothing.
                                Case 103
                                    ' ClickEvent wird ausgelöst
                                    If TypeOf myctrl Is CRezeptSchalter Then
                                        Dim Liste As CRezeptSchalter
                                        Liste = myctrl
                                        Liste.extClick()
                                    End If
                                    If TypeOf myctrl Is CMenü Then
                                        Dim Liste As CMenü
                                        Liste = myctrl
                                        Liste.ExtClick()
                                        Liste = Nothing
                                    End If

                                Case 104
                                    ' Passwortvergabe
                                    Try
                                        ' The password is assigned only when it differs, and any
                                        ' exception from the setter is ignored.
                                        If Wert <> s.Passwort Then s.Passwort = Wert
                                    Catch ex As Exception
                                    End Try

                                Case 105
                                    ' 0=Ausgabe Element,   Alles andere: Eingabe Element



                                    Dim TrueFalse As Boolean
                                    ' haveChanges records whether any block below changed a
                                    ' field's mode. It stays False when the mode already matched
                                    ' or when the type is not listed.
                                    Dim haveChanges As Boolean
                                    haveChanges = False
                                    TrueFalse = False
                                    ' Zero makes the field an output element and any other value
                                    ' makes it an input element. Only the types listed below
                                    ' react; any other control ignores this attribute.
                                    If Wert = 0 Then
                                        TrueFalse = False
                                    Else
                                        TrueFalse = True
                                    End If


                                    If TypeOf myctrl Is CSchalter Then
                                        Dim Schalter As CSchalter
                                        Schalter = myctrl
                                        ' Eingabefeld is compared first, so a field already in the
                                        ' requested mode is neither written nor repainted.
                                        If Schalter.Eingabefeld <> TrueFalse Then
                                            Schalter.Eingabefeld = TrueFalse
                                            haveChanges = True
                                            Schalter.Invalidate()
                                        End If
                                    End If
                                    If TypeOf myctrl Is CTaster Then
                                        Dim Schalter As CTaster
                                        Schalter = myctrl
                                        If Schalter.Eingabefeld <> TrueFalse Then
                                            Schalter.Eingabefeld = TrueFalse
                                            haveChanges = True
                                            Schalter.Invalidate()
                                        End If
                                    End If
                                    If TypeOf myctrl Is CDezimal Then
                                        Dim Schalter As CDezimal
                                        Schalter = myctrl
                                        If Schalter.Eingabefeld <> TrueFalse Then
                                            Schalter.Eingabefeld = TrueFalse
                                            haveChanges = True
                                            Schalter.Invalidate()
                                        End If
                                    End If
                                    If TypeOf myctrl Is CAnalogbalken Then
                                        Dim Schalter As CAnalogbalken
                                        Schalter = myctrl
                                        If Schalter.Eingabefeld <> TrueFalse Then
                                            Schalter.Eingabefeld = TrueFalse
                                            haveChanges = True
                                            Schalter.Invalidate()
                                        End If
                                    End If
                                    If TypeOf myctrl Is CMeldetext Then
                                        Dim Schalter As CMeldetext
                                        Schalter = myctrl
                                        If Schalter.Eingabefeld <> TrueFalse Then
                                            Schalter.Eingabefeld = TrueFalse
                                            haveChanges = True
                                            Schalter.Invalidate()
                                        End If
                                    End If
                                    If TypeOf myctrl Is CMenü Then
                                        Dim Schalter As CMenü
                                        Schalter = myctrl
                                        If Schalter.Eingabefeld <> TrueFalse Then
                                            Schalter.Eingabefeld = TrueFalse
                                            haveChanges = True
                                            Schalter.Invalidate()
                                        End If
                                    End If
                                    If TypeOf myctrl Is CMenüSchalter Then
                                        Dim Schalter As CMenüSchalter
                                        Schalter = myctrl
                                        If Schalter.Eingabefeld <> TrueFalse Then
                                            Schalter.Eingabefeld = TrueFalse
                                            haveChanges = True
                                            Schalter.Invalidate()
                                        End If
                                    End If
                                    If TypeOf myctrl Is CAufruf Then
                                        Dim Schalter As CAufruf
                                        Schalter = myctrl
                                        If Schalter.Eingabefeld <> TrueFalse Then
                                            Schalter.Eingabefeld = TrueFalse
                                            haveChanges = True
                                            Schalter.Invalidate()
                                        End If
                                    End If
                                    If TypeOf myctrl Is CAppEnde Then
                                        Dim Schalter As CAppEnde
                                        Schalter = myctrl
                                        If Schalter.Eingabefeld <> TrueFalse Then
                                            Schalter.Eingabefeld = TrueFalse
                                            haveChanges = True
                                            Schalter.Invalidate()
                                        End If
                                    End If
                                    If TypeOf myctrl Is CRezeptSchalter Then
                                        Dim Schalter As CRezeptSchalter
                                        Schalter = myctrl
                                        If Schalter.Eingabefeld <> TrueFalse Then
                                            Schalter.Eingabefeld = TrueFalse
                                            haveChanges = True
                                            Schalter.Invalidate()
                                        End If
                                    End If
                                    If TypeOf myctrl Is CLinienDiagramm Then
                                        Dim Schalter As CLinienDiagramm
                                        Schalter = myctrl
                                        If Schalter.Eingabefeld <> TrueFalse Then
                                            Schalter.Eingabefeld = TrueFalse
                                            haveChanges = True
                                            Schalter.Invalidate()
                                        End If
                                    End If
                                    If TypeOf myctrl Is CZeit Then
                                        Dim Schalter As CZeit
                                        Schalter = myctrl
                                        If Schalter.Eingabefeld <> TrueFalse Then
                                            Schalter.Eingabefeld = TrueFalse
                                            haveChanges = True
                                            Schalter.Invalidate()
                                        End If
                                    End If
                                    If TypeOf myctrl Is CDatum Then
                                        Dim Schalter As CDatum
                                        Schalter = myctrl
                                        If Schalter.Eingabefeld <> TrueFalse Then
                                            Schalter.Eingabefeld = TrueFalse
                                            haveChanges = True
                                            Schalter.Invalidate()
                                        End If
                                    End If

                                    If TypeOf myctrl Is CASCIIZeichenkette Then
                                        Dim Schalter As CASCIIZeichenkette
                                        Schalter = myctrl
                                        If Schalter.Eingabefeld <> TrueFalse Then
                                            Schalter.Eingabefeld = TrueFalse
                                            haveChanges = True
                                            Schalter.Invalidate()
                                        End If
                                    End If

                                    ' The form's input field list is rebuilt only when at least
                                    ' one control actually switched mode, so the set of enterable
                                    ' fields matches the new modes.
                                    If haveChanges Then
                                        ' glb_FeldEingabeÄnderung_durchScripte is raised for
                                        ' attribute 105 only at this point. When no mode changed,
                                        ' Geändert_durchScript stays True, unlike with attributes
                                        ' 99 and 100.
                                        glb_FeldEingabeÄnderung_durchScripte = True
                                        fr.EingabeFeldListeAnlegen()
                                        ' fr.Invalidate repaints the whole form after the input
                                        ' list has been rebuilt.
                                        fr.Invalidate()
                                    End If

                                ' Only DBReportPro handles the report attributes 200 to 233. Other
                                ' field types ignore them but are still flagged as changed.
                                Case 200 To 209
                                    ' Datenreihe Offset ändern
                                    ' reports
                                    If TypeOf myctrl Is DBReportPro Then
                                        Dim InnerChild As DBReportPro = myctrl
                                        ' Attributes 200 to 209 select data series 0 to 9. For
                                        ' example, attribute 203 sets the offset of series 3. The
                                        ' same shift by the range start applies to the factor
                                        ' (210) and scale field (220) ranges below.
                                        InnerChild.SetOffset(AttribNR - 200, Wert)
                                        ' Clearing InnerChild drops only the local reference to
                                        ' the report.
                                        InnerChild = Nothing
                                    End If
                                Case 210 To 219
                                    ' Datenreihe Factor ändern
                                    If TypeOf myctrl Is DBReportPro Then
                                        Dim InnerChild As DBReportPro = myctrl
                                        ' For example, attribute 212 sets the factor of data
                                        ' series 2 to Wert.
                                        InnerChild.SetFactor(AttribNR - 210, Wert)
                                        InnerChild = Nothing
                                    End If
                                Case 220 To 229
                                    ' ScaleAndOffsetField Adresse ändern
                                    ' reports
                                    If TypeOf myctrl Is DBReportPro Then
                                        Dim InnerChild As DBReportPro = myctrl
                                        ' Attribute 225 sets the scale field number of series 5,
                                        ' and Wert is passed on as given.
                                        InnerChild.SetScaleFieldNr(AttribNR - 220, Wert)
                                        InnerChild = Nothing
                                    End If
                                Case 230
                                    ' Gridline Width ändern
                                    ' reports
                                    If TypeOf myctrl Is DBReportPro Then
                                        Dim InnerChild As DBReportPro = myctrl
                                        ' Attributes 230 and 231 pass Wert as one value for the
                                        ' whole report rather than for a single series.
                                        InnerChild.SetGridWidth(Wert)
                                        InnerChild = Nothing
                                    End If
                                Case 231
                                    ' Scalenline Height ändern
                                    ' reports
                                    If TypeOf myctrl Is DBReportPro Then
                                        Dim InnerChild As DBReportPro = myctrl
                                        InnerChild.SetGridHeight(Wert)
                                        InnerChild = Nothing
                                    End If
                                Case 232
                                    'x-Axe label stepping 
                                    'reports
                                    If TypeOf myctrl Is DBReportPro Then
                                        Dim InnerChild As DBReportPro = myctrl
                                        ' Wert is handed to SetXAxisLabelingStepping unchanged,
                                        ' and as with 230 and 231 no refresh is triggered here.
                                        InnerChild.SetXAxisLabelingStepping(Wert)
                                        InnerChild = Nothing
                                    End If

                                ' Attribute 233 is the only report attribute here that calls
                                ' Aktualisieren itself. Attributes 200 to 232 rely on the report's
                                ' own setter methods.
                                Case 233
                                    'Das Anzuzeigende Datensegment scripten
                                    'reports
                                    If TypeOf myctrl Is DBReportPro Then
                                        ' The segment is set before Restart and Aktualisieren, so
                                        ' the refresh already uses the new segment.
                                        CType(myctrl, DBReportPro).Segment = Wert
                                        ' Restart is set before Aktualisieren, so the refresh runs
                                        ' with the restart already requested.
                                        CType(myctrl, DBReportPro).Restart = True
                                        CType(myctrl, DBReportPro).Aktualisieren()
                                    End If

                            End Select
                            Finally
                                ' The control's layout resumes before the form's, the reverse of
                                ' the order in which they were suspended. ResumeLayout without
                                ' arguments also carries out any layout left pending.
                                s.ResumeLayout()
                                fr.ResumeLayout()
                            End Try
                            ' Only the first CSteuerelement with this field number is handled.
                            ' Later controls with the same number are left untouched.
                            Exit For
                        End If
                    End If
                Next
            Catch ex As Exception
                ' Every exception is swallowed here. Changes and flags set before the failure
                ' remain in place, and the script carries on.
                Dim tmp As String = ex.ToString
                tmp = tmp
            End Try
        End Sub
#End Region

    End Class
End Class
