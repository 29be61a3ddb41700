' Stand-in for the DF1 code of the Allen-Bradley driver library (not to be had), shared by the
' stand-ins DF1Comm (serial, 134_DRANETRA74) and AB_DF1_Ethernet (TCP, 019_DRANETRA105): DF1
' full-duplex frames (DLE STX ... DLE ETX, CRC-16 or BCC) carrying PCCC protected typed logical
' read (FNC A2) and write (FNC AA) with three address fields, over any stream.
Imports System.IO

Friend Module DF1Rahmen
    Private Const DLE As Byte = &H10, STX As Byte = &H2, ETX As Byte = &H3, ACK As Byte = &H6, NAK As Byte = &H15
    Private TNS As Integer

    Private Const Buchstaben As String = "OISBTCRNF"
    Private ReadOnly Typen() As Byte = {&H8B, &H8C, &H84, &H85, &H86, &H87, &H88, &H89, &H8A}

    ''' <summary>
    ''' "N7:5" -> PCCC file type, file number, element; floats have 4 bytes a value, all others a word.
    ''' </summary>
    Friend Sub Adresse(ByVal sAdresse As String, ByRef Typ As Byte, ByRef Datei As Integer, ByRef Element As Integer, ByRef Bytes As Integer)
        Dim t() As String = sAdresse.Trim.ToUpper.Split(":"c)
        Dim k As Integer = Buchstaben.IndexOf(t(0)(0))
        If k < 0 Then Throw New ArgumentException("unknown address " & sAdresse)
        Typ = Typen(k)
        Datei = CInt(t(0).Substring(1))
        Element = CInt(Val(t(1)))
        Bytes = If(Typ = &H8A, 4, 2)
    End Sub

    ''' <summary>
    ''' The letter of a PCCC file type, e.g. &amp;H89 -> "N".
    ''' </summary>
    Friend Function Buchstabe(ByVal Typ As Byte) As String
        Return Buchstaben(Array.IndexOf(Typen, Typ)).ToString
    End Function

    Friend Function Crc(ByVal d As IEnumerable(Of Byte)) As Integer
        Dim c As Integer = 0
        For Each b As Byte In d
            c = c Xor b
            For i As Integer = 1 To 8
                c = If((c And 1) <> 0, (c >> 1) Xor &HA001, c >> 1)
            Next
        Next
        Return c
    End Function

    ''' <summary>
    ''' Sends one PCCC command (CMD 0F, function FNC) to node Ziel and gives the data of the reply,
    ''' or throws when the reply is missing, faulty or carries an error status.
    ''' </summary>
    Friend Function Befehl(ByVal s As Stream, ByVal Ziel As Integer, ByVal Quelle As Integer, ByVal Fnc As Byte, ByVal Daten() As Byte, ByVal mitCrc As Boolean) As Byte()
        TNS = (TNS + 1) And &HFFFF
        Dim n As New List(Of Byte) From {CByte(Ziel And &HFF), CByte(Quelle And &HFF), &HF, 0, CByte(TNS And &HFF), CByte(TNS >> 8), Fnc}
        n.AddRange(Daten)
        Dim r As New List(Of Byte) From {DLE, STX}
        For Each b As Byte In n
            r.Add(b)
            If b = DLE Then r.Add(DLE)
        Next
        r.Add(DLE) : r.Add(ETX)
        If mitCrc Then
            Dim c As Integer = Crc(n.Concat({ETX}))
            r.Add(CByte(c And &HFF)) : r.Add(CByte(c >> 8))
        Else
            r.Add(CByte((256 - n.Sum(Function(b) CInt(b)) Mod 256) And &HFF))
        End If
        s.Write(r.ToArray, 0, r.Count)
        Dim a As List(Of Byte) = Lesen(s, mitCrc)
        s.Write({DLE, ACK}, 0, 2)
        If a.Count < 6 OrElse a(2) <> &H4F OrElse (a(4) Or a(5) << 8) <> TNS Then Throw New IOException("DF1: wrong reply")
        If a(3) <> 0 Then Throw New IOException("DF1: status " & Hex(a(3)))
        Return a.Skip(6).ToArray
    End Function

    ''' <summary>
    ''' Reads up to the reply frame, passing over the DLE ACK of the command, and gives its content.
    ''' </summary>
    Private Function Lesen(ByVal s As Stream, ByVal mitCrc As Boolean) As List(Of Byte)
        Dim a As New List(Of Byte)
        Dim imRahmen As Boolean = False
        Do
            Dim b As Integer = s.ReadByte()
            If b < 0 Then Throw New IOException("DF1: no reply")
            If b <> DLE Then
                If imRahmen Then a.Add(CByte(b))
                Continue Do
            End If
            Dim z As Integer = s.ReadByte()
            Select Case z
                Case STX : imRahmen = True : a.Clear()
                Case DLE : a.Add(DLE)
                Case NAK : Throw New IOException("DF1: NAK")
                Case ETX
                    Dim p0 As Integer = s.ReadByte()
                    If mitCrc Then
                        Dim p1 As Integer = s.ReadByte()
                        If Crc(a.Concat({ETX})) <> (p0 Or p1 << 8) Then Throw New IOException("DF1: CRC")
                    End If
                    Return a
            End Select
        Loop
    End Function

    ''' <summary>
    ''' Reads Anzahl values from the address; floats as Single, all others as Short, as text.
    ''' </summary>
    Friend Function Lesen(ByVal s As Stream, ByVal Ziel As Integer, ByVal Quelle As Integer, ByVal sAdresse As String, ByVal Anzahl As Integer, ByVal mitCrc As Boolean) As String()
        Dim Typ As Byte, Datei, Element, Bytes As Integer
        Adresse(sAdresse, Typ, Datei, Element, Bytes)
        Dim d() As Byte = Befehl(s, Ziel, Quelle, &HA2, {CByte(Anzahl * Bytes), CByte(Datei), Typ, CByte(Element), 0}, mitCrc)
        Dim w(Anzahl - 1) As String
        For i As Integer = 0 To Anzahl - 1
            w(i) = If(Bytes = 4, BitConverter.ToSingle(d, i * 4).ToString, BitConverter.ToInt16(d, i * 2).ToString)
        Next
        Return w
    End Function

    Friend Function Schreiben(ByVal s As Stream, ByVal Ziel As Integer, ByVal Quelle As Integer, ByVal sAdresse As String, ByVal Werte As IEnumerable(Of Object), ByVal mitCrc As Boolean) As Integer
        Dim Typ As Byte, Datei, Element, Bytes As Integer
        Adresse(sAdresse, Typ, Datei, Element, Bytes)
        Dim d As New List(Of Byte) From {CByte(Werte.Count * Bytes), CByte(Datei), Typ, CByte(Element), 0}
        For Each w As Object In Werte
            d.AddRange(If(Bytes = 4, BitConverter.GetBytes(CSng(w)), BitConverter.GetBytes(CShort(w))))
        Next
        Befehl(s, Ziel, Quelle, &HAA, d.ToArray, mitCrc)
        Return 0
    End Function
End Module
