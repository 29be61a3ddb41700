' Shared helpers and type definitions for the program. They cover file-name checks, umlaut
' transliteration, loading embedded images, bounded debug and DRANETRA message queues, a Shell
' sort, a bounded stack of picture entries, a memory log file, lookup of named database
' connections for DataTables, window placement on the primary screen, and expansion of path
' placeholders. DebugMeldung fills the two message queues, and it locks each queue while changing
' it. GetDatatable and CloseDataTable both resolve names through GetMyDBConnection and share the
' Used_by_RDLC flag on the connection it returns. Projekt_Type.Initialize must run before its
' arrays are used.
Option Strict Off
Option Explicit On

Imports System.IO
Imports VB = Microsoft.VisualBasic

Partial Public Module ModGlobal
    ''' <summary>
    ''' Checks the characters of the fixed set in their order in S, not in their order in Filename,
    ''' and returns the first one found. For "a/b:c" the result is ":", because ":" comes before "/"
    ''' in S. An empty string means none of them occurs.
    ''' </summary>
    Public Function CheckFileName(ByVal Filename As String) As String
        Dim i As Integer
        Dim S As String
        S = "<>?:|\/*" & Chr(34)
        For i = 1 To S.Length
            If InStr(1, Filename, Mid(S, i, 1)) > 0 Then
                Return Mid(S, i, 1)
            End If
        Next
        Return ""
    End Function

    ''' <summary>
    ''' dieser baustein wandelt alle deutschen umlaute in ihre zweischreibweise um
    ''' </summary>
    ''' <param name="Instring">string der gewandelt werden soll</param>
    ''' <returns>der gewandelte Text</returns>
    Public Function Umlautewandeln(ByVal Instring As String) As String
        ' Copies the text one character at a time with 1-based Mid, and replaces each umlaut and ß
        ' with two letters, so "Größe" becomes "Groesse". Instring must not be Nothing, because
        ' its Length is read before the loop.
        Dim w As New Text.StringBuilder(Instring.Length)
        For i = 1 To Instring.Length
            Select Case Mid(Instring, i, 1)
                Case "Ö" : w.Append("Oe")
                Case "ö" : w.Append("oe")
                Case "Ä" : w.Append("Ae")
                Case "ä" : w.Append("ae")
                Case "Ü" : w.Append("Ue")
                Case "ü" : w.Append("ue")
                Case "ß" : w.Append("ss")
                Case Else : w.Append(Mid(Instring, i, 1))
            End Select
        Next i

        Return w.ToString
    End Function
''' <summary>
''' Reads an image embedded in the executing assembly under the "CALROZO." prefix. Any failure falls
''' back to GetLeereBitmap with the same name.
''' </summary>
Public Function GetImageFromResource(ByVal Name As String) As Bitmap
    Dim ASM As Reflection.Assembly
    Dim ASMName As String
    Dim Stream As System.IO.Stream
    ' asm name must be the entry in the properties of the project....
    ASMName = ""
    ASMName = "CALROZO."
    ASMName = "CALROZO."
    ASM = System.Reflection.Assembly.GetExecutingAssembly

    Try
        ' Looks up "CALROZO." & Name first, then "CALROZO.Resources." & Name.
        Stream = ASM.GetManifestResourceStream(ASMName & Name)
        If Stream Is Nothing Then Stream = ASM.GetManifestResourceStream(ASMName & "Resources." & Name)
        ' If neither resource name exists, Stream is Nothing and the Bitmap constructor throws, so
        ' the Catch returns GetLeereBitmap(Name) instead.
        GetImageFromResource = New Bitmap(Stream)
        Stream.Close()
        Stream = Nothing
        ASM = Nothing
    Catch ex As Exception
        GetImageFromResource = GetLeereBitmap(Name)
    End Try
