' 158_DRANETRA96 (DESCON TROL): a controller stand-in on loopback. Telegrams end with CR and carry hex
' digits written 0-9 and ":;<=>?" for A-F: LF+id selects a device, "$"+register reads a register
' (and selects it), "C"+value writes the selected register.

Imports Xunit

Public Class DesconGeraet
    Public Register As New Dictionary(Of Integer, Short)
    Private m_Geraet As Integer, m_Register As Integer

    Private Shared Function Ziffern(ByVal wert As Integer, ByVal n As Integer) As String
        Dim s As String = Hex(wert).PadLeft(n, "0"c)
        For i As Integer = 0 To 5
            s = s.Replace("ABCDEF"(i), ":;<=>?"(i))
        Next
        Return s
    End Function

    Private Shared Function Wert(ByVal s As String) As Integer
        For i As Integer = 0 To 5
            s = s.Replace(":;<=>?"(i), "ABCDEF"(i))
        Next
        Return Convert.ToInt32(s, 16)
    End Function

    Public Function Antwort(ByVal p As List(Of Byte)) As Byte()
        Dim e As Integer = p.IndexOf(13)
        If e < 0 Then Return Nothing
        Dim t As String = Text.Encoding.ASCII.GetString(p.Take(e).ToArray)
        p.RemoveRange(0, e + 1)
        Dim r As String = ""
        Select Case t(0)
            Case ChrW(10)
                m_Geraet = Wert(t.Substring(1)) : r = Ziffern(m_Geraet, 2) & "00"
            Case "$"c
                m_Register = Wert(t.Substring(1))
                r = Ziffern(If(Register.ContainsKey(m_Register), Register(m_Register), 0S) And &HFFFF, 4)
            Case "C"c
                Dim v As Integer = Wert(t.Substring(1))
                Register(m_Register) = CShort(If(v > &H7FFF, v - &H10000, v))
                r = Ziffern(Register(m_Register) And &HFFFF, 4)
        End Select
        Return Text.Encoding.ASCII.GetBytes(r)
    End Function
End Class

Public Class DRANETRA_96_Tests
    <Fact>
    Public Sub LiestUndSchreibtRegisterUeberTcp()
        Dim g As New DesconGeraet
        g.Register(&H1A) = 4711
        Using t As New TcpGeraet(AddressOf g.Antwort)
            TreiberC.KanalMitWort7(0, 96, 1, "127.0.0.1", t.Port.ToString)
            Laufzeit.Auftrag(0, 2, 6, 11, 0, &H1A, 1, "", 1)
            Assert.Equal(4711, Laufzeit.Warte(6, 11, 4711))
            Laufzeit.Auftrag(0, 3, 6, 12, 0, &H1B, 1, "", 1, -5)
            Assert.True(TreiberC.Bis(Function() g.Register.ContainsKey(&H1B) AndAlso g.Register(&H1B) = -5))
            ' Writing the value the register already holds sends nothing and waits for no answer.
            Dim w As New Threading.Thread(Sub() Laufzeit.Auftrag(0, 3, 6, 12, 0, &H1B, 1, "", 1, -5))
            w.IsBackground = True : w.Start()
            Assert.True(w.Join(10000))
            Laufzeit.Beenden(0)
        End Using
    End Sub
End Class
