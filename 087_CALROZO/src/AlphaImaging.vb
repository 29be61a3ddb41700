' Wraps a COM imaging factory and its image and bitmap interfaces so an image can be tested for
' alpha and rendered into a managed Bitmap. The enums and structures mirror native layouts that
' are passed by reference through the interfaces. ImageHasAlpha reads an image's info and tests
' two flag bits. IImageToImage reads the image's size, creates a white Bitmap of that size, and
' has the COM image draw itself onto the Bitmap's device context. Both take an IImage, such as one
' returned through CreateImageFromFile's ByRef argument.
Imports System
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.Runtime.InteropServices
Imports Microsoft.VisualBasic
Friend Module AlphaImaging
#Region "Interop Constants"
  ''' <summary>
  ''' Each format value packs an index in the low byte, bits per pixel in the second byte and flag
  ''' bits above, so PixelFormat24bppRGB is 8 Or (24 &lt;&lt; 8) Or &amp;H20000, which is
  ''' &amp;H21808.
  ''' </summary>
  Enum PixelFormatID
    PixelFormatIndexed = &H10000
    PixelFormatGDI = &H20000
    PixelFormatAlpha = &H40000
    PixelFormatPAlpha = &H80000
    PixelFormatExtended = &H100000
    PixelFormatCanonical = &H200000
    PixelFormatUndefined = 0
    ''' <summary>
    ''' DontCare shares the value 0 with Undefined, so the two cannot be told apart.
    ''' </summary>
    PixelFormatDontCare = 0
    PixelFormat1bppIndexed = (1 Or (1 << 8) Or PixelFormatIndexed Or PixelFormatGDI)
    PixelFormat4bppIndexed = (2 Or (4 << 8) Or PixelFormatIndexed Or PixelFormatGDI)
    PixelFormat8bppIndexed = (3 Or (8 << 8) Or PixelFormatIndexed Or PixelFormatGDI)
    PixelFormat16bppRGB555 = (5 Or (16 << 8) Or PixelFormatGDI)
    PixelFormat16bppRGB565 = (6 Or (16 << 8) Or PixelFormatGDI)
    PixelFormat16bppARGB1555 = (7 Or (16 << 8) Or PixelFormatAlpha Or PixelFormatGDI)
    PixelFormat24bppRGB = (8 Or (24 << 8) Or PixelFormatGDI)
    PixelFormat32bppRGB = (9 Or (32 << 8) Or PixelFormatGDI)
    PixelFormat32bppARGB = (10 Or (32 << 8) Or PixelFormatAlpha Or PixelFormatGDI Or PixelFormatCanonical)
    PixelFormat32bppPARGB = (11 Or (32 << 8) Or PixelFormatAlpha Or PixelFormatPAlpha Or PixelFormatGDI)
    PixelFormat48bppRGB = (12 Or (48 << 8) Or PixelFormatExtended)
    PixelFormat64bppARGB = (13 Or (64 << 8) Or PixelFormatAlpha Or PixelFormatCanonical Or PixelFormatExtended)
    PixelFormat64bppPARGB = (14 Or (64 << 8) Or PixelFormatAlpha Or PixelFormatPAlpha Or PixelFormatExtended)
    PixelFormatMax = 15
  End Enum
  Enum InterpolationHint
    InterpolationHintDefault = 0
    InterpolationHintNearestNeighbor
    InterpolationHintBilinear
    InterpolationHintAveraging
    InterpolationHintBicubic
  End Enum
  Enum BufferDisposalFlag
    BufferDisposalFlagNone
    BufferDisposalFlagGlobalFree
    BufferDisposalFlagCoTaskMemFree
    BufferDisposalFlagUnmapView
  End Enum
