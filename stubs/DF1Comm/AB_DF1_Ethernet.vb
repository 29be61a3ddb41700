' Stand-in for the Ethernet DF1 driver class AB_DF1_Ethernet (Allen-Bradley library, not to be had),
' with only the members 019_DRANETRA105 calls. It talks DF1 (DF1Rahmen.vb) over a TCP connection
' to "host" or "host:port" (port 2222 when none is given). Compiled into the driver, whose
' ErrorMessageEventArgs its CommunicationError event carries.
Imports System.Net.Sockets

Public Class AB_DF1_Ethernet
    Public Event ConnectionError(ByVal sender As Object, ByVal e As EventArgs)
    Friend Event CommunicationError(ByVal sender As Object, ByVal e As ErrorMessageEventArgs)

    Public TargetNode As Integer
    Public MyNode As Integer
    Private m_Client As TcpClient

    Public ReadOnly Property Connected As Boolean
        Get
            Return m_Client IsNot Nothing AndAlso m_Client.Connected
        End Get
    End Property

    Public Function connect(ByVal sAdresse As String) As Boolean
        Try
            Dim t() As String = sAdresse.Split(":"c)
            m_Client = New TcpClient()
            m_Client.Connect(t(0), If(t.Length > 1, CInt(t(1)), 2222))
            m_Client.ReceiveTimeout = 3000
            Return True
        Catch ex As Exception
            m_Client = Nothing
            RaiseEvent ConnectionError(Me, EventArgs.Empty)
            Return False
        End Try
    End Function

    Public Sub disconnect()
        If m_Client IsNot Nothing Then m_Client.Close()
        m_Client = Nothing
    End Sub

    ''' <summary>
    ''' Nothing when the processor does not answer; the connection is then closed.
    ''' </summary>
    Public Function ReadAny(ByVal startAddress As String, ByVal numberOfElements As Integer) As String()
        Try
            Return DF1Rahmen.Lesen(m_Client.GetStream, TargetNode, MyNode, startAddress, numberOfElements, True)
        Catch ex As Exception
            Fehler(ex)
            Return Nothing
        End Try
    End Function

    Public Function WriteData(ByVal startAddress As String, ByVal dataToWrite As Single) As Integer
        Return Schreiben(startAddress, {CObj(dataToWrite)})
    End Function

    Public Function WriteData(ByVal startAddress As String, ByVal dataToWrite As Integer) As Integer
        Return Schreiben(startAddress, {CObj(dataToWrite)})
    End Function

    Public Function WriteData(ByVal startAddress As String, ByVal numberOfElements As Integer, ByVal dataToWrite() As Integer) As Integer
        Return Schreiben(startAddress, dataToWrite.Take(numberOfElements).Cast(Of Object))
    End Function

    ''' <summary>
    ''' 0 when written, -1 when not (the connection is then closed).
    ''' </summary>
    Private Function Schreiben(ByVal startAddress As String, ByVal Werte As IEnumerable(Of Object)) As Integer
        Try
            Return DF1Rahmen.Schreiben(m_Client.GetStream, TargetNode, MyNode, startAddress, Werte, True)
        Catch ex As Exception
            Fehler(ex)
            Return -1
        End Try
    End Function

    Private Sub Fehler(ByVal ex As Exception)
        disconnect()
        RaiseEvent CommunicationError(Me, New ErrorMessageEventArgs With {.errorCode = 402, .message = ex.Message})
    End Sub
End Class
