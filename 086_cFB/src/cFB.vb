' Mails the files of a send folder one message per file and sorts each processed file into dated
' Success or Error subfolders of a second folder, with log lines kept in a Logs subfolder. FB_Init
' copies the input and output slot descriptors into m_IN and m_Out. When the start bit in m_IN(1)
' reads 1, FB_Execute reads its parameters, checks the folders and timing, and walks the files in
' the chosen mode. Modes 0 and 3 start an external mailer per file and leave the verdict to
' Auswertung, which reads the mailer's log; modes 1 and 4 hand each mail to CALROZO.MSGSend and
' poll CALROZO.MSGState themselves. Modes 3 and 4 resend what earlier runs left in the Error
' subfolders. Progress, counts and error text go back through m_VDF into m_Out, and the remaining
' members describe the parameters and identity of the block through IFB.
Imports FB_Interfaces.Lannetec
Imports System.ComponentModel
Imports System.IO
Imports System.Text.RegularExpressions
Imports System.Threading
''' <summary>
''' Apart from the slot descriptors, the injected interfaces and p_ErrorString, FB_Execute keeps
''' nothing between runs: every run rereads all of its inputs, so a changed input takes effect at
''' the next start.
''' </summary>
Public Class cFB
    Implements FB_Interfaces.Lannetec.IFB
    ''' <summary>
    ''' Source of every parameter read and target of every result write; each access passes the
    ''' slot's GR and PV from m_IN or m_Out, plus Offset for bits.
    ''' </summary>
    Private m_VDF As FB_Interfaces.Lannetec.IVDF
    Private m_DEBUG As FB_Interfaces.Lannetec.IDEBUG
    ''' <summary>
    ''' Reached through the CALROZO property; it supplies the program folder, file and folder
    ''' helpers, umlaut removal and the MSGSend and MSGState pair used by modes 1 and 4.
    ''' </summary>
    Private m_CALROZO As FB_Interfaces.Lannetec.IVOK
    Private m_VISAMVB As FB_Interfaces.Lannetec.IVISAMVB

    ''' <summary>
    ''' Default returned by FB_Timeout until it is set; FB_Execute does not use it and takes its
    ''' timing from inputs 3 and 12 instead.
    ''' </summary>
    Private m_Timeout As Integer = 1000
    Private m_Modus As Integer = 0
    Private m_Error As Integer
    Private m_Fehlerstring As String
    Private m_BinNochDran As Boolean
    Private Helper As Boolean
    ''' <summary>
    ''' Set through FB_LanguageID; FB_Description returns the German text for 0 and the English text
    ''' for every other value.
    ''' </summary>
    Private m_LanguageID As Integer

    Private m_Condition As Integer
    Private m_FB_RunningTime As Long
    Private m_FB_NR As Integer
    ''' <summary>
    ''' Holds the full text of the last exception caught anywhere in the block, including exceptions
    ''' inside retry loops that later succeed; FB_ErrorText reads and writes it, and no run clears
    ''' it when it starts.
    ''' </summary>
    Private p_ErrorString As String = ""

