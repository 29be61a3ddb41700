''' <summary>
''' Befehl an den DBDataProvider.
''' </summary>
Public Enum DBProviderMode
    Query
    AcceptChanges
    DiscardChanges
    NewRecord
    DeleteRecord
    FirstRecord
    PreviousRecord
    NextRecord
    LastRecord
End Enum
