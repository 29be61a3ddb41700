''' <summary>
''' Subclasses ListView with no added behavior; its empty constructor just runs ListView's base
''' constructor.
''' </summary>
Public Class DBReportTable
  Inherits ListView

  Public Sub New()

  End Sub
End Class
