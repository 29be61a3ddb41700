' Declares a control derived from CSteuerelement whose fields hold colours, X and Y scaling
' factors, a window handle, GDI pens, device contexts, bitmaps and an off-screen Bitmap. It also
' declares LDInfo, a record of public fields for one plotted series. Of the control's members,
' only the two scaling setters touch this state, each storing its value into a field.
Option Strict On
Option Explicit On 
Public Class CLinienAnimation
    Inherits CSteuerelement
    Dim m_HGFarbe As Color
    Dim m_D3Darst As Boolean

    Dim m_LAList As System.Collections.ArrayList
    Dim m_hWnd As IntPtr
    Dim m_iGDIBackColor As Integer
    Dim m_iHighlightColor As Integer
    Dim m_iBorderColor As Integer
    Dim m_penHighlight As IntPtr
    Dim m_penBorder As IntPtr
    Dim m_dSkalierungX As Double
    Dim m_dSkalierungY As Double
    ''' <summary>
    ''' Starts True, unlike m_bFehlerOnPaint, which defaults to False.
    ''' </summary>
    Dim m_bFehlerAktualisieren As Boolean = True
    ' Hier sollte true stehen, wenn das eigene OnPaint das Paint aufruft und das System erstmal austesten will,
    ' ob die letzte Berechnung ordentlich durchgelaufen ist. Setzt OFBSDK dann True um das System erstmal die 
    ' Möglichkeit zu geben, alle ausstehenden Messagess zu bearbeiten, bevor überhaupt was angezeigt wird
    Dim m_bFehlerOnPaint As Boolean

    Dim hDC As IntPtr
    Dim hDCOff As IntPtr
    Dim hBitmap2 As IntPtr
    Dim hBitmap As IntPtr

    ' Off-screen device context (DC)
    Dim m_bmpOff As Bitmap

    ''' <summary>
    ''' Imported from coredll.dll, the Windows CE core library; cbBuffer should carry the size of
    ''' _BITMAP.
    ''' </summary>
    Private Declare Function GetObject Lib "coredll.dll" (ByVal hgdiobj As IntPtr, _
       ByVal cbBuffer As Integer, ByRef lpvObject As _BITMAP) As Integer

    ''' <summary>
    ''' Mirrors the native BITMAP layout field by field so GetObject can fill it; the field order
    ''' and widths must stay as they are, and bmBits is held in a 32-bit Integer.
    ''' </summary>
    Private Structure _BITMAP
        Public bmType As Integer
        Public bmWidth As Integer
        Public bmHeight As Integer
        Public bmWidthBytes As Integer
        Public bmPlanes As Short
        Public bmBitsPixel As Short
        Public bmBits As Integer
    End Structure

    Public Property Diagramme() As System.Collections.ArrayList
        Get

        End Get
        Set(value As System.Collections.ArrayList)

        End Set
    End Property
    Public Property Skalierung_X() As Double
        Get

        End Get
        Set(ByVal Value As Double)
            ' Only stores the factor; no redraw is requested here.
            m_dSkalierungX = Value
        End Set
    End Property
    Public Property Skalierung_Y() As Double
        Get

        End Get
        Set(ByVal Value As Double)
            m_dSkalierungY = Value
        End Set
    End Property
    Public Property Darstellung_3D() As Boolean
        Get

        End Get
        Set(ByVal Value As Boolean)

        End Set
    End Property
    Public Property Hintergrundfarbe() As Integer
        Get

        End Get
        Set(ByVal Value As Integer)

        End Set
    End Property
    Public Overrides Sub Aktualisieren()

    End Sub


    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)


    End Sub
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
 
    End Sub
    Public Sub New()
 
    End Sub

 
    Private Sub CLinienAnimation_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)

    End Sub

End Class
''' <summary>
''' Describes one series: PVADR addresses for the data, value count, limits and status, plus colour,
''' line style, scaling and the measured values.
''' </summary>
Public Class LDInfo
    Public PVAdresse As PVADR
    Public PVAnzMW As PVADR
    Public VGFarbe As Integer
    Public MinAdresse As PVADR
    Public MaxAdresse As PVADR
    Public Faktor As Double
    Public Offset As Integer
    Public Linienbreite As Linienbreite
    Public Linientyp As Linientyp
    Public MinWert As Double
    Public MaxWert As Double
    Public AnzMW As Integer
    ''' <summary>
    ''' Messwerte and Messwerte_Kopie are separate Double arrays; both stay Nothing until assigned.
    ''' </summary>
    Public Messwerte() As Double
    Public Messwerte_Kopie() As Double
    Public Abstand As Double
    Public LayerNR As Integer
    Public DatenTypAnzeige As Integer
    Public Orientierung As Integer
    Public FeldNR As Integer        ' wird gebraucht, um zu wissen, welches Diagramm gemeint ist
    Public StatusAdresse As PVADR

End Class
