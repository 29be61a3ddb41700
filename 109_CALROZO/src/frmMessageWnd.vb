Imports CALROZO.fkt_Language

Public Class frmMessageWnd

    Public Shared bAlreadyShown As Boolean
    ''' <summary>
    ''' One list shared by every window, not one per instance.
    ''' </summary>
    Private Shared mAllShownItems As ArrayList

    ''' <summary>
    ''' Runs once before the class is first used, so the shared list exists before any window is
    ''' created.
    ''' </summary>
    Shared Sub New()
        mAllShownItems = New ArrayList
        bAlreadyShown = False
    End Sub

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
    End Sub

    Private Sub frmMessageWnd_Closing(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closing
    End Sub

    Private Sub frmMessageWnd_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
    End Sub

End Class
