''' <summary>
''' Orders IO.FileInfo objects by last write time, oldest first.
''' </summary>
Public Class FileNameComparer
    Implements IComparer
    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements System.Collections.IComparer.Compare
        ' convert to IO.FileInfo
        Dim file1 As Object, file2 As Object
        ' Any argument that is not a FileInfo makes DirectCast throw an InvalidCastException.
        file1 = DirectCast(x, IO.FileInfo)
        file2 = DirectCast(y, IO.FileInfo)

        ' Converting TotalSeconds to Int64 rounds to whole seconds, so files written 0.4 seconds
        ' apart give 0 and compare as equal.
        Dim diff As Int64 = DirectCast(file1, IO.FileInfo).LastWriteTime.Subtract(DirectCast(file2, IO.FileInfo).LastWriteTime).TotalSeconds

        If diff < 0 Then
            Return -1
        ElseIf diff = 0 Then
            Return 0
        Else
            Return 1
        End If

    End Function
End Class
