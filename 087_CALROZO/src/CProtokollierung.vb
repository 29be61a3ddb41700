' Turns a 16-bit control word into log records: SteuerwortPrüfen polls the word and, for each set
' bit, sends that slot's protocol image (slots 0 to 15) to the outputs enabled in the project's
' Protok5 masks: ASCII file, printer, CSV file and SQL database. The file and printer writers read
' every field and write their lines at once. The SQL path turns fields into parameter rows, queues
' them per slot and hands them to a background thread that prepares the table and inserts the
' queue. Without SQLNORESET, SteuerwortPrüfen clears the slot's request bit after a successful
' record; under SQLNORESET, the database thread clears it. A slot without a connection from
' LoadDBProtokollsegments skips SQL work and reports success.
Imports System.IO
Imports CALROZO.ModGlobal
Imports FirebirdSql.Data.FirebirdClient
Imports System.Data.SqlClient
Imports MySql.Data.MySqlClient

Public Class CProtokollierung

#Region "DB protocol Variables"
    ''' <summary>
    ''' One DBConnection per protocol slot, indexes 0 to 15, filled by LoadDBProtokollsegments from
    ''' the project's named connections. A slot left Nothing makes ProtokollierenSQL skip all work
    ''' and report success. The connection's DBMS decides which provider builds the parameters and
    ''' which dialect the table statements use.
    ''' </summary>
    Private m_DBProtokollsegmente(15) As DBConnection
    ''' <summary>
    ''' True once CreateOrAlterTable has succeeded for the slot. It goes back to False when
    ''' RefreshSQLHeader discards the layouts or the configured table name changes. It also goes
    ''' back after a failed insert under SQLNORESET in DB_Threaded. Each time, the next database
    ''' thread checks the table again before inserting.
    ''' </summary>
    Private m_DBTableInitialized(15) As Boolean
    ''' <summary>
    ''' Allows one database thread per slot. ProtokollierenSQL reads and sets it under m_lock(slot)
    ''' before starting a thread, and the thread clears it in its Finally block. A new thread
    ''' therefore starts only after the previous one for the same slot has ended.
    ''' </summary>
    Private m_threadRunning(15) As Boolean
    ''' <summary>
    ''' Upper bound on queued rows per slot when the image has no P-block. Example: with 1030 rows
    ''' queued, ProtokollierenSQL drops the 6 oldest and logs how many were removed. Slots with
    ''' P-blocks are never trimmed.
    ''' </summary>
    Private Const m_maxBufferSize As Integer = 1024
    ''' <summary>
    ''' Per-slot lock objects guarding m_params and m_threadRunning. They are created while a header
    ''' layout is built, and every such build replaces the lock objects of all sixteen slots, not
    ''' only the slot being built.
    ''' </summary>
    Private m_lock(15) As Object
    ''' <summary>
    ''' m_headers, m_columnSizes and m_dataTypes are parallel lists with one entry per loggable
    ''' field of the slot's image, in Felder order. Index i of each list describes the same column,
    ''' and CreateOrAlterTable and InsertIntoTable both rely on that alignment.
    ''' </summary>
    Private m_headers(15) As List(Of String)
    ''' <summary>
    ''' Column width passed to GetTypeString. It is 0 for non-text types, and GetTypeString cuts
    ''' text widths above 255 down to 255.
    ''' </summary>
    Private m_columnSizes(15) As List(Of Integer)
    ''' <summary>
    ''' Queue of parameter rows per slot waiting to be inserted. ProtokollierenSQL appends under
    ''' m_lock, and InsertIntoTable copies the queue and later removes what it stored. The queue
    ''' lives only as long as the header layout, because RefreshSQLHeader sets it to Nothing
    ''' together with the other lists.
    ''' </summary>
    Private m_params(15) As List(Of DBParamCollection)
    ''' <summary>
    ''' Logical column type per field, chosen from the control type while the header is built.
    ''' GetTypeString maps it to the column text of each DBMS.
    ''' </summary>
    Private m_dataTypes(15) As List(Of DBDataTypes)
    ''' <summary>
    ''' Largest element count among the slot's P-blocks, or 0 when the image has none. It sets how
    ''' many rows one record produces. Any value above 0 also makes the queue always buffered and
    ''' exempt from the size cap.
    ''' </summary>
    Private m_maxPBlockSizes(15) As Integer
    ''' <summary>
    ''' Set from outside to force a rebuild of the column layouts. ProtokollierenSQL clears it on
    ''' its next run for any slot and resets all sixteen slots at once.
    ''' </summary>
    Public RefreshSQLHeader As Boolean = False

    ''' <summary>
    ''' Logical column types; GetTypeString turns each into Firebird, SQL Server or MySQL column
    ''' text. The two auto-increment types get no parameter in a row, so the database supplies their
    ''' values.
    ''' </summary>
    Public Enum DBDataTypes
        DB_Double = 0
        DB_Single = 1
        DB_Long = 2
        DB_Byte = 3
        DB_Text = 4
        DB_Date = 5
        DB_Time = 6
        DB_DateTime = 7
        DB_AutoIncrement = 8
        DB_Int16 = 9
        DB_Int32 = 10
        DB_AutoIncrement_Primary = 11
    End Enum
#End Region

    ''' <summary>
    ''' One protocol image per slot. Its Felder collection supplies, in order, the controls every
    ''' output reads, and every writer skips Nothing entries.
    ''' </summary>
    Private m_Bilder(15) As CProtokollbild

    ''' <summary>
    ''' Address of the 16-bit control word in which bit x requests a record for slot x. It is read
    ''' with LesePV16 and written back with SchreibePV16 while a lock on ModGlobal.VDF is held.
    ''' </summary>
    Private m_steuerWort As ModGlobal.PVADR         ' Protokollierung

    Private m_pfad As String
    ''' <summary>
    ''' Stream shared by the ASCII and CSV writers. Each writer opens it for one write and closes it
    ''' again, and closes any stream still held before creating a new file.
    ''' </summary>
    Private m_fsProto As FileStream = Nothing
    ''' <summary>
    ''' CSV field separator. It is also used to build the P-block placeholders in ProtokollierenCSV
    ''' and the header line in HoleFeldnamen.
    ''' </summary>
    Private m_chrCSVTrennzeichen As String = ","
    ''' <summary>
    ''' Default printer name and its port, looked up once through GetValue by Drucken_per_thread and
    ''' cached here for later prints.
    ''' </summary>
    Private m_Standarddrucker As String = ""
    Private m_StandardPort As String = ""
    ''' <summary>
    ''' Per-slot flags set from outside; in the code shown, DB_Threaded sets the SQL flag to True
    ''' after a successful insert.
    ''' </summary>
    Private m_MDBFlag(15) As Boolean
    Private m_SQLFlag(15) As Boolean
    ''' <summary>
    ''' True while a slot's SQL record is in flight. Under SQLNORESET it keeps SteuerwortPrüfen from
    ''' queuing the same request again until DB_Threaded has inserted the rows. It is cleared
    ''' whenever the slot's control bit is found clear.
    ''' </summary>
    Private m_SQLActive(15) As Boolean
    ''' <summary>
    ''' Whether rows are buffered per slot. With buffering off and no P-block, the queue keeps only
    ''' the latest row and a database thread is requested on every record.
    ''' </summary>
    Private m_PufferAktiv() As Boolean = {True, True, True, True, True, True, True, True, _
                                                        True, True, True, True, True, True, True, True}
    Private m_PROT_Hintergrundbild As Bitmap
    ''' <summary>
    ''' Timestamp taken once per record in SteuerwortPrüfen and passed to every CProFormat field, so
    ''' all outputs of one record show the same time.
    ''' </summary>
    Private m_MyDate As DateTime
    ''' <summary>
    ''' An empty value falls back to a comma, so the separator used in CSV lines and in placeholder
    ''' matching never becomes empty.
    ''' </summary>
    Public Property Trennzeichen() As String
        Get
            Return m_chrCSVTrennzeichen
        End Get
        Set(ByVal value As String)
            m_chrCSVTrennzeichen = value
            If m_chrCSVTrennzeichen.Length = 0 Then
                m_chrCSVTrennzeichen = ","
            End If
        End Set
    End Property

    Public Structure Position
        Public Nr As Integer
        Public pv As ModGlobal.PVADR
    End Structure

    ''' <summary>
    ''' Replaces the whole image array. ProtokollierenSQL checks the array length against the slot,
    ''' while the file and printer writers index it directly.
    ''' </summary>
    Public Property Bilder() As CProtokollbild()
        Get
            Return m_Bilder
        End Get
        Set(ByVal value As CProtokollbild())
            m_Bilder = value
        End Set
    End Property

    Public Property Steuerwort() As ModGlobal.PVADR
        Get
            Return m_steuerWort
        End Get
        Set(ByVal value As ModGlobal.PVADR)
            m_steuerWort = value
        End Set
    End Property

    ''' <summary>
    ''' Default indexer, so an instance indexed as obj(i) reads or writes the MDB flag of slot i;
    ''' valid indexes are 0 to 15.
    ''' </summary>
    Default Public Property MDBFlag(ByVal index As Integer) As Boolean
        Get
            Return m_MDBFlag(index)
        End Get
        Set(ByVal value As Boolean)
            m_MDBFlag(index) = value
        End Set
    End Property
    Public Property SQLFlag(ByVal index As Integer) As Boolean
        Get
            Return m_SQLFlag(index)
        End Get
        Set(ByVal value As Boolean)
            m_SQLFlag(index) = value
        End Set
    End Property
    ''' <summary>
    ''' Switches buffering for one slot; the change takes effect on the next record that
    ''' ProtokollierenSQL processes for that slot.
    ''' </summary>
    Public Property PufferAktiv(ByVal index As Integer) As Boolean
        Get
            Return m_PufferAktiv(index)
        End Get
        Set(ByVal value As Boolean)
            m_PufferAktiv(index) = value
        End Set
    End Property

    ''' <summary>
    ''' Font state that every SteuerwortPrüfen call resets. The raw printer path flips the bold,
    ''' italic and underline flags when it meets the matching markers.
    ''' </summary>
    Private FontName As String = "COURIER NEW"
    Private Fontsize As Single = 10

    Private Fett As Boolean = False
    Private Kursiv As Boolean = False
    Private Unterstrichen As Boolean = False

    ''' <summary>
    ''' Meant to be called repeatedly as the polling entry point. It reads the control word and runs
    ''' the enabled outputs of each slot whose bit is set. An exception inside one slot is swallowed
    ''' so the remaining slots still run. A word of zero only clears every m_SQLActive flag.
    ''' </summary>
    Public Sub SteuerwortPrüfen()
        Dim SW As Short
        ' Auslesen des Steuerwortes

        Fett = False
        Kursiv = False
        Unterstrichen = False

        FontName = "COURIER NEW"
        Fontsize = 10F

        ' The word is read once for the whole loop, so bits that other code sets during the loop
        ' are seen on the next call. The bit clearing further down reads the word again under the
        ' VDF lock.
        SW = LesePV16(Me.m_steuerWort)

        ' A Short used in an If is True for any non-zero value, so the slots are examined only
        ' when at least one bit is set.
        If SW Then
            For x As Integer = 0 To 15
                Try
                    Dim mySW As Short
                    If IsBit16(SW, CByte(x)) Then  ' Protokollierung starten

                        ' While an SQL request for this slot is still in flight (SQL output
                        ' enabled and m_SQLActive set), nothing is done. A control bit that stays
                        ' set under SQLNORESET is therefore not logged a second time.
                        If IsBit16(ModGlobal.Projekt.Protok5(6), CByte(x)) AndAlso m_SQLActive(x) Then
                            ' Wenn Flag=0 dann Start
                        Else

                            ' Reaching this point with m_SQLActive set means the slot's SQL output
                            ' has been switched off, so the leftover flag is dropped.
                            If Me.m_SQLActive(x) Then
                                Me.m_SQLActive(x) = False   ' wurde von Threads verändert
                            End If

                            ' VDF's auffrischen

                            Static m_ProtInit(15) As Integer
                            ' Static arrays keep their values across calls of this instance.
                            ' m_ProtLast records when fresh values were requested, and state 2
                            ' also moves on once the elapsed-time check against it passes, so a
                            ' field that never reports a refresh does not hold the slot for good.
                            Static m_ProtLast(15) As Date

                            ' Trigger logging for the slot runs a state machine 0, 1, 2, 3 across
                            ' calls. State 1 asks for fresh values and ends the call, state 2
                            ' waits until every field reports a refresh, and state 3 lets the
                            ' record through and returns to 0. Example: the first call resets the
                            ' fields and stops; a later call finds all of them refreshed, passes
                            ' through 3 and logs.
                            If IsBit16(ModGlobal.Projekt.Protok5(3), CByte(x)) Then

                                If m_ProtInit(x) = 0 Then m_ProtInit(x) = 1
                                If m_ProtInit(x) = 1 Then
                                    Me.Protokollbild_VDF_auffrischen(x)
                                    m_ProtInit(x) = 2
                                    m_ProtLast(x) = Now
                                    ' Exit For leaves the slot loop entirely, so slots with higher
                                    ' numbers are not processed in this call either; the next poll
                                    ' handles them.
                                    Exit For
                                End If
                                If m_ProtInit(x) = 2 Then
                                    If Me.Protokollbild_Sind_alle_VDF_aufgefrischt(x) Then m_ProtInit(x) = 3
                                    If (DateTime.Now - m_ProtLast(x)).Seconds > 30 Then m_ProtInit(x) = 3
                                End If
                                If m_ProtInit(x) = 3 Then
                                    m_ProtInit(x) = 0
                                Else
                                    ' While the slot is still waiting for fresh values, the loop
                                    ' is left as well, and the record is written on a later call.
                                    Exit For
                                End If

                            End If


                            ' Each enabled output overwrites this flag with its own result, so the
                            ' output that runs last decides whether the control bit is cleared.
                            ' Example: ASCII succeeds, then CSV fails, the flag ends False and the
                            ' request stays pending.
                            Dim devSQLProtokollierung As Boolean = False    ' temp Flag welches die SQL-Protokollierung wieder abschaltet.

                            ' Taken before any output runs, so the file, printer and database
                            ' lines of one record share the same CProFormat time.
                            m_MyDate = Now
                            If IsBit16(ModGlobal.Projekt.Protok5(0), CByte(x)) Then devSQLProtokollierung = ProtokollierenASCII(x) ' Start ASCII Protokollierung

                            If IsBit16(Projekt.Protok5(1), CByte(x)) Then  ' Start MDB Protokollierung
                            End If

                            If IsBit16(ModGlobal.Projekt.Protok5(2), CByte(x)) Then ' Start Drucker Protokollierung
                                ' When the image names an LPT printer, the raw text path through
                                ' ModAPIWrapper.WriteRaw is used; any other printer goes through
                                ' ProtokollierenDrucker.
                                If IsPrinter_LPT(x) Then
                                    devSQLProtokollierung = ProtokollierungDrucker_RAW(GetPrintername(x), x)
                                Else
                                    devSQLProtokollierung = ProtokollierenDrucker(x)
                                End If

                            End If


                            If IsBit16(ModGlobal.Projekt.Protok5(3), CByte(x)) Then ' Triggerprotokollierung 
                            End If

                            If IsBit16(ModGlobal.Projekt.Protok5(4), CByte(x)) Then devSQLProtokollierung = ProtokollierenCSV(x)

                            ' SQL runs last among the outputs. Under SQLNORESET m_SQLActive is
                            ' set, so the reset below is skipped and DB_Threaded clears the bit
                            ' after the insert. Otherwise the flag is cleared and the bit is reset
                            ' right away, once the rows are queued.
                            If IsBit16(ModGlobal.Projekt.Protok5(6), CByte(x)) Then
                                devSQLProtokollierung = ProtokollierenSQL(x)
                                If ModGlobal.SQLNORESET = True Then
                                    Me.m_SQLActive(x) = True
                                Else
                                    Me.m_SQLActive(x) = False   ' set back SQL active flag
                                End If
                            End If


                            ' Flag Resetten wenn keine Fehler aufgetreten sind.

                            If devSQLProtokollierung AndAlso Me.m_SQLActive(x) = False Then
                                ' SetBits16 receives the word as read at this moment, bit x and
                                ' the value 0, and the result is written back. The change is
                                ' therefore based on the current word rather than on the copy read
                                ' at the top of the method.
                                SyncLock (ModGlobal.VDF)
                                    Dim aktSW As Short = LesePV16(Me.m_steuerWort)
                                    mySW = SetBits16(Convert.ToInt16(aktSW), 0, Convert.ToByte(x), 1)
                                    Global.CALROZO.Global.SchreibePV16(mySW, Me.m_steuerWort, -1)
                                End SyncLock

                            End If

                        End If

                    Else
                        ' SQL-Protokollierung abschalten
                        If Me.m_SQLActive(x) Then Me.m_SQLActive(x) = False   ' wurde von Threads verändert
                    End If
                Catch ex As Exception
                End Try
            Next
        Else
            ' With no bit set at all, every slot's in-flight SQL flag is dropped.
            For x As Integer = 0 To 15
                If Me.m_SQLActive(x) Then Me.m_SQLActive(x) = False   ' wurde von Threads verändert
            Next
        End If


    End Sub


