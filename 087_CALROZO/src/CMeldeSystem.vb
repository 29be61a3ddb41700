' Keeps the alarm list of a runtime. PrüfeMeldebits is polled and compares 16-bit alarm words with
' the last values seen: an entry is created in m_htMeldungen when a bit rises and removed when it
' falls, and the acknowledgment words, a mirror word and a collective-alarm counter are kept in
' step. Depending on Projekt.MeldeProtoDatei and MeldeProtoDrucken, each transition goes to a
' bounded history queue, a .MEL text file, a database buffer drained by a background thread, and a
' serial printer. Acknowledgments come from QuittiereMeldung, from ack bits set outside, or from a
' collective request; each one adjusts the unacknowledged counter m_iAktiv that drives the
' all-clear calls to the main form. The Meldebits and Quittungsbits setters size the backup arrays
' the scans index, so both must be assigned before the first poll, and GetDBConnection must run
' before database logging has any effect.
Imports CALROZO.modglobal
Imports FirebirdSql.Data.FirebirdClient
Imports MySql.Data.MySqlClient
Imports System.Data.SqlClient
Imports System.Text

Partial Public Class CMeldeSystem

    ''' <summary>
    ''' Handler signatures marshalled with BeginInvoke onto ModGlobal.fr, so the form's methods run
    ''' on its UI thread even when the scan runs on another thread.
    ''' </summary>
    Public delegate Sub DG_TYPE_MSEntwarnung(ByVal PVWert As Boolean)
    Public Delegate Sub DG_TYPE_Bildmeldung(ByVal PVWert As Short)
    Public Delegate Sub DG_TYPE_MELDUNG()

    ''' <summary>
    ''' One history row. Status holds the code AddTempMeldung derives: 0 alarm came, 1 acknowledged,
    ''' 2 went while unacknowledged, 3 went after acknowledgment. NR is the 0-based alarm number.
    ''' Eintrag is the text looked up when the row was made, so a later language switch does not
    ''' change existing rows.
    ''' </summary>
    Public Structure TempMeldungStructure
        Dim NR As Integer
        Dim Zeitpunkt As DateTime
        Dim Status As Integer
        Dim Eintrag As String
    End Structure

    ''' <summary>
    ''' History of transitions, oldest first. The scanning code and the list builders both use it,
    ''' so every access locks on the queue object itself.
    ''' </summary>
    Private TempMeldungen As New Queue
    ''' <summary>
    ''' Bound on the history. AddTempMeldung drops one oldest row only when Count already exceeds
    ''' this value, so with the default of 512 the queue levels off at 513 rows.
    ''' </summary>
    Private MaxTempMeldungen As Integer = 512
    ''' <summary>
    ''' Set by every AddTempMeldung call and cleared by HoleTempMeldungsliste. A view can poll
    ''' TempMeldungenChanged and rebuild only when rows were added since its last fetch.
    ''' </summary>
    Private m_TemPMeldungenChangedFlag As Boolean = False
    Public Function TempMeldungenChanged() As Boolean
        Return m_TemPMeldungenChangedFlag
    End Function
    Public Function AnzahlTempMeldungen() As Integer
        Return TempMeldungen.Count
    End Function

    ''' <summary>
    ''' Appends one history row. KommtGehtQuittiert is the caller's event code (0 came, 1 went
    ''' unacknowledged, 2 acknowledged, 3 went acknowledged), remapped so that acknowledgment sorts
    ''' before going; any other value leaves Status at 0. Failures, including a failed text lookup,
    ''' are swallowed and then no row is added.
    ''' </summary>
    Private Sub AddTempMeldung(ByVal meldung As stcMeldung, ByVal KommtGehtQuittiert As Integer)
        Try
            ' Raised before the lock and before any work, so a view may be told of a change even
            ' when the row could not be built.
            m_TemPMeldungenChangedFlag = True
            SyncLock (TempMeldungen)
                ' At most one row is dequeued per call, and the removed row is not used further.
                If TempMeldungen.Count > MaxTempMeldungen Then
                    Dim tAlteMeldung As TempMeldungStructure = CType(TempMeldungen.Dequeue, TempMeldungStructure)
                End If
                Dim tTempMeldung As New TempMeldungStructure
                tTempMeldung.Status = 0
                Dim bildLink As String = ""
                Select Case KommtGehtQuittiert
                    Case 0
                        tTempMeldung.Status = 0
                    Case 1
                        tTempMeldung.Status = 2
                    Case 2
                        tTempMeldung.Status = 1
                    Case 3
                        tTempMeldung.Status = 3
                End Select
                tTempMeldung.Zeitpunkt = DateTime.Now
                tTempMeldung.NR = meldung.Bit
                Dim txt As String = ""
                ' In hash mode the text lookup gets the alarm number and Projekt.MeldeLanguage.
                ' Otherwise the index interleaves languages: Bit 10 with AktuelleSprache 2 gives
                ' 10*3+2 = 32. bildLink is passed to the lookup but not stored in the row.
                If GlbMeldesystemHashmode = True Then
                    txt = GetMeldetext(meldung.Bit, ModGlobal.Projekt.MeldeLanguage, True,bildLink)
                Else
                    txt = GetMeldetext((meldung.Bit * 3) + ModGlobal.Projekt.AktuelleSprache, 0, True,bildLink)
                End If
                tTempMeldung.Eintrag = txt
                TempMeldungen.Enqueue(tTempMeldung)
            End SyncLock
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Builds a fresh DataView of the history for display. Liste is replaced, not filled, so
    ''' callers must bind the new view. On any exception Liste keeps its previous value and the
    ''' changed flag stays set. The Quittiert column carries the 0–3 status code, not a yes/no
    ''' value.
    ''' </summary>
    Public Sub HoleTempMeldungsliste(ByRef Liste As DataView, ByVal Sortorder As Integer)

        Try
            Dim tTable As New DataTable("Meldungen")
            tTable.Columns.Add("Quittiert", System.Type.GetType("System.Int16"))
            tTable.Columns.Add("Zeitpunkt", System.Type.GetType("System.DateTime"))
            tTable.Columns.Add("Bit", System.Type.GetType("System.Int16"))
            tTable.Columns.Add("Eintrag", System.Type.GetType("System.String"))

            Dim tMeldung As TempMeldungStructure
            SyncLock (TempMeldungen)

                ' ToArray copies the queue oldest first while the lock is held, so the rows
                ' reflect one moment even while the scan keeps appending.
                Dim Meldungsarray() As Object = TempMeldungen.ToArray
                Dim i As Integer
                For i = 0 To Meldungsarray.Length - 1
                    Dim tr As DataRow
                    tr = tTable.NewRow
                    tMeldung = CType(Meldungsarray(i), TempMeldungStructure)
                    tr("Quittiert") = tMeldung.Status
                    tr("Bit") = tMeldung.NR
                    tr("Zeitpunkt") = tMeldung.Zeitpunkt
                    tr("Eintrag") = tMeldung.Eintrag
                    tTable.Rows.Add(tr)
                Next
                Liste = New DataView(tTable)
                ' Sort 0 is newest first, 1 oldest first, 2 and 3 by alarm number descending or
                ' ascending, and 4 by status code then time. Any other value leaves the rows in
                ' queue order.
                Select Case Sortorder
                    Case 0
                        Liste.Sort = "Zeitpunkt Desc,Bit"
                    Case 1
                        Liste.Sort = "Zeitpunkt,Bit"
                    Case 2
                        Liste.Sort = "Bit Desc,Zeitpunkt"
                    Case 3
                        Liste.Sort = "Bit,Zeitpunkt"
                    Case 4
                        Liste.Sort = "Quittiert,Zeitpunkt"
                End Select
            End SyncLock
            ' Cleared only after a successful build, so a failed build keeps TempMeldungenChanged
            ' returning True.
            m_TemPMeldungenChangedFlag = False
        Catch
        End Try
    End Sub

    'Meldesystem
    'Aufbau
    Public Structure stcMeldung
        ''' <summary>
        ''' 0-based alarm number, counted as the bit position from the start of the alarm words: bit
        ''' 5 of the third word is 2*16+5 = 37. Every log, print and page shows Bit + 1.
        ''' </summary>
        Dim Bit As Short
        Dim Zeitpunkt As DateTime
        Dim Quittiert As Boolean
        ''' <summary>
        ''' StehtAn marks an alarm whose bit is still set; QuittiereMeldung refuses entries where it
        ''' is False.
        ''' </summary>
        Dim StehtAn As Boolean
        ''' <summary>
        ''' True only for entries built by MsgProto. The loggers then use the entry's own Zeitpunkt
        ''' and Text instead of the current time and a looked-up text.
        ''' </summary>
        Dim MsgProto As Boolean
        Dim Text As String
    End Structure

    ''' <summary>
    ''' Nothing is set up here. The address properties must be assigned before PrüfeMeldebits runs,
    ''' because Meldebits and Quittungsbits also size the backup arrays.
    ''' </summary>
    Public Sub New()
    End Sub

    Private m_Anzahl_SammelMeldungen As Integer
    ''' <summary>
    ''' Selects how MeldungProtokollierenSQL buffers database rows. True keeps up to m_maxBufferSize
    ''' pending rows; False keeps only the newest one.
    ''' </summary>
    Private m_MeldePufferAktiv As Boolean = True


    Public Property Sammelmeldung_Von() As Integer
        Get
            Return (m_pvSammelVon)
        End Get
        Set(ByVal value As Integer)
            m_pvSammelVon = value
        End Set
    End Property

    Public Property Sammelmeldung_Bis() As Integer
        Get
            Return (m_pvSammelBis)
        End Get
        Set(ByVal value As Integer)
            m_pvSammelBis = value
        End Set
    End Property

    ''' <summary>
    ''' Target word for the count of active alarms in the collective range. PrüfeMeldebits writes it
    ''' only when its BitAnzahl is nonzero and the count has changed.
    ''' </summary>
    Public Property PV_Sammelmeldung() As ModGlobal.PVADR
        Get
            Return (m_pvSammel)
        End Get
        Set(ByVal value As ModGlobal.PVADR)
            m_pvSammel = value
        End Set
    End Property

    Public Property PV_SammelQuittierung() As ModGlobal.PVADR
        Get
            Return (m_pvSammelQuit)
        End Get
        Set(ByVal value As ModGlobal.PVADR)
            m_pvSammelQuit = value
        End Set
    End Property

    ''' <summary>
    ''' Last count written to PV_Sammelmeldung. It is compared on each scan so the word is rewritten
    ''' only on change.
    ''' </summary>
    Public Property Anzahl_SammelMeldungen() As Integer
        Get
            Return (m_Anzahl_SammelMeldungen)
        End Get
        Set(ByVal value As Integer)
            m_Anzahl_SammelMeldungen = value
        End Set
    End Property

    Private m_pvMeldebits As ModGlobal.PVADR
    Private m_pvRückmeldebits As ModGlobal.PVADR
    Private m_pvQuitBits As ModGlobal.PVADR
    Private m_pvSammel As ModGlobal.PVADR
    Private m_pvSammelQuit As ModGlobal.PVADR
    Private m_pvSammelVon As Integer
    Private m_pvSammelBis As Integer


    ''' <summary>
    ''' Start address and width in bits of the alarm words: 64 bits means four 16-bit words scanned
    ''' from the base PV.
    ''' </summary>
    Public Property Meldebits() As ModGlobal.PVADR
        Get
            Return (m_pvMeldebits)
        End Get
        Set(ByVal value As ModGlobal.PVADR)
            m_pvMeldebits = value
            ' ReDim takes an upper bound, so 64 bits gives indices 0 to 4, one more than the four
            ' words scanned. The array restarts at zeros, so after a reassignment the next scan
            ' treats every nonzero word as changed and adds any of its alarms not already in the
            ' table.
            ReDim m_PVBackup(m_pvMeldebits.BitAnzahl \ 16)
        End Set
    End Property

    ''' <summary>
    ''' Optional mirror. When its BitAnzahl is nonzero, each alarm word is copied to the word at the
    ''' same offset here whenever the two differ.
    ''' </summary>
    Public Property Rückmeldebits() As ModGlobal.PVADR
        Get
            Return (m_pvRückmeldebits)
        End Get
        Set(ByVal value As ModGlobal.PVADR)
            m_pvRückmeldebits = value
        End Set
    End Property

    ''' <summary>
    ''' Word whose nonzero value selects a page, video or picture file in Projekt.MeldeArchiv;
    ''' PrüfeMeldebits_Bild reacts to it.
    ''' </summary>
    Public Property PV_Bildmeldung() As ModGlobal.PVADR
        Get
            Return (m_pvMeldebits_Bild)
        End Get
        Set(ByVal value As ModGlobal.PVADR)
            m_pvMeldebits_Bild = value
        End Set
    End Property

    ''' <summary>
    ''' Word whose nonzero value selects a sound file in Projekt.MeldeArchiv; PrüfeMeldebits_Akustik
    ''' reacts to it.
    ''' </summary>
    Public Property PV_Akustikmeldung() As ModGlobal.PVADR
        Get
            Return (m_pvMeldebits_Akustik)
        End Get
        Set(ByVal value As ModGlobal.PVADR)
            m_pvMeldebits_Akustik = value
        End Set
    End Property

    Private m_pvMeldebits_Bild As ModGlobal.PVADR
    Private m_pvMeldebits_Akustik As ModGlobal.PVADR

    ''' <summary>
    ''' One ack bit per alarm bit, at the same word offset and bit position. A width of zero turns
    ''' acknowledgment off: QuittiereMeldung returns False and the scan skips its ack passes.
    ''' </summary>
    Public Property Quittungsbits() As ModGlobal.PVADR
        Get
            Return (m_pvQuitBits)
        End Get
        Set(ByVal value As ModGlobal.PVADR)
            m_pvQuitBits = value
            ' Same sizing as the alarm backup. m_QBBackup holds the ack words as
            ' PrüfeQuittungsbits last processed them.
            ReDim m_QBBackup(m_pvQuitBits.BitAnzahl \ 16)
        End Set
    End Property

    Public Property MeldePufferAktiv() As Boolean
        Get
            Return m_MeldePufferAktiv
        End Get
        Set(ByVal value As Boolean)
            m_MeldePufferAktiv = value
        End Set
    End Property

    ''' <summary>
    ''' Active alarms, keyed by the boxed Integer alarm number (0-based), with stcMeldung copies as
    ''' values. The values are structures, so an entry is updated by removing it and adding it
    ''' again, as QuittiereMeldung and PrüfeQuittungsbits do.
    ''' </summary>
    Private m_htMeldungen As New System.Collections.Hashtable 

    ''' <summary>
    ''' Last nonzero values seen on the picture and sound words. Each is reset to 0 when its word
    ''' drops to 0, so the same value can trigger again.
    ''' </summary>
    Private m_PVWert_Bild As Short
    Private m_PVWert_Akustik As Short
    ''' <summary>
    ''' Stream of the .MEL file, opened and closed within each MeldungProtokollieren call.
    ''' </summary>
    Private m_fsProto As System.IO.FileStream

    ''' <summary>
    ''' Count of active, unacknowledged alarms. It goes up when an unacknowledged alarm appears or
    ''' an acknowledgment is withdrawn, and down on acknowledgment or when such an alarm goes.
    ''' Reaching 0 triggers priv_MSEntwarnung(False).
    ''' </summary>
    Private m_iAktiv As Integer
    Private m_iQuittiert As Integer
    ''' <summary>
    ''' Last alarm word values processed, indexed by word offset from m_pvMeldebits.PV.
    ''' </summary>
    Private m_PVBackup() As Short
    Private m_QBBackup() As Short
    Private m_AnzahlMeldungen As Integer

    ''' <summary>
    ''' Set whenever a scanned alarm word or ack word changes; HatSichwasGeändert reads it and
    ''' clears it.
    ''' </summary>
    Private m_JoHatSichGeändert As Boolean
    ''' <summary>
    ''' Requests one regeneration of the HTML table at the end of the current scan.
    ''' </summary>
    Private HTML_AktualisierenFlag As Boolean = False
    Private m_lastChange As DateTime = DateTime.MinValue

    Private m_Druckerausgabe As String = ""

    ''' <summary>
    ''' Summary for GetAFL_Msg. NRAktuell is 0 with no alarms, 1 with only acknowledged ones, and 3
    ''' when any alarm is unacknowledged. The other two hold the 1-based numbers of the first alarm
    ''' seen and of the last unacknowledged arrival, or 0 when there is none or that alarm has gone.
    ''' </summary>
    Private NRAktuell As Integer
    Private NRErsteMeldung As Integer
    Private NRLetzteMeldung As Integer

    ''' <summary>
    ''' Snapshot of the live alarm table as a DataView with Quittiert as 1/0, Zeitpunkt and Bit.
    ''' Rows come in hashtable order and Sortorder then applies. Sort 0 puts unacknowledged alarms
    ''' first, newest first within each group, and an unknown Sortorder leaves the rows unsorted.
    ''' </summary>
    Public Sub HoleMeldungsliste(ByRef Liste As DataView, ByVal Sortorder As Integer)

        Dim tStcMeldung As stcMeldung
        Dim tEnumerator As System.Collections.IDictionaryEnumerator
        Try
            Dim tTable As New DataTable("Meldungen")
            tTable.Columns.Add("Quittiert", System.Type.GetType("System.Int16"))
            tTable.Columns.Add("Zeitpunkt", System.Type.GetType("System.DateTime"))
            tTable.Columns.Add("Bit", System.Type.GetType("System.Int16"))
            Dim tr As DataRow
            tEnumerator = m_htMeldungen.GetEnumerator
            While tEnumerator.MoveNext
                tr = tTable.NewRow
                tStcMeldung = CType(tEnumerator.Value, stcMeldung)

                If tStcMeldung.Quittiert = True Then
                    tr("Quittiert") = 1
                Else
                    tr("Quittiert") = 0
                End If
                tr("Bit") = CType(tEnumerator.Value, stcMeldung).Bit
                tr("Zeitpunkt") = CType(tEnumerator.Value, stcMeldung).Zeitpunkt
                tTable.Rows.Add(tr)
            End While
            Liste = New DataView(tTable)
            Select Case Sortorder
                Case 0
                    Liste.Sort = "Quittiert,Zeitpunkt Desc,Bit"
                Case 1
                    Liste.Sort = "Zeitpunkt,Bit"
                Case 2
                    Liste.Sort = "Bit Desc"
                Case 3
                    Liste.Sort = "Bit"
            End Select
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' A number not in the table makes the lookup return Nothing, and CType turns that into a
    ''' default stcMeldung. Unknown alarms therefore read as not acknowledged instead of throwing.
    ''' </summary>
    Public Function IstQuittiert(ByVal bit As Integer) As Boolean
        Try
            Dim tMeldung As stcMeldung = CType(m_htMeldungen(bit), stcMeldung)
            If tMeldung.Quittiert = True Then Return True
            Return False
        Catch
            Return False
        End Try
    End Function

    Private Sammelquittierung_Value As Boolean = False
    ''' <summary>
    ''' Only sets a flag. The collective acknowledgment runs inside the next PrüfeMeldebits call, on
    ''' whichever thread runs the scan.
    ''' </summary>
    Public Sub Sammelquittierung_Anstossen()
        Sammelquittierung_Value = True
    End Sub

    ''' <summary>
    ''' Acknowledges one alarm. With log True it is an operator action: an alarm already
    ''' acknowledged is refused, the event goes to the system log, the table entry is replaced and
    ''' the ack bit is set in the ack word. With log False only the logging, the history and the
    ''' counter are updated, and the table keeps its old copy. Returns False for gone, unknown or
    ''' unacknowledgeable alarms, and when an exception is caught.
    ''' </summary>
    Public Function QuittiereMeldung(ByVal Bit As Integer, ByVal log As Boolean) As Boolean
        Try
            Dim Meldung As stcMeldung = CType(m_htMeldungen(Bit), stcMeldung)
            If (log = True) AndAlso (Meldung.Quittiert = True) Then Return False
            ' An unknown number yields a default entry whose StehtAn is False, so it is refused
            ' here too.
            If Meldung.StehtAn = False Then
                Return False
            End If
            If m_pvQuitBits.BitAnzahl = 0 Then Return False

            Meldung.Quittiert = True

            If log = True Then
                ModLOGGING.SysLog(41, "Alarm " & (Bit + 1).ToString & " acknowledged", 0, 0, "", "", "", "")
            End If

            ' MeldeProtoDatei is a bit mask: 1 writes the .MEL file and 4 queues a database row;
            ' both can apply to the same event.
            If ModGlobal.Projekt.MeldeProtoDatei And 1 Then
                MeldungProtokollieren(Meldung, False)
            End If
            If Projekt.MeldeProtoDatei And 4 Then
                MeldungProtokollierenSQL(Meldung, False)
            End If

            If ModGlobal.Projekt.MeldeProtoDrucken Then
                MeldungDrucken(Meldung, False)
            End If
            ' The entry is removed and added again because it is a structure copy; setting the
            ' field alone would not change the table.
            If log = True Then
                RemoveMeldung(Bit)
                AddMeldung(Bit, Meldung)
            End If

            AddTempMeldung(Meldung, 2)

            If log = True Then
                ' Finds the ack word for the alarm. Bit 37 lies in word 37 \ 16 = 2, at bit 37 Mod
                ' 16 = 5. PV values of 256 and above carry into GR, so a base PV of 255 plus 2
                ' becomes GR + 1, PV 1.
                Dim xPv As PVADR = m_pvQuitBits
                xPv.PV += (Bit \ 16)
                Dim xBit As Short = (Bit Mod 16)
                xPv.BitAnzahl = 16
                Dim iz As Integer = xPv.PV \ 256
                If iz > 0 Then
                    xPv.GR += iz
                    xPv.PV = xPv.PV Mod 256
                End If
                ' The whole 16-bit word is read, passed to SetBit16 with the bit index, and
                ' written back, so the other 15 ack bits keep their values.
                Dim Wert As Integer = LesePV16(xPv)
                SchreibePV16(SetBit16(CShort(Wert), CByte(xBit)), xPv, -1)
            End If

            ' One fewer unacknowledged alarm. At zero the form is told through
            ' priv_MSEntwarnung(False) that all remaining alarms are acknowledged.
            m_iAktiv -= 1
            If m_iAktiv = 0 Then
                priv_MSEntwarnung(False)
            End If
            m_lastChange = Now

            Return True
        Catch
        End Try

    End Function

    ''' <summary>
    ''' Count of entries in the live table; returns 0 if the table was never created.
    ''' </summary>
    Public Function AnzahlMeldungen() As Integer
        If IsNothing(m_htMeldungen) = False Then
            Return (m_htMeldungen.Count)
        End If
        Return 0
    End Function

    ''' <summary>
    ''' Counts the set bits across all alarm words by reading them live, independent of the table.
    ''' If an exception occurs, the count reached so far is returned.
    ''' </summary>
    Public Function _AnzahlMeldungen() As Integer
        Try
            m_AnzahlMeldungen = 0
            Dim xbit As Integer
            Dim xGR As Integer
            Dim xPV As Integer
            Dim xPV_Wert As Short
            Dim PV As ModGlobal.PVADR
            PV.BitAnzahl = 16
            PV.GR = m_pvMeldebits.GR
            PV.Offset = 0
            ' Word addresses run from the base PV for BitAnzahl / 16 words. The bound uses
            ' floating division rounded by CInt, so 64 bits starting at PV 10 scans PV 10 to 13.
            For xPV = m_pvMeldebits.PV To CInt(m_pvMeldebits.PV + m_pvMeldebits.BitAnzahl / 16 - 1)
                PV.PV = CShort(xPV)
                xGR = CShort(PV.PV \ 256)
                If xGR > 0 Then
                    PV.GR += xGR
                    PV.PV = PV.PV Mod 256
                End If
                xPV_Wert = LesePV16(PV)

                For xbit = 0 To 15
                    If IsBit16(xPV_Wert, CByte(xbit)) = True Then
                        m_AnzahlMeldungen += 1
                    End If
                Next
            Next

        Catch ex As Exception

        End Try
        Return m_AnzahlMeldungen
    End Function
    ''' <summary>
    ''' Returns the running counter kept by the scan and the acknowledgments, not a fresh count.
    ''' </summary>
    Public Function AnzahlUnquittierterMeldungen() As Integer
        Return m_iAktiv
    End Function

    ''' <summary>
    ''' Read and clear: only the first caller after a change sees True.
    ''' </summary>
    Public Function HatSichwasGeändert() As Boolean
        If m_JoHatSichGeändert = True Then
            m_JoHatSichGeändert = False
            Return True
        End If
        Return False
    End Function

    Public ReadOnly Property lastChange() As DateTime
        Get
            Return m_lastChange
        End Get
    End Property

    ''' <summary>
    ''' Rebuilds the table, keeping the first entry met for each Bit value. The table is replaced
    ''' only if some Bit value occurred twice, and the rebuilt table is keyed by each entry's Bit
    ''' field.
    ''' </summary>
    Public Sub RemoveDuplicates()
        Dim tht As New System.Collections.Hashtable
        Dim tht2 As New System.Collections.Hashtable
        Dim tEnumerator As System.Collections.IDictionaryEnumerator = m_htMeldungen.GetEnumerator
        Dim tMeldung As stcMeldung
        While (tEnumerator.MoveNext)
            tMeldung = CType(tEnumerator.Value, stcMeldung)
            If tht.ContainsKey(tMeldung.Bit) = True Then
                tht2.Add(tMeldung.Bit, tMeldung)
            Else
                tht.Add(tMeldung.Bit, tMeldung)
            End If
        End While
        If tht2.Count > 0 Then
            m_htMeldungen = tht
        End If
        tht = Nothing
        tht2 = Nothing
    End Sub

    Public Sub RemoveMeldung(ByVal MeldeNummer As Integer)
        If m_htMeldungen.ContainsKey(MeldeNummer) = True Then m_htMeldungen.Remove(MeldeNummer)
    End Sub

    ''' <summary>
    ''' Ignores a number already present and silently drops new entries once 32000 are stored; the
    ''' caller gets no indication in either case.
    ''' </summary>
    Public Sub AddMeldung(ByVal MeldeNummer As Integer, ByVal tMeldung As stcMeldung)
        If m_htMeldungen.ContainsKey(MeldeNummer) = False Then
            If m_htMeldungen.Count < 32000 Then
                m_htMeldungen.Add(MeldeNummer, tMeldung)
            End If
        End If
    End Sub

    ''' <summary>
    ''' External protocol event waiting to be logged; Geht marks a going event.
    ''' </summary>
    Private Structure StructMeldungenEx
        Dim Meldung As stcMeldung
        Dim Geht As Boolean
    End Structure

    ''' <summary>
    ''' Last-in-first-out buffer. MsgProto fills it from other threads, and the start of
    ''' PrüfeMeldebits drains it under the stack's own lock, so the newest pending event is logged
    ''' first.
    ''' </summary>
    Private htMeldungenEx As New Stack

    ''' <summary>
    ''' Polled main scan. It runs these steps in order: log external events; update the collective
    ''' count; clear the ack bits of inactive alarms; compare each alarm word with its backup to
    ''' raise and clear alarms; process the ack words; handle remote and local collective
    ''' acknowledgment; update the summary numbers; then check the picture and sound words and
    ''' notify the form and the web page. Any exception stops the rest of the pass and shows a
    ''' message box, so the remaining steps wait for the next call.
    ''' </summary>
    Public Sub PrüfeMeldebits()
        Try
            Dim NeueMeldungVorhanden As Boolean = False
            Dim xPvAnzahl As Integer
            Dim xAnzahlSammelMeldungen As Integer = 0

            ' Read once per pass. When a width is 0, the mirror writes or ack writes are skipped
            ' for the whole pass.
            Dim bHatRückmeldung As Boolean = m_pvRückmeldebits.BitAnzahl > 0
            Dim bHatQuittungsbits As Boolean = m_pvQuitBits.BitAnzahl > 0
            Dim xPV As Integer
            Dim xGR As Integer
            Dim xPV_Wert As Short
            Dim PV As ModGlobal.PVADR
            PV.BitAnzahl = 16
            PV.GR = m_pvMeldebits.GR
            PV.Offset = 0

            If Me.htMeldungenEx.Count > 0 Then
                Dim stct As New StructMeldungenEx()
                SyncLock (htMeldungenEx)
                    While Me.htMeldungenEx.Count > 0
                        stct = CType(Me.htMeldungenEx.Pop, StructMeldungenEx)
                        ' Unlike the other logging points, this is an either/or chain. Bit 1
                        ' writes the file; otherwise bit 2 suppresses logging; only when bits 1
                        ' and 2 are both clear does bit 4 send the event to the database.
                        If ModGlobal.Projekt.MeldeProtoDatei And 1 Then
                            MeldungProtokollieren(stct.Meldung, stct.Geht)
                        Else
                            If Projekt.MeldeProtoDatei And 2 Then
                            Else
                                If Projekt.MeldeProtoDatei And 4 Then
                                    MeldungProtokollierenSQL(stct.Meldung, stct.Geht)
                                End If
                            End If
                        End If
                    End While
                End SyncLock
            End If
            Dim xBit As Integer

            ' Collective count: the number of set alarm bits whose 1-based number lies within
            ' Projekt.MeldeSammelVon to MeldeSammelBis, inclusive. With the range 1 to 16 and bits
            ' 0 and 3 of the first word set, the count is 2.
            If m_pvSammel.BitAnzahl > 0 Then
                xAnzahlSammelMeldungen = 0
                Dim PVS As ModGlobal.PVADR
                PVS.GR = PV.GR
                PVS.BitAnzahl = 16
                For xPV = m_pvMeldebits.PV To CInt(m_pvMeldebits.PV + m_pvMeldebits.BitAnzahl / 16 - 1)
                    ' Each word's address is formed afresh from the base, carrying whole multiples
                    ' of 256 from PV into GR: PV 300 becomes GR + 1, PV 44.
                    Dim x As Integer = xPV \ 256
                    If x > 0 Then
                        PVS.GR = m_pvMeldebits.GR + x
                        PVS.PV = xPV Mod 256
                    Else
                        PVS.PV = xPV
                    End If
                    xPV_Wert = LesePV16(PVS)
                    For xBit = 0 To 15
                        Dim xMeldeNummer As Integer = (xPV - m_pvMeldebits.PV) * 16 + xBit
                        If (IsBit16(xPV_Wert, CByte(xBit)) = True) Then
                            If ((Projekt.MeldeSammelVon <= xMeldeNummer + 1) And (Projekt.MeldeSammelBis >= xMeldeNummer + 1)) Then
                                xAnzahlSammelMeldungen += 1
                            End If
                        End If
                    Next
                Next
                If Me.Anzahl_SammelMeldungen <> xAnzahlSammelMeldungen Then
                    Me.Anzahl_SammelMeldungen = xAnzahlSammelMeldungen
                    SchreibePV16(CShort(xAnzahlSammelMeldungen), m_pvSammel, -1)
                End If
            End If


            ' First pass over the ack words: an ack bit whose alarm bit is clear gets cleared.
            ' Acknowledgments therefore never outlive their alarm, and an alarm raised again
            ' arrives unacknowledged. A word is written only when one of its bits changed.
            If m_pvQuitBits.BitAnzahl <> 0 Then
                If bHatQuittungsbits = True Then
                    For xPV = m_pvMeldebits.PV To CInt(m_pvMeldebits.PV + m_pvMeldebits.BitAnzahl / 16 - 1)
                        Dim xpvRück As ModGlobal.PVADR = m_pvRückmeldebits
                        Dim xpvQuit As ModGlobal.PVADR = m_pvQuitBits
                        xpvQuit.BitAnzahl = 16

                        Dim x As Integer = xPV \ 256
                        If x > 0 Then
                            PV.GR = m_pvMeldebits.GR + x
                            PV.PV = xPV Mod 256
                        Else
                            PV.PV = xPV
                        End If
                        ' The ack word sits at the same offset from m_pvQuitBits as the alarm word
                        ' does from m_pvMeldebits, with its own carry into GR.
                        x = (m_pvQuitBits.PV + CShort(xPV - m_pvMeldebits.PV)) \ 256
                        If x > 0 Then
                            xpvQuit.GR = m_pvQuitBits.GR + x
                            xpvQuit.PV = (m_pvQuitBits.PV + CShort(xPV - m_pvMeldebits.PV)) Mod 256
                        Else
                            xpvQuit.PV = m_pvQuitBits.PV + CShort(xPV - m_pvMeldebits.PV)
                        End If
                        xPV_Wert = LesePV16(PV)
                        Dim xPV_QuitBackup As Short = LesePV16(xpvQuit)

                        Dim bSchreib As Boolean = False
                        For xBit = 0 To 15
                            Dim xMeldeNummer As Integer = (xPV - m_pvMeldebits.PV) * 16 + xBit
                            If IsBit16(xPV_Wert, CByte(xBit)) = False Then
                                If IsBit16(xPV_QuitBackup, CByte(xBit)) = True Then
                                    xPV_QuitBackup = ClearBit16(xPV_QuitBackup, CByte(xBit))
                                    bSchreib = True
                                End If
                            End If
                        Next
                        If bSchreib = True Then
                            SchreibePV16(xPV_QuitBackup, xpvQuit, -1)
                        End If
                    Next
                End If
            End If

            ' Inclusive last alarm word address for the main compare loop.
            xPvAnzahl = CInt(m_pvMeldebits.PV + m_pvMeldebits.BitAnzahl / 16 - 1)

            PV.BitAnzahl = 16
            PV.GR = m_pvMeldebits.GR
            PV.Offset = 0
            For xPV = m_pvMeldebits.PV To xPvAnzahl
                ' Fresh copies of the base addresses for each word. A width of 0 marks a mirror or
                ' ack area that is not configured.
                Dim pvRück As ModGlobal.PVADR = m_pvRückmeldebits : Dim pvQuit As ModGlobal.PVADR = m_pvQuitBits
                If m_pvRückmeldebits.BitAnzahl > 0 Then
                    pvRück.BitAnzahl = 16
                Else
                    pvRück.BitAnzahl = 0
                End If
                If m_pvQuitBits.BitAnzahl = 0 Then
                    pvQuit.BitAnzahl = 0
                Else
                    pvQuit.BitAnzahl = 16
                End If


                If m_pvRückmeldebits.BitAnzahl > 0 Then
                    pvRück.PV += CType(xPV - m_pvMeldebits.PV, Short)
                    xGR = (pvRück.PV \ 256)
                    If xGR > 0 Then
                        pvRück.GR += CType(xGR, Short)
                        pvRück.PV = CType((pvRück.PV Mod 256), Short)
                    End If
                    If pvRück.PV > 255 Then pvRück.PV = 255
                End If
                If m_pvQuitBits.BitAnzahl > 0 Then
                    pvQuit.PV += CType(xPV - m_pvMeldebits.PV, Short)
                    Dim xGR2 As Integer = (pvQuit.PV \ 256)
                    If xGR2 > 0 Then
                        pvQuit.GR += CType(xGR2, Short)
                        pvQuit.PV = CType((pvQuit.PV Mod 256), Short)
                    End If
                    If pvQuit.PV > 255 Then pvQuit.PV = 255

                End If

                Dim x As Integer = xPV \ 256
                If x > 0 Then
                    PV.GR = m_pvMeldebits.GR + x
                    PV.PV = xPV Mod 256
                Else
                    PV.PV = xPV
                End If
                xPV_Wert = LesePV16(PV)
                Dim xPV_QuitBackup As Short = LesePV16(pvQuit)
                Dim xPV_RückmeldeBackup As Short = LesePV16(pvRück)

                ' Work happens only for words that differ from the backup, so an unchanged word
                ' costs one read. Every bit of a changed word is then examined, not just the
                ' flipped ones. Set bits already in the table and clear bits not in the table have
                ' no effect.
                If m_PVBackup(xPV - m_pvMeldebits.PV) <> xPV_Wert Then
                    HTML_AktualisierenFlag = True
                    m_JoHatSichGeändert = True
                    m_lastChange = DateTime.Now
                    For xBit = 0 To 15

                        Dim xMeldeNummer As Integer = (xPV - m_pvMeldebits.PV) * 16 + xBit
                        If IsBit16(xPV_Wert, CByte(xBit)) = True Then 'Meldung ist nun aktiv
                            ' Rising alarm. The new entry takes its acknowledged state from the
                            ' ack bit read in this pass. An alarm whose ack bit is already set
                            ' does not count toward m_iAktiv and does not trigger the new-alarm
                            ' notification.
                            If m_htMeldungen.ContainsKey(xMeldeNummer) = False Then
                                ' NRErsteMeldung is taken by the first alarm that appears while it
                                ' is 0. It keeps that value until that alarm goes or the table
                                ' empties.
                                If NRErsteMeldung = 0 Then
                                    NRErsteMeldung = xMeldeNummer + 1
                                End If
                                Dim Meldung As New stcMeldung
                                Meldung.Bit = xMeldeNummer
                                Meldung.Zeitpunkt = DateTime.Now
                                Meldung.Quittiert = IsBit16(xPV_QuitBackup, CByte(xBit))
                                Meldung.StehtAn = True
                                AddMeldung(xMeldeNummer, Meldung)
                                AddTempMeldung(Meldung, 0)
                                If Meldung.Quittiert = False Then
                                    NeueMeldungVorhanden = True
                                    m_iAktiv += 1
                                    ' NRLetzteMeldung follows the newest unacknowledged arrival.
                                    NRLetzteMeldung = xMeldeNummer + 1
                                End If

                                If ModGlobal.Projekt.MeldeProtoDatei And 1 Then
                                    MeldungProtokollieren(Meldung, False)
                                End If
                                If Projekt.MeldeProtoDatei And 4 Then
                                    MeldungProtokollierenSQL(Meldung, False)
                                End If
                                If ModGlobal.Projekt.MeldeProtoDrucken Then
                                    MeldungDrucken(Meldung, False)
                                End If
                            End If
                        Else
                            ' Falling alarm. It is logged as going with its stored state, written
                            ' to history as code 1 or 3, and removed. Its ack bit is cleared in
                            ' the local word copy, which is written back below.
                            If m_htMeldungen.Contains(xMeldeNummer) = True Then
                                Dim Meldung As stcMeldung = CType(m_htMeldungen(xMeldeNummer), stcMeldung)

                                If ModGlobal.Projekt.MeldeProtoDatei And 1 Then
                                    MeldungProtokollieren(Meldung, True)
                                End If
                                If Projekt.MeldeProtoDatei And 4 Then
                                    MeldungProtokollierenSQL(Meldung, True)
                                End If

                                If ModGlobal.Projekt.MeldeProtoDrucken Then
                                    MeldungDrucken(Meldung, True)
                                End If


                                If (Meldung.Quittiert = False) Then
                                    AddTempMeldung(Meldung, 1)
                                Else
                                    AddTempMeldung(Meldung, 3)
                                End If

                                Meldung.StehtAn = False
                                m_htMeldungen.Remove(xMeldeNummer)

                                ' Only unacknowledged alarms were counted, so only they are
                                ' subtracted.
                                If Meldung.Quittiert = False Then m_iAktiv -= 1

                                If NRLetzteMeldung = (xMeldeNummer + 1) Then
                                    NRLetzteMeldung = 0
                                End If
                                If NRErsteMeldung = (xMeldeNummer + 1) Then
                                    NRErsteMeldung = 0
                                End If

                                ' One going alarm can send two signals: False when nothing
                                ' unacknowledged remains, then True when the table is empty. The
                                ' last alarm going while unacknowledged takes m_iAktiv from 1 to 0
                                ' and sends False, then True.
                                If m_iAktiv = 0 Then
                                    priv_MSEntwarnung(False)
                                End If
                                If m_htMeldungen.Count = 0 Then
                                    priv_MSEntwarnung(True)
                                End If
                                xPV_QuitBackup = ClearBit16(xPV_QuitBackup, CByte(xBit))
                            End If
                        End If

                    Next


                    ' The backup is updated only after all 16 bits. If a bit throws, the old value
                    ' stays and the word is processed again on the next pass; AddMeldung's key
                    ' check prevents duplicate entries.
                    m_PVBackup(xPV - m_pvMeldebits.PV) = xPV_Wert

                    ' Written for every changed word when ack bits exist. It carries both the
                    ' cleared bits of gone alarms and all unchanged bits.
                    If bHatQuittungsbits = True Then
                        If m_pvQuitBits.BitAnzahl > 0 Then SchreibePV16(xPV_QuitBackup, pvQuit, -1)
                    End If

                End If
                ' The mirror is refreshed whenever it differs from the alarm word, even for words
                ' whose backup did not change, so an outside overwrite of the mirror is corrected
                ' on the next pass.
                If (xPV_Wert <> xPV_RückmeldeBackup) And (bHatRückmeldung = True) Then
                    SchreibePV16(xPV_Wert, pvRück, -1)
                End If

            Next

            ' PrüfeQuittungsbits runs only when ack bits are configured, because AndAlso skips the
            ' call otherwise.
            If ((bHatQuittungsbits = True) AndAlso (PrüfeQuittungsbits() = True)) Then NeueMeldungVorhanden = False


            ' Remote collective acknowledgment. A nonzero field at the configured offset and width
            ' in the VDF word requests it. The bit at Offset is cleared and written back, so one
            ' request is served once, and the local flag is set for the block below.
            If ModGlobal.Projekt.MeldeFernSammelquittierung_PV.BitAnzahl > 0 Then
                Dim pw As Short = ModGlobal.VDF(Projekt.MeldeFernSammelquittierung_PV.GR, Projekt.MeldeFernSammelquittierung_PV.PV).Wert
                Dim s As Integer = GetBits16(pw, CByte(Projekt.MeldeFernSammelquittierung_PV.Offset), CByte(Projekt.MeldeFernSammelquittierung_PV.BitAnzahl))
                If s <> 0 Then
                    pw = ClearBit16(pw, CByte(Projekt.MeldeFernSammelquittierung_PV.Offset))
                    SchreibePV16(pw, Projekt.MeldeFernSammelquittierung_PV, -1)
                    Sammelquittierung_Value = True
                End If
            End If


            ' Collective acknowledgment writes -1, all 16 bits set, to every ack word that does
            ' not hold it yet. The table entries change when PrüfeQuittungsbits sees these words
            ' on a later pass. Afterwards the form gets True when no alarms remain, else False.
            If Me.Sammelquittierung_Value = True Then
                Me.Sammelquittierung_Value = False
                Try
                    Dim BitAnzahl As Integer = m_pvQuitBits.BitAnzahl
                    If BitAnzahl > 0 Then
                        ' Word count from floating division rounded by CInt: 64 bits gives xpv 0
                        ' to 3.
                        For xpv = 0 To CInt(BitAnzahl / 16 - 1)
                            Dim pvQuit As PVADR = m_pvQuitBits
                            pvQuit.PV += xpv
                            Dim xGR2 As Integer = pvQuit.PV \ 256
                            If (xGR2 > 0) Then
                                pvQuit.GR += xGR2
                                pvQuit.PV = CType((pvQuit.PV Mod 256), Short)
                            End If
                            pvQuit.BitAnzahl = 16
                            Dim RückmeldeWert As Integer = -1
                            ' Compares with the VDF value at the carried address, so unchanged
                            ' words are not rewritten.
                            If RückmeldeWert <> ModGlobal.VDF(pvQuit.GR, pvQuit.PV).Wert Then
                                SchreibePV16(CShort(RückmeldeWert), pvQuit, -1)
                            End If
                        Next
                    End If
                    m_lastChange = Now
                    If (AnzahlMeldungen() = 0) Then
                        priv_MSEntwarnung(True)
                    Else
                        priv_MSEntwarnung(False)
                    End If
                    ModLOGGING.SysLog(40, "Alarms acknowledged", 0, 0, "", "", "", "")
                Catch
                End Try
            End If
            ' Summary state for GetAFL_Msg is recomputed on each pass. An empty table resets all
            ' three numbers. Otherwise NRAktuell is 1, raised to 3 while any alarm is
            ' unacknowledged.
            If m_htMeldungen.Count = 0 Then
                NRErsteMeldung = 0
                NRAktuell = 0
                NRLetzteMeldung = 0
            Else
                NRAktuell = 1
            End If
            If m_iAktiv > 0 Then
                NRAktuell = 3
            End If
            PrüfeMeldebits_Bild()
            PrüfeMeldebits_Akustik()
            ' The form is notified once per pass, however many new alarms arrived.
            If NeueMeldungVorhanden = True Then
                priv_Meldungen()
            End If

            ' The page is regenerated only when an alarm word or ack word changed in this pass and
            ' an HTTP server exists.
            If HTML_AktualisierenFlag = True Then
                If ModGlobal.httpServer IsNot Nothing Then generate_HTML_Meldeliste("")
                HTML_AktualisierenFlag = False
            End If

        Catch ex As Exception
            MessageBox.Show(ex.ToString)

        End Try
    End Sub

    ''' <summary>
    ''' Writes the live alarm table as a self-refreshing HTML page into the HTTP server's root, as
    ''' alarms_table.html unless Filename is given. Nothing is written without a server or when the
    ''' root directory is empty. Rows follow hashtable order and alternate two background colours;
    ''' each shows an icon for acknowledged or new, the time, the 1-based number and the text. The
    ''' page reloads every three seconds, and errors are swallowed.
    ''' </summary>
    Sub generate_HTML_Meldeliste(Optional ByVal Filename As String = "")
        Try
            If ModGlobal.httpServer Is Nothing Then
                Exit Sub
            End If
            If ModGlobal.httpServer.RootDirectory Is Nothing Then
                Exit Sub
            End If
            If ModGlobal.httpServer.RootDirectory.Length < 1 Then
                Exit Sub
            End If


            If Filename.Length = 0 Then
                Filename = ModGlobal.httpServer.RootDirectory
                ' A backslash is appended only if the root lacks one, so both root forms yield a
                ' single separator.
                If Right(Filename, 1) <> "\" Then Filename &= "\"
                Filename &= "alarms_table.html"
            End If


            Dim p As String = Chr(34)
            Dim td_bg, td_col1, td_head, bgcolor1, bgcolor2 As String
            td_col1 = ""
            td_bg = "background-color: rgb(255, 255, 255);"
            td_head = "background-color: rgb(220, 220, 220);"

            bgcolor1 = "bgcolor=" & p & "#FFFFFFDD" & p
            bgcolor2 = "bgcolor=" & p & "#FFFFFFBB" & p
            Dim wechsel As Integer = 0
            Dim sekunden As String = "2"
            Dim reloadtime As String = "3"

            ' The page is built up in this string; its earlier value is discarded here.
            sekunden = "<html lang=" & p & "de" & p & "> <head>"
            sekunden += "<meta http-equiv=" & p & "refresh" & p & " content=" & p & reloadtime & p & ">"
            sekunden += "<meta content=" & p & "text/html; charset=ISO-8859-1" & p
            sekunden += " http-equiv=" & p & "content-Type" & p & ">"
            sekunden += "</head> <body>"
            sekunden += "<span style=" & p & "font-family: Arial; font-weight: bold;" & p & ">"
            sekunden += "<table style=" & p & "text-align: Left; " & td_bg & " width: 100%;" & p & ""
            sekunden += "border=" & p & "0" & p & " cellpadding=" & p & "1" & p & " cellspacing=" & p & "1" & p & "> <tbody>"

            sekunden += "<tr>"
            sekunden += "<td width=32 style=" & p & td_head & p & ">ST</td>"
            sekunden += "<td width=160 style=" & p & td_head & p & ">TIME</td>"
            sekunden += "<td width=30 style=" & p & td_head & p & ">NR</td>"
            sekunden += "<td style=" & p & td_head & p & ">Text</td>"
            sekunden += "<td width=40 style=" & p & td_head & p & ">Link</td>"
            sekunden += "</tr>"

            Dim state_new_htm As String = "images/alarm_new.png"
            Dim state_acknowledged_htm As String = "images/alarm_ack.png"

            Dim tEnumerator As System.Collections.IDictionaryEnumerator = m_htMeldungen.GetEnumerator
            While tEnumerator.MoveNext
                sekunden += "<tr>"
                Select Case wechsel
                    Case 0
                        td_col1 = bgcolor1
                    Case Else
                        td_col1 = bgcolor2
                End Select
                wechsel += 1
                ' wechsel toggles between 0 and 1 so that rows alternate bgcolor1 and bgcolor2.
                If wechsel > 1 Then wechsel = 0
                Dim tMeldung As stcMeldung = CType(tEnumerator.Value, stcMeldung)
                Dim xBit As Integer = tMeldung.Bit
                tMeldung = CType(tEnumerator.Value, stcMeldung)
                If tMeldung.Quittiert = True Then
                    sekunden += "<td " & td_col1 & ">" & "<img src=" & Chr(34) & state_acknowledged_htm & Chr(34) & ">" & "</td>"
                Else
                    sekunden += "<td " & td_col1 & ">" & "<img src=" & Chr(34) & state_new_htm & Chr(34) & ">" & "</td>"
                End If
                sekunden += "<td " & td_col1 & ">" & CType(tEnumerator.Value, stcMeldung).Zeitpunkt & "</td>"
                sekunden += "<td " & td_col1 & ">" & (xBit + 1).ToString & "</td>"
                Dim meldungText As String = ""
                Dim bildLink As String = ""
                ' The text is looked up with language argument 0, whatever the hash mode or
                ' current language.
                meldungText = GetMeldetext(xBit, 0, True, bildLink)
                sekunden += "<td " & td_col1 & ">" & meldungText & "</td>"

                bildLink = ""
                If bildLink IsNot Nothing AndAlso bildLink.Length > 0 Then
                    If InStr(1, bildLink, "Picture ") <> 0 Then
                        bildLink = bildLink.Replace("Picture ", "")
                        Dim bBild As Boolean = False
                        Dim nummer As Integer = -1
                        Dim zW As String = "|"
                        If InStr(1, bildLink, "BiB") <> 0 Then
                            bildLink = bildLink.Replace("BiB", "")
                            bBild = True
                        End If
                        Dim teile() As String = Split(bildLink, zW)
                        Try
                            If teile.Length > 0 Then
                                nummer = CInt(teile(0))

                                Dim targetfile As String = "Bild_" & Format(nummer, "000") & ".html"
                                sekunden &= "<td " & td_col1 & ">"

                                Dim bildbez As String = Nothing
                                If htBN IsNot Nothing AndAlso htBN.Contains(nummer) Then bildbez = CStr(htBN(nummer))
                                If bildbez Is Nothing Then bildbez = " --" & nummer.ToString & "-- "
                                sekunden &= "<span onclick=""windows.location ='" & targetfile & "'"">" & bildbez & "</span>"
                                sekunden &= "</td>"
                            End If
                        Catch ex As Exception
                        End Try
                    End If
                End If

                sekunden += "</tr>"
            End While
            sekunden += "</body> </html>"

            Dim binByte() As Byte
            ' Encoding.Default uses the system's ANSI code page, while the meta tag declares
            ' ISO-8859-1.
            binByte = System.Text.Encoding.Default.GetBytes(sekunden)

            Dim myStream As System.IO.FileStream
            Try

                ' FileMode.Create truncates an existing page, so each call replaces the whole
                ' file.
                myStream = New System.IO.FileStream(Filename, System.IO.FileMode.Create, System.IO.FileAccess.Write)
                myStream.Write(binByte, 0, binByte.Length)

            Catch ex As Exception

            Finally
                myStream.Close()
            End Try

        Catch ex As Exception
            Dim fehlertext As String = ex.ToString
        End Try

    End Sub


    ''' <summary>
    ''' Entry point for alarms reported by number instead of by bit. Status 1 adds an entry and
    ''' notifies the form; 2 acknowledges through MeldeSystem.QuittiereMeldung with logging; 0
    ''' removes the entry and logs a going event. Any other status changes nothing but is still
    ''' logged. MsgProto stays False, so the loggers look the text up by number and do not write
    ''' SpMsgText.
    ''' </summary>
    Public Sub externMeldung(ByVal SpMsgNr As Integer, ByVal SpMsgText As String, ByVal SpStatus As Integer)
        Dim tMeldung As stcMeldung
        tMeldung.Text = SpMsgText
        tMeldung.Bit = CShort(SpMsgNr)
        Dim bGeht As Boolean = False
        Select Case SpStatus
            Case 1
                tMeldung.Zeitpunkt = Now
                tMeldung.Quittiert = False
                tMeldung.StehtAn = True
                MeldeSystem.AddMeldung(SpMsgNr, tMeldung)
                priv_Meldungen()
            Case 2
                MeldeSystem.QuittiereMeldung(SpMsgNr, True)
                ' Sets the acknowledged state only on the local copy used for the log lines below.
                tMeldung.Quittiert = True
            Case 0
                tMeldung.StehtAn = False
                MeldeSystem.RemoveMeldung(SpMsgNr)
                bGeht = True
        End Select

        If ModGlobal.Projekt.MeldeProtoDatei And 1 Then
            MeldungProtokollieren(tMeldung, bGeht)
        End If
        If Projekt.MeldeProtoDatei And 4 Then
            MeldungProtokollierenSQL(tMeldung, bGeht)
        End If
        If ModGlobal.Projekt.MeldeProtoDrucken Then
            MeldungDrucken(tMeldung, bGeht)
        End If
    End Sub


    ''' <summary>
    ''' Returns NRAktuell (0, 1 or 3) and the 1-based first and last alarm numbers as computed by
    ''' the last scan.
    ''' </summary>
    Public Sub GetAFL_Msg(ByRef vaktiv As Integer, ByRef vaFMsg As Integer, ByRef vaLMSG As Integer)

        vaktiv = NRAktuell
        vaFMsg = NRErsteMeldung
        vaLMSG = NRLetzteMeldung
    End Sub

    ''' <summary>
    ''' Pass over the ack words, for each word that differs from m_QBBackup. A set bit acknowledges
    ''' its unacknowledged table entry. A clear bit on an acknowledged entry makes it unacknowledged
    ''' again. Each change replaces the stored copy and is logged. When the count of unacknowledged
    ''' alarms reaches zero the all-clear False is sent, and a withdrawn acknowledgment raises the
    ''' new-alarm notification.
    ''' </summary>
    Private Function PrüfeQuittungsbits() As Boolean
        If m_pvQuitBits.BitAnzahl = 0 Then Return False
        Dim xpv As Integer
        ' The loop variable is the ack word address itself. The index into m_QBBackup is its
        ' offset from the base, which equals the alarm word offset.
        For xPV = m_pvQuitBits.PV To CInt(m_pvQuitBits.PV + m_pvQuitBits.BitAnzahl / 16 - 1)
            Dim pvQuit As ModGlobal.PVADR = m_pvQuitBits
            pvQuit.BitAnzahl = 16
            pvQuit.PV += (xPV - m_pvQuitBits.PV)
            Dim xGR As Integer = pvQuit.PV \ 256
            If xGR > 0 Then
                pvQuit.GR += xGR
                pvQuit.PV = pvQuit.PV Mod 256
            End If
            Dim xPV_WertNowQuit As Short = LesePV16(pvQuit)

            If m_QBBackup(xPV - m_pvQuitBits.PV) <> xPV_WertNowQuit Then
                m_JoHatSichGeändert = True
                HTML_AktualisierenFlag = True
                For xBit As Integer = 0 To 15
                    ' Alarm number from word offset and bit: offset 1, bit 4 gives 20.
                    Dim xMeldeNummer As Integer = (xPV - m_pvQuitBits.PV) * 16 + xBit
                    If IsBit16(xPV_WertNowQuit, CByte(xBit)) = True Then
                        If m_htMeldungen.Contains(xMeldeNummer) = True Then
                            Dim Meldung As stcMeldung = CType(m_htMeldungen(xMeldeNummer), stcMeldung)
                            If Meldung.Quittiert = False Then
                                Meldung.Quittiert = True
                                m_iAktiv -= 1
                                RemoveMeldung(xMeldeNummer)
                                AddMeldung(xMeldeNummer, Meldung)


                                AddTempMeldung(Meldung, 2)

                                If ModGlobal.Projekt.MeldeProtoDatei And 1 Then
                                    MeldungProtokollieren(Meldung, False)
                                End If
                                If Projekt.MeldeProtoDatei And 4 Then
                                    MeldungProtokollierenSQL(Meldung, False)
                                End If
                                If ModGlobal.Projekt.MeldeProtoDrucken Then
                                    MeldungDrucken(Meldung, False)
                                End If
                            End If
                            ' Evaluated for every set bit whose alarm is in the table, whether or
                            ' not that bit changed the entry, so the all-clear can be sent several
                            ' times for one word.
                            If m_iAktiv = 0 Then
                                priv_MSEntwarnung(False)
                            End If

                        End If

                    Else

                        If m_htMeldungen.Contains(xMeldeNummer) = True Then
                            Dim Meldung As stcMeldung = CType(m_htMeldungen(xMeldeNummer), stcMeldung)
                            If Meldung.Quittiert = True Then
                                ' Withdrawn acknowledgment: no history row is added for this
                                ' transition, only the log lines.
                                Meldung.Quittiert = False
                                m_iAktiv += 1
                                RemoveMeldung(xMeldeNummer)
                                AddMeldung(xMeldeNummer, Meldung)


                                If ModGlobal.Projekt.MeldeProtoDatei And 1 Then
                                    MeldungProtokollieren(Meldung, False)
                                End If
                                If Projekt.MeldeProtoDatei And 4 Then
                                    MeldungProtokollierenSQL(Meldung, False)
                                End If
                                If ModGlobal.Projekt.MeldeProtoDrucken Then
                                    MeldungDrucken(Meldung, False)
                                End If
                            End If
                            If m_iAktiv > 0 Then
                                priv_Meldungen()
                            End If

                        End If

                    End If
                Next
                ' The backup is updated after the whole word, so each ack word change is processed
                ' once.
                m_QBBackup(xPV - m_pvQuitBits.PV) = xPV_WertNowQuit
            End If
        Next
    End Function

    ''' <summary>
    ''' Neue unquittierte Meldung: die Statusleiste des Hauptfensters zeigt sie (frmRuntime.Meldung).
    ''' Wie die Bildmeldung über BeginInvoke, denn PrüfeMeldebits läuft auch im Meldesystem-Thread.
    ''' </summary>
    Private Sub priv_Meldungen()
        ' BeginInvoke throws when ModGlobal.fr is Nothing or its window handle does not exist yet;
        ' the notification is then dropped.
        Try
            ModGlobal.fr.BeginInvoke(New DG_TYPE_MELDUNG(AddressOf ModGlobal.fr.Meldung))
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Alle Meldungen quittiert (False) oder keine mehr vorhanden (True): frmRuntime.MSEntwarnung.
    ''' </summary>
    Private Sub priv_MSEntwarnung(ByVal gValue As Boolean)
        Try
            ModGlobal.fr.BeginInvoke(New DG_TYPE_MSEntwarnung(AddressOf ModGlobal.fr.MSEntwarnung), gValue)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Edge-triggered: only a change to a new nonzero value opens a display. The values 5, 5, 0, 5
    ''' open file 5 twice, at the first 5 and again after the reset by 0. The display runs through
    ''' BeginInvoke on the form's thread.
    ''' </summary>
    Private Sub PrüfeMeldebits_Bild()
        Try
            If m_pvMeldebits_Bild.BitAnzahl = 0 Then Exit Sub
            Dim PVWert As Short = LesePV16(m_pvMeldebits_Bild)

            If PVWert > 0 Then
                If m_PVWert_Bild <> PVWert Then
                    m_PVWert_Bild = PVWert

                    Dim Bildmeldung_Deleengate As New DG_TYPE_Bildmeldung(AddressOf DG1_Bildmeldung)
                    ModGlobal.fr.BeginInvoke(Bildmeldung_Deleengate, PVWert)
                End If
            Else
                m_PVWert_Bild = 0
            End If
            Exit Sub
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Looks for files named Projekt.MeldeArchiv plus the value, trying .htm/.html, then .avi, .png
    ''' and .bmp, and shows the first kind found. The archive path is concatenated directly, so it
    ''' must end with a separator. Nothing happens when visual notifications are turned off.
    ''' </summary>
    Private Sub DG1_Bildmeldung(ByVal PVWert As Short)
        Try
            If VisualNotificationsEnabled = False Then Exit Sub
            Dim BildMeldungArchiv As String = ModGlobal.Projekt.MeldeArchiv

            Dim tBildmeldungnamehtm As String = BildMeldungArchiv + PVWert.ToString + ".htm"
            Dim tBildmeldungnamehtml As String = BildMeldungArchiv + PVWert.ToString + ".html"
            If IO.File.Exists(tBildmeldungnamehtm) Or IO.File.Exists(tBildmeldungnamehtml) Then
                Dim H As New frmMeldeSystemHilfe

                ' If both pages exist, the .html page wins because its assignment comes second.
                If IO.File.Exists(tBildmeldungnamehtm) Then H.WebBrowser1.Url = New System.Uri(tBildmeldungnamehtm)
                If IO.File.Exists(tBildmeldungnamehtml) Then H.WebBrowser1.Url = New System.Uri(tBildmeldungnamehtml)
                H.WebBrowser1.Visible = True
                H.TextBox1.Visible = False
                ' The window is 800x600 on screens at least 800 pixels wide, else 320x220, and the
                ' browser fills it.
                If Windows.Forms.Screen.PrimaryScreen.Bounds.Width >= 800 Then
                    H.Width = 800
                    H.Height = 600
                Else
                    H.Width = 320
                    H.Height = 220
                End If
                H.Top = 20
                H.WebBrowser1.Width = H.Width
                H.WebBrowser1.Height = H.Height

                H.Show()
                H.ShowMeOnTop()

            Else
                'Prüfe ob Video vorhanden ist
                Dim tBildmeldungnameAVI As String = BildMeldungArchiv + PVWert.ToString + ".avi"
                If IO.File.Exists(tBildmeldungnameAVI) Then
                    ' Started through the shell, so the video opens in whatever program handles
                    ' .avi files.
                    Dim ImageViewer As New System.Diagnostics.Process
                    With ImageViewer.StartInfo
                        .FileName = tBildmeldungnameAVI
                        .Arguments = ""
                    End With
                    ImageViewer.Start()
                    Exit Sub
                End If

                Dim tBildmeldungnamePng As String = BildMeldungArchiv + PVWert.ToString + ".png"
                tBildmeldungnamePng = BildMeldungArchiv + PVWert.ToString + ".png"
                If IO.File.Exists(tBildmeldungnamePng) Then
                    Dim vBildmeldung As New frmBildmeldung
                    vBildmeldung.Bilddatei = tBildmeldungnamePng
                    ' The .png viewer is modal and blocks the form's thread until closed; the .bmp
                    ' viewer below opens modelessly.
                    vBildmeldung.ShowDialog()
                Else
                    Dim tBildmeldungnamebmp As String = BildMeldungArchiv + PVWert.ToString + ".bmp"
                    If IO.File.Exists(tBildmeldungnamebmp) Then
                        Dim vBildmeldung As New frmBildmeldung
                        vBildmeldung.Bilddatei = tBildmeldungnamebmp
                        vBildmeldung.Show()
                    End If
                End If
            End If

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Prints one line per event through ModSeriell.DruckeZeile. The line reads dd/MM/yy, hh:mm:ss,
    ''' hundredths, status, the 4-digit 1-based number and the text, always with the current time.
    ''' Status is -G for going, -Q for acknowledged and -N for new. Port values 0, 91 and 92 produce
    ''' no output.
    ''' </summary>
    Private Sub MeldungDrucken(ByVal meldung As stcMeldung, ByVal Geht As Boolean)
        Try
            Dim dt As DateTime = System.DateTime.Now

            Dim datum As String = ""
            datum = DateTime.Now.Day.ToString("D2") + "/" + DateTime.Now.Month.ToString("D2") + "/" + DateTime.Now.Year.ToString.Substring(2, 2)
            ' Hundredths are rounded: 437 ms gives 43.7, which Convert.ToInt16 rounds to 44.
            Dim xms As String = System.Convert.ToInt16(dt.Millisecond / 10).ToString("D2")
            Dim tTime As String = dt.TimeOfDay.Hours.ToString("D2") + ":" + dt.Minute.ToString("D2") + ":" + dt.Second.ToString("D2") + ", " + xms
            Dim msg As String = datum + ", " + tTime + ", "
            If Geht = True Then
                msg += "-G,  "
            Else
                If meldung.Quittiert = True Then
                    msg += "-Q,  "
                Else
                    msg += "-N,  "
                End If
            End If


            'Meldetext holen
            msg += (meldung.Bit + 1).ToString("D4")
            msg += ", "
            Dim meldungText As String = ""
            Dim bildLink As String = ""
            If GlbMeldesystemHashmode = True Then
                ' In hash mode the language argument here is 0, unlike the history and the file
                ' log, which pass Projekt.MeldeLanguage.
                meldungText = GetMeldetext(meldung.Bit, 0, True, bildLink)
            Else
                meldungText = GetMeldetext(meldung.Bit * 3 + ModGlobal.Projekt.AktuelleSprache, 0, True, bildLink)
            End If

            msg += meldungText

            If (CALROZO.ModGlobal.MeldesystemPort = "0") Or (CALROZO.ModGlobal.MeldesystemPort = "91") Or (CALROZO.ModGlobal.MeldesystemPort = "92") Then

            Else

                ModSeriell.DruckeZeile(msg, CALROZO.ModGlobal.MeldesystemPort)

            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' State shared between the logging caller and the database thread: table-name tracking, the
    ''' running flag, the lock object and the pending parameter rows.
    ''' </summary>
    Private m_lastTableName As String = Nothing
    Private m_DBTableInitialized As Boolean = False
    Private m_threadRunning As Boolean = False
    Private m_lock As Object = Nothing
    Private m_dbConnection As DBConnection = Nothing
    Private m_params As List(Of DBParamCollection) = Nothing
    ''' <summary>
    ''' Upper bound on pending database rows while buffering is active.
    ''' </summary>
    Private Const m_maxBufferSize As Integer = 1024

    ''' <summary>
    ''' Appends one event line to the day's .MEL file in Projekt.Meldeordner. Entries from MsgProto
    ''' use their own time for both the file name and the line; all others use the current time.
    ''' Lines are UTF-16 with CRLF and may be signed. When CheckFreeSpace returns False the write is
    ''' skipped, but the Finally block still closes the stream and updates lastChange.
    ''' </summary>
    Private Sub MeldungProtokollieren(ByVal meldung As stcMeldung, ByVal Geht As Boolean)
        Dim timedata() As Byte
        Dim Meldezeit As DateTime

        Dim Datum As String
        Dim Meldeordner As String
        Dim Msg As String
        Dim s As String
        Dim xms As String
        Dim zeit As String
        Dim MeldeText As String

        Try
            Try
                If meldung.MsgProto = True Then
                    Datum = meldung.Zeitpunkt.Day.ToString("D2") + "_" + meldung.Zeitpunkt.Month.ToString("D2") + "_" + meldung.Zeitpunkt.Year.ToString.Substring(2, 2)
                    Meldeordner = ModGlobal.Projekt.Meldeordner + ModLOGGING.GetFileNameDateMEL(meldung.Zeitpunkt) + ".MEL"
                Else
                    Datum = DateTime.Now.Day.ToString("D2") + "_" + DateTime.Now.Month.ToString("D2") + "_" + DateTime.Now.Year.ToString.Substring(2, 2)
                    Meldeordner = ModGlobal.Projekt.Meldeordner + ModLOGGING.GetFilenameNowMEL + ".MEL"
                End If


                Dim iRet As Boolean = CheckFreeSpace("LOW Diskpace during writing Alarms", Meldeordner, MinFreeSpace)
                If iRet = False Then
                    Exit Sub
                End If
                ' A missing file is created with CreateNew, after closing any stream still held;
                ' an existing file is opened for appending.
                If (System.IO.File.Exists(Meldeordner) = False) Then

                    If (m_fsProto IsNot Nothing) Then m_fsProto.Close()
                    m_fsProto = New System.IO.FileStream(Meldeordner, System.IO.FileMode.CreateNew)
                Else
                    m_fsProto = System.IO.File.Open(Meldeordner, IO.FileMode.Append, IO.FileAccess.Write)
                End If

                Meldezeit = System.DateTime.Now

                If meldung.MsgProto = True Then
                    ' Hundredths by truncation: 7 ms pads to 007 and keeps 00; 437 ms keeps 43.
                    s = "00" + meldung.Zeitpunkt.Millisecond.ToString
                    xms = Left(Right(s, 3), 2)
                    Zeit = meldung.Zeitpunkt.TimeOfDay.Hours.ToString("D2") + ":" + meldung.Zeitpunkt.Minute.ToString("D2") + ":" + meldung.Zeitpunkt.Second.ToString("D2") + ", " + xms
                Else
                    s = "00" + Meldezeit.Millisecond.ToString
                    xms = Left(Right(s, 3), 2)
                    Zeit = Meldezeit.TimeOfDay.Hours.ToString("D2") + ":" + Meldezeit.Minute.ToString("D2") + ":" + Meldezeit.Second.ToString("D2") + ", " + xms
                End If

                ' Line layout: dd_MM_yy, hh:mm:ss, cc, then -G, -Q or -N followed by two spaces,
                ' the 4-digit 1-based number such as 0038, and the text.
                Msg = Datum + ", " + Zeit + ", "

                If Geht = True Then
                    Msg += "-G,  "
                Else
                    If meldung.Quittiert = True Then
                        Msg += "-Q,  "
                    Else
                        Msg += "-N,  "
                    End If
                End If

                Msg += (meldung.Bit + 1).ToString("D4")
                Msg += ", "

                MeldeText = ""
                If meldung.MsgProto = True Then


                    MeldeText = meldung.Text

                Else

                    If GlbMeldesystemHashmode = True Then
                        MeldeText = GetMeldetext(meldung.Bit, ModGlobal.Projekt.MeldeLanguage, True, "")
                    Else
                        MeldeText = GetMeldetext(meldung.Bit * 3 + ModGlobal.Projekt.AktuelleSprache, 0, True, "")
                    End If

                End If

                ' An empty text leaves the line ending with the separator.
                If MeldeText <> vbNullString Then

                    Msg += MeldeText

                End If

                ' Bit 2 sets the shared MEL_SignedData flag, which nothing in this class resets,
                ' so signing carries on for later lines.
                If ModGlobal.Projekt.MeldeProtoDatei And 2 Then
                    MEL_SignedData = True
                End If

                If MEL_SignedData Then
                    Dim fi As New System.IO.FileInfo(Meldeordner)
                    ' The signature input includes the file length modulo 32567, taken before this
                    ' line is appended, so each line's signature depends on its position in the
                    ' file.
                    Dim flen As Integer = CInt(fi.Length Mod 32567)
                    Msg = SignData(Msg, flen)
                End If

                timedata = System.Text.Encoding.Unicode.GetBytes(Msg + vbCrLf)
                m_fsProto.Write(timedata, 0, timedata.Length)


            Catch ex As Exception

            End Try

        Finally
            If m_fsProto IsNot Nothing Then
                m_fsProto.Close()
            End If
            m_lastChange = Now
        End Try
    End Sub

    Private Sub MeldungProtokollierenSQL(ByVal meldung As stcMeldung, ByVal Geht As Boolean)
        If m_dbConnection Is Nothing Then Exit Sub

        Dim dtime As DateTime
        Dim mSec As Integer
        Dim status As String = Nothing
        Dim mtext As String = Nothing
        Dim dbparams As DBParamCollection = Nothing

        Try
            If m_lock Is Nothing Then
                m_lock = New Object
            End If
            If m_params Is Nothing Then
                m_params = New List(Of DBParamCollection)
            End If

            If Geht = True Then
                status = "-G"
            Else
                If meldung.Quittiert = True Then
                    status = "-Q"
                Else
                    status = "-N"
                End If
            End If

            If meldung.MsgProto = True Then
                dtime = meldung.Zeitpunkt
            Else
                dtime = System.DateTime.Now
            End If
            mSec = dtime.Millisecond

            If meldung.MsgProto = True Then
                mtext = meldung.Text
            Else
                If GlbMeldesystemHashmode = True Then
                    mtext = GetMeldetext(meldung.Bit, ModGlobal.Projekt.MeldeLanguage, True, "")
                Else
                    mtext = GetMeldetext(meldung.Bit * 3 + ModGlobal.Projekt.AktuelleSprache, 0, True, "")
                End If
            End If

            dbparams = New DBParamCollection
            Select Case m_dbConnection.DBMS
                Case DBMS.Firebird
                    dbparams.Add(New FbParameter("@param0", dtime))
                    dbparams.Add(New FbParameter("@param1", mSec))
                    dbparams.Add(New FbParameter("@param2", status))
                    dbparams.Add(New FbParameter("@param3", meldung.Bit + 1))
                    dbparams.Add(New FbParameter("@param4", mtext))
                Case DBMS.Microsoft_SQL_Server
                    dbparams.Add(New SqlParameter("@param0", dtime))
                    dbparams.Add(New SqlParameter("@param1", mSec))
                    dbparams.Add(New SqlParameter("@param2", status))
                    dbparams.Add(New SqlParameter("@param3", meldung.Bit + 1))
                    dbparams.Add(New SqlParameter("@param4", mtext))
                Case DBMS.MySQL
                    dbparams.Add(New MySqlParameter("@param0", dtime))
                    dbparams.Add(New MySqlParameter("@param1", mSec))
                    dbparams.Add(New MySqlParameter("@param2", status))
                    dbparams.Add(New MySqlParameter("@param3", meldung.Bit + 1))
                    dbparams.Add(New MySqlParameter("@param4", mtext))
            End Select

            SyncLock m_lock
                If (m_MeldePufferAktiv = True) Then
                    m_params.Add(dbparams)

                    ' The oldest rows are dropped to keep at most 1024: with 1026 pending rows the
                    ' first two are removed, and the loss is logged.
                    If m_params.Count > m_maxBufferSize Then
                        Dim removeCount As Integer = (m_params.Count - m_maxBufferSize)
                        m_params.RemoveRange(0, removeCount)
                        If (removeCount = 1) Then
                            ModLOGGING.DB_Logging("Alarms: Buffer-Size Exceeded " & removeCount.ToString & " Item removed!", "")
                        Else
                            ModLOGGING.DB_Logging("Alarms: Buffer-Size Exceeded " & removeCount.ToString & " Items removed!", "")
                        End If
                    End If
                Else
                    ' Without buffering only the newest row is kept, and any rows not yet inserted
                    ' are discarded.
                    m_params.Clear()
                    m_params.Add(dbparams)
                End If
            End SyncLock

            ' A change of table name, compared case-insensitively, makes the next worker run
            ' CreateTable again.
            If (m_lastTableName Is Nothing) OrElse (String.Compare(m_lastTableName, m_dbConnection.Table, True) <> 0) Then
                m_DBTableInitialized = False
                m_lastTableName = m_dbConnection.Table
            End If

            SyncLock m_lock
                ' At most one worker runs at a time: the flag is tested and set under the same
                ' lock the worker uses to clear it.
                If m_threadRunning = False Then
                    m_threadRunning = True
                    Dim t As New System.Threading.Thread(AddressOf DB_Threaded)
                    t.Name = "NotificationSystemThread"
                    t.IsBackground = True
                    t.Start()
                End If
            End SyncLock

        Catch

        Finally
            status = Nothing
            mtext = Nothing
            dbparams = Nothing
        End Try

    End Sub

    ''' <summary>
    ''' Worker body. It creates the table once per table name, then hands the pending rows and the
    ''' shared lock to InsertBuffer. A failed creation leaves the flag False, so the next worker
    ''' tries again. Errors go to the database log, and missing or mismatched provider assemblies
    ''' are reported with their own messages.
    ''' </summary>
    Private Sub DB_Threaded()
        Try
            Dim bCreatedOK As Boolean = False
            If (m_DBTableInitialized = False) Then
                bCreatedOK = CreateTable()
                m_DBTableInitialized = bCreatedOK
            End If

            InsertIntoTable()

        Catch ex1 As System.IO.FileNotFoundException
            ModLOGGING.DB_Logging("Alarms: Missing Assembly-Version", ex1.Message)
        Catch ex2 As System.IO.IOException
            ModLOGGING.DB_Logging("Alarms: Wrong Assembly-Version", ex2.Message)
        Catch ex3 As System.Threading.ThreadAbortException
        Catch ex As Exception
            ModLOGGING.DB_Logging("Alarms:", ex.Message)
        Finally
            ' Cleared under the lock, so the next MeldungProtokollierenSQL call can start a new
            ' worker.
            SyncLock m_lock
                m_threadRunning = False
            End SyncLock
        End Try

    End Sub

    ''' <summary>
    ''' Schreibt die gepufferten Zeilen in die Tabelle der Datenbankverbindung.
    ''' </summary>
    Private Sub InsertIntoTable()
        m_dbConnection.InsertBuffer(m_params, m_lock)
    End Sub

    ''' <summary>
    ''' Makes sure the alarm table exists on the connection and records the outcome with SetStatus:
    ''' the provider's error number for provider exceptions, -1 for other exceptions, and 0 on
    ''' success. Returns True also when there is no connection or the DBMS is not one of the three
    ''' handled.
    ''' </summary>
    Private Function CreateTable() As Boolean
        Dim bcreatedOK As Boolean = True
        Dim state As Integer = -1
        Dim msg As String = Nothing
        Dim t As String = String.Empty
        Dim tt As String = String.Empty

        If (m_dbConnection Is Nothing) Then Return bcreatedOK

        ' Identifier quote characters per DBMS: double quotes for Firebird, brackets for SQL
        ' Server, backticks for MySQL. The closing character inside the table name is doubled
        ' before quoting.
        Select Case m_dbConnection.DBMS
            Case DBMS.Firebird
                t = Chr(34)
                tt = Chr(34)
            Case DBMS.Microsoft_SQL_Server
                t = Chr(91)
                tt = Chr(93)
            Case DBMS.MySQL
                t = Chr(96)
                tt = Chr(96)
        End Select

        Dim strSQL As String = ""

        Select Case m_dbConnection.DBMS
            Case DBMS.Firebird
                Dim CN1 As String = Nothing
                Dim SQL As String = Nothing
                Dim dbc As FbConnection = Nothing
                Dim dbcmd As FbCommand = Nothing
                Try
                    CN1 = m_dbConnection.getConnectString
                    dbc = New FbConnection(CN1)
                    dbc.Open()
                    ' Firebird gets no IF NOT EXISTS here, so the table is looked up in
                    ' RDB$RELATIONS, excluding views, before CREATE TABLE runs. The name is
                    ' compared exactly as stored.
                    dbcmd = New FbCommand("SELECT COUNT(RDB$RELATION_NAME) FROM RDB$RELATIONS WHERE (RDB$RELATION_NAME = @tabelle) AND RDB$VIEW_SOURCE IS NULL", dbc)
                    dbcmd.Parameters.Add(New FbParameter("@tabelle", If(m_dbConnection.Table, String.Empty)))
                    Dim count As Integer = CType(dbcmd.ExecuteScalar, Integer)
                    If (count <= 0) Then
                        SQL = t & "Time" & tt & " TIMESTAMP, " & t & "mSec" & tt & " INTEGER, " & t & "Status" & tt & " VARCHAR(2), " & t & "M_No" & tt & " INTEGER, " & t & "Text" & tt & " VARCHAR(1024)"
                        dbcmd.Parameters.Clear()
                        dbcmd.CommandText = "CREATE TABLE " & t & Replace(m_dbConnection.Table, tt, tt & tt) & tt & "( " & SQL & " );"
                        strSQL = dbcmd.CommandText
                        ModLOGGING.DB_Logging("Alarms:CreateTable():" & strSQL, "")
                        dbcmd.ExecuteNonQuery()
                    End If
                Catch ex As Exception
                    bcreatedOK = False
                    msg = ex.Message
                Finally
                    CN1 = Nothing
                    SQL = Nothing
                    If (dbc IsNot Nothing) Then
                        If dbc.State = ConnectionState.Open Then dbc.Close()
                        dbc.Dispose()
                        dbc = Nothing
                    End If
                    If (dbcmd IsNot Nothing) Then
                        dbcmd.Dispose()
                        dbcmd = Nothing
                    End If
                End Try
            Case DBMS.Microsoft_SQL_Server
                Dim CN1 As String = Nothing
                Dim SQL As String = Nothing
                Dim dbc As SqlConnection = Nothing
                Dim dbcmd As SqlCommand = Nothing
                Try
                    CN1 = m_dbConnection.getConnectString
                    dbc = New SqlConnection(CN1)
                    dbc.Open()
                    SQL = t & "Time" & tt & " DATETIME, " & t & "mSec" & tt & " INT, " & t & "Status" & tt & " VARCHAR(2), " & t & "M_No" & tt & " INT, " & t & "Text" & tt & " VARCHAR(1024)"
                    ' SQL Server checks sys.tables by name in the same batch before creating the
                    ' table.
                    dbcmd = New SqlCommand("If NOT EXISTS ( SELECT [name] FROM sys.tables WHERE [name] = @tabelle ) CREATE TABLE " & t & Replace(m_dbConnection.Table, tt, tt & tt) & tt & " (" & SQL & ");", dbc)
                    dbcmd.Parameters.Add(New SqlParameter("@tabelle", If(m_dbConnection.Table, String.Empty)))
                    strSQL = dbcmd.CommandText
                    ModLOGGING.DB_Logging("Alarms:CreateTable():" & strSQL, "")
                    dbcmd.ExecuteNonQuery()
                Catch ex As SqlException
                    bcreatedOK = False
                    state = ex.Number
                    msg = ex.Message
                Catch ex2 As Exception
                    bcreatedOK = False
                    msg = ex2.Message
                Finally
                    CN1 = Nothing
                    SQL = Nothing
                    If (dbc IsNot Nothing) Then
                        If dbc.State = ConnectionState.Open Then dbc.Close()
                        dbc.Dispose()
                        dbc = Nothing
                    End If
                    If (dbcmd IsNot Nothing) Then
                        dbcmd.Dispose()
                        dbcmd = Nothing
                    End If
                End Try
            Case DBMS.MySQL
                Dim CN1 As String = Nothing
                Dim SQL As String = Nothing
                Dim dbc As MySqlConnection = Nothing
                Dim dbcmd As MySqlCommand = Nothing
                Try
                    CN1 = m_dbConnection.getConnectString
                    dbc = New MySqlConnection(CN1)
                    dbc.Open()
                    SQL = t & "Time" & tt & " DATETIME, " & t & "mSec" & tt & " INT, " & t & "Status" & tt & " VARCHAR(2), " & t & "M_No" & tt & " INT, " & t & "Text" & tt & " VARCHAR(1024)"
                    ' MySQL creates the table with the MyISAM engine, only if it is absent.
                    dbcmd = New MySqlCommand("CREATE TABLE IF NOT EXISTS " & t & Replace(m_dbConnection.Table, tt, tt & tt) & tt & " (" & SQL & ") ENGINE=MYISAM;", dbc)
                    strSQL = dbcmd.CommandText
                    ModLOGGING.DB_Logging("Alarms:CreateTable():" & strSQL, "")
                    dbcmd.ExecuteNonQuery()
                Catch ex As MySqlException
                    bcreatedOK = False
                    state = ex.Number
                    msg = ex.Message
                Catch ex As Exception
                    bcreatedOK = False
                    msg = ex.Message
                Finally
                    CN1 = Nothing
                    SQL = Nothing
                    If (dbc IsNot Nothing) Then
                        If dbc.State = ConnectionState.Open Then dbc.Close()
                        dbc.Dispose()
                        dbc = Nothing
                    End If
                    If (dbcmd IsNot Nothing) Then
                        dbcmd.Dispose()
                        dbcmd = Nothing
                    End If
                End Try
        End Select


        ' msg is set only by a caught exception.
        If (msg IsNot Nothing) Then
            ModLOGGING.DB_Logging("Alarms:CreateTable():", msg)
            m_dbConnection.SetStatus(state, msg)
            msg = Nothing
        Else
            m_dbConnection.SetStatus(0, "CreateTable() OK")
        End If
        t = Nothing
        tt = Nothing

        Return bcreatedOK
    End Function

    ''' <summary>
    ''' Picks the configured database connection by name, case-insensitively, when bit 4 of
    ''' MeldeProtoDatei is set. If several connections match, the last one wins; if none match, any
    ''' earlier m_dbConnection stays.
    ''' </summary>
    Public Sub GetDBConnection()
        Try

            If (ModGlobal.Projekt.MeldeProtoDatei And 4) Then
                If (ModGlobal.Projekt.MeldeDBConnection IsNot Nothing) AndAlso (ModGlobal.Projekt.MeldeDBConnection <> String.Empty) Then
                    If (ModGlobal.Projekt.DB_Connections IsNot Nothing) AndAlso (ModGlobal.Projekt.DB_Connections.Count > 0) Then
                        For i As Integer = 0 To ModGlobal.Projekt.DB_Connections.Count - 1
                            If (ModGlobal.Projekt.DB_Connections(i) IsNot Nothing) AndAlso (ModGlobal.Projekt.DB_Connections(i).Name IsNot Nothing) Then
                                If (String.Compare(ModGlobal.Projekt.MeldeDBConnection, ModGlobal.Projekt.DB_Connections(i).Name, True) = 0) Then
                                    m_dbConnection = ModGlobal.Projekt.DB_Connections(i)
                                End If
                            End If
                        Next
                    End If
                End If

            End If

        Catch ex As Exception
            ModLOGGING.DB_Logging("Alarms: GetDBConnection", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Hands the sound number to the worker thread, which reads it and resets it when it starts.
    ''' </summary>
    Private thr_priv_Akustikmeldung_Value As Short

    ''' <summary>
    ''' Same edge triggering as the picture word, but the sound plays on its own background thread.
    ''' </summary>
    Private Sub PrüfeMeldebits_Akustik()
        Try
            If m_pvMeldebits_Akustik.BitAnzahl = 0 Then Exit Sub
            Dim PVWert As Short = LesePV16(m_pvMeldebits_Akustik)

            If PVWert > 0 Then
                If m_PVWert_Akustik <> PVWert Then
                    m_PVWert_Akustik = PVWert
                    priv_Akustikmeldung(PVWert)
                End If
            Else
                m_PVWert_Akustik = 0
            End If
            Exit Sub
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Queues an event reported from outside, with its own number, time, text and status, for
    ''' logging on the next scan; the live table is not touched. MeldeNr is 1-based and clamped at
    ''' 0: 38 becomes Bit 37, and 0 stays 0. Status matches N, G or Q with or without a leading
    ''' dash, ignoring case; anything else is logged as new.
    ''' </summary>
    Public Sub MsgProto(ByVal MeldeNr As Short, ByVal Text As String, ByVal Status As String, ByVal dt As DateTime)
        Dim bGeht As Boolean

        Dim tMeldung As stcMeldung
        Try
            tMeldung = New stcMeldung()
            tMeldung.MsgProto = True

            tMeldung.Bit = CShort(Math.Max(0, MeldeNr - 1))
            tMeldung.Zeitpunkt = dt
            If Text IsNot Nothing Then
                tMeldung.Text = Text.Trim
            Else
                tMeldung.Text = String.Empty
            End If

            Select Case True
                Case (String.Compare(Status, "-N", True) = 0) OrElse (String.Compare(Status, "N", True) = 0)
                Case (String.Compare(Status, "-G", True) = 0) OrElse (String.Compare(Status, "G", True) = 0)
                    bGeht = True
                Case (String.Compare(Status, "-Q", True) = 0) OrElse (String.Compare(Status, "Q", True) = 0)
                    tMeldung.Quittiert = True
            End Select

            Dim t As StructMeldungenEx
            SyncLock (htMeldungenEx)
                t = New StructMeldungenEx()
                t.Meldung = tMeldung
                t.Geht = bGeht
                htMeldungenEx.Push(t)
            End SyncLock

        Catch ex As Exception
        Finally
            tMeldung = Nothing
        End Try

    End Sub

    ''' <summary>
    ''' The value is stored before the thread starts, so the thread reads the value for this call; a
    ''' second call before that read would replace it.
    ''' </summary>
    Private Sub priv_Akustikmeldung(ByVal PVWert As Short)
        If VisualNotificationsEnabled = False Then Exit Sub
        Dim th As New System.Threading.Thread(AddressOf thr_priv_Akustikmeldung)
        thr_priv_Akustikmeldung_Value = PVWert
        th.IsBackground = True
        th.Start()
    End Sub

    ''' <summary>
    ''' Prefers .mp3, then .ogg, opened through the shell; otherwise a .wav file is played with
    ''' PlaySound. Files are named Projekt.MeldeArchiv plus the value.
    ''' </summary>
    Private Sub thr_priv_Akustikmeldung()
        Dim PVWert As Short = thr_priv_Akustikmeldung_Value
        thr_priv_Akustikmeldung_Value = Nothing
        If VisualNotificationsEnabled = False Then Exit Sub
        Try
            Dim BildMeldungArchiv As String = ModGlobal.Projekt.MeldeArchiv
            Dim tAkustikMeldungnamemp3 As String = BildMeldungArchiv + PVWert.ToString + ".mp3"
            If Not IO.File.Exists(tAkustikMeldungnamemp3) Then
                tAkustikMeldungnamemp3 = BildMeldungArchiv + PVWert.ToString + ".ogg"
            End If
            If IO.File.Exists(tAkustikMeldungnamemp3) Then
                Dim ImageViewer As New System.Diagnostics.Process
                With ImageViewer.StartInfo
                    .FileName = tAkustikMeldungnamemp3
                    .Arguments = ""
                End With
                ImageViewer.Start()
            Else
                Dim tAkustikMeldungname As String = BildMeldungArchiv + PVWert.ToString + ".wav"
                If IO.File.Exists(tAkustikMeldungname) Then
                    PlaySound(tAkustikMeldungname, &H20001)
                End If
            End If
        Catch ex As Exception

        End Try

    End Sub

End Class
