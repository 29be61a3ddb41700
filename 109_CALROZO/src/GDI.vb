' Declares two parallel sets of native GDI entry points with matching names and signatures, so
' callers can pick one class by platform. GDIWinCE binds everything to coredll.dll on Windows CE,
' and GDIWin32 splits the same calls between gdi32.dll and user32.dll. Each class also has GetHwnd
' overloads that read a private window-handle field by reflection. The handles these functions
' return belong to the caller. Window DCs go back through ReleaseDC, memory DCs through DeleteDC,
' and pens, brushes and bitmaps through DeleteObject once they are no longer selected into a DC.
Imports System.Runtime.InteropServices
Imports System.Runtime


''' <summary>
'''  Ersatzfunktionen für Paint und GDI-Routinen
'''  Gemeinsame Funktionen der plattformabhängigen GDI-Framework-Teile
'''  Nur Wrapper um die Apis
''' </summary>
Public Class GDIWinCE

   'Win32 Api declarations
#Region "Win32 API's"
   ''' <summary>
   ''' Win32 API's, die in allem benötigt werden, für GDI
   ''' </summary>
   'Paint-Funktion (GDI)    
   Public Declare Function CreateCompatibleBitmap Lib "coredll.dll" (ByVal hdc As IntPtr, ByVal width As Int32, ByVal height As Int32) As IntPtr
   ''' <summary>
   ''' eRop is the raster operation applied when source pixels are combined with the destination,
   ''' and a False result means the copy failed.
   ''' </summary>
   Public Declare Function BitBlt Lib "coredll.dll" (ByVal hdcDest As IntPtr, ByVal nxDest As Int32, ByVal dyDest As Int32, ByVal nWidth As Int32, ByVal nHeight As Int32, ByVal hdcSrc As IntPtr, ByVal nxSrc As Int32, ByVal nySrc As Int32, ByVal eRop As Int32) As Boolean
   ''' <summary>
   ''' Scales the source rectangle to the destination size, so passing equal sizes makes it behave
   ''' like BitBlt.
   ''' </summary>
   Public Declare Function StretchBlt Lib "coredll.dll" (ByVal hdcDest As IntPtr, ByVal nXOriginDest As Int32, ByVal nYOriginDest As Int32, ByVal nWidthDest As Int32, ByVal nHeightDest As Int32, ByVal hdcSrc As System.IntPtr, ByVal nXOriginSrc As Int32, ByVal nYOriginSrc As Int32, ByVal nWidthSrc As Int32, ByVal nHeightSrc As Int32, ByVal dwRop As Int32) As Boolean
   ''' <summary>
   ''' Returns a bitmap handle, or zero on failure, which the caller frees with DeleteObject.
   ''' </summary>
   Public Declare Function SHLoadDIBitmap Lib "coredll.dll" (ByVal szFileName As String) As IntPtr
   ''' <summary>
   ''' A DC from GetWindowDC must be given back with ReleaseDC using the same window handle.
   ''' </summary>
   Public Declare Function GetWindowDC Lib "coredll" (ByVal hWnd As IntPtr) As IntPtr
   ''' <summary>
   ''' A DC from CreateCompatibleDC is released with DeleteDC, not ReleaseDC.
   ''' </summary>
   Public Declare Function CreateCompatibleDC Lib "coredll" (ByVal hdc As IntPtr) As IntPtr
   Public Declare Function ReleaseDC Lib "coredll" (ByVal hWnd As IntPtr, ByVal hDC As IntPtr) As Int32
   Public Declare Function DeleteDC Lib "coredll" (ByVal hdc As IntPtr) As Boolean

   ''' <summary>
   ''' Each Point marshals as two Int32 values, matching a native POINT, and cPoints sets how many
   ''' of them are drawn.
   ''' </summary>
   Public Declare Function Polyline Lib "coredll.dll" (ByVal hdc As IntPtr, ByVal points() As System.Drawing.Point, ByVal cPoints As Int32) As Boolean
   ''' <summary>
   ''' Returns the object previously selected, which should be selected back before the new pen,
   ''' brush or bitmap is deleted.
   ''' </summary>
   Public Declare Function SelectObject Lib "coredll" (ByVal hDC As IntPtr, ByVal hObj As IntPtr) As IntPtr
   Public Declare Function DeleteObject Lib "coredll" (ByVal hObj As IntPtr) As Boolean
   Public Declare Function FillRect Lib "coredll.dll" (ByVal hdc As IntPtr, ByRef rect As RECT, ByVal hbrush As IntPtr) As Int32
   Public Declare Function GetCapture Lib "coredll.dll" () As IntPtr
   ''' <summary>
   ''' Color is a COLORREF laid out as 0x00BBGGRR, so pure red is &amp;HFF (255), while Color.ToArgb
   ''' orders the bytes alpha, red, green, blue.
   ''' </summary>
   Public Declare Function CreatePen Lib "coredll" (ByVal penStyle As Int32, ByVal width As Int32, ByVal color As Int32) As IntPtr
   Public Declare Function CreateSolidBrush Lib "coredll" (ByVal color As Int32) As IntPtr


#End Region

#Region "Hilfsroutinen"
   ''' <summary>
   ''' Reflection looks for the non-public field m_hwnd declared on the control's exact runtime type
   ''' only; if GetField finds nothing, calling GetValue on Nothing throws a NullReferenceException.
   ''' </summary>
   Shared Function GetHwnd(ByVal control As Control) As IntPtr
       Return control.GetType().GetField("m_hwnd", Reflection.BindingFlags.DeclaredOnly Or Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(control)
   End Function
   ''' <summary>
   ''' A Form argument binds to this overload because Form is more specific than Control; the lookup
   ''' omits DeclaredOnly, unlike the Control overload.
   ''' </summary>
   Shared Function GetHwnd(ByVal form As Form) As IntPtr
       Return form.GetType().GetField("TMessageQueueUnknownMessagewindow", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(form)
   End Function
#End Region

End Class


''' <summary>
''' Mirrors GDIWinCE for desktop Windows and adds FloodFill, which fills outward from (x, y) until
''' it reaches pixels of the colour crColor.
''' </summary>
Public Class GDIWin32
#Region "Win32 API's"
   ''' <summary>
   ''' Win32 API's, die in allem benötigt werden, für GDI
   ''' </summary>
   'Paint-Funktion (GDI)    
   Public Declare Function FloodFill Lib "gdi32.dll" (ByVal hDC As IntPtr, ByVal x As Int32, ByVal y As Int32, ByVal crColor As Int32) As Int32
   Public Declare Function CreateCompatibleBitmap Lib "gdi32.dll" (ByVal hdc As IntPtr, ByVal width As Int32, ByVal height As Int32) As IntPtr
   Public Declare Function BitBlt Lib "gdi32.dll" (ByVal hdcDest As IntPtr, ByVal nxDest As Int32, ByVal dyDest As Int32, ByVal nWidth As Int32, ByVal nHeight As Int32, ByVal hdcSrc As IntPtr, ByVal nxSrc As Int32, ByVal nySrc As Int32, ByVal eRop As Int32) As Boolean
   Public Declare Function StretchBlt Lib "gdi32.dll" (ByVal hdcDest As IntPtr, ByVal nXOriginDest As Int32, ByVal nYOriginDest As Int32, ByVal nWidthDest As Int32, ByVal nHeightDest As Int32, ByVal hdcSrc As System.IntPtr, ByVal nXOriginSrc As Int32, ByVal nYOriginSrc As Int32, ByVal nWidthSrc As Int32, ByVal nHeightSrc As Int32, ByVal dwRop As Int32) As Boolean
   ''' <summary>
   ''' uType, sizes and fuLoad are passed unchanged, and the result is an image handle or zero on
   ''' failure.
   ''' </summary>
   Public Declare Function LoadImage Lib "user32.dll" (ByVal HInstance As IntPtr, ByVal szFileName As String, ByVal uType As Int32, ByVal cxDesired As Int32, ByVal cyDesired As Int32, ByVal fuLoad As Int32) As IntPtr
   Public Declare Function GetWindowDC Lib "user32.dll" (ByVal hWnd As IntPtr) As IntPtr
   Public Declare Function CreateCompatibleDC Lib "gdi32.dll" (ByVal hdc As IntPtr) As IntPtr
   ''' <summary>
   ''' ReleaseDC and GetWindowDC come from user32.dll, while the DC-creating calls come from
   ''' gdi32.dll.
   ''' </summary>
   Public Declare Function ReleaseDC Lib "user32.dll" (ByVal hWnd As IntPtr, ByVal hDC As IntPtr) As Int32
   Public Declare Function DeleteDC Lib "gdi32.dll" (ByVal hdc As IntPtr) As Boolean

   Public Declare Function Polyline Lib "gdi32.dll" (ByVal hdc As IntPtr, ByVal points() As System.Drawing.Point, ByVal cPoints As Int32) As Boolean
   Public Declare Function SelectObject Lib "gdi32.dll" (ByVal hDC As IntPtr, ByVal hObj As IntPtr) As IntPtr
   Public Declare Function DeleteObject Lib "gdi32.dll" (ByVal hObj As IntPtr) As Boolean
   ''' <summary>
   ''' On the desktop FillRect lives in user32.dll, whereas on CE every call here resolves in
   ''' coredll.
   ''' </summary>
   Public Declare Function FillRect Lib "user32.dll" (ByVal hdc As IntPtr, ByRef rect As RECT, ByVal hbrush As IntPtr) As Int32
   Public Declare Function GetCapture Lib "user32.dll" () As IntPtr
   Public Declare Function CreatePen Lib "gdi32.dll" (ByVal penStyle As Int32, ByVal width As Int32, ByVal color As Int32) As IntPtr
   Public Declare Function CreateSolidBrush Lib "gdi32.dll" (ByVal color As Int32) As IntPtr

#End Region

#Region "Hilfsroutinen"
   ''' <summary>
   ''' Behaves the same as GDIWinCE.GetHwnd for controls.
   ''' </summary>
   Shared Function GetHwnd(ByVal control As Control) As IntPtr
       Return control.GetType().GetField("m_hwnd", Reflection.BindingFlags.DeclaredOnly Or Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(control)
   End Function
   ''' <summary>
   ''' Behaves the same as GDIWinCE.GetHwnd for forms.
   ''' </summary>
   Shared Function GetHwnd(ByVal form As Form) As IntPtr
       Return form.GetType().GetField("TMessageQueueUnknownMessagewindow", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(form)
   End Function
#End Region
End Class
