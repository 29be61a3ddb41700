' 099_DRANETRA62 (ADAM 4000 ASCII modules): a module stand-in behind the serial stand-in.

Imports Xunit

''' <summary>$AAM gives the name, #AAn the value of channel n (hex), #AACn+dd.ddd sets it; each line ends with CR.</summary>
Public Class AdamGeraet
    ''' <summary>
    ''' Sixteen channels, 0 to 15, so one hex digit in a command picks any of them.
    ''' </summary>
    Public Kanaele(15) As Double

    Public Function Antwort(ByVal p As List(Of Byte)) As Byte()
        ' Returns Nothing until a CR has arrived; then that one command and its CR are taken off
        ' the front of the buffer.
        Dim e As Integer = p.IndexOf(13)
        If e < 0 Then Return Nothing
        Dim s As String = Text.Encoding.ASCII.GetString(p.Take(e).ToArray)
        p.RemoveRange(0, e + 1)
        Dim a As String
        ' For example "$01M" ends with M and is answered "!014017".
        If s.EndsWith("M") Then
            a = "!" & s.Substring(1, 2) & "4017"
        ElseIf s.Length > 4 AndAlso s(3) = "C"c Then
            Kanaele(Convert.ToInt32(s.Substring(4, 1), 16)) = Val(s.Substring(5))
            a = ">"
        Else
            ' For example "#013" reads channel 3: 17 is answered ">+17.000" and -2 ">-02.000".
            a = ">" & Kanaele(Convert.ToInt32(s.Substring(3, 1), 16)).ToString("+00.000;-00.000", Globalization.CultureInfo.InvariantCulture)
        End If
        Return Text.Encoding.ASCII.GetBytes(a & vbCr)
    End Function
End Class

Public Class DRANETRA_62_Tests
    <Fact>
    Public Sub LiestUndSetztKanalwert()
        Dim g As New AdamGeraet
        g.Kanaele(2) = 17
        Using New TcpGeraet(AddressOf g.Antwort, 3)
            Laufzeit.Kanal(0, 62)
            Laufzeit.Auftrag(0, 2, 5, 9, 0, 3, 1, "", 1)
            Assert.Equal(17, Laufzeit.Warte(5, 9, 17))
            Laufzeit.Auftrag(0, 3, 5, 10, 0, 4, 1, "", 1, 42)
            Laufzeit.Beenden(0)
        End Using
        ' Checked after the Using block, so the write has finished.
        Assert.Equal(42.0, g.Kanaele(3))
    End Sub

    <Fact>
    Public Sub SetztNegativenDoppelwortwert()
        Dim g As New AdamGeraet
        Using New TcpGeraet(AddressOf g.Antwort, 3)
            Laufzeit.Kanal(0, 62)
            CALROZO.ModGlobal.VDF(6, 24).VariablenTyp = 4
            Laufzeit.Auftrag(0, 3, 6, 24, 0, 4, 2, "", 1, -2, -1)
            Laufzeit.Beenden(0)
        End Using
        Assert.Equal(-2.0, g.Kanaele(3))
    End Sub
End Class
