Imports System.Runtime.InteropServices
Imports System.Drawing
Imports System.Drawing.Imaging

Module AlphaBlending

    Private Declare Function AlphaBlend Lib "coredll" (ByVal hdcDest As IntPtr, ByVal xDest As Int32, _
                                           ByVal yDest As Int32, ByVal cxDest As Int32, _
                                           ByVal cyDest As Int32, ByVal hdcSrc As IntPtr, _
                                           ByVal xSrc As Int32, ByVal ySrc As Int32, _
                                           ByVal cxSrc As Int32, ByVal cySrc As Int32, _
                                           ByVal blendFunction As BLENDFUNCTION) As Int32

    Private Enum BlendOperation As Byte

        '  Only source over destination is currently supported by alpha blending.
        '  Therefore this constant is 0.
        AC_SRC_OVER = 0

    End Enum

    Private Enum BlendFlags As Byte

        '  The only BlendFlags that is currently defined for the AlphaBlend function is 0.
        Zero = 0

    End Enum

    Private Enum SourceConstantAlpha As Byte

        '  This constant is 0 for a completely transparent image, and 0xFF for a completely opaque image.
        '  Images between these values will blend based on alpha value.
        Transparent = &H0
        Opaque = &HFF

    End Enum

    Private Enum alphaFormat As Byte

        '  This constant is AC_SRC_ALPHA if the source bitmap is an ARGB bitmap with individual alpha
        '  values for each pixel. Otherwise it is 0.
        AC_SRC_ALPHA = &H1

    End Enum

    ''' <summary>
    ''' Field order and Byte size must match the native four-byte BLENDFUNCTION, since the
    ''' structure is passed by value to AlphaBlend.
    ''' </summary>
    Private Structure BLENDFUNCTION

        Public BlendOp As Byte                  '  Must be BlendOperation.AC_SRC_OVER (0)
        Public BlendFlags As Byte               '  Must be BlendFlags.Zero (0)
        Public SourceConstantAlpha As Byte      '  A value of 0 is fully transparent. A value of SourceConstantAlpha.Opaque is fully opaque.
        Public AlphaFormat As Byte

    End Structure

    ''' <summary>
    ''' Fills a w by h rectangle at (x, y) on grfx with one colour, blended at the constant
    ''' opacity alpha. Nothing is drawn for a null grfx or a zero or negative size, and any
    ''' failure is swallowed.
    ''' </summary>
    Public Sub AlphaBlend(ByVal grfx As Graphics, ByVal x As Integer, ByVal y As Integer, _
        ByVal w As Integer, ByVal h As Integer, ByVal alpha As Byte, ByVal red As Byte, _
        ByVal green As Byte, ByVal blue As Byte)

        Dim image As Image = Nothing
        Dim graphics As Graphics = Nothing
        Dim brush As SolidBrush = Nothing
        Dim hdc_grfx As IntPtr = System.IntPtr.Zero
        Dim hdc_img As IntPtr = System.IntPtr.Zero
        Dim blnd As BLENDFUNCTION

        Try
            If (Not grfx Is Nothing) AndAlso (w > 0) AndAlso (h > 0) Then
                image = New Bitmap(w, h, PixelFormat.Format24bppRgb)
                graphics = Graphics.FromImage(image)
                brush = New SolidBrush(Color.FromArgb(red, green, blue))
                ' The fill is done before the device contexts are taken, so the bitmap already
                ' holds the colour when AlphaBlend reads it.
                graphics.FillRectangle(brush, 0, 0, image.Width, image.Height)
                hdc_grfx = grfx.GetHdc()
                hdc_img = graphics.GetHdc()
                blnd = New BLENDFUNCTION()
                blnd.BlendOp = BlendOperation.AC_SRC_OVER
                blnd.BlendFlags = BlendFlags.Zero
                ' 0 leaves the destination unchanged and 255 covers it fully. 128 mixes the
                ' two about equally.
                blnd.SourceConstantAlpha = alpha
                ' The 24bpp bitmap carries no alpha channel, so AlphaFormat stays 0 and only
                ' SourceConstantAlpha sets the opacity.
                blnd.AlphaFormat = 0
                ' Source and destination rectangles have the same size, so no stretching
                ' occurs. The return value is not checked.
                AlphaBlend(hdc_grfx, x, y, w, h, hdc_img, 0, 0, w, h, blnd)
            End If
        Catch
        Finally
            ' Device contexts are released before their Graphics and bitmap are disposed.
            If (Not grfx Is Nothing) AndAlso (Not hdc_grfx.Equals(System.IntPtr.Zero)) Then grfx.ReleaseHdc(hdc_grfx)
            If (Not graphics Is Nothing) AndAlso (Not hdc_img.Equals(System.IntPtr.Zero)) Then graphics.ReleaseHdc(hdc_img)
            hdc_grfx = System.IntPtr.Zero
            hdc_img = System.IntPtr.Zero
            If (Not graphics Is Nothing) Then
                graphics.Dispose()
                graphics = Nothing
            End If
            If (Not image Is Nothing) Then
                image.Dispose()
                image = Nothing
            End If
            If (Not brush Is Nothing) Then
                brush.Dispose()
                brush = Nothing
            End If
        End Try
    End Sub

End Module
