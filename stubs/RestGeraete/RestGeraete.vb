' Stand-ins for the REST devices of the EXE drivers (no device here): a small HTTP/1.1 server on a loopback
' port and the answers of the devices that 002_DRANETRA114 (EBM-Papst EC-Control) and 044_FENBETIX (AVASYS)
' talk to. For the driver tests; compile this file into the test project, beside its TcpGeraet (tests/Drivers.Tests/Geraete.vb).
Imports System.Text

''' <summary>
''' HTTP/1.1 with keep-alive on a loopback port. Antwort gets method, path and body and gives the JSON
''' reply, or Nothing for "404 Not Found".
''' </summary>
Public Class RestGeraet
    Inherits TcpGeraet

    Public Sub New(ByVal Antwort As Func(Of String, String, String, String), Optional ByVal Port As Integer = 0)
        MyBase.New(Function(Puffer) Anfrage(Puffer, Antwort), 0, Port)
    End Sub

    ' Takes one whole request (head up to the empty line, then Content-Length bytes) off the buffer and answers it
    Private Shared Function Anfrage(ByVal Puffer As List(Of Byte), ByVal Antwort As Func(Of String, String, String, String)) As Byte()
        Dim Text As String = Encoding.ASCII.GetString(Puffer.ToArray())
        Dim Ende As Integer = Text.IndexOf(vbCrLf & vbCrLf)
        If Ende < 0 Then Return Nothing
        Dim Kopf() As String = Text.Substring(0, Ende).Split({vbCrLf}, StringSplitOptions.None)
        Dim Länge As Integer = 0
        For Each k As String In Kopf
            If k.ToLower.StartsWith("content-length:") Then Länge = CInt(k.Substring(15).Trim)
        Next
        If Puffer.Count < Ende + 4 + Länge Then Return Nothing
        Dim Body As String = Encoding.UTF8.GetString(Puffer.ToArray(), Ende + 4, Länge)
        Puffer.RemoveRange(0, Ende + 4 + Länge)
        Dim Teile() As String = Kopf(0).Split(" "c)
        Dim Json As String = Antwort(Teile(0), Teile(1), Body)
        Dim Inhalt() As Byte = Encoding.UTF8.GetBytes(If(Json, ""))
        Return Encoding.ASCII.GetBytes(If(Json Is Nothing, "HTTP/1.1 404 Not Found", "HTTP/1.1 200 OK") & vbCrLf &
            "Content-Type: application/json" & vbCrLf & "Content-Length: " & Inhalt.Length & vbCrLf & vbCrLf).Concat(Inhalt).ToArray()
    End Function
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
