' Keeps one serial port and its data-received handler in a module, so every member shares that
' port along with the string and flag fields declared beside it.
Imports System.Data.SqlClient
Imports System.IO.Ports

Namespace SELRETO
Module SMSHandling
#Region "SerialPort1"
    ''' <summary>
    ''' WithEvents lets the Handles clause below bind SerialPort_DataReceived; .NET raises that
    ''' event on a secondary thread, not the caller's.
    ''' </summary>
    Private WithEvents SerialPort As New SerialPort
    Dim FromModem As String = ""
    Dim Abbruch As Boolean = False

    Public Function ExecuteSendSMS(ComPort As Integer, DIAL_AT As String, HANGUP_AT As String, _
        Nebenstelle As Integer, NebenstelleT As String, _
        Init_AT As String, _
        D2Server As String, SNummer As String, _
        ByVal sMessage As String) As Integer

    End Function

    Private Sub GetBuffer()

    End Sub

    Private Sub SerialPort_DataReceived(sender As Object, e As System.IO.Ports.SerialDataReceivedEventArgs) Handles SerialPort.DataReceived

    End Sub

#End Region
End Module
End Namespace
