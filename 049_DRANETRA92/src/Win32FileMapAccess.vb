''' <summary>
''' Combinable file-mapping access flags; the read-write member is write Or read, so 2 Or 4 = 6.
''' </summary>
<Flags()>
Friend Enum Win32FileMapAccess As Integer
    FILE_MAP_COPY = &H1
    FILE_MAP_WRITE = &H2
    FILE_MAP_READ = &H4
    FILE_MAP_ALL_ACCESS = &HF001F

    File_MAP_READ_WRITE = FILE_MAP_WRITE Or FILE_MAP_READ 'dual

End Enum
