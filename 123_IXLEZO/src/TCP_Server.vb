' Runs a TCP listener on its own thread and hands each accepted client to
' NewConnectionEstablished. The constructor starts the thread, blocks until the listener is active
' or has ended, and rethrows any startup failure. EndThread sets the stop flag, which the polling
' loop checks on each 50 ms pass. When DebugFlag is set, messages are prepended to the shared
' DebugString, newest first.
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading
Public Class TCP_Server
    Public Shared DebugString As String = ""
    Public Shared DebugFlag As Boolean
    Public active As Boolean
    Dim Port As Integer
    Dim EP As IPEndPoint
    Dim ListenerThread As Thread
    Dim BeendenFlag As Boolean
    Dim ThreadEnded As Boolean
    Dim ListenerError As Exception

    Public Event NewConnectionEstablished As EventHandler(Of NewConnectionEventArgs)

    Public Sub New(ByVal ListenerPort As Integer)
        Port = ListenerPort
        EP = New System.Net.IPEndPoint(System.Net.IPAddress.Any, Port)
        If DebugFlag = True Then
            DebugString = "Start listening on Port: " & Port & vbCrLf & DebugString
        End If
        ListenerThread = New Thread(AddressOf ListenForConnections)
        ListenerThread.Start()
        ' Waits until the listener runs or its thread has ended, so a listener that cannot start
        ' (e.g. the port is in use) throws here for the caller.
        Do Until active Or ThreadEnded
            Thread.Sleep(5)
        Loop
        If ListenerError IsNot Nothing Then Throw ListenerError
    End Sub

    Public Sub EndThread()
        Try
            BeendenFlag = True
            'Wait for thread to End
            Dim count As Integer = 1
            ' Abort is called whether or not the wait saw ThreadEnded, and any exception from it
            ' is absorbed by the empty Catch.
            Do Until ThreadEnded = True = True Or count > 100 'max 100 * 5 msec
                Thread.Sleep(5)
                count += 1
            Loop
            ListenerThread.Abort()
        Catch
        End Try
    End Sub

    Private Sub ListenForConnections()
        'Tcp Listener Object
        Dim tcpListenerObj As New TcpListener(EP)
        Dim TempClient As TcpClient
        ' The backlog of 5 caps connections queued for accept. A Start failure skips the loop,
        ' reaches the outer Catch and is kept in ListenerError.
        Try
            'Listen for Connections
            tcpListenerObj.Start(5)

            Do Until BeendenFlag
                ' Set on every pass, this is the signal the constructor waits for, and it is
                ' reached only after Start has succeeded.
                active = True
                Try
                    ' Polling Pending keeps AcceptTcpClient from blocking, so BeendenFlag is seen
                    ' between checks.
                    If tcpListenerObj.Pending = True Then
                        'Retrieve the incoming TCP Client
                        TempClient = tcpListenerObj.AcceptTcpClient()
                        If DebugFlag = True Then
                            DebugString = "Client Connected: " & Port & vbCrLf & DebugString
                        End If
                        'Write the TCP Client object back to an Event that fires in the Form
                        If NewConnectionEstablishedEvent Is Nothing Then
                            TempClient.Close()
                        Else
                            Try
                                RaiseEvent NewConnectionEstablished(Me, New NewConnectionEventArgs(TempClient))
                            Catch
                                ' If a handler throws, the client is closed and the rethrow lands
                                ' in the Catch just below, which logs it and lets the loop keep
                                ' listening.
                                TempClient.Close()
                                Throw
                            End Try
                        End If
                    End If

                Catch ex As Exception
                    If DebugFlag = True Then
                        DebugString = "ex8: " & ex.ToString & vbCrLf & DebugString
                    End If
                End Try
                Thread.Sleep(50)
            Loop
        Catch ex As Exception
            ListenerError = ex
            If DebugFlag = True Then
                DebugString = "ex9: " & ex.ToString & vbCrLf & DebugString
            End If
        Finally
            Try
                'Stop listening
                tcpListenerObj.Stop()
            Catch
            End Try
            ' Set in Finally so the constructor's wait and EndThread both see the end, even after
            ' a failure.
            active = False
            ThreadEnded = True
        End Try
    End Sub
End Class
