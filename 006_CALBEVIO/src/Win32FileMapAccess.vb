''' <summary>
''' Win32 file-mapping access rights as flags, combinable with Or.
''' </summary>
<Flags>
Friend Enum Win32FileMapAccess
    FILE_MAP_COPY = &H1
    FILE_MAP_WRITE = &H2
    FILE_MAP_READ = &H4
    FILE_MAP_ALL_ACCESS = &HF0000 Or &H1 Or &H2 Or &H4 Or &H8 Or &H10
    File_MAP_READ_WRITE = (&H4 Or &H2)
End Enum
