''' <summary>
''' Two members: DPrint takes one String, DClS takes none; IFB exposes an instance.
''' </summary>
Public Interface IDEBUG
    Sub DPrint(ByVal DebugWert As String)
    Sub DClS()
End Interface