#Region "DB protocol"
    ''' <summary>
    ''' Builds the column layout on first use and turns the current field values into one or more
    ''' parameter rows. It queues them for the slot and starts the database thread when the queue is
    ''' full enough or buffering is off. Returns True when the slot has no image or connection, and
    ''' False with error number 5 when anything throws.
    ''' </summary>
    Private Function ProtokollierenSQL(ByVal slot As Integer) As Boolean
        Dim _ht As ModGlobal.ht_ARRAY_Content_Structure
        ' Error text and number are cleared on every record so they describe only the latest
        ' attempt; DB_Threaded clears them again after a successful insert.
        GetLastSQLError(slot) = ""
        GetLastSQLErrorNR(slot) = 0

        If slot >= 0 AndAlso Me.Bilder IsNot Nothing AndAlso Me.Bilder.Length > slot AndAlso _
           Me.Bilder(slot) IsNot Nothing AndAlso Me.m_DBProtokollsegmente IsNot Nothing AndAlso _
        Me.m_DBProtokollsegmente.Length > slot AndAlso Me.m_DBProtokollsegmente(slot) IsNot Nothing Then

            Try
                ' Buffer-Speicher
                If Me.RefreshSQLHeader = True Then
                    ' The refresh discards the layout and queue of every slot and marks all tables
                    ' for a new check. Any rows still queued in any slot are dropped together with
                    ' the lists.
                    Me.RefreshSQLHeader = False
                    For s As Integer = 0 To Me.m_headers.Length - 1
                        Me.m_DBTableInitialized(s) = False
                        If Me.m_headers(s) IsNot Nothing Then Me.m_headers(s) = Nothing
                        If Me.m_params(s) IsNot Nothing Then Me.m_params(s) = Nothing
                        If Me.m_dataTypes(s) IsNot Nothing Then Me.m_dataTypes(s) = Nothing
                        If Me.m_columnSizes(s) IsNot Nothing Then Me.m_columnSizes(s) = Nothing
                    Next
                End If

                ' The layout is built only when both the headers and the data types are missing,
                ' that is on first use or after RefreshSQLHeader.
                If Me.m_headers(slot) Is Nothing AndAlso Me.m_dataTypes(slot) Is Nothing Then

                    If Me.m_headers(slot) Is Nothing Then Me.m_headers(slot) = New List(Of String)
                    If Me.m_params(slot) Is Nothing Then Me.m_params(slot) = New List(Of DBParamCollection)
                    If Me.m_dataTypes(slot) Is Nothing Then Me.m_dataTypes(slot) = New List(Of DBDataTypes)
                    If Me.m_columnSizes(slot) Is Nothing Then Me.m_columnSizes(slot) = New List(Of Integer)
                    Me.m_maxPBlockSizes(slot) = 0

                    ' All sixteen lock objects are recreated here, which is why none exists before
                    ' the first layout build.
                    For i As Integer = 0 To Me.m_lock.Length - 1
                        Me.m_lock(i) = New Object
                    Next

                    ' Textzeile für SQL-Header
                    For Each feld As Control In Me.Bilder(slot).Felder
                        ' Each supported control type adds exactly one header, one column size and
                        ' one data type, which keeps the three lists aligned. Other controls add
                        ' nothing and get no column.
                        If Not feld Is Nothing Then

                            If TypeOf feld Is CDezimal Then

                                Dim myD As CDezimal = CType(feld, CDezimal)
                                Me.m_headers(slot).Add(myD.GetProtokollHeader)
                                Me.m_columnSizes(slot).Add(0)
                                ' Darstellung 1 becomes Double for a 32-bit address and Single
                                ' otherwise. Any other Darstellung with 32 bits becomes Double
                                ' when Nachkommastellen is non-zero and Int32 when it is zero,
                                ' while narrower addresses become Single. Example: 32 bits,
                                ' Darstellung 0, Nachkommastellen 2 gives DB_Double.
                                If myD.Darstellung = 1 Then
                                    ' Gleitkommazahl
                                    If myD.PVADResse.BitAnzahl = 32 Then
                                        Me.m_dataTypes(slot).Add(DBDataTypes.DB_Double)
                                    Else
                                        Me.m_dataTypes(slot).Add(DBDataTypes.DB_Single)
                                    End If
                                Else
                                    If myD.PVADResse.BitAnzahl = 32 Then
                                        If myD.Nachkommastellen Then
                                            Me.m_dataTypes(slot).Add(DBDataTypes.DB_Double)
                                        Else
                                            Me.m_dataTypes(slot).Add(DBDataTypes.DB_Int32)
                                        End If
                                    Else
                                        Me.m_dataTypes(slot).Add(DBDataTypes.DB_Single)
                                    End If

                                End If
                                myD = Nothing

                            ElseIf TypeOf feld Is CSchalter AndAlso Not TypeOf feld Is CMenü Then
                                Dim myS As CSchalter = CType(feld, CSchalter)
                                Me.m_headers(slot).Add(myS.GetProtokollHeader)
                                ' A symbol switch stores its process value as a small integer; a
                                ' text switch stores its caption in a text column 255 wide.
                                If myS.AlsSymbol Then
                                    Me.m_dataTypes(slot).Add(DBDataTypes.DB_Byte)
                                    Me.m_columnSizes(slot).Add(0)
                                Else
                                    ' Textschriftfeld
                                    Me.m_dataTypes(slot).Add(DBDataTypes.DB_Text)
                                    Me.m_columnSizes(slot).Add(255)
                                End If

                                myS = Nothing

                            ElseIf TypeOf feld Is CMeldetext Then
                                Dim myF As CMeldetext = CType(feld, CMeldetext)
                                Me.m_headers(slot).Add(myF.GetProtokollHeader)
                                Me.m_columnSizes(slot).Add(255)
                                Me.m_dataTypes(slot).Add(DBDataTypes.DB_Text)
                                myF = Nothing

                            ElseIf TypeOf feld Is CASCIIZeichenkette Then
                                Dim myD As CASCIIZeichenkette = CType(feld, CASCIIZeichenkette)
                                ' The width comes from the address size in bytes: an 80-bit
                                ' address gives CInt(80 / 8) = 10, which becomes VARCHAR(10).
                                Dim Laenge As Integer = CInt((myD.PVADResse.BitAnzahl / 8))
                                Me.m_headers(slot).Add(myD.GetProtokollHeader)
                                Me.m_columnSizes(slot).Add(Laenge)
                                Me.m_dataTypes(slot).Add(DBDataTypes.DB_Text)
                                myD = Nothing

                            ElseIf TypeOf feld Is CDatum Then
                                Dim myD As CDatum = CType(feld, CDatum)
                                Me.m_headers(slot).Add(myD.GetProtokollHeader)
                                ' Date and time controls are stored as text of fixed width, 5 for
                                ' the date and 10 for the time, not as date columns.
                                Me.m_columnSizes(slot).Add(5)
                                Me.m_dataTypes(slot).Add(DBDataTypes.DB_Text)
                                myD = Nothing

                            ElseIf TypeOf feld Is CZeit Then
                                Dim myZ As CZeit = CType(feld, CZeit)
                                Me.m_headers(slot).Add(myZ.GetProtokollHeader)
                                Me.m_columnSizes(slot).Add(10)
                                Me.m_dataTypes(slot).Add(DBDataTypes.DB_Text)
                                myZ = Nothing

                            ElseIf TypeOf feld Is CProFormat Then
                                Dim PF1 As CProFormat = CType(feld, CProFormat)
                                PF1.MyDate = Me.m_MyDate
                                Me.m_headers(slot).Add(PF1.GetProtokollHeader)
                                ' CProFormat strings choose special columns: the @DB keywords give
                                ' date, time, timestamp or auto-increment columns, and any other
                                ' format string gets a text column 20 wide. UCase makes the match
                                ' ignore case.
                                Select Case UCase(PF1.Zeichenkette)
                                    Case "@DB_DATE"
                                        ' Date Field
                                        Me.m_dataTypes(slot).Add(DBDataTypes.DB_Date)
                                        Me.m_columnSizes(slot).Add(0)
                                    Case "@DB_TIME"
                                        ' Time Field
                                        Me.m_dataTypes(slot).Add(DBDataTypes.DB_Time)
                                        Me.m_columnSizes(slot).Add(0)
                                    Case "@DBDATE_TIME"
                                        ' Date/Time Field
                                        Me.m_dataTypes(slot).Add(DBDataTypes.DB_DateTime)
                                        Me.m_columnSizes(slot).Add(0)
                                    Case "@DBAUTO_INCREMENT"
                                        ' Auto Increment Field
                                        Me.m_dataTypes(slot).Add(DBDataTypes.DB_AutoIncrement)
                                        Me.m_columnSizes(slot).Add(0)
                                    Case "@DBAUTO_INCREMENT_PRIMARY"
                                        ' Auto Increment Field (Primary Key)
                                        Me.m_dataTypes(slot).Add(DBDataTypes.DB_AutoIncrement_Primary)
                                        Me.m_columnSizes(slot).Add(0)
                                    Case Else
                                        Me.m_dataTypes(slot).Add(DBDataTypes.DB_Text)
                                        Me.m_columnSizes(slot).Add(20)
                                End Select
                                PF1 = Nothing


                                ' P-Blöcke
                            ElseIf TypeOf feld Is cProtokollBlock Then

                                Dim pblock As cProtokollBlock = CType(feld, cProtokollBlock)
                                Dim pblocksize As Integer = 0
                                Me.m_headers(slot).Add(pblock.GetProtokollHeader)
                                ' The VDF entry at the block's GR and PV decides both the column
                                ' type and how many rows the block needs. Typed arrays need VDF
                                ' Anzahl + 1 rows, and other types need BitAnzahl / 16 rows.
                                ' Example: Anzahl 9 gives 10 rows.
                                Select Case VDF(pblock.PVADResse.GR, pblock.PVADResse.PV).VariablenTyp
                                    Case 0, 1, 2, 3, 8, 9, 12, 13, 14 ' Integer
                                        Me.m_dataTypes(slot).Add(DBDataTypes.DB_Int32)
                                        Me.m_columnSizes(slot).Add(0)
                                        pblocksize = VDF(pblock.PVADResse.GR, pblock.PVADResse.PV).Anzahl + 1
                                    Case 5, 11, 15, 18 ' Single/Double
                                        Me.m_dataTypes(slot).Add(DBDataTypes.DB_Double)
                                        Me.m_columnSizes(slot).Add(0)
                                        pblocksize = VDF(pblock.PVADResse.GR, pblock.PVADResse.PV).Anzahl + 1
                                    Case 17 ' Long
                                        ' Int64
                                        Me.m_dataTypes(slot).Add(DBDataTypes.DB_Int32)
                                        Me.m_columnSizes(slot).Add(0)
                                        pblocksize = VDF(pblock.PVADResse.GR, pblock.PVADResse.PV).Anzahl + 1
                                    Case 6, 16 ' String/Time
                                        Me.m_dataTypes(slot).Add(DBDataTypes.DB_Text)
                                        ' A width of 512 is requested, but GetTypeString caps text
                                        ' widths at 255.
                                        Me.m_columnSizes(slot).Add(512)
                                        pblocksize = VDF(pblock.PVADResse.GR, pblock.PVADResse.PV).Anzahl + 1
                                    Case Else ' Unknown
                                        Me.m_dataTypes(slot).Add(DBDataTypes.DB_Int32)
                                        Me.m_columnSizes(slot).Add(0)
                                        pblocksize = CInt(pblock.PVADResse.BitAnzahl / 16)
                                End Select
                                ' The largest block length wins, so a record with blocks of 4 and
                                ' 10 elements produces 10 rows.
                                If pblocksize > Me.m_maxPBlockSizes(slot) Then Me.m_maxPBlockSizes(slot) = pblocksize
                            End If
                        End If
                    Next
                End If

                ' DB Daten aufbereiten
                For i As Integer = 0 To Math.Max(0, Me.m_maxPBlockSizes(slot) - 1)
                    ' One parameter row is built per block index i, and Math.Max keeps a single
                    ' pass when there are no P-blocks. Example: m_maxPBlockSizes 5 gives rows for
                    ' i = 0 to 4, and non-block fields are read again and repeated in every row.
                    Dim param As New DBParamCollection
                    ' ix counts fields in header order, so @paramN always names the Nth column,
                    ' even when an auto-increment field adds no parameter.
                    Dim ix As Integer = 0

                    ' The three branches differ only in the provider's parameter class. Field
                    ' order, parameter naming and value rules must stay identical in all three.
                    Select Case Me.m_DBProtokollsegmente(slot).DBMS

                        Case DBMS.Firebird
                            For Each feld As Control In Me.Bilder(slot).Felder
                                If Not feld Is Nothing Then

                                    If TypeOf feld Is CDezimal Then

                                        Dim myD As CDezimal = CType(feld, CDezimal)
                                        myD.Aktualisieren()
                                        param.Add(New FbParameter("@param" & ix.ToString, myD.Wert))
                                        myD = Nothing
                                        ix += 1


                                    ElseIf TypeOf feld Is CSchalter AndAlso Not TypeOf feld Is CMenü Then

                                        Dim myS As CSchalter = CType(feld, CSchalter)
                                        myS.Aktualisieren()
                                        If myS.AlsSymbol Then
                                            param.Add(New FbParameter("@param" & ix.ToString, myS.PVWert))
                                        Else
                                            param.Add(New FbParameter("@param" & ix.ToString, myS.Text))
                                        End If
                                        myS = Nothing
                                        ix += 1
                                    ElseIf TypeOf feld Is CMeldetext Then

                                        Dim myM As CMeldetext = CType(feld, CMeldetext)
                                        myM.Aktualisieren()
                                        param.Add(New FbParameter("@param" & ix.ToString, myM.Text))
                                        myM = Nothing
                                        ix += 1
                                    ElseIf TypeOf feld Is CASCIIZeichenkette Then
                                        Dim myC As CASCIIZeichenkette = CType(feld, CASCIIZeichenkette)
                                        myC.Aktualisieren()
                                        param.Add(New FbParameter("@param" & ix.ToString, myC.Text))
                                        myC = Nothing
                                        ix += 1
                                    ElseIf TypeOf feld Is CDatum Then
                                        Dim myD As CDatum = CType(feld, CDatum)
                                        myD.Aktualisieren()
                                        param.Add(New FbParameter("@param" & ix.ToString, myD.Text))
                                        myD = Nothing
                                        ix += 1
                                    ElseIf TypeOf feld Is CZeit Then
                                        Dim myZ As CZeit = CType(feld, CZeit)
                                        myZ.Aktualisieren()
                                        param.Add(New FbParameter("@param" & ix.ToString, myZ.Text))
                                        myZ = Nothing
                                        ix += 1
                                    ElseIf TypeOf feld Is CProFormat Then
                                        Dim PF1 As CProFormat = CType(feld, CProFormat)
                                        PF1.MyDate = Me.m_MyDate
                                        Select Case UCase(PF1.Zeichenkette)
                                            ' Date and time keyword columns get the current clock
                                            ' time, not m_MyDate.
                                            Case "@DB_DATE", "@DB_TIME", "@DBDATE_TIME"
                                                ' Date/Time Fields
                                                param.Add(New FbParameter("@param" & ix.ToString, Date.Now))
                                            ' Auto-increment columns get no parameter but still
                                            ' advance ix. Example: the fields date,
                                            ' auto-increment, decimal give @param0 and @param2,
                                            ' and InsertIntoTable leaves the auto-increment header
                                            ' out of its column list.
                                            Case "@DBAUTO_INCREMENT", "@DBAUTO_INCREMENT_PRIMARY"
                                                ' Auto Increment Fields
                                            Case Else
                                                param.Add(New FbParameter("@param" & ix.ToString, PF1.ZeichenketteAusgeben))
                                        End Select
                                        PF1 = Nothing
                                        ix += 1
                                    ElseIf TypeOf feld Is cProtokollBlock Then
                                        ' P-Blöcke

                                        Dim pblock As cProtokollBlock = CType(feld, cProtokollBlock)
                                        ' Key into ht_ARRAY built from GR and PV as three digits
                                        ' each, e.g. GR 5 and PV 12 give "005012".
                                        Dim BlockAdr As String = Format(pblock.PVADResse.GR, "000") & Format(pblock.PVADResse.PV, "000")
                                        Dim _value As Object = Nothing
                                        Dim _valueSet As Boolean = False

                                        Select Case VDF(pblock.PVADResse.GR, pblock.PVADResse.PV).VariablenTyp
                                            Case 0, 1, 2, 3, 8, 9, 12, 13, 14 ' Integer
                                                If ht_ARRAY.ContainsKey(BlockAdr) Then
                                                    _ht = ht_ARRAY(BlockAdr)
                                                    If _ht.INT_ARRAY IsNot Nothing AndAlso _ht.INT_ARRAY.Length > 0 Then
                                                        ' A block shorter than the record repeats its last
                                                        ' element. With three cached values, rows 3 and 4
                                                        ' both use index 2.
                                                        Dim idx As Integer = Math.Min(i, _ht.INT_ARRAY.Length - 1)
                                                        _value = _ht.INT_ARRAY(idx)
                                                        _valueSet = True
                                                    End If
                                                End If
                                            Case 5, 11, 15, 18 ' Single/Double
                                                If ht_ARRAY.ContainsKey(BlockAdr) Then
                                                    _ht = ht_ARRAY(BlockAdr)
                                                    If _ht.DOUBLE_ARRAY IsNot Nothing AndAlso _ht.DOUBLE_ARRAY.Length > 0 Then
                                                        Dim idx As Integer = Math.Min(i, _ht.DOUBLE_ARRAY.Length - 1)
                                                        _value = _ht.DOUBLE_ARRAY(idx)
                                                        _valueSet = True
                                                    End If
                                                End If
                                            Case 17 ' Long
                                                If ht_ARRAY.ContainsKey(BlockAdr) Then
                                                    _ht = ht_ARRAY(BlockAdr)
                                                    If _ht.INT64_ARRAY IsNot Nothing AndAlso _ht.INT64_ARRAY.Length > 0 Then
                                                        Dim idx As Integer = Math.Min(i, _ht.INT64_ARRAY.Length - 1)
                                                        _value = _ht.INT64_ARRAY(idx)
                                                        _valueSet = True
                                                    End If
                                                End If
                                            Case 6, 16 ' String/Time
                                                If ht_ARRAY.ContainsKey(BlockAdr) Then
                                                    _ht = ht_ARRAY(BlockAdr)
                                                    If _ht.STRING_Array IsNot Nothing AndAlso _ht.STRING_Array.Length > 0 Then
                                                        Dim idx As Integer = Math.Min(i, _ht.STRING_Array.Length - 1)
                                                        _value = _ht.STRING_Array(idx)
                                                        _valueSet = True
                                                    End If
                                                End If
                                            Case Else
                                                ' Other variable types read consecutive VDF entries
                                                ' starting at PV, up to BitAnzahl / 16 entries.
                                                ' Example: a 64-bit block supplies PV to PV + 3.
                                                Dim idx As Integer = Math.Min(i, CInt(pblock.PVADResse.BitAnzahl / 16) - 1)
                                                _value = CLng(VDF(pblock.PVADResse.GR, pblock.PVADResse.PV + idx).Wert)
                                                _valueSet = True
                                        End Select

                                        ' If no cached array exists for the block, the parameter is
                                        ' bound as NULL, so later fields of this row keep their
                                        ' numbers.
                                        If Not _valueSet Then _value = DBNull.Value
                                        param.Add(New FbParameter("@param" & ix.ToString, _value))
                                        ix += 1
                                    End If
                                End If
                            Next
                        Case DBMS.Microsoft_SQL_Server
                            For Each feld As Control In Me.Bilder(slot).Felder
                                If Not feld Is Nothing Then

                                    If TypeOf feld Is CDezimal Then

                                        Dim myD As CDezimal = CType(feld, CDezimal)
                                        myD.Aktualisieren()
                                        param.Add(New SqlParameter("@param" & ix.ToString, myD.Wert))
                                        myD = Nothing
                                        ix += 1


                                    ElseIf TypeOf feld Is CSchalter AndAlso Not TypeOf feld Is CMenü Then

                                        Dim myS As CSchalter = CType(feld, CSchalter)
                                        myS.Aktualisieren()
                                        If myS.AlsSymbol Then
                                            param.Add(New SqlParameter("@param" & ix.ToString, myS.PVWert))
                                        Else
                                            param.Add(New SqlParameter("@param" & ix.ToString, myS.Text))
                                        End If
                                        myS = Nothing
                                        ix += 1
                                    ElseIf TypeOf feld Is CMeldetext Then

                                        Dim myM As CMeldetext = CType(feld, CMeldetext)
                                        myM.Aktualisieren()
                                        param.Add(New SqlParameter("@param" & ix.ToString, myM.Text))
                                        myM = Nothing
                                        ix += 1
                                    ElseIf TypeOf feld Is CASCIIZeichenkette Then
                                        Dim myC As CASCIIZeichenkette = CType(feld, CASCIIZeichenkette)
                                        myC.Aktualisieren()
                                        param.Add(New SqlParameter("@param" & ix.ToString, myC.Text))
                                        myC = Nothing
                                        ix += 1
                                    ElseIf TypeOf feld Is CDatum Then
                                        Dim myD As CDatum = CType(feld, CDatum)
                                        myD.Aktualisieren()
                                        param.Add(New SqlParameter("@param" & ix.ToString, myD.Text))
                                        myD = Nothing
                                        ix += 1
                                    ElseIf TypeOf feld Is CZeit Then
                                        Dim myZ As CZeit = CType(feld, CZeit)
                                        myZ.Aktualisieren()
                                        param.Add(New SqlParameter("@param" & ix.ToString, myZ.Text))
                                        myZ = Nothing
                                        ix += 1
                                    ElseIf TypeOf feld Is CProFormat Then
                                        Dim PF1 As CProFormat = CType(feld, CProFormat)
                                        PF1.MyDate = Me.m_MyDate
                                        Select Case UCase(PF1.Zeichenkette)
                                            Case "@DB_DATE", "@DB_TIME", "@DBDATE_TIME"
                                                ' Date/Time Fields
                                                param.Add(New SqlParameter("@param" & ix.ToString, Date.Now))
                                            Case "@DBAUTO_INCREMENT", "@DBAUTO_INCREMENT_PRIMARY"
                                                ' Auto Increment Fields
                                            Case Else
                                                param.Add(New SqlParameter("@param" & ix.ToString, PF1.ZeichenketteAusgeben))
                                        End Select
                                        PF1 = Nothing
                                        ix += 1
                                    ElseIf TypeOf feld Is cProtokollBlock Then
                                        ' P-Blöcke

                                        Dim pblock As cProtokollBlock = CType(feld, cProtokollBlock)
                                        Dim BlockAdr As String = Format(pblock.PVADResse.GR, "000") & Format(pblock.PVADResse.PV, "000")
                                        Dim _value As Object = Nothing
                                        Dim _valueSet As Boolean = False

                                        Select Case VDF(pblock.PVADResse.GR, pblock.PVADResse.PV).VariablenTyp
                                            Case 0, 1, 2, 3, 8, 9, 12, 13, 14 ' Integer
                                                If ht_ARRAY.ContainsKey(BlockAdr) Then
                                                    _ht = ht_ARRAY(BlockAdr)
                                                    If _ht.INT_ARRAY IsNot Nothing AndAlso _ht.INT_ARRAY.Length > 0 Then
                                                        Dim idx As Integer = Math.Min(i, _ht.INT_ARRAY.Length - 1)
                                                        _value = _ht.INT_ARRAY(idx)
                                                        _valueSet = True
                                                    End If
                                                End If
                                            Case 5, 11, 15, 18 ' Single/Double
                                                If ht_ARRAY.ContainsKey(BlockAdr) Then
                                                    _ht = ht_ARRAY(BlockAdr)
                                                    If _ht.DOUBLE_ARRAY IsNot Nothing AndAlso _ht.DOUBLE_ARRAY.Length > 0 Then
                                                        Dim idx As Integer = Math.Min(i, _ht.DOUBLE_ARRAY.Length - 1)
                                                        _value = _ht.DOUBLE_ARRAY(idx)
                                                        _valueSet = True
                                                    End If
                                                End If
                                            Case 17 ' Long
                                                If ht_ARRAY.ContainsKey(BlockAdr) Then
                                                    _ht = ht_ARRAY(BlockAdr)
                                                    If _ht.INT64_ARRAY IsNot Nothing AndAlso _ht.INT64_ARRAY.Length > 0 Then
                                                        Dim idx As Integer = Math.Min(i, _ht.INT64_ARRAY.Length - 1)
                                                        _value = _ht.INT64_ARRAY(idx)
                                                        _valueSet = True
                                                    End If
                                                End If
                                            Case 6, 16 ' String/Time
                                                If ht_ARRAY.ContainsKey(BlockAdr) Then
                                                    _ht = ht_ARRAY(BlockAdr)
                                                    If _ht.STRING_Array IsNot Nothing AndAlso _ht.STRING_Array.Length > 0 Then
                                                        Dim idx As Integer = Math.Min(i, _ht.STRING_Array.Length - 1)
                                                        _value = _ht.STRING_Array(idx)
                                                        _valueSet = True
                                                    End If
                                                End If
                                            Case Else
                                                Dim idx As Integer = Math.Min(i, CInt(pblock.PVADResse.BitAnzahl / 16) - 1)
                                                _value = CLng(VDF(pblock.PVADResse.GR, pblock.PVADResse.PV + idx).Wert)
                                                _valueSet = True
                                        End Select

                                        If Not _valueSet Then _value = DBNull.Value
                                        param.Add(New SqlParameter("@param" & ix.ToString, _value))
                                        ix += 1
                                    End If
                                End If
                            Next
                        Case DBMS.MySQL
                            For Each feld As Control In Me.Bilder(slot).Felder
                                If Not feld Is Nothing Then

                                    If TypeOf feld Is CDezimal Then

                                        Dim myD As CDezimal = CType(feld, CDezimal)
                                        myD.Aktualisieren()
                                        param.Add(New MySqlParameter("@param" & ix.ToString, myD.Wert))
                                        myD = Nothing
                                        ix += 1


                                    ElseIf TypeOf feld Is CSchalter AndAlso Not TypeOf feld Is CMenü Then

                                        Dim myS As CSchalter = CType(feld, CSchalter)
                                        myS.Aktualisieren()
                                        If myS.AlsSymbol Then
                                            param.Add(New MySqlParameter("@param" & ix.ToString, myS.PVWert))
                                        Else
                                            param.Add(New MySqlParameter("@param" & ix.ToString, myS.Text))
                                        End If
                                        myS = Nothing
                                        ix += 1
                                    ElseIf TypeOf feld Is CMeldetext Then

                                        Dim myM As CMeldetext = CType(feld, CMeldetext)
                                        myM.Aktualisieren()
                                        param.Add(New MySqlParameter("@param" & ix.ToString, myM.Text))
                                        myM = Nothing
                                        ix += 1
                                    ElseIf TypeOf feld Is CASCIIZeichenkette Then
                                        Dim myC As CASCIIZeichenkette = CType(feld, CASCIIZeichenkette)
                                        myC.Aktualisieren()
                                        param.Add(New MySqlParameter("@param" & ix.ToString, myC.Text))
                                        myC = Nothing
                                        ix += 1
                                    ElseIf TypeOf feld Is CDatum Then
                                        Dim myD As CDatum = CType(feld, CDatum)
                                        myD.Aktualisieren()
                                        param.Add(New MySqlParameter("@param" & ix.ToString, myD.Text))
                                        myD = Nothing
                                        ix += 1
                                    ElseIf TypeOf feld Is CZeit Then
                                        Dim myZ As CZeit = CType(feld, CZeit)
                                        myZ.Aktualisieren()
                                        param.Add(New MySqlParameter("@param" & ix.ToString, myZ.Text))
                                        myZ = Nothing
                                        ix += 1
                                    ElseIf TypeOf feld Is CProFormat Then
                                        Dim PF1 As CProFormat = CType(feld, CProFormat)
                                        PF1.MyDate = Me.m_MyDate
                                        Select Case UCase(PF1.Zeichenkette)
                                            Case "@DB_DATE", "@DB_TIME", "@DBDATE_TIME"
                                                ' Date/Time Fields
                                                param.Add(New MySqlParameter("@param" & ix.ToString, Date.Now))
                                            Case "@DBAUTO_INCREMENT", "@DBAUTO_INCREMENT_PRIMARY"
                                                ' Auto Increment Fields
                                            Case Else
                                                param.Add(New MySqlParameter("@param" & ix.ToString, PF1.ZeichenketteAusgeben))
                                        End Select
                                        PF1 = Nothing
                                        ix += 1
                                    ElseIf TypeOf feld Is cProtokollBlock Then
                                        ' P-Blöcke

                                        Dim pblock As cProtokollBlock = CType(feld, cProtokollBlock)
                                        Dim BlockAdr As String = Format(pblock.PVADResse.GR, "000") & Format(pblock.PVADResse.PV, "000")
                                        Dim _value As Object = Nothing
                                        Dim _valueSet As Boolean = False

                                        Select Case VDF(pblock.PVADResse.GR, pblock.PVADResse.PV).VariablenTyp
                                            Case 0, 1, 2, 3, 8, 9, 12, 13, 14 ' Integer
                                                If ht_ARRAY.ContainsKey(BlockAdr) Then
                                                    _ht = ht_ARRAY(BlockAdr)
                                                    If _ht.INT_ARRAY IsNot Nothing AndAlso _ht.INT_ARRAY.Length > 0 Then
                                                        Dim idx As Integer = Math.Min(i, _ht.INT_ARRAY.Length - 1)
                                                        _value = _ht.INT_ARRAY(idx)
                                                        _valueSet = True
                                                    End If
                                                End If
                                            Case 5, 11, 15, 18 ' Single/Double
                                                If ht_ARRAY.ContainsKey(BlockAdr) Then
                                                    _ht = ht_ARRAY(BlockAdr)
                                                    If _ht.DOUBLE_ARRAY IsNot Nothing AndAlso _ht.DOUBLE_ARRAY.Length > 0 Then
                                                        Dim idx As Integer = Math.Min(i, _ht.DOUBLE_ARRAY.Length - 1)
                                                        _value = _ht.DOUBLE_ARRAY(idx)
                                                        _valueSet = True
                                                    End If
                                                End If
                                            Case 17 ' Long
                                                If ht_ARRAY.ContainsKey(BlockAdr) Then
                                                    _ht = ht_ARRAY(BlockAdr)
                                                    If _ht.INT64_ARRAY IsNot Nothing AndAlso _ht.INT64_ARRAY.Length > 0 Then
                                                        Dim idx As Integer = Math.Min(i, _ht.INT64_ARRAY.Length - 1)
                                                        _value = _ht.INT64_ARRAY(idx)
                                                        _valueSet = True
                                                    End If
                                                End If
                                            Case 6, 16 ' String/Time
                                                If ht_ARRAY.ContainsKey(BlockAdr) Then
                                                    _ht = ht_ARRAY(BlockAdr)
                                                    If _ht.STRING_Array IsNot Nothing AndAlso _ht.STRING_Array.Length > 0 Then
                                                        Dim idx As Integer = Math.Min(i, _ht.STRING_Array.Length - 1)
                                                        _value = _ht.STRING_Array(idx)
                                                        _valueSet = True
                                                    End If
                                                End If
                                            Case Else
                                                Dim idx As Integer = Math.Min(i, CInt(pblock.PVADResse.BitAnzahl / 16) - 1)
                                                _value = CLng(VDF(pblock.PVADResse.GR, pblock.PVADResse.PV + idx).Wert)
                                                _valueSet = True
                                        End Select

                                        If Not _valueSet Then _value = DBNull.Value
                                        param.Add(New MySqlParameter("@param" & ix.ToString, _value))
                                        ix += 1
                                    End If
                                End If
                            Next
                    End Select

                    ' add to buffer
                    SyncLock Me.m_lock(slot)
                        ' Rows are appended when buffering is on or the record has P-blocks, so
                        ' every row of a block record is kept. Otherwise the queue is cut down to
                        ' this one row.
                        If Me.m_PufferAktiv(slot) OrElse Me.m_maxPBlockSizes(slot) > 0 Then
                            Me.m_params(slot).Add(param)
                            ' Only slots without P-blocks are capped at m_maxBufferSize, and the
                            ' oldest rows are dropped first.
                            If Me.m_params(slot).Count > m_maxBufferSize AndAlso Me.m_maxPBlockSizes(slot) <= 0 Then
                                Dim toRemove As Integer = Me.m_params(slot).Count - m_maxBufferSize
                                Me.m_params(slot).RemoveRange(0, toRemove)
                                DB_Logging("Protocol-Segment " & (slot + 1).ToString & "Buffer-Size Exceeded! " & toRemove.ToString & " Item removed!", "")
                            End If
                        Else
                            ' With buffering off, each earlier unsent row is replaced, so only the
                            ' newest row is inserted. A block record with buffering off still
                            ' keeps all its rows because of the condition above.
                            Me.m_params(slot).Clear()
                            Me.m_params(slot).Add(param)
                        End If
                    End SyncLock
                Next

                ' Thread starten wenn buffergröße es notwendig macht.
                If Me.m_params(slot).Count >= Me.m_DBProtokollsegmente(slot).MinBuffer OrElse Not Me.m_PufferAktiv(slot) Then
                    ' A thread is requested when the queue reaches the connection's MinBuffer or
                    ' buffering is off. Example: with MinBuffer 10 and 9 queued rows no thread
                    ' starts, and the tenth row starts one. The count is read outside the lock,
                    ' but the decision to start is taken inside it.
                    SyncLock Me.m_lock(slot)
                        ' If this slot's thread is still running, nothing starts now, and the rows
                        ' stay queued for the next thread.
                        If Me.m_threadRunning(slot) = False Then
                            Me.m_threadRunning(slot) = True
                            ' Check if Table changed
                            If Projekt.ProtokollNamen IsNot Nothing AndAlso _
                                          Projekt.ProtokollNamen.Length > slot + 1 Then
                                ' ProtokollNamen is indexed from 1, so slot 0 uses entry 1. A
                                ' non-empty name that differs, compared trimmed and
                                ' case-insensitively, switches the connection's table and forces
                                ' CreateOrAlterTable before the next insert.
                                If Projekt.ProtokollNamen(slot + 1) IsNot Nothing AndAlso Projekt.ProtokollNamen(slot + 1) <> String.Empty Then
                                    If Projekt.ProtokollNamen(slot + 1).Trim.ToLower <> Me.m_DBProtokollsegmente(slot).Table.Trim.ToLower Then
                                        Me.m_DBTableInitialized(slot) = False
                                        Me.m_DBProtokollsegmente(slot).setTable(Projekt.ProtokollNamen(slot + 1).Trim)
                                    End If
                                End If
                            End If
                            ' The slot number reaches the thread only through the thread name,
                            ' which DB_Threaded parses back from the text after the last
                            ' underscore.
                            Dim th As New System.Threading.Thread(AddressOf DB_Threaded)
                            th.Name = "DB_Protokoll_Thread_" & slot.ToString
                            ' A background thread does not keep the process alive when the
                            ' application exits.
                            th.IsBackground = True
                            th.Start()
                        End If
                    End SyncLock
                End If

            Catch ex As Exception
                ' Error number 5 marks a failure while preparing rows, and the full exception text
                ' is kept for GetLastSQLError.
                GetLastSQLError(slot) = ex.ToString
                GetLastSQLErrorNR(slot) = 5
                DB_Logging("Protocol-Segment " & (slot + 1).ToString, ex.Message)
                Return False
            Finally
            End Try

        End If

        ' Also reached when the slot has no image or connection, so the caller counts that case as
        ' success; without SQLNORESET this clears the request bit.
        Return True
    End Function

    ''' <summary>
    ''' Runs on the slot's background thread. It recovers the slot from the thread name, makes sure
    ''' the table layout exists, inserts the queued rows and records the outcome. Example: the name
    ''' DB_Protokoll_Thread_12 splits into parts whose last one is "12", giving slot 12.
    ''' </summary>
    Private Sub DB_Threaded()
        Dim slot As Integer = -1
        Dim numParsed As Boolean = False
        Dim thName As String = Nothing
        Dim thNameParts() As String = Nothing

        Try
            thName = System.Threading.Thread.CurrentThread.Name
            If Not thName Is Nothing AndAlso thName <> String.Empty Then
                thNameParts = thName.Split(CChar("_"))
                If Not thNameParts Is Nothing AndAlso thNameParts.Length > 0 Then
                    Dim idx As Integer = thNameParts.Length - 1
                    numParsed = IntegerTryParse(thNameParts(idx), slot)
                End If
            End If

            ' A name that does not end in a number from 0 to 15 makes the thread do nothing.
            If numParsed AndAlso slot >= 0 AndAlso slot <= 15 Then

                ' initialize
                Dim CreateOrAlterOK As Boolean = False
                ' The table check runs at most once per layout. A failed check leaves the flag
                ' False, and the insert below is still attempted.
                If Me.m_DBTableInitialized(slot) = False Then
                    CreateOrAlterOK = CreateOrAlterTable(slot)
                    Me.m_DBTableInitialized(slot) = CreateOrAlterOK
                End If


                ' On success under SQLNORESET the control bit for this slot is cleared under the VDF
                ' lock; otherwise SteuerwortPrüfen cleared it when the rows were buffered, and a bit
                ' set since then is a new request. The word is read fresh inside the lock, so bits
                ' changed by other code since the record started are kept.
                If Me.InsertIntoTable(slot) Then
                    If ModGlobal.SQLNORESET Then
                        SyncLock (ModGlobal.VDF)
                            Dim SW As Short = LesePV16(Me.m_steuerWort)
                            Dim mySW As Short = SetBits16(Convert.ToInt16(SW), 0, Convert.ToByte(slot), 1)
                            Global.CALROZO.Global.SchreibePV16(mySW, Me.m_steuerWort, -1)
                        End SyncLock
                    End If

                    ' After success the in-flight flag is cleared so SteuerwortPrüfen accepts the
                    ' next request, and the slot's SQL flag is set.
                    Me.m_SQLActive(slot) = False   ' wurde von Threads verändert
                    ' Neue Zeilen in der Tabelle: der Linienschreiber des Segments lädt nach (NewDataAvailable).
                    Me.m_SQLFlag(slot) = True
                    GetLastSQLError(slot) = ""
                    GetLastSQLErrorNR(slot) = 0

                Else
                    ' Under SQLNORESET a failed insert drops the whole queue and forces a table
                    ' check next time; otherwise the rows stay queued. In both cases m_SQLActive
                    ' is left as it is.
                    If ModGlobal.SQLNORESET Then
                        Me.m_DBTableInitialized(slot) = False
                        Me.m_params(slot).Clear()
                    End If

                End If


            End If
        Catch ex As IO.FileNotFoundException
            ' FileNotFoundException is caught first because it derives from IOException, and the
            ' two get different log texts.
            DB_Logging("Protocol-Segment " & (slot + 1).ToString, "Missing Assembly: " & ex.Message)
        Catch ex As IO.IOException
            DB_Logging("Protocol-Segment " & (slot + 1).ToString, "Wrong Assembly-Version: " & ex.Message)
        Catch ex As Threading.ThreadAbortException
        Catch ex As Exception
            DB_Logging("Protocol-Segment " & (slot + 1).ToString, ex.Message)
        Finally

            ' Clearing m_threadRunning under the slot's lock lets ProtokollierenSQL start the next
            ' thread. It runs even after an exception.
            SyncLock Me.m_lock(slot)
                If slot >= 0 Then Me.m_threadRunning(slot) = False
            End SyncLock

            thName = Nothing
            thNameParts = Nothing
        End Try

    End Sub

    ''' <summary>
    ''' Schreibt die gepufferten Zeilen des Segments in seine Tabelle; True, wenn alle geschrieben sind.
    ''' </summary>
    Private Function InsertIntoTable(ByVal slot As Integer) As Boolean
        Dim rows As List(Of DBParamCollection)
        ' The queue is copied under the lock and the insert runs outside it, so ProtokollierenSQL
        ' can keep adding rows while the database is busy.
        SyncLock Me.m_lock(slot)
            rows = New List(Of DBParamCollection)(Me.m_params(slot))
        End SyncLock
        ' An empty queue counts as success, so the thread still clears the request state and sets
        ' its flags.
        If rows.Count = 0 Then Return True
        ' Autowert-Spalten (@DBAUTO_INCREMENT...) haben keinen Parameter, die anderen werden genannt.
        Dim spalten As IEnumerable(Of String) = Me.m_headers(slot).Where(Function(h, i) Me.m_dataTypes(slot)(i) <> DBDataTypes.DB_AutoIncrement AndAlso Me.m_dataTypes(slot)(i) <> DBDataTypes.DB_AutoIncrement_Primary).ToList
        ' On failure nothing is removed, so the rows are retried by the next thread unless
        ' DB_Threaded clears the queue.
        If Not Me.m_DBProtokollsegmente(slot).InsertRows(rows, spalten) Then Return False
        SyncLock Me.m_lock(slot)
            ' Only the copied rows are removed, so rows queued during the insert remain for the
            ' next thread.
            Me.m_params(slot).RemoveAll(Function(r) rows.Contains(r))
        End SyncLock
        Return True
    End Function

    ''' <summary>
    ''' Creates the slot's table when it does not exist and adds any header column the table lacks,
    ''' using DBMS-specific identifier quotes and GetTypeString. Returns False only for a slot out
    ''' of range or a caught exception. A missing connection or mismatched list lengths skip the
    ''' work and still return True. The outcome is reported through conn.SetStatus and DB_Logging.
    ''' </summary>
    Private Function CreateOrAlterTable(ByVal slot As Integer) As Boolean
        Dim success As Boolean = True
        Dim fSizes As List(Of Integer)

        If slot >= 0 AndAlso slot <= 15 Then
            Dim conn As DBConnection = Me.m_DBProtokollsegmente(slot)
            Dim fNames As List(Of String) = Me.m_headers(slot)
            Dim fDataTypes As List(Of DBDataTypes) = Me.m_dataTypes(slot)
            fSizes = Me.m_columnSizes(slot)

            If conn IsNot Nothing Then
                If fNames IsNot Nothing AndAlso fNames.Count > 0 Then
                    If fDataTypes IsNot Nothing AndAlso fDataTypes.Count = fNames.Count Then
                        If fSizes IsNot Nothing AndAlso fSizes.Count = fNames.Count Then
                            Dim statusCode As Integer = -1
                            Dim statusMsg As String = Nothing
                            Dim es As String = String.Empty
                            Dim ee As String = String.Empty

                            ' Identifier quotes per DBMS: double quotes for Firebird, square
                            ' brackets for SQL Server and backticks for MySQL.
                            Select Case conn.DBMS
                                Case DBMS.Firebird
                                    es = Chr(34)            ' Feld Anführungszeichen '
                                    ee = Chr(34)
                                Case DBMS.Microsoft_SQL_Server
                                    es = "["            ' Feld Anführungszeichen '
                                    ee = "]"
                                Case DBMS.MySQL
                                    es = "`"                ' Feld Anführungszeichen '
                                    ee = "`"
                            End Select

                            Select Case conn.DBMS

                                Case DBMS.Firebird
