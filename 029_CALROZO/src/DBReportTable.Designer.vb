Partial Class DBReportTable
  Protected Overrides Sub Dispose(ByVal disposing As Boolean)
    MyBase.Dispose(disposing)

  End Sub
End Class
