' Stand-in for mailsend.exe, the command-line mail program that 092_cFB starts (not to be had):
' instead of sending, it appends the mail (-t recipient, -sub subject, -M text) to mailsend.txt
' beside itself, and writes "sent" into the -log file that the block reads back as the answer.
Module Program
    Sub Main(ByVal args As String())
        Dim an As String = "", betreff As String = "", text As String = "", log As String = ""
        For i As Integer = 0 To args.Length - 2
            Select Case args(i)
                Case "-t" : an = args(i + 1)
                Case "-sub" : betreff = args(i + 1)
                Case "-M" : text = args(i + 1)
                Case "-log" : log = args(i + 1)
            End Select
        Next
        Dim ordner As String = IO.Path.GetDirectoryName(Reflection.Assembly.GetExecutingAssembly.Location)
        IO.File.AppendAllText(IO.Path.Combine(ordner, "mailsend.txt"), "To: " & an & vbLf & "Subject: " & betreff & vbLf & text & vbLf)
        If log <> "" Then IO.File.WriteAllText(log, "sent to " & an & vbLf)
    End Sub
End Module
