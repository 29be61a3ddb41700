''' <summary>
''' GetCallingMethod returns Nothing for any index, so every caller must handle a null result.
''' </summary>
Friend Module Debugging_Helper

    <System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)>
    Public Function GetCallingMethod(Optional ByVal index As Integer = 0) As System.Reflection.MethodBase
        Return Nothing
    End Function
End Module
