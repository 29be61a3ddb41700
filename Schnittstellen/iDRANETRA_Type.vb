''' <summary>
''' A device driver (DRANETRA_&lt;n&gt;.dll) as the runtime's initKanäle and Cvkm use it.
''' iVKKInit: 1 COM number, 4 retries, 7 high/low flag, 9 init error, 19 debug.
''' iVKKDat: 1 job type (2 read, 3 write), 13 GR, 14 PV, 15 VarTyp, 22 station, 23 Datenbereich, 24 offset, 25 count, data from 30.
''' </summary>
Public Interface iDRANETRA_Type
    Property HostCallBack() As iDRANETRA_Status
    ReadOnly Property DRANETRA_Version() As String
    Sub DRANETRA_INIT(ByVal KanalNR As Short, ByRef iVKKInit() As Short)
    Sub DRANETRA_Auftrag(ByVal AuftragNR As Short, ByRef iVKKDat() As Short, ByVal sServerName As String, ByVal sTopicName As String, ByVal sGlobalName As String)
    Sub DRANETRA_Beenden(ByRef iVKKInit() As Short)
End Interface
