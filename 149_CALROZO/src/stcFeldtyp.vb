''' <summary>
''' Assigns each named field kind a fixed, unique integer code; codes are sparse and listed out of
''' numeric order (13 and 14 follow 20), so converting any unlisted integer, such as 2, still yields
''' an unnamed value of this type.
''' </summary>
Public Enum stcFeldtyp
        PROT_FORMFARBSCHALTER = 0
        PROT_SCHALTER = 1
        PROT_DEZIMAL = 3
        PROT_ANALOGBALKEN = 4
        PROT_MELDETEXT = 5
        PROT_MENU = 6
        PROT_AUFRUF = 7
        PROT_ENDE = 8
        PROT_ASCII_ZEICHENKETTE = 16
        PROT_PROFORMAT = 20
        PROT_ZEIT = 13
        PROT_DATUM = 14
        PROT_LINIENANIMATION = 17
        PROT_TASTER = 19
        PROT_LINIENDIAGRAMM = 21
        PROT_Symbolanimation = 22
        PROT_TASTENTRANSFER = 24
        PROT_DBReport = 25
        PROT_KREISZEIGER = 27
        PROT_BLOCK = 26
        PROT_BEZEICHNUNG = 30
        PROT_MENUSCHALTER = 31
        PROT_LINIENSCHREIBER = 34
        PROT_SCALA = 35
        PROT_SYSTEMFELD = 37
        PROT_CHART = 39
    End Enum
