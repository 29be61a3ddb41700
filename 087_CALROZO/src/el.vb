''' <summary>
''' Art des 3D-Rahmens für ModRegion.Draw3DBorder (togglemode): 1 erhaben (Eingabefeld), 0 flach.
''' </summary>
Public Enum el
    HalbeWoelbung = 0
    EinhalbeWoelbung = 1
End Enum
