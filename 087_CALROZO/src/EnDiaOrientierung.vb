''' <summary>
''' Lage des Zeigers im Liniendiagramm (LDInfo.Orientierung aus TextPara(2)); 0 und 1 waagerecht,
''' 2 und 3 senkrecht, wie im Projekt-Editor.
''' </summary>
Public Enum EnDiaOrientierung
    ZeigerunterWert_hs = 0
    ZeigerimWert_re = 1
    ZeigerunterWert_ob = 2
    ZeigerimWert_un = 3
End Enum
