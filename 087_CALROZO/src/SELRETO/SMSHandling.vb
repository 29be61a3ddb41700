' Sends one text message by dialling a message server through a serial modem and writing a single
' framed request line. The DataReceived handler adds incoming modem bytes to the shared FromModem
' text under FromModemLock, while ExecuteSendSMS resets that text and polls it for "CONNECT" and
' then for an ETX character. Each wait counts clock-second changes and gives up by hanging up. The
' result is 2 when a framed reply arrives, 3 on "NO CARRIER" or a timeout, and 0 when any
' exception is raised.
Option Strict Off
Option Explicit On 
Imports System.IO.Ports

Namespace SELRETO
Friend Module SMSHandling
    ''' <summary>
    ''' WithEvents is needed so SerialPort_DataReceived is wired to this port; the one port is
    ''' shared by every call, so calls must not overlap.
    ''' </summary>
    Private WithEvents SerialPort As New SerialPort
    ''' <summary>
    ''' Holds all modem replies since the last reset; the reset points decide which reply a wait
    ''' loop sees.
    ''' </summary>
    Private FromModem As String = ""
    Private ReadOnly FromModemLock As New Object
    ''' <summary>
    ''' Set by either wait loop when its timeout count is passed; cleared at the start of each send.
    ''' </summary>
    Private Abbruch As Boolean = False
    Public Function ExecuteSendSMS(ByVal ComPort As Integer, ByVal DIAL_AT As String, ByVal HANGUP_AT As String, ByVal Nebenstelle As Integer, ByVal NebenstelleT As String, ByVal Init_AT As String, _
                    ByVal D2Server As String, _
                    ByVal SNummer As String, ByVal sMessage As String) As Integer
        Abbruch = False
        Try
            SerialPort.PortName = "COM" & ComPort.ToString
            SerialPort.BaudRate = 9600
            SerialPort.Parity = Parity.None
            SerialPort.DataBits = 8
            SerialPort.StopBits = StopBits.One
            SerialPort.Handshake = Handshake.None
            SerialPort.WriteBufferSize = 640
            SerialPort.ReadBufferSize = 640
            SerialPort.DiscardNull = False
            SerialPort.Open()
            SerialPort.RtsEnable = True
            SerialPort.DtrEnable = True

            'phone initialisieren

            SNummer = LTrim(RTrim(SNummer))
            sMessage = LTrim(RTrim(sMessage))

            SerialPort.Write("ATZ" & Chr(13))
            System.Threading.Thread.Sleep(100)
            SerialPort.Write(Init_AT & Chr(13))
            System.Threading.Thread.Sleep(0)


            SerialPort.Write("ATX3" & Chr(13))
            System.Threading.Thread.Sleep(100)

            Dim tmpNummer As String

            tmpNummer = D2Server

            System.Threading.Thread.Sleep(500)
            ' Clearing after the ATZ, init and ATX3 writes and their pauses keeps their replies
            ' from being mistaken for the dial result.
            SyncLock FromModemLock
                FromModem = ""
            End SyncLock
            ' Only values 0 and 1 dial; any other value sends nothing, so the CONNECT wait below
            ' runs out and returns 3.
            If Nebenstelle = 0 Then
                SerialPort.Write(DIAL_AT & " " & tmpNummer & Chr(13))
            End If
            If Nebenstelle = 1 Then
                SerialPort.Write(DIAL_AT & " " & NebenstelleT & tmpNummer & Chr(13))
            End If
            System.Threading.Thread.Sleep(500)

            ' Checked once, 500 ms after dialling; a later "NO CARRIER" is caught only by the
            ' timeout.
            If InStr(1, FromModem, "NO CARRIER") > 0 Then
                SerialPort.Close()
                ExecuteSendSMS = 3
                Exit Function
            End If

            ' The count goes up when Second(Now) changes, so 41 changes, about 41 seconds, end the
            ' wait.
            Dim LastSec As Integer = Second(Now)
            Dim timeout As Integer = 0
            Do Until InStr(FromModem, "CONNECT") > 0
                System.Threading.Thread.Sleep(1)
                If Second(Now) <> LastSec Then
                    timeout = timeout + 1
                    LastSec = Second(Now)
                    If timeout > 40 Then Abbruch = True
                End If
                If Abbruch = True Then
                    Try
                        SerialPort.Write(HANGUP_AT & Chr(13))
                        SerialPort.Close()
                        ExecuteSendSMS = 3
                        Exit Function
                    Catch ex As Exception
                        ExecuteSendSMS = 3
                        Exit Function
                    End Try
                End If
            Loop
            SyncLock FromModemLock
                FromModem = ""
            End SyncLock
            System.Threading.Thread.Sleep(1000)

            Dim myline As String
            Dim i As Integer

            myline = ""
            ' The "00000" part is a fixed-width length field that is filled in below; the date and
            ' time fields are not zero padded for single-digit values.
            myline = "00/00000/O/51/" & SNummer & "/" & Format(Now, "dMyy") & Format(Now, "Hmm") & "//1///////////////3//"

            ' Each character becomes its code as two hex digits, for example "A" gives "41", so
            ' 160 characters add 320 digits.
            sMessage = Left(sMessage, 160)
            For i = 1 To Len(sMessage)
                myline = myline & Hex(Asc(Mid(sMessage, i, 1))).PadLeft(2, "0"c)

            Next i

            myline = myline & "///0//////////"
            Dim LenMeld As Short
            ' The +2 counts the two checksum digits appended later. The number is written
            ' right-aligned into characters 4 to 8. A length of 95 turns "00/00000" into
            ' "00/00095", and 150 gives "00/00150". The wider tests run later, so they overwrite
            ' the narrower ones.
            LenMeld = Len(myline) + 2
            If LenMeld < 100 Then Mid(myline, 7, 2) = LenMeld
            If LenMeld > 99 Then Mid(myline, 6, 3) = LenMeld
            If LenMeld > 999 Then Mid(myline, 5, 4) = LenMeld
            If LenMeld > 9999 Then Mid(myline, 4, 5) = LenMeld


            Dim ZeichenFeld As Short
            Dim ASCFeld As Short
            Dim NewByteFeld As Short
            Dim ChecksummeFeld As Short
            Dim j As Short
            Dim sign As String
            Dim BCC As Short

            ZeichenFeld = 0
            ASCFeld = 0
            NewByteFeld = 0
            ChecksummeFeld = 0
            BCC = 0
            sign = ""
            ' The checksum is the sum of the character codes of the whole line before framing.
            For j = 1 To Len(myline)
                sign = Mid(myline, j, 1)
                NewByteFeld = Asc(sign)
                ChecksummeFeld = ChecksummeFeld + NewByteFeld
            Next
            ' The frame is STX, the line, the last two hex digits of the sum, ETX and CR. A sum of
            ' &H1A3F contributes "3F".
            myline = Chr(2) & myline & Right(Hex(ChecksummeFeld), 2) & Chr(3) & Chr(13)
            SyncLock FromModemLock
                FromModem = ""
            End SyncLock
            SerialPort.Write(myline)
            System.Threading.Thread.Sleep(1000)
            LastSec = Second(Now)
            timeout = 0
            ' Any text holding ETX ends the wait; the reply content is not checked, so every
            ' framed reply counts as success.
            Do Until InStr(FromModem, Chr(3)) > 0
                System.Threading.Thread.Sleep(1)
                If Second(Now) <> LastSec Then
                    timeout = timeout + 1
                    LastSec = Second(Now)
                    ' This wait allows 21 second changes after the 1-second pause.
                    If timeout > 20 Then Abbruch = True
                End If
                If Abbruch = True Then
                    Try
                        SerialPort.Write(HANGUP_AT & Chr(13))
                        SerialPort.Close()
                        ExecuteSendSMS = 3
                        Exit Function
                    Catch ex As Exception
                        ExecuteSendSMS = 3
                        Exit Function
                    End Try
                End If
            Loop
            System.Threading.Thread.Sleep(1000)
            SerialPort.Write(HANGUP_AT & Chr(13))
            SerialPort.Close()

            ExecuteSendSMS = 2

        Catch ex As Exception
            ' The port is closed so the next call can open it again; a close failure is ignored.
            ExecuteSendSMS = 0
            Try
                If SerialPort.IsOpen Then SerialPort.Close()
            Catch
            End Try
        End Try

    End Function

    ''' <summary>
    ''' Reads all available bytes and turns each one into a character with Chr. The characters are
    ''' added to FromModem inside the lock, so a reset and an append never interleave.
    ''' </summary>
    Private Sub GetBuffer()
        If SerialPort.IsOpen Then
            Dim numBytes As Integer = SerialPort.BytesToRead()
            If numBytes = 0 Then
                Exit Sub
            End If
            Dim ASCIIBuffer() As Byte
            ReDim ASCIIBuffer(numBytes - 1)
            If numBytes = 0 Then
                Exit Sub
            End If
            Dim numRead, i As Integer
            SyncLock FromModemLock
                numRead = SerialPort.Read(ASCIIBuffer, 0, numBytes)
                If numRead > 0 Then
                    For i = 0 To numRead - 1
                        FromModem = FromModem & Chr(ASCIIBuffer(i))
                    Next
                End If
            End SyncLock
        End If
    End Sub

    ''' <summary>
    ''' This event is raised on a thread other than the one running ExecuteSendSMS.
    ''' </summary>
    Private Sub SerialPort_DataReceived(ByVal sender As Object, ByVal e As System.IO.Ports.SerialDataReceivedEventArgs) Handles SerialPort.DataReceived
        GetBuffer()
    End Sub
End Module
End Namespace
