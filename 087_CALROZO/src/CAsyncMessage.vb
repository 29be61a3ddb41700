Option Strict On

'Asynchrones Anzeigen von Post-Popup-Fenstern, damit der Benutzer die 
'normale Popup-Anzeige forsetzen kann.
'Dieses Fenster passt sich in der Größe dem Textinhalt an.

''' <summary>
''' Shows one short message window at a time without blocking the caller.
''' </summary>
Public Class CAsyncMessage


    Protected Shared m_MsgTimer As New Timer
    Protected Shared fm As frmMessageWnd = New frmMessageWnd

    ''' <summary>
    ''' Asynchrones Anzeigen von Post-Popup-Fenstern, damit der Benutzer die 
    ''' normale Popup-Anzeige forsetzen kann.
    ''' Dieses Fenster passt sich in der Größe dem Textinhalt an.
    ''' </summary>
    ''' <param name="Message"></param>
    ''' <remarks></remarks>
    Public Shared Sub Show(ByVal Message As String)
        Try

            Try
                ' The previous window is closed first; errors while closing are ignored.
                If fm.Visible Then fm.Close()
            Catch ex As Exception
            End Try
            ' Once set, later calls only close the current window and return. This class never
            ' clears the flag.
            If frmMessageWnd.bAlreadyShown Then Exit Sub
            frmMessageWnd.bAlreadyShown = True
            ' A new form is needed because a closed form cannot be shown again.
            fm = New frmMessageWnd
            fm.lblMessage.Text = Message
            fm.Show()
            fm.BringToFront()
        Catch ex As Exception
        End Try
    End Sub

End Class
