' Declares GDI and window-manager functions twice by entry point, once from coredll.dll for
' Windows CE and once from the desktop gdi32.dll, user32.dll or msimg32.dll, and puts beside most
' pairs an unprefixed function with the same parameters. The rest of the module is routines over
' Control and Graphics. Region routines take a control and pass a region handle back through a
' ByRef argument; there are also point-in-shape tests, and painting routines that take a
' FieldEffect, a rectangle and two colors. Module-level fields hold a counter, three four-slot
' arrays and a Hashtable, one copy per process, reachable by any caller without qualifying the
' module name.
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Runtime.InteropServices
Imports System.Windows.Forms

Module ModRegion
    ''' <summary>
    ''' Values number from zero in declared order, so None is 0 and Glass is 5; code that stores or
    ''' compares these as integers depends on that order.
    ''' </summary>
    Public Enum FieldEffect
        None
        Metallic_1
        Metallic_2
        Metallic_3
        Metallic_4
        Glass
    End Enum

    ''' <summary>
    ''' Maximum is 0, so it is the smallest value numerically despite its name: sorting or comparing
    ''' these with &lt; would put Maximum below Small (8).
    ''' </summary>
    Public Enum RoundedRegionSize
        Small = 8
        Medium = 16
        Large = 30
        Maximum = 0
    End Enum
