''' <summary>
''' Declares DruckeZeile, which accepts a line and port and returns at once.
''' </summary>
Module ModSeriell

    Public Sub DruckeZeile(strline As Object, ByVal Port As Object)
    End Sub

End Module
