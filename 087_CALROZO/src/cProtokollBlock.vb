''' <summary>
''' Control deriving from CSteuerelement whose Aktualisieren override does nothing.
''' </summary>
Public Class cProtokollBlock
    Inherits CSteuerelement

    Public Sub New()
        MyBase.New()

    End Sub

    Public Overrides Sub Aktualisieren()
        'Aktualisierungen im baseControl
    End Sub


End Class