#Region "Win32/CE - API - Functions"

    ''' <summary>
    ''' coredll.dll is the Windows CE system library; its GradientFill takes the same arguments as
    ''' the desktop msimg32.dll export declared next, so the two imports share one signature.
    ''' </summary>
    <DllImport("coredll.dll", EntryPoint:="GradientFill")> _
    Public Function WinCE_GradientFill(ByVal hdc As IntPtr, ByVal pVertex As TRIVERTEX(), ByVal dwNumVertex As Integer, ByVal pMesh As GRADIENT_RECT(), ByVal dwNumMesh As Integer, ByVal dwMode As Integer) As Boolean
    End Function

    <DllImport("msimg32.dll", EntryPoint:="GradientFill")> _
    Public Function Win32_GradientFill(ByVal hdc As IntPtr, ByVal pVertex As TRIVERTEX(), ByVal dwNumVertex As Integer, ByVal pMesh As GRADIENT_RECT(), ByVal dwNumMesh As Integer, ByVal dwMode As Integer) As Boolean
    End Function

    ''' <summary>
    ''' Gradient Fill with WinAPI methods
    ''' </summary>
    Public Function GradientFill(ByVal hdc As IntPtr, ByVal pVertex As TRIVERTEX(), ByVal dwNumVertex As Integer, ByVal pMesh As GRADIENT_RECT(), ByVal dwNumMesh As Integer, ByVal dwMode As Integer) As Boolean
        Return True
    End Function

    ''' <summary>
    ''' Sequential layout makes the marshaller lay fields out in declared order: two 4-byte
    ''' Integers, then four 2-byte Shorts, 16 bytes in all. This matches the GDI vertex, whose color
    ''' channels are 16-bit with the 8-bit value in the high byte.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential)> _
    Public Structure TRIVERTEX
        Public x As Integer
        Public y As Integer
        Public Red As Short
        Public Green As Short
        Public Blue As Short
        Public Alpha As Short

        Public Sub New(ByVal x As Integer, ByVal y As Integer, ByVal color As Color)
        End Sub

        Public Sub New(ByVal x As Integer, ByVal y As Integer, ByVal red As Short, ByVal green As Short, ByVal blue As Short, ByVal alpha As Short)
        End Sub
    End Structure

    ''' <summary>
    ''' In rectangle mode, GDI reads UpperLeft and LowerRight as zero-based indexes into the vertex
    ''' array passed in the same call, not as coordinates. For example, 0 and 1 span the first two
    ''' vertices.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential)> _
    Public Structure GRADIENT_RECT
        Public UpperLeft As Integer
        Public LowerRight As Integer

        Public Sub New(ByVal ul As Integer, ByVal lr As Integer)
        End Sub
    End Structure

    ''' <summary>
    ''' Private, so region and brush handles are released only from inside this module.
    ''' </summary>
    <DllImport("coredll.dll", EntryPoint:="DeleteObject")> _
    Private Function WinCE_DeleteObject(ByVal hObject As IntPtr) As IntPtr
    End Function

    <DllImport("gdi32.dll", EntryPoint:="DeleteObject")> _
    Private Function Win32_DeleteObject(ByVal hObject As IntPtr) As IntPtr
    End Function

    Private Function DeleteObject(ByVal hObject As IntPtr) As IntPtr
        Return Nothing
    End Function

    ''' <summary>
    ''' GetCapture returns the handle of the window holding mouse capture on the calling thread, or
    ''' zero if none does.
    ''' </summary>
    <DllImport("coredll.dll", EntryPoint:="GetCapture")> _
    Public Function WinCE_GetCapture() As IntPtr
    End Function

    <DllImport("user32.dll", EntryPoint:="GetCapture")> _
    Public Function Win32_GetCapture() As IntPtr
    End Function

    'Get The Window Handler 

    Private Function pGetHwnd(ByVal control As Control) As IntPtr
        Return Nothing
    End Function

    ''' <summary>
    ''' nWidth and nHeight give the width and height of the ellipse used to draw the corners, not a
    ''' radius; a 16-pixel corner radius would need 32 for both.
    ''' </summary>
    <DllImport("coredll.dll", EntryPoint:="RoundRect")> _
    Public Function WinCE_RoundRect(ByVal hdc As IntPtr, ByVal nLeftRect As Integer, ByVal nTopRect As Integer, ByVal nRightRect As Integer, ByVal nBottomRect As Integer, ByVal nWidth As Integer, ByVal nHeight As Integer) As Integer
    End Function

    <DllImport("gdi32.dll", EntryPoint:="RoundRect")> _
    Public Function Win32_RoundRect(ByVal hdc As IntPtr, ByVal nLeftRect As Integer, ByVal nTopRect As Integer, ByVal nRightRect As Integer, ByVal nBottomRect As Integer, ByVal nWidth As Integer, ByVal nHeight As Integer) As Integer
    End Function

    ''' <summary>
    ''' Draws a rounded rectangle.
    ''' </summary>
    Public Function RoundRect(ByVal hdc As IntPtr, ByVal nLeftRect As Integer, ByVal nTopRect As Integer, ByVal nRightRect As Integer, ByVal nBottomRect As Integer, ByVal nWidth As Integer, ByVal nHeight As Integer) As Integer
        Return Nothing
    End Function

    ''' <summary>
    ''' GDI leaves the right and bottom edges out of the region, so (0, 0, 10, 10) covers pixels 0
    ''' through 9 in each direction.
    ''' </summary>
    <DllImport("coredll.dll", EntryPoint:="CreateRectRgn")> _
    Public Function WinCE_CreateRectRgn(ByVal nLeftRect As Integer, ByVal nTopRect As Integer, ByVal nRightRect As Integer, ByVal nBottomRect As Integer) As IntPtr
    End Function

    <DllImport("gdi32.dll", EntryPoint:="CreateRectRgn")> _
    Public Function Win32_CreateRectRgn(ByVal nLeftRect As Integer, ByVal nTopRect As Integer, ByVal nRightRect As Integer, ByVal nBottomRect As Integer) As IntPtr
    End Function

    ''' <summary>
    ''' Creates a rectangular region. 
    ''' </summary>
    Public Function CreateRectRgn(ByVal nLeftRect As Integer, ByVal nTopRect As Integer, ByVal nRightRect As Integer, ByVal nBottomRect As Integer) As IntPtr
        Return Nothing
    End Function

    ''' <summary>
    ''' hDestRgn must already be a valid region; the result overwrites it. It may be the same handle
    ''' as one of the sources. nCombineMode picks AND, OR, XOR, DIFF or COPY.
    ''' </summary>
    <DllImport("coredll.dll", EntryPoint:="CombineRgn")> _
    Public Function WinCE_CombineRgn(ByVal hDestRgn As IntPtr, ByVal hSrcRgn1 As IntPtr, ByVal hSrcRgn2 As IntPtr, ByVal nCombineMode As Integer) As Integer
    End Function

    <DllImport("gdi32.dll", EntryPoint:="CombineRgn")> _
    Public Function Win32_CombineRgn(ByVal hDestRgn As IntPtr, ByVal hSrcRgn1 As IntPtr, ByVal hSrcRgn2 As IntPtr, ByVal nCombineMode As Integer) As Integer
    End Function

    ''' <summary>
    ''' Combines two regions and stores the result in a third region. The two regions are combined according to the specified mode. 
    ''' </summary>
    Public Function CombineRgn(ByVal hDestRgn As IntPtr, ByVal hSrcRgn1 As IntPtr, ByVal hSrcRgn2 As IntPtr, ByVal nCombineMode As Integer) As Integer
        Return Nothing
    End Function

    ''' <summary>
    ''' Once SetWindowRgn succeeds, the system owns hRgn, and the caller must not delete or reuse
    ''' it. A nonzero bRedraw asks the window to repaint at once.
    ''' </summary>
    <DllImport("coredll.dll", EntryPoint:="SetWindowRgn")> _
    Public Function WinCE_SetWindowRgn(ByVal hWnd As IntPtr, ByVal hRgn As IntPtr, ByVal bRedraw As Integer) As Integer
    End Function

    <DllImport("user32.dll", EntryPoint:="SetWindowRgn")> _
    Public Function Win32_SetWindowRgn(ByVal hWnd As IntPtr, ByVal hRgn As IntPtr, ByVal bRedraw As Integer) As Integer
    End Function

    ''' <summary>
    ''' Sets the window region of a window. The window region determines the area within the window where the operating system permits drawing.
    ''' </summary>
    Public Function SetWindowRgn(ByVal hWnd As IntPtr, ByVal hRgn As IntPtr, ByVal bRedraw As Integer) As Integer
        Return Nothing
    End Function

    ''' <summary>
    ''' The CE import and the unprefixed wrapper declare an Integer result, while the desktop import
    ''' declares IntPtr.
    ''' </summary>
    <DllImport("coredll.dll", EntryPoint:="CreateEllipticRgn")> _
    Public Function WinCE_CreateEllipticRgn(ByVal nLeftRect As Integer, ByVal nTopRect As Integer, ByVal nRightRect As Integer, ByVal nBottomRect As Integer) As Integer
    End Function

    <DllImport("gdi32.dll", EntryPoint:="CreateEllipticRgn")> _
    Public Function Win32_CreateEllipticRgn(ByVal nLeftRect As Integer, ByVal nTopRect As Integer, ByVal nRightRect As Integer, ByVal nBottomRect As Integer) As IntPtr
    End Function

    ''' <summary>
    ''' Creates an elliptical region.
    ''' </summary>
    Public Function CreateEllipticRgn(ByVal nLeftRect As Integer, ByVal nTopRect As Integer, ByVal nRightRect As Integer, ByVal nBottomRect As Integer) As Integer
        Return Nothing
    End Function
#End Region

    ''' <summary>
    ''' Shared by every control that uses this module, so concurrent region work on several controls
    ''' would see the same value.
    ''' </summary>
    Public RegionStack As Integer
    ''' <summary>
    ''' An upper bound of 3 gives four slots, indexes 0 to 3. Slots stay Nothing until an ArrayList
    ''' is assigned, so readers must check before use.
    ''' </summary>
    Public RegionPoints(3) As ArrayList
    ''' <summary>
    ''' Four Integer slots matching RegionPoints, each starting at 0.
    ''' </summary>
    Public RoundedRadius(3) As Integer
    Public BorderPoints(3) As ArrayList

    ''' <summary>
    ''' Created once when the module initialises, with keys and values typed as Object, so lookups
    ''' need a cast.
    ''' </summary>
    Public EffectHash As New Hashtable

    Public Sub EllipseRegion(ByVal c As Control)
    End Sub

    Public Sub RectangleRegion(ByVal cC As Control)
    End Sub


    Public Sub CalcRegionpoints()
    End Sub


    ''' <summary>
    ''' RGN1 is ByRef so the routine can write a new region handle into the caller's variable.
    ''' </summary>
    Public Sub RoundedRegionPre(ByVal c As Control, ByVal Radius As Integer, ByRef RGN1 As IntPtr)
    End Sub


    ''' <summary>
    ''' Takes the handle ByRef so the caller's variable itself can be changed, for example reset
    ''' after release.
    ''' </summary>
    Public Sub DeleteRegion(ByVal c As Control, ByRef RGN1 As IntPtr)
    End Sub

    Public Sub RoundedRegion(ByVal c As Control, ByVal Radius As Integer, ByRef RGN1 As IntPtr)
    End Sub


    ''' <summary>
    ''' (x, y) is the tested point and (xm, ym) the centre, with one radius for both axes.
    ''' </summary>
    Function PunktImKreis(ByVal x As Integer, ByVal y As Integer, ByVal xm As Integer, ByVal ym As Integer, ByVal Radius As Integer) As Boolean
        Return True
    End Function


    ''' <summary>
    ''' Like PunktImKreis but with separate horizontal and vertical radii, so equal RadiusX and
    ''' RadiusY give the circle case.
    ''' </summary>
    Function PunktInEllipse(ByVal x As Integer, ByVal y As Integer, ByVal xm As Integer, ByVal ym As Integer, ByVal RadiusX As Integer, ByVal RadiusY As Integer) As Boolean
        Return True
    End Function

    Function equ(ByVal a As Point, ByVal b As Point, ByVal p As Point) As Boolean
        Return True
    End Function


    ''' <summary>
    ''' a, b and c are the triangle's corners and p the point tested; equ takes the same three-point
    ''' shape.
    ''' </summary>
    Public Function PunktImDreieck(ByVal a As Point, ByVal b As Point, ByVal c As Point, ByVal p As Point) As Boolean
        Return True
    End Function

    Public Sub ClearEffectHashtable()
    End Sub

