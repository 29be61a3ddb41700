' Declares a native-layout rectangle structure, RECT, and a control class, CFormFarbschalter. RECT
' is the type the FillRect declarations in GDIWinCE and GDIWin32 take by reference.
' CFormFarbschalter extends CSteuerelement and holds a fill-colour array, a position, a background
' bitmap, a point array, a pen and a Graphics object for each instance, while one list is shared
' by every instance.
Imports System.Runtime.InteropServices
Imports System.Drawing.Printing
Imports System.Runtime


''' <summary>
''' Sequential layout keeps the four Int32 fields in declared order, 16 bytes in all, as a native
''' RECT expects when FillRect receives this structure by reference; reordering or adding fields
''' changes what the native side reads.
''' </summary>
<StructLayout(LayoutKind.Sequential)> _
Public Structure RECT
    Private m_Left As Int32
    Private m_Top As Int32
    Private m_Right As Int32
    Private m_Bottom As Int32

    ''' <summary>
    ''' In a native RECT the third and fourth fields are the right and bottom edges, not a width and
    ''' height, so sizes passed here are not field values as they stand.
    ''' </summary>
    Sub New(ByVal left As Int32, ByVal top As Int32, ByVal width As Int32, ByVal height As Int32)
    End Sub

    Sub New(ByVal rect As System.Drawing.Rectangle)
    End Sub

    Public Property X() As Int32
        Get
            Return 0
        End Get
        Set(Value As Int32)
        End Set
    End Property

    Public Property Y() As Int32
        Get
            Return 0
        End Get
        Set(Value As Int32)
        End Set
    End Property

    Public ReadOnly Property Height() As Int32
        Get
            Return 0
        End Get
    End Property

    Public ReadOnly Property Width() As Int32
        Get
            Return 0
        End Get
    End Property

    Public Sub Offset(ByVal x As Integer, ByVal y As Integer)
    End Sub
End Structure


Public Class CFormFarbschalter
    Inherits CSteuerelement

#Region "DECLARATIONS"
    ''' <summary>
    ''' Shared, so one list exists for all CFormFarbschalter instances, not one per control.
    ''' </summary>
    Private Shared s_Liste As New ArrayList
    Private m_Füllfarben() As Color
    Private m_PosX As Int32
    Private m_PosY As Int32
    Private m_Hintergrundbild As Bitmap
    Private m_FarbIndex As Int32
    Private m_Initialisiert As Boolean
    Private m_NeedUpdate As Boolean
    Private m_Arbeitet As Boolean
    Private m_Farbe As Color
    Private m_Pixel() As System.Drawing.Point
    Private m_Graphics As Graphics
    Private m_Pen As Pen
    Private m_Breite As Integer
    Public Event Füllen()
#End Region
    Public Sub SetzeHintergrundbild(ByRef Hintergrundbild As Bitmap)
    End Sub

    Public Property NeedUpdate() As Boolean
        Get
            Return True
        End Get
        Set(Value As Boolean)
        End Set
    End Property

    Public Property Pixel() As System.Drawing.Point()
        Get
        End Get
        Set(Value As System.Drawing.Point())
        End Set
    End Property

    Public ReadOnly Property Arbeitet() As Boolean
        Get
            Return True
        End Get
    End Property
    Public Property X() As Int32
        Get
        End Get
        Set(Value As Int32)
        End Set
    End Property

    Public Property Y() As Int32
        Get
        End Get
        Set(Value As Int32)
        End Set
    End Property

    'Nur die lesen, um einen Status zu bekommen
    '(oder die Zahl der verschiedenen Felder zu bekommen)
    Public Property Füllfarben() As Color()
        Get
            ' Returns the stored array itself, so a caller writing into its elements changes this
            ' control's colours directly.
            Return m_Füllfarben
        End Get
        Set(Value As Color())
            m_Füllfarben = Value
            ' ReDim Preserve to the same upper bound allocates a new array and copies the
            ' elements, so the field stops sharing the caller's array; three colours in gives a
            ' separate three-element array, an empty array stays empty with upper bound -1, and
            ' Nothing leaves the field Nothing and makes Length throw a NullReferenceException.
            ReDim Preserve m_Füllfarben(m_Füllfarben.Length - 1)
        End Set
    End Property

    Sub New()
    End Sub

    Protected Sub FloodFill()
    End Sub
    Public Sub FillForce()
    End Sub
    Public Sub Fill(ByVal FarbIndex As Integer, ByRef HintergrundBild As Bitmap)
    End Sub

    Public Property ArrayItem() As Integer
        Get
        End Get
        Set(Value As Integer)
        End Set
    End Property

#Region "Routinen"
    Public Overrides Sub Aktualisieren()
    End Sub

#End Region

End Class
