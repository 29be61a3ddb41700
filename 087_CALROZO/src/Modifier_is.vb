''' <summary>
''' Umschalttaste einer Funktionstaste (frmRuntime._hotkey.Modifier), Werte wie hkModifier.
''' </summary>
Public Enum Modifier_is
    None = 0
    Alt = 1
    Control = 2
    Shift = 3
End Enum
