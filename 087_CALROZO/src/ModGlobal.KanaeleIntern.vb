' Drives two internal channels, 10 and 11, that work on the shared VDF table rather than on a
' device. Kanäle_intern_Bearbeiten either takes one queued write job per channel or walks the
' channel's job list. For the job list it asks SucheNächstenAuftragIntern for each next due job.
' That function keeps its position in Kanal_Info(Kanal).AuftragsListe between calls and hands over
' the chosen group and PV through Kanal_Info(Kanal).GR and .PV. Array variables are mirrored in
' ht_ARRAY under keys built from group and PV; the remaining routines are small helpers for
' colours, version numbers, wrapped text, separators, the status bar and operator input.
Imports Microsoft.VisualBasic
Imports System
Imports System.IO
Imports System.IO.Ports
Imports System.Threading
Imports VB = Microsoft.VisualBasic
Imports System.Windows.Forms
Imports FirebirdSql.Data.FirebirdClient

Partial Public Module ModGlobal

#Region "CONST"
#End Region

#Region "Events und danach folgende Externe Kopplungen"
#End Region


#Region "Enums"

#End Region

#Region "Variablen"

	'-----------------------------Zustandvariable----------------------


#End Region
#Region "Eigenschaften"


#End Region


#Region "Methoden"
	''' <summary>
	''' Returns True once a job is chosen, with its group and PV left in Kanal_Info(Kanal).GR and
	''' .PV. AuftragsListe is the cursor into kAuftraege(Kanal), where -1 means "start a new round".
	''' Any path that reaches Exit Do, Exit Function or the Catch returns the Boolean default,
	''' False.
	''' </summary>
	Private Function SucheNächstenAuftragIntern(ByVal Kanal As Integer) As Boolean
		Dim Zeit1 As Integer
		Dim ZeitCounter As Integer
		Dim PVADR As PVADR

		Dim Auftrag As kAuftraege_Struct
		Dim PV As Integer
		Dim l_Wert As Boolean
		Dim Grenzzeit As Long
		Dim AuftragsZeit As Long

		Try
			' An inactive channel or an empty job list yields False after a 1 ms sleep, so a
			' polling caller does not spin.
			If Kanal_Info(Kanal).Aktiv = False Then
				Thread.Sleep(1)
				Return False
			End If

			If kAuftraege(Kanal).Count = 0 Then
				Thread.Sleep(1)
				Return False
			End If

			Zeit1 = Second(Now)
			ZeitCounter = 0
			' ZeitCounter counts changes of the wall-clock second, so the timeout below fires
			' after about 200 seconds without a pick. It then resets the cursor to -1 so the next
			' call starts a fresh round.
			Do
				If Zeit1 <> Second(Now) Then
					Zeit1 = Second(Now)
					ZeitCounter += 1
					If ZeitCounter > 200 Then
						ZeitCounter = 0
						If DRANETRA_LOG Then Write_DRANETRA_LOG(Kanal + 1, " Timeout searching next intern job")
						Kanal_Info(Kanal).AuftragsListe = -1
						Return False
					End If
				End If


				If kAuftraege(Kanal).Count > 0 Then
					' At the start of a round the first job is returned at once, whatever its mode
					' or interval. The tick count stored here is the reference for measuring the
					' round time below.
					If Kanal_Info(Kanal).AuftragsListe = -1 Then
						Kanal_Info(Kanal).AuftragsListe = 0

						Auftrag = kAuftraege(Kanal).Item(Kanal_Info(Kanal).AuftragsListe)
						Kanal_Info(Kanal).GR = Auftrag.GR
						Kanal_Info(Kanal).PV = Auftrag.PV
						Kanal_Info(Kanal).VDFKomplettBearbeitenZeit1 = Environment.TickCount
						Return True
					End If


					' Advancing before testing means each call after the first looks at the next
					' entry. Reaching the end stores the duration of the round in
					' VDFKomplettBearbeitenZeit2.
					Kanal_Info(Kanal).AuftragsListe += 1
					If Kanal_Info(Kanal).AuftragsListe >= kAuftraege(Kanal).Count Then
						Kanal_Info(Kanal).VDFKomplettBearbeitenZeit2 = Environment.TickCount - Kanal_Info(Kanal).VDFKomplettBearbeitenZeit1
						Kanal_Info(Kanal).VDFKomplettBearbeitenZeit1 = Environment.TickCount
						' Channel 10 ends its round here and returns False, which also makes the
						' caller's loop stop. Channel 11 wraps to the first entry and keeps
						' cycling.
						Select Case Kanal
							Case 10
								Kanal_Info(Kanal).AuftragsListe = -1
								Exit Function
							Case 11
								Kanal_Info(Kanal).AuftragsListe = 0

						End Select
					End If

					Auftrag = kAuftraege(Kanal).Item(Kanal_Info(Kanal).AuftragsListe)
					' A job never handed out before is always taken first, marked and given the
					' current time as its timestamp. The changed entry is written back to the list
					' at the cursor.
					If Auftrag.Wurdeaufgerufen = False Then
						Kanal_Info(Kanal).GR = Auftrag.GR
						Kanal_Info(Kanal).PV = Auftrag.PV
						If Auftrag.Wurdeaufgerufen = False Then Auftrag.Wurdeaufgerufen = True
						Auftrag.Timestamp = GetSeconds()
						kAuftraege(Kanal).Item(Kanal_Info(Kanal).AuftragsListe) = Auftrag
						Return True
					End If

					' Interval 0 means no time schedule: modes 0, 2 and 3 are taken on every pass,
					' and modes 1 and 7 only when the variable is on the current screen.
					If VDF(Auftrag.GR, Auftrag.PV).Intervall = 0 Then
						Select Case VDF(Auftrag.GR, Auftrag.PV).Modus
							Case 0, 2, 3 '1malig
								Kanal_Info(Kanal).GR = Auftrag.GR
								Kanal_Info(Kanal).PV = Auftrag.PV
								If Auftrag.Wurdeaufgerufen = False Then Auftrag.Wurdeaufgerufen = True
								kAuftraege(Kanal).Item(Kanal_Info(Kanal).AuftragsListe) = Auftrag

								Return True
							Case 1, 7
								' A screen entry matches if it has the job's group and its PV lies
								' in PV..PV+Anzahl-1. Example: job PV 10 with Anzahl 4 matches
								' screen PVs 10 to 13 of the same group. With no match the code
								' falls through to Exit Do and returns False.
								For PV = 0 To BildVDFListe.Count - 1
									PVADR = CType(BildVDFListe.Item(PV), PVADR)
									l_Wert = False
									If PVADR.GR = Auftrag.GR And PVADR.PV = Auftrag.PV Then
										l_Wert = True ' Gleicher Startwert 1:1
									Else
										If PVADR.GR = Auftrag.GR Then
											If (PVADR.PV >= Auftrag.PV And PVADR.PV <= (Auftrag.PV + VDF(Auftrag.GR, Auftrag.PV).Anzahl - 1)) Then
												l_Wert = True
											End If
										End If
									End If

									If l_Wert = True Then
										Kanal_Info(Kanal).GR = Auftrag.GR
										Kanal_Info(Kanal).PV = Auftrag.PV
										If Auftrag.Wurdeaufgerufen = False Then Auftrag.Wurdeaufgerufen = True
										kAuftraege(Kanal).Item(Kanal_Info(Kanal).AuftragsListe) = Auftrag
										Return True
									End If
								Next
							Case 5
								' Mode 5 is never picked; after 1 ms the loop moves on to the next
								' entry. When BeendenFlag is set it falls through to Exit Do
								' instead.
								If BeendenFlag = False Then
									Thread.Sleep(1)
									Continue Do
								End If
						End Select

					Else
						' Grenzzeit keeps the timestamp read before the fix-up, so a job with
						' timestamp 0 is compared against 0 in this pass while its stored
						' timestamp moves to the next interval.
						AuftragsZeit = GetSeconds()
						Grenzzeit = Auftrag.Timestamp
						If Auftrag.Timestamp = 0 Then
							Auftrag.Timestamp = GetNextSeconds(VDF(Auftrag.GR, Auftrag.PV).Intervall)
							kAuftraege(Kanal).Item(Kanal_Info(Kanal).AuftragsListe) = Auftrag
						End If


						If AuftragsZeit >= Grenzzeit Then

							Select Case VDF(Auftrag.GR, Auftrag.PV).Modus
								Case 0, 3
									Kanal_Info(Kanal).GR = Auftrag.GR
									Kanal_Info(Kanal).PV = Auftrag.PV
									' Due periodic jobs get their next due time from
									' GetNextSeconds before they are returned, so they wait one
									' interval before being picked again.
									Auftrag.Timestamp = GetNextSeconds(VDF(Auftrag.GR, Auftrag.PV).Intervall)
									If Auftrag.Wurdeaufgerufen = False Then Auftrag.Wurdeaufgerufen = True
									kAuftraege(Kanal).Item(Kanal_Info(Kanal).AuftragsListe) = Auftrag
									Return True
								Case 1, 7
									For PV = 0 To BildVDFListe.Count - 1
										PVADR = CType(BildVDFListe.Item(PV), PVADR)
										l_Wert = False
										If PVADR.GR = Auftrag.GR And PVADR.PV = Auftrag.PV Then
											l_Wert = True ' Gleicher Startwert 1:1
										Else
											If PVADR.GR = Auftrag.GR Then
												If (PVADR.PV >= Auftrag.PV And PVADR.PV <= (Auftrag.PV + VDF(Auftrag.GR, Auftrag.PV).Anzahl - 1)) Then
													l_Wert = True
												End If
											End If
										End If

										If l_Wert = True Then
											Kanal_Info(Kanal).GR = Auftrag.GR
											Kanal_Info(Kanal).PV = Auftrag.PV
											Auftrag.Timestamp = GetNextSeconds(VDF(Auftrag.GR, Auftrag.PV).Intervall)
											If Auftrag.Wurdeaufgerufen = False Then Auftrag.Wurdeaufgerufen = True
											kAuftraege(Kanal).Item(Kanal_Info(Kanal).AuftragsListe) = Auftrag
											Return True
										End If
									Next

								' Mode 2 with an interval is a one-shot job: the entry is removed
								' from the list as it is handed out, so the cursor now points at
								' the following job.
								Case 2
									Kanal_Info(Kanal).GR = Auftrag.GR
									Kanal_Info(Kanal).PV = Auftrag.PV
									kAuftraege(Kanal).RemoveAt(Kanal_Info(Kanal).AuftragsListe)
									If Auftrag.Wurdeaufgerufen = False Then Auftrag.Wurdeaufgerufen = True
									Return True
								Case 5
									If BeendenFlag = False Then
										Thread.Sleep(1)
										Continue Do
									End If

							End Select
						Else
							' A job that is not yet due is skipped by looping to the next entry
							' after 1 ms. On the last entry the search gives up with False.
							If Kanal_Info(Kanal).AuftragsListe < kAuftraege(Kanal).Count - 1 Then

								If BeendenFlag = False Then
									Thread.Sleep(1)
									Continue Do
								Else

									Exit Do
								End If


							Else
								Return False
							End If
						End If
					End If
				Else
					Return False
				End If

				Exit Do
			Loop

		Catch ex As Exception
			If DRANETRA_LOG Then Write_DRANETRA_LOG(Kanal + 1, " Error searching next intern job: " & ex.ToString)
		End Try
	End Function

	''' <summary>
	''' Processes both internal channels once per call. If a channel has a queued write job, exactly
	''' one is carried out. Otherwise up to AnzahlAufträge jobs are read through
	''' SucheNächstenAuftragIntern.
	''' </summary>
	Public Sub Kanäle_intern_Bearbeiten()
		Dim Kanal As Byte
		Dim Anzahl As Integer

		Dim mux As Integer

		Dim j As Integer
		Dim z As Integer

		Dim zu As Integer
		Dim GR As Integer
		Dim PV As Integer
		Dim StationsNR As Integer
		Dim DatenBereich As Integer
		Dim Offset As Integer

		Dim ht_ARRAY_Content As ht_ARRAY_Content_Structure

		Dim Instring As String
		'schreiben
		Dim Schreibauftrag As Schreibauftrag_Type
		Dim AnzahlintoWord As Integer
		Dim AuftragsGR As Integer
		Dim AuftragsPV As Integer
		Dim auftragsDB As Integer
		Dim auftragsOffset As Integer
		Dim auftragsIndex As Integer
		Dim Data() As Integer
		Dim auftragsPVADR As PVADR

		Dim auftragsPVADR1 As PVADR

		'lesen
		Dim keyGrpPV As String
		Dim keyGrpPV_sekundaer As String
		Dim ht_ARRAY_Content_eigenes_ADR As ht_ARRAY_Content_Structure
		Dim ht_ARRAY_Content_Externe_ADR As ht_ARRAY_Content_Structure

		Dim GR_ix As Integer
		Dim PV_je As Integer
		Dim Beep As String

		Dim mod_PV_je As Integer

		Dim ht_ARRAY_Content_eigene_ADR As ht_ARRAY_Content_Structure

		Dim VDF_SrcTyp As Byte
		Dim ANZ_Byte_DATA As Integer


		Dim mux_offset As Integer

		Try
			For Kanal = 10 To 11


				If ModGlobal.Schreibauftrag(Kanal).Count = 0 Then
					Anzahl = Kanal_Info(Kanal).AnzahlAufträge - 1

					' Forcing the cursor to -1 makes every call begin channel 10's list from its
					' first job, while channel 11 resumes where it stopped.
					If Kanal = 10 Then Kanal_Info(Kanal).AuftragsListe = -1

					For zu = 0 To Anzahl
						If SucheNächstenAuftragIntern(Kanal) Then
							Kanal_Info(Kanal).Auftragzähler += 1
							' The job counter wraps to 0 above 32000.
							If Kanal_Info(Kanal).Auftragzähler > 32000 Then Kanal_Info(Kanal).Auftragzähler = 0
							tk1 = Environment.TickCount


							GR = Kanal_Info(Kanal).GR
							PV = Kanal_Info(Kanal).PV
							StationsNR = VDF(GR, PV).StationsNR

							Select Case Kanal
								Case 10

									Select Case VDF(GR, PV).VariablenTyp
										' Scalar types copy Anzahl+1 consecutive values from the
										' source VDF(DatenBereich, Offset + j) into VDF(GR, PV +
										' j). Example: Anzahl 2 and Offset 40 copy source PVs 40,
										' 41 and 42.
										Case 0, 1, 2, 3, 4, 5, 6, 7, 10, 11

											ANZ_Byte_DATA = 0
											z = 0
											DatenBereich = VDF(GR, PV).DatenBereich
											Offset = VDF(GR, PV).Offset

											For j = 0 To ((VDF(GR, PV).Anzahl + 1) - 1)

												DatenBereich = VDF(GR, PV).DatenBereich + ANZ_Byte_DATA

												Offset = ((VDF(GR, PV).Offset) + j + z)



												' Each value is copied inside its own Try, so one
												' bad index loses only that value and the rest of
												' the block is still copied.
												Try

													Select Case VDF(GR, PV).VariablenTyp
														Case 8, 9, 12, 13, 14, 15, 16, 17, 18

															VDF(GR, PV + j).Wert = cScriptVdf.ReadArrayItem(DatenBereich, PV, StationsNR + j)

														Case Else
															If GR > -1 AndAlso GR < 256 AndAlso Offset > -1 AndAlso Offset < 256 Then
																VDF(GR, PV + j).Wert = VDF(DatenBereich, Offset).Wert
															End If

													End Select

												Catch ex As Exception

												End Try

											Next
											'---------------------------------------------------
										Case 8, 9, 12, 13, 14, 15, 16, 17, 18


											' Keys are group and PV as three digits each; for
											' example, GR 5 and PV 12 give "005012".
											keyGrpPV = Format(GR, "000") & Format(PV, "000")
											If ht_ARRAY.ContainsKey(keyGrpPV) Then
												ht_ARRAY_Content = New ht_ARRAY_Content_Structure
												ht_ARRAY_Content = CType(ht_ARRAY.Item(keyGrpPV), ht_ARRAY_Content_Structure)

												Select Case VDF(GR, PV).VariablenTyp  ' Des Aktuellen PVs

													Case 8, 9, 12, 13
														VDF_SrcTyp = VDF(VDF(GR, PV).DatenBereich, VDF(GR, PV).Offset).VariablenTyp

														' If the source is itself a type-8 array, its whole
														' array is cloned into this entry. Otherwise the
														' values are collected one by one from the VDF
														' table.
														If VDF_SrcTyp = 8 Then
															keyGrpPV_sekundaer = Format(VDF(GR, PV).DatenBereich, "000") & Format(VDF(GR, PV).Offset, "000")
															If ht_ARRAY.ContainsKey(keyGrpPV_sekundaer) Then
																ht_ARRAY_Content_Externe_ADR = New ht_ARRAY_Content_Structure
																ht_ARRAY_Content_Externe_ADR = CType(ht_ARRAY.Item(keyGrpPV_sekundaer), ht_ARRAY_Content_Structure)

																ht_ARRAY_Content.INT_ARRAY = CType(ht_ARRAY_Content_Externe_ADR.INT_ARRAY.Clone, Integer())
																ht_ARRAY_Content.Timestamp = ht_ARRAY_Content_Externe_ADR.Timestamp
																ht_ARRAY_Content.Gelesen = VDF(GR, PV).Anzahl
															End If

														Else

															For lp = 0 To VDF(GR, PV).Anzahl - 1
																Try
																	GR_ix = VDF(GR, PV).DatenBereich
																	PV_je = VDF(GR, PV).Offset + lp
																	' Offsets past 255 roll into the next group.
																	' Example: Offset 250 with lp 10 gives PV_je 260, so
																	' GR_ix increases by 1 and PV_je becomes 4.
																	mod_PV_je = PV_je \ 256
																	If mod_PV_je > 0 Then
																		GR_ix += (PV_je \ 256)
																		PV_je -= (mod_PV_je * 256)
																	End If

																	ht_ARRAY_Content.INT_ARRAY(lp) = VDF(GR_ix, PV_je).Wert

																Catch ex As Exception
																	Beep = ex.ToString
																	Beep = Beep

																End Try
															Next

															ht_ARRAY_Content.Timestamp = Now
															ht_ARRAY_Content.Gelesen = VDF(GR, PV).Anzahl

															' The first array element also becomes the scalar
															' value of the variable itself.
															VDF(GR, PV).Wert = CType(ht_ARRAY_Content.INT_ARRAY(0), Short)

														End If

												End Select

												' Once Gelesen reaches Anzahl, the array counts as
												' complete: the in-progress flag is cleared, a
												' change is flagged and Gelesen restarts at 0. The
												' entry is then stored back under its key.
												If ht_ARRAY_Content.Gelesen < ht_ARRAY_Content.Anzahl Then
												Else
													Kanal_Info(Kanal).Array_InBearbeitung = False
													VDF(GR, PV).GeändertFlag = True
													ht_ARRAY_Content.Gelesen = 0
												End If

												ht_ARRAY(keyGrpPV) = ht_ARRAY_Content
											End If


									End Select


								Case 11

									' Shifts the block up by one slot: each PV from PV+Anzahl down
									' to PV takes the value of the slot below it. Going from the
									' top down reads every value before it is overwritten.
									' Example: Anzahl 2 sets PV+2 from PV+1, PV+1 from PV and PV
									' from PV-1; for PV 0 the source is clamped to 0, so slot 0
									' keeps its value. Targets at 256 or above are skipped.
									For j = VDF(GR, PV).Anzahl + 1 To 1 Step -1
										If PV > -1 Then
											mux_offset = PV + j - 2
											If mux_offset < 0 Then mux_offset = 0
											mux = VDF(GR, mux_offset).Wert
											mux_offset = PV + j - 1
											If mux_offset < 256 Then VDF(GR, mux_offset).Wert = mux
										End If
									Next

									keyGrpPV_sekundaer = Format(GR, "000") & Format(PV, "000")
									If ht_ARRAY.ContainsKey(keyGrpPV_sekundaer) Then
										ht_ARRAY_Content_eigene_ADR = New ht_ARRAY_Content_Structure
										ht_ARRAY_Content_eigene_ADR = CType(ht_ARRAY.Item(keyGrpPV_sekundaer), ht_ARRAY_Content_Structure)

										' The shifted values are mirrored into the variable's own
										' array entry, up to the array's length.
										For v = 0 To VDF(GR, PV).Anzahl
											If v < ht_ARRAY_Content_eigene_ADR.INT_ARRAY.Length Then
												ht_ARRAY_Content_eigene_ADR.INT_ARRAY(v) = VDF(GR, PV + v).Wert

											Else
											End If
										Next

										ht_ARRAY_Content_eigene_ADR.Timestamp = Now
										ht_ARRAY(keyGrpPV_sekundaer) = ht_ARRAY_Content_eigene_ADR

									Else

									End If

							End Select
						End If

						If Kanal_Info(Kanal).AuftragsListe = -1 Then Exit For
					Next


				Else

					' Only one write job is taken per channel and call; the dequeue is locked on
					' the queue itself.
					Schreibauftrag = Nothing
					SyncLock ModGlobal.Schreibauftrag(Kanal)
						Schreibauftrag = ModGlobal.Schreibauftrag(Kanal).Dequeue
					End SyncLock
					Kanal_Info(Kanal).Auftragzähler += 1
					If Kanal_Info(Kanal).Auftragzähler > 32000 Then Kanal_Info(Kanal).Auftragzähler = 0

					' Converts the bit width to 16-bit words, with at least one word. CInt rounds
					' to even, so 32 bits give 2 and 8 bits give 0, which is then raised to 1.
					AnzahlintoWord = CInt(Schreibauftrag.VDF.BitAnzahl / 16)
					If AnzahlintoWord < 1 Then AnzahlintoWord = 1

					Select Case Kanal
						Case 10 '--SPS

							AuftragsGR = Schreibauftrag.VDF.GR
							AuftragsPV = Schreibauftrag.VDF.PV
							auftragsDB = VDF(Schreibauftrag.VDF.GR, Schreibauftrag.VDF.PV).DatenBereich
							auftragsOffset = VDF(Schreibauftrag.VDF.GR, Schreibauftrag.VDF.PV).Offset
							auftragsIndex = Schreibauftrag.VDF.ArrayIndex


							Select Case VDF(AuftragsGR, AuftragsPV).VariablenTyp

								' For array variables, AnzahlintoWord elements starting at
								' ArrayIndex are copied from the variable's own array into the
								' array at its DatenBereich/Offset key. That array is stored back
								' under a lock on ht_ARRAY.
								Case 8, 9, 12, 13, 14, 15, 16, 17, 18


									keyGrpPV_sekundaer = Format(AuftragsGR, "000") & Format(AuftragsPV, "000")
									If ht_ARRAY.ContainsKey(keyGrpPV_sekundaer) Then
										ht_ARRAY_Content_eigenes_ADR = New ht_ARRAY_Content_Structure
										ht_ARRAY_Content_eigenes_ADR = CType(ht_ARRAY.Item(keyGrpPV_sekundaer), ht_ARRAY_Content_Structure)

										Instring = Format(auftragsDB, "000") & Format(auftragsOffset, "000")
										If ht_ARRAY.ContainsKey(Instring) Then
											ht_ARRAY_Content_Externe_ADR = New ht_ARRAY_Content_Structure
											ht_ARRAY_Content_Externe_ADR = CType(ht_ARRAY.Item(Instring), ht_ARRAY_Content_Structure)

											For xx = 0 To AnzahlintoWord - 1
												ht_ARRAY_Content_Externe_ADR.INT_ARRAY(auftragsIndex + xx) = ht_ARRAY_Content_eigenes_ADR.INT_ARRAY(auftragsIndex + xx)
											Next

											ht_ARRAY_Content_Externe_ADR.Timestamp = Now
											SyncLock ht_ARRAY
												ht_ARRAY(Instring) = ht_ARRAY_Content_Externe_ADR
											End SyncLock
										End If
									End If

								Case Else

									' Scalar writes go to the source address in
									' DatenBereich/Offset: one word through SchreibePV16, and two
									' words through SchreibePV32 using the value and the one after
									' it.
									If AnzahlintoWord = 1 Then
										auftragsPVADR.GR = VDF(Schreibauftrag.VDF.GR, Schreibauftrag.VDF.PV).DatenBereich
										auftragsPVADR.PV = VDF(Schreibauftrag.VDF.GR, Schreibauftrag.VDF.PV).Offset
										auftragsPVADR.BitAnzahl = 16
										SchreibePV16(VDF(Schreibauftrag.VDF.GR, Schreibauftrag.VDF.PV).Wert, auftragsPVADR, -1)
									Else
										If AnzahlintoWord = 2 Then
											auftragsPVADR1.GR = VDF(Schreibauftrag.VDF.GR, Schreibauftrag.VDF.PV).DatenBereich
											auftragsPVADR1.PV = VDF(Schreibauftrag.VDF.GR, Schreibauftrag.VDF.PV).Offset
											auftragsPVADR1.BitAnzahl = MaxBenutzer
											SchreibePV32(VDF(Schreibauftrag.VDF.GR, Schreibauftrag.VDF.PV).Wert, VDF(Schreibauftrag.VDF.GR, Schreibauftrag.VDF.PV + 1).Wert, auftragsPVADR1)

										Else
											' Wider values collect AnzahlintoWord consecutive VDF
											' values of the job into Data before passing them to
											' schreibepvxx.
											ReDim Data((AnzahlintoWord - 1))
											For x = 1 To AnzahlintoWord
												Data(x - 1) = VDF(Schreibauftrag.VDF.GR, Schreibauftrag.VDF.PV + x - 1).Wert
											Next

											schreibepvxx(Schreibauftrag.VDF.GR, Schreibauftrag.VDF.PV, CInt(Schreibauftrag.VDF.BitAnzahl / 16), Data, 0)
										End If
									End If

							End Select

						' Write jobs on channel 11 are dequeued and counted, but nothing is
						' written.
						Case 11 '--Intern


					End Select
				End If
			Next

		Catch ex As Exception
			cScriptCALROZO.eMsgbox("Channel Internal Copy " & vbNewLine & ex.ToString)
		End Try
	End Sub


	''' <summary>
	''' Takes the lowest byte of the colour integer; for &amp;H123456 this gives &amp;H56.
	''' </summary>
	Public Function Red(ByVal RGBInt As Integer) As Integer
		Red = RGBInt And &HFF
	End Function

	''' <summary>
	''' Integer division by &amp;H100 drops the low byte; for &amp;H123456 this gives &amp;H34.
	''' </summary>
	Public Function Green(ByVal RGBInt As Integer) As Integer
		Green = (RGBInt \ &H100) And &HFF
	End Function

	''' <summary>
	''' Takes the third byte; for &amp;H123456 this gives &amp;H12.
	''' </summary>
	Public Function Blue(ByVal RGBInt As Integer) As Integer
		Blue = (RGBInt \ &H10000) And &HFF
	End Function

	''' <summary>
	''' Packs the dot-separated parts as base-256 digits, with the last part lowest. Example:
	''' "1.2.3" gives 3 + 2*256 + 1*65536 = 66051. Empty or null text, or any part that fails CInt,
	''' returns the fixed value &amp;HB020001.
	''' </summary>
	Public Function Version_2_INT(ByVal version As String) As Integer
		Try
			Dim retValue As Integer
			Dim Teile() As String
			Dim exp As Integer
			Dim tmp As Integer

			If version = Nothing Then
				Return &HB020001
			End If

			If version.Trim.Length = 0 Then
				Return &HB020001
			End If

			Teile = Split(version, ".")
			retValue = 0
			For i As Integer = 0 To Teile.Length - 1
				exp = 1
				exp = CInt(Math.Pow(256, i))
				tmp = CInt(Teile((Teile.Length - 1) - i))
				retValue += tmp * exp
			Next
			Version_2_INT = retValue
		Catch ex As Exception
			Return &HB020001
		End Try

	End Function


	''' <summary>
	''' Wraps the text to the box width and centres the block vertically. Ausrichtung 1 centres each
	''' line horizontally, 2 aligns it right, and any other value keeps it at X.
	''' </summary>
	Public Sub DrawStringWordWrapped(ByRef m_Graphics As System.Drawing.Graphics, strText As String, X As Integer, y As Integer, Breite As Integer, Höhe As Integer, _
	Vordergrundfarbe As System.Drawing.Color, ByRef fnt As System.Drawing.Font, Ausrichtung As Integer)
		Dim subText() As String
		Dim brushVG As System.Drawing.Brush
		Dim X1 As Single, y1 As Single
		Dim Trennchar As String
		Dim AnzahlProZeileClipped As Integer
		Dim messen_CharPixel As Single
		Dim messen As System.Drawing.SizeF
		Dim wordwrappedstring As String
		Dim pixelHöhe As Integer
		Dim i As Integer
		Dim fehlercode As Integer

		Try
			If strText Is Nothing Then Exit Sub
			strText = strText.Trim
			fehlercode = 2
			If strText.Length = 0 Then Exit Sub
			If fnt Is Nothing Then Exit Sub
			' Empty text, a missing font or a font smaller than 6 draws nothing.
			If fnt.Size < 6 Then Exit Sub
			fehlercode = 3
			If Not m_Graphics Is Nothing Then

				X1 = 0 ' Zeilennummer /-position
				y1 = 0
				brushVG = New System.Drawing.SolidBrush(Vordergrundfarbe)
				fehlercode = 4
				If strText.Length < 1 Then strText = " "
				fehlercode = 5
				messen = m_Graphics.MeasureString(strText, fnt)
				' Width and height are rounded up to whole pixels.
				If Math.Floor(messen.Width) <> messen.Width Then messen.Width = Math.Floor(messen.Width) + 1
				If Math.Floor(messen.Height) <> messen.Height Then messen.Height = Math.Floor(messen.Height) + 1
				If strText.Length < 2 Then
					messen_CharPixel = messen.Width
				Else
					' The characters per line come from the average character width. Example: 10
					' characters measuring 50 px give 5 px each, so a Breite of 100 allows 20
					' characters.
					messen_CharPixel = messen.Width / Len(strText)
				End If

				AnzahlProZeileClipped = Convert.ToInt32(Breite / messen_CharPixel)

				Trennchar = "|"

				fehlercode = 6
				' The wrapped text comes back with "|" between lines and is split on that
				' character.
				wordwrappedstring = WordWrapped_String(strText, AnzahlProZeileClipped, Trennchar, True)

				fehlercode = 7
				subText = Split(wordwrappedstring, Trennchar)

				wordwrappedstring = ""

				pixelHöhe = CInt(messen.Height)

				If subText.Length > 1 Then
					' Centres the block vertically, one pixel higher for several lines. Example: 3
					' lines of 15 px in a Höhe of 60 add CInt(6.5) = 6 to y.
					y = y + CInt((Höhe - (subText.Length * pixelHöhe)) / 2 - 1)
				Else
					y = y + CInt((Höhe - (pixelHöhe)) / 2)   ' vertical mittig
				End If


				If UBound(subText) > 0 Then
					For i = 0 To UBound(subText)
						fehlercode = 8 + (i * MaxSLocale)
						messen = m_Graphics.MeasureString(subText(i), fnt)
						Select Case Ausrichtung
							Case 1
								X1 = (Breite / 2) - (messen.Width / 2)
							Case 2
								X1 = Breite - messen.Width
						End Select
						m_Graphics.DrawString(subText(i), fnt, brushVG, X + X1, y + y1)
						' Each further line sits one pixel below the line height.
						y1 += pixelHöhe + 1
					Next

				Else
					fehlercode = 9
					Select Case Ausrichtung
						Case 1
							X1 = (Breite / 2) - (messen.Width / 2)
							y1 = 0
						Case 2
							X1 = Breite - messen.Width
							y1 = 0
					End Select
					m_Graphics.DrawString(strText, fnt, brushVG, X + X1, y + y1)

				End If

				brushVG.Dispose()
			End If

		Catch ex As Exception
			' fehlercode tells which step was reached when the exception was raised.
			MsgBox("error DrawStringWordWrapped: " & fehlercode.ToString & vbNewLine & ex.ToString)
		End Try
	End Sub

	''' <summary>
	''' Returns the first line of CALROZO_Command.txt in the application folder. Returns "" when the
	''' file is missing or reading fails.
	''' </summary>
	Public Function GetCommandline() As String
		Try
			Dim filename As String
			Dim textdatei As StreamReader
			GetCommandline = ""

			filename = m_appPath & "CALROZO_Command.txt"
			If File.Exists(filename) Then
				textdatei = New StreamReader(filename)
				GetCommandline = textdatei.ReadLine
				textdatei.Close()
			End If
		Catch ex As Exception

		End Try
	End Function


	''' <summary>
	''' Disabling saves the blink and message state and clears it; enabling restores it. Two
	''' disables in a row save the cleared state. While disabled, SuppressTopMost keeps the bar
	''' from being brought forward again, e.g. by a channel error.
	''' </summary>
	Public Sub StaTUSleisteEnable(ByVal Wert As Boolean)
		' Static keeps the saved blink and message flags from one call to the next.
		Static Statusleiste_Blinken As Boolean
		Static Statusleiste_MeldungStehtAn As Boolean
		Dim Status As Boolean
		Status = True
		If Wert = False Then
			StatusleisteOnTop = False
			Statusleiste_Blinken = fr.m_statusleiste.Blinken
			Statusleiste_MeldungStehtAn = fr.m_statusleiste.MeldungStehtAn
			fr.m_statusleiste.Blinken = False
			fr.m_statusleiste.MeldungStehtAn = False
			fr.m_statusleiste.SuppressTopMost = True
		Else
			If Wert = Status Then
				StatusleisteOnTop = True
				fr.m_statusleiste.Blinken = Statusleiste_Blinken
				fr.m_statusleiste.SuppressTopMost = False
				fr.m_statusleiste.MeldungStehtAn = Statusleiste_MeldungStehtAn

			End If
		End If
	End Sub

	''' <summary>
	''' Records which input field was used and raises the operator-input system event. The field
	''' number is also written to the project's field-number PV when that PV has a bit width. With
	''' password administration on, the user timer is reset.
	''' </summary>
	Public Sub EingabeErfolgt(ByVal Feldnummer As Integer)

		m_FeldNummer = Feldnummer

		If Projekt.FeldNR_PV.BitAnzahl > 0 Then SchreibePV16(CType(Feldnummer, Short), Projekt.FeldNR_PV, -1)
		If Projekt.PasswortVerwaltung = 1 Then BenutzerVerwaltung.TimerZurücksetzen()


		SetzeSystemEreigniss(Systemereignisse.Bedienereingabe_erfolgt)

		' Makes the form fill its background once.
		fr.EinmalHintergrundFüllen = True
	End Sub

	''' <summary>
	''' Turns decimal commas into points, for example "3,14" into "3.14". The Mid statement replaces
	''' the character in place.
	''' </summary>
	Public Function sVal(ByVal Instring As String) As String
		Dim i As Integer
		For i = 1 To Len(Instring)
			If Mid(Instring, i, 1) = "," Then
				Mid(Instring, i, 1) = "."
			End If
		Next
		sVal = Instring
	End Function

	''' <summary>
	''' Opposite of sVal: "3.14" becomes "3,14".
	''' </summary>
	Public Function sValKomma(ByVal Instring As String) As String
		Dim i As Integer
		For i = 1 To Len(Instring)
			If Mid(Instring, i, 1) = "." Then
				Mid(Instring, i, 1) = ","
			End If
		Next
		sValKomma = Instring
	End Function

	''' <summary>
	''' Replaces every character whose code is below NeustartNötigFehlerZeit with a space, then
	''' trims the ends.
	''' </summary>
	Public Function CleanFilename(ByVal Filename As String) As String
		Dim i As Integer
		Dim Wert As Integer
		For i = 1 To Filename.Length
			Wert = Asc(Mid(Filename, i, 1))
			If Wert < NeustartNötigFehlerZeit Then Mid(Filename, i, 1) = " "
		Next
		CleanFilename = Filename.Trim
	End Function

#End Region

End Module
