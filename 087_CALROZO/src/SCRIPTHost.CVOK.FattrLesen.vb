' Implements the script-facing IVOK calls that let a script store protocol database names, set a
' per-channel flag, choose a cursor kind, and read or write numbered attributes of the fields
' shown on the form fr. On each call, ReadFattr and WriteFattr decide whether to run directly or
' on fr's thread. When ScriptEngine_Threaded is set or Projekt.FB is not Nothing, they set
' Bildwechsel.ScriptAktiv and go through fr.Invoke, which waits for the result, or fr.BeginInvoke,
' which does not. The read itself, DG_ReadFattr, looks for the field number first among
' fr.labelliste and then among fr's CSteuerelement controls, and maps the attribute number onto a
' property whose meaning depends on the control's concrete type. Errors are caught and discarded
' in SetProtDBName, Vkk32B_HL, DG_ReadFattr and WriteFattr, so callers get no error signal and a
' failed read yields 0.
Partial Public Class SCRIPTHost
    Partial Public Class CVOK
        Implements ScriptingInterfaces.Lannetec.IVOK
        Implements FB_Interfaces.Lannetec.IVOK
        ''' <summary>
        ''' Stores the name in Projekt.ProtokollNamen under Segmentnr, replacing any name stored
        ''' there before. Whether a segment number outside the collection is accepted depends on
        ''' ProtokollNamen. Any exception the assignment raises is swallowed, so the script gets no
        ''' indication that nothing was stored.
        ''' </summary>
        Sub SetProtDBName(ByVal Segmentnr As Integer, ByVal vaDBName As String) Implements ScriptingInterfaces.Lannetec.IVOK.SetProtDBName, FB_Interfaces.Lannetec.IVOK.SetProtDBName
            Try
                Projekt.ProtokollNamen(Segmentnr) = vaDBName
            Catch ex As Exception

            End Try
        End Sub
        ''' <summary>
        ''' The channel number from the script counts from 1 while Kanal_Info is indexed from 0, so
        ''' channel 1 sets Kanal_Info(0). va32B_Typ acts as a flag: only 0 clears Vkk32B_HL, and
        ''' every other value, negative ones included, sets it, so 1, 2 and -1 all mean True.
        ''' </summary>
        Sub Vkk32B_HL(ByVal vaVKKNR As Integer, ByVal va32B_Typ As Integer) Implements ScriptingInterfaces.Lannetec.IVOK.Vkk32B_HL, FB_Interfaces.Lannetec.IVOK.Vkk32B_HL
            Try
                If (va32B_Typ = 0) Then
                    ' If Kanal_Info has no element at vaVKKNR - 1, as for channel 0, the access
                    ' throws and the empty Catch discards it, leaving every channel unchanged.
                    Kanal_Info(vaVKKNR - 1).Vkk32B_HL = False
                Else : Kanal_Info(vaVKKNR - 1).Vkk32B_HL = True
                End If
            Catch ex As Exception

            End Try
        End Sub
        Sub ProtocollToDatabase(ByVal BildNR As Integer, ByVal Connection As String) Implements ScriptingInterfaces.Lannetec.IVOK.ProtocollToDatabase, FB_Interfaces.Lannetec.IVOK.ProtocollToDatabase

        End Sub
        ''' <summary>
        ''' The argument is passed ByRef but only read; it is stored in glbCursorArt.
        ''' </summary>
        Sub FCursor(ByRef vaFCurs As Integer) Implements ScriptingInterfaces.Lannetec.IVOK.FCursor, FB_Interfaces.Lannetec.IVOK.FCursor
            glbCursorArt = vaFCurs
        End Sub
        ''' <summary>
        ''' Reads the low 24 bits of Value as a colour with blue in the top byte and red in the
        ''' lowest, the reverse of the layout ToArgb produces, and returns it fully opaque. For
        ''' example &amp;H123456 becomes red &amp;H56 (86), green &amp;H34 (52), blue &amp;H12 (18),
        ''' and 255 (&amp;HFF) becomes pure red.
        ''' </summary>
        Private Function SaveColor(ByVal Value As Integer) As Color
            Dim colstring As String
            ' Hex gives uppercase digits without leading zeros. Padding and keeping the rightmost
            ' six yields exactly six digits, so 255 becomes 0000FF. Anything wider than 24 bits
            ' loses its top digits: -1 gives FFFFFFFF, which becomes FFFFFF, white.
            colstring = Right("000000" & Hex(Value), 6)
            ' Mid counts from 1: characters 5 to 6 give red, 3 to 4 green, 1 to 2 blue. Val reads
            ' the &H prefix as hexadecimal and returns a Double, which is narrowed to the Integer
            ' channel values FromArgb takes. Each pair is at most FF, so every channel stays
            ' within 0 to 255.
            Return (Color.FromArgb(Val("&H" & Mid(colstring, 5, 2)), Val("&H" & Mid(colstring, 3, 2)), Val("&H" & Mid(colstring, 1, 2))))
        End Function
        ''' <summary>
        ''' The signature must match DG_ReadFattr so AddressOf can bind it; this delegate is what
        ''' fr.Invoke carries to fr's thread.
        ''' </summary>
        Private Delegate Function DG_TYPE_ReadFattr(ByVal FeldNR As Integer, ByVal AttribNR As Integer) As Integer
        ''' <summary>
        ''' Script entry point for reading attribute AttribNR of field FeldNR. All the lookup work
        ''' is in DG_ReadFattr; this method only chooses the thread it runs on.
        ''' </summary>
        Function ReadFattr(ByVal FeldNR As Integer, ByVal AttribNR As Integer) As Integer Implements ScriptingInterfaces.Lannetec.IVOK.ReadFattr, FB_Interfaces.Lannetec.IVOK.ReadFattr
            ' When the script engine runs on its own thread, or Projekt.FB is not Nothing, fr's
            ' controls are reached through fr.Invoke. Invoke runs DG_ReadFattr on the thread that
            ' owns fr and blocks until it returns. Otherwise the call is made directly.
            If ScriptEngine_Threaded OrElse Projekt.FB <> Nothing Then
                ' ScriptAktiv is set before every marshalled read and is not cleared anywhere in
                ' this method.
                Bildwechsel.ScriptAktiv = True
                Dim d As New DG_TYPE_ReadFattr(AddressOf DG_ReadFattr)
                ' Invoke hands back the delegate's result as Object, and CInt unboxes it.
                ' Exceptions inside DG_ReadFattr do not arrive here, because it catches them and
                ' returns 0. Exceptions raised by Invoke itself are not caught in this method.
                Return CInt(fr.Invoke(d, New Object() {FeldNR, AttribNR}))
            Else
                ' The direct path runs DG_ReadFattr on the calling thread and leaves
                ' Bildwechsel.ScriptAktiv untouched.
                Return DG_ReadFattr(FeldNR, AttribNR)
            End If
        End Function
        ''' <summary>
        ''' Turns a field number and an attribute number into an Integer. The first label whose
        ''' FeldNum equals FeldNR answers attribute 99. Otherwise the first CSteuerelement among
        ''' fr.Controls whose Feldnummer equals FeldNR answers, and its concrete type decides which
        ''' property the attribute number reads. Colours come back as ToArgb values and flags as 1
        ''' or 0. An attribute the matched type does not support, or any exception, yields 0.
        ''' </summary>
        Function DG_ReadFattr(ByVal FeldNR As Integer, ByVal AttribNR As Integer) As Integer
            Dim st As CSteuerelement
            Dim Komponent As [Global].CControl
            Dim found As Boolean

            Dim Ix As Integer
            ' Stays 0 unless a branch sets it, and is what the method returns when no branch
            ' returns early. Every branch that sets it returns the same value straight away.
            Dim FinalReadFattr As Integer

            Try
                ' Labels are searched before controls, so for attribute 99 a label that shares its
                ' field number with a control wins. Every entry of labelliste must be a
                ' [Global].CControl. Any other entry makes DirectCast throw, the Catch ends the
                ' whole read before the controls are searched, and the result is 0.
                If fr.labelliste.Count > 0 Then
                    Komponent = Nothing
                    found = False
                    For Ix = 0 To fr.labelliste.Count - 1
                        Komponent = DirectCast(fr.labelliste(Ix), [Global].CControl)
                        If Komponent.FeldNum = FeldNR Then
                            Select Case AttribNR
                                Case 99
                                    If Komponent.Visible Then
                                        FinalReadFattr = 1
                                        Return (1)
                                    Else
                                        FinalReadFattr = 0
                                        Return (0)
                                    End If
                                Case Else

                            End Select
                            ' A label with this field number and any attribute other than 99 stops
                            ' the label scan at that first match. The method then goes on to the
                            ' control search, so later labels with the same number are never
                            ' examined.
                            Exit For
                        End If
                    Next

                End If
                ' fr.Controls holds only the direct children of fr, so a control placed inside a
                ' panel or other container on the form is not found. Controls that are not
                ' CSteuerelement are skipped, so DBReportPro is reached below only if it also
                ' passes this test.
                For Each ctrl As Control In fr.Controls
                    If TypeOf ctrl Is CSteuerelement Then
                        st = DirectCast(ctrl, CSteuerelement)
                        ' Only the first control with a matching Feldnummer is examined, because
                        ' the loop exits after its Select Case. If that control's type does not
                        ' support AttribNR, the result is 0 even when a later control with the
                        ' same number would support it.
                        If st.Feldnummer = FeldNR Then
                            Select Case AttribNR
                                ' Attributes 0 to 7 are colour slots whose meaning depends on the
                                ' type. Each result is Color.ToArgb, a signed Integer with alpha
                                ' in the top byte, so opaque red comes back as &HFFFF0000, which
                                ' is -65536. A type not listed here, or a slot its inner Select
                                ' Case does not cover, reaches Exit For and yields 0.
                                Case 0 To 7 'Farben
                                    ' CFormFarbschalter indexes Füllfarben with AttribNR
                                    ' unshifted, both here and for 8 to 15, so slot 12 reads
                                    ' Füllfarben(12).
                                    If TypeOf ctrl Is CFormFarbschalter Then
                                        With DirectCast(ctrl, CFormFarbschalter)
                                            FinalReadFattr = .Füllfarben(AttribNR).ToArgb
                                            Return (.Füllfarben(AttribNR).ToArgb)
                                        End With
                                    End If
                                    If TypeOf ctrl Is CSchalter Then
                                        With DirectCast(ctrl, CSchalter)
                                            FinalReadFattr = .Vordergrundfarben(AttribNR).ToArgb
                                            Return (.Vordergrundfarben(AttribNR).ToArgb)
                                        End With
                                    End If
                                    If TypeOf ctrl Is CTaster Then
                                        With DirectCast(ctrl, CTaster)
                                            FinalReadFattr = .Vordergrundfarben(AttribNR).ToArgb
                                            Return (.Vordergrundfarben(AttribNR).ToArgb)
                                        End With
                                    End If
                                    ' CDezimal puts background colours first: 0 to 2 read
                                    ' Hintergrundfarben(0 to 2) and 3 to 5 read
                                    ' Vordergrundfarben(AttribNR - 3), so attribute 4 reads
                                    ' Vordergrundfarben(1). Attributes 6 and 7 match no Case here
                                    ' and end with 0.
                                    If TypeOf ctrl Is CDezimal Then
                                        With DirectCast(ctrl, CDezimal)
                                            Select Case AttribNR
                                                Case 0, 1, 2
                                                    Return (.Hintergrundfarben(AttribNR).ToArgb)
                                                Case 3 To 5
                                                    Return (.Vordergrundfarben(AttribNR - 3).ToArgb)
                                            End Select
                                        End With
                                    End If
                                    ' CAnalogbalken, and CMeldetext below, use the opposite order
                                    ' to CDezimal: 0 to 2 are foreground and 3 to 5 background, so
                                    ' attribute 4 reads Hintergrundfarben(1).
                                    If TypeOf ctrl Is CAnalogbalken Then
                                        With DirectCast(ctrl, CAnalogbalken)
                                            Select Case AttribNR
                                                Case 0, 1, 2
                                                    Return (.Vordergrundfarben(AttribNR).ToArgb)
                                                Case 3 To 5
                                                    Return (.Hintergrundfarben(AttribNR - 3).ToArgb)
                                            End Select
                                        End With
                                    End If
                                    If TypeOf ctrl Is CMeldetext Then
                                        With DirectCast(ctrl, CMeldetext)
                                            Select Case AttribNR
                                                Case 0, 1, 2
                                                    Return (.Vordergrundfarben(AttribNR).ToArgb)
                                                Case 3 To 5
                                                    Return (.Hintergrundfarben(AttribNR - 3).ToArgb)
                                            End Select
                                        End With
                                    End If
                                    ' CMenü and the four types after it have two colours per
                                    ' group. Attributes 0 and 1 read the foreground colours, and 2
                                    ' and 3 read Hintergrundfarben(AttribNR - 2), so attribute 3
                                    ' reads Hintergrundfarben(1). Attributes 4 to 7 yield 0 for
                                    ' these types.
                                    If TypeOf ctrl Is CMenü Then
                                        With DirectCast(ctrl, CMenü)
                                            Select Case AttribNR
                                                Case 0, 1
                                                    Return (.Vordergrundfarben(AttribNR).ToArgb)
                                                Case 2, 3
                                                    Return (.Hintergrundfarben(AttribNR - 2).ToArgb)
                                            End Select
                                        End With
                                    End If

                                    If TypeOf ctrl Is CMenüSchalter Then
                                        With DirectCast(ctrl, CMenüSchalter)
                                            Select Case AttribNR
                                                Case 0, 1
                                                    Return (.Vordergrundfarben(AttribNR).ToArgb)
                                                Case 2, 3
                                                    Return (.Hintergrundfarben(AttribNR - 2).ToArgb)
                                            End Select
                                        End With
                                    End If

                                    If TypeOf ctrl Is CAufruf Then
                                        With DirectCast(ctrl, CAufruf)
                                            Select Case AttribNR
                                                Case 0, 1
                                                    Return (.Vordergrundfarben(AttribNR).ToArgb)
                                                Case 2, 3
                                                    Return (.Hintergrundfarben(AttribNR - 2).ToArgb)
                                            End Select
                                        End With
                                    End If

                                    If TypeOf ctrl Is CAppEnde Then
                                        With DirectCast(ctrl, CAppEnde)
                                            Select Case AttribNR
                                                Case 0, 1
                                                    Return (.Vordergrundfarben(AttribNR).ToArgb)
                                                Case 2, 3
                                                    Return (.Hintergrundfarben(AttribNR - 2).ToArgb)
                                            End Select
                                        End With
                                    End If

                                    If TypeOf ctrl Is CRezeptSchalter Then
                                        With DirectCast(ctrl, CRezeptSchalter)
                                            Select Case AttribNR
                                                Case 0, 1
                                                    Return (.Vordergrundfarben(AttribNR).ToArgb)
                                                Case 2, 3
                                                    Return (.Hintergrundfarben(AttribNR - 2).ToArgb)
                                            End Select
                                        End With
                                    End If

                                    ' Only attribute 0 is read here. Hintergrundfarbe is returned
                                    ' as it is, without the ToArgb call the other colour reads
                                    ' make.
                                    If TypeOf ctrl Is CLinienDiagramm Then
                                        With DirectCast(ctrl, CLinienDiagramm)
                                            Select Case AttribNR
                                                Case 0
                                                    Return (.Hintergrundfarbe)
                                            End Select
                                        End With
                                    End If

                                    ' CZeit, CDatum and CASCIIZeichenkette each have one colour of
                                    ' each kind: 0 reads the foreground and 1 the background, each
                                    ' as ToArgb.
                                    If TypeOf ctrl Is CZeit Then
                                        With DirectCast(ctrl, CZeit)
                                            Select Case AttribNR
                                                Case 0
                                                    FinalReadFattr = .Vordergrundfarbe.ToArgb
                                                    Return (.Vordergrundfarbe.ToArgb)
                                                Case 1
                                                    FinalReadFattr = .Hintergrundfarbe.ToArgb
                                                    Return (.Hintergrundfarbe.ToArgb)
                                            End Select
                                            .Invalidate()
                                        End With
                                    End If

                                    If TypeOf ctrl Is CDatum Then
                                        With DirectCast(ctrl, CDatum)
                                            Select Case AttribNR
                                                Case 0
                                                    FinalReadFattr = .Vordergrundfarbe.ToArgb
                                                    Return (.Vordergrundfarbe.ToArgb)
                                                Case 1
                                                    FinalReadFattr = .Hintergrundfarbe.ToArgb
                                                    Return (.Hintergrundfarbe.ToArgb)
                                            End Select
                                        End With
                                    End If

                                    If TypeOf ctrl Is CASCIIZeichenkette Then
                                        With DirectCast(ctrl, CASCIIZeichenkette)
                                            Select Case AttribNR
                                                Case 0
                                                    FinalReadFattr = .Vordergrundfarbe.ToArgb
                                                    Return (.Vordergrundfarbe.ToArgb)
                                                Case 1
                                                    FinalReadFattr = .Hintergrundfarbe.ToArgb
                                                    Return (.Hintergrundfarbe.ToArgb)
                                            End Select
                                        End With
                                    End If

                                ' Attributes 8 to 15 are a second group of eight colour slots.
                                ' CSchalter and CTaster map them onto Hintergrundfarben(AttribNR -
                                ' 8), so attribute 10 reads Hintergrundfarben(2). Every type not
                                ' handled here yields 0.
                                Case 8 To 15 'Füllfarben
                                    If TypeOf ctrl Is CFormFarbschalter Then
                                        With DirectCast(ctrl, CFormFarbschalter)
                                            FinalReadFattr = .Füllfarben(AttribNR).ToArgb
                                            Return (.Füllfarben(AttribNR).ToArgb)
                                        End With
                                    End If
                                    If TypeOf ctrl Is CSchalter Then
                                        With DirectCast(ctrl, CSchalter)
                                            FinalReadFattr = .Hintergrundfarben(AttribNR - 8).ToArgb
                                            Return (.Hintergrundfarben(AttribNR - 8).ToArgb)
                                        End With
                                    End If
                                    If TypeOf ctrl Is CTaster Then
                                        With DirectCast(ctrl, CTaster)
                                            FinalReadFattr = .Hintergrundfarben(AttribNR - 8).ToArgb
                                            Return (.Hintergrundfarben(AttribNR - 8).ToArgb)
                                        End With
                                    End If
                                ' Attributes 16 to 19 work for any CSteuerelement. They return its
                                ' bounds in pixels relative to its parent's client area, which
                                ' here is always fr, because only direct children are searched.
                                Case 16 'X Position links
                                    FinalReadFattr = st.Left
                                    Return (st.Left)
                                Case 17 'Y Position oben
                                    FinalReadFattr = st.Top
                                    Return (st.Top)
                                Case 18 'Breite
                                    FinalReadFattr = st.Width
                                    Return (st.Width)
                                Case 19 'Höhe
                                    FinalReadFattr = st.Height
                                    Return (st.Height)
                                ' Attributes 30 to 32 are three font-size slots read as
                                ' Schriftgrößen(AttribNR - 30), so 31 reads index 1.
                                ' CASCIIZeichenkette has a single size and returns Schriftgröße
                                ' for all three. CTaster and the types not listed yield 0.
                                Case 30 To 32
                                    If TypeOf ctrl Is CSchalter Then
                                        With DirectCast(ctrl, CSchalter)
                                            FinalReadFattr = .Schriftgrößen(AttribNR - 30)
                                            Return (.Schriftgrößen(AttribNR - 30))
                                        End With
                                    End If
                                    If TypeOf ctrl Is CDezimal Then
                                        With DirectCast(ctrl, CDezimal)
                                            FinalReadFattr = .Schriftgrößen(AttribNR - 30)
                                            Return (.Schriftgrößen(AttribNR - 30))
                                        End With
                                    End If
                                    If TypeOf ctrl Is CAufruf Then
                                        With DirectCast(ctrl, CAufruf)
                                            FinalReadFattr = .Schriftgrößen(AttribNR - 30)
                                            Return (.Schriftgrößen(AttribNR - 30))
                                        End With
                                    End If
                                    If TypeOf ctrl Is CMenü Then
                                        With DirectCast(ctrl, CMenü)
                                            FinalReadFattr = .Schriftgrößen(AttribNR - 30)
                                            Return (.Schriftgrößen(AttribNR - 30))
                                        End With
                                    End If
                                    If TypeOf ctrl Is CMenüSchalter Then
                                        With DirectCast(ctrl, CMenüSchalter)
                                            FinalReadFattr = .Schriftgrößen(AttribNR - 30)
                                            Return (.Schriftgrößen(AttribNR - 30))
                                        End With
                                    End If
                                    If TypeOf ctrl Is CASCIIZeichenkette Then
                                        With DirectCast(ctrl, CASCIIZeichenkette)
                                            FinalReadFattr = .Schriftgröße
                                            Return (.Schriftgröße)
                                        End With
                                    End If

                                ' Attribute 49 reads FüNull, and only CSchalter, CTaster and
                                ' CDezimal answer it.
                                Case 49
                                    If TypeOf ctrl Is CSchalter Then
                                        With DirectCast(ctrl, CSchalter)
                                            FinalReadFattr = .FüNull
                                            Return (.FüNull)
                                        End With
                                    End If
                                    If TypeOf ctrl Is CTaster Then
                                        With DirectCast(ctrl, CTaster)
                                            FinalReadFattr = .FüNull
                                            Return (.FüNull)
                                        End With
                                    End If
                                    If TypeOf ctrl Is CDezimal Then
                                        With DirectCast(ctrl, CDezimal)
                                            FinalReadFattr = .FüNull
                                            Return (.FüNull)
                                        End With
                                    End If

                                ' Attributes 50 to 57 read Textparameter(AttribNR - 50), so 52
                                ' reads index 2, for the six types below that have Textparameter.
                                ' CBildFormat instead answers 54 to 57 with its Left, Top, Width
                                ' and Height, the same values 16 to 19 give, and for it 50 to 53
                                ' yield 0.
                                Case 50 To 57 'Textparameter
                                    If TypeOf ctrl Is CSchalter Then
                                        With DirectCast(ctrl, CSchalter)
                                            FinalReadFattr = .Textparameter(AttribNR - 50)
                                            Return (.Textparameter(AttribNR - 50))
                                        End With
                                    End If
                                    If TypeOf ctrl Is CTaster Then
                                        With DirectCast(ctrl, CTaster)
                                            FinalReadFattr = .Textparameter(AttribNR - 50)
                                            Return (.Textparameter(AttribNR - 50))
                                        End With
                                    End If
                                    If TypeOf ctrl Is CAufruf Then
                                        With DirectCast(ctrl, CAufruf)
                                            FinalReadFattr = .Textparameter(AttribNR - 50)
                                            Return (.Textparameter(AttribNR - 50))
                                        End With
                                    End If
                                    If TypeOf ctrl Is CRezeptSchalter Then
                                        With DirectCast(ctrl, CRezeptSchalter)
                                            FinalReadFattr = .Textparameter(AttribNR - 50)
                                            Return (.Textparameter(AttribNR - 50))
                                        End With
                                    End If
                                    If TypeOf ctrl Is CMenü Then
                                        With DirectCast(ctrl, CMenü)
                                            FinalReadFattr = .Textparameter(AttribNR - 50)
                                            Return (.Textparameter(AttribNR - 50))
                                        End With
                                    End If
                                    If TypeOf ctrl Is CMenüSchalter Then
                                        With DirectCast(ctrl, CMenüSchalter)
                                            FinalReadFattr = .Textparameter(AttribNR - 50)
                                            Return (.Textparameter(AttribNR - 50))
                                        End With
                                    End If
                                    If TypeOf ctrl Is CBildFormat Then
                                        With DirectCast(ctrl, CBildFormat)
                                            Select Case AttribNR
                                                Case 54
                                                    FinalReadFattr = .Left
                                                    Return (.Left)
                                                Case 55
                                                    FinalReadFattr = .Top
                                                    Return (.Top)
                                                Case 56
                                                    FinalReadFattr = .Width
                                                    Return (.Width)
                                                Case 57
                                                    FinalReadFattr = .Height
                                                    Return (.Height)
                                            End Select
                                        End With
                                    End If

                                ' Attributes 60 to 63 read the four parts of the control's
                                ' PVADResse and work for any CSteuerelement. Attribute 62 reads
                                ' PVADResse.Offset, which is a different property from the
                                ' control's own Offset read by 91.
                                Case 60
                                    FinalReadFattr = st.PVADResse.GR
                                    Return (st.PVADResse.GR)
                                Case 61
                                    FinalReadFattr = st.PVADResse.PV
                                    Return (st.PVADResse.PV)
                                Case 62
                                    FinalReadFattr = st.PVADResse.Offset
                                    Return (st.PVADResse.Offset)
                                Case 63
                                    FinalReadFattr = st.PVADResse.BitAnzahl
                                    Return (st.PVADResse.BitAnzahl)
                                ' If Faktor holds a fraction, CInt rounds it to the nearest whole
                                ' number, with halves going to the even one: 2.5 gives 2, 3.5
                                ' gives 4 and 0.4 gives 0. A factor beyond the Integer range
                                ' throws, and the Catch turns that into 0.
                                Case 90 'Faktor
                                    If TypeOf ctrl Is CDezimal Then
                                        With DirectCast(ctrl, CDezimal)
                                            FinalReadFattr = CInt(.Faktor)
                                            Return CInt(.Faktor)
                                        End With
                                    End If
                                ' Attribute 91 reads the control's own Offset for any
                                ' CSteuerelement, while 92 reads Nachkommastellen only for
                                ' CDezimal.
                                Case 91
                                    FinalReadFattr = st.Offset
                                    Return (st.Offset)
                                Case 92
                                    If TypeOf ctrl Is CDezimal Then
                                        With DirectCast(ctrl, CDezimal)
                                            FinalReadFattr = .Nachkommastellen
                                            Return (.Nachkommastellen)
                                        End With
                                    End If
                                ' A Visual Basic Case does not fall through into the next one. So
                                ' 97 and 98 here, and 101 to 103 below, match but read nothing;
                                ' the loop then exits and the result is 0.
                                Case 97
                                Case 98
                                ' Visible reports 1 only when the control would actually be shown.
                                ' In Windows Forms that also requires its parents to be visible,
                                ' so a field on a hidden form reads 0 even when its own flag is
                                ' set.
                                Case 99 'Visibility = Visible
                                    If st.Visible Then
                                        FinalReadFattr = 1
                                        Return (1)
                                    Else
                                        FinalReadFattr = 0
                                        Return (0)
                                    End If
                                ' Enabled likewise reads 0 when fr or another parent is disabled,
                                ' whatever the control's own setting.
                                Case 100 'Visibility = Enable
                                    If st.Enabled Then
                                        FinalReadFattr = 1
                                        Return (1)
                                    Else
                                        FinalReadFattr = 0
                                        Return (0)
                                    End If
                                Case 101
                                Case 102
                                Case 103
                                Case 104
                                    ' Attribute 104 returns Passwort for any CSteuerelement,
                                    ' without a type check.
                                    FinalReadFattr = st.Passwort
                                    Return (st.Passwort)
                                ' Attribute 105 reports st.Eingabefeld as 1 or 0. Every branch
                                ' reads the same base-class property, but only the fourteen types
                                ' listed answer. CFormFarbschalter, CBildFormat and any other type
                                ' yield 0 whatever the flag holds.
                                Case 105
                                    If TypeOf ctrl Is CSchalter Then
                                        With DirectCast(ctrl, CSchalter)
                                            If st.Eingabefeld Then
                                                FinalReadFattr = 1
                                                Return (1)
                                            Else
                                                FinalReadFattr = 0
                                                Return (0)
                                            End If
                                        End With
                                    End If
                                    If TypeOf ctrl Is CTaster Then
                                        With DirectCast(ctrl, CTaster)
                                            If st.Eingabefeld Then
                                                FinalReadFattr = 1
                                                Return (1)
                                            Else
                                                FinalReadFattr = 0
                                                Return (0)
                                            End If
                                        End With
                                    End If
                                    If TypeOf ctrl Is CDezimal Then
                                        With DirectCast(ctrl, CDezimal)
                                            If st.Eingabefeld Then
                                                FinalReadFattr = 1
                                                Return (1)
                                            Else
                                                FinalReadFattr = 0
                                                Return (0)
                                            End If
                                        End With
                                    End If
                                    If TypeOf ctrl Is CAnalogbalken Then
                                        With DirectCast(ctrl, CAnalogbalken)
                                            If st.Eingabefeld Then
                                                FinalReadFattr = 1
                                                Return (1)
                                            Else
                                                FinalReadFattr = 0
                                                Return (0)
                                            End If
                                        End With
                                    End If
                                    If TypeOf ctrl Is CMeldetext Then
                                        With DirectCast(ctrl, CMeldetext)
                                            If st.Eingabefeld Then
                                                FinalReadFattr = 1
                                                Return (1)
                                            Else
                                                FinalReadFattr = 0
                                                Return (0)
                                            End If
                                        End With
                                    End If
                                    If TypeOf ctrl Is CMenü Then
                                        With DirectCast(ctrl, CMenü)
                                            If st.Eingabefeld Then
                                                FinalReadFattr = 1
                                                Return (1)
                                            Else
                                                FinalReadFattr = 0
                                                Return (0)
                                            End If
                                        End With
                                    End If
                                    If TypeOf ctrl Is CMenüSchalter Then
                                        With DirectCast(ctrl, CMenüSchalter)
                                            If st.Eingabefeld Then
                                                FinalReadFattr = 1
                                                Return (1)
                                            Else
                                                FinalReadFattr = 0
                                                Return (0)
                                            End If
                                        End With
                                    End If
                                    If TypeOf ctrl Is CAufruf Then
                                        With DirectCast(ctrl, CAufruf)
                                            If st.Eingabefeld Then
                                                FinalReadFattr = 1
                                                Return (1)
                                            Else
                                                FinalReadFattr = 0
                                                Return (0)
                                            End If
                                        End With
                                    End If
                                    If TypeOf ctrl Is CAppEnde Then
                                        With DirectCast(ctrl, CAppEnde)
                                            If st.Eingabefeld Then
                                                FinalReadFattr = 1
                                                Return (1)
                                            Else
                                                FinalReadFattr = 0
                                                Return (0)
                                            End If
                                        End With
                                    End If
                                    If TypeOf ctrl Is CRezeptSchalter Then
                                        With DirectCast(ctrl, CRezeptSchalter)
                                            If st.Eingabefeld Then
                                                FinalReadFattr = 1
                                                Return (1)
                                            Else
                                                FinalReadFattr = 0
                                                Return (0)
                                            End If
                                        End With
                                    End If
                                    If TypeOf ctrl Is CLinienDiagramm Then
                                        With DirectCast(ctrl, CLinienDiagramm)
                                            If st.Eingabefeld Then
                                                FinalReadFattr = 1
                                                Return (1)
                                            Else
                                                FinalReadFattr = 0
                                                Return (0)
                                            End If
                                        End With
                                    End If
                                    If TypeOf ctrl Is CZeit Then
                                        With DirectCast(ctrl, CZeit)
                                            If st.Eingabefeld Then
                                                FinalReadFattr = 1
                                                Return (1)
                                            Else
                                                FinalReadFattr = 0
                                                Return (0)
                                            End If
                                        End With
                                    End If

                                    If TypeOf ctrl Is CDatum Then
                                        With DirectCast(ctrl, CDatum)
                                            If st.Eingabefeld Then
                                                FinalReadFattr = 1
                                                Return (1)
                                            Else
                                                FinalReadFattr = 0
                                                Return (0)
                                            End If
                                        End With
                                    End If
                                    If TypeOf ctrl Is CASCIIZeichenkette Then
                                        With DirectCast(ctrl, CASCIIZeichenkette)
                                            If st.Eingabefeld Then
                                                FinalReadFattr = 1
                                                Return (1)
                                            Else
                                                FinalReadFattr = 0
                                                Return (0)
                                            End If
                                        End With

                                    End If

                                ' Attributes 200 to 229 address ten slots in each of three groups,
                                ' all passing a slot number 0 to 9. Attributes 200 to 209 call
                                ' GetOffset, 210 to 219 GetFactor and 220 to 229 GetScaleFieldNr,
                                ' so 213 calls GetFactor(3). Only DBReportPro answers these.
                                Case 200 To 209
                                    If TypeOf ctrl Is DBReportPro Then
                                        With DirectCast(ctrl, DBReportPro)
                                            FinalReadFattr = .GetOffset(AttribNR - 200)
                                            Return (.GetOffset(AttribNR - 200))
                                        End With
                                    End If
                                Case 210 To 219
                                    If TypeOf ctrl Is DBReportPro Then
                                        With DirectCast(ctrl, DBReportPro)
                                            FinalReadFattr = .GetFactor(AttribNR - 210)
                                            Return (.GetFactor(AttribNR - 210))
                                        End With
                                    End If
                                Case 220 To 229
                                    If TypeOf ctrl Is DBReportPro Then
                                        With DirectCast(ctrl, DBReportPro)
                                            FinalReadFattr = .GetScaleFieldNr(AttribNR - 220)
                                            Return (.GetScaleFieldNr(AttribNR - 220))
                                        End With
                                    End If
                                ' Attributes 230 to 232 read the DBReportPro grid width, grid
                                ' height and X axis labelling step; every other type yields 0.
                                Case 230
                                    If TypeOf ctrl Is DBReportPro Then
                                        With DirectCast(ctrl, DBReportPro)
                                            FinalReadFattr = .GetGridWidth
                                            Return (.GetGridWidth)
                                        End With
                                    End If
                                Case 231
                                    If TypeOf ctrl Is DBReportPro Then
                                        With DirectCast(ctrl, DBReportPro)
                                            FinalReadFattr = .GetGridHeight
                                            Return (.GetGridHeight)
                                        End With
                                    End If
                                Case 232
                                    If TypeOf ctrl Is DBReportPro Then
                                        With DirectCast(ctrl, DBReportPro)
                                            FinalReadFattr = .GetXAxisLabelingStepping
                                            Return (.GetXAxisLabelingStepping)
                                        End With
                                    End If
                            End Select
                            Exit For
                        End If

                    End If
                Next
            Catch
            End Try
            ' Reached when no control matched, when the matched type does not support AttribNR, or
            ' when an exception was caught. FinalReadFattr is then still 0, because each branch
            ' that sets it also returns.
            Return (FinalReadFattr)
        End Function
        ''' <summary>
        ''' The signature must match DG1_WriteFattr so AddressOf can bind it; this delegate carries
        ''' the three arguments through fr.BeginInvoke.
        ''' </summary>
        Private Delegate Sub DG_TYPE_WriteFattr(ByVal FeldNR As Integer, ByVal AttribNR As Integer, ByVal Wert As Integer)

        ''' <summary>
        ''' Script entry point for setting attribute AttribNR of field FeldNR to Wert. It makes the
        ''' same thread choice as ReadFattr, but the marshalled path uses BeginInvoke, which queues
        ''' the write on fr's thread and returns at once.
        ''' </summary>
        Sub WriteFattr(ByVal FeldNR As Integer, ByVal AttribNR As Integer, ByVal Wert As Integer) Implements ScriptingInterfaces.Lannetec.IVOK.WriteFattr, FB_Interfaces.Lannetec.IVOK.WriteFattr
            Try
                If ScriptEngine_Threaded OrElse Projekt.FB <> Nothing Then
                    ' As in ReadFattr, ScriptAktiv is set on every marshalled call and is not
                    ' cleared here.
                    Bildwechsel.ScriptAktiv = True
                    Dim d As New DG_TYPE_WriteFattr(AddressOf DG1_WriteFattr)
                    ' BeginInvoke does not wait, so the write need not have happened when
                    ' WriteFattr returns. An exception raised by DG1_WriteFattr on fr's thread is
                    ' not caught by this Try; only a failure of BeginInvoke itself is discarded.
                    fr.BeginInvoke(d, New Object() {FeldNR, AttribNR, Wert})
                Else
                    ' The direct call runs on the caller's thread, and here the surrounding Catch
                    ' does cover exceptions thrown by DG1_WriteFattr.
                    DG1_WriteFattr(FeldNR, AttribNR, Wert)
                End If
            Catch
            End Try
        End Sub

    End Class
End Class
