' Declares the native drawing calls in two parallel sets: GDIWinCE against coredll on Windows CE,
' and GDIWin32 against gdi32 and user32 on the desktop. RECT is the structure they exchange with
' the API. Both sets offer device contexts, compatible bitmaps, block transfers, pens, brushes,
' rectangle fills and polylines; each adds its own bitmap loader, and GDIWin32 also has FloodFill.
' GetHwnd in each set obtains a window handle through mouse capture. Native handles created
' through these calls belong to the caller, who releases them with DeleteObject, DeleteDC or
' ReleaseDC.
Imports System.Windows.Forms
Imports System.Runtime.InteropServices
Imports System.Drawing

''' <summary>
''' Sequential layout with the fields in the order left, top, right, bottom matches the Win32 RECT,
''' so it can be passed ByRef to FillRect. Right and bottom are stored as edges, not sizes.
''' </summary>
<StructLayout(LayoutKind.Sequential)> Public Structure RECT
    ''' <summary>
    ''' Converts width and height to edges: RECT(10, 20, 30, 40) stores right 40 and bottom 60.
    ''' </summary>
    Public Sub New(ByVal left As Integer, ByVal top As Integer, ByVal width As Integer, ByVal height As Integer)
        m_left = left
        m_top = top
        m_right = left + width
        m_bottom = top + height
    End Sub
    Public Sub New(ByVal rect As Rectangle)
        m_left = rect.Left
        m_top = rect.Top
        m_right = rect.Right
        m_bottom = rect.Bottom
    End Sub
    ''' <summary>
    ''' Setting X moves the rectangle and keeps its width: with left 10 and right 40, X = 15 gives
    ''' left 15 and right 45.
    ''' </summary>
    Public Property X() As Integer
        Get
            Return m_left
        End Get
        Set(ByVal Value As Integer)
            Dim deltaX As Integer
            deltaX = Value - X
            m_left = m_left + deltaX
            m_right = m_right + deltaX
        End Set

    End Property
    Public Property Y() As Integer
        Get
            Return m_top
        End Get
        Set(ByVal Value As Integer)
            Dim deltaY As Integer
            deltaY = Value - Y
            m_top = m_top + deltaY
            m_bottom = m_bottom + deltaY
        End Set
    End Property
    ''' <summary>
    ''' Width and Height are derived from the edges, so they follow any move or offset.
    ''' </summary>
    Public ReadOnly Property Height() As Integer
        Get
            Return m_bottom - m_top
        End Get

    End Property
    Public ReadOnly Property Width() As Integer
        Get
            Return m_right - m_left
        End Get

    End Property
    ''' <summary>
    ''' Shifts all four edges, so the size is unchanged.
    ''' </summary>
    Public Sub Offset(ByVal x As Integer, ByVal y As Integer)
        m_top = m_top + y
        m_bottom = m_bottom + y
        m_left = m_left + x
        m_right = m_right + x
    End Sub

    Private m_left As Integer
    Private m_top As Integer
    Private m_right As Integer
    Private m_bottom As Integer


End Structure

Public Class GDIWinCE
    ''' <summary>
    ''' coredll.dll hosts the GDI and window functions on Windows CE, and these signatures mirror
    ''' the desktop ones below.
    ''' </summary>
    Public Declare Function CreateCompatibleBitmap Lib "coredll.dll" (ByVal hdc As IntPtr, ByVal width As Integer, ByVal height As Integer) As IntPtr
    Declare Function BitBlt Lib "coredll.dll" (ByVal hdcDest As IntPtr, ByVal nxDest As Integer, ByVal dyDest As Integer, ByVal nWidth As Integer, ByVal nHeight As Integer, ByVal hdcSrc As IntPtr, ByVal nxSrc As Integer, ByVal nySrc As Integer, ByVal eRop As Integer) As Boolean

    Declare Function StretchBlt Lib "coredll.dll" (ByVal hdcDest As IntPtr, ByVal nXOriginDest As Int32, ByVal nYOriginDest As Int32, ByVal nWidthDest As Int32, ByVal nHeightDest As Int32, ByVal hdcSrc As IntPtr, ByVal nXOriginSrc As Int32, ByVal nYOriginSrc As Int32, ByVal nWidthSrc As Int32, ByVal nHeightSrc As Int32, ByVal dwRop As Int32) As Boolean
    Public Declare Function SHLoadDIBitmap Lib "coredll.dll" (ByVal szFileName As String) As IntPtr
    Public Declare Function GetWindowDC Lib "coredll" Alias "GetWindowDC" (ByVal hWnd As IntPtr) As IntPtr
    Public Declare Function CreateCompatibleDC Lib "coredll" Alias "CreateCompatibleDC" (ByVal hdc As IntPtr) As IntPtr
    Public Declare Function ReleaseDC Lib "coredll" Alias "ReleaseDC" (ByVal hWnd As IntPtr, ByVal hDC As IntPtr) As Integer
    Public Declare Function DeleteDC Lib "coredll" Alias "DeleteDC" (ByVal hdc As IntPtr) As Boolean
    Public Declare Function Polyline Lib "coredll.dll" (ByVal hdc As IntPtr, ByVal points() As Point, ByVal cPoints As Integer) As Boolean

    ''' <summary>
    ''' Capturing the mouse makes GetCapture return the control's window handle. Capture is released
    ''' again before the handle is returned.
    ''' </summary>
    Public Shared Function GetHwnd(ByVal control As Control) As IntPtr
        control.Capture = True
        Dim hwnd As IntPtr = GetCapture()
        control.Capture = False
        Return hwnd
    End Function
    ''' <summary>
    ''' Same capture round trip for a form.
    ''' </summary>
    Public Shared Function GetHwnd(ByVal form As Form) As IntPtr
        form.Capture = True
        Dim hwnd As IntPtr = GetCapture()
        form.Capture = False
        Return hwnd
    End Function

    ''' <summary>
    ''' Returns the previously selected object, which should be selected back before the new one is
    ''' deleted.
    ''' </summary>
    Public Declare Function SelectObject Lib "coredll" (ByVal hDC As IntPtr, ByVal hObj As IntPtr) As IntPtr

    Public Declare Function DeleteObject Lib "coredll" (ByVal hObj As IntPtr) As Boolean

    ''' <summary>
    ''' The RECT is passed ByRef so the API receives a pointer to it.
    ''' </summary>
    Public Declare Function FillRect Lib "coredll.dll" ( _
      ByVal hdc As IntPtr, _
      ByRef rect As RECT, _
      ByVal hbrush As IntPtr) As Integer

    Public Declare Function GetCapture Lib "coredll.dll" () As IntPtr

    ''' <summary>
    ''' Colors are Win32 COLORREF values, with red in the lowest byte.
    ''' </summary>
    Public Declare Function CreatePen Lib "coredll" (ByVal penStyle As Int32, _
      ByVal width As Int32, ByVal color As Int32) As IntPtr

    Public Declare Function CreateSolidBrush Lib "coredll" (ByVal color As Int32) As IntPtr