#Region "FIREBIRD"
                                    Dim connString As String = Nothing
                                    Dim stmtString As String = Nothing
                                    Dim connector As FirebirdSql.Data.FirebirdClient.FbConnection = Nothing
                                    Dim DBZeile As FirebirdSql.Data.FirebirdClient.FbCommand = Nothing
                                    Dim DBDataReader As FirebirdSql.Data.FirebirdClient.FbDataReader = Nothing
                                    Dim existingFields As List(Of String) = Nothing
                                    Try
                                        ' check for table existance
                                        connString = conn.getConnectString()
                                        connector = New FirebirdSql.Data.FirebirdClient.FbConnection(connString)
                                        connector.Open()
                                        ' The Firebird branch counts matches in the system table
                                        ' RDB$RELATIONS to find out whether the table exists, and
                                        ' RDB$VIEW_SOURCE IS NULL excludes views.
                                        DBZeile = New FirebirdSql.Data.FirebirdClient.FbCommand("SELECT COUNT(RDB$RELATION_NAME) FROM RDB$RELATIONS WHERE (RDB$RELATION_NAME = @tabelle) AND RDB$VIEW_SOURCE IS NULL", connector)
                                        DBZeile.Parameters.Add(New FbParameter("@tabelle", conn.Table))
                                        Dim TableExists As Integer = CInt(DBZeile.ExecuteScalar())
                                        If TableExists <= 0 Then
                                            DBZeile.Parameters.Clear()
                                            ' Create new table
                                            stmtString = String.Empty
                                            ' Builds the column list, e.g. "A" DOUBLE
                                            ' PRECISION,"B" VARCHAR(20), leaving the comma out
                                            ' after the last column.
                                            For _x As Integer = 0 To fNames.Count - 1
                                                stmtString &= es & fNames(_x) & ee & " " & GetTypeString(conn.DBMS, fDataTypes(_x), fSizes(_x))
                                                If Not _x >= fNames.Count - 1 Then
                                                    stmtString &= ","
                                                End If
                                            Next

                                            DBZeile.CommandText = "CREATE TABLE " & es & conn.Table & ee & "( " & stmtString & " );"
                                            DB_Logging("Protocol-Segment " & (slot + 1).ToString & ": " & "CreateOrAlterTable():" & DBZeile.CommandText, "")
                                            DBZeile.ExecuteNonQuery()

                                            ' Firebird auto-increment columns need a generator and
                                            ' a BEFORE INSERT trigger, which are created on the
                                            ' same open connection after the table exists.
                                            For x As Integer = 0 To fNames.Count - 1
                                                If fDataTypes(x) = DBDataTypes.DB_AutoIncrement OrElse fDataTypes(x) = DBDataTypes.DB_AutoIncrement_Primary Then
                                                    Me.CreateAutoIncrementGenerator_FB(connector, conn.Table, fNames(x), slot)
                                                End If
                                            Next

                                        Else
                                            DBZeile = New FirebirdSql.Data.FirebirdClient.FbCommand("SELECT RDB$FIELD_NAME FROM RDB$RELATION_FIELDS WHERE RDB$RELATION_NAME = @tabelle", connector)
                                            DBZeile.Parameters.Add(New FbParameter("@tabelle", conn.Table))
                                            DBDataReader = DBZeile.ExecuteReader
                                            existingFields = New List(Of String)
                                            While DBDataReader.Read()
                                                If DBDataReader("RDB$FIELD_NAME") IsNot Nothing Then
                                                    ' RDB$FIELD_NAME is a blank-padded CHAR column,
                                                    ' hence the Trim before the names are compared.
                                                    existingFields.Add(DBDataReader("RDB$FIELD_NAME").ToString.Trim)
                                                End If
                                            End While
                                            DBDataReader.Close()
                                            DBZeile.Parameters.Clear()

                                            ' check for existing fields
                                            For _FN As Integer = 0 To fNames.Count - 1
                                                Dim fieldMissing As Boolean = False
                                                For _EF As Integer = 0 To existingFields.Count - 1
                                                    ' fieldMissing becomes True when the name already
                                                    ' exists, compared case-insensitively. The ALTER
                                                    ' TABLE ... ADD below runs only when it stays False.
                                                    If String.Compare(fNames(_FN), existingFields(_EF), True) = 0 Then
                                                        fieldMissing = True
                                                        Exit For
                                                    End If
                                                Next

                                                If Not fieldMissing Then
                                                    DBZeile.CommandText = "ALTER TABLE " & es & conn.Table & ee & " ADD " & _
                                                    es & fNames(_FN) & ee & " " & GetTypeString(conn.DBMS, fDataTypes(_FN), fSizes(_FN))
                                                    DBZeile.ExecuteNonQuery()
                                                    DB_Logging("Protocol-Segment " & (slot + 1).ToString & ": " & "CreateOrAlterTable():" & DBZeile.CommandText, "")
                                                    If fDataTypes(_FN) = DBDataTypes.DB_AutoIncrement OrElse fDataTypes(_FN) = DBDataTypes.DB_AutoIncrement_Primary Then
                                                        Me.CreateAutoIncrementGenerator_FB(connector, conn.Table, fNames(_FN), slot)
                                                    End If
                                                End If
                                            Next

                                        End If

                                    Catch ex As Exception
                                        ' Any failure ends the branch and makes success False;
                                        ' columns added before the failure stay in the table.
                                        success = False
                                        statusMsg = ex.Message
                                    Finally
                                        connString = Nothing
                                        stmtString = Nothing
                                        If connector IsNot Nothing Then
                                            If connector.State = ConnectionState.Open Then connector.Close()
                                            connector.Dispose()
                                            connector = Nothing
                                        End If
                                        If DBZeile IsNot Nothing Then
                                            DBZeile.Dispose()
                                            DBZeile = Nothing
                                        End If
                                        If DBDataReader IsNot Nothing Then
                                            If Not DBDataReader.IsClosed Then DBDataReader.Close()
                                            DBDataReader = Nothing
                                        End If
                                        If Not existingFields Is Nothing Then
                                            existingFields.Clear()
                                            existingFields = Nothing
                                        End If
                                    End Try
