''' <summary>
''' Bit flags for Win32 file-mapping access rights, combinable with Or; File_MAP_READ_WRITE is read
''' (4) Or write (2), giving 6.
''' </summary>
<Flags()> _
Friend Enum Win32FileMapAccess As Integer
    FILE_MAP_COPY = &H1
    FILE_MAP_WRITE = &H2
    FILE_MAP_READ = &H4
    FILE_MAP_ALL_ACCESS = &HF001F
    File_MAP_READ_WRITE = (FILE_MAP_READ Or FILE_MAP_WRITE)
End Enum
