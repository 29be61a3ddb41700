' Declares a control derived from CSchalter that keeps a connection, mode and lock flag, but no
' shown member reads or writes those fields, and every property accessor and override here has an
' empty body.
Imports FirebirdSql.Data.FirebirdClient

Public Class DBDataProvider
    Inherits CSchalter

    Private _DBConnection As DBConnection
    Private _mode As DBProviderMode
    Private _locked As Boolean

    Public Sub New()
    End Sub

    Public Property DBConnection() As DBConnection
        Get

        End Get
        Set(ByVal value As DBConnection)

        End Set
    End Property

    Public Property Mode() As DBProviderMode
        Get

        End Get
        Set(ByVal value As DBProviderMode)

        End Set
    End Property

    ''' <summary>
    ''' These overrides do not call MyBase, so the base class's handling of mouse down, mouse up and
    ''' click does not run.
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
    ''' With no Return statement, this yields 0 for any array.
    ''' </summary>
    Protected Overrides Function IndexSetzen(ByVal arr As System.Array) As Short

    End Function

End Class
