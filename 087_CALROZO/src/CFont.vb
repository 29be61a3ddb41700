' Draws rotated text onto a window or an existing Graphics through native GDI calls, choosing the
' Windows CE library (coredll) or the desktop libraries (user32, gdi32) at run time. Each drawing
' routine keeps the same order: get a device context, build a rotated font with CreateFont, select
' it, set colour and a transparent background, call TextOut, then restore the old font, delete the
' new one and release the context. The DrawTextExt overload with box arguments also wraps the text
' to fit a box and places each line by angle and alignment, for 0, 90, 180 and 270 degrees.
' CreateFont turns a point size and FontStyle bits into a LOGFONT in unmanaged memory.
Imports System.Runtime.InteropServices

Public Module CFont

#Region "TypDeklaration"

       ''' <summary>
       ''' These values match the GDI SetTextAlign flags TA_LEFT, TA_CENTER and TA_RIGHT. They are
       ''' separate from the 0/1/2 Ausrichtung codes that DrawTextExt uses for left, centre and
       ''' right.
       ''' </summary>
       Public Const TA_Left = 0
    Public Const TA_Center = 6
    Public Const TA_Right = 2


    ''' <summary>
    ''' Index passed to GetDeviceCaps to read the vertical dots per inch, which CreateFont uses to
    ''' convert points to pixels.
    ''' </summary>
    Private Const LOGPIXELSY As Integer = 90
    ''' <summary>
    ''' Background mode for SetBkMode, so glyph cells are not filled and what is already drawn shows
    ''' between the letters.
    ''' </summary>
    Private Const TRANSPARENT As Integer = 1
    Private Const LPTR As Integer = 64
    Private Const ETO_CLIPPED As Integer = 4
    '
    '  Import CreatePen for Windows CE and desktop devices
    '
    <DllImport("coredll.dll", EntryPoint:="CreatePen")> _
    Private Function WinCE_CreatePen(ByVal penStyle As Integer, ByVal width As Integer, ByVal color As Integer) As IntPtr
    End Function

    <DllImport("gdi32.dll", EntryPoint:="CreatePen")> _
    Private Function Win32_CreatePen(ByVal penStyle As Integer, ByVal width As Integer, ByVal color As Integer) As IntPtr
    End Function

    ''' <summary>
    ''' Each API is declared twice, once from coredll.dll and once from the desktop DLL. Only the
    ''' entry matching the running platform is called, through the private wrappers further down.
    ''' </summary>
    <DllImport("coredll.dll", EntryPoint:="GetDC")> _
    Private Function WinCE_GetDC(ByVal hWnd As IntPtr) As IntPtr
    End Function

    <DllImport("user32.dll", EntryPoint:="GetDC")> _
    Private Function Win32_GetDC(ByVal hWnd As IntPtr) As IntPtr
    End Function

    <DllImport("coredll.dll", EntryPoint:="ReleaseDC")> _
    Private Function WinCE_ReleaseDC(ByVal hWnd As IntPtr, ByVal hDC As IntPtr) As IntPtr
    End Function

    <DllImport("user32.dll", EntryPoint:="ReleaseDC")> _
    Private Function Win32_ReleaseDC(ByVal hWnd As IntPtr, ByVal hDC As IntPtr) As IntPtr
    End Function

    ''' <summary>
    ''' DrawTextW is bound with a String and CharSet.Auto, which marshals as UTF-16 on both
    ''' platforms. The rectangle goes as a raw pointer because the DrawText wrapper copies it by
    ''' hand.
    ''' </summary>
    <DllImport("coredll.dll", EntryPoint:="DrawTextW", CharSet:=CharSet.Auto)> _
        Private Function WinCE_DrawText(ByVal hDC As IntPtr, _
                                ByVal lpString As String, _
                                ByVal cbCount As Integer, _
                                ByVal lprc As IntPtr, _
                                ByVal uFormat As Integer) As IntPtr
    End Function

    <DllImport("user32.dll", EntryPoint:="DrawTextW", CharSet:=CharSet.Auto)> _
        Private Function Win32_DrawText(ByVal hDC As IntPtr, _
                                ByVal lpString As String, _
                                ByVal cbCount As Integer, _
                                ByVal lprc As IntPtr, _
                                ByVal uFormat As Integer) As IntPtr
    End Function
    <DllImport("coredll.dll", EntryPoint:="SetTextAlign")> _
    Private Function WinCE_SetTextAlign(ByVal hdc As IntPtr, ByVal Align As Integer) As Integer
    End Function

    <DllImport("gdi32.dll", EntryPoint:="SetTextAlign")> _
    Private Function Win32_SetTextAlign(ByVal hdc As IntPtr, ByVal Align As Integer) As Integer
    End Function
    ''' <summary>
    ''' Draws m_Text as a single line at x, y with a font rotated by m_degRotate degrees. FontColor
    ''' goes unchanged to SetTextColor, so it must already be a GDI colour value. Position comes
    ''' from x and y alone. Blank text returns at once, and a Nothing string throws from Trim to the
    ''' caller, because nothing here catches it.
    ''' </summary>
    Public Sub DrawTextRotate(ByRef m_Graphics As System.Drawing.Graphics, _
                     ByVal m_hwndForm As IntPtr, _
                     ByVal m_Text As String, _
                     ByVal Fontname As String, _
                     ByVal FontSize As Integer, _
                     ByVal FontStyle1 As System.Drawing.FontStyle, _
                     ByVal FontColor As Integer, _
                     ByVal m_degRotate As Integer, _
                             ByVal x As Integer, ByVal y As Integer, ByVal Breite As Integer, ByVal Höhe As Integer, ByVal Ausrichtung As Integer)
        If m_Text.Trim.Length = 0 Then Exit Sub

        ' GetDC yields IntPtr.Zero on failure, because its wrapper swallows exceptions. The zero
        ' check at the end then skips ReleaseDC.
        Dim hDC As IntPtr = GetDC(m_hwndForm)
        Dim hFont As IntPtr = IntPtr.Zero
        hFont = CreateFont(hDC, Fontname, FontSize, FontStyle1, m_degRotate)
        Dim hOldFont As IntPtr = IntPtr.Zero
        ' Without a font handle the DC keeps its current font and colour, but the text below is
        ' still drawn.
        If hFont.ToInt64 <> 0 Then
            hOldFont = ModAPIWrapper.SelectObject(hDC, hFont) ' select the rotated font into the DC
            ModAPIWrapper.SetTextColor(hDC, FontColor) ' set the color
            ModAPIWrapper.SetBkMode(hDC, TRANSPARENT)
        End If
        ' draw the text. We don't have to specify a rectangle as technically there is no bounding box

        ModAPIWrapper.TextOut(hDC, x, y, New RECT1, m_Text, m_Text.Length)
        If hFont.ToInt64 <> 0 Then
            ' The old font goes back into the DC before DeleteObject, so the rotated font is no
            ' longer selected when it is deleted.
            If hOldFont.ToInt64 <> 0 Then ModAPIWrapper.SelectObject(hDC, hOldFont)
            ModAPIWrapper.DeleteObject(hFont)
        End If
        If hDC.ToInt64 <> 0 Then ReleaseDC(m_hwndForm, hDC)
    End Sub

    ''' <summary>
    ''' Wraps m_Text to fit a Breite x Höhe box at x, y and draws it with a font rotated by
    ''' m_degRotate. Each line is aligned by Ausrichtung (0 left, 1 centre, 2 right) along the
    ''' reading direction. Lines are measured with a managed Font through m_Graphics but drawn
    ''' through the window DC, so the layout assumes the two agree in size. Any exception, including
    ''' one from a Nothing m_Text, frees what was acquired and shows a message box instead of
    ''' propagating.
    ''' </summary>
    Public Sub DrawTextExt(ByRef m_Graphics As System.Drawing.Graphics, _
                     ByVal m_hwndForm As IntPtr, _
                     ByVal m_Text As String, _
                     ByVal Fontname As String, _
                     ByVal FontSize As Integer, _
                     ByVal FontStyle1 As System.Drawing.FontStyle, _
                     ByVal FontColor As Integer, _
                     ByVal m_degRotate As Integer, _
                             ByVal x As Integer, ByVal y As Integer, ByVal Breite As Integer, ByVal Höhe As Integer, ByVal Ausrichtung As Integer)
        ' All handles start at zero, so the Catch block can tell which steps were reached.
        Dim hDC As IntPtr = IntPtr.Zero
        Dim hFont As IntPtr = IntPtr.Zero
        Dim hOldFont As IntPtr = IntPtr.Zero
        Dim font As Font = Nothing
        Try
            ' Exit Sub here leaves before any handle is taken, so nothing needs releasing.
            If m_Text.Trim.Length = 0 Then Exit Sub
            hDC = GetDC(m_hwndForm)
            hFont = CreateFont(hDC, Fontname, FontSize, FontStyle1, m_degRotate)

            If hFont.ToInt64 <> 0 Then
                hOldFont = ModAPIWrapper.SelectObject(hDC, hFont) ' select the rotated font into the DC
                ModAPIWrapper.SetTextColor(hDC, FontColor) ' set the color
                ModAPIWrapper.SetBkMode(hDC, TRANSPARENT)
            End If
            font = New Font(Fontname, FontSize, FontStyle1)
            Dim w As Single
            Dim i As Int32
            Dim txtarray() As String
            Dim sizes As System.Drawing.SizeF
            ' The whole unwrapped text is measured once. Its Height is later used as the height of
            ' every line.
            sizes = m_Graphics.MeasureString(m_Text, font)
            ' w is the average character width. For example, 10 characters measuring 100 px give w
            ' = 10. A single character uses its own width.
            If m_Text.Length < 2 Then
                w = sizes.Width
            Else
                w = sizes.Width / Len(m_Text)
            End If
            ' i is the wrap length in characters: along Breite at 0 or 180 degrees, along Höhe at
            ' 90 or 270. For example, Breite 58 and w 10 give (58 + 2) / 10 = 6, and
            ' Convert.ToInt32 rounds halves to even. For any other angle i stays 0 and neither
            ' drawing branch below matches. A zero w gives infinity, and Convert.ToInt32 then
            ' throws into the Catch.
            Select Case m_degRotate
                Case 0, 180
                    i = Convert.ToInt32((Breite + 2) / w)
                Case 90, 270
                    i = Convert.ToInt32((Höhe + 2) / w)
            End Select

            ' This separator is handed to WordWrapped_String and then used for Split. Every '|' in
            ' the returned string therefore starts a new line, including any the wrapper copies
            ' from m_Text.
            Dim Leit As String = "|"
            Dim UmbrochenerText As String = [Global].WordWrapped_String(m_Text, i, Leit, True)


            txtarray = Split(UmbrochenerText, Leit)
            Dim zheight As Single = sizes.Height
            Dim hoffset As Single = 0
            Dim woffset As Single = 0
            ' With more than one line, the start is first shifted across the reading direction to
            ' centre the block of lines, and then each line is drawn. For example, at 0 degrees
            ' with Höhe 60, three lines and zheight 15, y moves by (60 - 45) / 2 - 1 = 6.5, which
            ' CType rounds to 6.
            If UBound(txtarray) > 0 Then
                Select Case m_degRotate
                    Case 0
                        If txtarray.Length > 1 Then
                            y = y + CType(((Höhe - txtarray.Length * zheight) / 2 - 1), Int32)
                        End If
                    ' At 90 degrees the glyph tops face left and lines stack rightward (x +
                    ' woffset), so the block is centred across Breite.
                    Case 90
                        If txtarray.Length > 1 Then
                            x = x + CType(((Breite - txtarray.Length * zheight) / 2 - 1), Int32)
                        End If
                    ' At 180 degrees the text is upside down and grows up and to the left of its
                    ' start point. y therefore jumps low in the box and later lines step upward.
                    ' For example, with Höhe 60 and three lines of 15, iOffsetY is 7.5, rounded to
                    ' 8, and the lines start at y + 52, y + 36 and y + 20.
                    Case 180
                        If txtarray.Length > 1 Then
                            Dim iOffsetY As Int32 = CType((Höhe - txtarray.Length * zheight) / 2, Int32)
                            y = y + (Höhe - iOffsetY)
                        End If
                    ' At 270 degrees the glyph tops face right, so the first line starts near the
                    ' right edge and later lines step left (x - woffset). For example, with Breite
                    ' 60 and three lines of 15, x moves by 60 - 7.5 - 1 = 51.5, rounded to 52.
                    Case 270
                        If txtarray.Length > 1 Then
                            x = x + CType((Breite - (Breite - txtarray.Length * zheight) / 2 - 1), Int32)
                        End If
                End Select
                ' Each line is measured again so that its own width drives alignment. woffset
                ' grows by zheight + 1 per line, which leaves a one-pixel gap.
                For k As Integer = 0 To UBound(txtarray)
                    sizes = m_Graphics.MeasureString(txtarray(k), font)
                    Select Case m_degRotate
                        Case 0
                            ' hoffset is not reset between lines. Case 0 leaves it at its initial
                            ' 0, because Ausrichtung is the same for every line. For example, with
                            ' Breite 100 and a 40 px line, centring gives hoffset 30 and right
                            ' alignment gives 60.
                            Select Case Ausrichtung
                                Case 0
                                Case 1
                                    hoffset = CType(Breite / 2 - sizes.Width / 2, Single)
                                Case 2
                                    hoffset = Breite - sizes.Width
                            End Select
                            ModAPIWrapper.TextOut(hDC, x + CType(hoffset, Int32), y + CType(woffset, Int32), New RECT1, txtarray(k), txtarray(k).Length)
                            woffset += zheight + 1
                        Case 90
                            ' Text reads bottom to top and extends upward from its start point.
                            ' Left alignment starts near the bottom (Höhe - 2). Centring with Höhe
                            ' 100 and width 40 starts at 30 + 40 = 70 and spans up to 30. Right
                            ' alignment ends 2 px below the top.
                            Select Case Ausrichtung
                                Case 0
                                    hoffset = CType(Höhe - 2, Single)
                                Case 1
                                    hoffset = (Höhe - sizes.Width) / 2 + sizes.Width
                                Case 2
                                    hoffset = sizes.Width + 2
                            End Select
                            ModAPIWrapper.TextOut(hDC, x + CType(woffset, Int32), y + CType(hoffset, Int32), New RECT1, txtarray(k), txtarray(k).Length)
                            woffset += zheight + 1
                        Case 180
                            Select Case Ausrichtung
                                Case 0
                                Case 1
                                    hoffset = CType(Breite / 2 - sizes.Width / 2, Single)
                                Case 2
                                    hoffset = Breite - sizes.Width
                            End Select
                            ' The start is mirrored from the right edge, because upside-down text
                            ' runs leftward from x + Breite - hoffset.
                            ModAPIWrapper.TextOut(hDC, x + Breite - CType(hoffset, Int32), y - CType(woffset, Int32), New RECT1, txtarray(k), txtarray(k).Length)
                            woffset += zheight + 1
                        Case 270
                            ' Text reads top to bottom from the start point, so left alignment
                            ' begins 2 px below the top and right alignment ends 2 px above the
                            ' bottom.
                            Select Case Ausrichtung
                                Case 0
                                    hoffset = CType(2, Single)
                                Case 1
                                    hoffset = (Höhe - sizes.Width) / 2
                                Case 2
                                    hoffset = Höhe - sizes.Width - 2
                            End Select
                            ModAPIWrapper.TextOut(hDC, x - CType(woffset, Int32), y + CType(hoffset, Int32), New RECT1, txtarray(k), txtarray(k).Length)
                            woffset += zheight + 1
                    End Select
                Next
            Else
                ' For a single line, sizes still holds the whole-text measurement. The start is
                ' centred across the reading direction before being aligned along it. For example,
                ' at 0 degrees with Höhe 40 and height 15, y moves by 12.5, rounded to 12.
                Select Case m_degRotate
                    Case 0
                        y = y + CType((Höhe - sizes.Height) / 2, Int32)
                        Select Case Ausrichtung
                            Case 0
                                ModAPIWrapper.TextOut(hDC, x, y, New RECT1, m_Text, m_Text.Length)
                            Case 1
                                ModAPIWrapper.TextOut(hDC, x + CType((Breite - sizes.Width) / 2, Int32), y, New RECT1, m_Text, m_Text.Length)
                            Case 2
                                ModAPIWrapper.TextOut(hDC, x + CType(Breite - sizes.Width, Int32), y, New RECT1, m_Text, m_Text.Length)
                        End Select
                    ' The line grows upward from its start: from y + Höhe for left alignment, from
                    ' y + (Höhe + width) / 2 for centring, and from y + width, so that it ends at
                    ' the top, for right alignment.
                    Case 90
                        x = x + CType((Breite - sizes.Height) / 2, Int32)

                        Select Case Ausrichtung
                            Case 0
                                ModAPIWrapper.TextOut(hDC, x, y + Höhe, New RECT1, m_Text, m_Text.Length)
                            Case 1
                                ModAPIWrapper.TextOut(hDC, x, y + CType((Höhe + CType(sizes.Width, Int32)) / 2, Int32), New RECT1, m_Text, m_Text.Length)
                            Case 2
                                ModAPIWrapper.TextOut(hDC, x, y + CType(sizes.Width, Int32), New RECT1, m_Text, m_Text.Length)
                        End Select
                    ' The baseline is set below the centre and x counts back from the right edge,
                    ' because upside-down text extends up and left of its start point.
                    Case 180
                        y = y + Höhe - CType((Höhe - sizes.Height) / 2, Int32)
                        Select Case Ausrichtung
                            Case 0
                                ModAPIWrapper.TextOut(hDC, x + Breite, y, New RECT1, m_Text, m_Text.Length)
                            Case 1
                                ModAPIWrapper.TextOut(hDC, x + Breite - CType((Breite - sizes.Width) / 2, Int32), y, New RECT1, m_Text, m_Text.Length)
                            Case 2
                                ModAPIWrapper.TextOut(hDC, x + CType(sizes.Width, Int32), y, New RECT1, m_Text, m_Text.Length)
                        End Select
                    Case 270
                        ' Adding sizes.Height puts x on the right side of the centred band,
                        ' because 270-degree glyphs extend leftward from the start point.
                        x = x + CType((Breite - sizes.Height) / 2, Int32) + CType(sizes.Height, Int32)
                        Select Case Ausrichtung
                            Case 0
                                ModAPIWrapper.TextOut(hDC, x, y, New RECT1, m_Text, m_Text.Length)
                            Case 1
                                ModAPIWrapper.TextOut(hDC, x, y + CType((Höhe - sizes.Width) / 2, Int32), New RECT1, m_Text, m_Text.Length)
                            Case 2
                                ModAPIWrapper.TextOut(hDC, x, y + Höhe - CType(sizes.Width, Int32), New RECT1, m_Text, m_Text.Length)
                        End Select
                End Select
            End If
            ' On the normal path, cleanup disposes the measuring font, restores and deletes the
            ' GDI font, then releases the DC, in the same order as the Catch block.
            font.Dispose()
            If hFont.ToInt64 <> 0 And hOldFont.ToInt64 <> 0 Then
                ModAPIWrapper.SelectObject(hDC, hOldFont)
                ModAPIWrapper.DeleteObject(hFont) ' do not leave GDI objects unreleased. Always delete them. You only have a limited number available
            End If
            If hDC.ToInt64 <> 0 Then ReleaseDC(m_hwndForm, hDC)
        Catch ex As Exception
            ' Only what was acquired is released, since each handle is still zero if its step was
            ' not reached. The message names the text and the angle that failed.
            If font IsNot Nothing Then font.Dispose()
            If hFont.ToInt64 <> 0 Then
                If hOldFont.ToInt64 <> 0 Then ModAPIWrapper.SelectObject(hDC, hOldFont)
                ModAPIWrapper.DeleteObject(hFont)
            End If
            If hDC.ToInt64 <> 0 Then ReleaseDC(m_hwndForm, hDC)
            MsgBox("error on FormatString = " & m_Text & vbCrLf & "at angle " & m_degRotate.ToString & _
                   vbCrLf & ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Draws one unwrapped line at x, y on an existing Graphics, building the GDI font and colour
    ''' from a managed Font and Color. A Nothing Graphics, Nothing or empty text, or a Nothing font
    ''' draws nothing. Exceptions end in a message box.
    ''' </summary>
    Public Sub DrawTextExt(ByVal g As Graphics, ByVal ft As Font, ByVal m_Text As String, ByVal FontColor As Color, _
    ByVal m_degRotate As Integer, _
                             ByVal x As Integer, ByVal y As Integer)
        Try
            If Not g Is Nothing Then
                If Not m_Text Is Nothing AndAlso Not m_Text = String.Empty AndAlso Not ft Is Nothing Then
                    ' The Graphics should not be used while its HDC is held. ReleaseHdc below
                    ' hands the HDC back after drawing.
                    Dim hdc As IntPtr = g.GetHdc()
                    If hdc <> IntPtr.Zero Then
                        ' Converts ARGB to the 0x00BBGGRR layout GDI uses, relying on
                        ' little-endian bytes from BitConverter. Red, FF FF 00 00, gives bytes 00
                        ' 00 FF FF. Reversing the first three gives FF 00 00 FF, and clearing the
                        ' alpha byte leaves 0x000000FF.
                        Dim nColor As Integer = FontColor.ToArgb()
                        Dim b As Byte() = BitConverter.GetBytes(nColor)
                        If b.Length >= 4 Then
                            Array.Reverse(b, 0, 3)
                            b(3) = 0
                        End If
                        nColor = BitConverter.ToInt32(b, 0)
                        b = Nothing

                        ' CreateFont treats ft.Size as a point size, and the FontStyle flags pass
                        ' through as their integer bits.
                        Dim hFont As IntPtr = CreateFont(hdc, ft.Name, ft.Size, CInt(ft.Style), m_degRotate)
                        Dim hOldFont As IntPtr = IntPtr.Zero
                        If hFont.ToInt64 <> 0 Then
                            hOldFont = ModAPIWrapper.SelectObject(hdc, hFont) ' select the rotated font into the DC
                            ModAPIWrapper.SetTextColor(hdc, nColor)
                            ModAPIWrapper.SetBkMode(hdc, TRANSPARENT)
                        End If
                        ModAPIWrapper.TextOut(hdc, x, y, New RECT1, m_Text, m_Text.Length)
                        If hFont.ToInt64 <> 0 Then
                            If hOldFont.ToInt64 <> 0 Then
                                ModAPIWrapper.SelectObject(hdc, hOldFont)
                                ModAPIWrapper.DeleteObject(hFont)
                            End If
                        End If
                    End If
                    g.ReleaseHdc(hdc)
                End If
            End If
        Catch ex As Exception
            MsgBox("DrawTextExt():" & vbCrLf & ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Each platform wrapper calls the coredll entry point on Windows CE and the desktop DLL
    ''' elsewhere. The empty Catch leaves the function's implicit result at IntPtr.Zero, so callers
    ''' see a failure as a zero handle.
    ''' </summary>
    Private Function CreatePen(ByVal penStyle As Integer, ByVal width As Integer, ByVal color As Integer) As IntPtr
        Try
            If System.Environment.OSVersion.Platform = PlatformID.WinCE Then
                CreatePen = WinCE_CreatePen(penStyle, width, color)
            Else
                CreatePen = Win32_CreatePen(penStyle, width, color)
            End If
        Catch
        End Try
    End Function

    Private Function GetDC(ByVal hWnd As IntPtr) As IntPtr
        Try
            If System.Environment.OSVersion.Platform = PlatformID.WinCE Then
                GetDC = WinCE_GetDC(hWnd)
            Else
                GetDC = Win32_GetDC(hWnd)
            End If
        Catch
        End Try
    End Function

    ''' <summary>
    ''' ReleaseDC must get the same window handle that was given to GetDC, as every caller here
    ''' passes.
    ''' </summary>
    Private Function ReleaseDC(ByVal hWnd As IntPtr, ByVal hDC As IntPtr) As IntPtr
        Try
            If System.Environment.OSVersion.Platform = PlatformID.WinCE Then
                ReleaseDC = WinCE_ReleaseDC(hWnd, hDC)
            Else
                ReleaseDC = Win32_ReleaseDC(hWnd, hDC)
            End If
        Catch
        End Try
    End Function

    ''' <summary>
    ''' Copies the RECT1 into a 16-byte unmanaged block and lets DrawTextW read and update it. The
    ''' four fields are then copied back into lprc, so any change DrawText makes reaches the caller
    ''' through ByRef.
    ''' </summary>
    Private Function DrawText(ByVal hDC As IntPtr, _
                            ByVal lpString As String, _
                            ByVal cbCount As Integer, _
                            ByRef lprc As RECT1, _
                            ByVal uFormat As Integer) As IntPtr
        Try
            Dim ptr As IntPtr = ModAPIWrapper.AllocMem(16)

            Marshal.StructureToPtr(lprc, ptr, False)

            Dim result As IntPtr
            If System.Environment.OSVersion.Platform = PlatformID.WinCE Then
                result = WinCE_DrawText(hDC, lpString, cbCount, ptr, uFormat)
            Else
                result = Win32_DrawText(hDC, lpString, cbCount, ptr, uFormat)
            End If

            ' If 32-bit compatibility is enabled, the size of the RECT 
            ' structure created by Visual Basic .NET is longer than the RECT
            ' structure that is expected.Therefore, all member fields need to 
            ' be converted separately.
            lprc.Left = Marshal.ReadInt32(ptr, 0)
            lprc.Top = Marshal.ReadInt32(ptr, 4)
            lprc.Right = Marshal.ReadInt32(ptr, 8)
            lprc.Bottom = Marshal.ReadInt32(ptr, 12)

            ModAPIWrapper.FreeMem(ptr)
            Return result
        Catch ex As Exception
            ' When an exception occurs, a message box is shown and the function returns
            ' IntPtr.Zero.
            MsgBox("DrawText Exception " + ex.ToString)
        End Try
    End Function
    ''' <summary>
    ''' This field is module-level, so it is shared by all callers and lasts as long as the program
    ''' runs.
    ''' </summary>
    Dim SetTextAlignFehler As Int32
    Private Function SetTextAlign(ByVal hdc As IntPtr,
                               ByVal Align As Integer) As Integer
        Try
            If System.Environment.OSVersion.Platform = PlatformID.WinCE Then
                SetTextAlign = WinCE_SetTextAlign(hdc, Align)
            Else
                SetTextAlign = Win32_SetTextAlign(hdc, Align)
            End If
        Catch ex As Exception
            Dim s1 As String
            s1 = ex.ToString
            ' Only the first failure shows a message. SetTextAlignFehler counts the later failures silently.
            If SetTextAlignFehler = 0 Then
                MsgBox("Error" + s1)
            End If
            SetTextAlignFehler = SetTextAlignFehler + 1
        End Try
    End Function

    ''' <summary>
    ''' Builds a GDI font from a face name, point size, FontStyle bits and angle. It returns
    ''' IntPtr.Zero if the buffer cannot be allocated or any step throws, and callers then draw with
    ''' the DC's current font. The caller owns a non-zero handle and must delete it.
    ''' </summary>
    Private Function CreateFont(ByVal hdcDevice As IntPtr, _
                                ByVal strFace As String, _
                                ByVal sinSize As Single, _
                                ByVal FontStyle As Integer, _
                                ByVal degrees As Integer) As IntPtr

        ' Type to hold font attributes (as expected by CreateFontIndirect).
        Dim ideal As Single
        Dim cbNeeded As Integer
        Dim lf As LOGFONT

        Dim hFont As IntPtr
        Dim buffer As IntPtr
        Dim faceNamePtr As IntPtr
        Dim faceName() As Byte

        Try
            hFont = IntPtr.Zero

            ' Converts points to pixels with the device's vertical DPI. 10 pt at 96 dpi gives
            ' 13.33, plus 0.5 gives 13.83, which CType rounds to 14. 12 pt gives 16 + 0.5 = 16.5,
            ' which rounds to even 16. Negating the value makes GDI match the character height
            ' rather than the cell height.
            cbNeeded = ModAPIWrapper.GetDeviceCaps(hdcDevice, LOGPIXELSY)
            ideal = sinSize * cbNeeded / 72
            Dim lSize As Integer = CType(ideal + 0.5, Integer)
            lSize = lSize * -1

            lf = New LOGFONT
            lf.lfHeight = lSize
            lf.lfWidth = 0
            ' LOGFONT escapement is in tenths of a degree, counterclockwise from the x-axis, so 90
            ' becomes 900.
            lf.lfEscapement = degrees * 10
            lf.lfOrientation = 0
            ' Each FontStyle flag is tested on its own bit, so a combination such as Bold Or
            ' Italic sets several fields.
            If (FontStyle And System.Drawing.FontStyle.Bold) <> 0 Then
                lf.lfWeight = 700
            Else
                lf.lfWeight = 400
            End If
            If (FontStyle And System.Drawing.FontStyle.Italic) <> 0 Then lf.lfItalic = 1
            If (FontStyle And System.Drawing.FontStyle.Strikeout) <> 0 Then lf.lfStrikeOut = 1
            If (FontStyle And System.Drawing.FontStyle.Underline) <> 0 Then lf.lfUnderline = 1

            lf.lfCharSet = ANSI_CHARSET
            lf.lfOutPrecision = 0
            lf.lfClipPrecision = 0
            lf.lfQuality = 4
            lf.lfPitchAndFamily = 0

            ' Get some memory to hold the LOGFONT structure and the facename.
            cbNeeded = 28 + LF_FACESIZE

            ' The buffer is 60 bytes. The five Integers and eight Bytes before the face name take
            ' 28, and the face name takes 32. StructureToPtr writes exactly that many, because
            ' LOGFONT carries 32 zeroed single-byte face-name fields.
            buffer = ModAPIWrapper.AllocMem(cbNeeded)
            ' Returning here needs no cleanup, because nothing has been allocated yet.
            If buffer.Equals(IntPtr.Zero) Then Return IntPtr.Zero

            ' Initialize the LOGFONT structure, writing it to the first part of the memory buffer
            Marshal.StructureToPtr(lf, buffer, False)

            ' And now, write the facename, byte-by-byte, to the second part of the buffer
            faceNamePtr = New IntPtr((buffer.ToInt64 + 28))
            ' ASCII encoding turns any non-ASCII character into '?', so such a face name will not
            ' name the intended font.
            faceName = System.Text.Encoding.ASCII.GetBytes(strFace)

            Dim I As Integer
            ' At most LF_FACESIZE - 1 = 31 bytes are copied. The last face-name byte therefore
            ' keeps the zero written by StructureToPtr, which ends the name. 'Arial' writes 5
            ' bytes, and longer names are cut to 31.
            For I = 0 To Math.Min(faceName.Length, LF_FACESIZE - 1) - 1
                Marshal.WriteByte(faceNamePtr, I, faceName(I))
            Next I

            ' Create the font.
            hFont = ModAPIWrapper.CreateFontIndirect(buffer)
            ' The buffer is freed right after the call, because the created font handle does not
            ' need it afterwards.
            ModAPIWrapper.FreeMem(buffer)

            Return hFont
        Catch ex As Exception
            Return IntPtr.Zero
        Finally
            faceName = Nothing
        End Try
    End Function

    ''' <summary>
    ''' This is the face-name capacity of LOGFONT, including the terminating zero. CreateFont's
    ''' buffer size and copy limit both depend on it.
    ''' </summary>
    Public Const LF_FACESIZE As Integer = 32

    Private Const ANSI_CHARSET As Byte = 0
    Private Const DEFAULT_CHARSET As Byte = 1
    Private Const SYMBOL_CHARSET As Byte = 2
    Private Const SHIFTJIS_CHARSET As Byte = 128
    Private Const HANGUL_CHARSET As Byte = 129
    Private Const GB2312_CHARSET As Byte = 134
    Private Const CHINESEBIG5_CHARSET As Byte = 136
    Private Const GREEK_CHARSET As Byte = 161
    Private Const TURKISH_CHARSET As Byte = 162
    Private Const HEBREW_CHARSET As Byte = 177
    Private Const ARABIC_CHARSET As Byte = 178
    Private Const BALTIC_CHARSET As Byte = 186
    Private Const RUSSIAN_CHARSET As Byte = 204
    Private Const THAI_CHARSET As Byte = 222
    Private Const EE_CHARSET As Byte = 238
    Private Const OEM_CHARSET As Byte = 255


    ' TEXTMETRIC structure.
    Public Structure TEXTMETRIC
        ''' <summary>
        ''' The fields follow the single-byte GDI TEXTMETRIC layout in order, eleven Integers then
        ''' nine Bytes, so the structure can be marshalled by position.
        ''' </summary>
        Public tmHeight As Integer
        Public tmAscent As Integer
        Public tmDescent As Integer
        Public tmInternalLeading As Integer
        Public tmExternalLeading As Integer
        Public tmAveCharWidth As Integer
        Public tmMaxCharWidth As Integer
        Public tmWeight As Integer
        Public tmOverhang As Integer
        Public tmDigitizedAspectX As Integer
        Public tmDigitizedAspectY As Integer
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

    ' Represents the LOGFONT structure.

    Public Structure LOGFONT
        ''' <summary>
        ''' The sequential layout gives 20 bytes of Integers, 8 Bytes, then 32 face-name bytes, 60
        ''' in all, which matches the buffer CreateFont allocates.
        ''' </summary>
        Public lfHeight As Integer
        Public lfWidth As Integer
        Public lfEscapement As Integer
        Public lfOrientation As Integer
        Public lfWeight As Integer
        Public lfItalic As Byte
        Public lfUnderline As Byte
        Public lfStrikeOut As Byte
        Public lfCharSet As Byte
        Public lfOutPrecision As Byte
        Public lfClipPrecision As Byte
        Public lfQuality As Byte
        Public lfPitchAndFamily As Byte
        ''' <summary>
        ''' lfFaceName1 starts at byte offset 28, where CreateFont writes the face name directly
        ''' into unmanaged memory. In managed code these fields stay zero.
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
    End Structure 'LOGFONT

    ' RECT structure.
    Public Structure RECT1
        ''' <summary>
        ''' Four Integers sit at offsets 0, 4, 8 and 12, the order in which DrawText reads them
        ''' back. TextOut callers pass an all-zero New RECT1.
        ''' </summary>
        Public Left As Integer
        Public Top As Integer
        Public Right As Integer
        Public Bottom As Integer
    End Structure

#End Region

End Module
