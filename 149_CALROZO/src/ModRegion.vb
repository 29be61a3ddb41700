''' <summary>
''' Pairs native GDI and window-manager entry points from coredll.dll with the same entry points
''' from the desktop gdi32.dll, user32.dll and msimg32.dll. It exposes one public member per
''' operation, and it holds module-level state plus the enums and structures that callers pass in
''' for region shaping, gradients and field effects. As written, each public wrapper returns a
''' constant (True, 0 or Nothing) without calling either import, and each Sub body is empty. After
''' initialization, nothing in this module touches the shared fields, and no call order is required.
''' </summary>
Module ModRegion

    ''' <summary>
    ''' Both imports bind the same export name through Alias and differ only in library, so the
    ''' managed names must stay distinct while the native name stays GradientFill.
    ''' </summary>
    Declare Function WinCE_GradientFill Lib "coredll.dll" Alias "GradientFill" (ByVal hdc As IntPtr, ByVal pVertex As TRIVERTEX(), ByVal dwNumVertex As Integer, ByVal pMesh As GRADIENT_RECT(), ByVal dwNumMesh As Integer, ByVal dwMode As Integer) As Boolean
    Declare Function Win32_GradientFill Lib "msimg32.dll" Alias "GradientFill" (ByVal hdc As IntPtr, ByVal pVertex As TRIVERTEX(), ByVal dwNumVertex As Integer, ByVal pMesh As GRADIENT_RECT(), ByVal dwNumMesh As Integer, ByVal dwMode As Integer) As Boolean
    ''' <summary>
    ''' Takes Object for the vertex and mesh arrays instead of the typed arrays the imports declare,
    ''' and returns True for any input without reaching either library.
    ''' </summary>
    Public Function GradientFill(ByVal hdc As IntPtr, ByVal pVertex As Object, ByVal dwNumVertex As Integer, ByVal pMesh As Object, ByVal dwNumMesh As Integer, ByVal dwMode As Integer) As Boolean
        Return True
    End Function

    Private Declare Function WinCE_DeleteObject Lib "coredll.dll" Alias "DeleteObject" (ByVal hObject As IntPtr) As IntPtr
    Private Declare Function Win32_DeleteObject Lib "gdi32.dll" Alias "DeleteObject" (ByVal hObject As IntPtr) As IntPtr

    ''' <summary>
    ''' Returns Nothing, which as an IntPtr is IntPtr.Zero; the handle passed in is not released
    ''' here.
    ''' </summary>
    Private Function DeleteObject(ByVal hObject As IntPtr) As IntPtr
        Return Nothing
    End Function

