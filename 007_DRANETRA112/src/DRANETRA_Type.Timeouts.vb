' Timeout1 caps each handshake wait, in milliseconds, in both communication loops.
Partial Public Class DRANETRA_Type
    Private Timeout1 As Integer = 2000
    Private Timeout2 As Integer = 500
    Private RetryCount1 As Integer = 3
    Private RetryCount2 As Integer = 5
End Class
