Partial Class frmAlphaCode
    Inherits System.Windows.Forms.Form

    Private components As System.ComponentModel.IContainer
    Private TextAnzeige As System.Windows.Forms.TextBox
    Private cmbUsername As System.Windows.Forms.ComboBox
    Private WithEvents VonAussenSchliessenUeberwachung As System.Windows.Forms.Timer
    Private WithEvents TimerToFront As System.Windows.Forms.Timer

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            m_activeControl = Nothing
            'UPGRADE_WARNING: Entfernen Sie den Delegaten Me.GotFocus = AddressOf Me.Control_GotFocus, um UnRemoveHandler zu unterstützen. Klicken Sie hier, um weitere Informationen zu erhalten: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="E9D3CDB2-5168-4522-A29C-160956E7CA49"'
            If Not TextAnzeige Is Nothing Then RemoveHandler TextAnzeige.GotFocus, AddressOf Control_GotFocus
            'UPGRADE_WARNING: Entfernen Sie den Delegaten Me.GotFocus = AddressOf Me.Control_GotFocus, um UnRemoveHandler zu unterstützen. Klicken Sie hier, um weitere Informationen zu erhalten: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="E9D3CDB2-5168-4522-A29C-160956E7CA49"'
            If Not cmbUsername Is Nothing Then RemoveHandler cmbUsername.GotFocus, AddressOf Control_GotFocus
            If Not _bmpKeyboard Is Nothing Then
                _bmpKeyboard.Dispose()
                _bmpKeyboard = Nothing
            End If
            If Not _bmpKeyboardLowerCase Is Nothing Then
                _bmpKeyboardLowerCase.Dispose()
                _bmpKeyboardLowerCase = Nothing
            End If
        Catch ex As Exception

        End Try
        MyBase.Dispose(disposing)
    End Sub

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.SuspendLayout()
        '
        'frmAlphaCode
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(298, 239)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Location = New System.Drawing.Point(0, 10)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmAlphaCode"
        Me.ResumeLayout(False)

    End Sub
End Class