#Region "Anzeigeverwaltung Win32"

    Declare Function WinCE_GetCapture Lib "coredll.dll" Alias "GetCapture" () As IntPtr
    Declare Function Win32_GetCapture Lib "user32.dll" Alias "GetCapture" () As IntPtr

    'Platformmapping
    Private Function pGetHwnd(ByVal control As Object) As IntPtr
        ' Returns IntPtr.Zero for any control, so any window handle obtained through it is zero.
        Return Nothing
    End Function

    Declare Function WinCE_RoundRect Lib "coredll.dll" Alias "RoundRect" (ByVal hdc As IntPtr, ByVal nLeftRect As Integer, ByVal nTopRect As Integer, ByVal nRightRect As Integer, ByVal nBottomRect As Integer, ByVal nWidth As Integer, ByVal nHeight As Integer) As Integer
    Declare Function Win32_RoundRect Lib "gdi32.dll" Alias "RoundRect" (ByVal hdc As IntPtr, ByVal nLeftRect As Integer, ByVal nTopRect As Integer, ByVal nRightRect As Integer, ByVal nBottomRect As Integer, ByVal nWidth As Integer, ByVal nHeight As Integer) As Integer
    ''' <summary>
    ''' Returns 0 for every rectangle and corner size, and nothing is drawn on hdc.
    ''' </summary>
    Public Function RoundRect(ByVal hdc As IntPtr, ByVal nLeftRect As Integer, ByVal nTopRect As Integer, ByVal nRightRect As Integer, ByVal nBottomRect As Integer, ByVal nWidth As Integer, ByVal nHeight As Integer) As Integer
        Return 0
    End Function

    Declare Function WinCE_CreateRectRgn Lib "coredll.dll" Alias "CreateRectRgn" (ByVal nLeftRect As Integer, ByVal nTopRect As Integer, ByVal nRightRect As Integer, ByVal nBottomRect As Integer) As IntPtr
    Declare Function Win32_CreateRectRgn Lib "gdi32.dll" Alias "CreateRectRgn" (ByVal nLeftRect As Integer, ByVal nTopRect As Integer, ByVal nRightRect As Integer, ByVal nBottomRect As Integer) As IntPtr
    ''' <summary>
    ''' Returns IntPtr.Zero, so no region handle is created and there is none to pass to
    ''' DeleteObject.
    ''' </summary>
    Public Function CreateRectRgn(ByVal nLeftRect As Integer, ByVal nTopRect As Integer, ByVal nRightRect As Integer, ByVal nBottomRect As Integer) As IntPtr
        Return Nothing
    End Function

    Declare Function WinCE_CombineRgn Lib "coredll.dll" Alias "CombineRgn" (ByVal hDestRgn As IntPtr, ByVal hSrcRgn1 As IntPtr, ByVal hSrcRgn2 As IntPtr, ByVal nCombineMode As Integer) As Integer
    Declare Function Win32_CombineRgn Lib "gdi32.dll" Alias "CombineRgn" (ByVal hDestRgn As IntPtr, ByVal hSrcRgn1 As IntPtr, ByVal hSrcRgn2 As IntPtr, ByVal nCombineMode As Integer) As Integer
    ''' <summary>
    ''' Returns 0 whatever the combine mode, and the destination region is left as it was.
    ''' </summary>
    Public Function CombineRgn(ByVal hDestRgn As IntPtr, ByVal hSrcRgn1 As IntPtr, ByVal hSrcRgn2 As IntPtr, ByVal nCombineMode As Integer) As Integer
        Return 0
    End Function

    Declare Function WinCE_SetWindowRgn Lib "coredll.dll" Alias "SetWindowRgn" (ByVal hWnd As IntPtr, ByVal hRgn As IntPtr, ByVal bRedraw As Integer) As Integer
    Declare Function Win32_SetWindowRgn Lib "user32.dll" Alias "SetWindowRgn" (ByVal hWnd As IntPtr, ByVal hRgn As IntPtr, ByVal bRedraw As Integer) As Integer
    ''' <summary>
    ''' Returns 0 and does not attach hRgn to the window, so the window's shape is unchanged.
    ''' </summary>
    Public Function SetWindowRgn(ByVal hWnd As IntPtr, ByVal hRgn As IntPtr, ByVal bRedraw As Integer) As Integer
        Return 0
    End Function

    Declare Function WinCE_CreateEllipticRgn Lib "coredll.dll" Alias "CreateEllipticRgn" (ByVal nLeftRect As Integer, ByVal nTopRect As Integer, ByVal nRightRect As Integer, ByVal nBottomRect As Integer) As Integer
    Declare Function Win32_CreateEllipticRgn Lib "gdi32.dll" Alias "CreateEllipticRgn" (ByVal nLeftRect As Integer, ByVal nTopRect As Integer, ByVal nRightRect As Integer, ByVal nBottomRect As Integer) As Integer
    ''' <summary>
    ''' Returns 0 for any bounding box.
    ''' </summary>
    Public Function CreateEllipticRgn(ByVal nLeftRect As Integer, ByVal nTopRect As Integer, ByVal nRightRect As Integer, ByVal nBottomRect As Integer) As Integer
        Return 0
    End Function

#End Region

