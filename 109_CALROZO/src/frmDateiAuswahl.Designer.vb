<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmDateiAuswahl
    Inherits System.Windows.Forms.Form

    'Wird zum Überschreiben von Dispose verwendet, um die Komponentenliste zu bereinigen.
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
        Me.components = New System.ComponentModel.Container()
        Me.btnESC = New System.Windows.Forms.Button()
        Me.lbDateien = New System.Windows.Forms.ListBox()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.VonAussenSchliessenUeberwachung = New System.Windows.Forms.Timer(Me.components)
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.SuspendLayout()
        '
        'btnESC
        '
        Me.btnESC.Name = "btnESC"
        '
        'lbDateien
        '
        Me.lbDateien.Name = "lbDateien"
        '
        'btnOK
        '
        Me.btnOK.Name = "btnOK"
        '
        'frmDateiAuswahl
        '
        Me.Controls.Add(Me.btnESC)
        Me.Controls.Add(Me.lbDateien)
        Me.Controls.Add(Me.btnOK)
        Me.Name = "frmDateiAuswahl"
        Me.ResumeLayout(False)
    End Sub

    Friend WithEvents btnESC As System.Windows.Forms.Button
    Friend WithEvents lbDateien As System.Windows.Forms.ListBox
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents VonAussenSchliessenUeberwachung As System.Windows.Forms.Timer
    Private WithEvents Timer1 As System.Windows.Forms.Timer
End Class
