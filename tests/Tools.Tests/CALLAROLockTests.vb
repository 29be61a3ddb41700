''' <summary>
''' CALLAROLock zeigt beim Laden den gespeicherten CALLARO_Lock-Wert; ohne Wert SoftLock.
''' </summary>
Public Class CALLAROLockTests

    <Fact>
    Public Sub Laden_OhneWert_ZeigtSoftLock()
        Using f As New CALLAROLock.frmMain
            f.Show()
            Dim cmb As ComboBox = CType(f.Controls.Find("cmbLanneTecDotNet", True)(0), ComboBox)
            Assert.Equal("SoftLock", cmb.SelectedItem)
        End Using
    End Sub

End Class
