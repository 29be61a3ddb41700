' Combinable bit flags for a Win32 file-mapping view access mask.
Option Explicit On
Option Strict On

<Flags>
Friend Enum Win32FileMapAccess As Integer
	FILE_MAP_COPY = &H1
	FILE_MAP_WRITE = &H2
	FILE_MAP_READ = &H4
	FILE_MAP_ALL_ACCESS = &HF001F
	''' <summary>
	''' Evaluates to &amp;H6, the read and write bits together.
	''' </summary>
	File_MAP_READ_WRITE = (FILE_MAP_READ Or FILE_MAP_WRITE)
End Enum