End Function
    ''' <summary>
    ''' Routes a message text by DTyp: 1 and 2 go to DEBUGMeldungen, and every other value goes to
    ''' DRANETRAMeldungen after the DRANETRA(n) filter.
    ''' </summary>
    Public Sub DebugMeldung(ByVal Dummy As String, Optional ByVal DTyp As Integer = 0)
        Dim Dummy_Rückgabe As String
        Select Case DTyp
            Case 1, 2 ' Debugmeldung der Basic des Designers
                SyncLock (DEBUGMeldungen)
                    ' A full queue drops its oldest entry before the new one is added. The check
                    ' is Count > MaxDEBUGMeldungen, so the queue holds at most MaxDEBUGMeldungen +
                    ' 1 messages.
                    If DEBUGMeldungen.Count > MaxDEBUGMeldungen Then
                        Dummy_Rückgabe = DEBUGMeldungen.Dequeue
                    End If
                    DEBUGMeldungen.Enqueue(Dummy)
                End SyncLock
                ' Only type 1 is also written to the log, and only while SCRIPT_DEBUG_LOG is set.
                ' Type 2 stays in the queue only.
                If DTyp = 1 Then
                    If SCRIPT_DEBUG_LOG Then ModLOGGING.Write_DRANETRA_LOG(-1, Dummy)
                End If
            Case Else
                If DRANETRA_LOG_DATA Then

                End If
                ' All other types go through the DRANETRA filter into DRANETRAMeldungen. The lock keeps
                ' concurrent callers from changing the queue at the same time.
                SyncLock (DRANETRAMeldungen)
                    Dim freigegeben = True
                    Dim Pos As Integer
                    Dim Enden As Integer
                    Dim Inhalt As String
                    Enden = -1
                    ' The search uses an upper-cased copy, so "dranetra(" matches too. Pos is
                    ' 1-based, and 0 means no marker, which leaves Enden at -1 and lets the
                    ' message through.
                    Pos = VB.InStr(1, Dummy.ToUpper, "DRANETRA(")
                    If Pos > 0 Then
                        ' The search for ")" starts inside the marker at Pos + 4, so the first ")"
                        ' after the marker ends the number.
                        Enden = VB.InStr(Pos + 4, Dummy.ToUpper, ")")
                        If Enden > Pos Then
                            Inhalt = ""
                            ' "DRANETRA(" is 9 characters, so the number starts at Pos + 9. For "x
                            ' DRANETRA(3) y", Pos is 3 and Enden is 13, giving Mid(Dummy, 12, 1) =
                            ' "3".
                            Inhalt = Mid(Dummy, Pos + 9, Enden - Pos - 9)
                            If Inhalt.Length > 0 Then
                                Try
                                    ' The number in DRANETRA(n) counts from 1 and the filter array from
                                    ' 0, so "DRANETRA(3) ..." is checked against dranetra_DEBUG_Filter(2). A
                                    ' value that CInt cannot convert sets Enden to -1, and the
                                    ' message is kept.
                                    Enden = CInt(Inhalt)
                                    Enden -= 1
                                Catch ex As Exception
                                    Enden = -1
                                End Try
                            End If
                        End If
                    End If
                    ' freigegeben starts as True. A parsed filter index can only turn it False
                    ' through a False entry in dranetra_DEBUG_Filter, and without an index the
                    ' message is always queued.
                    If Enden > -1 Then
                        If dranetra_DEBUG_Filter(Enden) = False Then
                            freigegeben = False
                        Else
                            freigegeben = True
                        End If
                    Else
                    End If
                    If freigegeben Then
                        ' Same bound as the debug queue: at most MaxDRANETRAMeldungen + 1 entries, with
                        ' the oldest dropped first.
                        If DRANETRAMeldungen IsNot Nothing AndAlso DRANETRAMeldungen.Count > MaxDRANETRAMeldungen Then
                            Dummy_Rückgabe = DRANETRAMeldungen.Dequeue()
                        End If
                        DRANETRAMeldungen.Enqueue(Dummy)
                    End If
                End SyncLock
        End Select
    End Sub
    ''' <summary>
    ''' Loads the whole image from disk just to read its dimensions.
    ''' </summary>
    Public Function GetPictureSize(ByVal Filename As String) As Size
        ' diese funktion öffnet ein bitmap und liefert die größe des bitmaps zurück
        If File.Exists(Filename) Then
            Dim Bild As New Bitmap(Filename)
            Dim g As Size
            g = Bild.Size
            ' The Bitmap is disposed at once, because GDI+ keeps the source file locked while the
            ' bitmap is alive.
            Bild.Dispose()
            Bild = Nothing
            Return g
        End If
    End Function

    ''' <summary>
    ''' Sorts the first size elements of a in place with VB's string &gt; comparison. The gap starts
    ''' at size / 3 and is divided by 3 on each pass, and the last pass always has gap 1, which is a
    ''' plain insertion sort. For size 5 the gaps are 2 and then 1. For size 0 the outer loop never
    ''' runs.
    ''' </summary>
    Public Sub ShellSortString(ByRef a As String(), ByVal size As Long)
        Dim [step] As Long
        Dim i As Long
        Dim j As Long
        Dim Zwischenwert As String

        [step] = size
        Do While [step] >= 1
            ' CLng rounds, so 10 / 3 gives 3 and 5 / 3 gives 2. Values below 1 are raised to 1 so
            ' that the final pass happens.
            [step] = CLng([step] / 3)
            If [step] < 1 Then [step] = 1
            For i = 0 To [step] - 1
                j = i + [step]
                Do While j <= size - 1
                    Dim k As Long
                    k = j
                    ' Moves a(k) back along its gap chain while its predecessor is larger. The
                    ' check on k - step stops at the start of the chain before the array is
                    ' indexed below 0.
                    Do While a(k - [step]) > a(k)
                        Zwischenwert = a(k - [step])
                        a(k - [step]) = a(k)
                        a(k) = Zwischenwert
                        k = k - [step]
                        If k - [step] < 0 Then Exit Do
                    Loop
                    j = j + [step]
                Loop
            Next
            If [step] = 1 Then Exit Do
        Loop
    End Sub
    ''' <summary>
    ''' A bounded stack of PicturePushPop_struct entries. Zeiger is both the count and the index of
    ''' the top entry. Slot 0 holds the first entry ever pushed, and that entry is returned when the
    ''' stack is empty.
    ''' </summary>
    Class PushPopListPictures
        Private m_Max As Integer
        Private Zeiger As Integer
        Private a_I() As PicturePushPop_struct
        Public Sub New()
            ' die limite bei dieser Klasse ist nur das push
            Zeiger = 0
            ' m_Max of a new instance is still 0 here, so this constructor always uses a capacity
            ' of 256.
            If m_Max = 0 Then m_Max = 256
            ' ReDim with the upper bound m_Max creates m_Max + 1 slots, which leaves room for slot
            ' 0 plus m_Max stacked entries.
            ReDim a_I(m_Max)
            For i As Integer = 0 To m_Max
                a_I(i).PictureNumber = 0
                a_I(i).Bild_Offset_station = ""
                a_I(i).Bild_Offset_Datenbereich = ""
                a_I(i).Bild_Offset_offset = ""
            Next
        End Sub
        Public Sub New(ByVal Max As Integer)
            Zeiger = 0
            m_Max = Max
            ReDim a_I(m_Max)
            For i As Integer = 0 To m_Max
                a_I(i).PictureNumber = 0
                a_I(i).Bild_Offset_station = ""
                a_I(i).Bild_Offset_Datenbereich = ""
                a_I(i).Bild_Offset_offset = ""
            Next
        End Sub
        Public Function Count() As Integer
            Return Zeiger
        End Function
        ''' <summary>
        ''' Returns the top entry and resets its slot. The local t is a fresh structure, so its
        ''' numbers are 0 and its strings are set empty.
        ''' </summary>
        Public Function Pop() As PicturePushPop_struct
            Dim w As PicturePushPop_struct
            Dim t As PicturePushPop_struct
            w = a_I(Zeiger)
            ' With Zeiger at 0 nothing is removed. After pushing 5 and then 7, pops return 7, then
            ' 5, and then 5 again from slot 0.
            If Zeiger > 0 Then
                t.Bild_Offset_station = ""
                t.Bild_Offset_Datenbereich = ""
                t.Bild_Offset_offset = ""
                a_I(Zeiger) = t
            Else
                Return a_I(0)
            End If
            Zeiger -= 1
            If Zeiger < 0 Then Zeiger = 0
            Return w
        End Function
        ''' <summary>
        ''' Adds an entry on top. Pushing the same PictureNumber as the current top is ignored, so
        ''' repeated pushes of one picture store it only once.
        ''' </summary>
        Public Sub Push(ByVal m_i As PicturePushPop_struct)
            If Zeiger < m_Max Then
                If Zeiger > 0 AndAlso a_I(Zeiger).PictureNumber = m_i.PictureNumber Then
                    Exit Sub
                End If
                Zeiger += 1
                a_I(Zeiger) = m_i
                ' The first push also copies the entry into slot 0. That copy is what Pop returns
                ' once the stack is empty.
                If Zeiger = 1 Then
                    ' den Initialwert eintragen
                    a_I(Zeiger - 1) = m_i
                End If
            Else
                ' When the stack is full, every slot moves down by one and the oldest is lost. The
                ' new entry goes to slot m_Max, Zeiger stays at m_Max, and the duplicate check is
                ' not applied.
                For i = 1 To m_Max
                    a_I(i - 1) = a_I(i)
                Next
                a_I(Zeiger) = m_i
            End If
        End Sub
    End Class

    Public Delegate Sub DG_EnableTableRedraw()

    Public Delegate Sub DG_GUI_ScriptÄnderung()

    Public Delegate Sub DG_Invalidate_all_fields_or_list()

    ''' <summary>
    ''' Holds the last memory reading written by MemoryStatus2Disk. The value 0 makes the next call
    ''' start a new file.
    ''' </summary>
    Dim jf As Double
    ''' <summary>
    ''' Appends one line with the available physical memory and the caller's text to MEMSTATUS.TXT.
    ''' The file name is appended directly to m_appPath, so that folder path needs its trailing
    ''' separator.
    ''' </summary>
    Public Sub MemoryStatus2Disk(ByVal Instring As String)
        Try
            Dim F As System.IO.FileStream
            Dim W As Byte()
            Dim FileName As String
            Dim Inhalt As String
            F = Nothing
            FileName = m_appPath & "MEMSTATUS.TXT"

            ' On the first call the old file is deleted and created anew. Later calls open it for
            ' appending.
            If jf = 0 Then
                If File.Exists(FileName) Then File.Delete(FileName)
                F = New FileStream(FileName, FileMode.CreateNew)
            Else
                F = File.Open(FileName, FileMode.Append, FileAccess.Write)
            End If

            Dim data As Double
            data = -1
            Dim text As String = String.Empty

            text = String.Empty
            data = GetAvailablePhysicalMemory(text)
            If jf = 0 Then
                Inhalt = "Start=" + data.ToString + " " + Instring
            Else
                ' Later lines show the previous and the current reading, for example "2048->1900
                ' step". The first line has the form "Start=2048 step".
                Inhalt = jf.ToString + "->" + data.ToString + " " + Instring
            End If
            ' If the reading returns 0, jf becomes 0 again, and the next call recreates the file.
            jf = data

            Inhalt += vbNewLine

            W = System.Text.Encoding.Default.GetBytes(Inhalt)

            F.Write(W, 0, W.Length)

            F.Close()

        Catch ex As Exception
            ' Any error during the write, including file access, is shown in a message box rather
            ' than passed to the caller.
            MsgBox("error memstatus " & vbNewLine & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Clears the data of a named connection, but only when GetDatatable marked it with
    ''' Used_by_RDLC. The function returns Nothing, and exceptions are swallowed.
    ''' </summary>
    Public Function CloseDataTable(dbConnection As String) As Object
        Dim myDBConnection = ModGlobal.GetMyDBConnection(dbConnection)

        Try
            If myDBConnection IsNot Nothing Then
                If myDBConnection.Used_by_RDLC = True Then
                    myDBConnection.Used_by_RDLC = False
                    myDBConnection.Clear_DataTable_Data()
                End If
            End If
        Catch ex As Exception

        Finally
            myDBConnection = Nothing
        End Try

    End Function

    ''' <summary>
    ''' Returns the cached DataTable of a named connection. If no table is cached and the connection
    ''' is idle, it fetches the data first and blocks until the fetch is done. It returns Nothing
    ''' for an unknown name, for an empty fetch result and on exceptions.
    ''' </summary>
    Public Function GetDatatable(dbConnection As String) As DataTable

        Dim myDBConnection = ModGlobal.GetMyDBConnection(dbConnection)

        Try
            If myDBConnection IsNot Nothing Then
                If myDBConnection.DataTable Is Nothing Then
                    ' When the connection is already busy, no fetch starts. The table is returned
                    ' only if one is already there.
                    If myDBConnection.DBBusy = False Then
                        ' Used_by_RDLC is set before fetching so that CloseDataTable later knows
                        ' this table may be cleared.
                        myDBConnection.Used_by_RDLC = True
                        myDBConnection.FetchData()
                        ' Polls DBBusy about once per millisecond, so the caller's thread waits
                        ' for as long as the connection stays busy.
                        While myDBConnection.DBBusy
                            Threading.Thread.Sleep(1)
                        End While
                    End If

                    If myDBConnection.DataTable IsNot Nothing Then
                        Return myDBConnection.DataTable
                    End If

                Else

                    Return myDBConnection.DataTable
                End If
            Else
                Return Nothing
            End If
        Catch ex As Exception

        Finally
            myDBConnection = Nothing
        End Try

    End Function


    ''' <summary>
    ''' Finds a connection in Projekt.DB_Connections by name. Returns Nothing for an empty name, a
    ''' missing or empty list, or no match.
    ''' </summary>
    Private Function GetMyDBConnection(connectionName As String) As DBConnection

        If connectionName Is Nothing OrElse connectionName = String.Empty Then
            Return Nothing
        End If

        If ModGlobal.Projekt.DB_Connections Is Nothing OrElse ModGlobal.Projekt.DB_Connections.Count = 0 Then
            Return Nothing ' no connections defined
        End If

        ' Only the search name is trimmed, and the stored names are compared as they are.
        Dim tmp = connectionName.Trim

        For i As Integer = 0 To ModGlobal.Projekt.DB_Connections.Count - 1
            If ModGlobal.Projekt.DB_Connections(i) IsNot Nothing Then
                ' String.Compare with True ignores case, so " rezepte " finds a connection named
                ' "REZEPTE". The first match in list order wins, and Nothing entries are skipped.
                If String.Compare(ModGlobal.Projekt.DB_Connections(i).Name, tmp, True) = 0 Then
                    Return ModGlobal.Projekt.DB_Connections(i)
                End If
            End If
        Next i

        Return Nothing
    End Function

    ''' <summary>
    ''' Builds the rectangle from the stored desktop values glb_DesktopX, glb_DesktopY, glb_DesktopW
    ''' and glb_DesktopH.
    ''' </summary>
    Public Function GetScreenRect(ByVal x As Integer, ByVal y As Integer) As Rectangle
        Return New Rectangle(ModGlobal.glb_DesktopX, ModGlobal.glb_DesktopY, ModGlobal.glb_DesktopW, ModGlobal.glb_DesktopH)
    End Function
    ''' <summary>
    ''' Moves the top-left point x1, y1 so that a window of size x2 by y2 lies inside the working
    ''' area of the primary screen.
    ''' </summary>
    Public Sub Adjust_window_to_Screen(ByRef x1 As Integer, ByRef y1 As Integer, ByVal x2 As Integer, ByVal y2 As Integer)
        Dim w As Screen
        w = Screen.PrimaryScreen
        ' es wird immer der linke oberste punkt verändert.
        If x1 + x2 > w.WorkingArea.X + w.WorkingArea.Width Then x1 = w.WorkingArea.X + w.WorkingArea.Width - x2
        If y1 + y2 > w.WorkingArea.Y + w.WorkingArea.Height Then y1 = w.WorkingArea.Y + w.WorkingArea.Height - y2

        ' The left and top clamps run last, so they win for a window larger than the working area.
        ' A width of 2000 first gives -80 and is then set to 0, and the window overflows on the
        ' right.
        If x1 < w.WorkingArea.X Then
            x1 = w.WorkingArea.X
        End If
        If y1 < w.WorkingArea.Y Then
            y1 = w.WorkingArea.Y
        End If
    End Sub

    Public Function GetCallingProc() As String
        Dim Entryname As String
        Entryname = " # "
        Return Entryname
    End Function

    Public Enum Systemereignisse
        CALROZO_Neustart_abgeschlossen
        Bedienereingabe_erfolgt
        Tasterfeld_wurde_losgelassen
        rechte_Maustaste_wurde_losgelassen
        linke_Maustaste_wurde_losgelassen
        VKK_Störung
        Alle_Kanäle_wurden_bearbeitet
        Rezeptur_wurde_geladen
    End Enum
    ''' <summary>
    ''' Replaces each placeholder &lt;0&gt; to &lt;8&gt;, at every occurrence, with the application
    ''' path, the project folder, or a folder from Projekt. For example, "&lt;4&gt;abc.rez" becomes
    ''' RezeptOrdner followed by "abc.rez". No separator is inserted, so the folder value must
    ''' supply one.
    ''' </summary>
    Function ReplaceCallaroPath(ByVal Filename As String) As String
        If InStr(1, Filename, "<0>") > 0 Then Filename = Replace(Filename, "<0>", ModGlobal.m_appPath)
        If InStr(1, Filename, "<1>") > 0 Then Filename = Replace(Filename, "<1>", ModGlobal.m_ProjectFolder)
        If InStr(1, Filename, "<2>") > 0 Then Filename = Replace(Filename, "<2>", ModGlobal.Projekt.TempOrd)
        If InStr(1, Filename, "<3>") > 0 Then Filename = Replace(Filename, "<3>", ModGlobal.Projekt.LOG_Kat)
        If InStr(1, Filename, "<4>") > 0 Then Filename = Replace(Filename, "<4>", ModGlobal.Projekt.RezeptOrdner)
        If InStr(1, Filename, "<5>") > 0 Then Filename = Replace(Filename, "<5>", ModGlobal.Projekt.Protok6)
        If InStr(1, Filename, "<6>") > 0 Then Filename = Replace(Filename, "<6>", ModGlobal.Projekt.Meldeordner)
        If InStr(1, Filename, "<7>") > 0 Then Filename = Replace(Filename, "<7>", ModGlobal.Projekt.MeldeArchiv)
        If InStr(1, Filename, "<8>") > 0 Then Filename = Replace(Filename, "<8>", ModGlobal.Projekt.PasswortverwaltungOrdner)
        Return Filename
    End Function

    Public Structure StructFieldFontEx
        Dim FontNR As Short
        Dim Fontsize As Short
        Dim FontParameter As Byte
    End Structure

    ''' <summary>
    ''' Datenstruktur für die Startbildanzeige
    ''' </summary>
    Public Structure EingabeFeldType
        Dim NR As Integer ' Eindeutige NR des Feldes
        Dim W As Integer ' Breite
        Dim H As Integer ' Höhe
        Dim X As Integer
        Dim Y As Integer
        Dim Index As Integer
    End Structure

    ''' <summary>
    ''' Enthält Indexverweise und Informationen zur Struktur Global_PVs mit den Globalen Prozessvariablen und den Aufträgen
    ''' </summary>
    Public Structure PV_Struct
        'Objekt: Globale Prozessvariablen
        ' Kreis-PVs haben im richtigen  Projekt immer verweise auf den Gegenkreis
        ' verweise auf Limits sind nicht mehr unter PVs.
        ' Farben werden über indexverweise benannt.
        Public GlobalName As String ' globaler name -> Ändert sich zur laufzeit nie.
        Public VariablenTyp As Byte ' ??0=absolute Adresse, 1= symbolische Adresse  -> ab 10.21 obsolet
        Public Kopplung As Byte ' steuert  die Verwendung je nach wert als bs oder als vkk
        Public StationsNR As Byte
        Public DatenBereich As Short
        Public Offset As Short ' Verweis in die VDF in tiefster Studfe, so bald der Name auf die Instanz aufgelöst ist, ist diese Wert hier hinfällig
        Public Anzahl As Short ' in tiefster Stufe immer 1, inden Masken von CALROZO 0 - 65535 je nach instanz
        Public Modus As Byte
        Public Intervall As Byte
        Public Vorgabe As Short
        'Verknüpfung - Global Shared memory/dll Interface
        Public GeändertFlag As Boolean
        Public SchreibenFlag As Boolean
        Public SchreibenZeitstempel As Long '8 strichvariable die eine tick von NT time neu aufnehmen wenn sie gesetzt wird und ein write anliegt
        Public Reserve As Short
        Public Wert As Short
        Public PV As Integer ' Nummer der globalen Prozessvariablen (bzw. des gegenkreises)-> Als index des arrays für die Schnellste suche beim Buchen der VDF Union in der Shared memory
        Public GR As Integer
        Public RemanentWert As Short
        ' New in version 12   'kopie des ini Wertes beim start der Runtime
        Public LastChangeDate As Date
        Public ValidOnlineValue As Boolean
        Public GlobalNameChanged As Boolean ' übermittlung neuer name gelbe Symbole
    End Structure
    ''' <summary>
    ''' Address of a process variable with 16-bit fields, so group, variable and offset numbers
    ''' above 32767 do not fit.
    ''' </summary>
    Public Structure PVADR
        Dim GR As Short
        Dim PV As Short
        Dim Offset As Short
        Dim BitAnzahl As Short
        Dim ArrayIndex As Integer
    End Structure
    ''' <summary>
    ''' The 32-bit form of the address, with the extra From_GR and From_PV fields.
    ''' </summary>
    Public Structure PVADR32
        Dim GR As Integer
        Dim PV As Integer
        Dim Offset As Integer
        Dim BitAnzahl As Integer
        Dim ArrayIndex As Integer
        Dim From_GR As Integer
        Dim From_PV As Integer
    End Structure
    ''' <summary>
    ''' Members without a value count up from 0, so NoFeature is 0 and WebRemote is 4.
    ''' </summary>
    Public Enum Server_Features
        NoFeature ' Bei Anzeige im Kontextmenü als letztes eintragen
        VISAM_TCP_IP
        ISO_TCP
        MODBUS_TCP
        WebRemote
        Protocoll
        Alarms
        Recept
        FB
        Speech_recognition
        UserAdministration
        InvalidOnlineValues
        System_log
        User_log
        GSM_Receive
        SNMP
        SNMP_Trap_Receiver
        ''' <summary>
        ''' These alias members share the values of earlier members. A stored value cannot tell them
        ''' apart, and converting such a value to a name may give either one.
        ''' </summary>
        LANNETEC_TCP_IP = VISAM_TCP_IP
        TCP_IP_Server = VISAM_TCP_IP
        ISO_on_TCP = ISO_TCP
        Modbus_TCPIP = MODBUS_TCP
        WebServer = WebRemote
    End Enum
    Public Structure Schreibauftrag_Type
        Dim VDF As PVADR
        Dim Werte() As Short
    End Structure
    Public Structure ExtData
        Dim LayerNR As Byte
        Dim Rounded As Byte
        Dim Effect As Byte
        Dim statusGr As Byte
        Dim statusPV As Byte
        Dim statusOffset As Byte
        Dim statusBitanzahl As Short
        Dim Bildoffsetverwenden As Short
        Dim BildOffset_GR As Byte
        Dim BildOffset_PV As Byte
        Dim BildOffset_Array As Integer
        Dim ContainerNR As Integer
        Dim StatusArrayIndex As Integer
        Dim HauptArrayIndex As Integer
        Dim MinArrayIndex As Integer
        Dim MaxArrayIndex As Integer
        Dim MinGWArrayIndex As Integer
        ' Begrenzung der maxwerte als externe symbole....Min max als Größen
        Dim MaxGWArrayIndex As Integer
        ' Begrenzung der maxwerte als externe symbole....Min max als Größen
        Dim FieldGroupableBlocked As Byte
    End Structure
    Public Structure FieldStatus
        Dim Disabled As Boolean
        Dim Activate As Boolean
        Dim Invisible As Boolean
        Dim Inactive As Boolean
        Dim DisabledAndInactive As Boolean
    End Structure
    ''' <summary>
    ''' Feldtypen für Zeichnen
    ''' </summary>
    Public Enum Feldtypen
        ''' <summary>
        ''' The values are set explicitly and are not continuous. 15, 18 and 32 are unassigned, and
        ''' Container is 99.
        ''' </summary>
        FormFarbschalter = 0
        Schalter = 1
        BitSchalter = 2
        Dezimal = 3
        AnalogBalken = 4
        Meldetext = 5
        Menü = 6
        Aufruf = 7
        ApplikationEnde = 8
        TextReport = 9
        RezeptSpeichern = 10
        RezeptLaden = 11
        RezeptLöschen = 12
        Zeit = 13
        Datum = 14
        ' Datum hier nicht verwendet
        ASCIIZeichenkette = 16
        LinienAnimation = 17
        Taster = 19
        ProFormat = 20
        LinienDiagramm = 21
        SymbolAnimation = 22
        Bildformat = 23
        TastenTransfer = 24
        DBReport = 25
        ProtokollBlock = 26
        KreisZeiger = 27
        Meldestatistik = 28
        Tabelle = 29
        Bezeichnung = 30
        Menüschalter = 31
        Mediafeld = 33
        Linienschreiber = 34
        Skala = 35
        DBSteuerung = 36
        Systemfeld = 37
        ReportFeld = 38
        CHART = 39
        Zeitleiste = 40
        Container = 99
    End Enum

    ''' <summary>
    ''' structure beschreibt Variablendaten uaus IEC_925
    ''' </summary>
    Public Enum VDF_VarTypen As Byte
        ''' <summary>
        ''' Based on Byte, so every type code fits in one byte. The codes run from 0 to 18.
        ''' </summary>
        VDF_Absolut = 0
        VDF_Boolean = 1
        VDF_Byte = 2
        VDF_Integer = 3 'Word/Integer
        VDF_DINT = 4
        VDF_REAL = 5 'SINGLE ODER DOUBLE
        VDF_STRING = 6 'WSTRING and STRING
        VDF_WORD = 7 '  ??  unsigned integer
        VDF_ARRAY_OF_INTEGER = 8 ' ???  Jede integer am Stück erzeugt einen array of integer prozesswert
        VDF_ARRAY_OF_WORD = 9 ' ???
        VDF_QUAD = 10 ' Ist dasselbe wie double ?????
        VDF_DOUBLE = 11 ' Ist dasselbe wie quad ?????
        VDF_ARRAY_OF_BIT = 12
        VDF_ARRAY_OF_BYTE = 13
        VDF_ARRAY_OF_DINT = 14
        VDF_ARRAY_OF_REAL = 15
        VDF_ARRAY_OF_STRING = 16
        VDF_ARRAY_OF_QUAD = 17 ' in der Verknüpfung so benannt...sollte eigentlich double sein....
        VDF_ARRAY_OF_DOUBLE = 18
    End Enum

    Public Enum VDF_Modus As Byte
        Zyklisch = 0
        StartBildbezogenZyklisch = 1
        Ereignis = 2
        Fifo_Tabelle = 3
        Nur_Schreiben = 4
        Schreiben_1mal_lesen = 5
        DDE_Block = 6
        BildbezogenZyklisch = 7
        BildbezogenZyklisch_Index = 8
    End Enum

    Public Structure Script_Struct
        'Programmcode
        Dim OnOff As Boolean 'Script-Laufzeitsteuerung
        Dim Fehlerzähler As Integer '>=10 solange ausschalten: programmcode.    
        Dim LastFehler As Integer
        Dim Script As ScriptingInterfaces.Lannetec.IScript
    End Structure
    Public Structure PicturePushPop_struct
        Dim PictureNumber As Integer
        Dim Bild_Offset_GR As Integer
        Dim Bild_Offset_PV As Integer
        Dim Bild_Offset_Array As Integer
        Dim Bild_Offset_station As String
        Dim Bild_Offset_Datenbereich As String
        Dim Bild_Offset_offset As String
    End Structure

    Public Structure Kanal_Bearbeitung_Struct
        Dim Aktiv As Boolean
        Dim GR As Short
        Dim PV As Short
        Dim InBearbeitung As Boolean
        Dim actTime As Integer
        Dim Auftragzähler As Integer
        Dim Intervall As Short
        Dim Modus As Short
        Dim Ereignis As Boolean
        Dim AnzahlAufträge As Short
        Dim SchreibaufträgeAktiv As Short
        Dim GuteAufträge As Long
        Dim SchlechteAufträge As Long
        Dim FehlerStehtAn As Boolean
        Dim AuftragsListe As Short
        Dim NeustartNötig As Boolean
        Dim NeustartNötigFehler As Short
        Dim NeustartNötigBackuptime As Single
        Dim SekundenbisNeustart As Integer
        Dim Lifesign As Integer
        Dim Vkk32B_HL As Boolean
        Dim OffsetSchritt As Integer
        Dim Startverzögerung As Boolean
        Dim VDFKomplettBearbeitenZeit1 As Integer
        Dim VDFKomplettBearbeitenZeit2 As Integer
        Dim NeustartVerhindern As Boolean
        Dim Array_InBearbeitung As Boolean ' wird momentan noch nicht verwendet
        Dim Erstesmal_Erfolgreich_gelesen As Boolean ' für die Liste aller VDFS
        Dim Erstesmal_Komplett_Durch As Boolean
        Dim DLLName As String
    End Structure
    Public Structure Projekt_Type
        Dim Startbild As Byte ' Platz für Startbild puffer
        Dim TCPIP_Server As Byte
        Dim ISO_TCP_Server As Byte ' Protokollserver für ISO_Kommunikaion
        Dim MODBUS_TCP_Server As Byte ' Protokollserver für Modbused Kommunikaion
        Dim SNMP_Server As Byte ' Protokollserver für SNMP Kommunikaion
        Dim SNMPTrap_Server As Byte ' Protokollserver für SNMP Trap Anwendung Kommunikaion
        Dim SNMPTrap_Server_Port As Integer ' Port für SNMP Trap
        Dim SC_Server As Byte ' Unterstützung von Siemens SC Protokollen
        Dim BACNET_Server As Byte
        Dim HTML As Byte
        Dim HTML_PID As Integer
        Dim Administrationstool As Byte
        Dim Administrationstool_PID As Integer
        Dim Dircheck As Byte
        Dim Dircheck_PID As Integer
        Dim SprachUmSchaltung As Byte
        Dim Sprache_PV As PVADR
        Dim AktuelleSprache As Integer ' aktuell erfasste Sprache
        Dim AnzahlSprachen As Integer
        Dim idlePictureNr As Byte
        Dim idlePictureTime As Byte
        Dim WinMenüSperren As Byte
        Dim InfoTexte As Integer
        Dim MehrfachInstanzen As Byte
        Dim PasswortVerwaltung As Byte
        Dim PasswortverwaltungOrdner As String
        Dim TempOrd As String
        Dim Rezept As Byte
        Dim Proto As Byte
        Dim Melde As Byte
        Dim Hardcopy As Byte
        Dim Zeit_VDF_REMOTE As Byte
        Dim TagMon As PVADR
        Dim StdMin As PVADR
        Dim LOG_Kat As String
        Dim Sys_LOG As Byte
        Dim Sys_LOG_Backup As Byte
        Dim Bedien_LOG As Byte
        Dim LOGDBConnection As String
        Dim BildNr_PV As PVADR
        Dim RemoteBildNr_PV As PVADR
        Dim AktuellBildnr As Short
        Dim Beginn_MeldestatistikTexte As Integer
        Dim Aktualisierungszeit_HTML As Integer
        Dim LayerSteuerwort As PVADR
        Dim KleineStatusleiste As Byte
        Dim OhneStatusleiste As Byte
        Dim Tastenkombination_StatusLeiste As String
        Dim FensterModus As Boolean
        Dim Info_Bezeichnung As String
        Dim Info_Firma As String
        Dim Info_Sitz As String
        Dim Info_Name As String
        Dim Info_Datum As String
        Dim FeldNR_PV As PVADR
        Dim Scripte As Integer
        Dim PassWort() As String
        Dim Systemtakt As Integer
        Dim VDFSichern As Byte
        Dim PS As Byte
        Dim SymboleEntladen As Byte
        Dim Rezept_Aktualisieren As Byte
        Dim Rezept1() As Byte  ' Rang
        Dim Rezept2() As Byte
        Dim Rezept3() As Byte
        Dim Rezept4() As Short
        Dim Rezept5() As Short
        Dim Rezept6() As String
        Dim Rezept7() As Short
        Dim Rezept8() As Byte
        Dim RezeptOrdner As String
        Dim ProtokollNamen() As String
        Dim Protok1() As Byte
        Dim Protok2() As Byte
        Dim Protok3() As Byte
        Dim Protok4() As Short
        Dim Protok5() As Short
        Dim Rezeptur_DBConnection As String
        Dim DB_Connections As List(Of DBConnection)

        Dim Aufruf As String
        Dim Protok6 As String
        Dim sProjektDatum As String ' Enstehungsdatum des Projektes
        Dim sProjektEditorVersion As String ' Größe des Editors
        Dim ProjektEditorVersion As Integer ' Größe des Editors
        Dim Protok7() As Short
        Dim Protok8() As Byte
        Dim MeldeBits_PV As PVADR
        Dim MeldeQuittierung_PV As PVADR
        Dim MeldeRückmeldung_PV As PVADR
        Dim MeldeSammelMeldung_PV As PVADR
        Dim MeldeFernSammelquittierung_PV As PVADR
        Dim MeldeSammelVon As Integer
        Dim MeldeSammelBis As Integer
        Dim MeldeBildMeldung_PV As PVADR
        Dim MeldeAkustikMeldung_PV As PVADR
        Dim MeldeArchiv As String
        Dim MeldeProtoDatei As Byte
        Dim MeldeProtoDrucken As Byte
        Dim Meldeordner As String
        Dim MeldeLanguage As Byte
        Dim MeldeDBConnection As String
        Dim MeldeVonZeile() As Integer
        Dim MeldeBisZeile() As Integer
        Dim MeldeVGFarbe() As System.Drawing.Color
        Dim MeldeHGFarbe() As System.Drawing.Color
        Dim MeldeBereiche() As String
        Dim Systemereignisse_PV As PVADR
        Dim SystemTimer_PV As PVADR
        Dim VDF_Auffrischen_PV As PVADR
        ' Projektweite Optionen
        Dim Remanent As Boolean
        'New in version 12....
        Dim GlobalSharedMemory As Boolean
        Dim FB As Byte
        Dim Spracherkennung As Byte
        Dim GSM_Empfang As Boolean
        Dim Idle_Blocker As Boolean
        Dim MenueInActive As Boolean
        Dim Kanal(,) As Short
        Dim KanalBackup(,) As Short
        Dim RemoteName() As String
        Dim RemotePort() As String
        Dim RemoteZusatz() As String
        Dim Channel_Alias_Names() As String
        ''' <summary>
        ''' Allocates the arrays of the structure. Until it runs they are Nothing, so it must be
        ''' called before any of them is indexed. DB_Connections is not created here, and
        ''' GetMyDBConnection treats a Nothing list as having no connections.
        ''' </summary>
        Public Sub Initialize()
            ' ReDim takes upper bounds, so Kanal gets MaxKanäle + 1 rows and 21 columns, and each
            ' array sized 16 below has 17 elements.
            ReDim Kanal(ModGlobal.MaxKanäle, 20)
            ReDim KanalBackup(ModGlobal.MaxKanäle, 20)
            ReDim PassWort(10)
            ReDim RemoteName(ModGlobal.MaxKanäle)
            ReDim RemotePort(ModGlobal.MaxKanäle)
            ReDim RemoteZusatz(ModGlobal.MaxKanäle)
            ReDim Channel_Alias_Names(ModGlobal.MaxKanäle)
            ReDim Rezept1(16)
            ReDim Rezept2(16)
            ReDim Rezept3(16)
            ReDim Rezept4(16)
            ReDim Rezept5(16)
            ReDim Rezept7(2)
            ReDim Rezept8(2)
            ReDim Protok1(16)
            ReDim Protok2(16)
            ReDim Protok3(16)
            ReDim Protok4(16)
            ReDim Protok5(16)
            ReDim Protok7(2)
            ReDim Protok8(2)
            ReDim ProtokollNamen(16)
            Dim i As Integer
            ' Only indices 0 to 15 are set to an empty string. Element 16 of ProtokollNamen is not
            ' set here.
            For i = 0 To 15
                ProtokollNamen(i) = ""
            Next
            For i = 0 To Channel_Alias_Names.Length - 1
                Channel_Alias_Names(i) = String.Empty
            Next
            'Anzahl der Meldegruppen
            ReDim MeldeVonZeile(15)
            ReDim MeldeBisZeile(15)
            ReDim MeldeVGFarbe(15)
            ReDim MeldeHGFarbe(15)
            ReDim MeldeBereiche(15)
            sProjektDatum = ""
            sProjektEditorVersion = ""
            ProjektEditorVersion = 0
            'neu in v11.015
            AktuelleSprache = 0 '1-8 größe von languages[...]
            ' Path.GetTempPath ends with a separator, so the <2> placeholder in ReplaceCallaroPath
            ' can be followed directly by a file name.
            TempOrd = System.IO.Path.GetTempPath()
        End Sub
    End Structure
    Public Structure StructSystemTimer
        ' hält alle informationen über den jeweiligen  Timer.
        Public Counter As Long
        Public PV As PVADR ' prozess variable
        Public isRealTimer As Boolean 'dann timestampfire und datum immer checken
        Public Fire_TimeStamp As Date
        Public Create_TimeStamp As Date
        Public Inverted As Boolean
    End Structure
End Module
