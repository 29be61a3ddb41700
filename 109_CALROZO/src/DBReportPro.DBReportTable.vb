' Gives the partial DBReportPro its base class and defines DBReportTable as a ListView subclass.
Partial Public Class DBReportPro
    Inherits CSteuerelement

End Class


Public Class DBReportTable
    Inherits ListView

	''' <summary>
	''' Shared, so all DBReportTable instances use this one list.
	''' </summary>
	Private Shared fastControls As New ArrayList

	Protected Overrides Sub Dispose(ByVal disposing As Boolean)
		MyBase.Dispose(disposing)
	End Sub


End Class
