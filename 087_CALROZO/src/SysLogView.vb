''' <summary>
''' System- oder Benutzerprotokoll in LogView.
''' </summary>
Public Enum SysLogView
    SysLOG
    UserLOG
End Enum
