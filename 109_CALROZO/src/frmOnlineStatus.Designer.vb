<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class frmOnlineStatus
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()

    End Sub

    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents trvVKK As System.Windows.Forms.TreeView
    Friend WithEvents lblSymbols As System.Windows.Forms.Label
    Friend WithEvents lblPicture As System.Windows.Forms.Label
    Friend WithEvents lblScript As System.Windows.Forms.Label
    Friend WithEvents lblHD As System.Windows.Forms.Label
    Friend WithEvents lblRAM As System.Windows.Forms.Label
    Friend WithEvents lblDateTime As System.Windows.Forms.Label
    Friend WithEvents lblTCP As System.Windows.Forms.Label
    Friend WithEvents lblWebRemote As System.Windows.Forms.Label
    Friend WithEvents picDateTime As System.Windows.Forms.PictureBox
    Friend WithEvents picRAM As System.Windows.Forms.PictureBox
    Friend WithEvents picHD As System.Windows.Forms.PictureBox
    Friend WithEvents picScript As System.Windows.Forms.PictureBox
    Friend WithEvents picPicture As System.Windows.Forms.PictureBox
    Friend WithEvents picSymbols As System.Windows.Forms.PictureBox
    Friend WithEvents picTCP As System.Windows.Forms.PictureBox
    Friend WithEvents picFB As System.Windows.Forms.PictureBox
    Friend WithEvents lblFB As System.Windows.Forms.Label
    Friend WithEvents picSNMP As System.Windows.Forms.PictureBox
    Friend WithEvents lblSNMP As System.Windows.Forms.Label
    Friend WithEvents picSNMPTrap As System.Windows.Forms.PictureBox
    Friend WithEvents lblSNMPTrap As System.Windows.Forms.Label
    Friend WithEvents picDBConnection As System.Windows.Forms.PictureBox
    Friend WithEvents lblDBConnection As System.Windows.Forms.Label
    Friend WithEvents picWebRemote As System.Windows.Forms.PictureBox
End Class
