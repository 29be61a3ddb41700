' Stand-in for the serial DF1 driver class DF1Comm (Allen-Bradley library, not to be had), with
' only the members 134_DRANETRA74 calls. It talks DF1 (DF1Rahmen.vb) on the serial port ComPort.
Imports System.IO.Ports

Public Class DF1Comm
    Public Enum CheckSumOptions
        Bcc = 0
        Crc = 1
    End Enum

    ''' <summary>
    ''' One data file of the processor's data table directory, e.g. "N", 7, 100 elements.
    ''' </summary>
    Public Class DataFileDetails
        Public FileType As String
        Public FileNumber As Integer
        Public NumberOfElements As Integer
    End Class

    Public ComPort As String = "COM1"
    Public BaudRate As Integer = 19200
    Public Parity As Parity = Parity.None
    Public CheckSum As CheckSumOptions = CheckSumOptions.Crc
    Public MyNode As Integer
    Public TargetNode As Integer
    Public Protocol As String = "DF1"
    Public AsyncMode As Boolean
    ''' <summary>Reply timeout in ticks of 100 ms.</summary>
    Public MaxTicks As Integer = 100

    Private m_Port As SerialPort

    Private Function Strom() As IO.Stream
        If m_Port Is Nothing OrElse Not m_Port.IsOpen Then
            m_Port = New SerialPort(ComPort, BaudRate, Parity, 8, StopBits.One)
            m_Port.ReadTimeout = MaxTicks * 100
            m_Port.Open()
        End If
        Return m_Port.BaseStream
    End Function

    ''' <summary>
    ''' 0 when the processor answers on the port with these settings (a read of S2:0), else -1.
    ''' </summary>
    Public Function DetectCommSettings() As Integer
        Try
            ReadAny("S2:0", 1)
            Return 0
        Catch
            CloseComms()
            Return -1
        End Try
    End Function

    ''' <summary>
    ''' The data table directory, read from the directory in system file 0: a word with the number of
    ''' entries, then per data file its PCCC file type, file number and element count (4 bytes).
    ''' </summary>
    Public Function GetDataMemory() As DataFileDetails()
        Dim s As IO.Stream = Strom()
        Dim mitCrc As Boolean = (CheckSum = CheckSumOptions.Crc)
        Dim n As Integer = BitConverter.ToInt16(DF1Rahmen.Befehl(s, TargetNode, MyNode, &HA2, {2, 0, &H81, 0, 0}, mitCrc), 0)
        Dim d() As Byte = DF1Rahmen.Befehl(s, TargetNode, MyNode, &HA2, {CByte(n * 4), 0, &H81, 1, 0}, mitCrc)
        Dim r(n - 1) As DataFileDetails
        For i As Integer = 0 To n - 1
            r(i) = New DataFileDetails With {.FileType = DF1Rahmen.Buchstabe(d(4 * i)), .FileNumber = d(4 * i + 1), .NumberOfElements = BitConverter.ToInt16(d, 4 * i + 2)}
        Next
        Return r
    End Function

    Public Function ReadAny(ByVal startAddress As String, ByVal numberOfElements As Integer) As String()
        Return DF1Rahmen.Lesen(Strom(), TargetNode, MyNode, startAddress, numberOfElements, CheckSum = CheckSumOptions.Crc)
    End Function

    Public Function WriteData(ByVal startAddress As String, ByVal dataToWrite As Single) As Integer
        Return DF1Rahmen.Schreiben(Strom(), TargetNode, MyNode, startAddress, {CObj(dataToWrite)}, CheckSum = CheckSumOptions.Crc)
    End Function

    Public Function WriteData(ByVal startAddress As String, ByVal dataToWrite As Integer) As Integer
        Return DF1Rahmen.Schreiben(Strom(), TargetNode, MyNode, startAddress, {CObj(dataToWrite)}, CheckSum = CheckSumOptions.Crc)
    End Function

    Public Function WriteData(ByVal startAddress As String, ByVal numberOfElements As Integer, ByVal dataToWrite() As Integer) As Integer
        Return DF1Rahmen.Schreiben(Strom(), TargetNode, MyNode, startAddress, dataToWrite.Take(numberOfElements).Cast(Of Object), CheckSum = CheckSumOptions.Crc)
    End Function

    Public Sub CloseComms()
        If m_Port IsNot Nothing Then m_Port.Close()
        m_Port = Nothing
    End Sub
End Class
