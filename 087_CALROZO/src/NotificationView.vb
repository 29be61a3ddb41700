''' <summary>
''' Ansicht der Meldungsprotokolle in LogView.
''' </summary>
Public Enum NotificationView
    NotificationLOG
    NotificationStatisticTable
    NotificationStatisticChart
End Enum