#End Region
                                Case DBMS.Microsoft_SQL_Server
#Region "SQL_SERVER"
                                    Dim connString As String = Nothing
                                    Dim stmtString As String = Nothing
                                    Dim connector As SqlClient.SqlConnection = Nothing
                                    Dim DBZeile As SqlClient.SqlCommand = Nothing
                                    Dim DBDataReader As SqlClient.SqlDataReader = Nothing
                                    Dim existingFields As List(Of String) = Nothing
                                    Try
                                        connString = conn.getConnectString()
                                        stmtString = String.Empty

                                        For _x As Integer = 0 To fNames.Count - 1
                                            stmtString &= es & fNames(_x) & ee & " " & GetTypeString(conn.DBMS, fDataTypes(_x), fSizes(_x))
                                            If Not _x >= fNames.Count - 1 Then
                                                stmtString &= ", "
                                            End If
                                        Next
                                        ' The CREATE runs only when sys.tables lacks the name, so
                                        ' an existing table is left as is and then extended column
                                        ' by column below.
                                        connector = New SqlClient.SqlConnection(connString)
                                        connector.Open()
                                        DBZeile = New SqlClient.SqlCommand("If NOT EXISTS ( SELECT [name] FROM sys.tables WHERE [name] = @tabelle ) " & _
                                        "CREATE TABLE " & es & conn.Table & ee & " (" & stmtString & ");", connector)
                                        DBZeile.Parameters.Add(New SqlParameter("@tabelle", conn.Table))
                                        DB_Logging("Protocol-Segment " & (slot + 1).ToString & ": " & "CreateOrAlterTable():" & DBZeile.CommandText, "")
                                        DBZeile.ExecuteNonQuery()

                                        ' The same command object is reused, and the @tabelle
                                        ' parameter added above still applies to this query.
                                        DBZeile.CommandText = "SELECT [COLUMN_NAME] FROM INFORMATION_SCHEMA.COLUMNS WHERE [TABLE_NAME] = @tabelle"
                                        DBDataReader = DBZeile.ExecuteReader
                                        existingFields = New List(Of String)
                                        While DBDataReader.Read()
                                            If DBDataReader("COLUMN_NAME") IsNot Nothing Then
                                                existingFields.Add(DBDataReader("COLUMN_NAME").ToString.Trim)
                                            End If
                                        End While
                                        DBDataReader.Close()

                                        ' check for existing fields
                                        For _FN As Integer = 0 To fNames.Count - 1
                                            Dim fieldMissing As Boolean = False
                                            For _EF As Integer = 0 To existingFields.Count - 1
                                                If String.Compare(fNames(_FN), existingFields(_EF), True) = 0 Then
                                                    fieldMissing = True
                                                    Exit For
                                                End If
                                            Next

                                            If Not fieldMissing Then
                                                DBZeile.CommandText = "ALTER TABLE " & es & conn.Table & ee & " ADD " & _
                                                es & fNames(_FN) & ee & " " & GetTypeString(conn.DBMS, fDataTypes(_FN), fSizes(_FN))
                                                DB_Logging("Protocol-Segment " & (slot + 1).ToString & ": " & "CreateOrAlterTable():" & DBZeile.CommandText, "")
                                                DBZeile.ExecuteNonQuery()
                                            End If
                                        Next

                                    Catch ex As SqlException
                                        ' SqlException keeps the server's error number for
                                        ' SetStatus, while other exceptions leave statusCode at
                                        ' -1.
                                        success = False
                                        statusCode = ex.Number
                                        statusMsg = ex.Message
                                    Catch ex As Exception
                                        success = False
                                        statusMsg = ex.Message

                                    Finally
                                        connString = Nothing
                                        stmtString = Nothing

                                        If connector IsNot Nothing Then
                                            If connector.State = ConnectionState.Open Then connector.Close()
                                            connector.Dispose()
                                            connector = Nothing
                                        End If
                                        If DBZeile IsNot Nothing Then
                                            DBZeile.Dispose()
                                            DBZeile = Nothing
                                        End If
                                        If DBDataReader IsNot Nothing Then
                                            If Not DBDataReader.IsClosed Then DBDataReader.Close()
                                            DBDataReader = Nothing
                                        End If
                                        If Not existingFields Is Nothing Then
                                            existingFields.Clear()
                                            existingFields = Nothing
                                        End If
                                    End Try
