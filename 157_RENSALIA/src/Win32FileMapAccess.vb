''' <summary>
''' Bit flags for file-mapping view access; read-write combines the read and write bits.
''' </summary>
<Flags>
Friend Enum Win32FileMapAccess As Integer
    FILE_MAP_COPY = &H1
    FILE_MAP_WRITE = &H2
    FILE_MAP_READ = &H4
    FILE_MAP_ALL_ACCESS = &HF001F
    File_MAP_READ_WRITE = FILE_MAP_READ Or FILE_MAP_WRITE
End Enum
