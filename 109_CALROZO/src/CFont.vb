''' <summary>
''' Declares Win32 rectangle, font and text-metric layouts, the text-alignment flags, and
''' platform-call bindings for pens, device contexts, text drawing and alignment. Each native
''' function is declared twice under the same entry-point name: the CE-suffixed copy binds to
''' coredll.dll, the other to the desktop user32.dll or gdi32.dll, so callers pick the set for the
''' running platform. The bindings are Private, so only code in this module can call them. The
''' structures use default sequential layout, so their field order is their memory order when
''' marshalled.
''' </summary>
Module CFont
    ''' <summary>
    ''' Edges in left, top, right, bottom order, four Integers, 16 bytes in all, matching the native
    ''' rectangle that DrawText fills or reads.
    ''' </summary>
    Structure RECT1
        Dim Left As Integer
        Dim Top As Integer
        Dim Right As Integer
        Dim Bottom As Integer
    End Structure
    ''' <summary>
    ''' Bit flags for SetTextAlign; center (6) contains the right bit (2), so a flag test must check
    ''' center before right or a centered value reads as right-aligned.
    ''' </summary>
    Public Const TA_Left = 0
    Public Const TA_Center = 6
    Public Const TA_Right = 2
    ''' <summary>
    ''' The face name is spelled out as 32 single-byte fields, not an array, so the structure keeps
    ''' a fixed inline size of 60 bytes (20 in Integers, 8 in attribute bytes, 32 in name). At one
    ''' byte per character with a terminating zero, the longest name that fits is 31 characters.
    ''' </summary>
    Public Structure LOGFONT
        Dim lfHeight As Integer
        Dim lfWidth As Integer
        Dim lfEscapement As Integer
        Dim lfOrientation As Integer
        Dim lfWeight As Integer
        Dim lfItalic As Byte
        Dim lfUnderline As Byte
        Dim lfStrikeOut As Byte
        Dim lfCharSet As Byte
        Dim lfOutPrecision As Byte
        Dim lfClipPrecision As Byte
        Dim lfQuality As Byte
        Dim lfPitchAndFamily As Byte
        Dim lfFaceName1 As Byte
        Dim lfFaceName2 As Byte
        Dim lfFaceName3 As Byte
        Dim lfFaceName4 As Byte
        Dim lfFaceName5 As Byte
        Dim lfFaceName6 As Byte
        Dim lfFaceName7 As Byte
        Dim lfFaceName8 As Byte
        Dim lfFaceName9 As Byte
        Dim lfFaceName10 As Byte
        Dim lfFaceName11 As Byte
        Dim lfFaceName12 As Byte
        Dim lfFaceName13 As Byte
        Dim lfFaceName14 As Byte
        Dim lfFaceName15 As Byte
        Dim lfFaceName16 As Byte
        Dim lfFaceName17 As Byte
        Dim lfFaceName18 As Byte
        Dim lfFaceName19 As Byte
        Dim lfFaceName20 As Byte
        Dim lfFaceName21 As Byte
        Dim lfFaceName22 As Byte
        Dim lfFaceName23 As Byte
        Dim lfFaceName24 As Byte
        Dim lfFaceName25 As Byte
        Dim lfFaceName26 As Byte
        Dim lfFaceName27 As Byte
        Dim lfFaceName28 As Byte
        Dim lfFaceName29 As Byte
        Dim lfFaceName30 As Byte
        Dim lfFaceName31 As Byte
        Dim lfFaceName32 As Byte
    End Structure

    ''' <summary>
    ''' Must equal the number of lfFaceName fields above; change both together.
    ''' </summary>
    Public Const LF_FACESIZE = 32

    ''' <summary>
    ''' Eleven Integers followed by nine Bytes, with character fields one byte wide.
    ''' </summary>
    Structure TEXTMETRIC
        Dim tmHeight As Integer
        Dim tmAscent As Integer
        Dim tmDescent As Integer
        Dim tmInternalLeading As Integer
        Dim tmExternalLeading As Integer
        Dim tmAveCharWidth As Integer
        Dim tmMaxCharWidth As Integer
        Dim tmWeight As Integer
        Dim tmOverhang As Integer
        Dim tmDigitizedAspectX As Integer
        Dim tmDigitizedAspectY As Integer
        Dim tmFirstChar As Byte
        Dim tmLastChar As Byte
        Dim tmDefaultChar As Byte
        Dim tmBreakChar As Byte
        Dim tmItalic As Byte
        Dim tmUnderlined As Byte
        Dim tmStruckOut As Byte
        Dim tmPitchAndFamily As Byte
        Dim tmCharSet As Byte
    End Structure

    Private Declare Function CreatePenCE Lib "coredll.dll" Alias "CreatePen" (ByVal p0 As Integer, ByVal p1 As Integer, ByVal p2 As Integer) As IntPtr
    Private Declare Function CreatePen Lib "gdi32.dll" (ByVal p0 As Integer, ByVal p1 As Integer, ByVal p2 As Integer) As IntPtr

    ''' <summary>
    ''' A DC from GetDC must be returned through the ReleaseDC of the same library, with the same
    ''' window handle.
    ''' </summary>
    Private Declare Function GetDCCE Lib "coredll.dll" Alias "GetDC" (ByVal p0 As IntPtr) As IntPtr
    Private Declare Function GetDC Lib "user32.dll" (ByVal p0 As IntPtr) As IntPtr

    Private Declare Function ReleaseDCCE Lib "coredll.dll" Alias "ReleaseDC" (ByVal p0 As IntPtr, ByVal p1 As IntPtr) As IntPtr
    Private Declare Function ReleaseDC Lib "user32.dll" (ByVal p0 As IntPtr, ByVal p1 As IntPtr) As IntPtr

    ''' <summary>
    ''' The string goes in by value; the rectangle goes as an IntPtr, so callers must pass a pointer
    ''' to unmanaged memory holding a RECT1 rather than the structure itself.
    ''' </summary>
    Private Declare Auto Function DrawTextCE Lib "coredll.dll" Alias "DrawTextW" (ByVal p0 As IntPtr, ByVal p1 As String, ByVal p2 As Integer, ByVal p3 As IntPtr, ByVal p4 As Integer) As IntPtr
    Private Declare Auto Function DrawText Lib "user32.dll" Alias "DrawTextW" (ByVal p0 As IntPtr, ByVal p1 As String, ByVal p2 As Integer, ByVal p3 As IntPtr, ByVal p4 As Integer) As IntPtr

    ''' <summary>
    ''' Returns the previous alignment flags, which a caller can pass back to restore the DC's state
    ''' after drawing.
    ''' </summary>
    Private Declare Function SetTextAlignCE Lib "coredll.dll" Alias "SetTextAlign" (ByVal p0 As IntPtr, ByVal p1 As Integer) As Integer
    Private Declare Function SetTextAlign Lib "gdi32.dll" (ByVal p0 As IntPtr, ByVal p1 As Integer) As Integer

    Public Sub DrawTextRotate(ByRef m_Graphics As System.Drawing.Graphics, ByVal m_hwndForm As IntPtr, ByVal m_Text As String, ByVal Fontname As String, ByVal FontSize As Integer, ByVal FontStyle1 As System.Drawing.FontStyle, ByVal FontColor As Integer, ByVal m_degRotate As Integer, ByVal x As Integer, ByVal y As Integer, ByVal Breite As Integer, ByVal Höhe As Integer, ByVal Ausrichtung As Integer)
    End Sub

    Public Sub DrawTextExt(ByRef m_Graphics As System.Drawing.Graphics, ByVal m_hwndForm As IntPtr, ByVal m_Text As String, ByVal Fontname As String, ByVal FontSize As Integer, ByVal FontStyle1 As System.Drawing.FontStyle, ByVal FontColor As Integer, ByVal m_degRotate As Integer, ByVal x As Integer, ByVal y As Integer, ByVal Breite As Integer, ByVal Höhe As Integer, ByVal Ausrichtung As Integer)
    End Sub

    ''' <summary>
    ''' Overload taking a ready Font and a Color instead of a face name, size, style and integer
    ''' color.
    ''' </summary>
    Public Sub DrawTextExt(ByVal g As System.Drawing.Graphics, ByVal ft As Font, ByVal m_Text As String, ByVal FontColor As System.Drawing.Color, ByVal m_degRotate As Integer, ByVal x As Integer, ByVal y As Integer)
    End Sub
End Module
