' Declares native calls for pens, device contexts, text drawing and text alignment twice each:
' once against coredll.dll for Windows CE, and once against the desktop user32.dll and gdi32.dll.
' Public routines take text, a font description, a rotation angle and a position. Private helpers
' repeat the native signatures without the platform prefix. LOGFONT, RECT1 and TEXTMETRIC
' reproduce the native memory layouts these calls exchange.
Imports System
Imports System.Drawing
Imports System.Runtime.InteropServices

Public Module CFont
    'Ausrichtung
    Public Const TA_Left As Integer = 0
    ''' <summary>
    ''' The alignment values are not separate bits: centre (6) contains the right bit (2), so 6 And
    ''' TA_Right gives 2, and a bit test for right alignment also matches centre.
    ''' </summary>
    Public Const TA_Center As Integer = 6
    Public Const TA_Right As Integer = 2
    ''' <summary>
    ''' A face name holds at most 32 bytes including its terminating null, matching the 32
    ''' lfFaceName fields in LOGFONT.
    ''' </summary>
    Public Const LF_FACESIZE As Integer = 32

    ''' <summary>
    ''' Each call gets a platform prefix and an Alias to the same export because two Declares with
    ''' one name and signature cannot share a module; calling the one whose library is absent on the
    ''' running platform throws when it is invoked.
    ''' </summary>
    Private Declare Function WinCE_CreatePen Lib "coredll.dll" _
                     Alias "CreatePen" (ByVal penStyle As Int32, ByVal width As _
                     Int32, ByVal color As Int32) As IntPtr

    Private Declare Function Win32_CreatePen Lib "gdi32.dll" _
                         Alias "CreatePen" (ByVal penStyle As Int32, ByVal width As _
                         Int32, ByVal color As Int32) As IntPtr

    Private Declare Function WinCE_GetDC Lib "coredll.dll" _
                        Alias "GetDC" (ByVal hWnd As IntPtr) As IntPtr

    Private Declare Function Win32_GetDC Lib "user32.dll" _
                        Alias "GetDC" (ByVal hWnd As IntPtr) As IntPtr

    Private Declare Function WinCE_ReleaseDC Lib "coredll.dll" _
                        Alias "ReleaseDC" (ByVal hWnd As IntPtr, ByVal hDC As IntPtr) As IntPtr

    Private Declare Function Win32_ReleaseDC Lib "user32.dll" _
                     Alias "ReleaseDC" (ByVal hWnd As IntPtr, ByVal hDC As IntPtr) As IntPtr

    ''' <summary>
    ''' lprc is an IntPtr, so the caller must pass a pointer to unmanaged memory laid out like
    ''' RECT1, which DrawText may write back to; a cbCount of -1 means the string is
    ''' null-terminated.
    ''' </summary>
    Private Declare Auto Function WinCE_DrawText Lib "coredll.dll" _
                    Alias "DrawTextW" (ByVal hDC As IntPtr, ByVal lpString As String, _
                    ByVal cbCount As Int32, ByVal lprc As IntPtr, ByVal uFormat As Int32) As IntPtr

    Private Declare Auto Function Win32_DrawText Lib "user32.dll" _
                    Alias "DrawTextW" (ByVal hDC As IntPtr, ByVal lpString As String, _
                    ByVal cbCount As Int32, ByVal lprc As IntPtr, ByVal uFormat As Int32) As IntPtr

    ''' <summary>
    ''' Returns the device context's previous alignment flags; Align takes the TA_ values above.
    ''' </summary>
    Private Declare Function WinCE_SetTextAlign Lib "coredll.dll" _
                        Alias "SetTextAlign" (ByVal hdc As IntPtr, _
                        ByVal Align As Int32) As Int32

    Private Declare Function Win32_SetTextAlign Lib "gdi32.dll" _
                            Alias "SetTextAlign" (ByVal hdc As IntPtr, _
                            ByVal Align As Int32) As Int32
#Disable Warning BC42309 ' XML-Kommentar fehlt für Sichtbarmachungsebene "public", auf die durch den Konvertierungstyp verwiesen wurde.
    ''' <summary>
    ''' The Graphics is passed ByRef, so assigning to it here would replace the caller's variable;
    ''' the angle, position, box size (Breite, Höhe) and Ausrichtung are passed by value.
    ''' </summary>
    Sub DrawTextRotate(ByRef m_Graphics As Graphics, ByVal m_hwndForm As IntPtr, ByVal m_Text As String, ByVal Fontname As String, ByVal FontSize As Integer, ByVal FontStyle1 As FontStyle, ByVal FontColor As Integer, ByVal m_degRotate As Int32 _
   , ByVal x As Int32, ByVal y As Integer, ByVal Breite As Integer, ByVal Höhe As Integer, ByVal Ausrichtung As Integer)
    End Sub

    ''' <summary>
    ''' Has exactly the parameter list of DrawTextRotate.
    ''' </summary>
    Sub DrawTextExt(ByRef m_Graphics As Graphics, ByVal m_hwndForm As IntPtr, ByVal m_Text As String, ByVal Fontname As String, ByVal FontSize As Integer, ByVal FontStyle1 As FontStyle, ByVal FontColor As Integer, ByVal m_degRotate As Int32 _
  , ByVal x As Int32, ByVal y As Integer, ByVal Breite As Integer, ByVal Höhe As Integer, ByVal Ausrichtung As Integer)
    End Sub

    ''' <summary>
    ''' This overload takes managed Font and Color objects instead of a face name, size, style and
    ''' integer colour, and has no window handle or box, only an x/y point.
    ''' </summary>
    Sub DrawTextExt(ByVal g As Graphics, ByVal ft As Font, ByVal m_Text As String, ByVal FontColor As Color, ByVal m_degRotate As Int32 _
 , ByVal x As Int32, ByVal y As Integer)
    End Sub

    ''' <summary>
    ''' Takes the size as Single and the angle in whole degrees, while LOGFONT's lfEscapement counts
    ''' tenths of a degree.
    ''' </summary>
    Private Function CreateFont(ByVal hdcDevice As IntPtr, ByVal strFace As String, _
    ByVal sinSize As Single, ByVal FontStyle As Int32, ByVal degrees As Int32) As IntPtr
        Return IntPtr.Zero
    End Function

    ''' <summary>
    ''' Same name and parameters as the two CreatePen declares without the prefix; the body returns
    ''' IntPtr.Zero, the null handle.
    ''' </summary>
    Private Function CreatePen(ByVal penStyle As Integer, ByVal width As Integer, ByVal color As Integer) As IntPtr
