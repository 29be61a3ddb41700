' Declares a drawing control derived from CSteuerelement whose fields hold state for rendering
' diagrams into an offscreen GDI bitmap: device context, bitmap, pen and brush handles paired with
' their previous ones, size, scaling and background colour. The public properties shown return
' fixed values (Nothing, 0 or True) and discard assignments.
Imports System.Runtime.InteropServices

Public Class CLinienAnimation
    Inherits CSteuerelement

#Region "Member Variablen und Properties"
    Private m_BildVorhanden As Boolean
    Private m_Diagramme As ArrayList
    Private m_hAltesBild As IntPtr
    Private m_Breite As Integer
    Private m_Hoehe As Integer
    Private m_Index As Integer
    Private m_hDC As IntPtr
    Private m_hBitmap As IntPtr
    Private m_SkalierungX As Double
    Private m_SkalierungY As Double
    Private m_Darstellung3D As Boolean
    Private m_Neuzeichnen As Boolean
    Private m_hPen As IntPtr
    Private m_hAltPen As IntPtr
    Private m_hBrush As IntPtr
    Private m_hAltBrush As IntPtr
    Private m_Bild As Bitmap
    Private m_Hintergrundfarbe As Color

    Public Property Diagramme() As ArrayList
        Get
            Return Nothing
        End Get
        Set(ByVal Value As ArrayList)
        End Set
    End Property

    Public Property Skalierung_X() As Double
        Get
            Return 0
        End Get
        Set(ByVal Value As Double)
        End Set
    End Property

    Public Property Skalierung_Y() As Double
        Get
            Return 0
        End Get
        Set(ByVal Value As Double)
        End Set
    End Property

    Public Property Darstellung_3D() As Boolean
        Get
            Darstellung_3D = True
        End Get
        Set(ByVal Value As Boolean)

        End Set
    End Property

    Public Property Hintergrundfarbe() As Integer
        Get
            Hintergrundfarbe = 0
        End Get
        Set(ByVal Value As Integer)
        End Set
    End Property


    Public Overrides Sub Aktualisieren()
    End Sub
#End Region


    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
    End Sub

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
    End Sub

#Region " Struct "


    ''' <summary>
    ''' Sequential layout keeps declaration order, matching the native BITMAP that GetObject fills:
    ''' type, width, height, bytes per scan line, planes, bits per pixel, then the pixel pointer,
    ''' held as a 32-bit Integer.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential)> _
    Private Structure BitmapInfo
        Dim Type As Integer
        Dim Width As Integer
        Dim Height As Integer
        Dim WidthBytes As Integer
        Dim Planes As Short
        Dim BitsPerPixel As Short
        Dim Bits As Integer
    End Structure

#End Region

    ''' <summary>
    ''' cbBuffer must give the structure's size; the ByRef argument is passed as a pointer that the
    ''' call fills, and a return of zero means failure.
    ''' </summary>
    <DllImport("coredll.dll", EntryPoint:="GetObject")> _
    Private Shared Function GetObjectInfo(ByVal hObject As IntPtr, ByVal cbBuffer As Integer, ByRef lpvObject As BitmapInfo) As Integer
    End Function

    ''' <summary>
    ''' Matches the MouseEventHandler signature, so it can be attached to this control's mouse
    ''' events.
    ''' </summary>
    Private Sub ZeigeMesswert(ByVal sender As Object, ByVal e As MouseEventArgs)
    End Sub

End Class