#Region "Image Stuff"
    ''' <summary>
    ''' Enlarge an Image
    ''' </summary>
    Public Sub DrawStretchedImage(ByVal g As Graphics, ByVal bmp As Image, ByVal x As Integer, ByVal y As Integer, ByVal width As Integer, ByVal height As Integer)
    End Sub

    ''' <summary>
    ''' Cut some pixel of an Image and draw it to another.
    ''' </summary>
    Public Sub BltImage(ByVal g As Graphics, ByVal bmp As Bitmap, ByVal srcX As Integer, ByVal srcY As Integer, ByVal destX As Integer, ByVal destY As Integer, ByVal width As Integer, ByVal height As Integer)
    End Sub

#End Region

    ''' <summary>
    ''' Graphics is a reference type, so drawing through g works either way; ByRef additionally lets
    ''' the routine swap the caller's Graphics object.
    ''' </summary>
    Public Sub DrawEffect(ByRef g As Graphics, ByVal effect As FieldEffect, ByVal x As Integer, ByVal y As Integer, ByVal w As Integer, ByVal h As Integer, ByVal col1 As Color, ByVal col2 As Color)
    End Sub

    ''' <summary>
    ''' Overload that takes its effect, bounds and colors from a CSteuerelement rather than explicit
    ''' arguments.
    ''' </summary>
    Public Sub DrawEffect(ByRef C As CSteuerelement, ByRef g As Graphics)
    End Sub

    Public Sub DrawEffectNew(ByRef C As CSteuerelement, ByRef g As Graphics)

    End Sub
    ''' <summary>
    ''' Same argument list as the first DrawEffect overload, so callers can switch between the two
    ''' by name alone.
    ''' </summary>
    Public Sub DrawEffectNew(ByRef g As Graphics, ByVal effect As FieldEffect, ByVal x As Integer, ByVal y As Integer, ByVal w As Integer, ByVal h As Integer, ByVal col1 As Color, ByVal col2 As Color)
    End Sub

    ''' <summary>
    ''' Returns an array rather than a pair, so the number of colors can depend on the effect.
    ''' </summary>
    Public Function GetColors(ByVal c As Color, ByVal e As FieldEffect) As Color()
        Return Nothing
    End Function

    Public Function IsSpecialColor(ByVal c As Color) As Boolean
        Return True
    End Function

    ''' <summary>
    ''' Both colors are ByRef, so the routine can overwrite either of the caller's variables in
    ''' place.
    ''' </summary>
    Public Sub PreserveColor(ByRef C1 As Color, ByRef C2 As Color)
    End Sub

#Region "Farbverlauf"
    ''' <summary>
    ''' Zeichnet einen Farbverlauf
    ''' </summary>
    Public Sub Gradient(ByVal goff As Graphics, ByVal X0 As Integer, ByVal Y0 As Integer, ByVal w0 As Integer, ByVal h0 As Integer, ByVal C1 As System.Drawing.Color, ByVal C2 As System.Drawing.Color, ByVal Richtung As Integer)
    End Sub

#End Region

    Public Sub Draw3DBorder(ByRef g As Graphics, ByVal x As Integer, ByVal y As Integer, ByVal w As Integer, ByVal h As Integer, ByVal togglemode As Integer)
    End Sub

    ''' <summary>
    ''' togglemode is ByRef here but ByVal in the overload above, so this form can write a new mode
    ''' back to the caller.
    ''' </summary>
    Public Sub Draw3DBorder(ByRef c As CSteuerelement, ByRef g As Graphics, ByRef togglemode As Integer)
    End Sub

End Module
