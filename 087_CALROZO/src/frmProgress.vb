Public Class frmProgress

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    ''' <summary>
    ''' The value must lie within the progress bar's range, and reaching 100 closes the form.
    ''' </summary>
    Public Sub Aktualisieren(ByVal Prozent As Integer)
        pb.Value = Prozent
        pb.Refresh()
        If pb.Value = 100 Then
            Close()
        End If
    End Sub

    Private Sub frmProgress_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The cursor is hidden while this form is loading.
        If MouseUnsichtbar Then
            ModAPIWrapper.ShowCursor(0)
        End If
    End Sub

End Class
