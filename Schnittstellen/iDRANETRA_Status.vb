''' <summary>
''' Host side of a driver: the runtime's CCallBack. A driver reports errors, finished jobs and events through it.
''' </summary>
Public Interface iDRANETRA_Status
    Sub DRANETRA_Fehler(ByVal KanalNR As Short, ByVal sFehler As String, ByVal iFehlerNR As Short, ByRef iVKKDat() As Short)
    Sub DRANETRA_AuftragFertig(ByVal KanalNR As Short, ByVal AuftragNR As Short, ByRef iVKKDat() As Short)
    Sub DRANETRA_Ereignis(ByVal KanalNR As Short, ByRef iVDF() As Short)
End Interface
