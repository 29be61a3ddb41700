''' <summary>
''' Verhalten beim Überschreiben eines Rezepts; Feldwert 0 = Yes, 2 = No, sonst Ask (frmRuntime.Widgets).
''' </summary>
Public Enum OverwriteRecipeMode
    Yes
    Ask
    No
End Enum
