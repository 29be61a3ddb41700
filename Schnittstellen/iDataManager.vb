''' <summary>
''' The data manager a host hands to a driver's DRANETRA_Beginn (106_DRANETRA55). No caller uses a member of it.
''' </summary>
Public Interface iDataManager
End Interface
