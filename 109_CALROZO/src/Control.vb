' Provides two PictureBox-based controls and a small process record. ClickThroughPictureBox
' answers the hit-test message as transparent, so mouse input falls through to whatever lies
' beneath it. It also keeps each live instance in a list shared by every form until the instance
' is explicitly disposed. SelectionPictureBox draws only in the designer. CProcess holds a name,
' an ID and two integer counters, which only its private constructor fills.
Imports System.Drawing.Imaging
Imports System.ComponentModel
Imports System.Drawing.Drawing2D

Public Class ClickThroughPictureBox
    Inherits PictureBox
    ''' <summary>
    ''' Because this list holds a strong reference, an instance that is never disposed stays
    ''' reachable for the life of the process.
    ''' </summary>
    Private Shared PictureBoxListe As New ArrayList
    Sub New()
        ' The shared list keeps a reference to every instance not yet disposed, across all forms.
        PictureBoxListe.Add(Me)
    End Sub
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Only an explicit Dispose passes True and removes the entry; a finalizer call passes
        ' False and leaves the shared list alone.
        If disposing Then PictureBoxListe.Remove(Me)
        MyBase.Dispose(disposing)
    End Sub
    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        ' Message 132 is WM_NCHITTEST. Returning -1 (HTTRANSPARENT) reports the point as outside
        ' this control, so Windows hands the click to the window underneath. Every other message
        ' goes through the base handler as usual.
        If m.Msg = 132 Then m.Result = New IntPtr(-1) Else MyBase.WndProc(m)
    End Sub
End Class

Public Class SelectionPictureBox
    Inherits PictureBox
    'Funktion: Ersatz für OptionButton, wenn andere Schriftart gewünscht ist
    Private Shared PbAuswahlList As New ArrayList
    Private m_Vordergrund As Color
    Private m_Symbol As Object
    Private m_AlsSymbol As Boolean
    Private m_Feldtext As String
    Private m_Schriftart As Font
    Private m_Hintergrundfarbe As Color
    Private m_Wertigkeit As Integer
    Private m_HotKey As Integer
    Private m_Effects As Integer
    Private m_Ausgewaehlt As Boolean
    Property Wertigkeit() As Integer
        Get
            Return 0
        End Get
        Set(ByVal Value As Integer)

        End Set
    End Property


    Property HotKey() As Integer
        Get
            Return 0
        End Get
        Set(ByVal Value As Integer)

        End Set
    End Property
    Public Property Schriftart() As Font
        Get
            Return Nothing
        End Get
        Set(Value As Font)

        End Set
    End Property
    Public Property AlsSymbol() As Boolean
        Get
            Return True
        End Get
        Set(Value As Boolean)

        End Set
    End Property
    Public Property Vordergrund() As Color
        Get
            Return Nothing
        End Get
        Set(Value As Color)

        End Set
    End Property
    Public Property Hintergrundfarbe() As Color
        Get
            Return Nothing
        End Get
        Set(Value As Color)

        End Set
    End Property
    Public Property Feldtext() As String
        Get
            Return Nothing
        End Get
        Set(Value As String)

        End Set
    End Property
    Public Property Symbol() As Object
        Get
            Return Nothing
        End Get
        Set(Value As Object)

        End Set
    End Property
    Public Property Effects() As Integer
        Get
            Return Nothing
        End Get
        Set(Value As Integer)

        End Set
    End Property

    Sub New()

    End Sub
    ''' <summary>
    ''' In the designer the base painting runs. At run time the method returns without calling the
    ''' base, so no image is drawn and no Paint handlers are raised.
    ''' </summary>
    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        If MyBase.DesignMode Then
            MyBase.OnPaint(e)
            Exit Sub
        End If
    End Sub
    Private Sub DrawSelection(ByRef g As Graphics)

    End Sub
End Class

Public Class CProcess

    Private Name As String
    Private ProcID As IntPtr
    Private ThreadCount_ As Integer
    Private BasePrior_ As Integer

    'Private so that description etc is always supplied ?
    Private Sub New(ByVal ID As IntPtr, ByVal ProzName As String, ByVal ThreadAnzahl As Integer, ByVal BasisAdr As Integer)
        ' Note that the argument BasisAdr ends up in BasePrior_.
        Name = ProzName
        ProcID = ID
        ThreadCount_ = ThreadAnzahl
        BasePrior_ = BasisAdr
    End Sub

    ''' <summary>
    ''' Leaves Name as Nothing, ProcID as IntPtr.Zero and both counters at 0.
    ''' </summary>
    Public Sub New()

    End Sub


    Public Shared Function GetProcesses() As String()
        Return Nothing
    End Function

    Public Shared Function GetPIDFromName(ByVal Name As String) As Integer
        Return Nothing
    End Function

End Class
