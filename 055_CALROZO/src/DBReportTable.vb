' Subclasses ListView, adding only an empty parameterless constructor.
Partial Public Class DBReportTable
    Inherits ListView

    ''' <summary>
    ''' The base ListView constructor still runs implicitly before this.
    ''' </summary>
    Public Sub New()
    End Sub

End Class