#End Region
                                Case DBMS.MySQL
#Region "MySQL"
                                    Dim connString As String = Nothing
                                    Dim stmtString As String = Nothing
                                    Dim connector As MySqlConnection = Nothing
                                    Dim DBZeile As MySqlCommand = Nothing
                                    Dim DBDataReader As MySqlDataReader = Nothing
                                    Dim existingFields As List(Of String) = Nothing
                                    Try
                                        connString = conn.getConnectString()
                                        stmtString = String.Empty

                                        For _x As Integer = 0 To fNames.Count - 1
                                            stmtString &= es & fNames(_x) & ee & " " & GetTypeString(conn.DBMS, fDataTypes(_x), fSizes(_x))
                                            If Not _x >= fNames.Count - 1 Then
                                                stmtString &= ", "
                                            End If
                                        Next
                                        ' MySQL requires an AUTO_INCREMENT column to be a key, so
                                        ' the first auto-increment column found is also declared
                                        ' PRIMARY KEY; later ones are not.
                                        For _DT As Integer = 0 To fDataTypes.Count - 1
                                            If fDataTypes(_DT) = DBDataTypes.DB_AutoIncrement OrElse fDataTypes(_DT) = DBDataTypes.DB_AutoIncrement_Primary Then
                                                stmtString &= ", PRIMARY KEY (" & es & fNames(_DT) & ee & ")"
                                                Exit For
                                            End If
                                        Next

                                        connector = New MySqlConnection(connString)
                                        connector.Open()
                                        ' CREATE TABLE IF NOT EXISTS leaves an existing table
                                        ' unchanged, and MyISAM is named as the storage engine.
                                        DBZeile = New MySqlCommand("CREATE TABLE IF NOT EXISTS " & es & conn.Table & ee & " (" & stmtString & ") ENGINE=MYISAM;", connector)
                                        DB_Logging("Protocol-Segment " & (slot + 1).ToString & ": " & "CreateOrAlterTable():" & DBZeile.CommandText, "")
                                        DBZeile.ExecuteNonQuery()

                                        ' SHOW COLUMNS returns one row per column, with the column
                                        ' name in the Field column.
                                        DBZeile.CommandText = "SHOW COLUMNS FROM " & es & conn.Table & ee
                                        DBDataReader = DBZeile.ExecuteReader
                                        existingFields = New List(Of String)
                                        While DBDataReader.Read()
                                            If DBDataReader("Field") IsNot Nothing Then
                                                existingFields.Add(DBDataReader("Field").ToString.Trim)
                                            End If
                                        End While
                                        DBDataReader.Close()

                                        ' check for existing fields
                                        For _FN As Integer = 0 To fNames.Count - 1
                                            Dim fieldMissing As Boolean = False
                                            For _EF As Integer = 0 To existingFields.Count - 1
                                                If String.Compare(fNames(_FN), existingFields(_EF), True) = 0 Then
                                                    fieldMissing = True
                                                    Exit For
                                                End If
                                            Next

                                            If Not fieldMissing Then
                                                DBZeile.CommandText = "ALTER TABLE " & es & conn.Table & ee & " ADD " & _
                                                es & fNames(_FN) & ee & " " & GetTypeString(conn.DBMS, fDataTypes(_FN), fSizes(_FN))
                                                DB_Logging("Protocol-Segment " & (slot + 1).ToString & ": " & "CreateOrAlterTable():" & DBZeile.CommandText, "")
                                                ' A later-added auto-increment column also gets ADD
                                                ' PRIMARY KEY in the same ALTER statement. The log
                                                ' line above shows the statement without that part.
                                                If fDataTypes(_FN) = DBDataTypes.DB_AutoIncrement OrElse fDataTypes(_FN) = DBDataTypes.DB_AutoIncrement_Primary Then
                                                    DBZeile.CommandText &= ", ADD PRIMARY KEY (" & es & fNames(_FN) & ee & ")"
                                                End If
                                                DBZeile.ExecuteNonQuery()
                                            End If
                                        Next

                                    Catch ex As MySqlException
                                        success = False
                                        statusCode = ex.Number
                                        statusMsg = ex.Message
                                    Catch ex As Exception
                                        success = False
                                        statusMsg = ex.Message
                                    Finally
                                        connString = Nothing
                                        stmtString = Nothing
                                        If connector IsNot Nothing Then
                                            If connector.State = ConnectionState.Open Then connector.Close()
                                            connector.Dispose()
                                            connector = Nothing
                                        End If
                                        If DBZeile IsNot Nothing Then
                                            DBZeile.Dispose()
                                            DBZeile = Nothing
                                        End If
                                        If DBDataReader IsNot Nothing Then
                                            If Not DBDataReader.IsClosed Then DBDataReader.Close()
                                            DBDataReader = Nothing
                                        End If
                                        If Not existingFields Is Nothing Then
                                            existingFields.Clear()
                                            existingFields = Nothing
                                        End If
                                    End Try