#Disable Warning BC42105 ' Funktion ohne Rückgabewert kann keinen Wert zurückgeben.
        Return IntPtr.Zero
#Enable Warning BC42105 ' Funktion ohne Rückgabewert kann keinen Wert zurückgeben.
    End Function

    Private Function GetDC(ByVal hWnd As IntPtr) As IntPtr
#Disable Warning BC42105 ' Funktion ohne Rückgabewert kann keinen Wert zurückgeben.
        Return IntPtr.Zero
#Enable Warning BC42105 ' Funktion ohne Rückgabewert kann keinen Wert zurückgeben.
    End Function

    Private Function ReleaseDC(ByVal hWnd As IntPtr, ByVal hDC As IntPtr) As IntPtr
#Disable Warning BC42105 ' Funktion ohne Rückgabewert kann keinen Wert zurückgeben.
        Return IntPtr.Zero
#Enable Warning BC42105 ' Funktion ohne Rückgabewert kann keinen Wert zurückgeben.
    End Function

    ''' <summary>
    ''' Takes the rectangle ByRef as RECT1, where the declares take an IntPtr.
    ''' </summary>
    Private Function DrawText(ByVal hDC As IntPtr, ByVal lpString As String, _
                              ByVal cbCount As Integer, ByRef lprc As RECT1, _
                              ByVal uFormat As Integer) As IntPtr
#Disable Warning BC42105 ' Funktion ohne Rückgabewert kann keinen Wert zurückgeben.
        Return IntPtr.Zero
#Enable Warning BC42105 ' Funktion ohne Rückgabewert kann keinen Wert zurückgeben.
    End Function
    Private Function SetTextAlign(ByVal hdc As IntPtr, ByVal Align As Integer) As Integer
        Return 0
    End Function


    ''' <summary>
    ''' Matches the ANSI LOGFONT layout: five 32-bit fields, eight one-byte fields, then 32
    ''' face-name bytes, 60 bytes in all (5 × 4 + 8 + 32). Separate Byte fields keep the name
    ''' inline, which an array field would only do with a MarshalAs attribute.
    ''' </summary>
    Public Structure LOGFONT
        ''' <summary>
        ''' A negative value requests a character height and a positive one a cell height, both in
        ''' logical units.
        ''' </summary>
        Public lfHeight As Integer
        Public lfWidth As Integer
        ''' <summary>
        ''' Tenths of a degree, counter-clockwise from the x axis, so 90 degrees is 900.
        ''' </summary>
        Public lfEscapement As Integer
        Public lfOrientation As Integer
        ''' <summary>
        ''' Ranges from 0 to 1000; 400 is normal and 700 is bold.
        ''' </summary>
        Public lfWeight As Integer
        ''' <summary>
        ''' Any nonzero value turns the attribute on.
        ''' </summary>
        Public lfItalic As Byte
        Public lfUnderline As Byte
        Public lfStrikeOut As Byte
        Public lfCharSet As Byte
        Public lfOutPrecision As Byte
        Public lfClipPrecision As Byte
        Public lfQuality As Byte
        Public lfPitchAndFamily As Byte
        ''' <summary>
        ''' Null-terminated name bytes, so at most 31 characters fit before the null.
        ''' </summary>
        Public lfFaceName1 As Byte
        Public lfFaceName2 As Byte
        Public lfFaceName3 As Byte
        Public lfFaceName4 As Byte
        Public lfFaceName5 As Byte
        Public lfFaceName6 As Byte
        Public lfFaceName7 As Byte
        Public lfFaceName8 As Byte
        Public lfFaceName9 As Byte
        Public lfFaceName10 As Byte
        Public lfFaceName11 As Byte
        Public lfFaceName12 As Byte
        Public lfFaceName13 As Byte
        Public lfFaceName14 As Byte
        Public lfFaceName15 As Byte
        Public lfFaceName16 As Byte
        Public lfFaceName17 As Byte
        Public lfFaceName18 As Byte
        Public lfFaceName19 As Byte
        Public lfFaceName20 As Byte
        Public lfFaceName21 As Byte
        Public lfFaceName22 As Byte
        Public lfFaceName23 As Byte
        Public lfFaceName24 As Byte
        Public lfFaceName25 As Byte
        Public lfFaceName26 As Byte
        Public lfFaceName27 As Byte
        Public lfFaceName28 As Byte
        Public lfFaceName29 As Byte
        Public lfFaceName30 As Byte
        Public lfFaceName31 As Byte
        Public lfFaceName32 As Byte
    End Structure

    ''' <summary>
    ''' Same field order as the Win32 RECT; GDI treats Right and Bottom as exclusive edges.
    ''' </summary>
    Public Structure RECT1
        Public Left As Integer
        Public Top As Integer
        Public Right As Integer
        Public Bottom As Integer
    End Structure

    ''' <summary>
    ''' Matches the ANSI TEXTMETRIC layout, eleven Int32 fields followed by nine bytes; tmHeight
    ''' equals tmAscent plus tmDescent, for example 13 + 3 = 16.
    ''' </summary>
    Public Structure TEXTMETRIC
        Public tmHeight As Int32
        Public tmAscent As Int32
        Public tmDescent As Int32
        Public tmInternalLeading As Int32
        Public tmExternalLeading As Int32
        Public tmAveCharWidth As Int32
        Public tmMaxCharWidth As Int32
        Public tmWeight As Int32
        Public tmOverhang As Int32
        Public tmDigitizedAspectX As Int32
        Public tmDigitizedAspectY As Int32
        ''' <summary>
        ''' One byte each, so these character codes can only range from 0 to 255.
        ''' </summary>
        Public tmFirstChar As Byte
        Public tmLastChar As Byte
        Public tmDefaultChar As Byte
        Public tmBreakChar As Byte
        Public tmItalic As Byte
        Public tmUnderlined As Byte
        Public tmStruckOut As Byte
        Public tmPitchAndFamily As Byte
        Public tmCharSet As Byte
    End Structure
#Enable Warning BC42309 ' XML-Kommentar fehlt für Sichtbarmachungsebene "public", auf die durch den Konvertierungstyp verwiesen wurde.

End Module
