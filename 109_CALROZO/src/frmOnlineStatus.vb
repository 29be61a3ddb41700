' Runs a small status window that closes on Escape and keeps itself docked to the top right corner
' of its screen's working area whenever it is resized. On load it fills itself once by running the
' timer handler directly. Option Compare Text makes every string comparison in this file ignore
' case. Mouse events from labels and pictures are passed to the shared FormsMouseDown,
' FormsMouseMove and FormsMouseUp helpers, which receive the control that raised them.
Option Compare Text

Public Class frmOnlineStatus
    Dim statusImages As ImageList
    Private measureValue1 As Double
    Private measureValue2 As Double
    Dim indexList As List(Of Integer)
    Dim isBusy As Boolean
    Dim statusColors() As Color
    Dim oldValues() As Long
    Dim newValues() As Long
    Dim counter As Integer
    Dim statusText As String
    Dim oldSize As Size
    Dim newSize As Size
    Dim oldLocation As Point
    Dim newLocation As Point
    Dim offsetX As Integer
    Dim offsetY As Integer
    Dim stepCount As Integer
    Private lastUpdate As Date
    Private elapsed As TimeSpan

    Private scaleFactor As Single
    Private isActive As Boolean
    Private isMoving As Boolean

    Private Sub frmOnlineStatus_Closing(ByVal a As System.Object, ByVal b As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing


    End Sub

    Private Sub frmOnlineStatus_KeyDown(ByVal a As System.Object, ByVal b As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        ' Only Escape is acted on; every other key falls through the Select Case without effect.
        Select Case b.KeyCode
            Case System.Windows.Forms.Keys.Escape
                Me.Close()
        End Select
    End Sub

    Private Sub frmOnlineStatus_Paint(ByVal a As System.Object, ByVal b As System.EventArgs) Handles MyBase.Paint

    End Sub

    Private Sub frmOnlineStatus_Resize(ByVal a As System.Object, ByVal b As System.EventArgs) Handles MyBase.Resize
        Dim r As Rectangle
        ' The cast to Form works because this handler is bound to the form's own Resize event, so
        ' the sender is this form; WorkingArea is the monitor's area without taskbars.
        r = Screen.FromControl(CType(a, Form)).WorkingArea
        ' Redocks at the top right after every resize. A working area with right edge 1920 and top 0
        ' and a form 300 wide give x 1620, y 0.
        MoveTo(Me, r.Right - Me.Width, r.Top)
    End Sub

    Private Sub frmOnlineStatus_Load(ByVal a As System.Object, ByVal b As System.EventArgs) Handles MyBase.Load
        LoadFormDesign(Me)
        ' The caption is set after LoadFormDesign runs, so it is the last value this handler
        ' writes to Text.
        Me.Text = GetLangText("Online-Status")
        ' Calling the tick handler here fills the form at once instead of waiting for the first
        ' Timer1 interval; the load event's sender and arguments are passed straight through.
        Timer1_Tick(a, b)

    End Sub

    Private Sub trvVKK_DrawNode(ByVal a As System.Object, ByVal b As System.Windows.Forms.DrawTreeNodeEventArgs) Handles trvVKK.DrawNode

    End Sub

    Private Sub trvVKK_NodeMouseClick(ByVal a As System.Object, ByVal b As System.Windows.Forms.TreeNodeMouseClickEventArgs) Handles trvVKK.NodeMouseClick

    End Sub

    Private Sub trvVKK_AfterExpand(ByVal a As System.Object, ByVal b As System.Windows.Forms.TreeViewEventArgs) Handles trvVKK.AfterExpand

    End Sub

    Private Sub trvVKK_AfterCheck(ByVal a As System.Object, ByVal b As System.Windows.Forms.TreeViewEventArgs) Handles trvVKK.AfterCheck

    End Sub

    ''' <summary>
    ''' Has no Handles clause, so it runs only for controls that attach it with AddHandler; it
    ''' passes the sender as a Control together with the mouse arguments.
    ''' </summary>
    Private Sub Label_MouseMove(ByVal a As System.Object, ByVal b As System.Windows.Forms.MouseEventArgs)
        FormsMouseMove(CType(a, Control), b)
    End Sub

    Private Sub UpdateLayout()

    End Sub
    ''' <summary>
    ''' Only the control reaches FormsMouseUp; the mouse arguments are not forwarded.
    ''' </summary>
    Private Sub Label_MouseUp(ByVal a As System.Object, ByVal b As System.Windows.Forms.MouseEventArgs)
        FormsMouseUp(CType(a, Control))
    End Sub

    Private Sub frmOnlineStatus_Activated(ByVal a As System.Object, ByVal b As System.EventArgs) Handles MyBase.Activated
    End Sub
    Sub MakeStatus()

    End Sub


    Private Function GetRamFree() As Double

    End Function

    Private Function GetRamTotal() As Double

    End Function

    Private Function GetDiskFree() As Double

    End Function

    Private Function GetDiskTotal() As Double

    End Function
    Private Function FormatSize(ByVal a As Double) As String

    End Function
    Private Sub SetScale(ByVal a As Single)

    End Sub
    Private Sub Timer1_Tick(ByVal a As System.Object, ByVal b As System.EventArgs) Handles Timer1.Tick

    End Sub


    Private Sub OnlineStatus_Activated(ByVal a As System.Object, ByVal b As System.EventArgs) Handles Me.Activated

    End Sub

    Private Sub frmOnlineStatus_Deactivate(ByVal a As System.Object, ByVal b As System.EventArgs) Handles Me.Deactivate

    End Sub

    Private Sub frmOnlineStatus_MouseUp(ByVal a As System.Object, ByVal b As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseUp

    End Sub

    Private Sub Picture_MouseMove(ByVal a As System.Object, ByVal b As System.Windows.Forms.MouseEventArgs)
        FormsMouseMove(CType(a, Control), b)
    End Sub

    ''' <summary>
    ''' Picture handlers mirror the label ones: FormsMouseDown and FormsMouseUp get the control
    ''' only, while FormsMouseMove also receives the mouse arguments.
    ''' </summary>
    Private Sub Picture_MouseDown(ByVal a As System.Object, ByVal b As System.Windows.Forms.MouseEventArgs)
        FormsMouseDown(CType(a, Control))
    End Sub

    Private Sub Picture_MouseUp(ByVal a As System.Object, ByVal b As System.Windows.Forms.MouseEventArgs)
        FormsMouseUp(CType(a, Control))
    End Sub

End Class