#Region "Formeffekte"

    ''' <summary>
    ''' Has no initializer, so it starts at 0, and nothing in this module changes it.
    ''' </summary>
    Public RegionStack As Integer
    ''' <summary>
    ''' New ArrayList(3) {} builds an array of four ArrayList slots, indices 0 to 3, each Nothing
    ''' until assigned. Because it is held as Object, indexing it is late-bound.
    ''' </summary>
    Public RegionPoints As Object = New ArrayList(3) {}
    ''' <summary>
    ''' Four Integer slots, indices 0 to 3, all starting at 0.
    ''' </summary>
    Public RoundedRadius As Object = New Integer(3) {}
    ''' <summary>
    ''' Has the same shape as RegionPoints: four empty slots, not four lists.
    ''' </summary>
    Public BorderPoints As Object = New ArrayList(3) {}
    ''' <summary>
    ''' ClearEffectHashtable has an empty body, so entries added to this table are not removed by
    ''' it.
    ''' </summary>
    Public EffectHash As Object = New Collections.Hashtable

    ''' <summary>
    ''' Members take implicit values 0 to 5 in declaration order, so inserting one shifts the number
    ''' of every later member.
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
    ''' Values are explicit, and Maximum is 0, so comparing sizes numerically puts it below Small
    ''' (8), not above Large (30).
    ''' </summary>
    Public Enum RoundedRegionSize
        Small = 8
        Medium = 16
        Large = 30
        Maximum = 0
    End Enum

    ''' <summary>
    ''' Empty body, so the control passed in is not reshaped.
    ''' </summary>
    Public Sub EllipseRegion(ByVal c As Object)

    End Sub

    Public Sub RectangleRegion(ByVal cC As Object)

    End Sub

    Public Sub CalcRegionpoints()

    End Sub

    ''' <summary>
    ''' Empty body, so the ByRef RGN1 comes back exactly as the caller passed it; the same holds for
    ''' DeleteRegion and RoundedRegion.
    ''' </summary>
    Public Sub RoundedRegionPre(ByVal c As Object, ByVal Radius As Integer, ByRef RGN1 As IntPtr)

    End Sub

    Public Sub DeleteRegion(ByVal c As Object, ByRef RGN1 As IntPtr)

    End Sub

    Public Sub RoundedRegion(ByVal c As Object, ByVal Radius As Integer, ByRef RGN1 As IntPtr)

    End Sub

    ''' <summary>
    ''' Returns True for every point, centre and radius, including a radius of 0 or a negative one.
    ''' </summary>
    Public Function PunktImKreis(ByVal x As Integer, ByVal y As Integer, ByVal xm As Integer, ByVal ym As Integer, ByVal Radius As Integer) As Boolean
        Return True
    End Function

    Public Function PunktInEllipse(ByVal x As Integer, ByVal y As Integer, ByVal xm As Integer, ByVal ym As Integer, ByVal RadiusX As Integer, ByVal RadiusY As Integer) As Boolean
        Return True
    End Function

    ''' <summary>
    ''' Returns True for any three points, whatever their order or position.
    ''' </summary>
    Public Function equ(ByVal a As Point, ByVal b As Point, ByVal p As Point) As Boolean
        Return True
    End Function

    ''' <summary>
    ''' Returns True for every point, so even a triangle whose corners a, b and c coincide reports
    ''' containment.
    ''' </summary>
    Public Function PunktImDreieck(ByVal a As Point, ByVal b As Point, ByVal c As Point, ByVal p As Point) As Boolean
        Return True
    End Function

#End Region

