Partial Class DBReportTable
  Protected Overrides Sub Dispose(ByVal disposing As Boolean)

  End Sub
End Class
