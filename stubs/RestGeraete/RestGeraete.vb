' Stand-ins for the REST devices of the EXE drivers (no device here): a small HTTP/1.1 server on a loopback
' port and the answers of the devices that 002_DRANETRA114 (EBM-Papst EC-Control) and 044_FENBETIX (AVASYS)
' talk to. For the driver tests; compile this file into the test project.
Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports System.Threading

''' <summary>
''' HTTP/1.1 with keep-alive on a loopback port. Antwort gets method, path and body and gives the JSON
''' reply, or Nothing for "404 Not Found".
''' </summary>
Public Class RestGeraet
    Implements IDisposable

    Private ReadOnly m_Listener As TcpListener
    Private ReadOnly m_Antwort As Func(Of String, String, String, String)

    Public Sub New(ByVal Antwort As Func(Of String, String, String, String), Optional ByVal Port As Integer = 0)
        m_Antwort = Antwort
        m_Listener = New TcpListener(IPAddress.Loopback, Port)
        m_Listener.Start()
        Dim t As New Thread(AddressOf Annehmen)
        t.IsBackground = True
        t.Start()
    End Sub

    Public ReadOnly Property Port As Integer
        Get
            Return CType(m_Listener.LocalEndpoint, IPEndPoint).Port
        End Get
    End Property

    Private Sub Annehmen()
        Try
            Do
                Dim c As TcpClient = m_Listener.AcceptTcpClient()
                Dim t As New Thread(Sub() Bedienen(c))
                t.IsBackground = True
                t.Start()
            Loop
        Catch
        End Try
    End Sub

    Private Shared Function Zeile(ByVal s As NetworkStream) As String
        Dim b As New List(Of Byte)
        Do
            Dim i As Integer = s.ReadByte()
            If i < 0 Then Return Nothing
            If i = 10 Then Return Encoding.ASCII.GetString(b.ToArray()).TrimEnd(ChrW(13))
            b.Add(CByte(i))
        Loop
    End Function

    Private Sub Bedienen(ByVal c As TcpClient)
        Try
            Dim s As NetworkStream = c.GetStream()
            Do
                Dim Anfrage As String = Zeile(s)
                If Anfrage Is Nothing Then Exit Do
                Dim Länge As Integer = 0
                Dim Kopf As String = Zeile(s)
                Do While Kopf <> ""
                    If Kopf.ToLower.StartsWith("content-length:") Then Länge = CInt(Kopf.Substring(15).Trim)
                    Kopf = Zeile(s)
                Loop
                Dim Body(Länge - 1) As Byte
                Dim n As Integer = 0
                Do While n < Länge
                    n += s.Read(Body, n, Länge - n)
                Loop
                Dim Teile() As String = Anfrage.Split(" "c)
                Dim Json As String = m_Antwort(Teile(0), Teile(1), Encoding.UTF8.GetString(Body))
                Dim Inhalt() As Byte = Encoding.UTF8.GetBytes(If(Json, ""))
                Dim Antwort() As Byte = Encoding.ASCII.GetBytes(If(Json Is Nothing, "HTTP/1.1 404 Not Found", "HTTP/1.1 200 OK") & vbCrLf &
                    "Content-Type: application/json" & vbCrLf & "Content-Length: " & Inhalt.Length & vbCrLf & vbCrLf)
                s.Write(Antwort, 0, Antwort.Length)
                s.Write(Inhalt, 0, Inhalt.Length)
            Loop
        Catch
        End Try
        c.Close()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        m_Listener.Stop()
    End Sub
End Class

''' <summary>
''' EC-Control fan controller (002_DRANETRA114): fans by "interface:id" with current, maximum and set speed;
''' UpdateFanSetValue sets the set speed, and the fan then runs at it.
''' </summary>
Public Class EcControlGeraet
    Public Drehzahl As New Dictionary(Of String, Integer)
    Public MaxDrehzahl As Integer = 1500

    Public Function Antwort(ByVal Methode As String, ByVal Pfad As String, ByVal Body As String) As String
        Dim Teile() As String = Uri.UnescapeDataString(Pfad).Trim("/"c).Split("/"c)
        If Teile.Length < 3 OrElse Teile(0) <> "datasnap" OrElse Teile(1) <> "Teccontrol" Then Return Nothing
        Select Case Teile(2)
            Case "GetAvailableDataPoints"
                Return "{""result"":[[" & String.Join(",", Drehzahl.Keys.Select(Function(k) "{""FanAddress"":""" & k & """}")) & "]]}"
            Case "GetFanInfo"
                If Teile.Length < 4 OrElse Not Drehzahl.ContainsKey(Teile(3)) Then Return "{""result"":[]}"
                Return "{""result"":[{""FanAddress"":""" & Teile(3) & """,""LogicalAddress"":""Fan " & Teile(3) & """,""CurrentSpeed"":" & Drehzahl(Teile(3)) &
                    ",""MaxSpeed"":" & MaxDrehzahl & ",""SetValue"":" & Drehzahl(Teile(3)) & ",""HasFailure"":""false""}]}"
            Case "UpdateFanSetValue"
                If Teile.Length < 5 OrElse Not Drehzahl.ContainsKey(Teile(3)) Then Return Nothing
                Drehzahl(Teile(3)) = CInt(Teile(4))
                Return "{""result"":[true]}"
        End Select
        Return Nothing
    End Function
End Class

''' <summary>
''' AVASYS server (044_FENBETIX): objects by name with a status; GET /name gives it, PUT /name sets the
''' property named in the body; GET /?start=..&amp;count=.. answers the keep-alive.
''' </summary>
Public Class AvasysGeraet
    Public Status As New Dictionary(Of String, String)

    Public Function Antwort(ByVal Methode As String, ByVal Pfad As String, ByVal Body As String) As String
        Dim Name As String = Uri.UnescapeDataString(Pfad.TrimStart("/"c))
        If Name.StartsWith("?") Then Return "{}"
        If Methode = "PUT" Then
            ' {"status":"1", ...}: the first property sets the status
            Dim Wert As String = Body.Split(":"c)(1).Split(","c, "}"c)(0).Trim(""""c, " "c)
            Status(Name) = Wert
            Return "{""status"":" & Wert & "}"
        End If
        If Not Status.ContainsKey(Name) Then Return Nothing
        Return "{""name"":""" & Name & """,""status"":" & Status(Name) & "}"
    End Function
End Class
