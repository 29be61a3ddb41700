''' <summary>
''' How a block's FB_Threaded answers: the runtime calls FB_Execute from its own loop only for NonThreaded (0).
''' </summary>
Public Enum THREADED
    NonThreaded = 0
End Enum
