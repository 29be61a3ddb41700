' Implements an SNMP driver for a host that sends jobs as arrays of 16-bit words. DRANETRA_INIT
' sets the channel, resets the per-station security table GETSET_Security and fills it from an ini
' file next to the module. DRANETRA_Auftrag then decodes each job into gAuftrag, resolves the
' station's address and calls snmp_Get or snmp_Set on SNMP_Server. It returns the word array to
' the host through HostCallBack, so INIT and HostCallBack must be set up before jobs arrive.
' c_SNMP_Trap_Receiver buffers every UDP datagram on a background thread, counts trap PDUs, and
' returns the buffer as hex or raw text.
Option Explicit On
Option Strict On

Imports System.Text
Imports System.Threading
Imports Schnittstellen

Public Class DRANETRA_TYPE_SNMP
    Implements Schnittstellen.iDRANETRA_Type, IDisposable

    ''' <summary>
    ''' One shared job record, overwritten by every DRANETRA_Auftrag call; the fields filled there
    ''' come from fixed words of the job array, and Daten is sized by DRANETRA_INIT.
    ''' </summary>
    Public Structure Auftrag_Structure
        Dim GR As Short
        Dim PV As Short
        Dim Offset As Short
        Dim Anzahl As Short

        Dim VarTyp As Short
        Dim AuffrischModus As Short

        Dim Intervall As Short

        Dim Datenbereich As Short

        Dim Station As Short

        Dim VarZeit As Short
        Dim KanalNR As Short

        Dim ServerName As String
        Dim TopicName As String
        Dim GlobalName As String

        Dim Auftragstyp As Short

        Dim Zeitstempel As Long
        Dim Daten() As Short
        Dim Inhalt As String

        Dim Aktiv As Boolean
        Dim Timestamp As Date
    End Structure

    ''' <summary>
    ''' Channel number from DRANETRA_INIT. The message queue shows it as is, the file log shows it
    ''' plus 1, and it is narrowed to Short for DRANETRA_AuftragFertig.
    ''' </summary>
    Private Kanal As Integer

    Private m_iVKKDat(299) As Short
    Private m_DRANETRA_Status As Schnittstellen.iDRANETRA_Status
    Private SNMP_ServerName As String = ""
    Private SNMP_DebugMode As Boolean
    ''' <summary>
    ''' Working copy of the job words (indexes 0..300) that goes back to the host on completion,
    ''' with word 25 set to 0 and words 13/14 set to GR/PV.
    ''' </summary>
    Private MyArray(300) As Short
    Private m_AuftragNR As Short
    ''' <summary>
    ''' Re-entry guard: a job that arrives while it is set returns at once and the host gets no
    ''' DRANETRA_AuftragFertig for it.
    ''' </summary>
    Private BinNochDran As Boolean
    Private Fehlertoleranz As Integer

    Private gsServerName As String
    Private gsTopicName As String
    Private gsGlobalName As String

    Private gAuftrag As Auftrag_Structure

    ''' <summary>
    ''' Indexed by station number. DRANETRA_INIT fills entries 0..255.
    ''' </summary>
    Private GETSET_Security(256) As c_SNMP_Server.GETSET_Security_struct

    ''' <summary>
    ''' Job word layout: 1 job type (2 read, 3 write), 13 GR, 14 PV, 15 VarTyp, 22 station, 23 data
    ''' area, 24 offset, 25 count, 26 refresh mode, 27 interval, 29 debug flag, and from 30 on the
    ''' values to write.
    ''' </summary>
    Public Sub DRANETRA_Auftrag(ByVal AuftragNR As Short, ByRef iVKKDat() As Short, ByVal sServerName As String, ByVal sTopicName As String, ByVal sGlobalName As String) Implements iDRANETRA_Type.DRANETRA_Auftrag
        Try

            If BinNochDran Then Exit Sub
            BinNochDran = True
            Dim indx As Integer
            Dim tmpServerName As String
            Dim tmpCI As Short
            Dim i As Integer
            ' Only 1 in word 29 turns on SNMP_DebugMode, but any nonzero value sets DebugMode
            ' below; a value of 2 sets DebugMode and leaves SNMP_DebugMode off.
            If iVKKDat(29) = 1 Then SNMP_DebugMode = True Else SNMP_DebugMode = False

            ' Reads words 0..299, so iVKKDat needs at least 300 elements; a shorter array throws
            ' and goes to the catch.
            For indx = 0 To 299
                MyArray(indx) = iVKKDat(indx)
            Next

            m_AuftragNR = AuftragNR

            gAuftrag.Station = iVKKDat(22)

            gAuftrag.GR = iVKKDat(13)
            gAuftrag.PV = iVKKDat(14)
            gAuftrag.VarTyp = iVKKDat(15)

            gAuftrag.Datenbereich = iVKKDat(23)
            gAuftrag.Offset = iVKKDat(24)
            gAuftrag.Anzahl = iVKKDat(25)

            gAuftrag.ServerName = Trim(sServerName)
            gAuftrag.TopicName = sTopicName
            gAuftrag.GlobalName = sGlobalName.Trim

            gAuftrag.AuffrischModus = iVKKDat(26)
            gAuftrag.Intervall = iVKKDat(27)
            gAuftrag.Auftragstyp = iVKKDat(1)

            If iVKKDat(29) <> 0 Then
                DebugMode = True
            Else
                DebugMode = False
            End If
            Select Case gAuftrag.Auftragstyp
                Case 2

                    For i = 0 To 29
                        MyArray(i) = iVKKDat(i)
                    Next
                Case 3

                    ' Copies the whole input up to its upper bound; MyArray holds 301 words, so an
                    ' input longer than that throws.
                    For i = 0 To UBound(iVKKDat)
                        MyArray(i) = iVKKDat(i)
                    Next i

                    ' Daten is only allocated by DRANETRA_INIT, with 301 elements. A write job
                    ' before init throws here, and iVKKDat must hold at least 286 words.
                    Array.Copy(iVKKDat, 30, gAuftrag.Daten, 0, 256)
            End Select


            ' Creates the shared SNMP server object if DRANETRA_INIT has not done so.
            If SNMP_Server Is Nothing Then SNMP_Server = New c_SNMP_Server

            If SNMP_Server IsNot Nothing Then
                Dim Adresse As String
                Me.DRANETRADebugMeldung("JOB (" & gAuftrag.GR.ToString & "/" & gAuftrag.PV.ToString & ") " & gAuftrag.GlobalName)

                ' The address is set from the job's ServerName only while the station entry is
                ' empty. Later jobs for the same station keep the first address even if their
                ' ServerName differs.
                If gAuftrag.Station = 0 Then
                    ' keine multiserver adresse nötig
                    If GETSET_Security(CInt(gAuftrag.Station)).Adresse.Length = 0 Then
                        GETSET_Security(CInt(gAuftrag.Station)).Adresse = gAuftrag.ServerName
                    End If
                Else

                    ' When the ini gave no address, the last dotted field of ServerName is raised
                    ' by the station number. Example: "a.b.c.20" with station 3 splits at the
                    ' third dot into "a.b.c." and "20", giving "a.b.c.23". With fewer than three
                    ' dots the name is used unchanged. A non-numeric last field throws in CInt. A
                    ' station outside 0..256 throws on the array index.
                    If GETSET_Security(CInt(gAuftrag.Station)).Adresse.Length = 0 Then
                        GETSET_Security(CInt(gAuftrag.Station)).Adresse = gAuftrag.ServerName

                        tmpCI = CType(InStr(1, gAuftrag.ServerName, "."), Short)
                        If tmpCI > 0 Then
                            tmpCI = CType(InStr(tmpCI + 1, gAuftrag.ServerName, "."), Short)
                            If tmpCI > 0 Then
                                tmpCI = CType(InStr(tmpCI + 1, gAuftrag.ServerName, "."), Short)
                                If tmpCI > 0 Then
                                    Dim sLeft, sRight As String
                                    Dim actSUBVal As Short
                                    sLeft = Microsoft.VisualBasic.Left(gAuftrag.ServerName, tmpCI)
                                    sRight = Microsoft.VisualBasic.Right(gAuftrag.ServerName, Len(gAuftrag.ServerName) - tmpCI)
                                    actSUBVal = CShort(CInt(sRight))
                                    GETSET_Security(CInt(gAuftrag.Station)).Adresse = sLeft & (actSUBVal + gAuftrag.Station).ToString
                                Else
                                End If
                            End If
                        Else
                        End If
                    End If
                End If

                ' A read passes the station's security entry, the variable descriptor VDF(GR,PV)
                ' and the community text "Public" to snmp_Get.
                If iVKKDat(1) = 2 Then ' LESEN 
                    ' call systeminfo
                    Me.DRANETRADebugMeldung("SNMP READ DRANETRA: " & GETSET_Security(CInt(gAuftrag.Station)).Adresse & " " & sGlobalName)
                    SNMP_Server.snmp_Get(GETSET_Security(CInt(gAuftrag.Station)), VDF(gAuftrag.GR, gAuftrag.PV), "Public")
                End If

                ' A write turns the data words from index 30 into text according to the variable
                ' type of VDF(GR,PV), then sends it with snmp_Set.
                If iVKKDat(1) = 3 Then 'Schreiben
                    Me.DRANETRADebugMeldung("SNMP WRITE DRANETRA: " & MyArray(14).ToString & "/" & MyArray(15).ToString & " " & sGlobalName)
                    Dim newVar As String = ""

                    Select Case CInt(VDF(gAuftrag.GR, gAuftrag.PV).VariablenTyp)
                        Case VKenum.VkVariablenTypen.VKBOOL
                            ' Zero is sent as FALSE, and every other value as TRUE.
                            If MyArray(30) = 0 Then newVar = "FALSE" Else newVar = "TRUE"

                        Case VKenum.VkVariablenTypen.VKBYTE
                            ' Convert.ToByte throws OverflowException for words outside 0..255,
                            ' for example 300 or -1, so the job ends in the catch.
                            newVar = Convert.ToByte(MyArray(30)).ToString

                        Case VKenum.VkVariablenTypen.VKCHARACTER, VKenum.VkVariablenTypen.VKDATE, VKenum.VkVariablenTypen.VKTIME
                            newVar = MyArray(30).ToString()

                        Case VKenum.VkVariablenTypen.VKDWORD
                            Dim Value As Integer
                            Call Int16ToInt32(Value, MyArray(30), MyArray(31))

                            newVar = Value.ToString()

                        Case VKenum.VkVariablenTypen.VKREAL
                            ' Each word is split into its two bytes in BitConverter order, and the
                            ' four bytes are read back as a Single. Example on a little-endian
                            ' machine: word 30 = 0 and word 31 = 16256 (3F80h) give bytes 00 00 80
                            ' 3F, which is 1.0.
                            Dim bva(3) As Byte
                            Call I_2B(MyArray(30), bva(0), bva(1))
                            Call I_2B(MyArray(31), bva(2), bva(3))
                            Dim s As Single = B_2F(bva(0), bva(1), bva(2), bva(3))

                            newVar = s.ToString

                        Case VKenum.VkVariablenTypen.VKSTRING
                            newVar = ""
                            Dim iLoop As Integer
                            ' Takes Anzahl words, each giving two characters with the high byte
                            ' first. Example: 4142h gives "AB". An Anzahl of 0 gives an empty
                            ' string. A count above 271 indexes past MyArray(300) and throws.
                            For iLoop = 0 To gAuftrag.Anzahl - 1
                                Dim iLoByte, iHiByte As Byte
                                iLoByte = 0
                                iHiByte = 0
                                Call I_2B(MyArray(30 + iLoop), iLoByte, iHiByte)
                                newVar = newVar & Chr(iHiByte) & Chr(iLoByte)
                            Next
                    End Select

                    ' The text is trimmed, so leading and trailing spaces of string values are not
                    ' sent.
                    SNMP_Server.snmp_Set(GETSET_Security(CInt(gAuftrag.Station)), VDF(gAuftrag.GR, gAuftrag.PV), newVar.Trim, "Public")
                End If
                ' Every job type reaches this point once SNMP_Server exists, including types other
                ' than 2 and 3, which finish without any SNMP call.
                BinNochDran = False
                MyArray(25) = 0
                MyArray(13) = gAuftrag.GR
                MyArray(14) = gAuftrag.PV
                ' Needs HostCallBack to be set. If it is Nothing, this call throws, and the catch
                ' skips completion because of its null check.
                m_DRANETRA_Status.DRANETRA_AuftragFertig(CShort(Me.Kanal), m_AuftragNR, MyArray)
                Exit Sub
            End If

            If iVKKDat(1) = 2 Then 'LESEN 
            End If

            If iVKKDat(1) = 3 Then     'Schreiben
                If SNMP_DebugMode Then Me.DRANETRADebugMeldung("Set Var:" & sGlobalName)
                If sGlobalName Is Nothing Then
                    MyArray(25) = 0
                    m_DRANETRA_Status.DRANETRA_AuftragFertig(CShort(Me.Kanal), AuftragNR, MyArray)
                    Exit Sub
                End If

            End If

            MyArray(25) = 0
            m_DRANETRA_Status.DRANETRA_AuftragFertig(CShort(Me.Kanal), AuftragNR, MyArray)
            BinNochDran = False

        Catch ex As System.Exception
            ' Failures are only logged, and only with debug mode set. The busy flag is cleared
            ' and the host still gets DRANETRA_AuftragFertig for this job, with word 25 as 0.
            If iVKKDat(1) = 2 Then
                If SNMP_DebugMode Then Me.DRANETRADebugMeldung("ERROR Reading " & ex.ToString)
            End If

            If iVKKDat(1) = 3 Then     'Schreiben
                If SNMP_DebugMode Then Me.DRANETRADebugMeldung("ERROR Writing " & ex.ToString)
            End If
            BinNochDran = False
            MyArray(25) = 0
            If m_DRANETRA_Status IsNot Nothing Then m_DRANETRA_Status.DRANETRA_AuftragFertig(CShort(Me.Kanal), AuftragNR, MyArray)
        End Try

    End Sub

    ''' <summary>
    ''' Joins four bytes into a Single with BitConverter.ToSingle, in the order given, using the
    ''' machine's byte order.
    ''' </summary>
    Private Function B_2F(ByVal Byte1 As Byte, ByVal Byte2 As Byte, ByVal Byte3 As Byte, ByVal Byte4 As Byte) As Single

        Dim byteArray(3) As Byte
        byteArray(0) = Byte1
        byteArray(1) = Byte2
        byteArray(2) = Byte3
        byteArray(3) = Byte4

        B_2F = BitConverter.ToSingle(byteArray, 0)

    End Function

    ''' <summary>
    ''' Splits a Short into two bytes with BitConverter.GetBytes; on little-endian hardware bWert1
    ''' is the low byte and bWert2 the high byte.
    ''' </summary>
    Private Sub I_2B(ByRef iWert As Short, ByRef bWert1 As Byte, ByRef bWert2 As Byte)

        Dim bArray(2) As Byte


        bArray = BitConverter.GetBytes(iWert)

        bWert1 = bArray(0)
        bWert2 = bArray(1)

    End Sub

    ''' <summary>
    ''' Host status interface that receives each job's DRANETRA_AuftragFertig call.
    ''' </summary>
    Public Property HostCallBack() As Schnittstellen.iDRANETRA_Status Implements iDRANETRA_Type.HostCallBack
        Get
            Return m_DRANETRA_Status
        End Get
        Set(ByVal Value As Schnittstellen.iDRANETRA_Status)
            m_DRANETRA_Status = Value
        End Set
    End Property

    Public Sub DRANETRA_Beenden(ByRef iVKKInit() As Short) Implements iDRANETRA_Type.DRANETRA_Beenden

    End Sub

    ''' <summary>
    ''' The file log needs both DRANETRA_LOG and DRANETRA_LOG_DATA and numbers channels from 1. The
    ''' message queue always gets the entry, numbered from 0, and is locked because other
    ''' threads share it.
    ''' </summary>
    Private Sub DRANETRADebugMeldung(ByVal Instring As String)
        If DRANETRA_LOG = True Then
            If DRANETRA_LOG_DATA = True Then Call Write_DRANETRA_LOG((Kanal + 1), Instring)
        End If
        SyncLock DRANETRAMeldungen
            DRANETRAMeldungen.Enqueue("DRANETRA[" & Kanal.ToString & "] SNMP CLIENT " & Instring)
        End SyncLock
    End Sub

    ''' <summary>
    ''' Resets all station entries, then loads Dranetra_snmp.ini from the folder of this module. A
    ''' missing file leaves every address empty, so job ServerNames are used.
    ''' </summary>
    Public Sub DRANETRA_INIT(ByVal KanalNR As Short, ByRef iVDF() As Short) Implements iDRANETRA_Type.DRANETRA_INIT
        Dim IniFound As Boolean = False
        Dim MyModule As String
        Try
            Dim dir As String
            Dim fName As String
            ' Kanal must be set before the first DRANETRADebugMeldung call, because every log line
            ' carries it.
            Kanal = KanalNR
            SNMP_ServerName = Projekt.RemoteName(KanalNR)
            ' Word 19 of the init array turns on SNMP_DebugMode when it equals 1.
            If iVDF(19) = 1 Then SNMP_DebugMode = True Else SNMP_DebugMode = False
            Me.DRANETRADebugMeldung("init " & SNMP_ServerName)

            If SNMP_Server Is Nothing Then
                Me.DRANETRADebugMeldung(" starting internal snmp-server interface")
                SNMP_Server = New c_SNMP_Server

            Else
                Me.DRANETRADebugMeldung("manager=" & SNMP_Server.manager1.ToString)
            End If

            ' Daten is reallocated with 301 elements on every init, so earlier contents are
            ' discarded.
            ReDim gAuftrag.Daten(300)

            ' The ini file is looked up in the folder that holds the file of this assembly's first
            ' module, not in the working directory.
            MyModule = System.Reflection.Assembly.GetExecutingAssembly.GetModules()(0).FullyQualifiedName


            Dim locVar As Integer

            ' Only entries 0..255 are reset; entry 256 keeps its earlier values. Each entry's NR
            ' is set to its own index, and Version to 1.
            For locVar = 0 To 255
                GETSET_Security(locVar).Adresse = ""
                GETSET_Security(locVar).Username = ""
                GETSET_Security(locVar).PrivMethode = ""
                GETSET_Security(locVar).PrivPW = ""
                GETSET_Security(locVar).AuthMethode = ""
                GETSET_Security(locVar).AuthPW = ""
                GETSET_Security(locVar).Description = ""
                GETSET_Security(locVar).Name = ""
                GETSET_Security(locVar).NR = locVar
                GETSET_Security(locVar).Version = 1
            Next

            dir = System.IO.Path.GetDirectoryName(MyModule)

            ' Makes sure a path separator sits between the folder and the file name.
            If dir.EndsWith("\") = False Then dir = dir & "\"
            fName = dir & "Dranetra_snmp.ini"
            Me.DRANETRADebugMeldung(" search for " & fName)

            If System.IO.File.Exists(fName) Then

                Dim sr As System.IO.StreamReader = Nothing
                Try
                    sr = New System.IO.StreamReader(fName)
                    While sr.EndOfStream = False
                        Dim aLine As String
                        Dim pos As Integer
                        Dim indx As Integer
                        Dim mySplit() As String
                        aLine = sr.ReadLine
                        ' Line format is "N=f0;f1;f2;f3;f4;f5 //description". N is the station
                        ' index; fields 0..5 go to Adresse, Username, AuthMethode, AuthPW,
                        ' PrivMethode and PrivPW. Fields after the sixth are ignored.
                        If aLine.Trim.Length > 0 Then
                            pos = InStr(1, aLine, "="c)
                            If pos > 0 Then
                                ' Val returns 0 for a non-numeric prefix, so such lines fill
                                ' station 0. An index outside 0..256 throws, and the inner catch
                                ' stops reading the rest of the file.
                                indx = CInt(Val(Microsoft.VisualBasic.Left(aLine, (pos - 1))))
                                aLine = Microsoft.VisualBasic.Right(aLine, (Microsoft.VisualBasic.Len(aLine) - pos))

                                pos = InStr(1, aLine, "//")
                                If pos > 0 Then
                                    ' Skips both slashes of "//". Example: "x//note" has pos 2 and
                                    ' length 7, so Right(7-2-1) gives "note". A password that
                                    ' contains "//" is cut at that point as well.
                                    GETSET_Security(indx).Description = Microsoft.VisualBasic.Right(aLine, aLine.Length - pos - 1)
                                    aLine = Microsoft.VisualBasic.Left(aLine, pos - 1)
                                End If

                                Me.DRANETRADebugMeldung("Line=" & indx.ToString)
                                If aLine.Trim.Length > 0 Then
                                    mySplit = Microsoft.VisualBasic.Split(aLine, ";")
                                    ' Lines with fewer than six fields are rejected and leave the
                                    ' entry's fields from the reset, apart from any description
                                    ' already set.
                                    If mySplit.Length >= 6 Then
                                        For locVar = 0 To mySplit.Length - 1
                                            pos = InStr(1, mySplit(locVar), "=")
                                            If pos > 0 Then


                                                ' Removes an optional "name=" prefix up to the first
                                                ' '=' in each field. For example, "Adresse=h"
                                                ' becomes "h".
                                                mySplit(locVar) = Microsoft.VisualBasic.Right(mySplit(locVar), mySplit(locVar).Length - pos)
                                            End If
                                            Select Case locVar
                                                Case 0
                                                    GETSET_Security(indx).Adresse = mySplit(locVar).Trim
                                                Case 1
                                                    GETSET_Security(indx).Username = mySplit(locVar).Trim
                                                Case 2
                                                    GETSET_Security(indx).AuthMethode = mySplit(locVar).Trim
                                                Case 3
                                                    GETSET_Security(indx).AuthPW = mySplit(locVar).Trim
                                                Case 4
                                                    GETSET_Security(indx).PrivMethode = mySplit(locVar).Trim
                                                Case 5
                                                    GETSET_Security(indx).PrivPW = mySplit(locVar).Trim
                                            End Select
                                        Next
                                    Else
                                        If DebugMode Then DebugMeldung("INI FILE LINE ????  " & indx.ToString, 0)
                                    End If
                                End If
                            End If
                        End If
                    End While
                    sr.Close()
                Catch ex As Exception
                    Dim msg As String = ex.ToString
                    msg = msg
                    If DebugMode Then DebugMeldung("ERR INI FILE:  " & msg, 0)
                Finally
                    If sr IsNot Nothing Then sr.Close()
                End Try
            Else
                Me.DRANETRADebugMeldung(" missing " & fName)
            End If

            'V756 Created auto
            iVDF(9) = 0
        Catch ex As Exception
            ' Init errors are only logged; the host gets no failure signal from this Sub.
            Me.DRANETRADebugMeldung("Error INIT DRIVER:" & ex.ToString)
        End Try

    End Sub

    Public ReadOnly Property DRANETRA_Version() As String Implements iDRANETRA_Type.DRANETRA_Version
        Get
            Return "SNMP 1.1.0"
        End Get
    End Property

#Region "IDisposable Support"
    Public Overloads Sub Dispose() Implements IDisposable.Dispose

    End Sub
#End Region

End Class

Public Class c_SNMP_Trap_Sender
    Implements IDisposable
    ' Ein zusätzlicher Overload von Dispose, der das Dispose-Muster erfüllt.
#Region "IDisposable Support"
    Private disposedValue As Boolean = False        ' So ermitteln Sie überflüssige Aufrufe.

#End Region


    Sub New()

    End Sub

    ''' <summary>
    ''' Only marks the object as disposed; no resources are released.
    ''' </summary>
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
            End If

        End If
        Me.disposedValue = True
    End Sub

    ' Dieser Code wird von Visual Basic hinzugefügt, um das Dispose-Muster richtig zu implementieren.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Trennen Sie das Schließen oder Bereinigen der Verbindung in dieser Methode nicht in eine Code.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub


    Public Function SendTrap(ByVal sIP As String, ByVal iPort As Integer, ByVal soid As String, ByVal content As String, Optional ByVal sCommunity As String = "public", Optional ByVal igenericTRAP As Integer = 3, Optional ByVal ispecificTrap As Integer = 0) As String

    End Function

    ''' <summary>
    ''' Returns tenths of a second since system start. Environment.TickCount turns negative after
    ''' about 24.9 days of uptime, and CUInt then throws OverflowException.
    ''' </summary>
    Private Function get100MilliSeconds() As UInteger
        Return CUInt(Environment.TickCount \ 100)
    End Function
End Class

''' <summary>
''' SNMP-TRAP-Receiver for capturing Traps
''' </summary>
''' <remarks></remarks>
Public Class c_SNMP_Trap_Receiver : Implements IDisposable
    Private disposedValue As Boolean = False        ' So ermitteln Sie überflüssige Aufrufe.
    ''' <summary>
    ''' Stop flag set by StopServer and read by the receive thread.
    ''' </summary>
    Private p_Beenden As Boolean
    ''' <summary>
    ''' Buffer of TrapContent values shared between the receive thread and callers, guarded by
    ''' SyncLock; nothing in this class removes entries, so it grows with every datagram.
    ''' </summary>
    Private listTrap As New ArrayList
    ''' <summary>
    ''' Both counters are written only by the receive thread and read without a lock.
    ''' </summary>
    Private p_SumTraps As Integer = 0
    Private p_SumBadTraps As Integer = 0
    Private p_Udp As System.Net.Sockets.UdpClient
    Public Structure TrapContent
        Dim IP As String
        Dim B() As Byte
    End Structure


    ''' <summary>
    ''' gets the Number of succesfull thrown Traps
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetSumTraps() As Integer
        Return p_SumTraps
    End Function

    ''' <summary>
    ''' gets the Number of bad Traps (with corrupt Content or wrong TrapMessage-ID for instance)
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetSumBadTraps() As Integer
        Return p_SumBadTraps
    End Function

    ' Ein zusätzlicher Overload von Dispose, der das Dispose-Muster erfüllt.
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
            End If

        End If
        Me.disposedValue = True
    End Sub

    ' Dieser Code wird von Visual Basic hinzugefügt, um das Dispose-Muster richtig zu implementieren.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Trennen Sie das Schließen oder Bereinigen der Verbindung in dieser Methode nicht in eine Code.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

    ''' <summary>
    ''' Any port outside 1..65534 becomes 162, so 0 and 65535 both listen on 162. Binding errors
    ''' from UdpClient are thrown out of the constructor. The background thread does not keep the
    ''' process alive.
    ''' </summary>
    Public Sub New(ByVal ListenPort As Integer)
        If ListenPort <= 0 OrElse ListenPort >= 65535 Then ListenPort = 162
        p_Udp = New System.Net.Sockets.UdpClient(ListenPort)
        Dim th As New Thread(AddressOf TrapsEmpfangen)
        th.IsBackground = True
        th.Start()
    End Sub

    ''' <summary>
    ''' Nimmt jedes Telegramm in den Puffer; ein SNMP-Trap (v1 Trap-PDU A4h, v2c Trap-PDU A7h)
    ''' zählt in GetSumTraps, alles andere in GetSumBadTraps.
    ''' </summary>
    Private Sub TrapsEmpfangen()
        ' Receive blocks, so both flags are checked only after a datagram arrives or the socket
        ' throws. StopServer closes the socket to end the wait.
        Do Until p_Beenden OrElse BeendenFlag
            Try
                Dim von As New System.Net.IPEndPoint(System.Net.IPAddress.Any, 0)
                Dim t As TrapContent
                t.B = p_Udp.Receive(von)
                t.IP = von.Address.ToString
                SyncLock listTrap
                    ' Each datagram is buffered before it is classified, so bad ones also appear
                    ' in GetTrapList.
                    listTrap.Add(t)
                End SyncLock
                If TrapPDU(t.B) = &HA4 OrElse TrapPDU(t.B) = &HA7 Then p_SumTraps += 1 Else p_SumBadTraps += 1
            Catch ex As Exception
                ' Outside of a stop, exceptions are dropped and the loop keeps listening.
                If p_Beenden Then Exit Do
            End Try
        Loop
    End Sub

    ''' <summary>
    ''' Kennung der PDU hinter Version und Community (SEQUENCE, INTEGER, OCTET STRING), 0 wenn
    ''' das Telegramm nicht so aufgebaut ist.
    ''' </summary>
    Private Function TrapPDU(ByVal b() As Byte) As Byte
        ' Walks three BER headers: it steps into the SEQUENCE (30h) and then over the INTEGER
        ' (02h) and the OCTET STRING (04h). Example: 30 29 02 01 00 04 06 followed by six
        ' community bytes and A4 gives pos 2, then 5, then 13, and returns b(13) = A4h.
        Dim pos As Integer = 0
        For Each Kennung As Byte In New Byte() {&H30, 2, 4}
            If pos + 1 >= b.Length OrElse b(pos) <> Kennung Then Return 0
            Dim laenge As Integer = b(pos + 1)
            Dim kopf As Integer = 2
            ' In long-form lengths the low seven bits give the number of length bytes that follow.
            ' Example: 30 81 B4 gives kopf 3 and length B4h (180).
            If laenge > 127 Then
                kopf += laenge - 128
                laenge = 0
                For i As Integer = 2 To kopf - 1
                    If pos + i >= b.Length Then Return 0
                    laenge = laenge * 256 + b(pos + i)
                Next
            End If
            ' In die SEQUENCE hinein, über Version und Community hinweg
            pos += kopf + If(Kennung = &H30, 0, laenge)
        Next
        ' Returns 0 when the community reaches or passes the end of the datagram.
        If pos < b.Length Then Return b(pos)
        Return 0
    End Function


    ''' <summary>
    ''' gets the Number of recieved SNMP-Trap-Messages
    ''' </summary>
    ''' <returns> Number of Messages in internal Boffer</returns>
    ''' <remarks></remarks>
    Public Function GetTrapCount() As Integer
        ' Reads the count without taking the buffer lock.
        If Not Me.listTrap Is Nothing Then
            Return Me.listTrap.Count
        End If
        Return 0
    End Function

    ''' <summary>
    ''' requests the latest Data-Telegramm from SNMP Trap Receiver Buffer
    ''' </summary>
    ''' <param name="index">Index of Message</param>
    ''' <param name="Mode">0=HexFormat 1=RAW</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetTrapList(Optional ByVal index As Integer = -1, Optional ByVal Mode As Integer = 0) As String()
        Dim result() As String = Nothing
        Try
            SyncLock listTrap
                ' An index of -1 or any negative value returns all entries, and a nonnegative
                ' index returns one entry. An index past the end returns Nothing. An empty buffer
                ' with -1 gives ReDim result(-1), which is an array of length 0.
                Dim von As Integer = 0, bis As Integer = listTrap.Count - 1
                If index >= 0 Then von = index : bis = index
                If bis >= listTrap.Count Then Return Nothing
                ReDim result(bis - von)
                For i As Integer = von To bis
                    Dim t As TrapContent = CType(listTrap(i), TrapContent)
                    If Mode = 1 Then
                        ' Code page 28591 (ISO-8859-1) maps each byte to exactly one character, so
                        ' the raw bytes survive the round trip; mode 0 gives dash-separated hex
                        ' pairs such as "30-29-02".
                        result(i - von) = t.IP & ";" & Encoding.GetEncoding(28591).GetString(t.B)
                    Else
                        result(i - von) = t.IP & ";" & BitConverter.ToString(t.B)
                    End If
                Next
            End SyncLock
        Catch ex As Exception
        End Try

        ' Return result
        Return result
    End Function

    ''' <summary>
    ''' Sets the flag, waits 100 ms and closes the socket, so a blocked Receive throws and the loop
    ''' exits through the p_Beenden check. The stop message is written even if Close fails.
    ''' </summary>
    Public Sub StopServer()
        Try
            p_Beenden = True
            System.Threading.Thread.Sleep(100)
            p_Udp.Close()
        Catch ex As Exception
        Finally
            DebugMeldung("SNMP Trap Receiver Server stopped ", 2)
        End Try
    End Sub
End Class
