' A selection window that shows an array of SelectionPictureBox items and reports which one was
' clicked. A click records that item's Index, which the Wert property then exposes, and closes the
' form with DialogResult.Yes. frmRuntime gains two data structures: one holding a hotkey's field
' and key codes, and one bundling a cached bitmap with its bytes, version and properties.
Imports VB = Microsoft.VisualBasic


Partial Public Class frmRuntime
    Inherits System.Windows.Forms.Form

    Public Structure Hotkey
        Public FeldNr As Integer
        Public FeldTyp As Integer
        Public Modifier As Integer
        Public Key As Integer
    End Structure


    Private Structure CachedFrame
        Public Image As Drawing.Bitmap
        Public Data As Byte()
        Public Version As Integer
        Public Properties As Collections.Hashtable
    End Structure

End Class

Public Class frmSchAusBild

    Private Shared BildListe As New ArrayList
    Private mPosition As System.Drawing.Point
    Private mStatus As Boolean
    Private anzahl As Integer
    Private Schaltuebersicht() As SelectionPictureBox

    Public Sub New()
        MyBase.New()

        'Dieser Aufruf ist für den Windows Form-Designer erforderlich.
        InitializeComponent()
        Me.Size = New Drawing.Size(Langstatus.Breite, Langstatus.Hoehe)
        ' Manual placement keeps an explicitly set Location instead of letting Windows choose a
        ' default position.
        Me.StartPosition = FormStartPosition.Manual

    End Sub

    ''' <summary>
    ''' The location is only read, so the ByRef does not change the caller's point.
    ''' </summary>
    Public Sub New(ByRef Location As System.Drawing.Point)
        MyBase.New()

        'Dieser Aufruf ist für den Windows Form-Designer erforderlich.
        InitializeComponent()
        Me.Size = New Drawing.Size(Langstatus.Breite, Langstatus.Hoehe)
        Me.Location = Location

        Me.StartPosition = FormStartPosition.Manual
    End Sub

    Public Property Schalter() As SelectionPictureBox()
        Get
            Return Schaltuebersicht
        End Get
        Set(ByVal value As SelectionPictureBox())
            Schaltuebersicht = value
        End Set
    End Property

    ''' <summary>
    ''' Stays 0 until b_Click records an index.
    ''' </summary>
    Public ReadOnly Property Wert() As Integer
        Get
            Return anzahl
        End Get
    End Property

    Public Sub b_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' The sender must be a SelectionPictureBox; any other sender makes this conversion fail.
        Dim aSchalter As SelectionPictureBox = sender
        anzahl = aSchalter.Index
        ' Yes lets a ShowDialog caller tell a real selection apart from a plain close.
        Me.DialogResult = System.Windows.Forms.DialogResult.Yes
        Me.Close()
    End Sub

    Private Sub frmSchAusBild_Closing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
    End Sub

    Private Sub frmSchAusBild_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles MyBase.KeyPress
    End Sub

    Private Sub frmSchAusBild_Load(ByVal a As Object, ByVal b As System.EventArgs) Handles MyBase.Load
    End Sub

    Private Sub FensterVerbergen(ByVal a As Object, ByVal b As System.EventArgs)
        ' Hiding keeps the form and its Wert available, unlike Close.
        Me.Hide()
    End Sub
End Class
