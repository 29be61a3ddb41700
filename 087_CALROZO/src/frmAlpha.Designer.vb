Partial Public Class frmAlpha
    Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
    Private components As System.ComponentModel.IContainer

    Private WithEvents TextAnzeige As System.Windows.Forms.TextBox
    Private WithEvents VonAussenSchliessenUeberwachung As System.Windows.Forms.Timer

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' copy your custom clean up code here anytime before "MyBase.Dispose(disposing)"
        Try
            ' to avoid memory leaks always dispose your bitmaps
            If _bmpKeyboard IsNot Nothing Then
                ' dispose bitmap
                _bmpKeyboard.Dispose()
                _bmpKeyboard = Nothing
            End If
            If _bmpKeyboardLowerCase IsNot Nothing Then
                ' dispose bitmap
                _bmpKeyboardLowerCase.Dispose()
                _bmpKeyboardLowerCase = Nothing
            End If
        Catch ex As Exception
            ' any exception handling is skipped...
        End Try

        ' your custom clean up code should be copied so before the call to the base class
        MyBase.Dispose(disposing)

        ' other custom clean up code should be copied so after the call to the base class
    End Sub
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents Timer2 As System.Windows.Forms.Timer
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.Timer1 = New System.Windows.Forms.Timer
        Me.Timer2 = New System.Windows.Forms.Timer
        Me.SuspendLayout()
        '
        'Timer1
        '
        Me.Timer1.Interval = 5
        '
        'Timer2
        '
        Me.Timer2.Enabled = True
        Me.Timer2.Interval = 250
        '
        'frmAlpha
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        Me.ClientSize = New System.Drawing.Size(306, 176)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmAlpha"
        Me.ResumeLayout(False)

    End Sub
#End Region

End Class
