''' <summary>
''' Umschalttaste einer Funktionstaste (Hotkey.Modifier): 0 keine, 1 Alt, 2 Strg, 3 Umschalt.
''' </summary>
Public Enum hkModifier
    Unbenutzt = 0
    Alt = 1
    Ctrl = 2
    Shift = 3
End Enum