#End Region
#Region "Interop Structures"
  ''' <summary>
  ''' Field order and types must match the native layout, because this structure is marshaled ByRef
  ''' through LockBits and UnlockBits.
  ''' </summary>
  Structure BitmapData
    Public Width As UInteger
    Public Height As UInteger
    Public Stride As Integer
    Public PixelFormat As PixelFormatID
    Public Scan0 As IntPtr
    Public Reserved As IntPtr
  End Structure
  ''' <summary>
  ''' This structure is filled by GetImageInfo, so its fields must keep this exact order and size.
  ''' </summary>
  Structure ImageInfo
    Public GuidPart1 As UInteger
    Public GuidPart2 As UInteger
    Public GuidPart3 As UInteger
    Public GuidPart4 As UInteger
    Public PixelFormat As PixelFormatID
    Public Width As UInteger
    Public Height As UInteger
    Public TileWidth As UInteger
    Public TileHeight As UInteger
    Public Xdpi As Double
    Public Ydpi As Double
    Public Flags As UInteger
  End Structure
#End Region
#Region "Interop Interfaces"
  ''' <summary>
  ''' COM calls on an IUnknown-based interface go by vtable slot in declaration order, so the
  ''' parameterless methods hold their slots and keep later methods aligned. Removing or reordering
  ''' any of them would invoke the wrong native method.
  ''' </summary>
  <Guid("327ABDA7-072B-11D3-9D7B-0000F81EF32E"), ComVisible(True), InterfaceType(ComInterfaceType.InterfaceIsIUnknown), ComImport()> Public Interface IImagingFactory
    Function CreateImageFromStream() As UInteger
    Function CreateImageFromFile(ByVal filename As String, ByRef image As IImage) As UInteger
    Function CreateImageFromBuffer(<MarshalAs(UnmanagedType.LPArray)> ByVal buffer() As Byte, ByVal size As UInteger, ByVal disposalFlag As BufferDisposalFlag, ByRef image As IImage) As UInteger
    Function CreateNewBitmap(ByVal width As UInteger, ByVal height As UInteger, ByVal pixelFormat As PixelFormatID, ByRef bitmap As IBitmapImage) As UInteger
    Function CreateBitmapFromImage(ByVal image As IImage, ByVal width As UInteger, ByVal height As UInteger, ByVal pixelFormat As PixelFormatID, ByVal hints As InterpolationHint, ByRef bitmap As IBitmapImage) As UInteger
    Function CreateBitmapFromBuffer() As UInteger
    Function CreateImageDecoder() As UInteger
    Function CreateImageEncoderToStream() As UInteger
    Function CreateImageEncoderToFile() As UInteger
    Function GetInstalledDecoders() As UInteger
    Function GetInstalledEncoders() As UInteger
    Function InstallImageCodec() As UInteger
    Function UninstallImageCodec() As UInteger
  End Interface
  <Guid("327ABDA9-072B-11D3-9D7B-0000F81EF32E"), ComVisible(True), InterfaceType(ComInterfaceType.InterfaceIsIUnknown), ComImport()> Public Interface IImage
    Function GetPhysicalDimension(ByRef size As Size) As UInteger
    Function GetImageInfo(ByRef info As ImageInfo) As UInteger
    Function SetImageFlags(ByVal flags As UInteger) As UInteger
    Function Draw(ByVal hdc As IntPtr, ByRef dstRect As Rectangle, ByVal NULL As IntPtr) As UInteger
    Function PushIntoSink() As UInteger
    Function GetThumbnail(ByVal thumbWidth As UInteger, ByVal thumbHeight As UInteger, ByRef thumbImage As IImage) As UInteger
  End Interface
  <Guid("327ABDAA-072B-11D3-9D7B-0000F81EF32E"), ComVisible(True), InterfaceType(ComInterfaceType.InterfaceIsIUnknown), ComImport()> Public Interface IBitmapImage
    Function GetSize(ByRef size As Size) As UInteger
    Function GetPixelFormatID(ByRef pixelFormat As PixelFormatID) As UInteger
    Function LockBits(ByRef rect As Rectangle, ByVal flags As UInteger, ByVal pixelFormat As PixelFormatID, ByRef lockedBitmapData As BitmapData) As UInteger
    Function UnlockBits(ByRef lockedBitmapData As BitmapData) As UInteger
    Function GetPalette() As UInteger
    Function SetPalette() As UInteger

  End Interface
#End Region
#Region "Image extending methods"
  ''' <summary>
  ''' Returns True when either the straight-alpha bit or the premultiplied-alpha bit is set;
  ''' PixelFormat32bppPARGB has both bits. A Nothing input or any exception gives False. If
  ''' GetImageInfo leaves imginfo at its default, the format is 0 and the result is also False.
  ''' </summary>
  Function ImageHasAlpha(ByRef IImg As IImage) As Boolean
    Try
      If IImg IsNot Nothing Then
        Dim imginfo As ImageInfo
        IImg.GetImageInfo(imginfo)
        Return (imginfo.PixelFormat And PixelFormatID.PixelFormatAlpha) = PixelFormatID.PixelFormatAlpha OrElse (imginfo.PixelFormat And PixelFormatID.PixelFormatPAlpha) = PixelFormatID.PixelFormatPAlpha
      End If
    Catch
    End Try
    Return False
  End Function
  ''' <summary>
  ''' Returns Nothing when IImg is Nothing. Because Catch swallows every exception, an error raised
  ''' after the Bitmap exists still returns that Bitmap, possibly blank.
  ''' </summary>
  Function IImageToImage(ByRef IImg As IImage) As Image
    Dim imginfo As ImageInfo
    ' dstImg is never assigned, so Draw always receives IntPtr.Zero as its third argument.
    Dim dstImg As IntPtr
    Dim bmp As Bitmap = Nothing
    Dim graph As Graphics = Nothing
    Dim ReusableGDIHandle As IntPtr = IntPtr.Zero
    Try
      If IImg IsNot Nothing Then
        IImg.GetImageInfo(imginfo)
        ' A width or height of zero makes the Bitmap constructor throw. A UInteger above
        ' Integer.MaxValue makes CInt overflow. In both cases bmp stays Nothing and Nothing is
        ' returned.
        bmp = New Bitmap(CInt(imginfo.Width), CInt(imginfo.Height))
        graph = Graphics.FromImage(bmp)
        ' Clearing to white first means any transparent areas of the source come out white, not
        ' transparent.
        graph.Clear(Color.White)
        ' The device context must be released before the Graphics is disposed. Draw renders into
        ' the Bitmap only through this handle.
        ReusableGDIHandle = graph.GetHdc
        Dim dstRect As Rectangle = New Rectangle(0, 0, CInt(imginfo.Width), CInt(imginfo.Height))
        IImg.Draw(ReusableGDIHandle, dstRect, dstImg)
        graph.ReleaseHdc(ReusableGDIHandle)
      End If
    Catch
    Finally
      ' Only graph is disposed here. bmp is the return value, so the caller owns it and must
      ' dispose it.
      ReusableGDIHandle = IntPtr.Zero
      If graph IsNot Nothing Then
        graph.Dispose()
        graph = Nothing
      End If
    End Try
    Return bmp
  End Function
#End Region
End Module
