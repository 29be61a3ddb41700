''' <summary>
''' Shows one decimal value and lets the user confirm it with OK or reject it with Cancel. Either
''' button sets the form's DialogResult, then hides and disposes the form, so each instance serves a
''' single confirmation.
''' </summary>
Public Class frmMaxÄnd
    Dim x As Boolean
    Private Shared oMaxÄnd As New ArrayList

    Public Sub New(ByVal Wert As Decimal)
        InitializeComponent()
        ' The Decimal is turned into text by implicit conversion using the current culture, so
        ' 12.5 may display as "12,5".
        lblWert.Text = Wert
    End Sub
    Public Sub New()
        InitializeComponent()

    End Sub
    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOK.Click
        ' Setting DialogResult is what tells a modal ShowDialog caller which button was chosen.
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Hide()
        Me.Dispose()
    End Sub
    Private Sub btnESC_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnESC.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Hide()
        Me.Dispose()

    End Sub
    Private Sub Timer1_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Timer1.Tick

    End Sub

    Private Sub frmMaxÄnd_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

    End Sub

    Private Sub frmMaxÄnd_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Enter


    End Sub

    Private Sub Panel1_Paint(ByVal sender As Object, ByVal e As System.EventArgs)

    End Sub
End Class
