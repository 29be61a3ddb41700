''' <summary>
''' Access flags for mapped file views; File_MAP_READ_WRITE (&amp;H6) equals FILE_MAP_WRITE
''' (&amp;H2) Or FILE_MAP_READ (&amp;H4).
''' </summary>
<Flags>
Friend Enum Win32FileMapAccess
    FILE_MAP_COPY = &H0001
    FILE_MAP_WRITE = &H0002
    FILE_MAP_READ = &H0004
    FILE_MAP_ALL_ACCESS = &HF001F
    File_MAP_READ_WRITE = &H6
End Enum