#End Region
                            End Select

                            ' Only a caught exception sets statusMsg, so its presence decides
                            ' between logging the error and reporting OK through SetStatus.
                            If Not statusMsg Is Nothing Then
                                DB_Logging("Protocol-Segment " & (slot + 1).ToString & ": " & "CreateOrAlterTable():", statusMsg)
                                conn.SetStatus(statusCode, statusMsg)
                                statusMsg = Nothing
                            Else
                                conn.SetStatus(0, "CreateOrAlterTable() OK")
                            End If


                            es = Nothing
                            ee = Nothing
                        End If
                    End If
                End If
            End If
        Else
            success = False
        End If
        Return success
    End Function

    ''' <summary>
    ''' When missing, creates a Firebird generator named gen_ plus table and column, starting at 0.
    ''' It also creates a BEFORE INSERT trigger named trg_ plus table and column that fills the
    ''' column from GEN_ID when the inserted value is NULL or 0. Does nothing unless the connection
    ''' is open and both names are non-empty. Errors are only logged, so the caller's table work
    ''' continues.
    ''' </summary>
    Private Sub CreateAutoIncrementGenerator_FB(ByVal conn As FirebirdSql.Data.FirebirdClient.FbConnection, ByVal table As String, _
                                                ByVal column As String, ByVal slot As Integer)
        If conn IsNot Nothing AndAlso conn.State = ConnectionState.Open Then
            If Not table Is Nothing AndAlso table <> String.Empty Then
                If Not column Is Nothing AndAlso column <> String.Empty Then
                    Dim rc As Integer = -1
                    Dim statusMsg As String = Nothing
                    Dim GeneratorName As String = Nothing
                    Dim TriggerName As String = Nothing
                    Dim myZeile As FirebirdSql.Data.FirebirdClient.FbCommand = Nothing

                    Try
                        myZeile = New FirebirdSql.Data.FirebirdClient.FbCommand()
                        myZeile.Connection = conn
                        GeneratorName = "gen_" & table & "_" & column
                        TriggerName = "trg_" & table & "_" & column

                        myZeile.CommandText = "SELECT COUNT(RDB$GENERATOR_NAME) FROM RDB$GENERATORS WHERE (RDB$GENERATOR_NAME = @name)"
                        myZeile.Parameters.Add(New FbParameter("@name", GeneratorName))
                        rc = CInt(myZeile.ExecuteScalar)
                        myZeile.Parameters.Clear()
                        ' Each object is first looked up in the system tables, so repeated calls
                        ' for the same column do not fail on duplicates.
                        If rc <= 0 Then
                            ' Generator erstellen
                            myZeile.CommandText = "CREATE GENERATOR """ & GeneratorName & """;"
                            myZeile.ExecuteNonQuery()
                            myZeile.CommandText = "SET GENERATOR """ & GeneratorName & """ TO 0;"
                            myZeile.ExecuteNonQuery()
                        End If

                        myZeile.CommandText = "SELECT COUNT(RDB$TRIGGER_NAME) FROM RDB$TRIGGERS WHERE (RDB$TRIGGER_NAME = @name)"
                        myZeile.Parameters.Add(New FbParameter("@name", TriggerName))
                        rc = CInt(myZeile.ExecuteScalar)
                        myZeile.Parameters.Clear()
                        If rc <= 0 Then
                            ' Trigger erstellen
                            myZeile.CommandText = "CREATE TRIGGER """ & TriggerName & """ FOR """ & _
                                table & """" & "" & "ACTIVE BEFORE INSERT POSITION 0" & "" & _
                                "AS BEGIN " & "if ((new.""" & column & """ is NULL) or (new.""" & column & """ = 0)) then " & _
                                "new.""" & column & """ = GEN_ID(""" & GeneratorName & """, 1);" & "END"
                            myZeile.ExecuteNonQuery()
                        End If

                    Catch ex As Threading.ThreadAbortException
                    Catch ex As Exception
                        statusMsg = ex.Message
                    Finally
                        GeneratorName = Nothing
                        TriggerName = Nothing
                        If myZeile IsNot Nothing Then
                            myZeile.Dispose()
                            myZeile = Nothing
                        End If
                    End Try

                    If Not statusMsg Is Nothing Then
                        DB_Logging("Protocol-Segment " & (slot + 1).ToString & ": " & "CreateAutoIncrementGeneratorFB()", statusMsg)
                        statusMsg = Nothing
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Maps a logical type to column text for one DBMS. Text widths outside 0 to 255 become 255,
    ''' e.g. 512 and -1 both give VARCHAR(255), while 0 stays VARCHAR(0). A DBMS or type without a
    ''' case returns an empty string.
    ''' </summary>
    Private Function GetTypeString(ByVal dbmsTyp As DBMS, ByVal datatype As DBDataTypes, ByVal columnSize As Integer) As String
        Dim confirmed_size As Integer = columnSize
        If confirmed_size < 0 OrElse confirmed_size > 255 Then
            confirmed_size = 255
        End If

        Select Case dbmsTyp
            Case DBMS.Firebird
                Select Case datatype
                    Case DBDataTypes.DB_Double
                        Return "DOUBLE PRECISION"
                    Case DBDataTypes.DB_Single
                        Return "FLOAT"
                    Case DBDataTypes.DB_Long
                        Return "INTEGER"
                    Case DBDataTypes.DB_Int16
                        Return "SMALLINT"
                    Case DBDataTypes.DB_Int32
                        Return "INTEGER"
                    Case DBDataTypes.DB_Byte
                        Return "SMALLINT"
                    Case DBDataTypes.DB_Text
                        Return "VARCHAR(" & confirmed_size.ToString & ")"
                    Case DBDataTypes.DB_Date
                        Return "DATE"
                    Case DBDataTypes.DB_Time
                        Return "TIME"
                    Case DBDataTypes.DB_DateTime
                        Return "TIMESTAMP"
                    ' For Firebird, an auto-increment column is a plain BIGINT NOT NULL column;
                    ' the trigger from CreateAutoIncrementGenerator_FB fills its value.
                    Case DBDataTypes.DB_AutoIncrement
                        Return "BIGINT NOT NULL"
                    Case DBDataTypes.DB_AutoIncrement_Primary
                        Return "BIGINT NOT NULL"
                End Select
            Case DBMS.Microsoft_SQL_Server
                Select Case datatype
                    Case DBDataTypes.DB_Double
                        Return "FLOAT"
                    Case DBDataTypes.DB_Single
                        Return "REAL"
                    Case DBDataTypes.DB_Long
                        Return "INT"
                    Case DBDataTypes.DB_Int16
                        Return "SMALLINT"
                    Case DBDataTypes.DB_Int32
                        Return "INT"
                    Case DBDataTypes.DB_Byte
                        Return "TINYINT"
                    Case DBDataTypes.DB_Text
                        Return "VARCHAR(" & confirmed_size.ToString & ")"
                    Case DBDataTypes.DB_Date
                        Return "DATETIME"
                    Case DBDataTypes.DB_Time
                        Return "DATETIME"
                    Case DBDataTypes.DB_DateTime
                        Return "DATETIME"
                    Case DBDataTypes.DB_AutoIncrement
                        ' Only the primary variant adds PRIMARY KEY for SQL Server. For MySQL both
                        ' variants give the same text, and CreateOrAlterTable adds the key.
                        Return "BIGINT IDENTITY(1,1)"
                    Case DBDataTypes.DB_AutoIncrement_Primary
                        Return "BIGINT IDENTITY(1,1) PRIMARY KEY"
                End Select
            Case DBMS.MySQL
                Select Case datatype
                    Case DBDataTypes.DB_Double
                        Return "DOUBLE"
                    Case DBDataTypes.DB_Single
                        Return "FLOAT"
                    Case DBDataTypes.DB_Long
                        Return "INT"
                    Case DBDataTypes.DB_Int16
                        Return "SMALLINT"
                    Case DBDataTypes.DB_Int32
                        Return "INT"
                    Case DBDataTypes.DB_Byte
                        Return "TINYINT UNSIGNED"
                    Case DBDataTypes.DB_Text
                        Return "VARCHAR(" & confirmed_size.ToString & ")"
                    Case DBDataTypes.DB_Date
                        Return "DATE"
                    Case DBDataTypes.DB_Time
                        Return "TIME"
                    Case DBDataTypes.DB_DateTime
                        Return "DATETIME"
                    Case DBDataTypes.DB_AutoIncrement
                        Return "BIGINT UNSIGNED NOT NULL AUTO_INCREMENT"
                    Case DBDataTypes.DB_AutoIncrement_Primary
                        Return "BIGINT UNSIGNED NOT NULL AUTO_INCREMENT"
                End Select
        End Select
        ' Reached for a DBMS or type without a case, and the column definition in the statement
        ' then has no type text.
        Return String.Empty
    End Function

    Public Sub LoadDBProtokollsegments()
        Dim Dateiname As String = Nothing
        Dim Inhalt As String = Nothing
        Dim parts() As String = Nothing
        Dim f_SET As FileStream = Nothing, buffer() As Byte = Nothing
        Try
            Dateiname = Path.Combine(m_ProjectFolder, "DBProtokoll")
            If File.Exists(Dateiname) Then
                f_SET = New FileStream(Dateiname, FileMode.Open, FileAccess.Read)
                If f_SET IsNot Nothing AndAlso f_SET.Length > 0 Then
                    ReDim buffer(CInt(f_SET.Length - 1L))
                    f_SET.Read(buffer, 0, buffer.Length)
                    ' Encoding.Unicode reads the bytes as UTF-16 little-endian, and the text is
                    ' split on carriage returns only.
                    Inhalt = System.Text.Encoding.Unicode.GetString(buffer, 0, buffer.Length)
                    parts = Inhalt.Split(Chr(13))
                    If Not parts Is Nothing AndAlso parts.Length > 0 Then
                        For i As Integer = 0 To parts.Length - 1
                            If Not parts(i) Is Nothing AndAlso parts(i) <> String.Empty Then
                                ' get Protokollsegment
                                Dim posDoppelpunkt As Integer
                                Dim ProtSegNr As Integer
                                posDoppelpunkt = parts(i).IndexOf(":")
                                ' posDoppelpunkt > 0 requires at least one digit before the colon. Lines
                                ' without a colon or with an empty number are skipped.
                                If posDoppelpunkt > 0 Then
                                    If Global.CALROZO.Global.IntegerTryParse(parts(i).Substring(0, posDoppelpunkt), ProtSegNr) Then
                                        ' Slot numbers are used as written, counting from 0, and
                                        ' must be below the array length of 16.
                                        If ProtSegNr >= 0 AndAlso ProtSegNr < Me.m_DBProtokollsegmente.Length Then
                                            If parts(i).Length > posDoppelpunkt + 1 Then
                                                Dim connKey As String = parts(i).Substring(posDoppelpunkt + 1).Trim
                                                If Not connKey Is Nothing AndAlso connKey <> String.Empty Then
                                                    If Projekt.DB_Connections IsNot Nothing AndAlso Projekt.DB_Connections.Count > 0 Then
                                                        For x As Integer = 0 To Projekt.DB_Connections.Count - 1
                                                            If Projekt.DB_Connections(x) IsNot Nothing Then
                                                                ' The first connection whose name matches is used.
                                                                If String.Compare(connKey, Projekt.DB_Connections(x).Name, True) = 0 Then
                                                                    Me.m_DBProtokollsegmente(ProtSegNr) = Projekt.DB_Connections(x)
                                                                    Exit For
                                                                End If
                                                            End If
                                                        Next
                                                    End If
                                                End If
                                                connKey = Nothing
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        Next
                    End If
                End If
            End If
        Catch ex As Exception
            ' A read error is shown to the user in a message box instead of being thrown.
            MsgBox(ex.Message, MsgBoxStyle.Exclamation)
        Finally
            Dateiname = Nothing
            Inhalt = Nothing
            parts = Nothing
            buffer = Nothing
            If Not f_SET Is Nothing Then
                f_SET.Close()
                f_SET = Nothing
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Error text and number per slot. The arrays have 17 entries, indexes 0 to 16, while slots use
    ''' 0 to 15, and the constructor fills all 17.
    ''' </summary>
    Private p_GetLastError(16) As String
    Public Property GetLastSQLError(ByVal index As Integer) As String
        Get
            Return p_GetLastError(index)
        End Get
        Set(ByVal value As String)
            p_GetLastError(index) = value
        End Set
    End Property

    Private p_GetLastErrorNR(16) As Integer
    Public Property GetLastSQLErrorNR(ByVal index As Integer) As Integer
        Get
            Return p_GetLastErrorNR(index)
        End Get
        Set(ByVal value As Integer)
            p_GetLastErrorNR(index) = value
        End Set
    End Property
#End Region

#Region "Printing"
    ''' <summary>
    ''' Text handed to Drucken_per_thread. Every ProtokollierenDrucker call that takes the thread
    ''' path overwrites it, and the thread reads the field when it runs.
    ''' </summary>
    Private DruckInhalt As String

    Private Function ProtokollierungDrucker_RAW(ByVal Druckername As String, ByVal Slot As Integer) As Boolean
        Try
            ' Sammeldruckpuffer
            Dim Temp As String = ""

            ' Abfragen aller Druckelemente
            For FC As Integer = 0 To Me.Bilder(Slot).Felder.Length - 1
                Dim feld As Control = Me.Bilder(Slot).Felder(FC)
                If Not feld Is Nothing Then

                    If TypeOf feld Is CDezimal Then
                        Dim myD As CDezimal = CType(feld, CDezimal)
                        myD.Aktualisieren()
                        Temp &= myD.Anzeige.ToString
                        myD = Nothing
                    ElseIf TypeOf feld Is CSchalter And Not TypeOf feld Is CMenü Then
                        Dim myS As CSchalter = CType(feld, CSchalter)
                        myS.Aktualisieren()
                        If myS.AlsSymbol Then
                            Temp &= myS.PVWert.ToString
                        Else
                            Temp &= myS.Text
                        End If
                        myS = Nothing
                    ElseIf TypeOf feld Is CMeldetext Then
                        Dim myF As CMeldetext = CType(feld, CMeldetext)
                        myF.Aktualisieren()
                        Temp &= myF.Meldung
                        myF = Nothing
                    ElseIf TypeOf feld Is CASCIIZeichenkette Then
                        Dim myD As CASCIIZeichenkette = CType(feld, CASCIIZeichenkette)
                        myD.Aktualisieren()
                        Temp &= myD.Text
                        myD = Nothing
                    ElseIf TypeOf feld Is CDatum Then
                        Dim myD As CDatum = CType(feld, CDatum)
                        myD.Aktualisieren()
                        Temp &= myD.Text
                        myD = Nothing
                    ElseIf TypeOf feld Is CZeit Then
                        Dim myZ As CZeit = CType(feld, CZeit)
                        myZ.Aktualisieren()
                        Temp &= myZ.Text
                        myZ = Nothing
                    ElseIf TypeOf feld Is CProFormat Then

                        Dim PF1 As CProFormat = CType(feld, CProFormat)
                        PF1.MyDate = Me.m_MyDate
                        ' Formatting markers only flip the shared Fett, Unterstrichen and Kursiv
                        ' fields. Configuration markers such as @DRUCKER= or @PSIZE= are skipped,
                        ' and every other format string is printed as its output text.
                        Select Case UCase(PF1.Zeichenkette.ToUpper)
                            Case "@DB_DATE", "@DB_TIME", "@DBAUTO_INCREMENT", "@DBAUTO_INCREMENT_PRIMARY"
                                ' DB date fields
                            Case "@FETT"

                                Fett = True

                            Case "@NFETT"

                                Fett = False

                            Case "@UNTER"

                                Unterstrichen = True

                            Case "@NUNTER"

                                Unterstrichen = False

                            Case "@KURSIV"

                                Kursiv = True

                            Case "@NKURSIV"

                                Kursiv = False


                            Case "@ZEILE", "@ROW"

                                Temp &= (ChrW(10))

                                ModAPIWrapper.WriteRaw(Druckername, Temp)
                                Temp = ""

                            Case "@SEITE", "@PAGE"

                                ModAPIWrapper.WriteRaw(Druckername, ChrW(12))
                                Temp = ""

                            Case Else
                                Dim skip As Boolean = False

                                If InStr(1, PF1.Zeichenkette.ToUpper, "@DRUCKER=") > 0 Then
                                    skip = True
                                End If
                                If InStr(1, PF1.Zeichenkette.ToUpper, "@PRINTER=") > 0 Then
                                    skip = True
                                End If

                                If InStr(1, PF1.Zeichenkette.ToUpper, "@PSIZE=") > 0 Then
                                    skip = True
                                End If
                                If InStr(1, PF1.Zeichenkette.ToUpper, "@PHIGHT=") > 0 Then
                                    skip = True
                                End If
                                If InStr(1, PF1.Zeichenkette.ToUpper, "@PHOEHE=") > 0 Then
                                    skip = True
                                End If
                                If InStr(1, PF1.Zeichenkette.ToUpper, "@P_WIDTH=") > 0 Then
                                    skip = True
                                End If
                                If InStr(1, PF1.Zeichenkette.ToUpper, "@P_BREITE=") > 0 Then
                                    skip = True
                                End If
                                If InStr(1, PF1.Zeichenkette.ToUpper, "@ZEILENANZ") > 0 Then
                                    skip = True
                                End If

                                ' These three markers are matched against the original string, so
                                ' only their upper-case spelling is skipped.
                                If InStr(1, PF1.Zeichenkette, "@FN=") > 0 Then
                                    skip = True
                                End If
                                If InStr(1, PF1.Zeichenkette, "@FONT=") > 0 Then
                                    skip = True
                                End If

                                If InStr(1, PF1.Zeichenkette, "@FSIZE=") > 0 Then
                                    skip = True
                                End If

                                If Not skip Then
                                    Temp &= PF1.ZeichenketteAusgeben.ToString
                                End If
                        End Select
                        PF1 = Nothing

                    End If
                End If
            Next

            Return True

        Catch ex As Exception

            MsgBox("printing error to " & Druckername & vbNewLine & vbNewLine & _
                    ex.ToString)
            Return False
        Finally
        End Try

    End Function

    Private Function GetPrintername(ByVal slot As Integer) As String
        GetPrintername = ""
        For Each feld As Control In Me.Bilder(slot).Felder
            If TypeOf feld Is CProFormat Then
                Dim PF1 As CProFormat = CType(feld, CProFormat)
                Dim T1 As String
                T1 = PF1.Zeichenkette.ToUpper
                If InStr(1, T1, "@DRUCKER=") > 0 Then
                    GetPrintername = Right(T1, T1.Length - 9).Trim
                End If
                If InStr(1, PF1.Zeichenkette, "@PRINTER=") > 0 Then
                    GetPrintername = Right(T1, T1.Length - 9).Trim
                End If
                If GetPrintername.Length > 0 Then
                    If Left(GetPrintername.ToUpper, 3) = "LPT" Then Return GetPrintername
                End If
            End If
        Next
        Return ""
    End Function

    ''' <summary>
    ''' Runs the same scan as GetPrintername but only reports whether an LPT name is found.
    ''' SteuerwortPrüfen uses it to choose the raw printer path.
    ''' </summary>
    Private Function IsPrinter_LPT(ByVal slot As Integer) As Boolean
        IsPrinter_LPT = False
        Dim LptPrinter As String = ""
        For Each feld As Control In Me.Bilder(slot).Felder
            If TypeOf feld Is CProFormat Then
                Dim PF1 As CProFormat = CType(feld, CProFormat)
                Dim T1 As String
                T1 = PF1.Zeichenkette.ToUpper
                If InStr(1, T1, "@DRUCKER=") > 0 Then
                    LptPrinter = Right(T1, T1.Length - 9).Trim
                End If
                If InStr(1, PF1.Zeichenkette, "@PRINTER=") > 0 Then
                    LptPrinter = Right(T1, T1.Length - 9).Trim
                End If
                If LptPrinter.Length > 0 Then
                    If Left(LptPrinter.ToUpper, 3) = "LPT" Then
                        IsPrinter_LPT = True
                        Exit For
                    End If
                End If
            End If
        Next
    End Function
