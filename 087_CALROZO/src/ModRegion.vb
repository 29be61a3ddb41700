''' <summary>
''' Supplies drawing helpers for the controls: wrappers that call the coredll.dll entry point on
''' Windows CE and the gdi32, user32 or msimg32 one elsewhere, rounded window regions,
''' point-in-shape tests, gradient effects and 3D borders. RoundedRegionPre builds corner tables
''' once (guarded by ki), subtracts one-pixel strips from a rectangular region at each corner and
''' applies it with SetWindowRgn; DeleteRegion removes it again, and RegionStack counts the pairs.
''' DrawEffect renders an effect once into a 1-pixel-wide bitmap through DrawEffectNew and Gradient,
''' caches it in EffectHash and stretches it with DrawStretchedImage; ClearEffectHashtable disposes
''' the cache.
''' </summary>
Friend Module ModRegion

    ''' <summary>
    ''' Vertex layout passed to GradientFill: a position followed by four 16-bit colour channels, in
    ''' the field order the native call reads them.
    ''' </summary>
    Public Structure TRIVERTEX
        Public x As Integer, y As Integer
        ''' <summary>
        ''' Each channel holds 16 bits; the constructor below places the 8-bit colour value in the
        ''' high byte and leaves the low byte zero.
        ''' </summary>
        Public Red As Short, Green As Short, Blue As Short, Alpha As Short

        ''' <summary>
        ''' Widens the Byte channels of a System.Drawing.Color to Short and chains to the channel
        ''' constructor, so both overloads apply the same shift.
        ''' </summary>
        Public Sub New(ByVal x As Integer, ByVal y As Integer, ByVal color As Color)
            ' Dieser Konstruktor ist Hypothetisch
            Me.New(x, y, color.R, color.G, color.B, color.A)
        End Sub

        Public Sub New(ByVal x As Integer, ByVal y As Integer, ByVal red As Short, ByVal green As Short, ByVal blue As Short, ByVal alpha As Short)
            Me.x = x
            Me.y = y
            ' GradientFill channels are 16-bit, so the 8-bit value is moved into the high byte:
            ' 200 becomes &HC800. Shifting a Short discards bits instead of raising an overflow,
            ' so values of 128 and above set the sign bit (255 gives the bit pattern &HFF00, read
            ' as -256), which is the unsigned pattern the native side reads.
            Me.Red = red << 8
            Me.Green = green << 8
            Me.Blue = blue << 8
            Me.Alpha = alpha << 8
        End Sub
    End Structure

    ' Die für die vertikale und horizontale Füllung benötigte Stuktur
    Public Structure GRADIENT_RECT
        ''' <summary>
        ''' Two zero-based indexes into the TRIVERTEX array passed alongside; GradientFill fills the
        ''' rectangle spanned by those two vertices and blends between their colours according to
        ''' the mode.
        ''' </summary>
        Public UpperLeft As Integer, LowerRight As Integer

        Public Sub New(ByVal ul As Integer, ByVal lr As Integer)
            UpperLeft = ul
            LowerRight = lr
        End Sub
    End Structure

    ' Konstanten für den Füllungsmodus
    Public Const GRADIENT_FILL_RECT_H As Integer = &H0
    ''' <summary>
    ''' Modes for GradientFill with GRADIENT_RECT meshes: H blends from the upper-left vertex colour
    ''' to the lower-right one horizontally, V does the same vertically.
    ''' </summary>
    Public Const GRADIENT_FILL_RECT_V As Integer = &H1

    ' Beachte, dass die Funktion aus einer Ressourcen-DLL aufgerufen wird
    Public Declare Function WinCE_GradientFill Lib "coredll.dll" Alias "GradientFill" (ByVal hdc As System.IntPtr, ByVal pVertex() As TRIVERTEX, ByVal dwNumVertex As Integer, ByVal pMesh() As GRADIENT_RECT, ByVal dwNumMesh As Integer, ByVal dwMode As Integer) As Boolean
    ''' <summary>
    ''' Same export from msimg32.dll for desktop Windows; both declarations share one signature so
    ''' the wrapper below passes its arguments through unchanged.
    ''' </summary>
    Public Declare Function Win32_GradientFill Lib "msimg32.dll" Alias "GradientFill" (ByVal hdc As System.IntPtr, ByVal pVertex() As TRIVERTEX, ByVal dwNumVertex As Integer, ByVal pMesh() As GRADIENT_RECT, ByVal dwNumMesh As Integer, ByVal dwMode As Integer) As Boolean

    ''' <summary>
    ''' Chooses the native library at each call from Environment.OSVersion.Platform: WinCE goes to
    ''' coredll.dll, every other platform to msimg32.dll. dwNumVertex and dwNumMesh tell the native
    ''' call how many array elements to read, so they must not exceed the array lengths. The native
    ''' success flag is returned as is.
    ''' </summary>
    Public Function GradientFill(ByVal hdc As System.IntPtr, ByVal pVertex() As TRIVERTEX, ByVal dwNumVertex As Integer, ByVal pMesh() As GRADIENT_RECT, ByVal dwNumMesh As Integer, ByVal dwMode As Integer) As Boolean
        If System.Environment.OSVersion.Platform = PlatformID.WinCE Then
            Return WinCE_GradientFill(hdc, pVertex, dwNumVertex, pMesh, dwNumMesh, dwMode)
        Else
            Return Win32_GradientFill(hdc, pVertex, dwNumVertex, pMesh, dwNumMesh, dwMode)
        End If
    End Function

    ''' <summary>
    ''' Effect selector read by DrawEffect and DrawEffectNew; None paints a flat fill, and a value
    ''' without its own case there also ends in a flat fill. Its ToString text is part of the
    ''' EffectHash key.
    ''' </summary>
    Public Enum FieldEffect As Integer
        None = 0
        Metallic_1 = 1
        Metallic_2 = 2
        Metallic_3 = 3
        Metallic_4 = 4
        Glass = 5
    End Enum

    'Deletes one or more of the following graphic objects:
    ' A logical pen
    ' A logical brush
    ' A font
    ' A bitmap region
    ' A palette
    Private Declare Function WinCE_DeleteObject Lib "coredll.dll" Alias "DeleteObject" (ByVal hObject As IntPtr) As IntPtr

    'Deletes one or more of the following graphic objects:
    ' A logical pen
    ' A logical brush
    ' A font
    ' A bitmap region
    ' A palette
    Private Declare Function Win32_DeleteObject Lib "gdi32.dll" Alias "DeleteObject" (ByVal hObject As IntPtr) As IntPtr

    ''' <summary>
    ''' Dispatches to the platform's DeleteObject; any exception from the call is swallowed, leaving
    ''' the return value at IntPtr.Zero. Callers here pass temporary region handles and the bitmap
    ''' handles released by the blit helpers.
    ''' </summary>
    Private Function DeleteObject(ByVal hObject As IntPtr) As IntPtr
        'Deletes one or more of the following graphic objects:
        ' A logical pen
        ' A logical brush
        ' A font
        ' A bitmap region
        ' A palette
        Try
            If System.Environment.OSVersion.Platform = PlatformID.WinCE Then
                DeleteObject = WinCE_DeleteObject(hObject)
            Else
                DeleteObject = Win32_DeleteObject(hObject)
            End If
        Catch
        End Try
    End Function

    ' Call the GetCapture function that retrieves a handle to the window (if any) that has the mouse captured.
    Public Declare Function WinCE_GetCapture Lib "coredll.dll" Alias "GetCapture" () As IntPtr

    ' Call the GetCapture function that retrieves a handle to the window (if any) that has the mouse captured.
    Public Declare Function Win32_GetCapture Lib "user32.dll" Alias "GetCapture" () As IntPtr

    ''' <summary>
    ''' Returns the native window handle of a control. On WinCE it briefly sets Capture so
    ''' GetCapture reports the control's window, then releases capture again; a Nothing control
    ''' yields IntPtr.Zero there. Elsewhere it reads control.Handle, which creates the handle if it
    ''' does not exist yet. An exception in either branch is caught and leaves IntPtr.Zero as the
    ''' result.
    ''' </summary>
    Private Function pGetHwnd(ByVal control As System.Windows.Forms.Control) As IntPtr
        Try
            If System.Environment.OSVersion.Platform = PlatformID.WinCE Then
                Dim hWnd As IntPtr = IntPtr.Zero

                If Not (control Is Nothing) Then
                    ' Capture is set just before GetCapture and cleared right after, otherwise the
                    ' control would keep receiving all mouse input.
                    control.Capture = True
                    hWnd = WinCE_GetCapture()
                    control.Capture = False
                End If

                pGetHwnd = hWnd
            Else
                pGetHwnd = control.Handle
            End If
        Catch ex As Exception
        End Try
    End Function
    Public Declare Function WinCE_RoundRect Lib "coredll.dll" Alias "RoundRect" (ByVal hdc As IntPtr, ByVal nLeftRect As Integer, ByVal nTopRect As Integer, ByVal nRightRect As Integer, ByVal nBottomRect As Integer, ByVal nWidth As Integer, ByVal nHeight As Integer) As Integer
    Public Declare Function Win32_RoundRect Lib "gdi32.dll" Alias "RoundRect" (ByVal hdc As IntPtr, ByVal nLeftRect As Integer, ByVal nTopRect As Integer, ByVal nRightRect As Integer, ByVal nBottomRect As Integer, ByVal nWidth As Integer, ByVal nHeight As Integer) As Integer
    ''' <summary>
    ''' Same WinCE-or-desktop switch as GradientFill, forwarding to coredll.dll or gdi32.dll and
    ''' returning RoundRect's native result; nWidth and nHeight are the width and height of the
    ''' ellipse that rounds the corners.
    ''' </summary>
    Public Function RoundRect(ByVal hdc As IntPtr, ByVal nLeftRect As Integer, ByVal nTopRect As Integer, ByVal nRightRect As Integer, ByVal nBottomRect As Integer, ByVal nWidth As Integer, ByVal nHeight As Integer) As Integer
        If Environment.OSVersion.Platform = PlatformID.WinCE Then
            RoundRect = WinCE_RoundRect(hdc, nLeftRect, nTopRect, nRightRect, nBottomRect, nWidth, nHeight)
        Else
            RoundRect = Win32_RoundRect(hdc, nLeftRect, nTopRect, nRightRect, nBottomRect, nWidth, nHeight)
        End If
    End Function

    'Creates a rectangular region. (Windows CE .NET)
    'Return Value
    'If the function succeeds, the return value is the handle of the region.
    'If an error occurs, the return value is NULL.
    Public Declare Function WinCE_CreateRectRgn Lib "coredll.dll" Alias "CreateRectRgn" (ByVal nLeftRect As Integer, ByVal nTopRect As Integer, ByVal nRightRect As Integer, ByVal nBottomRect As Integer) As IntPtr
    Public Declare Function Win32_CreateRectRgn Lib "gdi32.dll" Alias "CreateRectRgn" (ByVal nLeftRect As Integer, ByVal nTopRect As Integer, ByVal nRightRect As Integer, ByVal nBottomRect As Integer) As IntPtr
    ''' <summary>
    ''' Picks the coredll.dll or gdi32.dll export per call. The right and bottom coordinates are
    ''' exclusive, so CreateRectRgn(0, y, x, y + 1) covers x pixels of a single row, which is how
    ''' the corner code below cuts one-pixel strips.
    ''' </summary>
    Public Function CreateRectRgn(ByVal nLeftRect As Integer, ByVal nTopRect As Integer, ByVal nRightRect As Integer, ByVal nBottomRect As Integer) As IntPtr
        If System.Environment.OSVersion.Platform = PlatformID.WinCE Then
            CreateRectRgn = WinCE_CreateRectRgn(nLeftRect, nTopRect, nRightRect, nBottomRect)
        Else
            CreateRectRgn = Win32_CreateRectRgn(nLeftRect, nTopRect, nRightRect, nBottomRect)
        End If
    End Function

    ''' <summary>
    ''' Combine-Konstanten für die Funktion CombineRgn
    ''' </summary>
    Public Const RGN_AND As Integer = 1
    ''' <summary>
    ''' Combine modes passed as nCombineMode; the corner trimming here uses RGN_DIFF, which keeps
    ''' the part of the first source region not covered by the second.
    ''' </summary>
    Public Const RGN_OR As Integer = 2
    Public Const RGN_XOR As Integer = 3
    Public Const RGN_DIFF As Integer = 4
    Public Const RGN_COPY As Integer = 5

    Public Declare Function WinCE_CombineRgn Lib "coredll.dll" Alias "CombineRgn" (ByVal hDestRgn As IntPtr, ByVal hSrcRgn1 As IntPtr, ByVal hSrcRgn2 As IntPtr, ByVal nCombineMode As Integer) As Integer

    Public Declare Function Win32_CombineRgn Lib "gdi32.dll" Alias "CombineRgn" (ByVal hDestRgn As IntPtr, ByVal hSrcRgn1 As IntPtr, ByVal hSrcRgn2 As IntPtr, ByVal nCombineMode As Integer) As Integer

    ''' <summary>
    ''' Forwards to the platform's CombineRgn. The destination may also be a source, as in
    ''' CombineRgn(RGN1, RGN1, RGN2, RGN_DIFF), which shrinks RGN1 in place; the integer result is
    ''' the native one.
    ''' </summary>
    Public Function CombineRgn(ByVal hDestRgn As IntPtr, ByVal hSrcRgn1 As IntPtr, ByVal hSrcRgn2 As IntPtr, ByVal nCombineMode As Integer) As Integer
        If System.Environment.OSVersion.Platform = PlatformID.WinCE Then
            CombineRgn = WinCE_CombineRgn(hDestRgn, hSrcRgn1, hSrcRgn2, nCombineMode)
        Else
            CombineRgn = Win32_CombineRgn(hDestRgn, hSrcRgn1, hSrcRgn2, nCombineMode)
        End If
    End Function

    'Sets the window region of a window. The window region determines the area within the window where the operating system permits drawing. The operating system does not display any portion of a window that lies outside of the window region.
    'Return Value
    'The return value is nonzero if the function succeeds, or zero if an error occurs.
    'To get extended error information, call GetLastError.
    Public Declare Function WinCE_SetWindowRgn Lib "coredll.dll" Alias "SetWindowRgn" (ByVal hWnd As IntPtr, ByVal hRgn As IntPtr, ByVal bRedraw As Integer) As Integer

    'Sets the window region of a window. The window region determines the area within the window where the operating system permits drawing. The operating system does not display any portion of a window that lies outside of the window region.
    'Return Value
    'The return value is nonzero if the function succeeds, or zero if an error occurs.
    'To get extended error information, call GetLastError.
    Public Declare Function Win32_SetWindowRgn Lib "user32.dll" Alias "SetWindowRgn" (ByVal hWnd As IntPtr, ByVal hRgn As IntPtr, ByVal bRedraw As Integer) As Integer

    ''' <summary>
    ''' Forwards to the platform's SetWindowRgn. The callers pass -1 (nonzero, so the window is
    ''' redrawn) when applying a region, and IntPtr.Zero with 0 when removing it. Once a region is
    ''' set the system owns that handle, so the region code does not delete RGN1 after applying it.
    ''' </summary>
    Public Function SetWindowRgn(ByVal hWnd As IntPtr, ByVal hRgn As IntPtr, ByVal bRedraw As Integer) As Integer
        If System.Environment.OSVersion.Platform = PlatformID.WinCE Then
            SetWindowRgn = WinCE_SetWindowRgn(hWnd, hRgn, bRedraw)
        Else
            SetWindowRgn = Win32_SetWindowRgn(hWnd, hRgn, bRedraw)
        End If
    End Function
    ''' <summary>
    ''' Counts applied regions: RoundedRegionPre adds one on every call and DeleteRegion subtracts
    ''' one when it finds a non-zero region handle.
    ''' </summary>
    Public RegionStack As Integer
    ''' <summary>
    ''' Per-size tables of corner cut widths built by CalcRegionpoints for indexes 1 to 3 (radius 8,
    ''' 16, 30); each list holds one Point per row y from 0 to r, with X as the number of pixels to
    ''' cut in that row. Index 0 is never filled, so RoundedRegionPre may only index it with levels
    ''' 1 to 3.
    ''' </summary>
    Public RegionPoints(3) As ArrayList
    ''' <summary>
    ''' Radius belonging to each table slot: 8, 16 and 30 at indexes 1 to 3, and at index 0 the
    ''' half-side radius that RoundedRegionPre computes for levels above 3.
    ''' </summary>
    Public RoundedRadius(3) As Integer
    ''' <summary>
    ''' Fixed outline offsets set by CalcRegionpoints: index 1 gets fifteen hand-entered points for
    ''' the radius-8 corner, indexes 2 and 3 get empty lists.
    ''' </summary>
    Public BorderPoints(3) As ArrayList
    ''' <summary>
    ''' Cache of 1-pixel-wide effect strips keyed by "height:ARGB1:ARGB2:effect" as built in
    ''' DrawEffect. Entries are never removed one by one; the bitmaps stay alive until
    ''' ClearEffectHashtable disposes them all.
    ''' </summary>
    Public EffectHash As New Hashtable

    ''' <summary>
    ''' Pixel radii matching the table slots built by CalcRegionpoints (8, 16, 30), with Maximum as
    ''' 0; RoundedRegionPre itself takes levels 1 to 3 or larger values, not these pixel sizes.
    ''' </summary>
    Public Enum RoundedRegionSize As Integer
        Small = 8
        Medium = 16
        Large = 30
        Maximum = 0
    End Enum

    ''' <summary>
    ''' Precomputes corner cut widths for radii 8, 16 and 30. For each row y from 0 to r it scans
    ''' columns j from 0 upward and stops at the first one inside the circle of radius r centred at
    ''' (r, r); X is the last column that tested outside, or 0 if column 0 is already inside. Every
    ''' row finds a hit by j = r at the latest, so each list ends up with r + 1 points.
    ''' </summary>
    Public Sub CalcRegionpoints()
        Dim r As Integer
        For i As Integer = 1 To 3
            Select Case i
                Case 1
                    r = 8
                Case 2
                    r = 16
                Case 3
                    r = 30
            End Select
            RoundedRadius(i) = r
            RegionPoints(i) = New ArrayList
            Dim x As Integer
            Dim t As Point
            ' Worked example for r = 8: row 0 first reaches the circle at j = 8, since (8-8)² +
            ' (0-8)² = 64 ≤ 64, so x stays 7 and (7, 0) is stored; row 8 is inside already at j =
            ' 0, so (0, 8) is stored.
            For y As Integer = 0 To r
                ' x is reset for each row so a row whose first column is already inside stores 0
                ' instead of the previous row's width.
                x = 0
                For j As Integer = 0 To r
                    If PunktImKreis(j, y, r, r, r) = False Then
                        x = j
                    Else
                        t.X = x
                        t.Y = y
                        RegionPoints(i).Add(t)
                        Exit For
                    End If
                Next
            Next y
            ' BorderPoints is rebuilt from scratch on each call; only the radius-8 slot receives
            ' points, the other two stay empty lists.
            BorderPoints(i) = New ArrayList
            Select Case i
                Case 1
                    'BorderPoints
                    t.X = 10 : t.Y = 0 : BorderPoints(i).Add(t)
                    t.X = 9 : t.Y = 0 : BorderPoints(i).Add(t)
                    t.X = 9 : t.Y = 1 : BorderPoints(i).Add(t)
                    t.X = 8 : t.Y = 1 : BorderPoints(i).Add(t)
                    t.X = 8 : t.Y = 2 : BorderPoints(i).Add(t)
                    t.X = 7 : t.Y = 3 : BorderPoints(i).Add(t)
                    t.X = 6 : t.Y = 4 : BorderPoints(i).Add(t)
                    t.X = 5 : t.Y = 4 : BorderPoints(i).Add(t)
                    t.X = 4 : t.Y = 5 : BorderPoints(i).Add(t)
                    t.X = 3 : t.Y = 5 : BorderPoints(i).Add(t)
                    t.X = 3 : t.Y = 6 : BorderPoints(i).Add(t)
                    t.X = 3 : t.Y = 7 : BorderPoints(i).Add(t)
                    t.X = 2 : t.Y = 8 : BorderPoints(i).Add(t)
                    t.X = 1 : t.Y = 9 : BorderPoints(i).Add(t)
                    t.X = 0 : t.Y = 10 : BorderPoints(i).Add(t)
                Case 2
                Case 3
            End Select
        Next
    End Sub

    ''' <summary>
    ''' Applies a rounded window region to control c and returns the region handle in RGN1. The
    ''' first call fills the corner tables through CalcRegionpoints. Radius 1 to 3 selects a
    ''' precomputed table (8, 16 or 30 pixels); any Radius above 3 is replaced by half the smaller
    ''' side and handed to RoundedRegion. Each call is meant to be balanced by DeleteRegion, which
    ''' removes the region and undoes the RegionStack increment. Exceptions are caught and
    ''' discarded.
    ''' </summary>
    Public Sub RoundedRegionPre(ByVal c As Control, ByVal Radius As Integer, ByRef RGN1 As IntPtr)
        RegionStack += 1
        ' ki guards the one-time table build; without it CalcRegionpoints would rebuild all three
        ' lists and reallocate BorderPoints on every region request.
        If Not ki Then
            CalcRegionpoints()
            ki = True
        End If
        Try
            Dim hWnd As IntPtr = pGetHwnd(c)
            Dim Width As Integer = c.Width
            Dim Height As Integer = c.Height
            Dim RGN2 As IntPtr
            Dim iResult As Integer
            ' RGN1 starts as the full client rectangle and the corners are subtracted from it; a
            ' zero handle means creation failed, and the method leaves without touching the
            ' window.
            RGN1 = CreateRectRgn(0, 0, Width, Height)
            If RGN1.ToInt32 = 0 Then Exit Sub
            ' Any Radius above 3 becomes half the smaller side: for a 100 × 40 control r = 40 and
            ' Radius = CInt(20) = 20. CInt rounds halves to even, so a smaller side of 41 gives
            ' CInt(20.5) = 20 while 43 gives CInt(21.5) = 22.
            If Radius > 3 Then
                Dim r As Integer
                If c.Height > c.Width Then
                    r = c.Width
                Else
                    r = c.Height
                End If
                Radius = CInt(r / 2)
                RoundedRadius(0) = Radius
                ' RGN1 is already non-zero here, so RoundedRegion reuses it instead of creating a
                ' second rectangle, and applies it with SetWindowRgn itself.
                RoundedRegion(c, Radius, RGN1)
            Else
                'Osten/Wesetn
                Dim t As Point
                Dim x As Integer
                Dim y As Integer
                ' Radius must be 1, 2 or 3 here, because it indexes the table directly. Each entry
                ' removes one row of X pixels at all four corners: the top corners use row y, the
                ' bottom corners row Height - y, and the right corners are mirrored with Width -
                ' x.
                For j As Integer = 0 To RegionPoints(Radius).Count - 1
                    t = DirectCast(RegionPoints(Radius)(j), Point)
                    y = t.Y : x = t.X
                    RGN2 = CreateRectRgn(0, y, x, y + 1)
                    ' Each temporary strip is deleted right after the combine, since CombineRgn
                    ' copies the result into RGN1 and keeps no reference to RGN2; a strip whose
                    ' creation failed (zero handle) is skipped.
                    If RGN2.ToInt32 <> 0 Then iResult = CombineRgn(RGN1, RGN1, RGN2, RGN_DIFF) : DeleteObject(RGN2)
                    RGN2 = CreateRectRgn(Width - x, y, Width, y + 1)
                    If RGN2.ToInt32 <> 0 Then iResult = CombineRgn(RGN1, RGN1, RGN2, RGN_DIFF) : DeleteObject(RGN2)
                    RGN2 = CreateRectRgn(0, Height - y, x, Height - y + 1)
                    If RGN2.ToInt32 <> 0 Then iResult = CombineRgn(RGN1, RGN1, RGN2, RGN_DIFF) : DeleteObject(RGN2)
                    RGN2 = CreateRectRgn(Width - x, Height - y, Width, Height - y + 1)
                    If RGN2.ToInt32 <> 0 Then iResult = CombineRgn(RGN1, RGN1, RGN2, RGN_DIFF) : DeleteObject(RGN2)
                Next j
                ' -1 is nonzero and so requests a redraw. After this succeeds the window owns
                ' RGN1; the caller still holds the handle, and DeleteRegion checks it for non-zero
                ' before removing the region.
                iResult = SetWindowRgn(hWnd, RGN1, -1)
            End If
        Catch ex As Exception
            Dim tt As String
            tt = ex.ToString
            tt = tt
        End Try
    End Sub

    ''' <summary>
    ''' Removes the region set by RoundedRegionPre. Nothing happens when BeendenFlag is True or RGN1
    ''' is already zero, so a repeated call on a zeroed handle does not decrement RegionStack again.
    ''' Passing IntPtr.Zero to SetWindowRgn restores the plain rectangular window and lets the
    ''' system release the region it owned; RGN1 is zeroed only when a window handle was found.
    ''' </summary>
    Public Sub DeleteRegion(ByVal c As Control, ByRef RGN1 As IntPtr)
        Try
            If BeendenFlag = False Then
                If RGN1.ToInt32 = 0 Then Exit Sub
                RegionStack -= 1
                Dim hWnd As IntPtr = pGetHwnd(c)
                ' A nonzero Integer converts to True, so this branch runs whenever pGetHwnd
                ' returned a real handle.
                If hWnd.ToInt32 Then
                    Dim iResult As Integer
                    iResult = SetWindowRgn(hWnd, IntPtr.Zero, 0)
                    RGN1 = IntPtr.Zero
                Else
                End If
            End If
        Catch ex As Exception
            Dim tt As String
            tt = ex.ToString
            tt = tt
        End Try
    End Sub

    ''' <summary>
    ''' Cuts circular corners of any radius out of the region in RGN1, creating the full rectangle
    ''' first when RGN1 is zero, then applies it with redraw. It repeats the per-row scan of
    ''' CalcRegionpoints on the fly instead of reading a table, which lets it handle the half-side
    ''' radii that RoundedRegionPre computes. The work grows with up to (Radius + 1)² PunktImKreis
    ''' tests plus four region operations per row.
    ''' </summary>
    Public Sub RoundedRegion(ByVal c As Control, ByVal Radius As Integer, ByRef RGN1 As IntPtr)
        Try
            Dim hWnd As IntPtr = pGetHwnd(c)
            Dim Width As Integer = c.Width
            Dim Height As Integer = c.Height
            Dim RGN2 As IntPtr
            Dim iResult As Integer
            If RGN1.ToInt32 = 0 Then
                RGN1 = CreateRectRgn(0, 0, Width, Height)
                If RGN1.ToInt32 = 0 Then Exit Sub
            End If
            'Ecken
            Dim x As Integer
            ' Example with Width 100 and Radius 20: row 0 first meets the circle at j = 20, so x =
            ' 19 and the strips (0, 0)-(19, 1) and (81, 0)-(100, 1) are removed; at row 20 column
            ' 0 is already inside, x stays 0 and the strips are empty.
            For y As Integer = 0 To Radius
                x = 0
                For j As Integer = 0 To Radius
                    If PunktImKreis(j, y, Radius, Radius, Radius) = False Then
                        x = j
                    Else
                        RGN2 = CreateRectRgn(0, y, x, y + 1)
                        If RGN2.ToInt32 <> 0 Then iResult = CombineRgn(RGN1, RGN1, RGN2, RGN_DIFF) : DeleteObject(RGN2)

                        RGN2 = CreateRectRgn(Width - x, y, Width, y + 1)
                        If RGN2.ToInt32 <> 0 Then iResult = CombineRgn(RGN1, RGN1, RGN2, RGN_DIFF) : DeleteObject(RGN2)

                        RGN2 = CreateRectRgn(0, Height - y, x, Height - y + 1)
                        If RGN2.ToInt32 <> 0 Then iResult = CombineRgn(RGN1, RGN1, RGN2, RGN_DIFF) : DeleteObject(RGN2)

                        RGN2 = CreateRectRgn(Width - x, Height - y, Width, Height - y + 1)
                        If RGN2.ToInt32 <> 0 Then iResult = CombineRgn(RGN1, RGN1, RGN2, RGN_DIFF) : DeleteObject(RGN2)
                        ' Exit For ends the column scan at the first inside column, so exactly one
                        ' set of four strips is cut per row.
                        Exit For
                    End If
                Next
            Next y

            ' Applies the trimmed region; from here the window owns RGN1, which the caller still
            ' holds by reference for DeleteRegion.
            iResult = SetWindowRgn(hWnd, RGN1, -1)

        Catch ex As Exception
            Dim tt As String
            tt = ex.ToString
            tt = tt
        End Try
    End Sub


    ''' <summary>
    ''' Inclusive circle test: True when (x - xm)² + (y - ym)² ≤ Radius², so boundary points count
    ''' as inside. For centre (0, 0) and Radius 5, the point (3, 4) gives 9 + 16 = 25 ≤ 25 and is
    ''' inside, while (4, 4) gives 32 and is outside. Math.Pow returns Double and both sums are
    ''' converted to Long before comparing.
    ''' </summary>
    Public Function PunktImKreis(ByVal x As Integer, ByVal y As Integer, ByVal xm As Integer, ByVal ym As Integer, ByVal Radius As Integer) As Boolean
        'Pythagoras
        'Kreisgleichung : (x - xm)² + (y - ym)² = r²
        Dim gk As Long = (Math.Pow(x - xm, 2) + Math.Pow(y - ym, 2))
        Dim Radius2 As Long = (Math.Pow(Radius, 2))
        If gk <= Radius2 Then Return True Else Return False

    End Function

    ''' <summary>
    ''' Inclusive ellipse test on the normalised sum (x - xm)²/RadiusX² + (y - ym)²/RadiusY² ≤ 1.
    ''' For centre (0, 0), RadiusX 4 and RadiusY 2, the point (2, 1) gives 4/16 + 1/4 = 0.5 and is
    ''' inside. A zero radius makes the Double division yield NaN or Infinity, neither of which
    ''' compares as ≤ 1, so the result is False.
    ''' </summary>
    Public Function PunktInEllipse(ByVal x As Integer, ByVal y As Integer, ByVal xm As Integer, ByVal ym As Integer, ByVal RadiusX As Integer, ByVal RadiusY As Integer) As Boolean
        'Pythagoras
        'Ellips Grundgleichung x² / a² + y² / b² = 1
        'Ellips Gl compensiert : (x - xm)² / RadiusX² + (y - ym)² / RadiusY² = 1
        Dim gk As Double = (Math.Pow(x - xm, 2) / (Math.Pow(RadiusX, 2)) + Math.Pow(y - ym, 2) / (Math.Pow(RadiusY, 2)))
        If gk <= 1 Then Return True Else Return False

    End Function

    ''' <summary>
    ''' Reports on which side of the line through a and b the point p lies: it evaluates the line's
    ''' y at p.X and returns True when p.Y is at most that value, i.e. p is on the line or above it
    ''' with y growing downward. For a vertical line it returns True when p.X ≥ a.X. With a = (0, 0)
    ''' and b = (10, 10), p = (5, 3) gives line y 5 &gt; 3 and True; p = (5, 7) gives False.
    ''' </summary>
    Public Function equ(ByVal a As Point, ByVal b As Point, ByVal p As Point) As Boolean
        Dim y As Integer
        If (b.X - a.X) <> 0 Then
            ' The division yields a Double that is rounded to Integer on assignment, so the
            ' comparisons below work on the rounded line height.
            y = (((b.Y - a.Y) * (p.X - a.X)) / (b.X - a.X) + a.Y)
            If y < p.Y Then Return False ' Der Punkt liegt rechts im Dreieck
            If y = p.Y Then Return True ' Der Punkt liegt auf einer Geraden
            If y > p.Y Then Return True ' Der Punkt liegt links im Dreieck
        Else
            If p.X >= a.X Then Return True Else Return False
        End If
    End Function
    ''' <summary>
    ''' Triangle containment by same-side tests: for each edge, equ is applied to the opposite
    ''' vertex and to p, and p is outside as soon as one edge puts them on different sides. For a =
    ''' (0,0), b = (10,0), c = (0,10) and p = (2,2), the three edges give False/False, True/True and
    ''' True/True, so the result is True. Since equ counts a point on the line as True, p on an edge
    ''' is inside only when the opposite vertex also tests True for that edge.
    ''' </summary>
    Public Function PunktImDreieck(ByVal a As Point, ByVal b As Point, ByVal c As Point, ByVal p As Point) As Boolean
        Dim RET As Boolean = True
        If (equ(a, b, c) = Not equ(a, b, p)) Or (equ(b, c, a) = Not equ(b, c, p)) Or (equ(c, a, b) = Not equ(c, a, p)) Then
            'Punkt außerhalb des Dreiecks
            RET = False
        Else
            'Punkt innerhalb des Dreiecks
            RET = True
        End If
        Return RET
    End Function

    ''' <summary>
    ''' löscht die bitmaps, die in der hashtable als Objekt gespeichert sind und löscht die Hashtable
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub ClearEffectHashtable()
        ' Disposes every cached bitmap before clearing, since DrawEffect hands each new strip to
        ' EffectHash and disposes none itself; entries that are not Bitmap are dropped without
        ' disposal.
        If EffectHash.Count > 0 Then
            For Each o As Object In EffectHash.Values
                If TypeOf o Is Bitmap Then DirectCast(o, Bitmap).Dispose()
            Next
            EffectHash.Clear()
        End If
    End Sub

    ''' <summary>
    ''' One-time flag for CalcRegionpoints, checked and set by RoundedRegionPre; it is never reset,
    ''' so the tables are built once for the life of the module.
    ''' </summary>
    Private ki As Boolean

    ''' <summary>
    ''' Stretches the whole of bmp into the destination rectangle, with the path chosen by platform.
    ''' Nothing is drawn when g or bmp is Nothing, and any exception is swallowed. The desktop path
    ''' uses GDI StretchBlt with SRCCOPY, copying pixels without alpha blending, and the Unix path
    ''' reproduces that with managed drawing. On desktop Windows bmp must be a Bitmap; any other
    ''' Image fails the cast and draws nothing.
    ''' </summary>
    Public Sub DrawStretchedImage(ByVal g As Graphics, ByVal bmp As Image, ByVal x As Integer, ByVal y As Integer, ByVal width As Integer, ByVal height As Integer)
        Try
            If Not (g Is Nothing) AndAlso Not (bmp Is Nothing) Then
                If Environment.OSVersion.Platform = PlatformID.WinCE Then
                    Dim sourceRect As New Rectangle(0, 0, bmp.Width, bmp.Height)
                    Dim destRect As New Rectangle(x, y, width, height)
                    ' On WinCE the managed DrawImage overload with explicit source and destination
                    ' rectangles does the scaling.
                    g.DrawImage(bmp, destRect, sourceRect, GraphicsUnit.Pixel)
                    sourceRect = Nothing
                    destRect = Nothing
                ElseIf Environment.OSVersion.Platform = PlatformID.Unix Then
                    ' Ohne gdi32 (Mono): verwaltet strecken, Pixel ohne Überblendung wie StretchBlt.
                    ' GetHdc bliebe sonst ohne ReleaseHdc und sperrte g.
                    Dim streifen As Bitmap = TryCast(bmp, Bitmap)
                    ' Example of the row-wise fill: a 30-pixel strip drawn at height 60 colours
                    ' destination row 45 from source row 45 * 30 \ 60 = 22; Math.Min caps the
                    ' index at the last source row. A height of 0 or less skips this branch.
                    If streifen IsNot Nothing AndAlso streifen.Width = 1 AndAlso height > 0 Then
                        ' libgdiplus streckt eine 1 Pixel breite Quelle nicht (nur die erste
                        ' Spalte); der Effektstreifen wird daher zeilenweise gefüllt.
                        For zeile As Integer = 0 To height - 1
                            Using b As New SolidBrush(streifen.GetPixel(0, Math.Min(streifen.Height - 1, zeile * streifen.Height \ height)))
                                g.FillRectangle(b, x, y + zeile, width, 1)
                            End Using
                        Next
                        ' Exit Sub skips the general stretch below, which would otherwise paint
                        ' the same area a second time.
                        Exit Sub
                    End If
                    ' Interpolation and pixel offset are saved and restored around the draw so the
                    ' caller's Graphics settings are unchanged; NearestNeighbor with Half offset
                    ' maps each destination pixel to one source pixel without blending.
                    Dim altInterpolation As Drawing2D.InterpolationMode = g.InterpolationMode
                    Dim altOffset As Drawing2D.PixelOffsetMode = g.PixelOffsetMode
                    g.InterpolationMode = Drawing2D.InterpolationMode.NearestNeighbor
                    g.PixelOffsetMode = Drawing2D.PixelOffsetMode.Half
                    g.DrawImage(bmp, New Rectangle(x, y, width, height), New Rectangle(0, 0, bmp.Width, bmp.Height), GraphicsUnit.Pixel)
                    g.InterpolationMode = altInterpolation
                    g.PixelOffsetMode = altOffset
                Else
                    ' GetHbitmap creates a separate GDI bitmap that the caller must delete. It is
                    ' selected into a memory DC compatible with the target, blitted with scaling,
                    ' and then the previous bitmap is selected back; the handle SelectObject
                    ' returns at that point is hBitmap itself, which is deleted along with the
                    ' memory DC. Selecting back comes first because a bitmap still selected into a
                    ' DC cannot be deleted.
                    Dim hBitmap As IntPtr = DirectCast(bmp, Bitmap).GetHbitmap()
                    Dim graphicsHdc As IntPtr = g.GetHdc()
                    Dim compatableHDC As IntPtr = CreateCompatibleDC(graphicsHdc)
                    Dim oldHbitmap As IntPtr = SelectObject(compatableHDC, hBitmap)
                    StretchBlt(graphicsHdc, x, y, width, height, compatableHDC, 0, 0, bmp.Width, bmp.Height, SRCCOPY)
                    Dim rval As IntPtr = SelectObject(compatableHDC, oldHbitmap)
                    DeleteObject(rval)
                    DeleteDC(compatableHDC)
                    ' ReleaseHdc must pair with GetHdc; until it runs, the Graphics object cannot
                    ' be used for managed drawing.
                    g.ReleaseHdc(graphicsHdc)
                End If
            End If

        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Copies a width × height block from (srcX, srcY) of bmp to (destX, destY) on g without
    ''' scaling: on Unix with a managed DrawImage whose source and destination sizes match, on every
    ''' other platform (WinCE included) with the same GDI memory-DC sequence as DrawStretchedImage.
    ''' Nothing happens when g or bmp is Nothing, and exceptions are swallowed.
    ''' </summary>
    Public Sub BltImage(ByVal g As Graphics, ByVal bmp As Bitmap, ByVal srcX As Integer, ByVal srcY As Integer, ByVal destX As Integer, ByVal destY As Integer, ByVal width As Integer, ByVal height As Integer)
        Try
            If Not (g Is Nothing) AndAlso Not (bmp Is Nothing) AndAlso Environment.OSVersion.Platform = PlatformID.Unix Then
                ' Ohne gdi32 (Mono): verwaltet kopieren, 1:1 wie StretchBlt hier
                g.DrawImage(bmp, New Rectangle(destX, destY, width, height), New Rectangle(srcX, srcY, width, height), GraphicsUnit.Pixel)
            ElseIf Not (g Is Nothing) AndAlso Not (bmp Is Nothing) Then
                Dim hBitmap As IntPtr = bmp.GetHbitmap()
                Dim graphicsHdc As IntPtr = g.GetHdc()
                Dim compatableHDC As IntPtr = CreateCompatibleDC(graphicsHdc)
                Dim oldHbitmap As IntPtr = SelectObject(compatableHDC, hBitmap)
                StretchBlt(graphicsHdc, destX, destY, width, height, compatableHDC, srcX, srcY, width, height, SRCCOPY)
                Dim rval As IntPtr = SelectObject(compatableHDC, oldHbitmap)
                DeleteObject(rval)
                DeleteDC(compatableHDC)
                g.ReleaseHdc(graphicsHdc)
            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Fills (x, y, w, h) with col1 when effect is None; otherwise draws the effect from a cached
    ''' 1-pixel-wide strip. The key ignores width and position, so every call with the same height,
    ''' colours and effect reuses one bitmap and only stretches it horizontally; the first such call
    ''' renders it through DrawEffectNew at x = 0, y = 0 with width 1.
    ''' </summary>
    Public Sub DrawEffect(ByRef g As Graphics, ByVal effect As FieldEffect, ByVal x As Integer, ByVal y As Integer, ByVal w As Integer, ByVal h As Integer, ByVal col1 As Color, ByVal col2 As Color)
        If effect = FieldEffect.None Then
            Dim b As New SolidBrush(col1)
            g.FillRectangle(b, x, y, w, h)
            b.Dispose()
            b = Nothing
        Else
            ' Example key for h = 24, opaque blue col1 and opaque white col2 with Metallic_2:
            ' "24:FF0000FF:FFFFFFFF:Metallic_2". Hex of the negative ToArgb value gives all eight
            ' hex digits, so alpha is part of the key.
            Dim key As String = h.ToString & ":" & Hex(col1.ToArgb) & ":" & Hex(col2.ToArgb) & ":" & effect.ToString
            If EffectHash.Count > 0 And EffectHash.ContainsKey(key) Then
                DrawStretchedImage(g, DirectCast(EffectHash(key), Bitmap), x, y, w, h)
            Else
                ' Format32bppRgb has no alpha channel, so the cached strip is opaque even when
                ' col1 or col2 is translucent.
                Dim BMP As New Bitmap(1, h, System.Drawing.Imaging.PixelFormat.Format32bppRgb)
                Dim G2 As Graphics = Graphics.FromImage(BMP)
                DrawEffectNew(G2, effect, 0, 0, 1, h, col1, col2)
                G2.Dispose()
                G2 = Nothing
                DrawStretchedImage(g, BMP, x, y, w, h)
                ' The new bitmap goes into the cache undisposed after being drawn once; EffectHash
                ' owns it from here on.
                EffectHash.Add(key, BMP)
            End If
            key = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Control-based variant of the overload above: colours, effect and size come from C (BackColor
    ''' as first colour, ForeColor as second, Effects, Width, Height), the strip is rendered by the
    ''' control overload of DrawEffectNew, and it is always drawn at (0, 0). Both overloads use the
    ''' same key format and the same EffectHash, so an entry created by one is reused by the other.
    ''' </summary>
    Public Sub DrawEffect(ByRef C As CSteuerelement, ByRef g As Graphics)
        If C.Effects = FieldEffect.None Then
            Dim b As New SolidBrush(C.BackColor)
            g.FillRectangle(b, 0, 0, C.Width, C.Height)
            b.Dispose()
        Else
            Dim w As Integer = C.Width
            Dim h As Integer = C.Height
            Dim col1 As Color = C.BackColor
            Dim col2 As Color = C.ForeColor
            Dim effect As FieldEffect = C.Effects
            Dim key As String = ""
            ' Only the height enters the key, so widening or narrowing the control reuses the
            ' cached strip, while a height change renders a new one.
            key = h.ToString & ":" & Hex(col1.ToArgb) & ":" & Hex(col2.ToArgb) & ":" & effect.ToString
            If EffectHash.Count > 0 And EffectHash.ContainsKey(key) Then
                DrawStretchedImage(g, DirectCast(EffectHash(key), Bitmap), 0, 0, C.Width, C.Height)
            Else
                Dim BMP As New Bitmap(1, h, System.Drawing.Imaging.PixelFormat.Format32bppRgb)
                Dim G2 As Graphics = Graphics.FromImage(BMP)
                DrawEffectNew(C, G2)
                G2.Dispose()
                DrawStretchedImage(g, BMP, 0, 0, C.Width, C.Height)
                EffectHash.Add(key, BMP)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Renders the effect for C into a 1-pixel column of height C.Height as horizontal bands drawn
    ''' by Gradient. Metallic_1, Metallic_3, Metallic_4 and Glass first clear to BackColor and then
    ''' overlay bands; Metallic_2 fills both halves with gradients directly. Colours accepted by
    ''' IsSpecialColor take fixed partner colours from GetColors, all others are derived with
    ''' BrightnessColor. The first band starts at Y = -1 and Gradient draws h0 + 1 lines, so its
    ''' first line falls outside the bitmap and it covers rows 0 to h0 - 1.
    ''' </summary>
    Public Sub DrawEffectNew(ByRef C As CSteuerelement, ByRef g As Graphics)
        Dim w As Integer = 1
        Dim h As Integer = C.Height
        Dim col1 As Color = C.BackColor
        Dim col2 As Color = C.ForeColor
        Dim effect As FieldEffect = C.Effects
        Select Case effect
            Case FieldEffect.Metallic_1
                g.Clear(col1)
                ' Metallic_1 example with h = 30: the top band covers rows -1 to 9, the bottom
                ' band starts at CInt(20) = 20 and covers rows 20 to 30, and rows 10 to 19 keep
                ' col1. Because Gradient paints its second colour first, both outer edges fade
                ' toward BrightnessColor(col2, 80) and both bands meet col1 toward the middle.
                Gradient(g, 0, -1, w, CInt(h / 3), col1, BrightnessColor(col2, 80), 0)
                Gradient(g, 0, CInt(h / 3 * 2), w, CInt(h / 3), BrightnessColor(col2, 80), col1, 0)
            Case FieldEffect.Metallic_2
                ' IsSpecialColor and GetColors test the same eight RGB combinations, so for a
                ' special colour cc has four entries here and one entry in the cases below; the
                ' length checks fall back to a plain fill otherwise.
                If IsSpecialColor(col1) Then
                    Dim cc() As Color = GetColors(col1, effect)
                    If cc Is Nothing Or cc.Length < 4 Then
                        g.Clear(col1)
                        Exit Select
                    End If
                    Gradient(g, 0, -1, w, CInt(h / 2), cc(0), cc(1), 0)
                    ' The halves use CInt(h / 2), which rounds halves to even: h = 25 gives 12, so
                    ' the bands cover rows -1 to 11 and 12 to 24, and h = 27 gives 14, with rows
                    ' -1 to 13 and 14 to 28; either way every row of the strip is painted.
                    Gradient(g, 0, CInt(h / 2), w, CInt(h / 2), cc(2), cc(3), 0)
                    cc = Nothing
                Else
                    Gradient(g, 0, -1, w, CInt(h / 2), BrightnessColor(col1, 80), BrightnessColor(col1, 150), 0)
                    Gradient(g, 0, CInt(h / 2), w, CInt(h / 2), BrightnessColor(col1, 150), BrightnessColor(col1, 70), 0)
                End If
            Case FieldEffect.Metallic_3
                ' Metallic_3 keeps col1 in the middle third and fades the outer thirds toward a
                ' lighter partner: cc(0) for special colours, BrightnessColor(col1, 180)
                ' otherwise.
                g.Clear(col1)
                If IsSpecialColor(col1) Then
                    Dim cc() As Color = GetColors(col1, effect)
                    If cc Is Nothing Or cc.Length < 1 Then
                        Exit Select
                    End If
                    Gradient(g, 0, -1, w, CInt(h / 3), col1, cc(0), 0)
                    Gradient(g, 0, CInt(h / 3 * 2), w, CInt(h / 3), cc(0), col1, 0)
                    cc = Nothing
                Else
                    Gradient(g, 0, -1, w, CInt(h / 3), col1, BrightnessColor(col1, 180), 0)
                    Gradient(g, 0, CInt(h / 3 * 2), w, CInt(h / 3), BrightnessColor(col1, 180), col1, 0)
                End If
            Case FieldEffect.Metallic_4
                ' Because Gradient paints its second colour first, the two halves meet in the
                ' middle at cc(0) or BrightnessColor(col1, 200) and fade to col1 or
                ' BrightnessColor(col1, 60) at the top and bottom.
                g.Clear(col1)
                If IsSpecialColor(col1) Then
                    Dim cc() As Color = GetColors(col1, effect)
                    If cc Is Nothing Or cc.Length < 1 Then
                        Exit Select
                    End If
                    Gradient(g, 0, -1, w, CInt(h / 2), cc(0), col1, 0)
                    Gradient(g, 0, CInt(h / 2), w, CInt(h / 2), col1, cc(0), 0)
                    cc = Nothing
                Else
                    Gradient(g, 0, -1, w, CInt(h / 2), BrightnessColor(col1, 200), BrightnessColor(col1, 60), 0)
                    Gradient(g, 0, CInt(h / 2), w, CInt(h / 2), BrightnessColor(col1, 60), BrightnessColor(col1, 200), 0)
                End If
            Case FieldEffect.Glass
                ' Glass draws only the upper half: it fades from the partner colour near the top
                ' to col1 at the middle, and the lower half keeps the col1 from Clear.
                g.Clear(col1)
                If IsSpecialColor(col1) Then
                    Dim cc() As Color = GetColors(col1, effect)
                    If cc Is Nothing Or cc.Length < 1 Then
                        Exit Select
                    End If
                    Gradient(g, 0, -1, w, CInt(h / 2), col1, cc(0), 0)
                    cc = Nothing
                Else
                    Gradient(g, 0, -1, w, CInt(h / 2), col1, BrightnessColor(col1, 200), 0)
                End If
            Case Else
                g.Clear(col1)
        End Select
    End Sub

    ''' <summary>
    ''' Same bands as the control overload, but for explicit arguments: it fills with a SolidBrush
    ''' instead of Graphics.Clear and starts the first band at y instead of -1. The second bands sit
    ''' at the absolute rows CInt(h / 3 * 2) or CInt(h / 2) without adding y; DrawEffect always
    ''' calls this with y = 0. The brush is disposed at the end on every path, including the early
    ''' Exit Select branches.
    ''' </summary>
    Public Sub DrawEffectNew(ByRef g As Graphics, ByVal effect As FieldEffect, ByVal x As Integer, ByVal y As Integer, ByVal w As Integer, ByVal h As Integer, ByVal col1 As Color, ByVal col2 As Color)
        Dim b As New SolidBrush(col1)
        Select Case effect
            Case FieldEffect.Metallic_1
                g.FillRectangle(b, x, y, w, h)
                Gradient(g, x, y, w, CInt(h / 3), col1, BrightnessColor(col2, 80), 0)
                Gradient(g, x, CInt(h / 3 * 2), w, CInt(h / 3), BrightnessColor(col2, 80), col1, 0)
            Case FieldEffect.Metallic_2
                If IsSpecialColor(col1) Then
                    Dim cc() As Color = GetColors(col1, effect)
                    If cc Is Nothing Or cc.Length < 4 Then
                        g.FillRectangle(b, x, y, w, h)
                        Exit Select
                    End If
                    Gradient(g, x, y, w, CInt(h / 2), cc(0), cc(1), 0)
                    Gradient(g, x, CInt(h / 2), w, CInt(h / 2), cc(2), cc(3), 0)
                    cc = Nothing
                Else
                    Gradient(g, x, y, w, CInt(h / 2), BrightnessColor(col1, 80), BrightnessColor(col1, 150), 0)
                    Gradient(g, x, CInt(h / 2), w, CInt(h / 2), BrightnessColor(col1, 150), BrightnessColor(col1, 70), 0)
                End If
            Case FieldEffect.Metallic_3
                g.FillRectangle(b, x, y, w, h)
                If IsSpecialColor(col1) Then
                    Dim cc() As Color = GetColors(col1, effect)
                    If cc Is Nothing Or cc.Length < 1 Then
                        Exit Select
                    End If
                    Gradient(g, x, y, w, CInt(h / 3), col1, cc(0), 0)
                    Gradient(g, x, CInt(h / 3 * 2), w, CInt(h / 3), cc(0), col1, 0)
                    cc = Nothing
                Else
                    Gradient(g, x, y, w, CInt(h / 3), col1, BrightnessColor(col1, 180), 0)
                    Gradient(g, x, CInt(h / 3 * 2), w, CInt(h / 3), BrightnessColor(col1, 180), col1, 0)
                End If
            Case FieldEffect.Metallic_4
                g.FillRectangle(b, x, y, w, h)
                If IsSpecialColor(col1) Then
                    Dim cc() As Color = GetColors(col1, effect)
                    If cc Is Nothing Or cc.Length < 1 Then
                        Exit Select
                    End If
                    Gradient(g, x, y, w, CInt(h / 2), cc(0), col1, 0)
                    Gradient(g, x, CInt(h / 2), w, CInt(h / 2), col1, cc(0), 0)
                    cc = Nothing
                Else
                    Gradient(g, x, y, w, CInt(h / 2), BrightnessColor(col1, 200), BrightnessColor(col1, 60), 0)
                    Gradient(g, x, CInt(h / 2), w, CInt(h / 2), BrightnessColor(col1, 60), BrightnessColor(col1, 200), 0)
                End If
            Case FieldEffect.Glass
                g.FillRectangle(b, x, y, w, h)
                If IsSpecialColor(col1) Then
                    Dim cc() As Color = GetColors(col1, effect)
                    If cc Is Nothing Or cc.Length < 1 Then
                        Exit Select
                    End If
                    Gradient(g, x, y, w, CInt(h / 2), col1, cc(0), 0)
                    cc = Nothing
                Else
                    Gradient(g, x, y, w, CInt(h / 2), col1, BrightnessColor(col1, 200), 0)
                End If
            Case Else
                g.FillRectangle(b, x, y, w, h)
        End Select
        b.Dispose()
        b = Nothing

    End Sub


    ''' <summary>
    ''' Lookup of fixed partner colours for the eight pure RGB colours (each channel 0 or 255),
    ''' ignoring alpha. Metallic_2 returns four colours, which DrawEffectNew passes as the colour
    ''' pairs of its upper and lower gradients; Metallic_3, Metallic_4 and Glass return one.
    ''' Metallic_1, None, and any colour outside the eight return Nothing.
    ''' </summary>
    Public Function GetColors(ByVal c As Color, ByVal e As FieldEffect) As Color()
        Dim cc() As Color
        Select Case e
            Case FieldEffect.Metallic_1
                Return Nothing
            Case FieldEffect.Metallic_2
                If c.R = 0 AndAlso c.G = 0 AndAlso c.B = 0 Then
                    ReDim cc(3)
                    cc(0) = Color.FromArgb(25, 25, 25)
                    cc(1) = Color.FromArgb(65, 65, 65)
                    cc(2) = Color.FromArgb(70, 70, 70)
                    cc(3) = Color.FromArgb(0, 0, 0)
                    Return cc
                ElseIf c.R = 255 AndAlso c.G = 255 AndAlso c.B = 255 Then
                    ReDim cc(3)
                    cc(0) = Color.FromArgb(235, 235, 235)
                    cc(1) = Color.FromArgb(255, 255, 255)
                    cc(2) = Color.FromArgb(235, 225, 225)
                    cc(3) = Color.FromArgb(255, 255, 255)
                    Return cc
                ElseIf c.R = 255 AndAlso c.G = 0 AndAlso c.B = 0 Then
                    ReDim cc(3)
                    cc(0) = Color.FromArgb(255, 70, 70)
                    cc(1) = Color.FromArgb(255, 50, 50)
                    cc(2) = Color.FromArgb(255, 120, 120)
                    cc(3) = Color.FromArgb(255, 0, 0)
                    Return cc
                ElseIf c.R = 0 AndAlso c.G = 255 AndAlso c.B = 0 Then
                    ReDim cc(3)
                    cc(0) = Color.FromArgb(70, 255, 70)
                    cc(1) = Color.FromArgb(110, 255, 110)
                    cc(2) = Color.FromArgb(120, 255, 120)
                    cc(3) = Color.FromArgb(0, 255, 0)
                    Return cc
                ElseIf c.R = 0 AndAlso c.G = 0 AndAlso c.B = 255 Then
                    ReDim cc(3)
                    cc(0) = Color.FromArgb(70, 70, 255)
                    cc(1) = Color.FromArgb(110, 110, 255)
                    cc(2) = Color.FromArgb(85, 85, 255)
                    cc(3) = Color.FromArgb(0, 0, 255)
                    Return cc
                ElseIf c.R = 255 AndAlso c.G = 255 AndAlso c.B = 0 Then
                    ReDim cc(3)
                    cc(0) = Color.FromArgb(255, 255, 180)
                    cc(1) = Color.FromArgb(255, 255, 150)
                    cc(2) = Color.FromArgb(255, 255, 85)
                    cc(3) = Color.FromArgb(255, 255, 0)
                    Return cc
                ElseIf c.R = 0 AndAlso c.G = 255 AndAlso c.B = 255 Then
                    ReDim cc(3)
                    cc(0) = Color.FromArgb(110, 255, 255)
                    cc(1) = Color.FromArgb(150, 255, 255)
                    cc(2) = Color.FromArgb(85, 255, 255)
                    cc(3) = Color.FromArgb(0, 255, 255)
                    Return cc
                ElseIf c.R = 255 AndAlso c.G = 0 AndAlso c.B = 255 Then
                    ReDim cc(3)
                    cc(0) = Color.FromArgb(255, 75, 255)
                    cc(1) = Color.FromArgb(255, 175, 255)
                    cc(2) = Color.FromArgb(255, 125, 255)
                    cc(3) = Color.FromArgb(255, 0, 255)
                    Return cc
                Else
                    Return Nothing
                End If
            Case FieldEffect.Metallic_3
                If c.R = 0 AndAlso c.G = 0 AndAlso c.B = 0 Then
                    ReDim cc(0)
                    cc(0) = Color.FromArgb(110, 110, 110)
                    Return cc
                ElseIf c.R = 255 AndAlso c.G = 255 AndAlso c.B = 255 Then
                    ReDim cc(0)
                    cc(0) = Color.FromArgb(150, 150, 150)
                    Return cc
                ElseIf c.R = 255 AndAlso c.G = 0 AndAlso c.B = 0 Then
                    ReDim cc(0)
                    cc(0) = Color.FromArgb(255, 150, 150)
                    Return cc
                ElseIf c.R = 0 AndAlso c.G = 255 AndAlso c.B = 0 Then
                    ReDim cc(0)
                    cc(0) = Color.FromArgb(150, 255, 150)
                    Return cc
                ElseIf c.R = 0 AndAlso c.G = 0 AndAlso c.B = 255 Then
                    ReDim cc(0)
                    cc(0) = Color.FromArgb(150, 150, 255)
                    Return cc
                ElseIf c.R = 255 AndAlso c.G = 255 AndAlso c.B = 0 Then
                    ReDim cc(0)
                    cc(0) = Color.FromArgb(255, 255, 255)
                    Return cc
                ElseIf c.R = 0 AndAlso c.G = 255 AndAlso c.B = 255 Then
                    ReDim cc(0)
                    cc(0) = Color.FromArgb(255, 255, 255)
                    Return cc
                ElseIf c.R = 255 AndAlso c.G = 0 AndAlso c.B = 255 Then
                    ReDim cc(0)
                    cc(0) = Color.FromArgb(255, 150, 255)
                    Return cc
                Else
                    Return Nothing
                End If
            Case FieldEffect.Metallic_4
                If c.R = 0 AndAlso c.G = 0 AndAlso c.B = 0 Then
                    ReDim cc(0)
                    cc(0) = Color.FromArgb(125, 125, 125)
                    Return cc
                ElseIf c.R = 255 AndAlso c.G = 255 AndAlso c.B = 255 Then
                    ReDim cc(0)
                    cc(0) = Color.FromArgb(200, 200, 200)
                    Return cc
                ElseIf c.R = 255 AndAlso c.G = 0 AndAlso c.B = 0 Then
                    ReDim cc(0)
                    cc(0) = Color.FromArgb(255, 150, 150)
                    Return cc
                ElseIf c.R = 0 AndAlso c.G = 255 AndAlso c.B = 0 Then
                    ReDim cc(0)
                    cc(0) = Color.FromArgb(150, 255, 150)
                    Return cc
                ElseIf c.R = 0 AndAlso c.G = 0 AndAlso c.B = 255 Then
                    ReDim cc(0)
                    cc(0) = Color.FromArgb(150, 150, 255)
                    Return cc
                ElseIf c.R = 255 AndAlso c.G = 255 AndAlso c.B = 0 Then
                    ReDim cc(0)
                    cc(0) = Color.FromArgb(255, 255, 180)
                    Return cc
                ElseIf c.R = 0 AndAlso c.G = 255 AndAlso c.B = 255 Then
                    ReDim cc(0)
                    cc(0) = Color.FromArgb(180, 255, 255)
                    Return cc
                ElseIf c.R = 255 AndAlso c.G = 0 AndAlso c.B = 255 Then
                    ReDim cc(0)
                    cc(0) = Color.FromArgb(255, 150, 255)
                    Return cc
                Else
                    Return Nothing
                End If
            Case FieldEffect.Glass
                If c.R = 0 AndAlso c.G = 0 AndAlso c.B = 0 Then
                    ReDim cc(0)
                    cc(0) = Color.FromArgb(125, 125, 125)
                    Return cc
                ElseIf c.R = 255 AndAlso c.G = 255 AndAlso c.B = 255 Then
                    ReDim cc(0)
                    cc(0) = Color.FromArgb(200, 200, 200)
                    Return cc
                ElseIf c.R = 255 AndAlso c.G = 0 AndAlso c.B = 0 Then
                    ReDim cc(0)
                    cc(0) = Color.FromArgb(255, 200, 200)
                    Return cc
                ElseIf c.R = 0 AndAlso c.G = 255 AndAlso c.B = 0 Then
                    ReDim cc(0)
                    cc(0) = Color.FromArgb(255, 255, 255)
                    Return cc
                ElseIf c.R = 0 AndAlso c.G = 0 AndAlso c.B = 255 Then
                    ReDim cc(0)
                    cc(0) = Color.FromArgb(150, 150, 255)
                    Return cc
                ElseIf c.R = 255 AndAlso c.G = 255 AndAlso c.B = 0 Then
                    ReDim cc(0)
                    cc(0) = Color.FromArgb(255, 255, 255)
                    Return cc
                ElseIf c.R = 0 AndAlso c.G = 255 AndAlso c.B = 255 Then
                    ReDim cc(0)
                    cc(0) = Color.FromArgb(255, 255, 255)
                    Return cc
                ElseIf c.R = 255 AndAlso c.G = 0 AndAlso c.B = 255 Then
                    ReDim cc(0)
                    cc(0) = Color.FromArgb(255, 150, 255)
                    Return cc
                Else
                    Return Nothing
                End If
            Case Else
                Return Nothing
        End Select
    End Function

    ''' <summary>
    ''' Ermittelt ob die übergebene Farbe eine spezielle CALROZO-Farbe ist
    ''' </summary>
    ''' <param name="c"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function IsSpecialColor(ByVal c As Color) As Boolean
        ' True only when each of R, G and B is 0 or 255, the eight corners of the RGB cube; alpha
        ' is not looked at, so a fully transparent black also counts. GetColors covers exactly the
        ' same set.
        If c.R = 0 And c.G = 0 And c.B = 0 Then Return True
        If c.R = 255 And c.G = 255 And c.B = 255 Then Return True
        If c.R = 255 And c.G = 0 And c.B = 0 Then Return True
        If c.R = 0 And c.G = 255 And c.B = 0 Then Return True
        If c.R = 0 And c.G = 0 And c.B = 255 Then Return True
        If c.R = 255 And c.G = 255 And c.B = 0 Then Return True
        If c.R = 0 And c.G = 255 And c.B = 255 Then Return True
        If c.R = 255 And c.G = 0 And c.B = 255 Then Return True
        Return False
    End Function

    ''' <summary>
    ''' Konvertiert eine ARGB-Farbe in eine andere ARGB-Farbe, sodass der Grafikeffekt erhaten werden kann
    ''' </summary>
    ''' <param name="C1"></param>
    ''' <param name="C2"></param>
    ''' <remarks></remarks>
    Public Sub PreserveColor(ByRef C1 As Color, ByRef C2 As Color)
        ' Each pure colour is moved one step off its extreme (black becomes 5, 5, 5, the others
        ' use 254), so IsSpecialColor no longer accepts it and DrawEffectNew derives the effect
        ' with BrightnessColor instead of the GetColors table; C2 receives a matching darker or
        ' grey partner. The tests run in sequence, but a replaced C1 contains 254 or 5 and cannot
        ' match a later test. Color.FromArgb with three values makes the result opaque, and
        ' unmatched colours leave both arguments unchanged.
        If C1.R = 0 And C1.G = 0 And C1.B = 0 Then C1 = Color.FromArgb(5, 5, 5) : C2 = Color.FromArgb(130, 130, 130)
        If C1.R = 255 And C1.G = 255 And C1.B = 255 Then C1 = Color.FromArgb(254, 254, 254) : C2 = Color.FromArgb(200, 200, 200)
        If C1.R = 255 And C1.G = 0 And C1.B = 0 Then C1 = Color.FromArgb(254, 0, 0) : C2 = Color.FromArgb(200, 0, 0)
        If C1.R = 0 And C1.G = 255 And C1.B = 0 Then C1 = Color.FromArgb(0, 254, 0) : C2 = Color.FromArgb(0, 200, 0)
        If C1.R = 0 And C1.G = 0 And C1.B = 255 Then C1 = Color.FromArgb(0, 0, 254) : C2 = Color.FromArgb(0, 0, 200)
        If C1.R = 255 And C1.G = 255 And C1.B = 0 Then C1 = Color.FromArgb(254, 254, 0) : C2 = Color.FromArgb(150, 150, 150)
        If C1.R = 0 And C1.G = 255 And C1.B = 255 Then C1 = Color.FromArgb(0, 254, 254) : C2 = Color.FromArgb(0, 200, 200)
        If C1.R = 255 And C1.G = 0 And C1.B = 255 Then C1 = Color.FromArgb(254, 0, 254) : C2 = Color.FromArgb(200, 0, 200)
    End Sub

    ''' <summary>
    ''' Paints a linear blend over (X0, Y0, w0, h0) one line at a time: Richtung 0 or 2 draws
    ''' horizontal lines for a top-to-bottom blend, 1 or 3 draws vertical lines for a left-to-right
    ''' blend, and any other value draws nothing. Each line's colour is C2 - (C2 - C1) × f with f
    ''' going from 0 to 1, so the first line gets C2 and the last one C1. The loop runs 0 to h0 (or
    ''' w0), painting h0 + 1 lines.
    ''' </summary>
    Public Sub Gradient(ByVal goff As Graphics, ByVal X0 As Integer, ByVal Y0 As Integer, ByVal w0 As Integer, ByVal h0 As Integer, ByVal C1 As Color, ByVal C2 As Color, ByVal Richtung As Integer)
        If goff Is Nothing Then Exit Sub

        ' jede Endfarbe durch jede Startfarbe: Rot-,Grün- und Blauanteil extrahieren
        ' Da die Farbwerte vorzeichenbehaftet sind (-128 <= Wert <= +127)
        ' werden die Farbwerte in Integer konvertiert!

        If C1.R = C2.R AndAlso C1.G = C2.G AndAlso C1.B = C2.B Then
            ' Equal RGB values take a single solid fill instead; alpha is not compared, so C1's
            ' alpha alone decides the fill, while the blend below is always opaque.
            If w0 <= 0 OrElse h0 <= 0 Then Exit Sub
            Dim bb As New SolidBrush(C1)
            goff.FillRectangle(bb, X0, Y0, w0, h0)
            bb.Dispose()
            bb = Nothing
            Exit Sub
        End If

        ' Index layout: 1 holds the start colour C1, 0 the end colour C2, 3 the difference C2 -
        ' C1, and 2 the colour of the current line.
        Dim rot(3), gruen(3), blau(3) As Integer

        rot(1) = C1.R
        gruen(1) = C1.G
        blau(1) = C1.B

        rot(0) = C2.R
        gruen(0) = C2.G
        blau(0) = C2.B

        rot(3) = rot(0) - rot(1)
        gruen(3) = gruen(0) - gruen(1)
        blau(3) = blau(0) - blau(1)

        Select Case Richtung
            Case 0, 2 ' Vertikaler Verlauf
                If h0 > 0 Then
                    Dim f As Double
                    Dim Y As Integer
                    ' Worked example for one channel with C1 = 0, C2 = 200 and h0 = 4: lines Y = 0
                    ' to 4 get 200, 150, 100, 50 and 0. CInt rounds each intermediate value, and
                    ' since f stays between 0 and 1 the result stays between the two channel
                    ' values.
                    For Y = 0 To h0
                        f = Y / h0
                        rot(2) = CInt(rot(0) - rot(3) * f)
                        gruen(2) = CInt(gruen(0) - gruen(3) * f)
                        blau(2) = CInt(blau(0) - blau(3) * f)

                        ' Farbe für die nächsten Y-Pixel festlegen
                        Dim _Effectcolor As Color = Color.FromArgb(rot(2), gruen(2), blau(2))
                        Dim _Effectpen As New Pen(_Effectcolor)

                        ' A new Pen is created and disposed for each line; the line runs from X0
                        ' to X0 + w0 on row Y0 + Y.
                        goff.DrawLine(_Effectpen, X0, Y0 + Y, X0 + w0, Y0 + Y)
                        _Effectpen.Dispose()
                        _Effectpen = Nothing
                        _Effectcolor = Nothing
                    Next
                End If
            Case 1, 3 ' Horizontaler Verlauf
                If w0 > 0 Then
                    Dim f As Double
                    Dim X As Integer
                    For X = 0 To w0
                        f = X / w0
                        rot(2) = CInt(rot(0) - rot(3) * f)
                        gruen(2) = CInt(gruen(0) - gruen(3) * f)
                        blau(2) = CInt(blau(0) - blau(3) * f)

                        ' Farbe für die nächsten X-Pixel festlegen
                        Dim _Effectcolor As Color = Color.FromArgb(rot(2), gruen(2), blau(2))
                        Dim _Effectpen As New Pen(_Effectcolor)
                        goff.DrawLine(_Effectpen, X0 + X, Y0, X0 + X, Y0 + h0)
                        _Effectpen.Dispose()
                        _Effectpen = Nothing
                        _Effectcolor = Nothing
                    Next
                End If
        End Select
        rot = Nothing : gruen = Nothing : blau = Nothing
    End Sub

    ''' <summary>
    ''' Draws a two-pixel bevel inside (x, y, w, h). togglemode 0 uses ControlDark outside and
    ''' ControlDarkDark inside on the top and left, ControlLightLight outside and ControlLight
    ''' inside on the bottom and right; any other value swaps light and dark. Pen width 0 draws one
    ''' device pixel. Example for x = y = 0, w = 10, h = 5: the outer top line runs along row 0 from
    ''' column 0 to 9, the inner one along row 1 from 1 to 8, and the outer bottom line along row 4.
    ''' </summary>
    Public Sub Draw3DBorder(ByRef g As Graphics, ByVal x As Integer, ByVal y As Integer, ByVal w As Integer, ByVal h As Integer, ByVal togglemode As Integer)
        If g Is Nothing Then Exit Sub

        Dim Black, White, Schatten1, Schatten2 As Pen
        Select Case togglemode
            Case 0
                Black = New Pen(SystemColors.ControlDark, 0)
                White = New Pen(SystemColors.ControlLight, 0)
                Schatten1 = New Pen(SystemColors.ControlDarkDark, 0)
                Schatten2 = New Pen(SystemColors.ControlLightLight, 0)

            Case Else
                Black = New Pen(SystemColors.ControlLight, 0)
                White = New Pen(SystemColors.ControlDark, 0)
                Schatten1 = New Pen(SystemColors.ControlLightLight, 0)
                Schatten2 = New Pen(SystemColors.ControlDarkDark, 0)
        End Select

        g.DrawLine(Black, x, y, x + w - 1, y)
        g.DrawLine(Schatten1, x + 1, y + 1, x + w - 2, y + 1)
        g.DrawLine(Black, x, y, x, y + h - 1)
        g.DrawLine(Schatten1, x + 1, y + 1, x + 1, y + h - 2)
        g.DrawLine(Schatten2, x + w - 1, y, x + w - 1, y + h - 1)
        g.DrawLine(White, x + w - 2, y + 1, x + w - 2, y + h - 1)
        g.DrawLine(Schatten2, x, y + h - 1, x + w - 1, y + h - 1)
        g.DrawLine(White, x + 1, y + h - 2, x + w - 2, y + h - 2)
        Black.Dispose() : White.Dispose() : Schatten1.Dispose() : Schatten2.Dispose()
        Black = Nothing : White = Nothing : Schatten1 = Nothing : Schatten2 = Nothing
    End Sub


    ''' <summary>
    ''' Control variant: a square bevel when C.Rounded is 0, otherwise bevels whose corners are
    ''' arcs. Levels 1 to 3 cap the corner radius at 8, 16 and 30 pixels when the smaller side
    ''' exceeds twice that cap; otherwise, and for any other nonzero level, the radius is half the
    ''' smaller side. For rounded controls the lighter outer pen becomes ControlLight instead of
    ''' ControlLightLight. The clip of g is replaced while the corners are drawn, and g is left
    ''' unclipped on return.
    ''' </summary>
    Public Sub Draw3DBorder(ByRef c As CSteuerelement, ByRef g As Graphics, ByRef togglemode As Integer)
        Dim Black, White, Schatten1, Schatten2 As Pen
        Dim Radius As Integer = c.Rounded
        Dim BRadius As Integer

        Select Case togglemode
            Case 0
                Black = New Pen(SystemColors.ControlDark)
                White = New Pen(SystemColors.ControlLight)
                Schatten1 = New Pen(SystemColors.ControlDarkDark)
                If c.Rounded > 0 Then
                    Schatten2 = New Pen(SystemColors.ControlLight)
                Else
                    Schatten2 = New Pen(SystemColors.ControlLightLight)
                End If

            Case Else
                Black = New Pen(SystemColors.ControlLight)
                White = New Pen(SystemColors.ControlDark)
                Schatten2 = New Pen(SystemColors.ControlDarkDark)
                If c.Rounded > 0 Then
                    Schatten1 = New Pen(SystemColors.ControlLight)
                Else
                    Schatten1 = New Pen(SystemColors.ControlLightLight)
                End If
        End Select

        ' The square case matches the general overload at (0, 0), except that the right and bottom
        ' outer lines run one pixel further, to c.Height and c.Width.
        If Radius = 0 Then
            g.DrawLine(Black, 0, 0, c.Width - 1, 0)
            g.DrawLine(Schatten1, 1, 1, c.Width - 2, 1)
            g.DrawLine(Black, 0, 0, 0, c.Height - 1)
            g.DrawLine(Schatten1, 1, 1, 1, c.Height - 2)
            g.DrawLine(Schatten2, c.Width - 1, 0, c.Width - 1, c.Height)
            g.DrawLine(White, c.Width - 2, 1, c.Width - 2, c.Height - 1)
            g.DrawLine(Schatten2, 0, c.Height - 1, c.Width, c.Height - 1)
            g.DrawLine(White, 1, c.Height - 2, c.Width - 2, c.Height - 2)
            Black.Dispose() : White.Dispose() : Schatten1.Dispose() : Schatten2.Dispose()

        Else
            Dim reg As Region
            Dim Rect As Rectangle
            Dim xx As Integer
            Dim Width = c.Width

            Dim Height = c.Height, k As Integer
            If Height > Width Then
                k = Width
            Else
                k = Height
            End If

            ' Example: a 100 × 20 control with Rounded = 2 has k = 20, which is not above 32, so
            ' BRadius = 20 \ 2 = 10 and the corner ellipses have diameter xx = 20; a 100 × 80
            ' control at the same level gets the cap of 16.
            Select Case Radius
                Case 1
                    If k > 16 Then
                        BRadius = 8
                    Else
                        BRadius = k \ 2
                    End If
                Case 2
                    If k > 32 Then
                        BRadius = 16
                    Else
                        BRadius = k \ 2
                    End If
                Case 3
                    If k > 60 Then
                        BRadius = 30
                    Else
                        BRadius = k \ 2
                    End If
                Case 4
                    BRadius = k \ 2
                Case Else
                    BRadius = k \ 2
            End Select

            xx = BRadius * 2

            ' Top-left corner, clipped to the BRadius square: three ellipses offset one pixel up,
            ' one pixel left and not at all draw a thickened outer arc, and a fourth one pixel
            ' lower adds the inner shade.
            Rect = New Rectangle(0, 0, BRadius, BRadius)
            reg = New Region(Rect)

            g.Clip = reg
            g.DrawEllipse(Black, 0, -1, xx, xx)
            g.DrawEllipse(Black, -1, 0, xx, xx)
            g.DrawEllipse(Black, 0, 0, xx, xx)
            g.DrawEllipse(Schatten1, 0, 1, xx, xx)
            reg.Dispose()
            reg = Nothing
            Rect = Nothing
            ' The bottom-right corner uses the light pens in the mirrored square, with offsets of
            ' -1 toward the interior stacking the arcs as at the top-left.
            Rect = New Rectangle(Width - BRadius, Height - BRadius, BRadius, BRadius)
            reg = New Region(Rect)
            g.Clip = reg
            g.DrawEllipse(White, Width - xx, Height - xx, xx, xx)
            g.DrawEllipse(White, Width - xx, Height - xx - 1, xx, xx)
            g.DrawEllipse(White, Width - xx - 1, Height - xx, xx, xx)
            g.DrawEllipse(Schatten2, Width - xx - 1, Height - xx - 1, xx, xx)
            reg.Dispose()
            reg = Nothing
            Rect = Nothing

            ' The top-right and bottom-left corners join a dark edge and a light edge, so each
            ' square is split into two half-height clips: the upper half is drawn with the
            ' top/left pens and the lower half with the bottom/right pens. CInt(BRadius / 2)
            ' rounds halves to even, so BRadius 5 gives a 2-pixel clip.
            Rect = New Rectangle(Width - BRadius, 0, BRadius, CInt(BRadius / 2))
            reg = New Region(Rect)
            g.Clip = reg

            g.DrawEllipse(Schatten1, Width - xx - 1, 0, xx, xx)
            g.DrawEllipse(Schatten1, Width - xx - 1, 1, xx, xx)
            g.DrawEllipse(Black, Width - xx, 0, xx, xx)
            g.DrawEllipse(Schatten1, Width - xx, 1, xx, xx)
            reg.Dispose()
            reg = Nothing
            Rect = Nothing

            Rect = New Rectangle(Width - BRadius, CInt(BRadius / 2), BRadius, CInt(BRadius / 2))
            reg = New Region(Rect)

            g.Clip = reg

            g.DrawEllipse(Schatten2, Width - xx - 1, 0, xx, xx)
            g.DrawEllipse(Schatten2, Width - xx - 1, 1, xx, xx)
            g.DrawEllipse(Schatten2, Width - xx, 0, xx, xx)
            g.DrawEllipse(White, Width - xx, 1, xx, xx)
            reg.Dispose()
            reg = Nothing
            Rect = Nothing

            Rect = New Rectangle(0, Height - BRadius, BRadius, CInt(BRadius / 2))
            reg = New Region(Rect)

            g.Clip = reg

            g.DrawEllipse(Black, -1, Height - xx - 1, xx, xx)
            g.DrawEllipse(Schatten1, 0, Height - xx - 1, xx, xx)
            g.DrawEllipse(Black, -1, Height - xx, xx, xx)
            g.DrawEllipse(Schatten1, 0, Height - xx, xx, xx)
            reg.Dispose()
            reg = Nothing
            Rect = Nothing

            ' CInt(Height - BRadius / 2) divides before subtracting: Height 20 and BRadius 5 give
            ' CInt(17.5) = 18 as the top of this clip.
            Rect = New Rectangle(0, CInt(Height - BRadius / 2), BRadius, CInt(BRadius / 2))
            reg = New Region(Rect)

            g.Clip = reg

            g.DrawEllipse(Schatten2, -1, Height - xx - 1, xx, xx)
            g.DrawEllipse(Schatten2, 0, Height - xx - 1, xx, xx)
            g.DrawEllipse(White, -1, Height - xx, xx, xx)
            g.DrawEllipse(White, 0, Height - xx, xx, xx)

            reg.Dispose()
            reg = Nothing
            Rect = Nothing
            ' ResetClip removes the last corner clip so the straight edges below are drawn
            ' unclipped.
            g.ResetClip()

            ' The straight edges run between the corner squares; levels 1 to 3 extend them by up
            ' to four pixels past BRadius, larger levels by up to nine, so they overlap the arc
            ' areas drawn above.
            If Radius <= 3 Then
                g.DrawLine(Black, BRadius - 1, 0, Width - BRadius + 1, 0)
                g.DrawLine(Schatten1, BRadius - 1, 1, Width - BRadius + 1, 1)
                g.DrawLine(Black, 0, BRadius - 3, 0, Height - BRadius + 4)
                g.DrawLine(Schatten1, 1, BRadius - 3, 1, Height - BRadius + 3)

                g.DrawLine(White, BRadius - 4, Height - 1, Width - BRadius + 3, Height - 1)
                g.DrawLine(Schatten2, BRadius - 4, Height - 2, Width - BRadius + 3, Height - 2)
                g.DrawLine(White, Width - 1, BRadius - 3, Width - 1, Height - BRadius + 3)
                g.DrawLine(Schatten2, Width - 2, BRadius - 3, Width - 2, Height - BRadius + 3)
            Else
                g.DrawLine(Black, BRadius - 6, 0, Width - BRadius + 8, 0)
                g.DrawLine(Schatten1, BRadius - 6, 1, Width - BRadius + 8, 1)
                g.DrawLine(Black, 0, BRadius - 8, 0, Height - BRadius + 9)
                g.DrawLine(Schatten1, 1, BRadius - 8, 1, Height - BRadius + 8)

                g.DrawLine(White, BRadius - 9, Height - 1, Width - BRadius + 8, Height - 1)
                g.DrawLine(Schatten2, BRadius - 9, Height - 2, Width - BRadius + 8, Height - 2)
                g.DrawLine(White, Width - 1, BRadius - 8, Width - 1, Height - BRadius + 8)
                g.DrawLine(Schatten2, Width - 2, BRadius - 8, Width - 2, Height - BRadius + 8)
            End If
            ' The pens are disposed on both the square and the rounded path.
            Black.Dispose() : White.Dispose() : Schatten1.Dispose() : Schatten2.Dispose()


        End If
    End Sub



End Module
