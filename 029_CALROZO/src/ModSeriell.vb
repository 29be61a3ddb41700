''' <summary>
''' Holds one routine that takes a text line and a port name.
''' </summary>
Friend Module ModSeriell

    Public Sub DruckeZeile(ByVal strline As String, ByVal Port As String)
    End Sub

End Module
