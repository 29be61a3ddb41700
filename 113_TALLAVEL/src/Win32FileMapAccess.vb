' Access-right bit flags for file mappings; &H6 combines read &H4 and write &H2.
Imports System
<Flags()>
Friend Enum Win32FileMapAccess As Integer
    FILE_MAP_COPY = &H1
    FILE_MAP_WRITE = &H2
    FILE_MAP_READ = &H4
    FILE_MAP_ALL_ACCESS = &HF001F
    File_MAP_READ_WRITE = &H6
End Enum
