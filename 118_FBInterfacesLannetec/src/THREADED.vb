''' <summary>
''' How a block's FB_Threaded answers: the runtime calls FB_Execute from its own loop only for NonThreaded (0).
''' </summary>
Public Enum THREADED
    NonThreaded = 0
    'Namen anderer Bausteingenerationen (eTHREADED in 028, VThreadApi in 154), dort per Projekt-Import auf THREADED gelegt
    EnableIfExecute = 0
    notThreaded = 0
End Enum