#Region "Anzeige"

    Public Sub ClearEffectHashtable()

    End Sub

    Public Sub DrawStretchedImage(ByVal g As Object, ByVal bmp As Object, ByVal x As Integer, ByVal y As Integer, ByVal width As Integer, ByVal height As Integer)

    End Sub

    Public Sub BltImage(ByVal g As Object, ByVal bmp As Object, ByVal srcX As Integer, ByVal srcY As Integer, ByVal destX As Integer, ByVal destY As Integer, ByVal width As Integer, ByVal height As Integer)

    End Sub

    ''' <summary>
    ''' DrawEffect and DrawEffectNew each have two overloads, and all four have empty bodies, so g
    ''' is passed ByRef but never replaced.
    ''' </summary>
    Public Sub DrawEffect(ByRef g As System.Drawing.Graphics, ByVal effect As FieldEffect, ByVal x As Integer, ByVal y As Integer, ByVal w As Integer, ByVal h As Integer, ByVal col1 As Color, ByVal col2 As Color)

    End Sub

    Public Sub DrawEffect(ByRef C As CSteuerelement, ByRef g As System.Drawing.Graphics)

    End Sub

    Public Sub DrawEffectNew(ByRef C As CSteuerelement, ByRef g As System.Drawing.Graphics)

    End Sub

    Public Sub DrawEffectNew(ByRef g As System.Drawing.Graphics, ByVal effect As FieldEffect, ByVal x As Integer, ByVal y As Integer, ByVal w As Integer, ByVal h As Integer, ByVal col1 As Color, ByVal col2 As Color)

    End Sub

    ''' <summary>
    ''' Returns Nothing rather than an empty array, so callers must test the result before reading
    ''' its Length or elements.
    ''' </summary>
    Public Function GetColors(ByVal c As Color, ByVal e As FieldEffect) As Color()
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns True for every color, including Color.Empty.
    ''' </summary>
    Public Function IsSpecialColor(ByVal c As Color) As Boolean
        Return True
    End Function

    Public Sub PreserveColor(ByRef C1 As Color, ByRef C2 As Color)

    End Sub

    ''' <summary>
    ''' Empty body; Richtung is not read, so any value is accepted.
    ''' </summary>
    Public Sub Gradient(ByVal goff As Object, ByVal X0 As Integer, ByVal Y0 As Integer, ByVal w0 As Integer, ByVal h0 As Integer, ByVal C1 As Color, ByVal C2 As Color, ByVal Richtung As Integer)

    End Sub

#End Region

#Region "Zeichenverwaltung"

    ''' <summary>
    ''' Both overloads have empty bodies, and the ByRef togglemode in the second comes back
    ''' unchanged.
    ''' </summary>
    Public Sub Draw3DBorder(ByRef g As Graphics, ByVal x As Integer, ByVal y As Integer, ByVal w As Integer, ByVal h As Integer, ByVal togglemode As Integer)
    End Sub

    Public Sub Draw3DBorder(ByRef c As CSteuerelement, ByRef g As Graphics, ByRef togglemode As Integer)

    End Sub
#End Region

#Region "Zeichenverwaltung PPC"

    ''' <summary>
    ''' Passed to the GradientFill imports as an array, and VB structures default to sequential
    ''' layout, so field order and sizes fix the memory each element occupies; reordering or
    ''' retyping changes what the native side reads.
    ''' </summary>
    Public Structure TRIVERTEX
        Public x As Integer
        Public y As Integer
        Public Red As Short
        Public Green As Short
        Public Blue As Short
        ''' <summary>
        ''' Neither constructor below assigns anything, so a TRIVERTEX built with either keeps x, y
        ''' and every channel at 0.
        ''' </summary>
        Public Alpha As Short

        ' constructor from Color
        Public Sub New(ByVal x As Integer, ByVal y As Integer, ByVal color As Color)
        End Sub

        ' constructor from Short
        Public Sub New(ByVal x As Integer, ByVal y As Integer, ByVal red As Short, ByVal green As Short, ByVal blue As Short, ByVal alpha As Short)
        End Sub
    End Structure

    ''' <summary>
    ''' In GDI's gradient call, these two Integers are indexes into the vertex array passed
    ''' alongside it.
    ''' </summary>
    Public Structure GRADIENT_RECT
        Public UpperLeft As Integer
        Public LowerRight As Integer

        ''' <summary>
        ''' Assigns neither field, so both stay 0 whatever ul and lr are.
        ''' </summary>
        Public Sub New(ByVal ul As Integer, ByVal lr As Integer)
        End Sub
    End Structure

#End Region
End Module