End Class

Public Class GDIWin32
    ''' <summary>
    ''' Fills outward from x, y with the brush selected into hDC until it reaches the border color
    ''' crColor.
    ''' </summary>
    Declare Function FloodFill Lib "gdi32.dll" (ByVal hDC As IntPtr, ByVal x As Integer, ByVal y As Integer, ByVal crColor As Integer) As Integer
    Public Declare Function CreateCompatibleBitmap Lib "gdi32.dll" (ByVal hdc As IntPtr, ByVal width As Integer, ByVal height As Integer) As IntPtr
    Declare Function BitBlt Lib "gdi32.dll" (ByVal hdcDest As IntPtr, ByVal nxDest As Integer, ByVal dyDest As Integer, ByVal nWidth As Integer, ByVal nHeight As Integer, ByVal hdcSrc As IntPtr, ByVal nxSrc As Integer, ByVal nySrc As Integer, ByVal eRop As Integer) As Boolean

    Declare Function StretchBlt Lib "gdi32.dll" (ByVal hdcDest As IntPtr, ByVal nXOriginDest As Int32, ByVal nYOriginDest As Int32, ByVal nWidthDest As Int32, ByVal nHeightDest As Int32, ByVal hdcSrc As IntPtr, ByVal nXOriginSrc As Int32, ByVal nYOriginSrc As Int32, ByVal nWidthSrc As Int32, ByVal nHeightSrc As Int32, ByVal dwRop As Int32) As Boolean

    ''' <summary>
    ''' Loads a bitmap, icon or cursor, from a file when fuLoad includes the load-from-file flag; a
    ''' bitmap handle returned here is released with DeleteObject.
    ''' </summary>
    Public Declare Function LoadImage Lib "user32.dll" (ByVal HInstance As IntPtr, ByVal szFileName As String, ByVal uType As Integer, ByVal cxDesired As Integer, ByVal cyDesired As Integer, ByVal fuLoad As Integer) As IntPtr
    Public Declare Function GetWindowDC Lib "user32.dll" Alias "GetWindowDC" (ByVal hWnd As IntPtr) As IntPtr
    Public Declare Function CreateCompatibleDC Lib "gdi32.dll" Alias "CreateCompatibleDC" (ByVal hdc As IntPtr) As IntPtr
    Public Declare Function ReleaseDC Lib "user32.dll" Alias "ReleaseDC" (ByVal hWnd As IntPtr, ByVal hDC As IntPtr) As Integer
    Public Declare Function DeleteDC Lib "gdi32.dll" Alias "DeleteDC" (ByVal hdc As IntPtr) As Boolean
    Public Declare Function Polyline Lib "gdi32.dll" (ByVal hdc As IntPtr, ByVal points() As Point, ByVal cPoints As Integer) As Boolean

    ''' <summary>
    ''' Same capture round trip as the Windows CE version, using user32's GetCapture.
    ''' </summary>
    Public Shared Function GetHwnd(ByVal control As Control) As IntPtr
        control.Capture = True
        Dim hwnd As IntPtr = GetCapture()
        control.Capture = False
        Return hwnd
    End Function

    Public Shared Function GetHwnd(ByVal form As Form) As IntPtr
        form.Capture = True
        Dim hwnd As IntPtr = GetCapture()
        form.Capture = False
        Return hwnd
    End Function

    Public Declare Function SelectObject Lib "gdi32.dll" (ByVal hDC As IntPtr, ByVal hObj As IntPtr) As IntPtr

    Public Declare Function DeleteObject Lib "gdi32.dll" (ByVal hObj As IntPtr) As Boolean

    ''' <summary>
    ''' FillRect, like the window and capture functions, comes from user32, while drawing objects
    ''' and transfers come from gdi32.
    ''' </summary>
    Public Declare Function FillRect Lib "user32.dll" ( _
      ByVal hdc As IntPtr, _
      ByRef rect As RECT, _
      ByVal hbrush As IntPtr) As Integer

    Public Declare Function GetCapture Lib "user32.dll" () As IntPtr

    Public Declare Function CreatePen Lib "gdi32" (ByVal penStyle As Int32, _
      ByVal width As Int32, ByVal color As Int32) As IntPtr

    Public Declare Function CreateSolidBrush Lib "gdi32" (ByVal color As Int32) As IntPtr
End Class
