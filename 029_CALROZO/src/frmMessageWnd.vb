' A message window form that closes itself when its close button is clicked, while its load and
' focus handlers do nothing.
Option Explicit On
Imports Microsoft.VisualBasic

Public Class frmMessageWnd

    ''' <summary>
    ''' Shared, so every instance of the window sees the same flag value.
    ''' </summary>
    Public Shared bAlreadyShown As Boolean = False


    Private Sub frmMessageWnd_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
    End Sub

    Private Sub btnClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    Private Sub frmMessageWnd_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.GotFocus

    End Sub
End Class
