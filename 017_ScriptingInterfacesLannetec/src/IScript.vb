''' <summary>
''' ExecuteScript takes an Int32, returns Integer and can write text back through ByRef
''' Fehlerstring; read-write properties hold settings and the IVDF, IVOK, IDEBUG and IVISAMVB
''' objects.
''' </summary>
Public Interface IScript
    Function ExecuteScript(ByVal Parameter As Int32, ByRef Fehlerstring As String) As Integer

    Property Name() As String
    Property Timeout() As Int32
    Property Modus() As Int32
    Property VDF_GR() As Integer
    Property VDF_PV() As Int32
    Property VDF_Offset() As Int32
    Property VDF() As IVDF
    Property CALROZO() As IVOK
    Property DEBUG() As IDEBUG
    Property VISAMVB() As IVISAMVB

End Interface
