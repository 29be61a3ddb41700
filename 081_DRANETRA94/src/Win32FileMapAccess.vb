<Flags>
Friend Enum Win32FileMapAccess As Integer
    ''' <summary>
    ''' Copy-on-write view: writes go to a private copy, not the file or other processes.
    ''' </summary>
    FILE_MAP_COPY = &H1
    ''' <summary>
    ''' A read/write view of the file is mapped. The file view can be shared with other processes that have
    ''' access to the same memory mapped file object. The memory-mapped file object must be created with
    ''' PAGE_READWRITE protection. This gives you write access to the file view even if the file handle was
    ''' created as read-only.
    ''' </summary>
    FILE_MAP_WRITE = &H2
    ''' <summary>
    ''' A read-only view of the file is mapped. The file view can be shared with other processes that have
    ''' access to the same memory mapped file object. Any attempt to write to the file view fails with
    ''' STATUS_ACCESS_VIOLATION.The file mapping object is created with PAGE_READONLY protection. However,
    ''' the file is opened with GENERIC_WRITE and GENERIC_READ access.
    ''' </summary>
    FILE_MAP_READ = &H4
    ''' <summary>
    ''' Also carries standard access rights, so this is wider than File_MAP_READ_WRITE, not
    ''' equal to it.
    ''' </summary>
    FILE_MAP_ALL_ACCESS = &HF001F
    ''' <summary>
    ''' Same as Read Write
    ''' </summary>
    File_MAP_READ_WRITE = FILE_MAP_READ Or FILE_MAP_WRITE
End Enum
