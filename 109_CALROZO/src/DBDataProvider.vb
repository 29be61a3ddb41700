' A CSchalter subclass that overrides the inherited mouse-down, mouse-up, click, refresh and
' index-setting members. Each override here has an empty body or returns a fixed value (Nothing or
' 0), and none calls MyBase.
Imports Schnittstellen.DBData
Imports System.Math
Imports System.Windows.Forms

Public Class DBDataProvider
    Inherits CSchalter
    Private MDBConnection As DBConnection
    Private Mmode As DBProviderMode
    Private M_GridProvider As Boolean

    Public Property DBConnection() As DBConnection
        Get
            Return Nothing
        End Get
        Set(ByVal value As DBConnection)
        End Set
    End Property

    Public Property Mode() As DBProviderMode
        Get
            Return Nothing
        End Get
        Set(ByVal value As DBProviderMode)
        End Set
    End Property

    ''' <summary>
    ''' With no MyBase call, whatever CSchalter does in OnMouseDown is skipped for this class, and
    ''' the same holds for the other overrides below.
    ''' </summary>
    Protected Overrides Sub OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs)

    End Sub

    Protected Overrides Sub OnMouseUp(ByVal e As System.Windows.Forms.MouseEventArgs)


    End Sub

    Public Overrides Sub ProcessDownEvent(ByVal e As System.Windows.Forms.MouseEventArgs)

    End Sub

    Public Overrides Sub ProcessUpEvent(ByVal e As System.Windows.Forms.MouseEventArgs)
    End Sub

    Protected Overrides Sub OnClick(ByVal e As System.EventArgs)


    End Sub

    Public Overrides Sub Aktualisieren()

    End Sub

    ''' <summary>
    ''' Returns 0 for any array, Nothing included, without reading arr.
    ''' </summary>
    Protected Overrides Function IndexSetzen(ByVal arr As System.Array) As Short
        Return 0
    End Function
End Class
