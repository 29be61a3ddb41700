' 089_DRANETRA95 (MAX! Cube): a cube stand-in on TCP port 62910. On connect it sends what a cube
' sends: H: (cube data), M: (rooms and devices), C: (configuration of the cube and of each device)
' and L: (device states), the last three Base64, for one room with one radiator thermostat. It answers
' an s: command (a setpoint) with S:.

Imports Xunit

Public Class MaxCubeGeraet
    Public Ventil As Byte = 0
    Public Sollwert As Single = 20
    Private ReadOnly Rf() As Byte = {&HA, &H1B, &H2C}
    Private Const Seriennr As String = "KEQ0123456"
    Public Sollbyte As Integer = -1

    ''' <summary>Keeps byte 10 of an s: command (setpoint in half degrees, mode in bits 6 and 7) and answers S:.</summary>
    Public Function Antwort(ByVal p As List(Of Byte)) As Byte()
        Dim s As String = Text.Encoding.ASCII.GetString(p.ToArray)
        Dim e As Integer = s.IndexOf(vbLf)
        If e < 0 Then Return Nothing
        p.RemoveRange(0, e + 1)
        If Not s.StartsWith("s:") Then Return New Byte() {}
        Sollbyte = Convert.FromBase64String(s.Substring(2, e - 3))(10)
        Return Text.Encoding.ASCII.GetBytes("S:00,0,31" & vbCrLf)
    End Function

    Public Function Begruessung() As String
        Dim m As New List(Of Byte) From {&H56, 2, 1, 1, 3}
        m.AddRange(Text.Encoding.ASCII.GetBytes("Bad")) : m.AddRange(Rf)
        m.AddRange({1, 1}) : m.AddRange(Rf) : m.AddRange(Text.Encoding.ASCII.GetBytes(Seriennr))
        m.Add(2) : m.AddRange(Text.Encoding.ASCII.GetBytes("HK")) : m.AddRange({1, 1})
        Dim k As New List(Of Byte) From {&HD2}
        k.AddRange(Rf) : k.AddRange({1, 1, &H10, 0}) : k.AddRange(Text.Encoding.ASCII.GetBytes(Seriennr))
        k.AddRange({42, 34, 60, 9, 7, 24, 3, 0, 0, 100, 0})
        k.AddRange(New Byte(181) {})
        Dim l As New List(Of Byte) From {11}
        l.AddRange(Rf) : l.AddRange({0, &H12, &H19, Ventil, CByte(Sollwert * 2), 0, 0, 0})
        Return "H:KEQ0000001,0b1234,0113,00000000,1a2b3c4d,03,32,1a0c0e,0c15,03,0000" & vbCrLf &
               "M:00,01," & Convert.ToBase64String(m.ToArray) & vbCrLf &
               "C:0b1234," & Convert.ToBase64String(New Byte() {&HCE, &HB, &H12, &H34, 0, 0, &H13, 0}.Concat(Text.Encoding.ASCII.GetBytes("KEQ0000001")).ToArray) & vbCrLf &
               "C:0a1b2c," & Convert.ToBase64String(k.ToArray) & vbCrLf &
               "L:" & Convert.ToBase64String(l.ToArray) & vbCrLf
    End Function
End Class

Public Class DRANETRA_95_Tests
    <Fact>
    Public Sub LiestVentilstellungDesThermostats()
        Dim g As New MaxCubeGeraet With {.Ventil = 40}
        Using New TcpGeraet(Function(p) Nothing, 0, 62910, Text.Encoding.ASCII.GetBytes(g.Begruessung()))
            Laufzeit.Kanal(0, 95, "127.0.0.1")
            Laufzeit.Auftrag(0, 2, 6, 27, 3, 0, 1, "", 1)
            Assert.Equal(40, Laufzeit.Warte(6, 27, 40))
            Laufzeit.Beenden(0)
        End Using
    End Sub

    <Fact>
    Public Sub SchreibtSollwert()
        Dim g As New MaxCubeGeraet
        Using New TcpGeraet(AddressOf g.Antwort, 0, 62910, Text.Encoding.ASCII.GetBytes(g.Begruessung()))
            Laufzeit.Kanal(0, 95, "127.0.0.1")
            ' A DINT variable: 21 degrees in words 30 (low) and 31 go out as 42 half degrees.
            CALROZO.ModGlobal.VDF(6, 36).VariablenTyp = 4
            Laufzeit.Auftrag(0, 3, 6, 36, 0, 0, 2, "", 1, 21, 0)
            Assert.True(TreiberC.Bis(Function() g.Sollbyte = 42))
            Laufzeit.Beenden(0)
        End Using
    End Sub

    <Fact>
    Public Sub VerbindetNeuWennDerCubeErstSpaeterErreichbarIst()
        Dim g As New MaxCubeGeraet With {.Ventil = 55}
        Laufzeit.Kanal(0, 95, "127.0.0.1")
        ' No cube yet: the first order fails, the next one connects anew.
        Laufzeit.Auftrag(0, 2, 6, 27, 3, 0, 1, "", 1)
        Using New TcpGeraet(Function(p) Nothing, 0, 62910, Text.Encoding.ASCII.GetBytes(g.Begruessung()))
            Laufzeit.Auftrag(0, 2, 6, 27, 3, 0, 1, "", 1)
            Assert.Equal(55, Laufzeit.Warte(6, 27, 55))
            Laufzeit.Beenden(0)
        End Using
    End Sub
End Class
