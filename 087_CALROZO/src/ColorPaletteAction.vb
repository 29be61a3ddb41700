''' <summary>
''' Import oder Export im frmColorPaletteManager.
''' </summary>
Public Enum ColorPaletteAction
    Import
    Export
End Enum