#End Region

#Region "ProtokollFunktionen"
    ''' <summary>
    ''' Appends one line, or several lines joined by CRLF, to the slot's CSV file. A new or empty
    ''' file first gets a header line from HoleFeldnamen. Example: slot 2 named Ofen writes to
    ''' Protok6 &amp; "Ofen_S03.CSV", and without a name GetFilenameNow() supplies the base. The
    ''' write is skipped when CheckFreeSpace fails, and exceptions are rethrown to the caller.
    ''' </summary>
    Private Sub SchreibeCSV(ByVal Zeichenkette As String, ByVal Slot As Integer)
        Dim Dateiname As String
        Dim i As Integer
        Dim Len_KA As Byte()

        Try
            If Not Projekt.ProtokollNamen(Slot + 1) = "" Then
                Dateiname = Projekt.Protok6 & Projekt.ProtokollNamen(Slot + 1) & "_S" & Format(Slot + 1, "00") & ".CSV"
            Else
                Dateiname = Projekt.Protok6 & GetFilenameNow() & (Slot + 1).ToString() & ".CSV"
            End If
            ' Exit Try jumps to the Finally block, which still closes the stream.
            If Not CheckFreeSpace("LOW Diskpace during writing CSV", Dateiname, ModGlobal.MinFreeSpace) Then
                Exit Try
            End If

            If Not File.Exists(Dateiname) Then

                ' Erstellen der Datei
                If Not m_fsProto Is Nothing Then
                    m_fsProto.Close()
                End If
                m_fsProto = New FileStream(Dateiname, FileMode.CreateNew, FileAccess.Write, FileShare.ReadWrite)
                ' Eintragen der Feldnamen
                Len_KA = System.Text.Encoding.Default.GetBytes(HoleFeldnamen(Slot) & ChrW(13) & ChrW(10))
                m_fsProto.Write(Len_KA, 0, Len_KA.Length)
                m_fsProto.Flush()

            Else
                ' öffnen der Datei zum schreiben
                m_fsProto = File.Open(Dateiname, FileMode.Append, FileAccess.Write, FileShare.ReadWrite)
                ' An existing but empty file also gets the header line, so every CSV file starts
                ' with the field names.
                If m_fsProto.Length = 0 Then
                    Len_KA = System.Text.Encoding.Default.GetBytes(HoleFeldnamen(Slot) & ChrW(13) & ChrW(10))
                    m_fsProto.Write(Len_KA, 0, Len_KA.Length)
                    m_fsProto.Flush()
                End If


            End If
            ' Bit Slot of Protok5(5) turns signing on; slot 3 tests the mask 2^3 = 8. The result
            ' is stored in the global PROT_SignedData.
            If ModGlobal.Projekt.Protok5(5) And CInt(Math.Pow(2, Slot)) Then
                ModGlobal.PROT_SignedData = True
            Else
                ModGlobal.PROT_SignedData = False
            End If
            If PROT_SignedData Then
                Dim DAI As New System.IO.FileInfo(Dateiname)
                ' SignData receives the file size modulo 32567, measured before this line is
                ' written. Example: a 40000-byte file gives 7433.
                i = CInt(DAI.Length Mod 32567)
                Zeichenkette = SignData(Zeichenkette, i)
            End If

            ' Encoding.Default writes in the system's ANSI code page.
            Len_KA = System.Text.Encoding.Default.GetBytes(Zeichenkette & ChrW(13) & ChrW(10))
            m_fsProto.Write(Len_KA, 0, Len_KA.Length)
        Catch ex As System.Security.SecurityException
            Throw
        Catch ex As Exception
            Throw
        Finally
            Try
                Dim dateiLaenge As Integer = CInt(m_fsProto.Length)
                If Not m_fsProto Is Nothing Then
                    m_fsProto.Close()
                End If
                ' A file still empty after the write attempt is deleted, so a failed first write
                ' leaves no empty file behind.
                If dateiLaenge = 0 Then File.Delete(m_fsProto.Name)
            Catch ex2 As Exception
            End Try

        End Try

    End Sub

    ''' <summary>
    ''' Builds the CSV header line with one name per CSteuerelement or CProFormat field, in Felder
    ''' order, joined by the separator. A field without a name is written as ViNr_ plus Feldnummer +
    ''' 1, e.g. Feldnummer 4 gives ViNr_5. Other controls are marked ERROR internally and left out,
    ''' and the trailing separator is removed.
    ''' </summary>
    Private Function HoleFeldnamen(ByVal Slot As Integer) As String
        Dim Name As String, i As Integer
        Dim PF1 As CProFormat
        Dim ST1 As CSteuerelement
        HoleFeldnamen = ""
        Name = ""
        For Each feld As Control In Me.Bilder(Slot).Felder

            Try
                If TypeOf feld Is CSteuerelement Then
                    ST1 = CType(feld, CSteuerelement)
                    Name = ST1.Feldname
                    i = ST1.Feldnummer
                ElseIf TypeOf feld Is CProFormat Then
                    PF1 = CType(feld, CProFormat)
                    Name = PF1.Feldname
                    i = PF1.Feldnummer
                Else
                    Name = "ERROR"
                End If
                If Name.Length = 0 Then
                    HoleFeldnamen &= "ViNr_" & (i + 1).ToString & Me.m_chrCSVTrennzeichen
                Else
                    If Not Name = "ERROR" Then
                        HoleFeldnamen &= Name & Me.m_chrCSVTrennzeichen
                    End If
                End If
            Catch ex As Exception
                ' An error on one field is shown to the user, and the loop continues with the next
                ' field.
                MsgBox("???" & ChrW(13) & ChrW(10) & ex.ToString)
            End Try
        Next
        If Right(HoleFeldnamen, 1) = Me.m_chrCSVTrennzeichen Then
            HoleFeldnamen = Left(HoleFeldnamen, Len(HoleFeldnamen) - 1)
        End If
    End Function

    ''' <summary>
    ''' Calls VDF_Aufgefrischt_Reset for every address in the image, so
    ''' Protokollbild_Sind_alle_VDF_aufgefrischt can later tell when all of them have been refreshed
    ''' again. Fields with BitAnzahl 0 have no address and are skipped.
    ''' </summary>
    Private Sub Protokollbild_VDF_auffrischen(ByVal Slot As Integer)
        If Me.Bilder(Slot) Is Nothing Then Return

        ' Steht in den einzelnen feldern nach abprüfung des Types
        For Each feld As Control In Me.Bilder(Slot).Felder
            If Not feld Is Nothing Then
                'Vom Typ CSteuerelement
                If TypeOf feld Is CSteuerelement Then

                    ' Liegt ein Adresse vor ?
                    If CType(feld, CSteuerelement).PVADResse.BitAnzahl > 0 Then
                        VDF_Aufgefrischt_Reset(CType(feld, CSteuerelement).PVADResse.GR, _
                                               CType(feld, CSteuerelement).PVADResse.PV)
                    End If
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Returns False at the first address not yet refreshed. It also returns False when the slot
    ''' has no image, because Exit Function returns the default value. An image without addresses
    ''' counts as refreshed.
    ''' </summary>
    Private Function Protokollbild_Sind_alle_VDF_aufgefrischt(ByVal Slot As Integer) As Boolean
        Dim i1 As Integer, j1 As Integer
        If Me.Bilder(Slot) Is Nothing Then Exit Function

        ' Steht in den einzelnen feldern nach abprüfung des Types
        For Each feld As Control In Me.Bilder(Slot).Felder
            If Not feld Is Nothing Then
                ' Vom Typ CSteuerelement
                If TypeOf feld Is CSteuerelement Then
                    ' Liegt ein Adresse vor ?
                    If CType(feld, CSteuerelement).PVADResse.BitAnzahl > 0 Then

                        i1 = CType(feld, CSteuerelement).PVADResse.GR
                        j1 = CType(feld, CSteuerelement).PVADResse.PV
                        If VDF_Aufgefrischt_Status(i1, j1) = False Then Return False
                    End If
                End If
            End If
        Next
        Return True
    End Function

#End Region

