' Keeps up to 16 recipe segments of process-variable memory in step with stored recipes, either as
' binary files or as rows in a Firebird, SQL Server or MySQL table. The caller fills the address
' arrays, calls Initialisieren to build m_Segmente, calls GetDBConnection when SQL storage is
' selected, and then polls PrüfeSegmente. PrüfeSegmente reads a load or save command from each
' active segment's first word and dispatches it. RezeptSQL snapshots the values into m_params and
' starts a worker thread whose name carries the job. Recipe buttons only write a name and command
' word for the next poll, except delete. Chained segments form one recipe.
Imports System.IO
Imports System.Threading
Imports System.Data.Common
Imports System.Data.SqlClient
Imports MySql.Data.MySqlClient
Imports FirebirdSql.Data.FirebirdClient

Partial Public Class CRezeptur
    ''' <summary>
    ''' Sixteen segment descriptors, indexes 0 to 15, rebuilt by Initialisieren. Every chain walk in
    ''' this class ends at the last entry, because Initialisieren forces its Verkettet flag to
    ''' False.
    ''' </summary>
    Private m_Segmente() As CRezeptur.Segment = New CRezeptur.Segment(15) {}
    ''' <summary>
    ''' Fifteen links, one for each gap between neighbouring segments: a nonzero entry i chains
    ''' segment i+1 to segment i+2. The binary routines read this array directly, while the SQL
    ''' routines read the Verkettet copies in m_Segmente, so the two only agree after Initialisieren
    ''' has run.
    ''' </summary>
    Private m_Verkettungen() As Short = New Short(14) {}

    ''' <summary>
    ''' The four per-segment address arrays are consumed by Initialisieren in this order: group
    ''' (GR), first process variable (PV), Offset and bit count. Each array needs at least 16
    ''' entries, and a bit count of 0 marks the segment as unused.
    ''' </summary>
    Private m_Rezept1() As Byte = New Byte(15) {}
    Private m_Rezept2() As Byte = New Byte(15) {}
    Private m_Rezept3() As Byte = New Byte(15) {}
    Private m_Rezept4() As Short = New Short(15) {}
    ''' <summary>
    ''' True only for segments that start a recipe: a nonzero bit count and no chained predecessor.
    ''' PrüfeSegmente looks for commands in these segments alone.
    ''' </summary>
    Private m_Rezept_aktiv() As Boolean = New Boolean(15) {}
    ''' <summary>
    ''' Word count at the start of a chain's first segment that is not recipe data. It contains the
    ''' command word at PV and the name from PV+2. Chained follower segments have no such header and
    ''' contribute all of their words.
    ''' </summary>
    Private Const RezeptKopfLänge As Integer = 12 ' erste 12 worte pro segment
    ' SQL
    Private m_dbConnection As DBConnection
    ''' <summary>
    ''' Set only when CreateOrAlterTable succeeds. After that, later saves on this instance skip the
    ''' schema check; after a failure the check runs again on the next save.
    ''' </summary>
    Private m_DBTableInitialized As Boolean
    ''' <summary>
    ''' Guarded by m_lock and allows at most one recipe worker thread. A RezeptSQL call made while
    ''' it is set still stores its save parameters but starts no thread.
    ''' </summary>
    Private m_threadRunning As Boolean
    ''' <summary>
    ''' Plays the same role for recipe-button threads: it is set in RezeptSchalterClick_SQL and
    ''' cleared in the Finally block of RezeptSchalter_Threaded.
    ''' </summary>
    Private m_rezeptSchalterClicked As Boolean
    ''' <summary>
    ''' Created lazily by RezeptSQL or RezeptSchalterClick_SQL, not by the constructor. The worker
    ''' threads lock on it in their Finally blocks, so one of those two must have run first.
    ''' </summary>
    Private m_lock As Object
    ''' <summary>
    ''' One prepared parameter list per segment index. RezeptSQL writes it on the polling thread,
    ''' and SaveSQL takes it and resets it to Nothing on the worker thread, both under m_lock.
    ''' </summary>
    Private m_params() As List(Of IDbDataParameter) = New List(Of IDbDataParameter)(15) {}

    Private m_lastTableName As String

    ''' <summary>
    ''' The getter and setter hand over the array itself, not a copy. A replacement reaches
    ''' m_Segmente only at the next Initialisieren, but the binary load and save routines read
    ''' m_Verkettungen at once. The array needs at least 15 entries.
    ''' </summary>
    Public Property Verkettungen() As Short()
        Get
            Return m_Verkettungen
        End Get
        Set(ByVal Value As Short())
            m_Verkettungen = Value
        End Set
    End Property
    ''' <summary>
    ''' Group number per segment. Values are read only by Initialisieren, so changes need a new
    ''' Initialisieren call to take effect.
    ''' </summary>
    Public Property Rezept1() As Byte()
        Get
            Return m_Rezept1
        End Get
        Set(ByVal Value As Byte())
            m_Rezept1 = Value
        End Set
    End Property
    ''' <summary>
    ''' First process-variable number per segment, where the command word sits. It is copied into
    ''' m_Segmente by Initialisieren.
    ''' </summary>
    Public Property Rezept2() As Byte()
        Get
            Return m_Rezept2
        End Get
        Set(ByVal Value As Byte())
            m_Rezept2 = Value
        End Set
    End Property
    ''' <summary>
    ''' Offset per segment, copied into the segment address and also written into the binary file
    ''' header.
    ''' </summary>
    Public Property Rezept3() As Byte()
        Get
            Return m_Rezept3
        End Get
        Set(ByVal Value As Byte())
            m_Rezept3 = Value
        End Set
    End Property
    ''' <summary>
    ''' Bit count per segment. Divided by 16 it gives the segment's word count, for example 320 bits
    ''' giving 20 words; 0 disables the segment.
    ''' </summary>
    Public Property Rezept4() As Short()
        Get
            Return m_Rezept4
        End Get
        Set(ByVal Value As Short())
            m_Rezept4 = Value
        End Set
    End Property

    ''' <summary>
    ''' Rebuilds all 16 segment descriptors from the four Rezept arrays and the chain links, then
    ''' derives the active flags. It must run after the arrays are set and before PrüfeSegmente or
    ''' any SQL routine relies on m_Segmente.
    ''' </summary>
    Public Sub Initialisieren()
        Dim SegmentÜbertrag As Boolean = False
        For index As Integer = 0 To 15
            Me.m_Segmente(index) = New CRezeptur.Segment()
            Me.m_Segmente(index).SegmentAdr.GR = m_Rezept1(index)
            Me.m_Segmente(index).SegmentAdr.PV = m_Rezept2(index)
            Me.m_Segmente(index).SegmentAdr.Offset = m_Rezept3(index)
            Me.m_Segmente(index).SegmentAdr.BitAnzahl = m_Rezept4(index)
            ' Index is 1-based, so index 0 becomes segment 1. This is the number used in file
            ' names, thread names and the Segment column.
            Me.m_Segmente(index).Index = index + 1
            ' m_Verkettungen has only 15 entries, so segment 16 has no link entry and can never
            ' chain forward.
            If index < 15 Then
                Me.m_Segmente(index).Verkettet = (m_Verkettungen(index) <> 0)
            Else
                Me.m_Segmente(index).Verkettet = False
            End If
            ' An unused segment is skipped before its active flag is touched, so that flag keeps
            ' whatever value an earlier call left in it.
            If Me.m_Segmente(index).SegmentAdr.BitAnzahl = 0 Then
                Continue For
            End If
            Me.m_Rezept_aktiv(index) = True
            ' A segment reached through its predecessor's chain belongs to that predecessor's
            ' recipe. For example, with Verkettungen(0) = 1, segment 1 stays active and segment 2
            ' is cleared, so only segment 1's command word is polled.
            If index > 0 AndAlso Me.m_Segmente(index - 1).Verkettet Then
                Me.m_Rezept_aktiv(index) = False
            End If
        Next
    End Sub

    ''' <summary>
    ''' Does nothing: the arrays come from field initializers, and m_Segmente holds default
    ''' structures with bit count 0 until Initialisieren runs.
    ''' </summary>
    Public Sub New()
    End Sub

    ''' <summary>
    ''' Intended to be polled. For each active segment it reads the first word as a command and, for
    ''' the load or save values, runs the matching storage path. It then writes a result code back
    ''' to the command address. Exceptions inside a command are swallowed, and the loop moves on to
    ''' the next segment.
    ''' </summary>
    Public Sub PrüfeSegmente()
        Dim SegmentÜbertrag As Boolean = False
        ' Segment is a structure, so s is a copy, and SegmentName below is a working address that
        ' can be changed freely.
        For Each s As CRezeptur.Segment In Me.m_Segmente
            If Not SegmentÜbertrag Then

                Dim SegmentName As CALROZO.ModGlobal.PVADR = s.SegmentAdr

                If Me.m_Rezept_aktiv(s.Index - 1) Then
                    If SegmentName.BitAnzahl > 0 Then

                        ' Reading the command needs only the first word, so the working address is
                        ' narrowed to 16 bits.
                        SegmentName.BitAnzahl = 16
                        Dim Cmd As Short = [Global].LesePV16(SegmentName)

                        ' Rezept Laden
                        If Cmd = 19521 Then
                            Try
                                SegmentName.BitAnzahl = 160
                                ' The name field width in bits is the configured word count times
                                ' 16; it replaces the 160 set on the line before.
                                SegmentName.BitAnzahl = ModGlobal.AnzahlRezeptNameWorte * 16

                                SegmentName.PV += 2
                                ' The name starts two words after the command word. Trailing
                                ' blanks are trimmed, because the button code pads names to 20
                                ' characters.
                                Dim RezeptName As String = [Global].LeseASCII(SegmentName, -1, True).TrimEnd()
                                SegmentName.BitAnzahl = 32

                                ' The address is moved back to the command word with 32 bits, so
                                ' the result overwrites the word the command was read from.
                                SegmentName.PV -= 2
                                Dim RückMeldung As Integer
                                RückMeldung = 0

                                ' Rezept mit SQL laden
                                If CBool(ModGlobal.Projekt.Protok8(0) And 2) Then
                                    ' RezeptSQL only starts a worker thread, so RückMeldung stays
                                    ' 0. The controller therefore sees success before the database
                                    ' load has finished, and database errors only reach the log
                                    ' and the connection status.
                                    RezeptSQL(RezeptModus.Laden, RezeptName, s.Index)
                                Else
                                    If CBool(ModGlobal.Projekt.Protok8(0) And 1) Then
                                        ' Rezept im Binärformat laden
                                        RückMeldung = Rezept_Laden_Binaer(RezeptName, s.Index)
                                    Else
                                        ' Rezept im Binärformat laden
                                        RückMeldung = Rezept_Laden_Binaer(RezeptName, s.Index)
                                    End If
                                    ' The system event is raised only for a binary load that
                                    ' returned 0.
                                    If RückMeldung = 0 Then SetzeSystemEreigniss(Systemereignisse.Rezeptur_wurde_geladen)
                                End If
                                ' Writes 0 or the binary routine's error code (70 for I/O errors,
                                ' 1 for others) to the command address, replacing the load
                                ' command.
                                [Global].SchreibePV32(0, RückMeldung, SegmentName)
                            Catch ex As Exception
                            End Try

                            ' Rezept Speichern
                        ElseIf Cmd = 21328 Then
                            Try
                                'SQL
                                SegmentName.BitAnzahl = 160
                                SegmentName.BitAnzahl = ModGlobal.AnzahlRezeptNameWorte * 16
                                SegmentName.PV += 2

                                Dim RezeptName As String = [Global].LeseASCII(SegmentName, -1, True).TrimEnd()

                                ' Unlike the load branch, the result is later written through an
                                ' address set to 16 bits.
                                SegmentName.BitAnzahl = 16
                                Dim RückMeldung As Integer
                                RückMeldung = 0
                                ' Rezept mit SQL speichern
                                If CBool(ModGlobal.Projekt.Protok8(0) And 2) Then
                                    ' For SQL, RezeptSQL reads the segment values on this thread
                                    ' before the worker writes them to the database.
                                    RezeptSQL(RezeptModus.Speichern, RezeptName, s.Index)
                                Else
                                    If CBool(ModGlobal.Projekt.Protok8(0) And 1) Then
                                        ' Rezept im Binärformat speichern
                                        RückMeldung = Rezept_Speichern_Binaer(RezeptName, s.Index)
                                    Else
                                        ' Rezept im Binärformat speichern
                                        RückMeldung = Rezept_Speichern_Binaer(RezeptName, s.Index)
                                    End If
                                End If

                                SegmentName.PV -= 2
                                ' Writes the save result to the command word; 68 means too little
                                ' disk space and 70 another failure.
                                [Global].SchreibePV32(0, RückMeldung, SegmentName)

                            Catch ex As Exception

                            End Try

                        End If

                    End If
                End If
            Else
                If s.Verkettet Then
                    SegmentÜbertrag = True
                Else
                    SegmentÜbertrag = False
                End If
            End If
        Next
    End Sub

    ' Funktionsrückgaben:
    ' 0 = kein Fehler
    ' >0 = Fehler 
    '   70 = Fehler bei der Datenübertragung
    Private Function Rezept_Laden_Binaer(ByVal Rezeptname As String, ByVal Segment As Integer) As Integer

        ' Loads the binary file of the chain starting at Segment into process variables. It
        ' returns 0 on success, 70 for any IOException (FileNotFoundException derives from it) and
        ' 1 for other errors. fs is declared outside both Try blocks so that the outer Finally can
        ' close it.
        Dim fs As System.IO.FileStream
        ' Holds one segment's words at a time, so 256 words is the most one segment can load. It
        ' is reused across chained segments without clearing, so slots not refilled from a short
        ' file keep the previous segment's values, or 0.
        Dim Werte(255) As Integer

        Try
            Dim Anzahl_Worte As Integer
            Dim Segment_Übertrag As Boolean
            Dim Segment_Index As Integer
            Dim Dateiname As String
            Dim i, Anzahl_Schleife As Integer
            Dim zeichen As Byte
            Dim Datei_High, Datei_Low As Byte
            Dim Wert As Short
            Dim SegmentName As CALROZO.ModGlobal.PVADR

            Try

                ' The name is cleaned with the same CleanFilename call the save routine uses, so
                ' both derive the same path. For example, name Teig in segment 3 opens
                ' RezeptOrdner & "Teig.R3".
                Rezeptname = CleanFilename(Rezeptname)
                Dateiname = Projekt.RezeptOrdner & Rezeptname & ".R" & Segment.ToString
                fs = File.OpenRead(Dateiname)
                Segment_Übertrag = False
                Segment_Index = Segment - 1

                ' 664 is the 640-byte text header plus 24 bytes, the 12 header words of the first
                ' segment. Saving writes those words to the file, but loading skips them.
                fs.Seek(664, SeekOrigin.Begin)

                Do
                    SegmentName = Me.m_Segmente(Segment_Index).SegmentAdr
                    ' Example: 320 bits give 20 words. The first segment then loads 20 - 12 = 8
                    ' words, starting at PV+12.
                    Anzahl_Worte = CInt(SegmentName.BitAnzahl / 16)
                    SegmentName.BitAnzahl = 16
                    SegmentName.PV = SegmentName.PV + RezeptKopfLänge
                    Anzahl_Worte = Anzahl_Worte - RezeptKopfLänge

                    ' For a follower segment the header skip is undone, so all 20 words load
                    ' starting at PV.
                    If Segment_Index > 0 Then
                        If m_Verkettungen(Segment_Index - 1) <> 0 Then
                            SegmentName.PV = SegmentName.PV - RezeptKopfLänge
                            Anzahl_Worte = Anzahl_Worte + RezeptKopfLänge
                        End If
                    End If

                    For Anzahl_Schleife = 1 To Anzahl_Worte
                        ' A word is read only while at least two bytes remain. Past the end the
                        ' slot is not updated, but the loop still runs to the full word count.
                        If fs.Position <= fs.Length - 2 Then
                            zeichen = CByte(fs.ReadByte())
                            Datei_High = CByte(fs.ReadByte())

                            ' The first byte of each pair is passed first, in the same order the
                            ' save routine writes BitConverter's bytes.
                            Wert = B2I(zeichen, Datei_High)
                            Werte(Anzahl_Schleife - 1) = CInt(Wert)
                        End If
                        ' This advance of the working address is not used by the write below,
                        ' which takes the address again from m_Segmente.
                        SegmentName.PV = SegmentName.PV + 1
                    Next

                    ' schreibepvxx(GRNr, PVNr, AnzahlWorte, BitWerte, SchreibeKonfliktKontrolle(0) = BitSperre, 1 = Timesperre)
                    If Segment_Index > 0 Then
                        If m_Verkettungen(Segment_Index - 1) <> 0 Then
                            ' Writes all of the segment's words from Werte in one call. The start
                            ' address mirrors the skip chosen above: PV for a follower, PV+12 for
                            ' the first segment.
                            [Global].schreibepvxx(m_Segmente(Segment_Index).SegmentAdr.GR, m_Segmente(Segment_Index).SegmentAdr.PV, Anzahl_Worte, Werte, 1)
                        Else
                            [Global].schreibepvxx(m_Segmente(Segment_Index).SegmentAdr.GR, m_Segmente(Segment_Index).SegmentAdr.PV + RezeptKopfLänge, Anzahl_Worte, Werte, 1)
                        End If
                    Else
                        [Global].schreibepvxx(m_Segmente(Segment_Index).SegmentAdr.GR, m_Segmente(Segment_Index).SegmentAdr.PV + RezeptKopfLänge, Anzahl_Worte, Werte, 1)
                    End If

                    ' The Segment_Index < 15 guard keeps the lookup inside the 15-entry link
                    ' array, so segment 16 always ends the chain.
                    Segment_Übertrag = (Segment_Index < 15 AndAlso m_Verkettungen(Segment_Index) <> 0)
                    Segment_Index = Segment_Index + 1
                Loop While Segment_Übertrag = True

                If Not fs Is Nothing Then
                    fs.Close()
                End If

                Rezept_Laden_Binaer = 0

            Catch exi As IOException
                ' No file with this name and segment, or a read error, both give 70.
                Rezept_Laden_Binaer = 70
            Catch ex As Exception
                If Not fs Is Nothing Then
                    fs.Close()
                End If
                Rezept_Laden_Binaer = 1
            End Try
        Finally
            If Not fs Is Nothing Then fs.Close()
        End Try

    End Function

    ''' <summary>
    ''' Writes the chain starting at Segment to a file with the same name pattern as the load
    ''' routine. It writes a 640-byte text header, then every word of every chained segment,
    ''' including the first segment's 12 header words, as two bytes each. It returns 0 on success,
    ''' 68 for low disk space and 70 on failure.
    ''' </summary>
    Private Function Rezept_Speichern_Binaer(ByVal Rezeptname As String, ByVal Segment As Integer) As Integer

        Dim fs As System.IO.FileStream

        ' In an instance method a Static local belongs to the instance. A call made while another
        ' save on this instance is running exits at once and returns the default 0, which
        ' PrüfeSegmente reports as success.
        Static working As Boolean
        If working Then Exit Function
        working = True

        ' Stays 70 until the file exists and is then set to 0. The Catch block uses it to decide
        ' whether to show a message box.
        Dim min As Integer = 70 'Für Dateiname zu lang
        Try

            Dim Dateiname, Adresse As String

            Try

                Rezeptname = CleanFilename(Rezeptname)
                Dateiname = Projekt.RezeptOrdner & Rezeptname & ".R" & Segment.ToString

                ' The check uses the target path and MinFreeSpace. If it fails, nothing is created
                ' and 68 is returned.
                If Not CheckFreeSpace("LOW Diskpace during writing recept", Dateiname, MinFreeSpace) Then
                    working = False
                    Rezept_Speichern_Binaer = 68 ' File write Error
                    Exit Function
                End If

                ' File.Create truncates an existing file, so a save with the same name and segment
                ' replaces the earlier recipe completely.
                fs = File.Create(Dateiname)

                Dim Segment_Übertrag As Boolean
                Dim Segment_Index As Integer
                Dim GR, Pv, Offset, BitAnzahl As String
                Dim Zeile As String
                min = 0

                Segment_Index = Segment - 1

                Do
                    ' Each field is padded to 6 characters. For example, GR 1, PV 100, Offset 0
                    ' and BitAnzahl 320 give "1     100   0     320   " (24 characters), which is
                    ' then padded to a 40-character line.
                    GR = Me.m_Segmente(Segment_Index).SegmentAdr.GR.ToString.PadRight(6)
                    Pv = Me.m_Segmente(Segment_Index).SegmentAdr.PV.ToString.PadRight(6)
                    Offset = Me.m_Segmente(Segment_Index).SegmentAdr.Offset.ToString.PadRight(6)
                    BitAnzahl = Me.m_Segmente(Segment_Index).SegmentAdr.BitAnzahl.ToString.PadRight(6)

                    Zeile = GR & Pv & Offset & BitAnzahl

                    Zeile = Zeile.PadRight(40)
                    ' The byte count passed is the string length; this holds because the line
                    ' contains only digits and spaces.
                    fs.Write(System.Text.Encoding.Default.GetBytes(Zeile), 0, Zeile.Length)

                    Segment_Index += 1
                Loop While Me.m_Segmente(Segment_Index - 1).Verkettet

                ' Filling with spaces up to 640 bytes gives room for 16 lines of 40 bytes. The
                ' data therefore always starts at byte 640, which the load routine relies on.
                Do While fs.Position < 640
                    fs.WriteByte(32)
                Loop

                Dim SegmentName As CALROZO.ModGlobal.PVADR

                Segment_Übertrag = False
                Segment_Index = Segment - 1

                Do
                    SegmentName = Me.m_Segmente(Segment_Index).SegmentAdr
                    Dim Anzahl_Worte As Integer
                    ' Unlike loading, no header words are skipped here: the first segment writes
                    ' all its words from PV, command and name included.
                    Anzahl_Worte = CInt(SegmentName.BitAnzahl / 16)
                    SegmentName.BitAnzahl = 16

                    Dim Anzahl_Schleife As Integer
                    Dim Wert As Short
                    For Anzahl_Schleife = 1 To Anzahl_Worte
                        Wert = [Global].LesePV16(SegmentName)
                        ' Each word goes to the file as the two bytes from BitConverter.GetBytes,
                        ' first byte first.
                        fs.WriteByte((System.BitConverter.GetBytes(Wert))(0))
                        fs.WriteByte((System.BitConverter.GetBytes(Wert))(1))
                        SegmentName.PV = SegmentName.PV + 1
                    Next

                    Segment_Übertrag = (Segment_Index < 15 AndAlso m_Verkettungen(Segment_Index) <> 0)
                    Segment_Index = Segment_Index + 1
                Loop While Segment_Übertrag = True

            Catch ex As Exception
                working = False
                ' Once the file exists (min = 0), a failure shows the message and returns 70. A
                ' failure before that, such as a path error, returns min, which is still 70,
                ' without a message.
                If min = 0 Then
                    MsgBox(ex.Message)
                    Rezept_Speichern_Binaer = 70
                    Exit Function
                Else
                    Rezept_Speichern_Binaer = min
                End If
            End Try
        Finally
            ' Resetting the flag here covers every exit, including the early low-disk return.
            working = False
            If Not fs Is Nothing Then fs.Close()
        End Try
        working = False
    End Function

#Region "SQL"

    ''' <summary>
    ''' Chooses the recipe database connection, but only when bit value 2 of Protok8(0) selects SQL
    ''' storage. It picks the entry of Projekt.DB_Connections whose name equals
    ''' Rezeptur_DBConnection, ignoring case; if several match, the last one wins. Without a match
    ''' m_dbConnection keeps its previous value, and RezeptSQL returns at once while it is Nothing.
    ''' </summary>
    Public Sub GetDBConnection()
        Try
            If CBool(ModGlobal.Projekt.Protok8(0) And 2) Then

                If Not Projekt.Rezeptur_DBConnection Is Nothing AndAlso Projekt.Rezeptur_DBConnection <> String.Empty _
                    AndAlso Not Projekt.DB_Connections Is Nothing AndAlso Projekt.DB_Connections.Count > 0 Then
                    For i As Integer = 0 To ModGlobal.Projekt.DB_Connections.Count - 1
                        If Projekt.DB_Connections(i) IsNot Nothing Then
                            If Projekt.DB_Connections(i).Name IsNot Nothing Then
                                If String.Compare(Projekt.Rezeptur_DBConnection, Projekt.DB_Connections(i).Name, True) = 0 Then
                                    m_dbConnection = Projekt.DB_Connections(i)
                                End If
                            End If
                        End If
                    Next
                End If
            End If
        Catch ex As Exception
            ' Errors are logged only; the caller gets no result.
            Call DB_Logging("Recipe:GetDBConnection()", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Entry point for SQL recipes from PrüfeSegmente. For a save, it copies the current values of
    ''' the chain into m_params on the calling thread. It then starts one background thread whose
    ''' name encodes mode, segment and name. A load prepares nothing here; the worker reads the
    ''' database and writes the process variables itself.
    ''' </summary>
    Private Sub RezeptSQL(ByVal modus As RezeptModus, ByVal Rezeptname As String, ByVal Segment As Integer)
        If m_dbConnection Is Nothing Then Exit Sub
        Dim sqlParams As List(Of IDbDataParameter) = Nothing

        Try
            If Rezeptname Is Nothing OrElse Rezeptname = String.Empty Then
                Exit Sub
            End If
            ' The segment must be between 1 and 16, matching the 16 entries of m_Segmente and
            ' m_params.
            If Segment < 1 OrElse Segment > 16 Then
                Exit Sub
            End If

            ' The lock is created here because both the SyncLock below and the worker's Finally
            ' block need it.
            If m_lock Is Nothing Then m_lock = New Object

            'Wenn (Modus = 1) dann Rezept speichern, ansonsten laden
            If modus = RezeptModus.Speichern Then
                Dim segmentIndex As Integer = Segment - 1
                Dim bContinue As Boolean = False
                ' Only the first segment of the chain skips the 12 header words; SkipWords is set
                ' to 0 after that segment.
                Dim SkipWords = RezeptKopfLänge
                Dim row As Integer = 1
                If Not (m_Segmente Is Nothing) AndAlso m_Segmente.Length > segmentIndex Then
                    Do
                        sqlParams = New List(Of IDbDataParameter)
                        With m_Segmente(segmentIndex)
                            ' Example: the first segment with 320 bits gives 20 - 12 = 8 values; a
                            ' chained follower with 320 bits gives 20. If the count is 0 or below,
                            ' the list stays empty.
                            Dim numWords As Integer = CInt(.SegmentAdr.BitAnzahl / 16) - SkipWords
                            If numWords > 0 Then
                                ' All three providers get the same parameter names and order.
                                ' SaveSQL later uses this order as the VALUES list, in the table's
                                ' column order: Name, Segment, GR, PV, BitCount, Chained, Word_1
                                ' and so on. A DBMS value outside these three cases leaves the
                                ' list empty.
                                Select Case m_dbConnection.DBMS
                                    Case DBMS.Firebird
                                        sqlParams.Add(New FirebirdSql.Data.FirebirdClient.FbParameter("@param1", Rezeptname))
                                        sqlParams.Add(New FirebirdSql.Data.FirebirdClient.FbParameter("@param2", segmentIndex + 1))
                                        sqlParams.Add(New FirebirdSql.Data.FirebirdClient.FbParameter("@param3", .SegmentAdr.GR))
                                        sqlParams.Add(New FirebirdSql.Data.FirebirdClient.FbParameter("@param4", .SegmentAdr.PV))
                                        sqlParams.Add(New FirebirdSql.Data.FirebirdClient.FbParameter("@param5", .SegmentAdr.BitAnzahl))
                                        sqlParams.Add(New FirebirdSql.Data.FirebirdClient.FbParameter("@param6", .Verkettet))
                                        For i As Integer = 0 To numWords - 1
                                            row = 7 + i
                                            ' Word i is read from the group's process variables at
                                            ' PV+SkipWords+i. For the 8-word example with PV 100
                                            ' that is PV 112 to 119, stored as @param7 to
                                            ' @param14.
                                            Dim tmpValue As Short = VDF(.SegmentAdr.GR, .SegmentAdr.PV + SkipWords + i).Wert
                                            sqlParams.Add(New FirebirdSql.Data.FirebirdClient.FbParameter("@param" & row.ToString, tmpValue))
                                        Next
                                    Case DBMS.Microsoft_SQL_Server
                                        sqlParams.Add(New SqlClient.SqlParameter("@param1", Rezeptname))
                                        sqlParams.Add(New SqlClient.SqlParameter("@param2", segmentIndex + 1))
                                        sqlParams.Add(New SqlClient.SqlParameter("@param3", .SegmentAdr.GR))
                                        sqlParams.Add(New SqlClient.SqlParameter("@param4", .SegmentAdr.PV))
                                        sqlParams.Add(New SqlClient.SqlParameter("@param5", .SegmentAdr.BitAnzahl))
                                        sqlParams.Add(New SqlClient.SqlParameter("@param6", .Verkettet))
                                        For i As Integer = 0 To numWords - 1
                                            row = 7 + i
                                            Dim tmpValue As Short = VDF(.SegmentAdr.GR, .SegmentAdr.PV + SkipWords + i).Wert
                                            sqlParams.Add(New SqlClient.SqlParameter("@param" & row.ToString, tmpValue))
                                        Next
                                    Case DBMS.MySQL
                                        sqlParams.Add(New MySql.Data.MySqlClient.MySqlParameter("@param1", Rezeptname))
                                        sqlParams.Add(New MySql.Data.MySqlClient.MySqlParameter("@param2", segmentIndex + 1))
                                        sqlParams.Add(New MySql.Data.MySqlClient.MySqlParameter("@param3", .SegmentAdr.GR))
                                        sqlParams.Add(New MySql.Data.MySqlClient.MySqlParameter("@param4", .SegmentAdr.PV))
                                        sqlParams.Add(New MySql.Data.MySqlClient.MySqlParameter("@param5", .SegmentAdr.BitAnzahl))
                                        sqlParams.Add(New MySql.Data.MySqlClient.MySqlParameter("@param6", .Verkettet))
                                        For i As Integer = 0 To numWords - 1
                                            row = 7 + i
                                            Dim tmpValue As Short = VDF(.SegmentAdr.GR, .SegmentAdr.PV + SkipWords + i).Wert
                                            sqlParams.Add(New MySql.Data.MySqlClient.MySqlParameter("@param" & row.ToString, tmpValue))
                                        Next
                                End Select
                            End If
                        End With

                        ' Parameter speichern
                        SyncLock m_lock
                            ' A copy is stored because sqlParams is cleared right afterwards. An
                            ' empty copy is stored too, and SaveSQL skips empty lists.
                            m_params(segmentIndex) = New List(Of IDbDataParameter)(sqlParams)
                        End SyncLock

                        SkipWords = 0

                        ' The chain continues while the current segment is chained forward; the
                        ' loop also ends after index 15.
                        bContinue = m_Segmente(segmentIndex).Verkettet
                        segmentIndex += 1
                        sqlParams.Clear()
                        sqlParams = Nothing
                    Loop While (segmentIndex <= 15) AndAlso (bContinue <> False)
                End If
            End If

            ' Start recipe thread
            SyncLock m_lock
                ' If a worker is already running, no new thread starts. For a save, the values
                ' stored above stay in m_params until a later SaveSQL for that segment takes them
                ' or a later save replaces them.
                If Not m_threadRunning Then
                    m_threadRunning = True
                    Dim recipeThread As New Thread(AddressOf Rezept_Threaded)
                    ' Example: a save of "Teig" for segment 3 gives "RecipeThread_1_3_Teig". The
                    ' mode is encoded as the enum's number, 0 for load and 1 for save.
                    recipeThread.Name = "RecipeThread_" & CInt(modus).ToString & "_" & Segment.ToString & "_" & Rezeptname.Trim()
                    recipeThread.IsBackground = True
                    recipeThread.Start()
                End If
            End SyncLock

        Catch ex As Exception
            Call DB_Logging("Recipe:RezeptSQL()", ex.Message)
        Finally
            If (Not sqlParams Is Nothing) Then
                sqlParams.Clear()
                sqlParams = Nothing
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Worker thread body. It takes its job from its own thread name, runs LoadSQL or SaveSQL, and
    ''' clears m_threadRunning on every exit. Errors are only logged.
    ''' </summary>
    Private Sub Rezept_Threaded()
        Dim threadName As String = Nothing
        Dim threadParams() As String = Nothing
        Dim rezeptName As String = Nothing
        Dim segmentNr As Integer
        Dim modusValue As Integer
        Dim modus As RezeptModus
        Dim i As Integer
        Try
            threadName = Thread.CurrentThread.Name
            If Not (threadName Is Nothing) AndAlso (threadName <> String.Empty) Then
                ' Splitting on underscores also splits names that contain them. Example:
                ' "RecipeThread_1_3_A_B" gives five parts, and the loop below rebuilds the name
                ' "A_B" from parts 3 and 4.
                threadParams = threadName.Split("_"c)
                If Not (threadParams Is Nothing) AndAlso threadParams.Length >= 4 Then
                    'index0=RecipeName; index1=RezeptModus; index2=Segment; index3=Rezeptname; index4=Rezeptname_Part2...
                    If [Global].IntegerTryParse(threadParams(1), modusValue) AndAlso [Global].IntegerTryParse(threadParams(2), segmentNr) Then
                        If Not (threadParams(3) Is Nothing) AndAlso threadParams(3) <> String.Empty Then
                            ' Only 0 and 1 are accepted, the two RezeptModus values. Any other
                            ' number ends the thread without action.
                            If modusValue = 0 OrElse modusValue = 1 Then
                                modus = CType(modusValue, RezeptModus)
                                rezeptName = threadParams(3).Trim()
                                If threadParams.Length > 4 Then
                                    For i = 4 To threadParams.Length - 1
                                        rezeptName += "_" & threadParams(i)
                                    Next
                                End If
                                Select Case modus
                                    Case RezeptModus.Laden
                                        LoadSQL(rezeptName, segmentNr)
                                    Case RezeptModus.Speichern
                                        Dim bContinue As Boolean = False
                                        ' The table is checked or created before the first save.
                                        ' Its result is cached only on success, and SaveSQL still
                                        ' runs if the check failed.
                                        If Not m_DBTableInitialized Then
                                            bContinue = CreateOrAlterTable()
                                            m_DBTableInitialized = bContinue
                                        End If

                                        SaveSQL(rezeptName, segmentNr)
                                End Select
                            End If
                        End If
                    End If
                End If
            End If
        Catch exfnf As System.IO.FileNotFoundException
            ' FileNotFoundException derives from IOException, so it must be caught first. Both are
            ' logged as problems loading the database provider assemblies.
            Call DB_Logging("Recipe", "Missing Assembly: " & exfnf.Message)
        Catch exio As System.IO.IOException
            Call DB_Logging("Recipe", "Wrong Assembly-Version: " & exio.Message)
        Catch ex1 As Threading.ThreadAbortException
            'Do nothing
        Catch ex As Exception
            Call DB_Logging("Recipe", ex.Message)
        Finally
            threadName = Nothing
            Erase threadParams
            rezeptName = Nothing
            ' Clearing the flag under the lock lets the next RezeptSQL call start a new worker.
            SyncLock m_lock
                m_threadRunning = False
            End SyncLock
        End Try
    End Sub

    ''' <summary>
    ''' Thread body for recipe buttons. Example name "RezeptSchalter_0_3_5_7_1_Feld_A" gives
    ''' function 0, segment 3, picture index 5, field number 7, overwrite mode 1 and field name
    ''' "Feld_A"; parts from index 7 on are joined back to the name. Anything malformed or out of
    ''' range ends the thread silently.
    ''' </summary>
    Public Sub RezeptSchalter_Threaded()
        Dim threadName As String = Nothing
        Dim threadParams() As String = Nothing
        Dim funktionValue As Integer = 0
        Dim overwriteValue As Integer = 0
        Dim segmentNr As Integer = 0
        Dim bildindex As Integer = 0
        Dim feldnummer As Integer = 0
        Dim rezeptFunktion As CRezeptSchalter.SchalterFunktion
        Dim overwriteMode As OverwriteRecipeMode
        Dim feldName As String = Nothing
        Dim i As Integer
        Try
            threadName = Thread.CurrentThread.Name
            If Not (threadName Is Nothing) AndAlso (threadName <> String.Empty) Then
                threadParams = threadName.Split("_"c)
                If Not (threadParams Is Nothing) AndAlso threadParams.Length >= 7 Then
                    'index0=RezeptSchalter; index1=RezeptFunktion; index2=Segment; index3=Bildindex; index4=Feldnummer; index5=Overwrite; index6=FeldName; index7=FeldName_Part2...
                    If [Global].IntegerTryParse(threadParams(1), funktionValue) AndAlso [Global].IntegerTryParse(threadParams(2), segmentNr) AndAlso _
                       [Global].IntegerTryParse(threadParams(3), bildindex) AndAlso [Global].IntegerTryParse(threadParams(4), feldnummer) AndAlso _
                       [Global].IntegerTryParse(threadParams(5), overwriteValue) Then
                        ' Both the function and the overwrite mode must lie between 0 and 2 before
                        ' they are cast to their enums.
                        If funktionValue >= 0 AndAlso funktionValue <= 2 AndAlso overwriteValue >= 0 AndAlso overwriteValue <= 2 Then
                            rezeptFunktion = CType(funktionValue, CRezeptSchalter.SchalterFunktion)
                            overwriteMode = CType(overwriteValue, OverwriteRecipeMode)
                            If segmentNr >= 1 AndAlso segmentNr <= 16 Then
                                feldName = threadParams(6)
                                If threadParams.Length > 7 Then
                                    For i = 7 To threadParams.Length - 1
                                        feldName += "_" & threadParams(i)
                                    Next
                                End If
                                RezeptSchalter_Aktion(rezeptFunktion, segmentNr, bildindex, feldnummer, feldName, overwriteMode)
                            End If
                        End If
                    End If
                End If
            End If
        Catch exfnf As System.IO.FileNotFoundException
            Call DB_Logging("Recipe", "Missing Assembly: " & exfnf.Message)
        Catch exio As System.IO.IOException
            Call DB_Logging("Recipe", "Wrong Assembly-Version: " & exio.Message)
        Catch ex1 As Threading.ThreadAbortException
            'Do nothing
        Catch ex As Exception
            Call DB_Logging("Recipe", ex.Message)
        Finally
            threadName = Nothing
            Erase threadParams
            feldName = Nothing
            SyncLock m_lock
                ' Clearing this flag is what lets the next button click start a thread again.
                m_rezeptSchalterClicked = False
            End SyncLock
        End Try
    End Sub

    ''' <summary>
    ''' Performs a recipe button action. Save and load do not use the database directly: they write
    ''' the recipe name and a command word into the segment's process variables from Projekt.Rezept1
    ''' to Rezept3. The command is then carried out when PrüfeSegmente next polls that segment,
    ''' which happens only if the segment is active in m_Rezept_aktiv. Delete calls DeleteSQL at
    ''' once.
    ''' </summary>
    Private Sub RezeptSchalter_Aktion(ByVal rezeptFunktion As CRezeptSchalter.SchalterFunktion, ByVal segment As Integer, ByVal bildIndex As Integer, ByVal feldNummer As Integer, ByVal feldName As String, ByVal overwriteMode As OverwriteRecipeMode)
        If segment < 1 OrElse segment > 16 Then Exit Sub
        Select Case rezeptFunktion
            'Zum PV speichern
            Case CRezeptSchalter.SchalterFunktion.Speichern
                Dim alphaForm As frmAlpha = Nothing
                Dim frmQuestion As frmRezeptSicherheitsAbfrage = Nothing
                Dim recipeNames() As String = Nothing
                Dim result As DialogResult
                Dim recipeAdr As ModGlobal.PVADR
                Dim index As Integer
                Dim recipeName As String = Nothing
                Dim recipeExists As Boolean = False
                Dim saveRecipe As Boolean = False
                Try
                    ' The existing names are fetched first for the overwrite check; the result is
                    ' Nothing when there are none or the query failed.
                    recipeNames = GetRecipeNames(segment)
                    'Rezeptnamen aus PV lesen
                    index = segment - 1
                    recipeAdr.GR = Projekt.Rezept1(index)
                    recipeAdr.PV = Projekt.Rezept2(index) + 2
                    recipeAdr.Offset = Projekt.Rezept3(index)
                    ' The name field starts two words after the command word. It is 160 bits, that
                    ' is 20 single-byte characters, the same width used when writing the name
                    ' back.
                    recipeAdr.BitAnzahl = 160
                    recipeName = [Global].LeseASCII(recipeAdr, -1, True)
                    If recipeName Is Nothing Then
                        recipeName = String.Empty
                    Else
                        recipeName = recipeName.Trim()
                    End If
                    'Dialog zum Speichern anzeigen
                    alphaForm = New frmAlpha(recipeName, 20)
                    result = alphaForm.ShowDialog()

                    'Rezeptname ins PV schreiben, und anschließend speichern
                    If result = Windows.Forms.DialogResult.OK AndAlso Not (alphaForm.Zeichenfolge Is Nothing) Then
                        recipeName = alphaForm.Zeichenfolge.Trim()
                        If Not (recipeName Is Nothing) AndAlso recipeName <> String.Empty Then
                            'Prüfen ob bereits vorhanden und ggf. mit Bediener abklären ob überschreiben
                            If Not (recipeNames Is Nothing) AndAlso recipeNames.Length > 0 Then
                                For i As Integer = 0 To recipeNames.Length - 1
                                    ' Names are compared ignoring case, matching the
                                    ' case-insensitive delete that SaveSQL runs before inserting.
                                    If String.Compare(recipeName, recipeNames(i), True) = 0 Then
                                        recipeExists = True
                                        Exit For
                                    End If
                                Next
                            End If
                            If recipeExists Then
                                ' Yes overwrites without asking; Ask saves only if the dialog
                                ' returns OK; No logs the refusal and leaves the process variables
                                ' unchanged.
                                Select Case overwriteMode
                                    Case OverwriteRecipeMode.Yes
                                        saveRecipe = True
                                    Case OverwriteRecipeMode.Ask
                                        'Nachfragen ob überschreiben oder neuer Name
                                        frmQuestion = New frmRezeptSicherheitsAbfrage(2, recipeName)
                                        result = frmQuestion.ShowDialog()
                                        If result = Windows.Forms.DialogResult.OK Then saveRecipe = True
                                    Case OverwriteRecipeMode.No
                                        saveRecipe = False
                                        Call DB_Logging("Recipe:SaveRecipe_SQL()" & recipeName & "' exists, overwriting not allowed!", "")
                                End Select
                            End If
                            'Rezeptname ins PV schreiben und Speichern anstoßen
                            If Not recipeExists OrElse saveRecipe Then
                                ' Padding to 20 characters fills the whole field, so no characters
                                ' of a longer previous name remain.
                                [Global].SchreibeASCII(recipeName.PadRight(20), recipeAdr, -1)
                                recipeAdr.PV = Projekt.Rezept2(index)
                                recipeAdr.BitAnzahl = 16
                                ' This writes the save command value that PrüfeSegmente checks
                                ' for. The actual save then runs there through RezeptSQL, which
                                ' snapshots the values at that moment.
                                [Global].SchreibePV16(21328, recipeAdr, -1)
                                Call SysLog(2, "SAVE RECEPT " & recipeName, bildIndex, feldNummer, feldName, "", "", "")
                            End If
                        End If
                    End If

                Catch ex As Exception
                    Call DB_Logging("Recipe:SaveRecipe_SQL()", ex.Message)
                Finally
                    recipeNames = Nothing
                    recipeName = Nothing
                    If (Not alphaForm Is Nothing) Then
                        alphaForm.Dispose()
                        alphaForm = Nothing
                    End If
                    If (Not frmQuestion Is Nothing) Then
                        frmQuestion.Dispose()
                        frmQuestion = Nothing
                    End If
                End Try

                'Vom PV laden
            Case CRezeptSchalter.SchalterFunktion.Laden
                Dim frm As frmDateiAuswahl = Nothing
                Dim recipeNames() As String = Nothing
                Dim result As DialogResult
                Dim recipeName As String = Nothing
                Dim recipeAdr As ModGlobal.PVADR
                Dim index As Integer
                Try
                    recipeNames = GetRecipeNames(segment)
                    ' The selection list opens only if at least one name exists. In that case
                    ' GetRecipeNames has already confirmed that m_dbConnection is set, so reading
                    ' its Table below is possible.
                    If Not (recipeNames Is Nothing) AndAlso recipeNames.Length > 0 Then
                        frm = New frmDateiAuswahl(m_dbConnection.Table, recipeNames)
                        result = frm.ShowDialog()
                        If result = Windows.Forms.DialogResult.OK Then
                            recipeName = frm.Dateiname
                            If Not (recipeName Is Nothing) AndAlso recipeName <> String.Empty Then
                                'Rezeptname ins PV schreiben, und anschließend laden
                                index = segment - 1
                                recipeAdr.GR = Projekt.Rezept1(index)
                                recipeAdr.PV = Projekt.Rezept2(index) + 2
                                recipeAdr.Offset = Projekt.Rezept3(index)
                                recipeAdr.BitAnzahl = 160
                                [Global].SchreibeASCII(recipeName.PadRight(20), recipeAdr, -1)
                                recipeAdr.PV = Projekt.Rezept2(index)
                                recipeAdr.BitAnzahl = 16
                                ' The load command is written after the name, so that
                                ' PrüfeSegmente reads the new name together with the command.
                                [Global].SchreibePV16(19521, recipeAdr, -1)
                                Call SysLog(2, "LOAD RECEPT " & recipeName, bildIndex, feldNummer, feldName, "", "", "")
                            End If
                        End If
                    End If

                Catch ex As Exception
                    Call DB_Logging("Recipe:LoadRecipe_SQL()", ex.Message)
                Finally
                    recipeNames = Nothing
                    recipeName = Nothing
                    If (Not frm Is Nothing) Then
                        frm.Dispose()
                        frm = Nothing
                    End If
                End Try

                'Rezept löschen
            Case CRezeptSchalter.SchalterFunktion.Löschen
                Dim frm As frmDateiAuswahl = Nothing
                Dim recipeNames() As String = Nothing
                Dim result As DialogResult
                Dim recipeName As String = Nothing
                Try
                    recipeNames = GetRecipeNames(segment)
                    If Not (recipeNames Is Nothing) AndAlso recipeNames.Length > 0 Then
                        frm = New frmDateiAuswahl(m_dbConnection.Table, recipeNames)
                        result = frm.ShowDialog()
                        If result = Windows.Forms.DialogResult.OK Then
                            recipeName = frm.Dateiname
                            If Not (recipeName Is Nothing) AndAlso recipeName <> String.Empty Then
                                ' Removes the rows of the selected name for this segment and for
                                ' each segment chained after it.
                                DeleteSQL(recipeName, segment)
                                Call SysLog(2, "DELETE RECEPT " & recipeName, bildIndex, feldNummer, feldName, "", "", "")
                            End If
                        End If
                    End If
                Catch ex As Exception
                    Call DB_Logging("Recipe:DeleteRecipe_SQL()", ex.Message)
                Finally
                    recipeNames = Nothing
                    recipeName = Nothing
                    If (Not frm Is Nothing) Then
                        frm.Dispose()
                        frm = Nothing
                    End If
                End Try
        End Select
    End Sub

    ''' <summary>
    ''' Rezeptschalter bei SQL-Rezepten: RezeptSchalter_Threaded führt die Aktion in einem eigenen
    ''' Thread aus und liest den Auftrag aus dem Thread-Namen. Solange er läuft, startet ein weiterer
    ''' Klick keinen zweiten.
    ''' </summary>
    Public Sub RezeptSchalterClick_SQL(ByVal rezeptFunktion As CRezeptSchalter.SchalterFunktion, ByVal segment As Integer, ByVal bildIndex As Integer,
                                       ByVal feldNummer As Integer, ByVal feldName As String, ByVal overwriteMode As OverwriteRecipeMode)
        If m_lock Is Nothing Then m_lock = New Object
        SyncLock m_lock
            ' A click while a button thread is still running is dropped. The flag is set under the
            ' lock before the thread starts, so two fast clicks cannot both pass.
            If m_rezeptSchalterClicked Then Exit Sub
            m_rezeptSchalterClicked = True
        End SyncLock
        Dim t As New Thread(AddressOf RezeptSchalter_Threaded)
        ' The field name goes last because it may contain underscores, and RezeptSchalter_Threaded
        ' joins every part from index 6 onward back into it. All other parts are plain integers.
        t.Name = "RezeptSchalter_" & CInt(rezeptFunktion).ToString & "_" & segment.ToString & "_" & bildIndex.ToString & "_" &
                 feldNummer.ToString & "_" & CInt(overwriteMode).ToString & "_" & feldName
        t.IsBackground = True
        t.Start()
    End Sub

    ''' <summary>
    ''' Schreibt die von RezeptSQL vorbereiteten Werte (m_params) des Segments und der mit ihm
    ''' verketteten Segmente; eine vorhandene Zeile mit Name und Segment wird ersetzt.
    ''' </summary>
    Private Sub SaveSQL(ByVal Rezeptname As String, ByVal Segment As Integer)
        ' Without a connection or with an invalid segment, it returns before m_params is touched,
        ' so any prepared values stay in place.
        If m_dbConnection Is Nothing OrElse Segment < 1 OrElse Segment > 16 Then Exit Sub
        Dim prefix As String = """", suffix As String = """"
        Dim con As IDbConnection
        ' Identifier quoting follows the DBMS. Every value that is neither SQL Server nor MySQL is
        ' handled as Firebird with double quotes.
        Select Case m_dbConnection.DBMS
            Case DBMS.Microsoft_SQL_Server
                prefix = "[" : suffix = "]"
                con = New SqlConnection(m_dbConnection.getConnectString())
            Case DBMS.MySQL
                prefix = "`" : suffix = "`"
                con = New MySqlConnection(m_dbConnection.getConnectString())
            Case Else
                con = New FbConnection(m_dbConnection.getConnectString())
        End Select
        Dim tabelle As String = prefix & m_dbConnection.Table & suffix
        Try
            con.Open()
            Dim segmentIndex As Integer = Segment - 1
            Do
                Dim werte As List(Of IDbDataParameter)
                ' Taking the list and setting the slot to Nothing in one locked step means each
                ' prepared set is written at most once. A later RezeptSQL can then store the next
                ' set without racing this read.
                SyncLock m_lock
                    werte = m_params(segmentIndex)
                    m_params(segmentIndex) = Nothing
                End SyncLock
                If werte IsNot Nothing AndAlso werte.Count > 0 Then
                    Using cmd As IDbCommand = con.CreateCommand
                        ' The old row is removed first because CreateOrAlterTable makes (Name,
                        ' Segment) the primary key, so a second insert would be rejected. The name
                        ' is compared in upper case, making the delete case-insensitive while the
                        ' insert keeps the given spelling.
                        cmd.CommandText = "DELETE FROM " & tabelle & " WHERE UPPER(" & prefix & "Name" & suffix & ") = @name AND " & prefix & "Segment" & suffix & " = @segment"
                        Dim pName As IDbDataParameter = cmd.CreateParameter : pName.ParameterName = "@name" : pName.Value = Rezeptname.ToUpper : cmd.Parameters.Add(pName)
                        Dim pSeg As IDbDataParameter = cmd.CreateParameter : pSeg.ParameterName = "@segment" : pSeg.Value = segmentIndex + 1 : cmd.Parameters.Add(pSeg)
                        cmd.ExecuteNonQuery()
                    End Using
                    Using cmd As IDbCommand = con.CreateCommand
                        ' The VALUES list is the parameter names in order, with no column list, so
                        ' it depends on the column order made by CreateOrAlterTable. Example: 8
                        ' words give @param1 to @param14.
                        cmd.CommandText = "INSERT INTO " & tabelle & " VALUES (" & String.Join(", ", werte.Select(Function(p) p.ParameterName)) & ")"
                        For Each p As IDbDataParameter In werte
                            cmd.Parameters.Add(p)
                        Next
                        cmd.ExecuteNonQuery()
                    End Using
                End If
                segmentIndex += 1
            Loop While segmentIndex <= 15 AndAlso m_Segmente(segmentIndex - 1).Verkettet
            m_dbConnection.SetStatus(0, "SaveSQL() OK")
        Catch ex As Exception
            Call DB_Logging("Recipe:SaveSQL()", ex.Message)
            ' Any failure stops the remaining segments and reports status -1. Segments already
            ' written stay written, because each statement runs on its own without a transaction.
            m_dbConnection.SetStatus(-1, ex.Message)
        Finally
            con.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Reads the recipe rows for the chain starting at Segment and writes their words into process
    ''' variables. Each segment's own row supplies its GR, PV and BitCount. An exception ends the
    ''' whole chain. The connection status is set once at the end: 0 on success, otherwise the
    ''' provider's error number or -1.
    ''' </summary>
    Private Sub LoadSQL(ByVal Rezeptname As String, ByVal Segment As Integer)

        If Rezeptname Is Nothing OrElse Rezeptname = String.Empty _
            OrElse Segment < 1 OrElse Segment > 16 Then
            Exit Sub
        End If
        Dim connection As DBConnection = m_dbConnection
        If connection Is Nothing Then Exit Sub
        Dim numWords As Integer
        Dim errNumber As Integer = -1
        Dim errMess As String = Nothing
        Dim pvGR As String = Nothing
        Dim break_ As String = Nothing
        Dim ptr As Integer
        Dim prefix As String = String.Empty
        Dim suffix As String = String.Empty
        Dim SegmentNumber As Integer = Segment
        Dim bContinue As Boolean = False
        ' Only the first segment's row skips the 12 header words; SkipWords becomes 0 once the
        ' chain continues.
        Dim SkipWords = RezeptKopfLänge

        Select Case connection.DBMS
            Case DBMS.Firebird
                prefix = """" 'CHR(34)
                suffix = """" 'CHR(34)
            Case DBMS.Microsoft_SQL_Server
                prefix = "[" 'CHR(91)
                suffix = "]" 'CHR(93)
            Case DBMS.MySQL
                prefix = "`" 'CHR(96)
                suffix = "`" 'CHR(96)
        End Select

        'SQL FIREBIRD SQLCLIENT MYSQL
        Select Case connection.DBMS
            Case DBMS.Firebird
                Dim strConnString As String = Nothing
                Dim objconnection As FbConnection = Nothing
                Dim objFbCommand As FbCommand = Nothing
                Dim objReader As FbDataReader = Nothing
                Try
                    strConnString = connection.getConnectString()
                    objconnection = New FbConnection(strConnString)
                    objconnection.Open()

                    Do
                        ' Firebird compares the upper-cased name, so the lookup ignores case. The
                        ' SQL Server and MySQL queries compare the name as given, so their
                        ' matching follows the database collation.
                        objFbCommand = New FbCommand("SELECT * FROM " & prefix & connection.Table & suffix & " WHERE UPPER(" & prefix & "Name" & suffix & ") = @name AND " & prefix & "Segment" & suffix & " = @segment", objconnection)
                        objFbCommand.Parameters.Add(New FbParameter("@name", Rezeptname.ToUpper))
                        objFbCommand.Parameters.Add(New FbParameter("@segment", SegmentNumber))
                        Try
                            If DebugSQL Then
                                Dim Command_text As String = objFbCommand.CommandText
                                Call DB_Logging("Recipe:LoadRecipe_SQL(): " & Command_text, "")
                            End If
                        Catch
                        End Try
                        objReader = objFbCommand.ExecuteReader()

                        ' At least seven fields are needed: the six fixed columns plus one word
                        ' column. Only the first row is read.
                        If objReader.HasRows AndAlso objReader.FieldCount >= 7 Then
                            If objReader.Read Then
                                '('GR ', 'PV ', 'BitCount') 
                                If Not objReader.Item("GR") Is Nothing AndAlso Not objReader.Item("PV") Is Nothing AndAlso Not objReader.Item("BitCount") Is Nothing Then
                                    Dim grNumber As Integer = CInt(objReader.Item("GR"))
                                    Dim pvNumber As Integer = CInt(objReader.Item("PV"))
                                    Dim bitCount As Integer = CInt(objReader.Item("BitCount"))
                                    ' Example: BitCount 320 on the first segment gives 20 - 12 = 8
                                    ' words; with PV 100 the data goes to PV 112, and ptr ends at
                                    ' 120. CInt rounds the division, so a bit count that is not a
                                    ' multiple of 16 is rounded.
                                    numWords = CInt(bitCount / 16 - SkipWords)

                                    If CInt(objReader.Item("Chained")) > 0 Then
                                    End If
                                    pvNumber += SkipWords  'Add defined skip words 

                                    ptr = pvNumber + numWords
                                    ' The group, start and end must all lie between 0 and 255. A
                                    ' row outside that range is skipped without an error, and the
                                    ' chain continues.
                                    If grNumber >= 0 AndAlso grNumber <= 255 AndAlso pvNumber >= 0 AndAlso pvNumber <= 255 AndAlso ptr >= 0 AndAlso ptr <= 255 Then
                                        For i As Integer = 0 To (numWords - 1)
                                            Dim word As String = "Word_" & (i + 1).ToString
                                            If Not objReader.Item(word) Is Nothing Then
                                                Try
                                                    ' On Firebird each word is written to its process
                                                    ' variable one at a time. A value that cannot be
                                                    ' converted to Short is written as 0.
                                                    VDF(grNumber, pvNumber + i).Wert = CType(objReader.Item(word), Short)
                                                Catch exp As Exception
                                                    VDF(grNumber, pvNumber + i).Wert = 0 'convert value error...need default value
                                                End Try
                                            End If
                                            word = Nothing
                                        Next
                                    End If

                                End If
                            End If
                        End If

                        If Not objFbCommand Is Nothing Then
                            objFbCommand.Dispose()
                            objFbCommand = Nothing
                        End If
                        If Not objReader Is Nothing Then
                            If Not objReader.IsClosed Then objReader.Close()
                            objReader.Dispose()
                            objReader = Nothing
                        End If

                        ' Whether to continue comes from this program's chain flags, not from the
                        ' row's Chained column.
                        bContinue = m_Segmente(SegmentNumber - 1).Verkettet
                        If bContinue Then SkipWords = 0
                        SegmentNumber += 1
                    Loop While (SegmentNumber <= 16) AndAlso (bContinue <> False)


                Catch ex As Exception
                    errMess = ex.Message
                    '<Exception> is thrown if an error is detected
                Finally
                    strConnString = Nothing
                    If Not objconnection Is Nothing Then
                        If objconnection.State = ConnectionState.Open Then objconnection.Close()
                        objconnection.Dispose()
                        objconnection = Nothing
                    End If
                    If Not objFbCommand Is Nothing Then
                        objFbCommand.Dispose()
                        objFbCommand = Nothing
                    End If
                    If Not objReader Is Nothing Then
                        If Not objReader.IsClosed Then objReader.Close()
                        objReader = Nothing
                    End If
                End Try

            Case DBMS.Microsoft_SQL_Server
                Dim strConnString As String = Nothing
                Dim objconnection As SqlConnection = Nothing
                Dim objSqlCommand As SqlCommand = Nothing
                Dim objReader As SqlDataReader = Nothing
                Dim sqlCmd As String
                Dim values() As Integer
                Dim word As String
                Try

                    strConnString = connection.getConnectString()
                    objconnection = New SqlConnection(strConnString)
                    objconnection.Open()

                    Do
                        sqlCmd = "SELECT * FROM " & prefix & connection.Table & suffix & " WHERE " & prefix & "Name" & suffix & " = @name AND " & prefix & "Segment" & suffix & " = @segment"
                        objSqlCommand = New SqlCommand(sqlCmd, objconnection)
                        objSqlCommand.Parameters.Add(New SqlParameter("@name", Rezeptname))
                        objSqlCommand.Parameters.Add(New SqlParameter("@segment", SegmentNumber))
                        Try
                            ' SQL Server logs an entry for every segment query regardless of
                            ' DebugSQL, but without the command text.
                            Call DB_Logging("Recipe:LoadRecipe_SQL(): ", "")
                        Catch
                        End Try

                        objReader = objSqlCommand.ExecuteReader()

                        ' values is re-created for each segment and filled from index 0, so
                        ' schreibepvxx receives the segment's words in order.
                        ReDim values(255)

                        If objReader.FieldCount >= 7 Then
                            If objReader.Read() Then
                                '('GR ', 'PV ', 'BitCount') 
                                If Not objReader.Item("GR") Is Nothing AndAlso Not objReader.Item("PV") Is Nothing AndAlso Not objReader.Item("BitCount") Is Nothing Then
                                    Dim grNumber As Integer = CInt(objReader.Item("GR"))
                                    Dim pvNumber As Integer = CInt(objReader.Item("PV"))
                                    Dim bitCount As Integer = CInt(objReader.Item("BitCount"))
                                    numWords = CInt(bitCount / 16 - SkipWords)
                                    If CInt(objReader.Item("Chained")) > 0 Then
                                    End If
                                    pvNumber += SkipWords 'Add initial skip words

                                    ptr = pvNumber + numWords
                                    If grNumber >= 0 AndAlso grNumber <= 255 AndAlso pvNumber >= 0 AndAlso pvNumber <= 255 AndAlso ptr >= 0 AndAlso ptr <= 255 Then
                                        For i As Integer = 0 To (numWords - 1)
                                            Try
                                                word = "Word_" & (i + 1).ToString
                                                If Not objReader.Item(word) Is Nothing Then
                                                    Try
                                                        values(i) = CShort(objReader.Item(word))
                                                    Catch exp As Exception 'Wert vom Datentyp anpassen
                                                        values(pvNumber + i) = 0 'convert value error...need default value
                                                    End Try
                                                End If
                                                word = Nothing
                                            Catch exw As Exception
                                                break_ = exw.ToString
                                                break_ = break_
                                            End Try
                                        Next
                                        ' Unlike the Firebird branch, all words of the segment are
                                        ' written in one call.
                                        [Global].schreibepvxx(grNumber, pvNumber, numWords, values, 1)
                                    End If

                                End If
                            End If

                        End If

                        If Not objSqlCommand Is Nothing Then
                            objSqlCommand.Dispose()
                            objSqlCommand = Nothing
                        End If
                        If Not objReader Is Nothing Then
                            If Not objReader.IsClosed Then objReader.Close()
                            objReader = Nothing
                        End If

                        bContinue = m_Segmente(SegmentNumber - 1).Verkettet
                        If bContinue Then SkipWords = 0
                        SegmentNumber += 1
                    Loop While (SegmentNumber <= 16) AndAlso (bContinue <> False)

                Catch exsql As SqlException
                    ' Only provider exceptions supply an error number; every other failure reports
                    ' -1.
                    errNumber = exsql.Number
                    errMess = exsql.Message
                Catch ex As Exception
                    errMess = ex.Message
                    '<Exception> is thrown if an error is detected
                Finally
                    strConnString = Nothing
                    If Not objconnection Is Nothing Then
                        If objconnection.State = ConnectionState.Open Then objconnection.Close()
                        objconnection.Dispose()
                        objconnection = Nothing
                    End If
                    If Not objSqlCommand Is Nothing Then
                        objSqlCommand.Dispose()
                        objSqlCommand = Nothing
                    End If
                    If Not objReader Is Nothing Then
                        If Not objReader.IsClosed Then objReader.Close()
                        objReader = Nothing
                    End If
                End Try

                'MYSQL
            Case DBMS.MySQL
                Dim strConnString As String = Nothing
                Dim objconnection As MySqlConnection = Nothing
                Dim objMySqlCommand As MySqlCommand = Nothing
                Dim objReader As MySqlDataReader = Nothing
                Try
                    strConnString = connection.getConnectString()
                    objconnection = New MySqlConnection(strConnString)
                    objconnection.Open()

                    Do
                        objMySqlCommand = New MySqlCommand("SELECT * FROM " & prefix & connection.Table & suffix & " WHERE " & prefix & "Name" & suffix & " = @name AND " & prefix & "Segment" & suffix & " = @segment", objconnection)
                        objMySqlCommand.Parameters.Add(New MySqlParameter("@name", Rezeptname))
                        objMySqlCommand.Parameters.Add(New MySqlParameter("@segment", SegmentNumber))
                        Try
                            Call DB_Logging("Recipe:LoadRecipe_SQL(): " & objMySqlCommand.CommandText, "")
                        Catch
                        End Try
                        objReader = objMySqlCommand.ExecuteReader

                        ' As in the SQL Server branch, a fresh buffer per segment holds the words
                        ' from index 0.
                        Dim values() As Integer = New Integer(255) {}
                        If objReader.HasRows AndAlso objReader.FieldCount >= 7 Then
                            If objReader.Read Then
                                '('GR ', 'PV ', 'BitCount') 
                                If Not objReader.Item("GR") Is Nothing AndAlso Not objReader.Item("PV") Is Nothing AndAlso Not objReader.Item("BitCount") Is Nothing Then
                                    Dim grNumber As Integer = CInt(objReader.Item("GR"))
                                    Dim pvNumber As Integer = CInt(objReader.Item("PV"))
                                    Dim bitCount As Integer = CInt(objReader.Item("BitCount"))
                                    numWords = CInt((bitCount / 16) - SkipWords)

                                    If CInt(objReader.Item("Chained")) > 0 Then
                                    End If
                                    pvNumber += SkipWords 'RecoverySkipWords
                                    ptr = pvNumber + numWords

                                    If grNumber >= 0 AndAlso grNumber <= 255 AndAlso pvNumber >= 0 AndAlso pvNumber <= 255 AndAlso ptr >= 0 AndAlso ptr <= 255 Then
                                        For i As Integer = 0 To (numWords - 1)
                                            Dim word As String = "Word_" & (i + 1).ToString
                                            If Not objReader.Item(word) Is Nothing Then
                                                Try
                                                    values(i) = CShort(objReader.Item(word))
                                                Catch exp As Exception
                                                    values(pvNumber + i) = 0 'convert value error...need default value
                                                End Try
                                            End If
                                            word = Nothing
                                        Next
                                        [Global].schreibepvxx(grNumber, pvNumber, numWords, values, 1)
                                    End If
                                End If
                            End If
                        End If

                        If Not objMySqlCommand Is Nothing Then
                            objMySqlCommand.Dispose()
                            objMySqlCommand = Nothing
                        End If
                        If Not objReader Is Nothing Then
                            If Not objReader.IsClosed Then objReader.Close()
                            objReader.Dispose()
                            objReader = Nothing
                        End If

                        bContinue = m_Segmente(SegmentNumber - 1).Verkettet
                        If bContinue Then SkipWords = 0
                        SegmentNumber += 1
                    Loop While (SegmentNumber <= 16) AndAlso (bContinue <> False)

                Catch exMy As MySqlException
                    errNumber = exMy.Number
                    errMess = exMy.Message
                Catch ex As Exception
                    errMess = ex.Message
                    '<Exception> is thrown if an error is detected
                Finally
                    strConnString = Nothing
                    If Not objconnection Is Nothing Then
                        If objconnection.State = ConnectionState.Open Then objconnection.Close()
                        objconnection.Dispose()
                        objconnection = Nothing
                    End If
                    If Not objMySqlCommand Is Nothing Then
                        objMySqlCommand.Dispose()
                        objMySqlCommand = Nothing
                    End If
                    If Not objReader Is Nothing Then
                        If Not objReader.IsClosed Then objReader.Close()
                        objReader = Nothing
                    End If
                End Try
        End Select

        'Set connection status
        If Not errMess Is Nothing Then
            Call DB_Logging("Recipe:LoadSQL()", errMess)
            connection.SetStatus(errNumber, errMess)
        Else
            connection.SetStatus(0, connection.Name & " Recipe:LoadSQL() OK")
        End If

        prefix = Nothing
        suffix = Nothing
        pvGR = Nothing
        break_ = Nothing
        errMess = Nothing
        connection = Nothing
    End Sub

    ''' <summary>
    ''' Deletes the named recipe row for Segment and for each segment chained after it, opening a
    ''' new connection for each segment. After each segment the status is set: 0 on success,
    ''' otherwise the error number or -1. A failure does not stop the chain.
    ''' </summary>
    Private Sub DeleteSQL(ByVal Rezeptname As String, ByVal Segment As Integer)
        If Rezeptname Is Nothing OrElse Rezeptname = String.Empty _
            OrElse Segment < 1 OrElse Segment > 16 Then
            Exit Sub
        End If
        Dim connection As DBConnection = m_dbConnection
        If connection Is Nothing Then Exit Sub
        Dim errNumber As Integer = -1
        Dim errMess As String = Nothing
        Dim pvGR As String = Nothing
        Dim isChained As Boolean = False
        Dim prefix As String = String.Empty
        Dim suffix As String = String.Empty

        Select Case connection.DBMS
            Case DBMS.Firebird
                prefix = """" 'CHR(34)
                suffix = """" 'CHR(34)
            Case DBMS.Microsoft_SQL_Server
                prefix = "[" 'CHR(91)
                suffix = "]" 'CHR(93)
            Case DBMS.MySQL
                prefix = "`" 'CHR(96)
                suffix = "`" 'CHR(96)
        End Select

        Do
            'SQL Firebird SQLClient MySQL
            Select Case connection.DBMS
                Case DBMS.Firebird
                    Dim strConnString As String = Nothing
                    Dim objconnection As FbConnection = Nothing
                    Dim objFbCommand As FbCommand = Nothing
                    Dim rowsAffected As Integer = 0
                    Try
                        strConnString = connection.getConnectString()
                        objconnection = New FbConnection(strConnString)
                        objconnection.Open()
                        ' As in LoadSQL, only the Firebird statement compares the upper-cased
                        ' name; the other two compare it as given.
                        objFbCommand = New FbCommand("DELETE FROM " & prefix & connection.Table & suffix & " WHERE UPPER(" & prefix & "Name" & suffix & ") = @name AND " & prefix & "Segment" & suffix & " = @segment", objconnection)
                        objFbCommand.Parameters.Add(New FbParameter("@name", Rezeptname.ToUpper))
                        objFbCommand.Parameters.Add(New FbParameter("@segment", Segment))
                        rowsAffected = objFbCommand.ExecuteNonQuery()

                    Catch ex As Exception
                        errMess = ex.Message
                        '<Exception> is thrown if an error is detected
                    Finally
                        strConnString = Nothing
                        If Not objconnection Is Nothing Then
                            If objconnection.State = ConnectionState.Open Then objconnection.Close()
                            objconnection.Dispose()
                            objconnection = Nothing
                        End If
                        If Not objFbCommand Is Nothing Then
                            objFbCommand.Dispose()
                            objFbCommand = Nothing
                        End If
                    End Try

                Case DBMS.Microsoft_SQL_Server
                    Dim strConnString As String = Nothing
                    Dim objconnection As SqlConnection = Nothing
                    Dim objSqlCommand As SqlCommand = Nothing
                    Dim rowsAffected As Integer = 0
                    Try
                        strConnString = connection.getConnectString()
                        objconnection = New SqlConnection(strConnString)
                        objconnection.Open()
                        objSqlCommand = New SqlCommand("DELETE FROM " & prefix & connection.Table & suffix & " WHERE " & prefix & "Name" & suffix & " = @name AND " & prefix & "Segment" & suffix & " = @segment", objconnection)
                        objSqlCommand.Parameters.Add(New SqlParameter("@name", Rezeptname))
                        objSqlCommand.Parameters.Add(New SqlParameter("@segment", Segment))
                        rowsAffected = objSqlCommand.ExecuteNonQuery()

                    Catch exsql As SqlException
                        errNumber = exsql.Number
                        errMess = exsql.Message
                    Catch ex As Exception
                        errMess = ex.Message
                        '<Exception> is thrown if an error is detected
                    Finally
                        strConnString = Nothing
                        If Not objconnection Is Nothing Then
                            If objconnection.State = ConnectionState.Open Then objconnection.Close()
                            objconnection.Dispose()
                            objconnection = Nothing
                        End If
                        If Not objSqlCommand Is Nothing Then
                            objSqlCommand.Dispose()
                            objSqlCommand = Nothing
                        End If
                    End Try

                    'MYSQL
                Case DBMS.MySQL
                    Dim strConnString As String = Nothing
                    Dim objconnection As MySqlConnection = Nothing
                    Dim objMySqlCommand As MySqlCommand = Nothing
                    Dim rowsAffected As Integer = 0
                    Try
                        strConnString = connection.getConnectString()
                        objconnection = New MySqlConnection(strConnString)
                        objconnection.Open()
                        objMySqlCommand = New MySqlCommand("DELETE FROM " & prefix & connection.Table & suffix & " WHERE " & prefix & "Name" & suffix & " = @name AND " & prefix & "Segment" & suffix & " = @segment", objconnection)
                        objMySqlCommand.Parameters.Add(New MySqlParameter("@name", Rezeptname))
                        objMySqlCommand.Parameters.Add(New MySqlParameter("@segment", Segment))
                        rowsAffected = objMySqlCommand.ExecuteNonQuery

                    Catch exMy As MySqlException
                        errNumber = exMy.Number
                        errMess = exMy.Message
                    Catch ex As Exception
                        errMess = ex.Message
                        '<Exception> is thrown if an error is detected
                    Finally
                        strConnString = Nothing
                        If Not objconnection Is Nothing Then
                            If objconnection.State = ConnectionState.Open Then objconnection.Close()
                            objconnection.Dispose()
                            objconnection = Nothing
                        End If
                        If Not objMySqlCommand Is Nothing Then
                            objMySqlCommand.Dispose()
                            objMySqlCommand = Nothing
                        End If
                    End Try
            End Select

            'Set connection status
            If Not errMess Is Nothing Then
                Call DB_Logging("Recipe:DeleteSQL:", errMess)
                connection.SetStatus(errNumber, errMess)
            Else
                connection.SetStatus(0, connection.Name & " Recipe:DeleteSQL() OK")
            End If

            ' The chain is followed through m_Segmente and ends after segment 16 or at the first
            ' unchained segment.
            isChained = m_Segmente(Segment - 1).Verkettet
            Segment += 1
        Loop While (Segment <= 16) AndAlso (isChained <> False)

        prefix = Nothing
        suffix = Nothing
        pvGR = Nothing
        errMess = Nothing
        connection = Nothing
    End Sub

    ''' <summary>
    ''' Makes sure the recipe table exists with enough word columns for the longest segment: it
    ''' creates the table or adds missing columns, but never drops or retypes them. It returns False
    ''' only when an exception occurred, and True when there is no connection.
    ''' </summary>
    Private Function CreateOrAlterTable() As Boolean
        Dim ok As Boolean = True
        Dim connection As DBConnection = m_dbConnection
        If connection Is Nothing Then Return ok

        Dim errNumber As Integer = -1
        Dim errMess As String = Nothing
        Dim prefix As String = String.Empty
        Dim suffix As String = String.Empty
        Dim ofsWd As Integer

        Select Case connection.DBMS
            Case DBMS.Firebird
                prefix = """" 'CHR(34), Double Quotation mark
                suffix = """" 'CHR(34), Double Quotation mark
            Case DBMS.Microsoft_SQL_Server
                prefix = "[" 'CHR(91), Left Square Bracket
                suffix = "]" 'CHR(93), Right Square Bracket
            Case DBMS.MySQL
                prefix = "`" 'CHR(96), Grave accent
                suffix = "`" 'CHR(96), Grave accent
        End Select

        'Calculate required words from segment bit count
        ofsWd = RezeptKopfLänge
        Dim segmentSpan As Integer
        Dim overallWords As Integer
        Dim numWords As Integer = 0
        For i As Integer = 0 To m_Segmente.Length - 1
            With m_Segmente(i)
                ' Unused segments are skipped without changing the chain state, so they neither
                ' count nor break a chain.
                If .SegmentAdr.BitAnzahl <= 0 Then Continue For

                'Number of recipe entries for segment i
                If segmentSpan = 0 Then
                    numWords = CInt(.SegmentAdr.BitAnzahl / 16) - ofsWd
                Else
                    numWords = CInt(.SegmentAdr.BitAnzahl / 16)
                End If
                'Save maximum recipe entry length (number of columns required)
                If numWords > overallWords Then overallWords = numWords

                'Calculate segment spanning
                If .Verkettet Then
                    ofsWd = 0
                    segmentSpan = -1
                Else
                    ofsWd = RezeptKopfLänge
                    segmentSpan = 0
                End If
            End With
        Next

        ' Six fixed columns plus the word columns. Their order is the VALUES order SaveSQL relies
        ' on.
        Dim columns(6 + overallWords - 1) As String
        Dim columnTypes(6 + overallWords - 1) As String
        columns(0) = "Name"
        columns(1) = "Segment"
        columns(2) = "GR"
        columns(3) = "PV"
        columns(4) = "BitCount"
        columns(5) = "Chained"
        For i As Integer = 6 To columns.Length - 1
            ' Word columns are numbered from 1, so column index 6 becomes Word_1, matching the
            ' names LoadSQL reads.
            columns(i) = "Word_" & (i - 5).ToString
        Next

        Select Case connection.DBMS
            Case DBMS.Firebird
                Dim strConnString As String = Nothing
                Dim strCmd As String = Nothing
                Dim objConnection As FbConnection = Nothing
                Dim objFbCommand As FbCommand = Nothing
                Dim objDataReader As FbDataReader = Nothing
                Dim objTableColumnsList As List(Of String) = Nothing
                Try

                    ' Word columns are SMALLINT on every DBMS, the signed 16-bit range of the
                    ' Short values stored. GR and PV use SMALLINT on Firebird and 0-255 TINYINT
                    ' types on the other two.
                    columnTypes(0) = "VARCHAR(20) NOT NULL" 'Name
                    columnTypes(1) = "SMALLINT NOT NULL" 'Segment
                    columnTypes(2) = "SMALLINT" 'GR
                    columnTypes(3) = "SMALLINT" 'PV
                    columnTypes(4) = "INTEGER" 'BitCount
                    columnTypes(5) = "SMALLINT" 'Chained
                    For i As Integer = 6 To columnTypes.Length - 1
                        columnTypes(i) = "SMALLINT"
                    Next

                    strConnString = connection.getConnectString()
                    objConnection = New FbConnection(strConnString)
                    objConnection.Open()
                    'Create Table...
                    objFbCommand = New FbCommand("SELECT COUNT(RDB$RELATION_NAME) FROM RDB$RELATIONS WHERE (RDB$RELATION_NAME = '" & connection.Table & "') AND RDB$VIEW_SOURCE IS NULL", objConnection)
                    Dim result As Integer = CInt(objFbCommand.ExecuteScalar())
                    If result <= 0 Then 'CREATE TABLE
                        'Create Command
                        strCmd = String.Empty
                        For i As Integer = 0 To columns.Length - 1
                            strCmd = strCmd & prefix & columns(i) & suffix & " " & columnTypes(i) & ", "
                        Next
                        ' The key (Name, Segment) allows one row per recipe and segment; SaveSQL
                        ' deletes before inserting because of it.
                        strCmd = strCmd & "PRIMARY KEY (" & prefix & columns(0) & suffix & ", " & prefix & columns(1) & suffix & ")"
                        objFbCommand.CommandText = "CREATE TABLE " & prefix & connection.Table & suffix & "( " & strCmd & " );"
                        Try
                            If DebugSQL AndAlso Not fr Is Nothing Then
                                Dim cmd_text As String = ""
                                cmd_text = objFbCommand.CommandText()
                                Call DB_Logging("Recipe:CreateorAlterTable:" & cmd_text, "")
                            End If
                        Catch exp As Exception
                        End Try
                        objFbCommand.ExecuteNonQuery()
                    Else 'ALTER TABLE
                        'Columns ermitteln
                        objFbCommand = New FbCommand("SELECT RDB$FIELD_NAME FROM RDB$RELATION_FIELDS WHERE RDB$RELATION_NAME = '" & connection.Table & "'", objConnection)
                        objDataReader = objFbCommand.ExecuteReader()
                        objTableColumnsList = New List(Of String)()
                        'Read SQL-Table columns
                        Do While objDataReader.Read()
                            If Not objDataReader.Item("RDB$FIELD_NAME") Is Nothing Then
                                objTableColumnsList.Add(objDataReader.Item("RDB$FIELD_NAME").ToString.Trim)
                            End If
                        Loop
                        objDataReader.Close()
                        For i As Integer = 0 To columns.Length - 1
                            Dim found As Boolean = False
                            For j As Integer = 0 To objTableColumnsList.Count - 1
                                ' Column names are compared ignoring case. Only columns absent
                                ' from the table are added, so existing data stays in place and
                                ' the table only grows.
                                If String.Compare(columns(i), objTableColumnsList(j), True) = 0 Then
                                    found = True
                                    Exit For
                                End If
                            Next
                            If found = False Then 'Fehlende Column anfügen...
                                objFbCommand.CommandText = "ALTER TABLE " & prefix & connection.Table & suffix & " ADD " & prefix & columns(i) & suffix & " " & columnTypes(i)
                                Try
                                    If DebugSQL AndAlso Not fr Is Nothing Then
                                        Dim cmd_text As String = ""
                                        cmd_text = objFbCommand.CommandText()
                                        Call DB_Logging("Recipe:CreateorAlterTable:" & cmd_text, "")
                                    End If
                                Catch exp As Exception
                                End Try
                                objFbCommand.ExecuteNonQuery()
                            End If
                        Next
                    End If

                Catch ex As Exception
                    ok = False
                    errMess = ex.Message
                    '<Exception> is thrown if an error is detected
                Finally
                    strConnString = Nothing
                    strCmd = Nothing
                    If Not objConnection Is Nothing Then
                        If objConnection.State = ConnectionState.Open Then objConnection.Close()
                        objConnection.Dispose()
                        objConnection = Nothing
                    End If
                    If Not objFbCommand Is Nothing Then
                        objFbCommand.Dispose()
                        objFbCommand = Nothing
                    End If
                    If Not objDataReader Is Nothing Then
                        If Not objDataReader.IsClosed Then objDataReader.Close()
                        objDataReader = Nothing
                    End If
                    If Not objTableColumnsList Is Nothing Then
                        objTableColumnsList.Clear()
                        objTableColumnsList = Nothing
                    End If
                End Try
            Case DBMS.Microsoft_SQL_Server
                Dim strConnString As String = Nothing
                Dim strCmd As String = Nothing
                Dim objConnection As SqlConnection = Nothing
                Dim objSqlCommand As SqlCommand = Nothing
                Dim objDataReader As SqlDataReader = Nothing
                Dim objTableColumnsList As List(Of String) = Nothing
                Try

                    columnTypes(0) = "VARCHAR(20) NOT NULL" 'Name
                    columnTypes(1) = "TINYINT NOT NULL" 'Segment
                    columnTypes(2) = "TINYINT" 'GR
                    columnTypes(3) = "TINYINT" 'PV
                    columnTypes(4) = "INT" 'BitCount
                    columnTypes(5) = "TINYINT" 'Chained
                    For i As Integer = 6 To columnTypes.Length - 1
                        columnTypes(i) = "SMALLINT"
                    Next

                    strConnString = connection.getConnectString()
                    'Create Command
                    strCmd = String.Empty
                    For i As Integer = 0 To columns.Length - 1
                        strCmd = strCmd & prefix & columns(i) & suffix & " " & columnTypes(i) & ", "
                    Next
                    strCmd = strCmd & "PRIMARY KEY (" & prefix & columns(0) & suffix & ", " & prefix & columns(1) & suffix & ")"

                    objConnection = New SqlConnection(strConnString)
                    objConnection.Open()
                    'Create Table...
                    objSqlCommand = New SqlCommand("If NOT EXISTS ( SELECT [name] FROM sys.tables WHERE [name] = '" & connection.Table & "' ) CREATE TABLE " & prefix & connection.Table & suffix & " (" & strCmd & ");", objConnection)
                    Try
                        If DebugSQL AndAlso Not fr Is Nothing Then
                            Dim cmd_text As String = ""
                            cmd_text = objSqlCommand.CommandText()
                            Call DB_Logging("Recipe:CreateorAlterTable:" & cmd_text, "")
                        End If
                    Catch exp As Exception
                    End Try
                    objSqlCommand.ExecuteNonQuery()
                    'ALTER TABLE
                    objSqlCommand.CommandText = "SELECT [COLUMN_NAME] FROM INFORMATION_SCHEMA.COLUMNS WHERE [TABLE_NAME] = '" & connection.Table & "'"
                    objDataReader = objSqlCommand.ExecuteReader()
                    objTableColumnsList = New List(Of String)()
                    'Read SQL-Table columns
                    Do While objDataReader.Read()
                        If Not objDataReader.Item("COLUMN_NAME") Is Nothing Then
                            objTableColumnsList.Add(objDataReader.Item("COLUMN_NAME").ToString.Trim)
                        End If
                    Loop
                    objDataReader.Close()
                    For i As Integer = 0 To columns.Length - 1
                        Dim found As Boolean = False
                        For j As Integer = 0 To objTableColumnsList.Count - 1
                            If String.Compare(columns(i), objTableColumnsList(j), True) = 0 Then
                                found = True
                                Exit For
                            End If
                        Next
                        If found = False Then 'Fehlende Column anfügen...
                            objSqlCommand.CommandText = "ALTER TABLE " & prefix & connection.Table & suffix & " ADD " & prefix & columns(i) & suffix & " " & columnTypes(i)
                            Try
                                If DebugSQL AndAlso Not fr Is Nothing Then
                                    Dim cmd_text As String = ""
                                    cmd_text = objSqlCommand.CommandText()
                                    Call DB_Logging("Recipe:CreateorAlterTable:" & cmd_text, "")
                                End If
                            Catch exp As Exception
                            End Try
                            objSqlCommand.ExecuteNonQuery()
                        End If
                    Next

                Catch exsql As SqlException
                    ok = False
                    errNumber = exsql.Number
                    errMess = exsql.Message
                Catch ex As Exception
                    ok = False
                    errMess = ex.Message
                    '<Exception> is thrown if an error is detected
                Finally
                    strConnString = Nothing
                    strCmd = Nothing
                    If Not objConnection Is Nothing Then
                        If objConnection.State = ConnectionState.Open Then objConnection.Close()
                        objConnection.Dispose()
                        objConnection = Nothing
                    End If
                    If Not objSqlCommand Is Nothing Then
                        objSqlCommand.Dispose()
                        objSqlCommand = Nothing
                    End If
                    If Not objDataReader Is Nothing Then
                        If Not objDataReader.IsClosed Then objDataReader.Close()
                        objDataReader = Nothing
                    End If
                    If Not objTableColumnsList Is Nothing Then
                        objTableColumnsList.Clear()
                        objTableColumnsList = Nothing
                    End If
                End Try
            Case DBMS.MySQL
                Dim strConnString As String = Nothing
                Dim strCmd As String = Nothing
                Dim objconnection As MySqlConnection = Nothing
                Dim objMySqlCommand As MySqlCommand = Nothing
                Dim objDataReader As MySqlDataReader = Nothing
                Dim objTableColumnsList As List(Of String) = Nothing
                Try

                    columnTypes(0) = "VARCHAR(20) NOT NULL" 'Name
                    columnTypes(1) = "TINYINT UNSIGNED NOT NULL" 'Segment
                    columnTypes(2) = "TINYINT UNSIGNED" 'GR
                    columnTypes(3) = "TINYINT UNSIGNED" 'PV
                    columnTypes(4) = "INT" 'BitCount
                    columnTypes(5) = "TINYINT UNSIGNED" 'Chained
                    For i As Integer = 6 To columnTypes.Length - 1
                        columnTypes(i) = "SMALLINT"
                    Next

                    strConnString = connection.getConnectString()
                    'Create Command
                    strCmd = String.Empty
                    For i As Integer = 0 To columns.Length - 1
                        strCmd = strCmd & prefix & columns(i) & suffix & " " & columnTypes(i) & ", "
                    Next
                    strCmd = strCmd & "PRIMARY KEY (" & prefix & columns(0) & suffix & ", " & prefix & columns(1) & suffix & ")"

                    objconnection = New MySqlConnection(strConnString)
                    objconnection.Open()
                    'Create Table...
                    objMySqlCommand = New MySqlCommand("CREATE TABLE IF NOT EXISTS " & prefix & connection.Table & suffix & " (" & strCmd & ") ENGINE=MYISAM;", objconnection)
                    Try
                        If DebugSQL AndAlso Not fr Is Nothing Then
                            Dim cmd_text As String = ""
                            cmd_text = objMySqlCommand.CommandText()
                            Call DB_Logging("Recipe:CreateorAlterTable:" & cmd_text, "")
                        End If
                    Catch exp As Exception
                    End Try
                    objMySqlCommand.ExecuteNonQuery()
                    'ALTER TABLE
                    objMySqlCommand.CommandText = "SHOW COLUMNS FROM " & prefix & connection.Table & suffix
                    objDataReader = objMySqlCommand.ExecuteReader
                    objTableColumnsList = New List(Of String)()
                    'Read SQL-Table columns
                    Do While objDataReader.Read()
                        If Not objDataReader.Item("Field") Is Nothing Then
                            objTableColumnsList.Add(objDataReader.Item("Field").ToString.Trim)
                        End If
                    Loop
                    objDataReader.Close()
                    For i As Integer = 0 To columns.Length - 1
                        Dim found As Boolean = False
                        For j As Integer = 0 To objTableColumnsList.Count - 1
                            If String.Compare(columns(i), objTableColumnsList(j), True) = 0 Then
                                found = True
                                Exit For
                            End If
                        Next
                        If found = False Then 'Fehlende Column anfügen...
                            objMySqlCommand.CommandText = "ALTER TABLE " & prefix & connection.Table & suffix & " ADD " & prefix & columns(i) & suffix & " " & columnTypes(i)
                            Try
                                If DebugSQL AndAlso Not fr Is Nothing Then
                                    Dim cmd_text As String = ""
                                    cmd_text = objMySqlCommand.CommandText()
                                    Call DB_Logging("Recipe:CreateorAlterTable:" & cmd_text, "")
                                End If
                            Catch exp As Exception
                            End Try
                            objMySqlCommand.ExecuteNonQuery()
                        End If
                    Next

                Catch exMy As MySqlException
                    ok = False
                    errNumber = exMy.Number
                    errMess = exMy.Message
                Catch ex As Exception
                    ok = False
                    errMess = ex.Message
                    '<Exception> is thrown if an error is detected
                Finally
                    strConnString = Nothing
                    strCmd = Nothing
                    If Not objconnection Is Nothing Then
                        If objconnection.State = ConnectionState.Open Then objconnection.Close()
                        objconnection.Dispose()
                        objconnection = Nothing
                    End If
                    If Not objMySqlCommand Is Nothing Then
                        objMySqlCommand.Dispose()
                        objMySqlCommand = Nothing
                    End If
                    If Not objDataReader Is Nothing Then
                        If Not objDataReader.IsClosed Then objDataReader.Close()
                        objDataReader = Nothing
                    End If
                    If Not objTableColumnsList Is Nothing Then
                        objTableColumnsList.Clear()
                        objTableColumnsList = Nothing
                    End If
                End Try
        End Select

        ' The error is logged once. The caller sees only the False result, which keeps
        ' m_DBTableInitialized unset.
        If Not errMess Is Nothing Then
            Call DB_Logging("Recipe:CreateorAlterTable:", errMess)
            errMess = Nothing
        End If

        prefix = Nothing
        suffix = Nothing
        connection = Nothing
        Return ok
    End Function

    ''' <summary>
    ''' Returns the trimmed names stored for one segment, used by the button dialogs. It returns
    ''' Nothing for an invalid segment, a missing connection, no rows, or an error before any row
    ''' was read; errors are logged.
    ''' </summary>
    Private Function GetRecipeNames(ByVal segment As Integer) As String()
        Dim names As New List(Of String)()
        If segment < 1 OrElse segment > 16 Then Return Nothing
        Dim connection As DBConnection = m_dbConnection
        If connection Is Nothing Then Return Nothing

        Dim errNumber As Integer = -1
        Dim errMess As String = Nothing
        Dim prefix As String = String.Empty
        Dim suffix As String = String.Empty

        Select Case connection.DBMS
            Case DBMS.Firebird
                prefix = """" 'CHR(34), Double Quotation mark
                suffix = """" 'CHR(34), Double Quotation mark
            Case DBMS.Microsoft_SQL_Server
                prefix = "[" 'CHR(91), Left Square Bracket
                suffix = "]" 'CHR(93), Right Square Bracket
            Case DBMS.MySQL
                prefix = "`" 'CHR(96), Grave accent
                suffix = "`" 'CHR(96), Grave accent
        End Select

        Select Case connection.DBMS
            Case DBMS.Firebird
                Dim strConnString As String = Nothing
                Dim objconnection As FbConnection = Nothing
                Dim objFbCommand As FbCommand = Nothing
                Dim objReader As FbDataReader = Nothing
                Try
                    strConnString = connection.getConnectString()
                    objconnection = New FbConnection(strConnString)
                    objconnection.Open()

                    ' The segment number is compared as a quoted literal, so the database converts
                    ' it to the column's integer type.
                    objFbCommand = New FbCommand("SELECT " & prefix & "Name" & suffix & " FROM " & prefix & connection.Table & suffix & " WHERE " & prefix & "Segment" & suffix & " = '" & segment.ToString & "'", objconnection)
                    Try
                        If DebugSQL AndAlso Not fr Is Nothing Then
                            Dim cmd_text As String = objFbCommand.CommandText()
                            Call DB_Logging("Recipe:GetRecipeNames:" & cmd_text, "")
                        End If
                    Catch exp As Exception
                    End Try

                    objReader = objFbCommand.ExecuteReader()
                    Do While objReader.Read
                        If Not objReader.Item("Name") Is Nothing Then 'datatype is string
                            names.Add(objReader.Item("Name").ToString.Trim)
                        End If
                    Loop

                Catch ex As Exception
                    errMess = ex.Message
                    '<Exception> is thrown if an error is detected
                Finally
                    strConnString = Nothing
                    If Not objconnection Is Nothing Then
                        If objconnection.State = ConnectionState.Open Then objconnection.Close()
                        objconnection.Dispose()
                        objconnection = Nothing
                    End If
                    If Not objFbCommand Is Nothing Then
                        objFbCommand.Dispose()
                        objFbCommand = Nothing
                    End If
                    If Not objReader Is Nothing Then
                        If Not objReader.IsClosed Then objReader.Close()
                        objReader = Nothing
                    End If
                End Try

            Case DBMS.Microsoft_SQL_Server
                Dim strConnString As String = Nothing
                Dim objconnection As SqlConnection = Nothing
                Dim objSqlCommand As SqlCommand = Nothing
                Dim objReader As SqlDataReader = Nothing
                Try
                    strConnString = connection.getConnectString()
                    objconnection = New SqlConnection(strConnString)
                    objconnection.Open()

                    objSqlCommand = New SqlCommand("SELECT " & prefix & "Name" & suffix & " FROM " & prefix & connection.Table & suffix & " WHERE " & prefix & "Segment" & suffix & " = '" & segment.ToString & "'", objconnection)

                    Try
                        If DebugSQL AndAlso Not fr Is Nothing Then
                            Dim cmd_text As String = objSqlCommand.CommandText()
                            Call DB_Logging("Recipe:GetRecipeNames:" & cmd_text, "")
                        End If
                    Catch exp As Exception
                    End Try

                    objReader = objSqlCommand.ExecuteReader()
                    Do While objReader.Read
                        If Not objReader.Item("Name") Is Nothing Then
                            names.Add(objReader.Item("Name").ToString.Trim)
                        End If
                    Loop

                Catch exsql As SqlException
                    errNumber = exsql.Number
                    errMess = exsql.Message
                Catch ex As Exception
                    errMess = ex.Message
                    '<Exception> is thrown if an error is detected
                Finally
                    strConnString = Nothing
                    If Not objconnection Is Nothing Then
                        If objconnection.State = ConnectionState.Open Then objconnection.Close()
                        objconnection.Dispose()
                        objconnection = Nothing
                    End If
                    If Not objSqlCommand Is Nothing Then
                        objSqlCommand.Dispose()
                        objSqlCommand = Nothing
                    End If
                    If Not objReader Is Nothing Then
                        If Not objReader.IsClosed Then objReader.Close()
                        objReader = Nothing
                    End If
                End Try

            Case DBMS.MySQL
                Dim strConnString As String = Nothing
                Dim objconnection As MySqlConnection = Nothing
                Dim objMySqlCommand As MySqlCommand = Nothing
                Dim objReader As MySqlDataReader = Nothing
                Try
                    strConnString = connection.getConnectString()
                    objconnection = New MySqlConnection(strConnString)
                    objconnection.Open()

                    objMySqlCommand = New MySqlCommand("SELECT " & prefix & "Name" & suffix & " FROM " & prefix & connection.Table & suffix & " WHERE " & prefix & "Segment" & suffix & " = '" & segment.ToString & "'", objconnection)
                    Try
                        If DebugSQL AndAlso Not fr Is Nothing Then
                            Dim cmd_text As String = objMySqlCommand.CommandText()
                            Call DB_Logging("Recipe:GetRecipeNames:" & cmd_text, "")
                        End If
                    Catch exp As Exception
                    End Try
                    objReader = objMySqlCommand.ExecuteReader
                    Do While objReader.Read
                        If Not objReader.Item("Name") Is Nothing Then 'datatype is varchar
                            names.Add(objReader.Item("Name").ToString.Trim)
                        End If
                    Loop

                Catch exMy As MySqlException
                    errNumber = exMy.Number
                    errMess = exMy.Message
                Catch ex As Exception
                    errMess = ex.Message
                    '<Exception> is thrown if an error is detected
                Finally
                    strConnString = Nothing
                    If Not objconnection Is Nothing Then
                        If objconnection.State = ConnectionState.Open Then objconnection.Close()
                        objconnection.Dispose()
                        objconnection = Nothing
                    End If
                    If Not objMySqlCommand Is Nothing Then
                        objMySqlCommand.Dispose()
                        objMySqlCommand = Nothing
                    End If
                    If Not objReader Is Nothing Then
                        If Not objReader.IsClosed Then objReader.Close()
                        objReader = Nothing
                    End If
                End Try

        End Select

        If Not errMess Is Nothing Then
            Call DB_Logging("Recipe:GetRecipeNames:", errMess)
        End If

        prefix = Nothing
        suffix = Nothing
        errMess = Nothing
        connection = Nothing

        ' An empty list becomes Nothing, and every caller checks for Nothing before showing a
        ' dialog.
        If Not (names Is Nothing) AndAlso names.Count > 0 Then Return names.ToArray()
        Return Nothing
    End Function

#End Region

    ''' <summary>
    ''' The numeric values go into the worker thread name, and Rezept_Threaded accepts only these
    ''' two.
    ''' </summary>
    Private Enum RezeptModus
        Laden = 0
        Speichern = 1
    End Enum

    ''' <summary>
    ''' A value type: copying an element, as the For Each in PrüfeSegmente does, gives an
    ''' independent copy.
    ''' </summary>
    Private Structure Segment
        ''' <summary>
        ''' Segment number starting at 1, equal to the array index plus one.
        ''' </summary>
        Public Index As Integer
        Public SegmentAdr As ModGlobal.PVADR
        ''' <summary>
        ''' True when the next segment continues this recipe; it is always False for segment 16.
        ''' </summary>
        Public Verkettet As Boolean
    End Structure

End Class
