' 167_DRANETRA41 (Modbus TCP): a Modbus TCP device stand-in on loopback.

Imports Xunit
Imports CALROZO.ModGlobal

''' <summary>Modbus TCP slave: function codes 1 to 6, 15 and 16 on one register and one coil table.</summary>
Public Class ModbusGeraet
    Public Register(65535) As UShort
    Public Spulen(65535) As Boolean

    ''' <summary>Takes one MBAP telegram off the buffer and returns the answer.</summary>
    Public Function Antwort(ByVal p As List(Of Byte)) As Byte()
        If p.Count < 7 OrElse p.Count < 6 + (p(4) * 256 + p(5)) Then Return Nothing
        Dim t() As Byte = p.Take(6 + p(4) * 256 + p(5)).ToArray
        p.RemoveRange(0, t.Length)
        Dim fc As Byte = t(7)
        Dim adr As Integer = t(8) * 256 + t(9), anz As Integer = t(10) * 256 + t(11)
        Dim d As New List(Of Byte)
        Select Case fc
            Case 1, 2
                d.Add(CByte((anz + 7) \ 8))
                For i As Integer = 0 To (anz + 7) \ 8 - 1
                    Dim b As Byte = 0
                    For j As Integer = 0 To 7
                        If i * 8 + j < anz AndAlso Spulen(adr + i * 8 + j) Then b = b Or CByte(1 << j)
                    Next
                    d.Add(b)
                Next
            Case 3, 4
                d.Add(CByte(anz * 2))
                For i As Integer = 0 To anz - 1
                    d.Add(CByte(Register(adr + i) >> 8)) : d.Add(CByte(Register(adr + i) And &HFF))
                Next
            Case 5
                Spulen(adr) = (t(10) = &HFF)
                d.AddRange(t.Skip(8).Take(4))
            Case 6
                Register(adr) = CUShort(anz)
                d.AddRange(t.Skip(8).Take(4))
            Case 15
                For i As Integer = 0 To anz - 1
                    Spulen(adr + i) = (t(13 + i \ 8) And (1 << (i Mod 8))) <> 0
                Next
                d.AddRange(t.Skip(8).Take(4))
            Case 16
                For i As Integer = 0 To anz - 1
                    Register(adr + i) = CUShort(t(13 + i * 2) * 256 + t(14 + i * 2))
                Next
                d.AddRange(t.Skip(8).Take(4))
        End Select
        Dim r As New List(Of Byte)(t.Take(4))
        r.Add(CByte((d.Count + 2) >> 8)) : r.Add(CByte((d.Count + 2) And &HFF))
        r.Add(t(6)) : r.Add(fc) : r.AddRange(d)
        Return r.ToArray
    End Function
End Class

Public Class DRANETRA_41_Tests
    <Fact>
    Public Sub LiestUndSchreibtHoldingRegister()
        Dim g As New ModbusGeraet
        g.Register(100) = 4711
        Using t As New TcpGeraet(AddressOf g.Antwort)
            Laufzeit.Kanal(0, 41, "127.0.0.1", t.Port.ToString)
            Laufzeit.Auftrag(0, 2, 6, 1, 6, 100, 1, "", 0)
            Assert.Equal(4711, Laufzeit.Warte(6, 1, 4711))
            Laufzeit.Auftrag(0, 3, 6, 2, 6, 200, 1, "", 0, 77)
            Assert.True(TreiberC.Bis(Function() g.Register(200) = 77))
            ' A bool goes out as one coil (function 5, a 12-byte telegram), and the next job is understood.
            VDF(6, 61).VariablenTyp = 1
            Laufzeit.Auftrag(0, 3, 6, 61, 0, 5, 1, "", 0, 1)
            Assert.True(TreiberC.Bis(Function() g.Spulen(5)))
            g.Register(101) = 815
            Laufzeit.Auftrag(0, 2, 6, 62, 6, 101, 1, "", 0)
            Assert.Equal(815, Laufzeit.Warte(6, 62, 815))
            Laufzeit.Beenden(0)
        End Using
    End Sub
End Class

''' <summary>Helpers of the driver tests of 072 to 167: a channel with project word 7 (mode flag), waiting, a serial port.</summary>
Public Module TreiberC
    ''' <summary>
    ''' Channel I of type Typ with word 7 set, loaded by initKanäle (type 0 first lays out the runtime). NurDll loads
    ''' DRANETRA_<Typ>.dll from a folder of its own, for parts whose EXE half initKanäle would take from beside it.
    ''' </summary>
    Public Function KanalMitWort7(ByVal I As Integer, ByVal Typ As Short, ByVal Wort7 As Short, Optional ByVal ServerName As String = "", Optional ByVal TopicName As String = "", Optional ByVal Com As Short = 3, Optional ByVal NurDll As Boolean = False) As Schnittstellen.iDRANETRA_Type
        Laufzeit.Kanal(I, 0, ServerName, TopicName, Com)
        Projekt.Kanal(I, 0) = Typ
        Projekt.Kanal(I, 7) = Wort7
        Dim Pfad As String = m_appPath
        If NurDll Then
            m_appPath = IO.Path.Combine(IO.Path.GetTempPath(), "DRANETRA_" & Typ) & IO.Path.DirectorySeparatorChar
            IO.Directory.CreateDirectory(m_appPath)
            IO.File.Copy(Pfad & "DRANETRA_" & Typ & ".dll", m_appPath & "DRANETRA_" & Typ & ".dll", True)
        End If
        initKanäle(I)
        m_appPath = Pfad
        Return RemoteKanal(I)
    End Function

    ''' <summary>Waits up to five seconds for the condition.</summary>
    Public Function Bis(ByVal Bedingung As Func(Of Boolean)) As Boolean
        Dim Ende As Date = Now.AddSeconds(5)
        Do Until Bedingung() OrElse Now > Ende
            Threading.Thread.Sleep(20)
        Loop
        Return Bedingung()
    End Function

    ''' <summary>Serial port COMn in the current folder, joined by socat to a device stand-in with that responder (see stubs/SerialPty), for the run of Test.</summary>
    Public Sub SeriellerPort(ByVal Com As Integer, ByVal Antwort As Func(Of List(Of Byte), Byte()), ByVal Test As Action)
        Using Geraet As New TcpGeraet(Antwort)
            IO.File.Delete("COM" & Com)
            Dim p As Process = Process.Start(New ProcessStartInfo("socat", "pty,link=COM" & Com & ",raw,echo=0 tcp:127.0.0.1:" & Geraet.Port) With {.UseShellExecute = False})
            Bis(Function() IO.File.Exists("COM" & Com))
            Try
                Test()
            Finally
                p.Kill()
            End Try
        End Using
    End Sub
End Module