#Region "Verarbeitung"
    ''' <summary>
    ''' Writes one line of all field texts, each followed by a space, to a file in Protok6 encoded
    ''' as code page 1252. The file name is ProtokollNamen(slot + 1) with the extension .P plus the
    ''' 0-based slot, e.g. Ofen.P2 for slot 2. Without a name, the base is day, month and year in
    ''' two digits each, so a new file starts every day. P-blocks contribute only the VDF value at
    ''' their first address. Returns False on any error.
    ''' </summary>
    Private Function ProtokollierenASCII(ByVal Slot As Integer) As Boolean
        Dim Temp As String = ""
        Dim PD_Anz As Integer = 0
        Dim Temp1 As Integer = 0
        Dim PVAL As New ArrayList 'Als Protokollpersuched reservierter Speicherplatz
        Dim PuQu As String = ""


        Try
            ' Abfragen aller Druckelemente
            For Each feld As Control In Me.m_Bilder(Slot).Felder
                If Not feld Is Nothing Then
                    Dim Temp_PuQu As String = ""
                    Dim Temp_Wert As String = ""
                    Dim FT As String = ";"

                    If TypeOf feld Is CDezimal Then
                        Dim myD As CDezimal = CType(feld, CDezimal)
                        myD.Aktualisieren()
                        Temp_Wert = myD.AnzeigeProtokoll
                    ElseIf TypeOf feld Is CProFormat Then
                        Dim myPF As CProFormat = CType(feld, CProFormat)
                        myPF.MyDate = Me.m_MyDate
                        Temp_Wert = myPF.ZeichenketteAusgeben
                    ElseIf TypeOf feld Is CSchalter And Not TypeOf feld Is CMenü Then
                        Dim myS As CSchalter = CType(feld, CSchalter)
                        myS.Aktualisieren()
                        If myS.AlsSymbol Then
                            Temp_Wert = myS.PVWert.ToString
                        Else
                            Temp_Wert = myS.Text
                        End If
                    ElseIf TypeOf feld Is CMeldetext Then
                        Dim myF As CMeldetext = CType(feld, CMeldetext)
                        myF.Aktualisieren()
                        Temp_Wert = myF.Meldung
                    ElseIf TypeOf feld Is CASCIIZeichenkette Then
                        Dim myD As CASCIIZeichenkette = CType(feld, CASCIIZeichenkette)
                        myD.Aktualisieren()
                        Temp_Wert = myD.TextProtokoll
                    ElseIf TypeOf feld Is CDatum Then
                        Dim myD As CDatum = CType(feld, CDatum)
                        myD.Aktualisieren()
                        Temp_Wert = myD.Text
                    ElseIf TypeOf feld Is CZeit Then
                        Dim myZ As CZeit = CType(feld, CZeit)
                        myZ.Aktualisieren()
                        Temp_Wert = myZ.Text
                    ElseIf TypeOf feld Is cProtokollBlock Then
                        Dim myZ As cProtokollBlock = CType(feld, cProtokollBlock)
                        Dim temp_anzahl As Integer = 0
                        ' Anzahl der Elemente Bestimmen
                        temp_anzahl = CInt(myZ.PVADResse.BitAnzahl / 16)
                        ' Bildung des PD Wertes

                        ' groesstes PD bestimmen
                        If temp_anzahl > PD_Anz Then
                            PD_Anz = temp_anzahl
                        End If

                        ' Position aufzeichnen
                        PVAL.Add(myZ.PVADResse)
                        FT = "P" & PVAL.Count.ToString & ";"

                        Temp_Wert = CStr(VDF(myZ.PVADResse.GR, myZ.PVADResse.PV).Wert)
                    End If

                    ' Dateiname bestimmen
                    Temp = Temp & Temp_Wert & " "
                    PuQu = PuQu & FT

                End If
            Next
            Try

                Dim Temp4 As String = ""
                ' Right("00" & n, 2) pads each part to two digits and keeps only the last two
                ' digits of the year.
                Temp4 = Temp4 & Right("00" & System.DateTime.Now.Day.ToString, 2)
                Temp4 = Temp4 & "_" & Right("00" & System.DateTime.Now.Month.ToString, 2)
                Temp4 = Temp4 & "_" & Right("00" & System.DateTime.Now.Year.ToString, 2)
                Temp4 = Temp4 & ".P" & CStr(Slot)
                Dim StrPath As String
                If Not ModGlobal.Projekt.ProtokollNamen(Slot + 1) = "" Then
                    StrPath = Projekt.Protok6 & Projekt.ProtokollNamen(Slot + 1) & ".P" & CStr(Slot)
                Else
                    StrPath = Projekt.Protok6 & Temp4
                End If

                ' An existing file is appended to, and FileShare.ReadWrite lets other readers open
                ' the file while it is being written.
                If Not File.Exists(StrPath) Then
                    If Not Me.m_fsProto Is Nothing Then
                        Me.m_fsProto.Close()
                    End If
                    m_fsProto = New FileStream(StrPath, FileMode.CreateNew, FileAccess.Write, FileShare.ReadWrite)
                Else
                    Me.m_fsProto = File.Open(StrPath, FileMode.Append, FileAccess.Write, FileShare.ReadWrite)
                End If

                Dim Len_KA As Byte() = System.Text.Encoding.GetEncoding(1252).GetBytes(Temp & ChrW(13) & ChrW(10))
                Me.m_fsProto.Write(Len_KA, 0, Len_KA.Length)
                If Not Me.m_fsProto Is Nothing Then
                    Me.m_fsProto.Close()
                End If
                Return True
            Catch ex As Exception
                If Not Me.m_fsProto Is Nothing Then
                    Me.m_fsProto.Close()
                End If
                Return False
            Finally


            End Try
        Catch ex As Exception
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Builds the same space-separated line as the ASCII writer and prints it. A port other than
    ''' empty, 0, 90 or 91 gets the trimmed line through DruckeZeile. Otherwise the text goes to
    ''' Drucken_per_thread, which prints to the default printer's port. Returns False only when an
    ''' exception is thrown.
    ''' </summary>
    Private Function ProtokollierenDrucker(ByVal Slot As Integer) As Boolean
        Dim Temp As String = ""
        Dim PD_Anz As Integer = 0
        Dim Temp1 As Integer = 0
        Dim PVAL As New ArrayList 'Als Protokollpersuched reservierter Speicherplatz
        Dim PuQu As String = ""


        Try
            ' Abfragen aller Druckelemente
            For Each feld As Control In Me.m_Bilder(Slot).Felder
                If Not feld Is Nothing Then
                    Dim Temp_PuQu As String = ""
                    Dim Temp_Wert As String = ""
                    Dim FT As String = ";"

                    If TypeOf feld Is CDezimal Then
                        Dim myD As CDezimal = CType(feld, CDezimal)
                        myD.Aktualisieren()
                        Temp_Wert = myD.AnzeigeProtokoll
                    ElseIf TypeOf feld Is CProFormat Then
                        Dim myPF As CProFormat = CType(feld, CProFormat)
                        myPF.MyDate = Me.m_MyDate
                        Temp_Wert = myPF.ZeichenketteAusgeben
                    ElseIf TypeOf feld Is CSchalter And Not TypeOf feld Is CMenü Then
                        Dim myS As CSchalter = CType(feld, CSchalter)
                        myS.Aktualisieren()
                        If myS.AlsSymbol Then
                            Temp_Wert = myS.PVWert.ToString
                        Else
                            Temp_Wert = myS.Text
                        End If
                    ElseIf TypeOf feld Is CMeldetext Then
                        Dim myF As CMeldetext = CType(feld, CMeldetext)
                        myF.Aktualisieren()
                        Temp_Wert = myF.Meldung
                    ElseIf TypeOf feld Is CASCIIZeichenkette Then
                        Dim myD As CASCIIZeichenkette = CType(feld, CASCIIZeichenkette)
                        myD.Aktualisieren()
                        Temp_Wert = myD.TextProtokoll
                    ElseIf TypeOf feld Is CDatum Then
                        Dim myD As CDatum = CType(feld, CDatum)
                        myD.Aktualisieren()
                        Temp_Wert = myD.Text
                    ElseIf TypeOf feld Is CZeit Then
                        Dim myZ As CZeit = CType(feld, CZeit)
                        myZ.Aktualisieren()
                        Temp_Wert = myZ.Text
                    ElseIf TypeOf feld Is cProtokollBlock Then
                        Dim myZ As cProtokollBlock = CType(feld, cProtokollBlock)
                        Dim temp_anzahl As Integer = 0
                        ' Anzahl der Elemente Bestimmen
                        temp_anzahl = CInt(myZ.PVADResse.BitAnzahl / 16)
                        ' Bildung des PD Wertes

                        ' groesstes PD bestimmen
                        If temp_anzahl > PD_Anz Then
                            PD_Anz = temp_anzahl
                        End If

                        ' Position aufzeichnen
                        PVAL.Add(myZ.PVADResse)
                        FT = "P" & PVAL.Count.ToString & ";"

                        Temp_Wert = CStr(VDF(myZ.PVADResse.GR, myZ.PVADResse.PV).Wert)
                    End If

                    ' Drucker-String bilden
                    Temp = Temp & Temp_Wert & " "
                    PuQu = PuQu & FT

                End If
            Next
            ' Repeats the caller's Protok5(2) test for this slot, with 2 ^ Slot as the bit mask,
            ' e.g. slot 4 gives 16.
            If (Projekt.Protok5(2) And 2 ^ Slot) Then
                If Not ProtokollierungPort = "" And Not ProtokollierungPort = "0" And Not ProtokollierungPort = "90" And _
                    Not ProtokollierungPort = "91" Then
                    DruckeZeile(RTrim$(Temp), ProtokollierungPort)
                Else
                    DruckInhalt = Temp

                    ' The thread runs at lowest priority, and this method returns without waiting
                    ' for the print to finish.
                    Dim myProc As New System.Threading.Thread(AddressOf Drucken_per_thread)
                    myProc.Priority = Threading.ThreadPriority.Lowest
                    myProc.Start()

                End If

            End If
            Return True
        Catch ex As Exception
            Return False
        End Try

    End Function

    Private Function ProtokollierenCSV(ByVal Slot As Integer) As Boolean
        Dim Temp As String = ""
        Dim PD_Anz As Integer = 0
        Dim Temp1 As Integer = 0
        Dim PVAL As New ArrayList 'Als Protokollpersuched reservierter Speicherplatz
        Dim PuQu As String = ""

        Try
            Dim PuQu_flag As Boolean = True

            ' Abfragen aller Druckelemente

            If Me.Bilder(Slot) Is Nothing Then Return False

            For Each feld As Control In Me.Bilder(Slot).Felder
                If Not feld Is Nothing Then
                    Dim Temp_Wert As String = ""
                    Dim FT As String = ";"

                    ' Wert generieren
                    If TypeOf feld Is CDezimal Then
                        Dim myD As CDezimal = CType(feld, CDezimal)
                        myD.Aktualisieren()
                        ' Every value carries its trailing separator, so the line is complete by
                        ' plain concatenation, and the last separator is cut off below.
                        Temp_Wert = myD.Anzeige & Me.m_chrCSVTrennzeichen
                    ElseIf TypeOf feld Is CProFormat Then
                        Dim myPF As CProFormat = CType(feld, CProFormat)
                        myPF.MyDate = Me.m_MyDate
                        Temp_Wert = myPF.ZeichenketteAusgeben & Me.m_chrCSVTrennzeichen
                    ElseIf TypeOf feld Is CSchalter And Not TypeOf feld Is CMenü Then
                        Dim myS As CSchalter = CType(feld, CSchalter)
                        myS.Aktualisieren()
                        If myS.AlsSymbol Then
                            Temp_Wert = myS.PVWert.ToString & Me.m_chrCSVTrennzeichen
                        Else
                            Temp_Wert = myS.Text & Me.m_chrCSVTrennzeichen
                        End If
                    ElseIf TypeOf feld Is CMeldetext Then
                        Dim myF As CMeldetext = CType(feld, CMeldetext)
                        myF.Aktualisieren()
                        Temp_Wert = myF.Meldung & Me.m_chrCSVTrennzeichen
                    ElseIf TypeOf feld Is CASCIIZeichenkette Then
                        Dim myD As CASCIIZeichenkette = CType(feld, CASCIIZeichenkette)
                        myD.Aktualisieren()
                        Temp_Wert = myD.Text & Me.m_chrCSVTrennzeichen
                    ElseIf TypeOf feld Is CDatum Then
                        Dim myDT As CDatum = CType(feld, CDatum)
                        myDT.Aktualisieren()
                        Temp_Wert = myDT.Text & Me.m_chrCSVTrennzeichen
                    ElseIf TypeOf feld Is CZeit Then
                        Dim myZe As CZeit = CType(feld, CZeit)
                        myZe.Aktualisieren()
                        Temp_Wert = myZe.Text & Me.m_chrCSVTrennzeichen
                    ElseIf TypeOf feld Is cProtokollBlock Then
                        Dim myPB As cProtokollBlock = CType(feld, cProtokollBlock)

                        ' Position aufzeichnen
                        PVAL.Add(myPB.PVADResse)

                        FT = "P" & PVAL.Count.ToString & Me.m_chrCSVTrennzeichen

                        Dim temp_anzahl As Integer = 0

                        ' Anzahl der Elemente Bestimmen
                        temp_anzahl = CInt(myPB.PVADResse.BitAnzahl / 16)
                        ' Bildung des PD Wertes

                        ' groesstes PD bestimmen
                        If temp_anzahl > PD_Anz Then
                            PD_Anz = temp_anzahl
                        End If

                        ' Wert generieren
                        Dim BlockAdress As String = Format(myPB.PVADResse.GR, "000") & Format(myPB.PVADResse.PV, "000")
                        Dim _ht As ModGlobal.ht_ARRAY_Content_Structure

                        ' The cached arrays in ht_ARRAY supply element 0 for the first line.
                        ' Without a cache entry only the separator is written, which gives an
                        ' empty cell. Types outside the listed groups read the VDF value directly.
                        Select Case VDF(myPB.PVADResse.GR, myPB.PVADResse.PV).VariablenTyp
                            Case 8, 9, 12, 13, 14 ' Integer
                                If ht_ARRAY.ContainsKey(BlockAdress) Then
                                    _ht = CType(ht_ARRAY(BlockAdress), ht_ARRAY_Content_Structure)
                                    Temp_Wert = _ht.INT_ARRAY(0).ToString
                                End If
                                Temp_Wert &= Me.m_chrCSVTrennzeichen
                                ' The line count grows to VDF Anzahl + 1 when that exceeds
                                ' BitAnzahl / 16, e.g. Anzahl 9 gives 10 lines.
                                temp_anzahl = VDF(myPB.PVADResse.GR, myPB.PVADResse.PV).Anzahl + 1
                                If temp_anzahl > PD_Anz Then
                                    PD_Anz = temp_anzahl
                                End If
                            Case 15, 18 ' Single/Double
                                If ht_ARRAY.ContainsKey(BlockAdress) Then
                                    _ht = CType(ht_ARRAY(BlockAdress), ht_ARRAY_Content_Structure)
                                    Temp_Wert = _ht.DOUBLE_ARRAY(0).ToString
                                End If
                                Temp_Wert &= Me.m_chrCSVTrennzeichen
                                temp_anzahl = VDF(myPB.PVADResse.GR, myPB.PVADResse.PV).Anzahl + 1
                                If temp_anzahl > PD_Anz Then
                                    PD_Anz = temp_anzahl
                                End If
                            Case 17 ' long
                                If ht_ARRAY.ContainsKey(BlockAdress) Then
                                    _ht = CType(ht_ARRAY(BlockAdress), ht_ARRAY_Content_Structure)
                                    Temp_Wert = _ht.INT64_ARRAY(0).ToString
                                End If
                                Temp_Wert &= Me.m_chrCSVTrennzeichen
                                temp_anzahl = VDF(myPB.PVADResse.GR, myPB.PVADResse.PV).Anzahl + 1
                                If temp_anzahl > PD_Anz Then
                                    PD_Anz = temp_anzahl
                                End If
                            Case 16 ' String/Time
                                If ht_ARRAY.ContainsKey(BlockAdress) Then
                                    _ht = CType(ht_ARRAY(BlockAdress), ht_ARRAY_Content_Structure)
                                    Temp_Wert = _ht.STRING_Array(0).ToString
                                End If
                                Temp_Wert &= Me.m_chrCSVTrennzeichen
                                temp_anzahl = VDF(myPB.PVADResse.GR, myPB.PVADResse.PV).Anzahl + 1
                                If temp_anzahl > PD_Anz Then
                                    PD_Anz = temp_anzahl
                                End If
                            Case Else ' Integer
                                Temp_Wert = VDF(myPB.PVADResse.GR, myPB.PVADResse.PV).Wert.ToString & Me.m_chrCSVTrennzeichen
                        End Select
                    End If

                    ' PuQu aufzeichnen
                    If PuQu_flag Then
                        ' PuQu_flag is always True here, so the template keeps the values of
                        ' normal fields and holds placeholders only for blocks. Example: the
                        ' fields time, block, block give "12:00,P1,P2,".
                        If FT.Length = 1 Then
                            PuQu &= Temp_Wert
                        Else
                            PuQu &= FT
                        End If
                    Else
                        PuQu &= FT
                    End If

                    ' CSV-Zeile bilden
                    Temp = Temp & Temp_Wert
                End If
            Next

            ' Fügt ein Blank ein zum Trennen in der Tableat wird spaeter wieder entfernt.
            Temp = " " & Temp.Substring(0, Temp.Length - 1)
            ' Only the first line gets the leading blank and loses its trailing separator. An
            ' image with no loggable fields makes the Substring above throw, so nothing is written
            ' and False is returned.
            Me.SchreibeCSV(Temp, Slot)

            ' Extra lines are needed only when some block has more than one element.
            If PD_Anz > 1 Then
                ' Schreibt die weiteren Werte der P-Blöcke zeilenweise in die Datei

                Dim Temp3 As Integer

                Dim sb As New System.Text.StringBuilder
                ' Falls mehr als ein Wert verfügbar
                For Dim_PD As Integer = 1 To PD_Anz - 1

                    ' Each extra line starts from the template, and P1, P2 and so on are replaced
                    ' in PVAL order, each only at its first occurrence. Example: for block values
                    ' 7 and 9, "12:00,P1,P2," becomes "12:00,7,9,".
                    Temp = PuQu
                    Temp3 = 0
                    For Each d As Object In PVAL
                        Dim PD1 As PVADR = CType(d, PVADR)
                        Dim PD2 As String = "", PD3 As String = Format(PD1.GR, "000") & Format(PD1.PV, "000")

                        Select Case VDF(PD1.GR, PD1.PV).VariablenTyp


                            Case 8, 9, 12, 13, 14 ' Integer
                                If ht_ARRAY.ContainsKey(PD3) Then
                                    Dim _ht As ht_ARRAY_Content_Structure = CType(ht_ARRAY(PD3), ht_ARRAY_Content_Structure)
                                    ' An index past the cached array writes 0, or an empty string
                                    ' for text blocks, and a missing cache entry leaves the cell
                                    ' empty.
                                    If Dim_PD >= 0 And Dim_PD < _ht.INT_ARRAY.Length Then
                                        PD2 = _ht.INT_ARRAY(Dim_PD).ToString
                                    Else
                                        PD2 = "0"
                                    End If
                                End If


                            Case 15, 18 ' Single/Double
                                If ht_ARRAY.ContainsKey(PD3) Then
                                    Dim _ht As ht_ARRAY_Content_Structure = CType(ht_ARRAY(PD3), ht_ARRAY_Content_Structure)
                                    If Dim_PD >= 0 And Dim_PD < _ht.DOUBLE_ARRAY.Length Then
                                        PD2 = _ht.DOUBLE_ARRAY(Dim_PD).ToString
                                    Else
                                        PD2 = "0"
                                    End If
                                End If

                            Case 17 ' Long
                                If ht_ARRAY.ContainsKey(PD3) Then
                                    Dim _ht As ht_ARRAY_Content_Structure = CType(ht_ARRAY(PD3), ht_ARRAY_Content_Structure)
                                    If Dim_PD >= 0 And Dim_PD < _ht.INT64_ARRAY.Length Then
                                        PD2 = _ht.INT64_ARRAY(Dim_PD).ToString
                                    Else
                                        PD2 = "0"
                                    End If
                                End If

                                ' Textfelder
                            Case 16 ' String/Time
                                If ht_ARRAY.ContainsKey(PD3) Then
                                    Dim _ht As ht_ARRAY_Content_Structure = CType(ht_ARRAY(PD3), ht_ARRAY_Content_Structure)
                                    If Dim_PD >= 0 And Dim_PD < _ht.STRING_Array.Length Then
                                        PD2 = _ht.STRING_Array(Dim_PD)
                                    Else
                                        PD2 = ""
                                    End If
                                End If
                            Case Else ' Integer
                                ' Uncached types read the VDF entry Dim_PD places after PV while
                                ' the index is within BitAnzahl / 16 words, and write 0 beyond
                                ' that.
                                If Dim_PD < CInt(PD1.BitAnzahl / 16) Then
                                    PD2 = VDF(PD1.GR, PD1.PV + Dim_PD).Wert.ToString
                                Else
                                    PD2 = "0"
                                End If
                        End Select

                        Temp3 += 1
                        Temp = Replace(Temp, "P" & Temp3.ToString & Me.m_chrCSVTrennzeichen, PD2 & Me.m_chrCSVTrennzeichen, 1, 1)
                    Next

                    sb.Append(Temp)

                    ' Lines are joined by CRLF without a trailing one, because SchreibeCSV appends
                    ' the final CRLF. All extra lines reach the file in one write.
                    If Not Dim_PD = PD_Anz - 1 Then
                        sb.Append(ChrW(13) & ChrW(10))
                    End If

                Next
                Me.SchreibeCSV(sb.ToString, Slot)
            End If

            Return True
        Catch ex As Exception
            Return False
        End Try


    End Function

    ''' <summary>
    ''' Prints DruckInhalt on the default printer's port through PrintText. The printer name and
    ''' port come from GetValue on first use and are cached in m_Standarddrucker and m_StandardPort.
    ''' Nothing is printed when the text is empty or either value cannot be found.
    ''' </summary>
    Public Sub Drucken_per_thread()
        If DruckInhalt = "" Then Exit Sub

        If m_Standarddrucker.Length = 0 Then
            If GetValue("Printers", "DefaultPrinter", m_Standarddrucker) Then
                If GetValue("Printers\" & m_Standarddrucker, "Port", m_StandardPort) Then
                End If
            End If
        Else
            If m_StandardPort.Length = 0 Then
                If GetValue("Printers\" & m_Standarddrucker, "Port", m_StandardPort) Then
                End If
            End If
        End If

        If m_Standarddrucker.Length > 0 And m_StandardPort.Length > 0 Then
            PrintText(RTrim(DruckInhalt), m_StandardPort)
        End If
    End Sub

#End Region

#Region "New"
    ''' <summary>
    ''' Fills all 17 error entries, so GetLastSQLError returns an empty string and GetLastSQLErrorNR
    ''' returns 0 before any database activity.
    ''' </summary>
    Public Sub New()
        ' Deklarationen

        For x As Integer = 0 To 16

            p_GetLastErrorNR(x) = 0
            p_GetLastError(x) = ""
        Next
    End Sub
#End Region

End Class