#Region "Aktivitäten"
    ''' <summary>
    ''' Both accessors have empty bodies, so the getter returns the Integer default 0 and a value
    ''' passed to the setter is not stored.
    ''' </summary>
    Public Property FB_Paused As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Paused
        Get
        End Get
        Set(value As Integer)
        End Set
    End Property

    Public ReadOnly Property FB_Threaded As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Threaded
        Get
            Return 0
        End Get
    End Property

    ''' <summary>
    ''' Copies the descriptors index for index, so IN_P(n) becomes m_IN(n) and Out_P(n) becomes
    ''' m_Out(n). FB_Execute and Auswertung read m_IN(1) to m_IN(12) and write m_Out(1) to m_Out(8),
    ''' so the arrays passed in must reach those indexes. Because the targets hold 256 entries each,
    ''' an array with more than 256 entries raises an IndexOutOfRangeException. The Bedingung
    ''' argument is not stored.
    ''' </summary>
    Public Sub FB_Init(ByRef IN_P() As FB_Interfaces.Lannetec.IFB.PV_Struct, ByRef Out_P() As FB_Interfaces.Lannetec.IFB.PV_Struct, Bedingung As Integer) Implements FB_Interfaces.Lannetec.IFB.FB_Init
        For i As Integer = 0 To IN_P.Length - 1
            m_IN(i) = IN_P(i)
        Next
        For i As Integer = 0 To Out_P.Length - 1
            m_Out(i) = Out_P(i)
        Next
    End Sub

    Public Sub FB_Close() Implements FB_Interfaces.Lannetec.IFB.FB_Close
    End Sub

    Public Property FB_ErrorText As String Implements FB_Interfaces.Lannetec.IFB.FB_ErrorText
        Get
            Return p_ErrorString
        End Get
        Set(value As String)
            p_ErrorString = value
        End Set
    End Property

    Public Function FB_Reset() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Reset
    End Function

    ''' <summary>
    ''' Upper bound 255 gives 256 slots, indexes 0 to 255; slot 0 is never read by FB_Execute or
    ''' Auswertung.
    ''' </summary>
    Dim m_IN(255) As FB_Interfaces.Lannetec.IFB.PV_Struct
    Dim m_Out(255) As FB_Interfaces.Lannetec.IFB.PV_Struct


    ''' <summary>
    ''' Does one complete pass over the files when the start bit m_IN(1) reads 1, and returns
    ''' without writing any output when it reads anything else. Every early exit through GoTo
    ''' weiterlesen first writes an error text to m_Out(7), clears the start bit and m_Out(1), and
    ''' sets m_Out(6). A normal finish clears the start bit and m_Out(1) and sets m_Out(2). Clearing
    ''' the start bit is what limits each trigger to one pass. The function value is never assigned,
    ''' so the function returns 0.
    ''' </summary>
    Public Function FB_Execute() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Execute
        Try
            If FB_Paused = True Then Exit Function

            ' --- Defining variables ---
            Dim mfolder As String = ""
            Dim sendfolder As String = ""
            Dim donefolder As String = ""
            Dim attachment As String = ""
            Dim dic_files As New Dictionary(Of Integer, String)
            Dim dic_pfiles As New Dictionary(Of Integer, String)
            Dim dic_efiles As New Dictionary(Of Integer, String)
            ' Folder from CALROZO.GetFolder(1). It holds the ini file, the mailer executable and
            ' the maillog_ files, and logfile below takes its listing here, before any input is
            ' read.
            Dim m_folder As String = CALROZO.GetFolder(1)
            Dim mail As String
            Dim modus As Integer = 0
            Dim nummer As Integer = 0
            Dim delay As Integer = 0
            ' The 200 is always replaced by input 11, because both branches that read max assign
            ' it.
            Dim max As Integer = 200
            Dim allfiles As Integer = 0
            Dim result As Integer
            Dim myFileinfo() As IO.FileInfo
            Dim filess() As IO.FileInfo
            Dim files As String()
            Dim filenames As String()
            Dim loop1 As Integer
            Dim item As Integer
            Dim current As Integer = 0
            Dim failed As Integer = 0
            Dim myerror As Boolean = False
            Dim doneno As Integer
            Dim sender As String = ""
            Dim sendto As String = ""
            Dim cc As String = ""
            Dim subject As String = "CALLARO Nachricht"
            Dim message As String = "Versendet mit CALLARO FB Send-Files"
            Dim done As String = ""
            Dim donet As String = ""
            Dim iserror As Boolean = False
            Dim serror As String = ""
            Dim donestring As String = ""
            Dim fweiter As Boolean = False
            Dim radic As String = ""
            Dim aktfile As String = ""
            Dim iniconf As String
            Dim pattern As String = "maillog_.*" ' This pattern searches for all files names beginning with "maillog_" regardless following letters 
            ' IgnoreCase and the missing anchors let Match succeed on any full path in the listing
            ' that contains maillog_ in any letter case.
            Dim r As New System.Text.RegularExpressions.Regex(pattern, RegexOptions.IgnoreCase)
            Dim logfile As String() = IO.Directory.GetFiles(m_folder)
            Dim m As Match
            Dim loopf As Integer
            Dim logg As String = ""
            Dim mlogg As String = ""
            Dim muss As Boolean = True
            Dim inhalt As String
            Dim failures As Long = 0
            Dim ergebnis As String = ""
            Dim suffix As String = ""
            Dim error1 As String = ""
            Dim rzeit As Integer
            Dim loopb As Integer
            Dim rzeiti As Integer
            Dim matchi As Integer
            Dim mymessage As String = ""
            Dim loop2 As Integer
            Dim loop3 As Integer
            Dim fnum As String = ""
            Dim fetch As Integer

            ' ReadBitB returns 1 while the start bit is set. Any other value jumps to weiterlesen
            ' with no output written, which is the normal case between triggers.
            result = m_VDF.ReadBitB(m_IN(1).GR, m_IN(1).PV, m_IN(1).Offset, 1)
            If result = 1 Then
                fweiter = True
            Else
                fweiter = False
                GoTo weiterlesen
            End If

            ' Every input below follows the same rule: a non-empty Konstante string on the slot is
            ' used directly, otherwise the value is read through m_VDF. Numeric constants pass
            ' through CInt, so a non-numeric constant throws and ends the run in the outer Catch.
            If Not m_IN(2).Konstante Is Nothing AndAlso m_IN(2).Konstante.Length > 0 Then
                modus = CInt(m_IN(2).Konstante)
            Else
                modus = m_VDF.ReadInt(m_IN(2).GR, m_IN(2).PV)
            End If
            ' Every mode uses the same config file name; only modes 0 and 3 check for it and read
            ' it.
            Select Case modus
                Case 0, 3
                    iniconf = "sendfiles.ini"
                Case Else
                    iniconf = "sendfiles.ini"
            End Select


            If Not m_IN(3).Konstante Is Nothing AndAlso m_IN(3).Konstante.Length > 0 Then
                ' Input 3 is given in tenths of a second and is scaled to milliseconds for
                ' Thread.Sleep, so a value of 5 gives delay = 500.
                delay = CInt(m_IN(3).Konstante) * 100
            Else
                delay = m_VDF.ReadInt(m_IN(3).GR, m_IN(3).PV) * 100
            End If
            If Not m_IN(4).Konstante Is Nothing AndAlso m_IN(4).Konstante.Length > 0 Then
                sendfolder = m_IN(4).Konstante.Trim
            Else
                ' Text inputs are read with Anzahl / 8 as the character count, so Anzahl 256 gives
                ' 32 characters, and surrounding blanks are trimmed.
                sendfolder = m_VDF.ReadArrayItemASCII(m_IN(4).GR, m_IN(4).PV, 0, CInt(m_IN(4).Anzahl / 8)).Trim
            End If
            If Not m_IN(5).Konstante Is Nothing AndAlso m_IN(5).Konstante.Length > 0 Then
                donefolder = m_IN(5).Konstante.Trim
            Else
                donefolder = m_VDF.ReadArrayItemASCII(m_IN(5).GR, m_IN(5).PV, 0, CInt(m_IN(5).Anzahl / 8)).Trim
            End If
            If Not m_IN(6).Konstante Is Nothing AndAlso m_IN(6).Konstante.Length > 0 Then
                sender = m_IN(6).Konstante.Trim
            Else
                sender = m_VDF.ReadArrayItemASCII(m_IN(6).GR, m_IN(6).PV, 0, CInt(m_IN(6).Anzahl / 8)).Trim
            End If
            If Not m_IN(7).Konstante Is Nothing AndAlso m_IN(7).Konstante.Length > 0 Then
                subject = m_IN(7).Konstante.Trim
            Else
                subject = m_VDF.ReadArrayItemASCII(m_IN(7).GR, m_IN(7).PV, 0, CInt(m_IN(7).Anzahl / 8)).Trim
            End If
            If Not m_IN(8).Konstante Is Nothing AndAlso m_IN(8).Konstante.Length > 0 Then
                message = m_IN(8).Konstante.Trim
                ' Only message loses its umlauts, in both branches; subject, sender and the
                ' recipients are passed on unchanged.
                message = m_CALROZO.GetStringWithoutUmlauts(message)
            Else  '  Remove umlauts
                message = m_VDF.ReadArrayItemASCII(m_IN(8).GR, m_IN(8).PV, 0, CInt(m_IN(8).Anzahl / 8)).Trim
                message = m_CALROZO.GetStringWithoutUmlauts(message)
            End If
            If Not m_IN(9).Konstante Is Nothing AndAlso m_IN(9).Konstante.Length > 0 Then
                sendto = m_IN(9).Konstante.Trim
            Else
                sendto = m_VDF.ReadArrayItemASCII(m_IN(9).GR, m_IN(9).PV, 0, CInt(m_IN(9).Anzahl / 8)).Trim
            End If
            If Not m_IN(10).Konstante Is Nothing AndAlso m_IN(10).Konstante.Length > 0 Then
                cc = m_IN(10).Konstante.Trim
            Else
                cc = m_VDF.ReadArrayItemASCII(m_IN(10).GR, m_IN(10).PV, 0, CInt(m_IN(10).Anzahl / 8)).Trim
            End If
            If Not m_IN(11).Konstante Is Nothing AndAlso m_IN(11).Konstante.Length > 0 Then
                ' Upper limit on the files one run may handle; when there are more, the run stops
                ' before any mail is sent.
                max = CInt(m_IN(11).Konstante)
            Else
                max = m_VDF.ReadInt(m_IN(11).GR, m_IN(11).PV)
            End If
            If Not m_IN(12).Konstante Is Nothing AndAlso m_IN(12).Konstante.Length > 0 Then
                ' Input 12 is the timeout per mail, also in tenths of a second, so 30 gives rzeiti
                ' = 3000 ms.
                rzeiti = CInt(m_IN(12).Konstante) * 100
            Else
                rzeiti = m_VDF.ReadInt(m_IN(12).GR, m_IN(12).PV) * 100
            End If

            If Not IO.Directory.Exists(sendfolder) Then  ' Sendfolder check: see if there is a send-folder. If not, create.
                Try
                    IO.Directory.CreateDirectory(sendfolder)
                Catch ex As Exception
                    ' Every error exit from here on follows the same sequence: cut the text to the
                    ' Anzahl / 8 characters of m_Out(7), write it, clear the start bit and
                    ' m_Out(1), set the error bit m_Out(6), and jump to the end without touching
                    ' the counters.
                    error1 = "Send folder could not be created. Check the path!"
                    ' Anzahl / 8 is a Double, and CInt rounds it for Substring; with Anzahl 128
                    ' only the first 16 characters of the message reach m_Out(7).
                    If error1.Length > m_Out(7).Anzahl / 8 Then
                        ergebnis = error1.Substring(0, CInt(m_Out(7).Anzahl / 8))
                        m_VDF.WriteArrayItemASCII(m_Out(7).GR, m_Out(7).PV, 0, ergebnis, m_Out(7).Anzahl / 8)
                    Else
                        m_VDF.WriteArrayItemASCII(m_Out(7).GR, m_Out(7).PV, 0, error1, m_Out(7).Anzahl / 8)
                    End If
                    m_VDF.WriteBitB(m_IN(1).GR, m_IN(1).PV, m_IN(1).Offset, 1, 0, 0) ' enable at the end
                    m_VDF.WriteBitB(m_Out(1).GR, m_Out(1).PV, m_Out(1).Offset, 1, 0, 0) ' enable at the end
                    m_VDF.WriteBitB(m_Out(6).GR, m_Out(6).PV, m_Out(6).Offset, 1, 1, 0) '  enable after first write to old position
                    GoTo weiterlesen
                End Try
            End If
            ' Listing of the send folder that modes 0 and 1 walk; modes 3 and 4 point di at each
            ' Error subfolder in turn instead.
            Dim di As New System.IO.DirectoryInfo(sendfolder)
            If Not IO.Directory.Exists(donefolder) Then   ' Donefolder check: see if there is a donefolder. If not, create.
                Try
                    IO.Directory.CreateDirectory(donefolder)
                Catch ex As Exception
                    error1 = "Sent folder could not be created. Check the path!"
                    If error1.Length > m_Out(7).Anzahl / 8 Then
                        ergebnis = error1.Substring(0, CInt(m_Out(7).Anzahl / 8))
                        m_VDF.WriteArrayItemASCII(m_Out(7).GR, m_Out(7).PV, 0, ergebnis, m_Out(7).Anzahl / 8)
                    Else
                        m_VDF.WriteArrayItemASCII(m_Out(7).GR, m_Out(7).PV, 0, error1, m_Out(7).Anzahl / 8)
                    End If
                    m_VDF.WriteBitB(m_IN(1).GR, m_IN(1).PV, m_IN(1).Offset, 1, 0, 0) ' enable at the end
                    m_VDF.WriteBitB(m_Out(1).GR, m_Out(1).PV, m_Out(1).Offset, 1, 0, 0) ' enable at the end
                    m_VDF.WriteBitB(m_Out(6).GR, m_Out(6).PV, m_Out(6).Offset, 1, 1, 0) '  enable after first write to old position
                    GoTo weiterlesen
                End Try
            End If
            ' A plain string comparison after Trim, so two paths that differ only in letter case
            ' or in a trailing backslash count as different folders.
            If donefolder = sendfolder Then
                error1 = "Sent and send folder can not be the same directory!"
                If error1.Length > m_Out(7).Anzahl / 8 Then
                    ergebnis = error1.Substring(0, CInt(m_Out(7).Anzahl / 8))
                    m_VDF.WriteArrayItemASCII(m_Out(7).GR, m_Out(7).PV, 0, ergebnis, m_Out(7).Anzahl / 8)
                Else
                    m_VDF.WriteArrayItemASCII(m_Out(7).GR, m_Out(7).PV, 0, error1, m_Out(7).Anzahl / 8)
                End If
                m_VDF.WriteBitB(m_IN(1).GR, m_IN(1).PV, m_IN(1).Offset, 1, 0, 0) ' enable at the end
                m_VDF.WriteBitB(m_Out(1).GR, m_Out(1).PV, m_Out(1).Offset, 1, 0, 0) ' enable at the end
                m_VDF.WriteBitB(m_Out(6).GR, m_Out(6).PV, m_Out(6).Offset, 1, 1, 0) '  enable after first write to old position
                GoTo weiterlesen
            End If
            ' The polling window for each mail is the timeout minus the delay, so the window must
            ' stay positive. With delay 500 and timeout 3000, each mail gets 2500 ms of polling
            ' after the delay sleep, and any timeout of 500 or less is refused here.
            If rzeiti <= delay Then
                error1 = "Timeout must be longer than the delay time. Timeout should be at least a few 1/10 seconds longer than delay!"
                If error1.Length > m_Out(7).Anzahl / 8 Then
                    ergebnis = error1.Substring(0, CInt(m_Out(7).Anzahl / 8))
                    m_VDF.WriteArrayItemASCII(m_Out(7).GR, m_Out(7).PV, 0, ergebnis, m_Out(7).Anzahl / 8)
                Else
                    m_VDF.WriteArrayItemASCII(m_Out(7).GR, m_Out(7).PV, 0, error1, m_Out(7).Anzahl / 8)
                End If
                m_VDF.WriteBitB(m_IN(1).GR, m_IN(1).PV, m_IN(1).Offset, 1, 0, 0) ' enable at the end
                m_VDF.WriteBitB(m_Out(1).GR, m_Out(1).PV, m_Out(1).Offset, 1, 0, 0) ' enable at the end
                m_VDF.WriteBitB(m_Out(6).GR, m_Out(6).PV, m_Out(6).Offset, 1, 1, 0) '  enable after first write to old position
                GoTo weiterlesen
            End If
            If Not IO.Directory.Exists(IO.Path.Combine(donefolder, "Success")) Then   '  check if the donefolder has the required subfolders for sortings
                CALROZO.CreateFolder(IO.Path.Combine(donefolder, "Success"))
            End If
            If Not IO.Directory.Exists(IO.Path.Combine(donefolder, "Error")) Then
                CALROZO.CreateFolder(IO.Path.Combine(donefolder, "Error"))
            End If
            If Not IO.Directory.Exists(IO.Path.Combine(donefolder, "Logs")) Then
                CALROZO.CreateFolder(IO.Path.Combine(donefolder, "Logs"))
            End If

            ' Resets the outputs at the start of a run: clears the error bit, writes error1 (still
            ' empty on this path) to blank m_Out(7), and sets the error count to failed, which is
            ' 0. Auswertung later reads this count back from m_Out(8) and adds to it.
            m_VDF.WriteBitB(m_Out(6).GR, m_Out(6).PV, m_Out(6).Offset, 1, 0, 0)
            If error1.Length > m_Out(7).Anzahl / 8 Then
                ergebnis = error1.Substring(0, CInt(m_Out(7).Anzahl / 8))
                m_VDF.WriteArrayItemASCII(m_Out(7).GR, m_Out(7).PV, 0, ergebnis, m_Out(7).Anzahl / 8)
            Else
                m_VDF.WriteArrayItemASCII(m_Out(7).GR, m_Out(7).PV, 0, error1, m_Out(7).Anzahl / 8)
            End If
            m_VDF.WriteInt(m_Out(8).GR, m_Out(8).PV, failed, 0)
            ' Only modes 0 and 3 run the external mailer, so only they require the ini file and
            ' the executable; modes 1 and 4 skip both checks.
            Select Case modus

                Case 0, 3

                    If Not File.Exists(m_folder + "\" + iniconf) Then
                        error1 = "No config file for the mail parameter specified."
                        If error1.Length > m_Out(7).Anzahl / 8 Then
                            ergebnis = error1.Substring(0, CInt(m_Out(7).Anzahl / 8))
                            m_VDF.WriteArrayItemASCII(m_Out(7).GR, m_Out(7).PV, 0, ergebnis, m_Out(7).Anzahl / 8)
                        Else
                            m_VDF.WriteArrayItemASCII(m_Out(7).GR, m_Out(7).PV, 0, error1, m_Out(7).Anzahl / 8)
                        End If
                        m_VDF.WriteBitB(m_IN(1).GR, m_IN(1).PV, m_IN(1).Offset, 1, 0, 0) ' enable at the end
                        m_VDF.WriteBitB(m_Out(1).GR, m_Out(1).PV, m_Out(1).Offset, 1, 0, 0) ' enable at the end
                        m_VDF.WriteBitB(m_Out(6).GR, m_Out(6).PV, m_Out(6).Offset, 1, 1, 0) '  enable after first write to old position
                        GoTo weiterlesen
                    End If

                    If Not IO.File.Exists(m_folder + "mailsend.exe") Then
                        error1 = "Mailsend.exe was not found in the DotNet folder!"
                        If error1.Length > m_Out(7).Anzahl / 8 Then
                            ergebnis = error1.Substring(0, CInt(m_Out(7).Anzahl / 8))
                            m_VDF.WriteArrayItemASCII(m_Out(7).GR, m_Out(7).PV, 0, ergebnis, m_Out(7).Anzahl / 8)
                        Else
                            m_VDF.WriteArrayItemASCII(m_Out(7).GR, m_Out(7).PV, 0, error1, m_Out(7).Anzahl / 8)
                        End If
                        m_VDF.WriteBitB(m_IN(1).GR, m_IN(1).PV, m_IN(1).Offset, 1, 0, 0) ' enable at the end
                        m_VDF.WriteBitB(m_Out(1).GR, m_Out(1).PV, m_Out(1).Offset, 1, 0, 0) ' enable at the end
                        m_VDF.WriteBitB(m_Out(6).GR, m_Out(6).PV, m_Out(6).Offset, 1, 1, 0) '  enable after first write to old position
                        GoTo weiterlesen
                    End If

            End Select

            ' Deletes the maillog_ files left by earlier runs, so Auswertung only reads logs
            ' written during this run. Log numbers restart at maillog_0 in every run, which would
            ' otherwise let an old log be read as the result of a new mail.
            For Each lfile As String In logfile
                m = r.Match(lfile)
                If m.Success Then
                    CALROZO.DeleteFile(lfile)
                End If
            Next
            '  Activate VDF Output
            m_VDF.WriteBitB(m_Out(1).GR, m_Out(1).PV, m_Out(1).Offset, 1, 1, 0)
            ' Together with the previous line, this marks the run as started: m_Out(1) is set and
            ' m_Out(2) cleared, and the file count, current number and current file show 0, 0 and
            ' an empty name until a mode fills them in.
            m_VDF.WriteBitB(m_Out(2).GR, m_Out(2).PV, m_Out(2).Offset, 1, 0, 0)
            m_VDF.WriteInt(m_Out(3).GR, m_Out(3).PV, allfiles, 0)
            m_VDF.WriteInt(m_Out(4).GR, m_Out(4).PV, doneno, 0)
            If done.Length > m_Out(5).Anzahl / 8 Then    ''  Ausgabe
                donet = done.Substring(0, CInt(m_Out(5).Anzahl / 8))
                m_VDF.WriteArrayItemASCII(m_Out(5).GR, m_Out(5).PV, 0, donet, CInt(m_Out(5).Anzahl / 8))
            Else
                m_VDF.WriteArrayItemASCII(m_Out(5).GR, m_Out(5).PV, 0, done, CInt(m_Out(5).Anzahl / 8))
            End If

            '  Modus
            Select Case modus
                ' Mode 0 mails every file of the send folder through the external mailer, one
                ' process per file, and leaves the log check, the file move and the error count to
                ' Auswertung.
                Case 0

                    ' GetFiles lists only the top level of the send folder, so files in subfolders
                    ' are never sent.
                    myFileinfo = di.GetFiles
                    allfiles = myFileinfo.Length
                    nummer = myFileinfo.Length
                    filenames = New String(allfiles) {}
                    ' The whole folder count is compared, so 201 files with max 200 stop the run
                    ' before a single mail goes out.
                    If allfiles > max Then
                        fweiter = False
                        error1 = "Number of files in send-folder exceed allowed maximum!"
                        If error1.Length > m_Out(7).Anzahl / 8 Then
                            ergebnis = error1.Substring(0, CInt(m_Out(7).Anzahl / 8))
                            m_VDF.WriteArrayItemASCII(m_Out(7).GR, m_Out(7).PV, 0, ergebnis, m_Out(7).Anzahl / 8)
                        Else
                            m_VDF.WriteArrayItemASCII(m_Out(7).GR, m_Out(7).PV, 0, error1, m_Out(7).Anzahl / 8)
                        End If
                        m_VDF.WriteBitB(m_IN(1).GR, m_IN(1).PV, m_IN(1).Offset, 1, 0, 0) ' enable at the end
                        m_VDF.WriteBitB(m_Out(1).GR, m_Out(1).PV, m_Out(1).Offset, 1, 0, 0) ' enable at the end
                        m_VDF.WriteBitB(m_Out(6).GR, m_Out(6).PV, m_Out(6).Offset, 1, 1, 0) '  enable after first write to old position
                        GoTo weiterlesen
                    End If
                    ' Builds the fixed part of the mailer command line from the ini text. When the
                    ' text contains -pass, the sender is inserted as -user just before it; in both
                    ' cases the sender is appended as -f. For example, -smtp h -pass x with sender
                    ' a@b becomes -smtp h -user "a@b" -pass x -f "a@b".
                    inhalt = CALROZO.LoadTextFile(m_folder + "\" + iniconf, 0).Trim
                    Dim batchte() As String = Split(inhalt, "-pass")
                    If batchte.Length > 1 Then
                        inhalt = batchte(0) + "-user " + Chr(34) + NoQuotes(sender) + Chr(34) + " -pass" + batchte(1) + " -f " + Chr(34) + NoQuotes(sender) + Chr(34)
                    Else
                        inhalt = inhalt + " -f " + Chr(34) + NoQuotes(sender) + Chr(34)
                    End If

                    ' Repeats the start outputs now that allfiles is known, so m_Out(3) shows the
                    ' real total before the first mail.
                    m_VDF.WriteBitB(m_Out(1).GR, m_Out(1).PV, m_Out(1).Offset, 1, 1, 0)
                    m_VDF.WriteBitB(m_Out(2).GR, m_Out(2).PV, m_Out(2).Offset, 1, 0, 0)
                    m_VDF.WriteInt(m_Out(3).GR, m_Out(3).PV, allfiles, 0)
                    m_VDF.WriteInt(m_Out(4).GR, m_Out(4).PV, doneno, 0)
                    ' doneno and loop1 both start at 0 and rise by one per file, so doneno always
                    ' equals the key under which the file name is stored in dic_efiles. Auswertung
                    ' relies on this to find both the name and maillog_<doneno>.txt.
                    For loop1 = 0 To allfiles - 1 ' schleifen start
                        ' The start bit is reread before every file, so clearing it from outside
                        ' stops the run after the current mail, and files not yet reached stay in
                        ' the send folder for a later run.
                        result = m_VDF.ReadBitB(m_IN(1).GR, m_IN(1).PV, m_IN(1).Offset, 1)
                        If result = 1 Then
                            fweiter = True
                        Else
                            fweiter = False
                            Exit For
                        End If
                        done = myFileinfo(loop1).Name
                        failures = failures + myFileinfo(loop1).Length
                        If done.Length > m_Out(5).Anzahl / 8 Then    ''  Ausgabe
                            donet = done.Substring(0, CInt(m_Out(5).Anzahl / 8))
                            m_VDF.WriteArrayItemASCII(m_Out(5).GR, m_Out(5).PV, 0, donet, CInt(m_Out(5).Anzahl / 8))
                        Else
                            m_VDF.WriteArrayItemASCII(m_Out(5).GR, m_Out(5).PV, 0, done, CInt(m_Out(5).Anzahl / 8))
                        End If
                        attachment = sendfolder + "\" + done
                        dic_efiles(loop1) = done
                        mail = inhalt
                        mail = mail + " -t " + Chr(34) + NoQuotes(sendto) + Chr(34)
                        ' cc is added only when it is non-empty. Each text value passes through
                        ' NoQuotes and is wrapped in quotes; the attachment path is quoted without
                        ' passing through NoQuotes, and the log path is not quoted.
                        If cc = "" Then
                        Else
                            mail = mail + " -cc " + Chr(34) + NoQuotes(cc) + Chr(34)
                        End If
                        mail = mail + " -sub " + Chr(34) + NoQuotes(subject) + Chr(34)
                        mail = mail + " -M " + Chr(34) + NoQuotes(message) + Chr(34)
                        mail = mail + " -attach " + Chr(34) + attachment + Chr(34)
                        ' The log name carries doneno, so the third file writes maillog_2.txt, and
                        ' Auswertung reads and then deletes exactly that file.
                        mail = mail + " -log " + m_folder + "\maillog_" + CStr(doneno) + ".txt"
                        ' Window style 0 hides the mailer, and Wait False returns at once, so the
                        ' mailer runs alongside this code. The sleep that follows is the only head
                        ' start the mailer gets before Auswertung begins reading its log.
                        Shell(m_folder + "mailsend.exe " + mail, 0, False, -1)  ' MAIL SEND
                        Thread.Sleep(delay)
                        ' Auswertung blocks for up to the timeout minus the delay while it polls
                        ' the log, then files the attachment and updates the error count. Its
                        ' return value is not used, because it changes dic_efiles in place.
                        Auswertung(doneno, done, sendfolder, dic_efiles, modus)
                        doneno = doneno + 1
                        m_VDF.WriteInt(m_Out(4).GR, m_Out(4).PV, doneno, 0)
                    Next
                ' Mode 1 sends the send-folder files through CALROZO.MSGSend instead of the
                ' external mailer, judges each result from MSGState, and writes the logs and moves
                ' the files itself rather than calling Auswertung.
                Case 1
                    ' Like mode 0, only the top level of the send folder is listed.
                    myFileinfo = di.GetFiles
                    radic = sender
                    allfiles = myFileinfo.Length
                    m_VDF.WriteInt(m_Out(3).GR, m_Out(3).PV, allfiles, 0)
                    filenames = New String(allfiles) {}
                    If allfiles > max Then
                        fweiter = False
                        error1 = "Number of files in send-folder exceed allowed maximum!"
                        If error1.Length > m_Out(7).Anzahl / 8 Then
                            ergebnis = error1.Substring(0, CInt(m_Out(7).Anzahl / 8))
                            m_VDF.WriteArrayItemASCII(m_Out(7).GR, m_Out(7).PV, 0, ergebnis, m_Out(7).Anzahl / 8)
                        Else
                            m_VDF.WriteArrayItemASCII(m_Out(7).GR, m_Out(7).PV, 0, error1, m_Out(7).Anzahl / 8)
                        End If
                        m_VDF.WriteBitB(m_IN(1).GR, m_IN(1).PV, m_IN(1).Offset, 1, 0, 0) ' enable at the end
                        m_VDF.WriteBitB(m_Out(1).GR, m_Out(1).PV, m_Out(1).Offset, 1, 0, 0) ' enable at the end
                        m_VDF.WriteBitB(m_Out(6).GR, m_Out(6).PV, m_Out(6).Offset, 1, 1, 0) '  enable after first write to old position
                        GoTo weiterlesen
                    End If
                    ' Polling window per mail, for example 3000 - 500 = 2500 ms; the earlier
                    ' timeout check keeps it above zero.
                    rzeit = rzeiti - delay
                    For loopb = 0 To allfiles - 1 ' schleifen start
                        result = m_VDF.ReadBitB(m_IN(1).GR, m_IN(1).PV, m_IN(1).Offset, 1)
                        If result = 1 Then
                            fweiter = True
                        Else
                            fweiter = False
                            Exit For
                        End If
                        done = myFileinfo(loopb).Name
                        failures = failures + myFileinfo(loopb).Length
                        If done.Length > m_Out(5).Anzahl / 8 Then    ''  Ausgabe
                            donet = done.Substring(0, CInt(m_Out(5).Anzahl / 8))
                            m_VDF.WriteArrayItemASCII(m_Out(5).GR, m_Out(5).PV, 0, donet, CInt(m_Out(5).Anzahl / 8))
                        Else
                            m_VDF.WriteArrayItemASCII(m_Out(5).GR, m_Out(5).PV, 0, done, CInt(m_Out(5).Anzahl / 8))
                        End If
                        attachment = IO.Path.Combine(sendfolder, done)
                        ' The recipients are joined with | into one argument, as are subject and
                        ' message, and the attachment path follows the message after @File=. The
                        ' returned number identifies the job for MSGState.
                        If cc.Trim <> "" Then
                            matchi = CALROZO.MSGSend("EMAIL", radic, sendto.Trim + "|" + cc, subject + "|" + message + " @File=" + attachment)
                        Else
                            matchi = CALROZO.MSGSend("EMAIL", radic, sendto.Trim, subject + "|" + message + " @File=" + attachment)
                        End If
                        Thread.Sleep(delay)
                        Dim endzeit As Date = Date.Now
                        Dim ende As Date
                        ende = endzeit.AddMilliseconds(rzeit)
                        ' Polls MSGState until the window ends. State 2 ends the wait as a
                        ' success; 0 and any unknown state end it as a failure. State 1 keeps
                        ' waiting with a timeout text already prepared, so a job still at 1 when
                        ' the window closes counts as failed with that text.
                        While Date.Now < ende
                            Select Case CALROZO.MSGState(matchi)
                                Case 0
                                    mymessage = Format(Now, "dd.MM.yyyy HH:mm:ss") + "--Status = " + CStr(CALROZO.MSGState(matchi)) + " -- Sending was not possible. "
                                    iserror = True
                                    Exit While
                                Case 1
                                    mymessage = Format(Now, "dd.MM.yyyy HH:mm:ss") + "--Sending was not performed before timeout expired. "
                                    iserror = True
                                Case 2
                                    mymessage = Format(Now, "dd.MM.yyyy HH:mm:ss") + "-- Sending was performed! "
                                    iserror = False
                                    Exit While
                                Case Else
                                    mymessage = Format(Now, "dd.MM.yyyy HH:mm:ss") + "--Status = " + CStr(CALROZO.MSGState(matchi)) + " -- Sending was not possible. "
                                    iserror = True
                                    Exit While
                            End Select
                        End While

                        ' On success the log line is written before the file is moved. The While
                        ' True repeats the folder creation and the log write every 100 ms until
                        ' they complete without an IOException; any other exception type leaves
                        ' through the outer Catch of FB_Execute.
                        If iserror = False Then
                            While True
                                Try
                                    ' Day folders are named from the current clock in yyyy_MM_dd
                                    ' form, so a run that crosses midnight spreads its files and
                                    ' log lines over two day folders.
                                    If Not IO.Directory.Exists(IO.Path.Combine(donefolder, "Success", Format(Now, "yyyy_MM_dd"))) Then
                                        CALROZO.CreateFolder(IO.Path.Combine(donefolder, "Success", Format(Now, "yyyy_MM_dd")))
                                        Thread.Sleep(100)
                                        If Not IO.Directory.Exists(IO.Path.Combine(donefolder, "Logs", Format(Now, "yyyy_MM_dd"))) Then
                                            CALROZO.CreateFolder(IO.Path.Combine(donefolder, "Logs", Format(Now, "yyyy_MM_dd")))
                                            Thread.Sleep(100)
                                        End If
                                        CALROZO.WriteTextFile(IO.Path.Combine(donefolder, "Logs", Format(Now, "yyyy_MM_dd"), "success_log.txt"), done + vbNewLine + mymessage + vbNewLine, 2, 1)
                                        Exit While
                                    Else
                                        If Not IO.Directory.Exists(IO.Path.Combine(donefolder, "Logs", Format(Now, "yyyy_MM_dd"))) Then
                                            CALROZO.CreateFolder(IO.Path.Combine(donefolder, "Logs", Format(Now, "yyyy_MM_dd")))
                                            Thread.Sleep(100)
                                        End If
                                        CALROZO.WriteTextFile(IO.Path.Combine(donefolder, "Logs", Format(Now, "yyyy_MM_dd"), "success_log.txt"), done + vbNewLine + mymessage + vbNewLine, 2, 1)
                                        Exit While
                                    End If

                                Catch ex As IOException
                                    Thread.Sleep(100)
                                    p_ErrorString = ex.ToString()
                                End Try
                            End While

                            ' When the day folder already holds a file with this name, the moved
                            ' file gets a dd_MM_yyyy-HH_mm_ss_ prefix instead of clashing with it.
                            ' If the move fails, the exception text goes to p_ErrorString and the
                            ' file stays in the send folder, where the next run lists it again.
                            If IO.File.Exists(IO.Path.Combine(donefolder, "Success", Format(Now, "yyyy_MM_dd"), done)) Then
                                Try
                                    IO.File.Move(attachment, IO.Path.Combine(donefolder, "Success", Format(Now, "yyyy_MM_dd"), Format(Now, "dd_MM_yyyy-HH_mm_ss") & "_" + done))
                                Catch ioException As IOException
                                    Thread.Sleep(100)
                                    p_ErrorString = ioException.ToString()
                                End Try
                            Else
                                Try
                                    IO.File.Move(attachment, IO.Path.Combine(donefolder, "Success", Format(Now, "yyyy_MM_dd"), done))
                                Catch ioException As IOException
                                    Thread.Sleep(100)
                                    p_ErrorString = ioException.ToString()
                                End Try
                            End If
                        Else
                            ' On failure the error log line is written once, without retry; an
                            ' IOException there is swallowed after a 100 ms pause.
                            Try
                                If Not IO.Directory.Exists(IO.Path.Combine(donefolder, "Error", Format(Now, "yyyy_MM_dd"))) Then
                                    CALROZO.CreateFolder(IO.Path.Combine(donefolder, "Error", Format(Now, "yyyy_MM_dd")))
                                    Thread.Sleep(100)
                                    If Not IO.Directory.Exists(IO.Path.Combine(donefolder, "Logs", Format(Now, "yyyy_MM_dd"))) Then
                                        CALROZO.CreateFolder(IO.Path.Combine(donefolder, "Logs", Format(Now, "yyyy_MM_dd")))
                                        Thread.Sleep(100)
                                    End If
                                    CALROZO.WriteTextFile(IO.Path.Combine(donefolder, "Logs", Format(Now, "yyyy_MM_dd"), "error_log.txt"), done + vbNewLine + mymessage + vbNewLine, 2, 1)
                                Else
                                    If Not IO.Directory.Exists(IO.Path.Combine(donefolder, "Logs", Format(Now, "yyyy_MM_dd"))) Then
                                        CALROZO.CreateFolder(IO.Path.Combine(donefolder, "Logs", Format(Now, "yyyy_MM_dd")))
                                        Thread.Sleep(100)
                                    End If
                                    CALROZO.WriteTextFile(IO.Path.Combine(donefolder, "Logs", Format(Now, "yyyy_MM_dd"), "error_log.txt"), done + vbNewLine + mymessage + vbNewLine, 2, 1)
                                End If
                            Catch ioException As IOException
                                Thread.Sleep(100)
                            End Try
                            ' Inside mode 1 this Select always takes Case 1, which moves the
                            ' failed file into the dated Error folder, the place where modes 3 and
                            ' 4 look for files to resend.
                            Select Case modus    ' Außerordentliche File moves
                                Case 1
                                    If IO.File.Exists(IO.Path.Combine(donefolder, "Error", Format(Now, "yyyy_MM_dd"), done)) Then
                                        Try
                                            IO.File.Move(attachment, IO.Path.Combine(donefolder, "Error", Format(Now, "yyyy_MM_dd"), Format(Now, "dd_MM_yyyy-HH_mm_ss") & "_" + done))
                                        Catch ioException As IOException
                                            Thread.Sleep(100)
                                            p_ErrorString = ioException.ToString()
                                        End Try
                                    Else
                                        Try
                                            IO.File.Move(attachment, IO.Path.Combine(donefolder, "Error", Format(Now, "yyyy_MM_dd"), done))
                                        Catch ioException As IOException
                                            Thread.Sleep(100)
                                            p_ErrorString = ioException.ToString()
                                        End Try
                                    End If
                                Case Else
                            End Select
                            ' Failure bookkeeping: sets the error bit, raises the local failed
                            ' count and writes it to m_Out(8), shows mymessage cut to the output
                            ' length in m_Out(7), and resets iserror for the next file.
                            m_VDF.WriteBitB(m_Out(6).GR, m_Out(6).PV, m_Out(6).Offset, 1, 1, 0)
                            failed = failed + 1
                            m_VDF.WriteInt(m_Out(8).GR, m_Out(8).PV, failed, 0)
                            error1 = mymessage
                            iserror = False
                            If error1.Length > m_Out(7).Anzahl / 8 Then
                                ergebnis = error1.Substring(0, CInt(m_Out(7).Anzahl / 8))
                                m_VDF.WriteArrayItemASCII(m_Out(7).GR, m_Out(7).PV, 0, ergebnis, m_Out(7).Anzahl / 8)
                            Else
                                m_VDF.WriteArrayItemASCII(m_Out(7).GR, m_Out(7).PV, 0, error1, m_Out(7).Anzahl / 8)
                            End If
                            ' Repeats every 100 ms until DeleteFile completes without throwing.
                            While True
                                Try
                                    CALROZO.DeleteFile(CStr(m_folder + "\maillog_" + CStr(doneno) + ".txt"))
                                    Exit While
                                Catch ex As Exception
                                    Thread.Sleep(100)
                                    p_ErrorString = ex.ToString()
                                End Try
                            End While
                        End If


                        ' doneno counts processed files for m_Out(4), and matchi is reset so the
                        ' next file starts with no job number.
                        doneno = doneno + 1
                        m_VDF.WriteInt(m_Out(4).GR, m_Out(4).PV, doneno, 0)
                        done = ""
                        matchi = 0
                    Next
                Case 3  ' FreeSendConfig mit Wiedervorlage
                    ' Mode 3 builds the mailer command line from the ini text the same way as mode
                    ' 0, inserting -user before -pass and appending -f.
                    inhalt = CALROZO.LoadTextFile(m_folder + "\" + iniconf, 0).Trim
                    Dim batchte() As String = Split(inhalt, "-pass")
                    If batchte.Length > 1 Then
                        inhalt = batchte(0) + "-user " + Chr(34) + NoQuotes(sender) + Chr(34) + " -pass" + batchte(1) + " -f " + Chr(34) + NoQuotes(sender) + Chr(34)
                    Else
                        inhalt = inhalt + " -f " + Chr(34) + NoQuotes(sender) + Chr(34)
                    End If
                    ' Collects the files of every Error subfolder into two dictionaries under one
                    ' running key: dic_pfiles holds the full path and dic_files the bare name. Two
                    ' files in the first subfolder and one in the second give keys 0, 1 and 2. The
                    ' name comes from a second listing of the same folder at the same index.
                    For Each subdir As String In IO.Directory.GetDirectories(donefolder + "\Error")
                        files = IO.Directory.GetFiles(subdir)
                        di = New IO.DirectoryInfo(subdir)
                        For loop1 = 0 To files.Length - 1
                            dic_pfiles(current) = files(loop1)
                            filess = di.GetFiles
                            dic_files(current) = filess(loop1).Name
                            current = current + 1
                        Next
                    Next
                    ' The limit applies to all files found in all Error subfolders together.
                    allfiles = dic_pfiles.Count
                    m_VDF.WriteInt(m_Out(3).GR, m_Out(3).PV, allfiles, 0)
                    If allfiles > max Then
                        fweiter = False
                        error1 = "Number of files in Error-(sub)folder exceed allowed maximum!"
                        If error1.Length > m_Out(7).Anzahl / 8 Then
                            ergebnis = error1.Substring(0, CInt(m_Out(7).Anzahl / 8))
                            m_VDF.WriteArrayItemASCII(m_Out(7).GR, m_Out(7).PV, 0, ergebnis, m_Out(7).Anzahl / 8)
                        Else
                            m_VDF.WriteArrayItemASCII(m_Out(7).GR, m_Out(7).PV, 0, error1, m_Out(7).Anzahl / 8)
                        End If
                        m_VDF.WriteBitB(m_IN(1).GR, m_IN(1).PV, m_IN(1).Offset, 1, 0, 0) ' enable at the end
                        m_VDF.WriteBitB(m_Out(1).GR, m_Out(1).PV, m_Out(1).Offset, 1, 0, 0) ' enable at the end
                        m_VDF.WriteBitB(m_Out(6).GR, m_Out(6).PV, m_Out(6).Offset, 1, 1, 0) '  enable after first write to old position
                        GoTo weiterlesen
                    End If
                    ' loop2 serves as the dictionary key and, through doneno, as the log number,
                    ' so dic_files, dic_pfiles and maillog_<n>.txt all line up for Auswertung.
                    For loop2 = 0 To dic_pfiles.Count - 1
                        result = m_VDF.ReadBitB(m_IN(1).GR, m_IN(1).PV, m_IN(1).Offset, 1)
                        If result = 1 Then
                            fweiter = True
                        Else
                            fweiter = False
                            Exit For
                        End If
                        '  Activate VDF Output
                        m_VDF.WriteBitB(m_Out(1).GR, m_Out(1).PV, m_Out(1).Offset, 1, 1, 0)
                        m_VDF.WriteBitB(m_Out(2).GR, m_Out(2).PV, m_Out(2).Offset, 1, 0, 0)
                        m_VDF.WriteInt(m_Out(3).GR, m_Out(3).PV, allfiles, 0)
                        m_VDF.WriteInt(m_Out(4).GR, m_Out(4).PV, doneno, 0)
                        done = dic_files.Item(loop2)
                        If done.Length > m_Out(5).Anzahl / 8 Then    ''  Ausgabe
                            donet = done.Substring(0, CInt(m_Out(5).Anzahl / 8))
                            m_VDF.WriteArrayItemASCII(m_Out(5).GR, m_Out(5).PV, 0, donet, CInt(m_Out(5).Anzahl / 8))
                        Else
                            m_VDF.WriteArrayItemASCII(m_Out(5).GR, m_Out(5).PV, 0, done, CInt(m_Out(5).Anzahl / 8))
                        End If
                        attachment = dic_pfiles.Item(loop2)
                        dic_efiles(loop2) = attachment
                        mail = inhalt
                        mail = mail + " -t " + Chr(34) + NoQuotes(sendto) + Chr(34)
                        If cc = "" Then
                        Else
                            mail = mail + " -cc " + Chr(34) + NoQuotes(cc) + Chr(34)
                        End If
                        mail = mail + " -sub " + Chr(34) + NoQuotes(subject) + Chr(34)
                        mail = mail + " -M " + Chr(34) + NoQuotes(message) + Chr(34)
                        mail = mail + " -attach " + Chr(34) + attachment + Chr(34)
                        mail = mail + " -log " + m_folder + "\maillog_" + CStr(doneno) + ".txt"
                        Shell(m_folder + "mailsend.exe " + mail, 0, False, -1)  ' MAIL SEND
                        Thread.Sleep(delay)
                        ' Before this assignment doneno already equals loop2, since both start at
                        ' 0 and rise by one per file, so the log name built above is the same one
                        ' Auswertung reads.
                        doneno = loop2
                        ' Mode 3 passes donefolder as the send argument together with both
                        ' dictionaries; Auswertung then takes the path from dic_pfiles and the
                        ' name from dic_files. A success moves the file to Success, and a failure
                        ' only drops its key, leaving the file in its Error subfolder.
                        Auswertung(doneno, done, donefolder, dic_pfiles, 3, dic_files)
                        doneno = doneno + 1
                        m_VDF.WriteInt(m_Out(4).GR, m_Out(4).PV, doneno, 0)
                    Next

                    ' Removes the Error subfolders that are now empty; folders that still hold
                    ' failed files remain for the next resend.
                    For Each subid As String In IO.Directory.GetDirectories(donefolder & "\Error")
                        Dim fs As String()
                        fs = IO.Directory.GetFiles(subid)
                        If fs.Length = 0 Then CALROZO.DeleteFolder(subid)
                    Next
                    '  END OF MODE 3
                Case 4  ' FreeSendConfig mit Wiedervorlage und Timeout
                    ' Mode 4 resends the Error subfolder files like mode 3, but sends and waits
                    ' like mode 1 through MSGSend and MSGState, and writes the logs and moves the
                    ' files itself.
                    radic = sender
                    For Each subdir As String In IO.Directory.GetDirectories(donefolder & "\Error")
                        files = IO.Directory.GetFiles(subdir)
                        di = New IO.DirectoryInfo(subdir)
                        For loop1 = 0 To files.Length - 1
                            dic_pfiles(current) = files(loop1)
                            filess = di.GetFiles
                            dic_files(current) = filess(loop1).Name
                            current = current + 1
                        Next
                    Next
                    allfiles = dic_pfiles.Count
                    m_VDF.WriteInt(m_Out(3).GR, m_Out(3).PV, allfiles, 0)
                    If allfiles > max Then
                        fweiter = False
                        error1 = "Number of files in Error-(sub)folder exceed allowed maximum!"
                        If error1.Length > m_Out(7).Anzahl / 8 Then
                            ergebnis = error1.Substring(0, CInt(m_Out(7).Anzahl / 8))
                            m_VDF.WriteArrayItemASCII(m_Out(7).GR, m_Out(7).PV, 0, ergebnis, m_Out(7).Anzahl / 8)
                        Else
                            m_VDF.WriteArrayItemASCII(m_Out(7).GR, m_Out(7).PV, 0, error1, m_Out(7).Anzahl / 8)
                        End If
                        m_VDF.WriteBitB(m_IN(1).GR, m_IN(1).PV, m_IN(1).Offset, 1, 0, 0) ' enable at the end
                        m_VDF.WriteBitB(m_Out(1).GR, m_Out(1).PV, m_Out(1).Offset, 1, 0, 0) ' enable at the end
                        m_VDF.WriteBitB(m_Out(6).GR, m_Out(6).PV, m_Out(6).Offset, 1, 1, 0) '  enable after first write to old position
                        GoTo weiterlesen
                    End If
                    ' Same window as in mode 1: the timeout minus the delay, in ms.
                    rzeit = rzeiti - delay
                    For loop3 = 0 To dic_pfiles.Count - 1
                        result = m_VDF.ReadBitB(m_IN(1).GR, m_IN(1).PV, m_IN(1).Offset, 1)
                        If result = 1 Then
                            fweiter = True
                        Else
                            fweiter = False
                            Exit For
                        End If

                        m_VDF.WriteBitB(m_Out(1).GR, m_Out(1).PV, m_Out(1).Offset, 1, 1, 0)
                        m_VDF.WriteBitB(m_Out(2).GR, m_Out(2).PV, m_Out(2).Offset, 1, 0, 0)
                        m_VDF.WriteInt(m_Out(3).GR, m_Out(3).PV, allfiles, 0)
                        m_VDF.WriteInt(m_Out(4).GR, m_Out(4).PV, doneno, 0)
                        done = dic_files.Item(loop3)
                        If done.Length > m_Out(5).Anzahl / 8 Then    ''  Ausgabe
                            donet = done.Substring(0, CInt(m_Out(5).Anzahl / 8))
                            m_VDF.WriteArrayItemASCII(m_Out(5).GR, m_Out(5).PV, 0, donet, CInt(m_Out(5).Anzahl / 8))
                        Else
                            m_VDF.WriteArrayItemASCII(m_Out(5).GR, m_Out(5).PV, 0, done, CInt(m_Out(5).Anzahl / 8))
                        End If
                        attachment = dic_pfiles.Item(loop3)
                        dic_efiles(loop3) = attachment

                        If cc.Trim <> "" Then
                            matchi = CALROZO.MSGSend("EMAIL", radic, sendto + "|" + cc, subject + "|" + message + " @File=" + attachment)
                        Else
                            matchi = CALROZO.MSGSend("EMAIL", radic, sendto, subject + "|" + message + " @File=" + attachment)
                        End If
                        Thread.Sleep(delay)
                        Dim endzeit As Date = Date.Now
                        Dim ende As Date
                        ende = endzeit.AddMilliseconds(rzeit)
                        While Date.Now < ende
                            Select Case CALROZO.MSGState(matchi)
                                Case 0
                                    mymessage = Format(Now, "dd.MM.yyyy HH:mm:ss") + "--Status = " + CStr(CALROZO.MSGState(matchi)) + " -- Sending was not possible. "
                                    iserror = True
                                    Exit While
                                Case 1
                                    mymessage = Format(Now, "dd.MM.yyyy HH:mm:ss") + "--Sending was not performed before timeout expired. "
                                    iserror = True
                                Case 2
                                    mymessage = Format(Now, "dd.MM.yyyy HH:mm:ss") + "-- Sending was performed! "
                                    iserror = False
                                    Exit While
                                Case Else
                                    mymessage = Format(Now, "dd.MM.yyyy HH:mm:ss") + "--Status = " + CStr(CALROZO.MSGState(matchi)) + " -- Sending was not possible. "
                                    iserror = True
                                    Exit While
                            End Select
                        End While
                        ' doneno is set to the current key, so the failure branch removes this
                        ' entry from dic_pfiles and deletes maillog_<key>.txt.
                        doneno = loop3
                        If iserror = False Then
                            While True
                                Try
                                    If Not IO.Directory.Exists(donefolder + "\Success\" + Format(Now, "yyyy_MM_dd")) Then
                                        CALROZO.CreateFolder(donefolder + "\Success\" + Format(Now, "yyyy_MM_dd"))
                                        Thread.Sleep(100)
                                        If Not IO.Directory.Exists(donefolder + "\Logs\" + Format(Now, "yyyy_MM_dd")) Then
                                            CALROZO.CreateFolder(donefolder + "\Logs\" + Format(Now, "yyyy_MM_dd"))
                                            Thread.Sleep(100)
                                        End If
                                        CALROZO.WriteTextFile(donefolder + "\Logs\" + Format(Now, "yyyy_MM_dd") + "\success_log.txt", done + vbNewLine + mymessage + vbNewLine, 2, 1)
                                        Exit While
                                    Else
                                        If Not IO.Directory.Exists(donefolder + "\Logs\" + Format(Now, "yyyy_MM_dd")) Then
                                            CALROZO.CreateFolder(donefolder + "\Logs\" + Format(Now, "yyyy_MM_dd"))
                                            Thread.Sleep(100)
                                        End If
                                        CALROZO.WriteTextFile(donefolder + "\Logs\" + Format(Now, "yyyy_MM_dd") + "\success_log.txt", done + vbNewLine + mymessage + vbNewLine, 2, 1)
                                        Exit While
                                    End If

                                Catch ioException As IOException
                                    Thread.Sleep(100)
                                    p_ErrorString = ioException.ToString()
                                End Try
                            End While

                            ' A success moves the file out of its Error subfolder into the dated
                            ' Success folder, with the same timestamp prefix when the name is
                            ' already taken.
                            If IO.File.Exists(donefolder + "\Success\" + Format(Now, "yyyy_MM_dd") & "\" + done) Then
                                Try
                                    IO.File.Move(attachment, donefolder + "\Success\" + Format(Now, "yyyy_MM_dd") & "\" + Format(Now, "dd_MM_yyyy-HH_mm_ss") & "_" + done)
                                Catch ioException As IOException
                                    Thread.Sleep(100)
                                    p_ErrorString = ioException.ToString()
                                End Try
                            Else
                                Try
                                    IO.File.Move(attachment, donefolder + "\Success\" + Format(Now, "yyyy_MM_dd") & "\" + done)
                                Catch ioException As IOException
                                    Thread.Sleep(100)
                                    p_ErrorString = ioException.ToString()
                                End Try
                            End If
                        Else
                            Try
                                If Not IO.Directory.Exists(donefolder + "\Error\" + Format(Now, "yyyy_MM_dd")) Then
                                    CALROZO.CreateFolder(donefolder + "\Error\" + Format(Now, "yyyy_MM_dd"))
                                    Thread.Sleep(100)
                                    If Not IO.Directory.Exists(donefolder + "\Logs\" + Format(Now, "yyyy_MM_dd")) Then
                                        CALROZO.CreateFolder(donefolder + "\Logs\" + Format(Now, "yyyy_MM_dd"))
                                        Thread.Sleep(100)
                                    End If
                                    CALROZO.WriteTextFile(donefolder + "\Logs\" + Format(Now, "yyyy_MM_dd") + "\error_log.txt", done + vbNewLine + mymessage + vbNewLine, 2, 1)
                                Else
                                    If Not IO.Directory.Exists(donefolder + "\Logs\" + Format(Now, "yyyy_MM_dd")) Then
                                        CALROZO.CreateFolder(donefolder + "\Logs\" + Format(Now, "yyyy_MM_dd"))
                                        Thread.Sleep(100)
                                    End If
                                    CALROZO.WriteTextFile(donefolder + "\Logs\" + Format(Now, "yyyy_MM_dd") + "\error_log.txt", done + vbNewLine + mymessage + vbNewLine, 2, 1)
                                End If
                            Catch ioException As IOException
                                Thread.Sleep(100)
                            End Try
                            ' Within mode 4 this Select takes Case 4: the failed file is not moved
                            ' and stays in its Error subfolder, and only its key is dropped from
                            ' dic_pfiles.
                            Select Case modus '  Außerordentliche File moves
                                Case 1
                                    If IO.File.Exists(donefolder + "\Error\" + Format(Now, "yyyy_MM_dd") & "\" + done) Then
                                        Try
                                            IO.File.Move(attachment, donefolder + "\Error\" + Format(Now, "yyyy_MM_dd") & "\" + Format(Now, "dd_MM_yyyy-HH_mm_ss") & "_" + done)
                                        Catch ioException As IOException
                                            Thread.Sleep(100)
                                            p_ErrorString = ioException.ToString()
                                        End Try
                                    Else
                                        Try
                                            IO.File.Move(attachment, donefolder + "\Error\" + Format(Now, "yyyy_MM_dd") & "\" + done)
                                        Catch ioException As IOException
                                            Thread.Sleep(100)
                                            p_ErrorString = ioException.ToString()
                                        End Try
                                    End If
                                Case 4
                                    dic_pfiles.Remove(doneno)
                                Case Else
                            End Select
                            m_VDF.WriteBitB(m_Out(6).GR, m_Out(6).PV, m_Out(6).Offset, 1, 1, 0)  ' Error Bit does not show, only error
                            failed = failed + 1
                            m_VDF.WriteInt(m_Out(8).GR, m_Out(8).PV, failed, 0) ' Grund: Es passieren genügend viele verschiedene Fehler, um auf 1 zu kommen --> intern!!
                            error1 = mymessage
                            iserror = False
                            If error1.Length > m_Out(7).Anzahl / 8 Then
                                ergebnis = error1.Substring(0, CInt(m_Out(7).Anzahl / 8))
                                m_VDF.WriteArrayItemASCII(m_Out(7).GR, m_Out(7).PV, 0, ergebnis, m_Out(7).Anzahl / 8)
                            Else
                                m_VDF.WriteArrayItemASCII(m_Out(7).GR, m_Out(7).PV, 0, error1, m_Out(7).Anzahl / 8)
                            End If
                            While True
                                Try
                                    CALROZO.DeleteFile(CStr(m_folder + "\maillog_" + CStr(doneno) + ".txt"))
                                    Exit While
                                Catch ex As Exception
                                    Thread.Sleep(100)
                                    p_ErrorString = ex.ToString()
                                End Try
                            End While
                        End If
                        doneno = doneno + 1
                        m_VDF.WriteInt(m_Out(4).GR, m_Out(4).PV, doneno, 0)
                    Next

                    ' As in mode 3, removes the Error subfolders that no longer hold any file.
                    For Each subid As String In IO.Directory.GetDirectories(donefolder & "\Error")
                        Dim fs As String()
                        fs = IO.Directory.GetFiles(subid)
                        If fs.Length = 0 Then CALROZO.DeleteFolder(subid)
                    Next
            End Select  ' End of select modus

            If m_VDF.ReadBitB(m_IN(1).GR, m_IN(1).PV, m_IN(1).Offset, 1) = 1 Then
                fweiter = True
            Else
                fweiter = False
            End If
            m_VDF.WriteBitB(m_IN(1).GR, m_IN(1).PV, m_IN(1).Offset, 1, 0, 0) ' enable at the end
            m_VDF.WriteBitB(m_Out(1).GR, m_Out(1).PV, m_Out(1).Offset, 1, 0, 0) ' enable at the end
            ' The done bit m_Out(2) is set last, after the start bit and m_Out(1) are cleared. A
            ' mode value other than 0, 1, 3 or 4 reaches this point directly, with nothing sent.
            m_VDF.WriteBitB(m_Out(2).GR, m_Out(2).PV, m_Out(2).Offset, 1, 1, 0)
        Catch ex As Exception
            ' Any exception not handled inside the modes ends the run here. The full text goes to
            ' p_ErrorString, the message (cut to the output length) to m_Out(7), and the same
            ' three bits are written as on the early exits; m_Out(2) is not set. The empty inner
            ' Catch swallows a failure of these writes, so FB_Execute does not throw.
            p_ErrorString = ex.ToString()

            Try
                Dim fehlertext As String = ex.Message
                If fehlertext.Length > m_Out(7).Anzahl / 8 Then fehlertext = fehlertext.Substring(0, CInt(m_Out(7).Anzahl / 8))
                m_VDF.WriteArrayItemASCII(m_Out(7).GR, m_Out(7).PV, 0, fehlertext, m_Out(7).Anzahl / 8)
                m_VDF.WriteBitB(m_IN(1).GR, m_IN(1).PV, m_IN(1).Offset, 1, 0, 0) ' enable at the end
                m_VDF.WriteBitB(m_Out(1).GR, m_Out(1).PV, m_Out(1).Offset, 1, 0, 0) ' enable at the end
                m_VDF.WriteBitB(m_Out(6).GR, m_Out(6).PV, m_Out(6).Offset, 1, 1, 0)
            Catch
            End Try
        End Try
' Common exit for the idle case and for every early error exit.
weiterlesen:
    End Function

    ' Removes double quotes and trailing backslashes so that a value cannot leave its quoted argument of the mailer command line
    Private Function NoQuotes(ByVal value As String) As String
        ' Null or empty input is returned unchanged. Otherwise quotes are removed anywhere in the
        ' value, and backslashes only at its end, so a"b\ becomes ab.
        If String.IsNullOrEmpty(value) Then Return value
        Return value.Replace(Chr(34), "").TrimEnd("\"c)
    End Function

    ''' <summary>
    ''' Judges one mail sent by the external mailer from its log maillog_&lt;Ausw_no&gt;.txt in the
    ''' GetFolder(1) folder. Mode 0 builds the attachment path from send and the name in dict; mode
    ''' 3 takes the path from dict and the name from dict2. A log containing successfully counts as
    ''' success: a success log line, a move to the dated Success folder, and the key removed from
    ''' dict. Anything else counts as failure, with an error log line, an error bit, a higher
    ''' m_Out(8) count and an error text. The log is then deleted, and dict is returned after being
    ''' changed in place.
    ''' </summary>
    Private Function Auswertung(ByVal Ausw_no As Integer, ByVal datei As String, ByVal send As String, ByVal dict As Dictionary(Of Integer, String), ByVal Mode As Integer, Optional ByVal dict2 As Dictionary(Of Integer, String) = Nothing) As Dictionary(Of Integer, String)  ' Auswertung Process
        Dim gofilename As String
        Dim donet As String
        Dim ivLogText As String
        Dim saveit As String
        Dim gofolder As String = ""
        Dim godonefolder As String = ""
        Dim folder As String = CALROZO.GetFolder(1)
        Dim i As Integer
        Dim no As Object
        Dim gofile As Object
        Dim fweiter As Object
        Dim rmessage As Object
        ' Success, Error and No Response Filter pattern
        Dim success As Object = "successfully"
        Dim failure2 As Object = "!Err=2"
        Dim fLogin2 As Object = "LOGIN"
        Dim ffile As Object = "FILE"
        Dim fileerror As Object = "!Err="
        Dim rs As New System.Text.RegularExpressions.Regex(CType(success, String), RegexOptions.IgnoreCase)
        Dim rf2 As New System.Text.RegularExpressions.Regex(CType(failure2, String), RegexOptions.IgnoreCase)
        Dim rfLogin2 As New System.Text.RegularExpressions.Regex(CType(fLogin2, String), RegexOptions.IgnoreCase)
        Dim rffile As New System.Text.RegularExpressions.Regex(CType(ffile, String), RegexOptions.IgnoreCase)
        Dim rfileerror As New System.Text.RegularExpressions.Regex(CType(fileerror, String), RegexOptions.IgnoreCase)
        Dim mers As System.Text.RegularExpressions.Match
        Dim merf2 As System.Text.RegularExpressions.Match
        Dim merfLogin2 As System.Text.RegularExpressions.Match
        Dim merffile As System.Text.RegularExpressions.Match
        Dim merferror As System.Text.RegularExpressions.Match
        ' Starts from the count last written to m_Out(8), so errors counted here add to those
        ' counted by FB_Execute.
        Dim failure As Integer = m_VDF.ReadInt(m_Out(8).GR, m_Out(8).PV)
        Dim matchfile As String = ""
        Dim rmode As Integer = Mode
        Dim outex As String = ""
        Dim maxtime As Integer
        Dim maxtimebk As Integer
        Dim dif As Integer
        Dim ende As Date
        Dim endzeit As Date
        ' Rereads the delay, the timeout and the sent folder with the same Konstante-or-m_VDF rule
        ' as FB_Execute, so both use the same values as long as the inputs do not change during a
        ' run.
        If Not m_IN(3).Konstante Is Nothing AndAlso m_IN(3).Konstante.Length > 0 Then
            maxtimebk = CInt(m_IN(3).Konstante) * 100
        Else
            maxtimebk = m_VDF.ReadInt(m_IN(3).GR, m_IN(3).PV) * 100
        End If
        If Not m_IN(12).Konstante Is Nothing AndAlso m_IN(12).Konstante.Length > 0 Then
            maxtime = CInt(m_IN(12).Konstante) * 100
        Else
            maxtime = m_VDF.ReadInt(m_IN(12).GR, m_IN(12).PV) * 100
        End If
        If Not m_IN(5).Konstante Is Nothing AndAlso m_IN(5).Konstante.Length > 0 Then
            godonefolder = m_IN(5).Konstante.Trim
        Else
            godonefolder = m_VDF.ReadArrayItemASCII(m_IN(5).GR, m_IN(5).PV, 0, CInt(m_IN(5).Anzahl / 8)).Trim
        End If
        ' dif is the log polling window, the timeout minus the delay in ms, for example 3000 - 500
        ' = 2500; FB_Execute has already slept for the delay before calling.
        dif = maxtime - maxtimebk
        Try
            ' dict.Item throws a KeyNotFoundException when no entry exists for the number; the
            ' outer Catch then records it, and the file and its log stay as they are.
            Select Case Mode
                Case 0
                    no = Ausw_no
                    gofolder = send
                    gofilename = dict.Item(CInt(no))
                    gofile = gofolder + "\" + gofilename   ' MODE UNTERSCHEIDUNG sonst immer Send-Folder
                Case 3
                    no = Ausw_no
                    gofilename = dict2.Item(CInt(no))
                    gofile = dict.Item(CInt(no))
                Case Else
                    no = Ausw_no
                    gofilename = dict.Item(CInt(no))
                    gofile = gofolder + "\" + gofilename   ' MODE UNTERSCHEIDUNG sonst immer Send-Folder
            End Select
            ' If the start bit was cleared in the meantime, the method returns before reading the
            ' log and leaves the file and its maillog_ file in place; the next run deletes such
            ' stale logs when it starts.
            If m_VDF.ReadBitB(m_IN(1).GR, m_IN(1).PV, m_IN(1).Offset, 1) = 1 Then
                fweiter = True
            Else
                fweiter = False
                Return dict
            End If
            If gofilename.Length > m_Out(5).Anzahl / 8 Then    ''  Ausgabe
                donet = gofilename.Substring(0, CInt(m_Out(5).Anzahl / 8))
                m_VDF.WriteArrayItemASCII(m_Out(5).GR, m_Out(5).PV, 0, donet, CInt(m_Out(5).Anzahl / 8))
            Else
                m_VDF.WriteArrayItemASCII(m_Out(5).GR, m_Out(5).PV, 0, gofilename, CInt(m_Out(5).Anzahl / 8))
            End If
            endzeit = Date.Now
            ende = endzeit.AddMilliseconds(dif)
            ' Polls the log until the window ends. A text without !Err= ends the wait and is kept
            ' as the verdict. A text with !Err= is replaced by a timeout message and polling goes
            ' on. An IOException, for instance while the mailer still holds the file, waits 1 s
            ' and retries. If no read succeeds, matchfile stays empty and the mail counts as
            ' failed.
            While Date.Now < ende
                Try
                    matchfile = CALROZO.LoadTextFile(CStr(folder & "\maillog_" & no & ".txt"), 0)
                    merferror = rfileerror.Match(matchfile)
                    If merferror.Success Then
                        matchfile = Format(Now, "dd-MMM-yyyy HH:mm:ss") + "  " + gofilename + "  " + "--- error --- mail could not be sent before timeout --- attachment could be locked or timeout was too short!"
                    Else
                        Exit While
                    End If
                Catch ex As IOException
                    Thread.Sleep(1000)
                    p_ErrorString = ex.ToString()
                End Try
            End While
            ' Success only when the final text contains successfully, in any letter case; the
            ' timeout message never does unless the file name itself contains that word.
            mers = rs.Match(matchfile)
            If mers.Success Then
                While True
                    Try
                        If Not IO.Directory.Exists(godonefolder + "\Success\" + Format(Now, "yyyy_MM_dd")) Then
                            CALROZO.CreateFolder(godonefolder + "\Success\" + Format(Now, "yyyy_MM_dd"))
                            Thread.Sleep(100)
                            If Not IO.Directory.Exists(godonefolder + "\Logs\" + Format(Now, "yyyy_MM_dd")) Then
                                CALROZO.CreateFolder(godonefolder + "\Logs\" + Format(Now, "yyyy_MM_dd"))
                                Thread.Sleep(100)
                            End If
                            CALROZO.WriteTextFile(godonefolder + "\Logs\" + Format(Now, "yyyy_MM_dd") + "\success_log.txt", gofilename + vbNewLine + matchfile + vbNewLine, 2, 1)
                            Exit While
                        Else
                            If Not IO.Directory.Exists(godonefolder + "\Logs\" + Format(Now, "yyyy_MM_dd")) Then
                                CALROZO.CreateFolder(godonefolder + "\Logs\" + Format(Now, "yyyy_MM_dd"))
                                Thread.Sleep(100)
                            End If
                            CALROZO.WriteTextFile(godonefolder + "\Logs\" + Format(Now, "yyyy_MM_dd") + "\success_log.txt", gofilename + vbNewLine + matchfile + vbNewLine, 2, 1)
                            Exit While
                        End If

                    Catch ex As IOException
                        Thread.Sleep(100)
                        p_ErrorString = ex.ToString()
                    End Try
                End While
                ' When the name is already taken in the day folder, the moved file gets a
                ' dd_MM_yyyy-HH_mm_ss_ prefix; a failed move leaves the key in dict and the file
                ' where it was.
                If IO.File.Exists(godonefolder + "\Success\" + Format(Now, "yyyy_MM_dd") & "\" + gofilename) Then
                    Try
                        IO.File.Move(CStr(gofile), godonefolder + "\Success\" + Format(Now, "yyyy_MM_dd") & "\" + Format(Now, "dd_MM_yyyy-HH_mm_ss") & "_" + gofilename)
                        dict.Remove(CInt(no))  ' If Move is pass off good, Key will be removed
                        GoTo loeschen
                    Catch ioException As IOException
                        Thread.Sleep(100)
                        p_ErrorString = ioException.ToString()
                    End Try
                Else
                    Try
                        IO.File.Move(CStr(gofile), godonefolder + "\Success\" + Format(Now, "yyyy_MM_dd") & "\" + gofilename)
                        dict.Remove(CInt(no))  ' If Move is pass off good, Key will be removed
                    Catch ioException As IOException
                        Thread.Sleep(100)
                        p_ErrorString = ioException.ToString()
                    End Try
                End If
            Else
                ' The error log line is written once; an IOException is swallowed after a 100 ms
                ' pause, without retry.
                Try
                    If Not IO.Directory.Exists(godonefolder & "\Error\" + Format(Now, "yyyy_MM_dd")) Then
                        CALROZO.CreateFolder(godonefolder & "\Error\" + Format(Now, "yyyy_MM_dd"))
                        Thread.Sleep(100)
                        If Not IO.Directory.Exists(godonefolder + "\Logs\" + Format(Now, "yyyy_MM_dd")) Then
                            CALROZO.CreateFolder(godonefolder + "\Logs\" + Format(Now, "yyyy_MM_dd"))
                            Thread.Sleep(100)
                        End If
                        CALROZO.WriteTextFile(godonefolder + "\Logs\" + Format(Now, "yyyy_MM_dd") + "\error_log.txt", gofilename + vbNewLine + matchfile + vbNewLine, 2, 1)
                    Else
                        If Not IO.Directory.Exists(godonefolder + "\Logs\" + Format(Now, "yyyy_MM_dd")) Then
                            CALROZO.CreateFolder(godonefolder + "\Logs\" + Format(Now, "yyyy_MM_dd"))
                            Thread.Sleep(100)
                        End If
                        CALROZO.WriteTextFile(godonefolder + "\Logs\" + Format(Now, "yyyy_MM_dd") + "\error_log.txt", gofilename + vbNewLine + matchfile + vbNewLine, 2, 1)
                    End If
                Catch ioException As IOException
                    Thread.Sleep(100)
                End Try


                ' Mode 0 moves the failed attachment from the send folder into the dated Error
                ' folder, adding a timestamp prefix when the name is taken, and drops the key only
                ' if the move succeeds. Mode 3 leaves the file in its Error subfolder and only
                ' drops the key; any other mode does neither.
                Select Case Mode
                    Case 0
                        If IO.File.Exists(godonefolder & "\Error\" + Format(Now, "yyyy_MM_dd") & "\" + gofilename) Then
                            Try
                                IO.File.Move(CStr(gofile), godonefolder & "\Error\" + Format(Now, "yyyy_MM_dd") & "\" + Format(Now, "dd_MM_yyyy-HH_mm_ss") & "_" + gofilename)
                                dict.Remove(CInt(no))
                            Catch ioException As IOException
                                Thread.Sleep(100)
                                p_ErrorString = ioException.ToString()
                            End Try
                        Else
                            Try
                                IO.File.Move(CStr(gofile), godonefolder & "\Error\" + Format(Now, "yyyy_MM_dd") & "\" + gofilename)
                                dict.Remove(CInt(no))
                            Catch ioException As IOException
                                Thread.Sleep(100)
                                p_ErrorString = ioException.ToString()
                                p_ErrorString = ioException.ToString()
                            End Try
                        End If
                    Case 3  ' Außerordentliche File moves
                        dict.Remove(CInt(no))
                    Case Else
                End Select

                m_VDF.WriteBitB(m_Out(6).GR, m_Out(6).PV, m_Out(6).Offset, 1, 1, 0)  '  enable after first write to old position
                failure = failure + 1
                m_VDF.WriteInt(m_Out(8).GR, m_Out(8).PV, failure, 0)
                ' The error text starts as the raw log content and is then replaced by each later
                ' check that matches, so the last match wins: !Err=2 first, then LOGIN, then FILE,
                ' then the exact text error no response.
                ivLogText = matchfile
                merf2 = rf2.Match(matchfile)
                If merf2.Success Then
                    ivLogText = "No maillog was created. Mailing was not performed properly or the previous mail took to long. Check input parameter."
                End If
                merfLogin2 = rfLogin2.Match(matchfile)
                If merfLogin2.Success Then
                    ' For a LOGIN failure, every CR, LF and space becomes one space, which
                    ' flattens the log into one line before the prefix is added. LOGIN failed
                    ' followed by CR LF and bad becomes LOGIN failed, two spaces, bad.
                    For i = 1 To matchfile.Length
                        If Asc(matchfile.Substring(i - 1, 1)) = 10 Or Asc(matchfile.Substring(i - 1, 1)) = 13 Or matchfile.Substring(i - 1, 1) = " " Then
                            outex = outex + " "
                        Else
                            outex = outex + matchfile.Substring(i - 1, 1)
                        End If
                    Next
                    matchfile = outex
                    ivLogText = "Login error.  " + matchfile
                End If
                ' When the LOGIN branch applied, this check runs on the flattened text, and a
                ' match here replaces the login message.
                merffile = rffile.Match(matchfile)
                If merffile.Success Then
                    ivLogText = gofilename & " -- File error. Check attachement. Big file size requires delay and/or higher timeout time. Also check if any FB related (llog-)file is currently opened."
                End If
                If matchfile = "error no response" Then
                    ivLogText = "Application error. No response after timeout timer expired."
                End If
                rmessage = False
                ' Cut to the Anzahl / 8 characters that m_Out(7) can hold, as in FB_Execute.
                If ivLogText.Length > m_Out(7).Anzahl / 8 Then

                    saveit = ivLogText.Substring(0, CInt(m_Out(7).Anzahl / 8))
                    m_VDF.WriteArrayItemASCII(m_Out(7).GR, m_Out(7).PV, 0, saveit, CInt(m_Out(7).Anzahl / 8))
                Else
                    m_VDF.WriteArrayItemASCII(m_Out(7).GR, m_Out(7).PV, 0, ivLogText, CInt(m_Out(7).Anzahl / 8))
                End If
            End If
' Both success and failure end here. The log is deleted with a retry every 100 ms until DeleteFile
' stops throwing, so a later mail with the same number cannot read an old verdict.
loeschen:
            While True
                Try
                    CALROZO.DeleteFile(CStr(folder & "\maillog_" & no & ".txt"))
                    Exit While
                Catch ex As Exception
                    Thread.Sleep(100)
                    p_ErrorString = ex.ToString()
                End Try
            End While
            gofilename = ""
            Thread.Sleep(100)
        Catch ex1 As Exception
            Thread.Sleep(100)
            p_ErrorString = ex1.ToString()
        End Try
        Return dict
    End Function
#End Region

    ''' <summary>
    ''' This overload has an empty body and returns 0; the parameterless FB_Execute does the work,
    ''' using the slots stored by FB_Init.
    ''' </summary>
    Public Function FB_Execute(ByRef IN_P() As FB_Interfaces.Lannetec.IFB.PV_Struct, ByRef Out_P() As FB_Interfaces.Lannetec.IFB.PV_Struct, ByRef Fehlerstring As String) As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Execute
    End Function


    ''' <summary>
    ''' Returns fixed identification text; FB_Copyright, FB_Version and FB_DateCreated below do the
    ''' same for their own values.
    ''' </summary>
    Public ReadOnly Property FB_Vendor As String Implements FB_Interfaces.Lannetec.IFB.FB_Vendor
        Get
            Return "Alex Muster"
        End Get
    End Property

    Public ReadOnly Property FB_Copyright As String Implements FB_Interfaces.Lannetec.IFB.FB_Copyright
        Get
            Return "(c) 2021 Sample GmbH. www.sample.example"
        End Get
    End Property

    Public ReadOnly Property FB_Version As String Implements FB_Interfaces.Lannetec.IFB.FB_Version
        Get
            Return "1.0.1.3"
        End Get
    End Property

    Public ReadOnly Property FB_DateCreated As String Implements FB_Interfaces.Lannetec.IFB.FB_DateCreated
        Get
            Return "2021.8.30"
        End Get
    End Property

    Public ReadOnly Property FB_IsLicensed As Integer Implements FB_Interfaces.Lannetec.IFB.FB_IsLicensed
        Get
            ' FB_IsLicensed always reports 1.
            Return 1
        End Get
    End Property

    ' --- Document trough a Function because of Compatility with VB6 ---
    ' CRC purpose: make sure that the document is 100% the same as from the FB developer
    Public Function FB_CRC(t As String) As String Implements FB_Interfaces.Lannetec.IFB.FB_CRC
        ' Empty input gives an empty string. Otherwise the Asc codes of all characters are summed,
        ' and the square root, rounded by CInt, is returned as text. For AB, 65 + 66 = 131, and
        ' the square root 11.45 rounds to 11. Reordered characters give the same result, since
        ' only the sum counts.
        If t.Length = 0 Then Return ""
        Dim myCRC As Integer
        For i = 0 To t.Length - 1
            myCRC = myCRC + Asc(t.Substring(i, 1))
        Next
        myCRC = CInt(Math.Sqrt(CDbl(myCRC)))
        Return (myCRC.ToString)
    End Function

#Region "Runtime Infos"
    Public ReadOnly Property FB_RunningTime As Long Implements FB_Interfaces.Lannetec.IFB.FB_RunningTime
        Get
            Return m_FB_RunningTime
        End Get
    End Property
#End Region

#Region "Property IN_Parameter_Type"
    Public ReadOnly Property IN_Parameter_Type(Index As Integer) As String Implements FB_Interfaces.Lannetec.IFB.IN_Parameter_Type
        Get
            ' Index n describes slot m_IN(n + 1). Index 0 is the start bit read from m_IN(1), 1
            ' and 2 are the mode and the delay, 3 to 9 are the seven text inputs read as
            ' characters, and 10 and 11 are the file limit and the timeout. Any other index
            ' reports INT.
            Select Case Index
                Case 0 : Return "BIT"
                Case 1 : Return "INT"
                Case 2 : Return "INT"
                Case 3, 4, 5, 6, 7, 8, 9 : Return "Array of INT"
                Case 10, 11 : Return "INT"
                Case Else
                    Return "INT"
            End Select
        End Get
    End Property
#End Region

#Region "Property IN_Parameter_Optional"
    ' Mir ist es egal, ob und wie der IEC-Editor es anzeigt, wie es halt in VB6 und mit dem alten IEC-Editor der FB-Entwicklung bedient wurde. 
    ' Das ist immer kompatibel. Nun aber ist hier ein Wert weniger. 1 Wert hineingenommen. ...Eine Entwicklungsserie war es da.  
    Public ReadOnly Property IN_Parameter_Optional(Index As Integer) As Integer Implements FB_Interfaces.Lannetec.IFB.IN_Parameter_Optional
        Get
            ' Returns 2 for the start, send folder, sent folder, sender address and recipient
            ' indexes from IN_Parameter_Description, and 0 for every other index.
            Select Case Index
                Case 0, 3, 4, 5, 8 : Return 2
                Case Else
                    Return 0
            End Select
        End Get
    End Property
#End Region

#Region "Property IN_Parameter_Description"
    Public ReadOnly Property IN_Parameter_Description(Index As Integer) As String Implements FB_Interfaces.Lannetec.IFB.IN_Parameter_Description
        Get
            Select Case Index
                ' Index -1 gives the category name. CategorieType.data_management has the value 2,
                ' and Categories(2) is data_management, so the enum and the array must keep the
                ' same order.
                Case -1 : Return Categories(CategorieType.data_management)
                Case 0 : Return "start"
                Case 1 : Return "operating mode"
                Case 2 : Return "delay timer 0,1s"
                Case 3 : Return "send folder"
                Case 4 : Return "sent folder"
                Case 5 : Return "sender adress"
                Case 6 : Return "subject line"
                Case 7 : Return "mail message"
                Case 8 : Return "recipient"
                Case 9 : Return "cc-recipient"
                Case 10 : Return "max files"
                Case 11 : Return "timeout timer 0,1s"
                Case Else : Return "Value"
            End Select
        End Get
    End Property
#End Region

#Region "Property IN_Parameter_Length"
    ''' <summary>
    ''' Twelve inputs, matching description indexes 0 to 11 and slots m_IN(1) to m_IN(12).
    ''' </summary>
    Dim m_IN_Parameter_Length As Integer = 12
    Public ReadOnly Property IN_Parameter_Length() As Integer Implements FB_Interfaces.Lannetec.IFB.IN_Parameter_Length
        Get
            Return m_IN_Parameter_Length
        End Get
    End Property
#End Region
#Region "Property IN_Parameter_IN_Out"
    Private Enum CategorieType As Integer
        none = 0
        logic
        data_management
        math_functions
        converter
        impulse_signal_gen
        management_ratios
        timer
        controlling
        handling_input_ass
    End Enum

    ''' <summary>
    ''' Indexed by CategorieType values, so each entry must stay at the position of the enum member
    ''' with the same name.
    ''' </summary>
    Dim Categories() As String = {"none", "logic", "data_management", "math_functions", "converter", "impulse_signal_gen", "management_ratios", "timer", "controlling", "handling_input_ass"}
#End Region

#Region "Property Out_Parameter_Type"
    Public ReadOnly Property Out_Parameter_Type(Index As Integer) As String Implements FB_Interfaces.Lannetec.IFB.Out_Parameter_Type
        Get
            ' Index n describes m_Out(n + 1). The bits at 0, 1 and 5 are m_Out(1), m_Out(2) and
            ' m_Out(6); the INTs at 2, 3 and 7 are the counters in m_Out(3), m_Out(4) and
            ' m_Out(8); and 4 and 6 are the texts in m_Out(5) and m_Out(7). Any index beyond 7
            ' reports DINT.
            Select Case Index
                Case 0, 1, 5 : Return "BIT"
                Case 2, 3, 7 : Return "INT"
                Case 4, 6 : Return "Array of INT"
                Case Else
                    Return "DINT"
            End Select
        End Get
    End Property
#End Region

#Region "Property Out_Parameter_Description"
    Public ReadOnly Property Out_Parameter_Description(Index As Integer) As String Implements FB_Interfaces.Lannetec.IFB.Out_Parameter_Description
        Get
            ' state is the bit that is set while a run is in progress and cleared at its end. done
            ' is set only when a run finishes without an early exit. error is set on any failure
            ' and cleared at the start of each run that gets past the checks.
            Select Case Index
                Case 0 : Return "state"
                Case 1 : Return "done"
                Case 2 : Return "no. of files"
                Case 3 : Return "current no."
                Case 4 : Return "current file"
                Case 5 : Return "error"
                Case 6 : Return "error code"
                Case 7 : Return "no. of errors"
                Case Else : Return ""
            End Select
        End Get
    End Property
#End Region
#Region "Property OUT_Parameter_Optional"
    ' Mir ist es egal, ob und wie der IEC-Editor es anzeigt, wie es halt in VB6 und mit dem alten IEC-Editor der FB-Entwicklung bedient wurde. 
    ' Das ist immer kompatibel. Nun aber ist hier ein Wert weniger. 1 Wert hineingenommen. ...Eine Entwicklungsserie war es da.  
    Public ReadOnly Property OUT_Parameter_Optional(Index As Integer) As Integer Implements FB_Interfaces.Lannetec.IFB.OUT_Parameter_Optional
        Get
            ' Both branches return 0, so every output index reports 0.
            Select Case Index
                Case 0, 1, 2, 3, 4, 5, 6, 7
                    Return 0
                Case Else
                    Return 0
            End Select
        End Get
    End Property
#End Region

#Region "Property Out_Parameter_Length"
    ''' <summary>
    ''' Eight outputs, matching description indexes 0 to 7 and slots m_OUT(1) to m_Out(8).
    ''' </summary>
    Dim m_Out_Parameter_Length As Integer = 8
    Public ReadOnly Property Out_Parameter_Length() As Integer Implements FB_Interfaces.Lannetec.IFB.Out_Parameter_Length
        Get
            Return m_Out_Parameter_Length
        End Get
    End Property
#End Region

#Region ".NET Properties and Standart Functions and ENUMs"
    ' Einstellung für die aktive Bedingung in der FB_Roles.dll  oder .exe. / Zustellung der aktiven Bedingung, die in FB_Roles eingestellt wurde.
    Public Property FB_Condition As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Condition
        Get
            Return m_Condition
        End Get
        Set(Value As Integer)
            m_Condition = Value
        End Set
    End Property

    ''' <summary>
    ''' The values jump from 14 to 30; FB_ConditionMust returns FB_Sekuendlich, which has the value
    ''' 3.
    ''' </summary>
    Private Enum Conditions
        FB_No_condition = 0
        FB_Zyklisch = 1
        FB_VDF_BEDINGUNG = 2
        FB_Sekuendlich = 3    ' Gemeint ist der Sekundenimpuls aus den Bausteinen (seit 2019/I testen)
        FB_Sekuendlich_10 = 4
        FB_Minütlich = 5      ' Gemeint ist der Minutenimpuls aus den Bausteinen (seit 2019/I testen)
        FB_Minütlich_5 = 6
        FB_Minütlich_10 = 7
        FB_Minütlich_15 = 8
        FB_Stündlich = 9
        FB_Tageswechsel = 10
        FB_TagesAbschluss = 11
        FB_Wochenwechsel = 12
        FB_Monatswechsel = 13
        FB_Jahreswechsel = 14
        FB_Bildwechsel = 30
        FB_Startabgeschlossen = 31
        FB_Beenden = 32
        FB_FehlerCALROZO = 33
        FB_Feldeingabe = 34
        FB_LayerÄnderung = 35
        FB_LAST = 36
    End Enum ' Eine Bedingung muss nein sein, die  restlichen sind freigestellt, 1 oder mehrere Bedingungen sind möglich. 

    ' FB_Condition muss immer eine Bedingung anzeigen, die in FB_Roles angewählt wurde. 
    ' Wird die Bedingung in FB_Roles angewählt und ist in FB_ConditionMust nicht vorhanden, wird beim Init als Bedingung FB_No_COndition in FB_Condition übergeben
    ' Die Bedingung in ConditionMust kann 0, 1-n Bedingungen enthalten
    ' Wird hier FB_No_Condition angegeben, muss im Array keine Bedingung enthalten sein. Es wird anschließend als Bedingung FB_No_Condition übergeben
    Public ReadOnly Property FB_ConditionMust As Integer Implements FB_Interfaces.Lannetec.IFB.FB_ConditionMust
        Get
            Return Conditions.FB_Sekuendlich
        End Get
    End Property

    Public Property FB_LanguageID As Integer Implements FB_Interfaces.Lannetec.IFB.FB_LanguageID
        Get
            Return m_LanguageID
        End Get
        Set(Value As Integer)
            m_LanguageID = Value
        End Set
    End Property

    Public ReadOnly Property FB_Description As String Implements FB_Interfaces.Lannetec.IFB.FB_Description
        Get
            ' Short description available for various languages
            Select Case m_LanguageID
                Case 0
                    Return ("Dateien - Versender")
                Case 1
                    Return ("File sender")
                Case Else
                    Return ("File sender")
            End Select
        End Get
    End Property

    ' FB_Name is the unique Kennung for the FB. In the Data Type User is visible. In VB6 we find this in Property Name()
    Dim m_Name As String = "CALLARO FB File Send"

    Public Property FB_Name As String Implements FB_Interfaces.Lannetec.IFB.FB_Name
        Get
            Return m_Name
        End Get
        Set(Value As String)
            m_Name = Value
        End Set
    End Property


    ' sets or gets the internal Number of the block
    Public Property FB_NR As Integer Implements FB_Interfaces.Lannetec.IFB.FB_NR
        Get
            Return m_FB_NR
        End Get
        Set(Value As Integer)
            m_FB_NR = Value
        End Set
    End Property

    'sets or gets the global timeout. In VB6 this correspondent to the property TIMEOUT
    Public Property FB_Timeout As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Timeout
        Get
            Return m_Timeout
        End Get
        Set(Value As Integer)
            m_Timeout = Value
        End Set
    End Property

    ' define, if block is availible on windows CE devices
    Public ReadOnly Property FB_Available_in_CE As Boolean Implements FB_Interfaces.Lannetec.IFB.FB_Available_in_CE
        Get
            Return False
        End Get
    End Property
    'define, if the block is compatible to the Win32-Plattform platform of .NET
    Public ReadOnly Property FB_Available_in_Win32() As Boolean Implements FB_Interfaces.Lannetec.IFB.FB_Available_in_Win32
        Get
            Return True
        End Get
    End Property
    ' define if the block is compatible with the 64bit plattform
    Public ReadOnly Property FB_64BitNeeded() As Boolean Implements FB_Interfaces.Lannetec.IFB.FB_64BitNeeded
        Get
            Return False
        End Get
    End Property

    'define, if the block has its own GUI
    Public ReadOnly Property FB_GUI As Boolean Implements FB_Interfaces.Lannetec.IFB.FB_GUI
        Get
            Return False
        End Get
    End Property

    Dim m_MainForm As Object
    ''' <summary>
    ''' The Form argument is ignored; the getter always returns the last object passed to the
    ''' setter, and Nothing until then.
    ''' </summary>
    Public Property FB_MainForm(Form) As Object Implements FB_Interfaces.Lannetec.IFB.FB_MainForm
        Get
            Return m_MainForm
        End Get
        Set(Value As Object)
            m_MainForm = Value
        End Set
    End Property

#End Region

    ''' <summary>
    ''' Must be set before FB_Execute runs. If m_VDF is Nothing, the first start-bit read throws,
    ''' the outer Catch records the exception, and the Catch's own writes fail silently.
    ''' </summary>
    Public Property VDF As FB_Interfaces.Lannetec.IVDF Implements FB_Interfaces.Lannetec.IFB.VDF
        Get
            Return m_VDF
        End Get
        Set(Value As FB_Interfaces.Lannetec.IVDF)
            m_VDF = Value
        End Set
    End Property

    ''' <summary>
    ''' FB_Execute calls CALROZO.GetFolder before reading any input, so this must also be set before
    ''' the first run; the mail modes and Auswertung depend on it for file, folder and message
    ''' operations.
    ''' </summary>
    Public Property CALROZO As FB_Interfaces.Lannetec.IVOK Implements FB_Interfaces.Lannetec.IFB.CALROZO
        Get
            Return m_CALROZO
        End Get
        Set(Value As FB_Interfaces.Lannetec.IVOK)
            m_CALROZO = Value
        End Set
    End Property

    Public Property DEBUG As FB_Interfaces.Lannetec.IDEBUG Implements FB_Interfaces.Lannetec.IFB.DEBUG
        Get
            Return m_DEBUG
        End Get
        Set(Value As FB_Interfaces.Lannetec.IDEBUG)
            m_DEBUG = Value
        End Set
    End Property

    Public Property VISAMVB As FB_Interfaces.Lannetec.IVISAMVB Implements FB_Interfaces.Lannetec.IFB.VISAMVB
        Get
            Return m_VISAMVB
        End Get
        Set(Value As FB_Interfaces.Lannetec.IVISAMVB)
            m_VISAMVB = Value
        End Set
    End Property

End Class
