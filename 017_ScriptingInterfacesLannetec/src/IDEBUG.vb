''' <summary>
''' Declares two members: DPrint takes a String, DClS takes nothing.
''' </summary>
Public Interface IDEBUG
    Sub DPrint(ByVal DebugWert As String)
    Sub DClS()

End Interface
