''' <summary>
''' Bit flags for Win32 file-mapping view access; Flags allows combining them with Or, as the
''' read-write and all-access members do.
''' </summary>
<Flags()> _
Friend Enum Win32FileMapAccess As Integer
    FILE_MAP_COPY = &H1
    FILE_MAP_WRITE = &H2
    FILE_MAP_READ = &H4
    FILE_MAP_ALL_ACCESS = &HF0000 Or &H1 Or &H2 Or &H4 Or &H8 Or &H10
    File_MAP_READ_WRITE = FILE_MAP_READ Or FILE_MAP_WRITE
End Enum
