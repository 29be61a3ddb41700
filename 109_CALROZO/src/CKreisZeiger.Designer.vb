Partial Public Class CKreisZeiger

    Protected Overrides Overloads Sub Dispose(ByVal disposing As Boolean)
    End Sub

End Class
